Imports Xunit

' Job 1, the start: one window with the Tasks links, the Autoplay Manager with the seeded handlers of
' the first tab, the silent update check through Updater.exe, and Escape to quit.
Public Class StartTests

    <Fact>
    Public Sub StartShowsTheHandlersOfTheFirstTabAndChecksForUpdates()
        Using program As New RunningProgram
            For Each link As String In New String() {"Autoplay Manager", "Disable Autoplay", "Autorun Cleanup", "Restore Backup", "About"}
                program.WaitFor(link)
            Next
            Assert.Contains("Updater: Autoplay Repair 1.0.0, checking http://downloads.example/apr/updates/apr_en.info", program.WaitForOutput("no update server is reachable"))
            ' MSOpenFolder comes first; below it the seeded default and the third party handler.
            program.Click("Audio files", 60, 35)
            program.WaitFor("Microsoft 'Open folder' Autoplay Handler.")
            Dim seen As String = ""
            For i As Integer = 1 To 2
                program.Key("Autoplay Repair", "Down")
                If program.Find("(Default Handler", False).Length > 0 Then seen &= "default "
                If program.Find("Third party Autoplay Eventhandler").Length > 0 Then seen &= "third party "
            Next
            Assert.Contains("default", seen)
            Assert.Contains("third party", seen)
            Assert.True(program.Quit(), "Escape did not end the program.")
        End Using
    End Sub

End Class
