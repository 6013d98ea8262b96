Imports System.IO
Imports Xunit

' Job 14, About: Check for Updates through Updater.exe, the check box that turns the update check at
' start off, and the links whose addresses no handler on this machine takes.
Public Class AboutTests
    Const UpdateCheck As String = "Updater: Autoplay Repair "

    ''' <summary>
    ''' Counts non-overlapping occurrences by how much the text shrinks when all of them are
    ''' removed: "ab ab" with "ab" gives (5 - 1) \ 2 = 2.
    ''' </summary>
    Private Shared Function Count(ByVal text As String, ByVal part As String) As Integer
        Return (text.Length - text.Replace(part, "").Length) \ part.Length
    End Function

    ' The links' label lists Web site, Check for Updates and Feedback on its lines 2, 5 and 8.
    Private Shared Sub ClickLink(ByVal program As RunningProgram, ByVal line As Integer)
        program.Click("Web site:", 30, 8 + 13 * (line - 1), exact:=False)
    End Sub

    <Fact>
    Public Sub CheckForUpdatesRunsTheUpdaterOrSaysItIsMissing()
        Using program As New RunningProgram
            ' The check at start is the first Updater run, so the link click below should make the
            ' count exactly 2.
            program.WaitForOutput("no update server is reachable")
            program.Click("About", 10, 8)
            ClickLink(program, 5)
            ' Polls every 300 ms for up to 20 seconds, because the updater runs as a separate
            ' process whose output arrives later.
            Dim deadline As Date = Date.Now.AddSeconds(20)
            Do Until Count(program.Output, UpdateCheck) = 2 OrElse Date.Now > deadline
                Threading.Thread.Sleep(300)
            Loop
            Assert.Equal(2, Count(program.Output, UpdateCheck))
            Dim updater As String = Path.Combine(RunningProgram.ProgramFolder, "Updater.exe")
            ' With Updater.exe moved away the link finds nothing to start, and the program answers
            ' with a message that OK closes; Finally puts the file back so later tests still find
            ' the updater.
            File.Move(updater, updater & ".away")
            Try
                ClickLink(program, 5)
                program.Click("OK")
            Finally
                File.Move(updater & ".away", updater)
            End Try
            ' No third run may appear while the updater was missing.
            Assert.Equal(2, Count(program.Output, UpdateCheck))
        End Using
    End Sub

    <Fact>
    Public Sub TheCheckBoxTurnsTheUpdateCheckAtStartOff()
        Using program As New RunningProgram
            program.Click("About", 10, 8)
            program.Click("Check for Updates")
            ' Quit has to succeed before the saved setting can be read from the registry.
            Assert.True(program.Quit())
            Assert.Contains("""AllowAutoUpdate""=""False""", program.Registry("HKEY_CURRENT_USER\Software\APR"))
            ' A second run in the same folder keeps the registry of the first, and it gets five
            ' seconds in which any update check at start would print.
            Using again As New RunningProgram(program.Folder)
                Threading.Thread.Sleep(5000)
                Assert.DoesNotContain(UpdateCheck, again.Output)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub WebSiteAndFeedbackAnswerWithTheCodesOwnMessage()
        Using program As New RunningProgram
            program.Click("About", 10, 8)
            ClickLink(program, 2)
            program.Click("OK")
            ClickLink(program, 8)
            program.Click("OK")
        End Using
    End Sub

End Class
