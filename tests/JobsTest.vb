Imports System.IO
Imports Xunit

' Starts a copy of the built SnapHTML.exe under Mono, as a user does, in a scratch folder.
Public Class JobsTest
    Implements IDisposable
    Const Title = """SnapHTML"":"
    Private ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    Private ReadOnly Backup As String = "/:/Procedure/BackupGenerale" & Folder

    Public Sub New()
        Directory.CreateDirectory(Folder)
        File.Copy(Path.Combine(AppContext.BaseDirectory, "../../../../src/bin/Debug/SnapHTML.exe"), Path.Combine(Folder, "SnapHTML.exe"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
        If Directory.Exists(Backup) Then Directory.Delete(Backup, True)
    End Sub

    ' Runs the program until its menu window shows; returns the windows that xwininfo lists then.
    Private Function Start() As String
        Dim info As New ProcessStartInfo("mono", "SnapHTML.exe") With {.WorkingDirectory = Folder}
        info.Environment("MONO_IOMAP") = "all"
        Dim program = Process.Start(info)
        Try
            Do : Threading.Thread.Sleep(500) : Loop Until program.HasExited OrElse Windows().Contains(Title)
            Threading.Thread.Sleep(500)
            Return Windows()
        Finally
            program.Kill() : program.WaitForExit()
            Do While Windows().Contains(Title) : Threading.Thread.Sleep(100) : Loop
        End Try
    End Function

    Private Function Windows() As String
        Using lister = Process.Start(New ProcessStartInfo("xwininfo", "-root -tree") With {.RedirectStandardOutput = True})
            Return lister.StandardOutput.ReadToEnd()
        End Using
    End Function

    <Fact>
    Public Sub StartOpensTheMenu()
        Assert.Contains(Title, Start())
    End Sub

    <Fact>
    Public Sub BackupCopiesThePresentSourcesOnceAnHour()
        File.WriteAllText(Path.Combine(Folder, "Module1.vb"), "")
        File.WriteAllText(Path.Combine(Folder, "SnapHTML.vbproj"), "")
        Assert.Contains("""Backup eseguito"":", Start())
        Dim hour = Assert.Single(Directory.GetDirectories(Backup))
        Assert.Equal({"Module1.vb", "SnapHTML.vbproj"}, Directory.GetFiles(hour).Select(AddressOf Path.GetFileName).OrderBy(Function(f) f))

        File.WriteAllText(Path.Combine(Folder, "AssemblyInfo.vb"), "")
        Dim again = Start()
        Assert.Contains(Title, again)
        Assert.DoesNotContain("Backup eseguito", again)
        Assert.False(File.Exists(Path.Combine(hour, "AssemblyInfo.vb")))
    End Sub
End Class
