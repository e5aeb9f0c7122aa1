''' <summary>
''' Backs up the project's source files to a folder per project and per hour on the drive the
''' program runs from, then Main opens the MyMenu dialog. FaiBackup finds the project folder from
''' the executable path, creates any missing folders, and calls Verifica for each listed file only
''' when this hour's folder is new.
''' </summary>
Module Module1
    Sub FaiBackup()
        Dim I As Integer
        Dim Percorso, NomeDir, Unita As String
        Dim Posizione As Long
        Dim PerBak, NomeProgetto As String

        ' Removes "\bin\Debug", then cuts at any remaining "\bin", so a path such as
        ' C:\Src\Proj\bin\Release becomes C:\Src\Proj, the project folder.
        Percorso = Replace(My.Application.Info.DirectoryPath, "\bin\Debug", "")
        I = InStr(Percorso, "\bin")
        If I > 0 Then Percorso = Mid(Percorso, 1, I - 1)

        NomeDir = Percorso

        ' Builds the stamp from the first ten characters of the current date and time with slashes
        ' removed, then "_" and the 24-hour hour, so each hour gets its own folder.
        PerBak = Replace(Mid(Now, 1, 10), "/", "")
        PerBak = PerBak & "_" & Format(TimeOfDay, "HH")
        Unita = Mid(My.Application.Info.DirectoryPath, 1, 1)

        Percorso = Unita & ":\Procedure"
        If Dir(Percorso, vbDirectory) = "" Then MkDir(Percorso)

        Percorso = Unita & ":\Procedure\BackupGenerale"
        If Dir(Percorso, vbDirectory) = "" Then MkDir(Percorso)

        Posizione = InStrRev(NomeDir, "\")
        ' The project name is the last path segment, taken up to 100 characters.
        NomeProgetto = Mid(NomeDir, Posizione + 1, 100)
        Percorso = Unita & ":\Procedure\BackupGenerale\" & NomeProgetto
        If Dir(Percorso, vbDirectory) = "" Then MkDir(Percorso)

        Percorso = Percorso & "\" & PerBak

        ' If this hour's folder already exists, nothing is copied, so at most one backup is made
        ' per hour.
        If Dir(Percorso, vbDirectory) = "" Then
            MkDir(Percorso)
            Verifica(NomeDir & "\AssemblyInfo.vb", Percorso & "\AssemblyInfo.vb")
            Verifica(NomeDir & "\Module1.vb", Percorso & "\Module1.vb")

            Verifica(NomeDir & "\SnapHtmlNew.Designer.vb", Percorso & "\SnapHtmlNew.Designer.vb")
            Verifica(NomeDir & "\SnapHtmlNew.resX", Percorso & "\SnapHtmlNew.resX")
            Verifica(NomeDir & "\SnapHtmlNew.vb", Percorso & "\SnapHtmlNew.vb")

            Verifica(NomeDir & "\SnapVB6New.Designer.vb", Percorso & "\SnapVB6New.Designer.vb")
            Verifica(NomeDir & "\SnapVB6New.resX", Percorso & "\SnapVB6New.resX")
            Verifica(NomeDir & "\SnapVB6New.vb", Percorso & "\SnapVB6New.vb")

            Verifica(NomeDir & "\SnapVsNew.Designer.vb", Percorso & "\SnapVsNew.Designer.vb")
            Verifica(NomeDir & "\SnapVsNew.resX", Percorso & "\SnapVsNew.resX")
            Verifica(NomeDir & "\SnapVsNew.vb", Percorso & "\SnapVsNew.vb")

            Verifica(NomeDir & "\SnapHTML.vbproj", Percorso & "\SnapHTML.vbproj")

            MyMenu.Label16.Visible = True
        End If
    End Sub

    Sub Verifica(ByVal PercorsoFile As String, ByVal DirDestinoNomefile As String)
        ' Dir returns an empty string when the file is missing, so missing files are skipped
        ' instead of raising an error.
        If Dir(PercorsoFile, vbArchive) <> "" Then FileCopy(PercorsoFile, DirDestinoNomefile)
    End Sub

    Sub Main()
        FaiBackup()
        MyMenu.ShowDialog()
    End Sub

End Module
