' Starts a copy of the built SnapHTML.exe under Mono, as a user does, in a scratch folder.
Public Class JobsTest
    Implements IDisposable
    ''' <summary>
    ''' Matches the window name as xwininfo prints it, in quotes and followed by a colon.
    ''' </summary>
    Const Titolo = """SnapHTML"":"
    Private ReadOnly Cartella As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Backup location the tests inspect, unique per instance through the scratch path.
    ''' </summary>
    Private ReadOnly PercorsoBak As String = "/:/Procedure/BackupGenerale" & Cartella

    Public Sub New()
        Directory.CreateDirectory(Cartella)
        ' Needs a prior Debug build of the program, or the copy throws here.
        File.Copy(Path.Combine(AppContext.BaseDirectory, "../../../../src/bin/Debug/SnapHTML.exe"), Path.Combine(Cartella, "SnapHTML.exe"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Cartella, True)
        ' Only starts that make a backup create this folder, hence the check.
        If Directory.Exists(PercorsoBak) Then Directory.Delete(PercorsoBak, True)
    End Sub

    ' Runs the program until its menu window shows; returns the windows that xwininfo lists then.
    Private Function Avvia() As String
        Dim avvio As New ProcessStartInfo("mono", "SnapHTML.exe") With {.WorkingDirectory = Cartella}
        avvio.Environment("MONO_IOMAP") = "all"
        ' A 12-hour clock before 10 o'clock, and the same hour at every start.
        avvio.Environment("LANG") = "en_US.UTF-8"
        avvio.Environment("LD_PRELOAD") = "/usr/lib/x86_64-linux-gnu/faketime/libfaketime.so.1"
        ' A frozen clock, so each start falls in the same hour, which the backup folder's suffix
        ' reflects.
        avvio.Environment("FAKETIME") = "@2026-12-15 09:30:00"
        Dim programma = Process.Start(avvio)
        Try
            ' Polling also ends if the program exits early, so a crash cannot hang the test.
            Do : Threading.Thread.Sleep(500) : Loop Until programma.HasExited OrElse Finestre().Contains(Titolo)
            Threading.Thread.Sleep(500)
            Return Finestre()
        Finally
            programma.Kill() : programma.WaitForExit()
            ' Waits for the window to close so a following start cannot see the old one.
            Do While Finestre().Contains(Titolo) : Threading.Thread.Sleep(100) : Loop
        End Try
    End Function

    Private Function Finestre() As String
        Using elenco = Process.Start(New ProcessStartInfo("xwininfo", "-root -tree") With {.RedirectStandardOutput = True})
            Return elenco.StandardOutput.ReadToEnd()
        End Using
    End Function

    <Fact>
    Public Sub AvvioApreIlMenu()
        Assert.Contains(Titolo, Avvia())
    End Sub

    <Fact>
    Public Sub BackupCopiaISorgentiPresentiUnaVoltaAllOra()
        File.WriteAllText(Path.Combine(Cartella, "Module1.vb"), "")
        File.WriteAllText(Path.Combine(Cartella, "SnapHTML.vbproj"), "")
        Assert.Contains("""Backup eseguito"":", Avvia())
        Dim ora = Assert.Single(Directory.GetDirectories(PercorsoBak))
        Assert.EndsWith("_09", ora)
        ' Only the source files present before the start are copied, not the executable.
        Assert.Equal({"Module1.vb", "SnapHTML.vbproj"}, Directory.GetFiles(ora).Select(AddressOf Path.GetFileName).OrderBy(Function(f) f))

        File.WriteAllText(Path.Combine(Cartella, "AssemblyInfo.vb"), "")
        ' A later start in the same frozen hour must make no backup and leave the existing folder
        ' untouched.
        Dim ancora = Avvia()
        Assert.Contains(Titolo, ancora)
        Assert.DoesNotContain("Backup eseguito", ancora)
        Assert.False(File.Exists(Path.Combine(ora, "AssemblyInfo.vb")))
    End Sub
End Class
