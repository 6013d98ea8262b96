Imports System.IO
Imports Xunit

' Jobs 2 to 8, the Autoplay Manager, driven in the running program; results read back from the registry.
Public Class AutoplayManagerTests
    ''' <summary>
    ''' Both paths end in a backslash so that a key or handler name can be appended directly.
    ''' </summary>
    Const Handlers As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\Handlers\"
    Const EventHandlers As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlers\"
    ''' <summary>
    ''' The seeded third-party handler that the tests modify, send, remove and set as the default.
    ''' </summary>
    Const MediaBox As String = "MediaBoxPlayMusicOnArrival"
    Const ThirdParty As String = "Third party Autoplay Eventhandler"
    ' Pixels below the right-click of each item of the handler list's context menu.
    Const SetDefault As Integer = 31, SendTo As Integer = 56, Remove As Integer = 100, EraseCompletely As Integer = 119
    ''' <summary>
    ''' Step between items of the Send To submenu; SubmenuItem * 5 lands on the item that
    ''' SendToAddsTheHandlerToAnotherCategory expects to add the handler to PlayDVDMovieOnArrival.
    ''' </summary>
    Const SubmenuItem As Integer = 19

    ' Clicks through the tab's list until Details describes the handler so.
    Private Shared Function SelectHandler(ByVal program As RunningProgram, ByVal description As String, Optional ByVal tab As String = "Audio files") As Integer
        ' Rows are 38 pixels apart from y 35, so six rows from y 35 to 225 are tried; the y of the
        ' matching row is returned so callers can click or right-click that row again.
        For i As Integer = 0 To 5
            program.Click(tab, 60, 35 + 38 * i)
            ' Find with False matches part of a text, so the description need not be the whole
            ' Details text.
            If program.Find(description, False).Length > 0 Then Return 35 + 38 * i
        Next
        ' Fails the test when no row matches; the Return only satisfies the compiler.
        Assert.True(False, "No handler is described as " & description)
        Return 0
    End Function

    Private Shared Sub ChooseIcon(ByVal program As RunningProgram, ByVal dialog As String, ByVal index As Integer)
        program.Click("Icon >>")
        ' Clicks the icon file field, types the path of three.ico into it, and waits three seconds
        ' for the icons to load before choosing one.
        program.Click("Icon", 100, 30)
        program.Type(dialog, Path.Combine(RunningProgram.Root, "tests", "three.ico"))
        System.Threading.Thread.Sleep(3000)
        ' Icons are 34 pixels apart from y 62, so index 1 is clicked at y 96 and index 2 at y 130;
        ' the written DefaultIcon ends in ",1" or ",2" to match.
        program.Click("Icon", 72, 62 + 34 * index)
    End Sub

    Private Shared Sub Fill(ByVal program As RunningProgram, ByVal dialog As String, ByVal label As String, ByVal text As String)
        ' A click 120 pixels right of the label puts the caret in that label's field, so Type
        ' fills that field.
        program.Click(label, 120, 8)
        program.Type(dialog, text)
    End Sub

    Private Shared Function NewApplication(ByVal program As RunningProgram) As String
        ' The test assembly holds an icon, as programs on Windows do.
        Dim app As String = Path.Combine(program.Folder, "player.exe")
        ' A copy of the test assembly serves as the application; its icon is what the DefaultIcon
        ' ",0" in AddWritesACustomHandlerThatTheTabLists refers to.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AutoplayRepair.Tests.dll"), app)
        Return app
    End Function

    <Fact>
    Public Sub EachTabListsItsHandlersMSOpenFolderFirstAndF5Reloads()
        Using program As New RunningProgram
            ' A negative y reaches above the list onto the tab headers; the next click works in
            ' the Blank disc list, so this click has to bring up that tab.
            program.Click("Audio files", 235, -26)
            program.Click("Blank disc", 60, 35)
            program.WaitFor("Microsoft 'Open folder' Autoplay Handler.")
            SelectHandler(program, "Microsoft Autoplay Eventhandler.", "Blank disc")
            ' The third-party handler is not yet under HandleCDBurningOnArrival, so it may only
            ' appear after the outside import and F5.
            Assert.Equal(0, program.Find(ThirdParty).Length)
            File.WriteAllText(Path.Combine(program.Folder, "outside.reg"), "[" & EventHandlers & "HandleCDBurningOnArrival]" & vbCrLf & """" & MediaBox & """=""""" & vbCrLf)
            program.Regedit("/s """ & Path.Combine(program.Folder, "outside.reg") & """")
            program.Key("Autoplay Repair", "F5")
            SelectHandler(program, ThirdParty, "Blank disc")
            ' A text too long for the list shows whole in a tooltip, also when the pointer goes
            ' straight on from one such text to the next.
            Dim tooLong As String = "A handler whose action is far too long to be shown whole in the list, number "
            ' Adds handler Long2 to PlayDVDMovieOnArrival and gives it and
            ' MSPlayVideoFilesOnArrival actions that differ only in their last character, "2" and
            ' "1".
            File.WriteAllText(Path.Combine(program.Folder, "long.reg"), "[" & EventHandlers & "PlayDVDMovieOnArrival]" & vbCrLf & """Long2""=""""" & vbCrLf & "[" & Handlers & "Long2]" & vbCrLf &
                """Action""=""" & tooLong & "2""" & vbCrLf & "[" & Handlers & "MSPlayVideoFilesOnArrival]" & vbCrLf & """Action""=""" & tooLong & "1""" & vbCrLf)
            program.Regedit("/s """ & Path.Combine(program.Folder, "long.reg") & """")
            program.Click("Blank disc", 35, -10)
            ' Focuses the program's top-level window so that the pointer moves below produce hover
            ' tooltips.
            RunningProgram.Run("xdotool", "windowfocus " & program.WaitFor("Autoplay Repair", depth:=1))
            Dim dvd As String = program.WaitFor("DVD")
            ' Moves the pointer onto the DVD list's second row (y 73) and then its third (y 111),
            ' both 38 pixels apart as in SelectHandler.
            RunningProgram.Run("xdotool", "mousemove --window " & dvd & " 60 73")
            program.WaitFor(tooLong, 10, False)
            ' If the first tooltip shows the text ending in 1, the next row must show the one
            ' ending in 2, and the other way round; the row order is not assumed.
            Dim other As Integer = If(program.Find(tooLong & "1", False).Length > 0, 2, 1)
            RunningProgram.Run("xdotool", "mousemove --window " & dvd & " 60 111")
            program.WaitFor(tooLong & other, 10, False)
        End Using
    End Sub

    <Fact>
    Public Sub ModifyWritesActionProviderApplicationAndIcon()
        Using program As New RunningProgram
            Dim app As String = NewApplication(program)
            ' A double click on the third-party row opens the Modify dialog.
            program.Click("Audio files", 60, SelectHandler(program, ThirdParty), clicks:=2)
            Dim dialog As String = "Modify Autoplay Handler"
            Fill(program, dialog, "Action", "Play everything")
            Fill(program, dialog, "Provider", "Box Player")
            Fill(program, dialog, "Application", app)
            ' In the exported .reg text the inner quotes come back escaped, as checked below:
            ' /play \"%L\".
            Fill(program, dialog, "Arguments", "/play ""%L""")
            ChooseIcon(program, dialog, 2)
            program.Click("Apply")
            program.WaitGone(dialog)
            program.Quit()
            Dim handler As String = program.Registry(Handlers & MediaBox)
            Assert.Contains("""Action""=""Play everything""", handler)
            Assert.Contains("""Provider""=""Box Player""", handler)
            Assert.Contains("""DefaultIcon""=""" & Path.Combine(RunningProgram.Root, "tests", "three.ico") & ",2""", handler)
            ' The export includes subkeys, so the default value of the command subkey is found
            ' here next to the verb's own default value.
            Dim verb As String = program.Registry("HKEY_LOCAL_MACHINE\SOFTWARE\Classes\MediaBox.Media\shell\play")
            Assert.Contains("@=""Play everything""", verb)
            Assert.Contains("@=""" & app & " /play \""%L\""""", verb)
        End Using
    End Sub

    <Fact>
    Public Sub ModifyKeepsResourceValuesAndMicrosoftApplicationsLocked()
        Using program As New RunningProgram
            ' The first row of Audio files is the Microsoft handler, and Return opens Modify for
            ' the selected row.
            program.Click("Audio files", 60, 35)
            program.WaitFor("Microsoft 'Open folder' Autoplay Handler.")
            program.Key("Autoplay Repair", "Return")
            Dim dialog As String = "Modify Autoplay Handler"
            Fill(program, dialog, "Action", "Browse")
            Fill(program, dialog, "Application", "/usr/bin/true")
            ChooseIcon(program, dialog, 1)
            program.Click("Apply")
            program.WaitGone(dialog)
            program.Quit()
            Dim handler As String = program.Registry(Handlers & "MSOpenFolder")
            ' Action keeps its resource string although "Browse" was typed, and the Folder open
            ' command keeps its Explorer command although another application was typed; only the
            ' icon changes.
            Assert.Contains("""Action""=""@shell32.dll,-17167""", handler)
            Assert.Contains("three.ico,1""", handler)
            ' In .reg text a backslash is doubled, so \\ here stands for one backslash in the
            ' value.
            Assert.Contains("@=""%SystemRoot%\\Explorer.exe /idlist,%I,%L""", program.Registry("HKEY_LOCAL_MACHINE\SOFTWARE\Classes\Folder\shell\open\command"))
        End Using
    End Sub

    <Fact>
    Public Sub ModifyWithAMissingApplicationShowsTheMessageAndWritesNothing()
        Using program As New RunningProgram
            SelectHandler(program, ThirdParty)
            program.Key("Autoplay Repair", "Return")
            Dim dialog As String = "Modify Autoplay Handler"
            Fill(program, dialog, "Action", "Play everything")
            Fill(program, dialog, "Application", "/no/such/player.exe")
            program.Click("Apply")
            ' OK closes the message about the missing application, and Cancel leaves the dialog
            ' without writing.
            program.Click("OK")
            program.Click("Cancel")
            program.WaitGone(dialog)
            program.Quit()
            ' The seeded action "Play music" proves nothing was written.
            Assert.Contains("""Action""=""Play music""", program.Registry(Handlers & MediaBox))
        End Using
    End Sub

    <Fact>
    Public Sub ModifyTakesACommandOfOnlyTheApplication()
        Using program As New RunningProgram
            Dim app As String = NewApplication(program)
            ' Replaces the command with the bare application path, without arguments, before the
            ' handler is modified.
            File.WriteAllText(Path.Combine(program.Folder, "command.reg"), "[HKEY_LOCAL_MACHINE\SOFTWARE\Classes\MediaBox.Media\shell\play\command]" & vbCrLf & "@=""" & app & """" & vbCrLf)
            program.Regedit("/s """ & Path.Combine(program.Folder, "command.reg") & """")
            SelectHandler(program, ThirdParty)
            program.Key("Autoplay Repair", "Return")
            Dim dialog As String = "Modify Autoplay Handler"
            Fill(program, dialog, "Action", "Play everything")
            ChooseIcon(program, dialog, 1)
            program.Click("Apply")
            program.WaitGone(dialog)
            program.Quit()
            Assert.Contains("""Action""=""Play everything""", program.Registry(Handlers & MediaBox))
            ' The command of only the application is kept as it was.
            Assert.Contains("@=""" & app & """", program.Registry("HKEY_LOCAL_MACHINE\SOFTWARE\Classes\MediaBox.Media\shell\play\command"))
        End Using
    End Sub

    <Fact>
    Public Sub AddWritesACustomHandlerThatTheTabLists()
        Using program As New RunningProgram
            Dim app As String = NewApplication(program)
            program.Click("Add Handler")
            Dim dialog As String = "Create new Autoplay Handler"
            Fill(program, dialog, "Action", "Open with player")
            Fill(program, dialog, "Provider", "Player")
            ' x 290 reaches the browse button beside the Application field, which opens a file
            ' chooser titled Open.
            program.Click("Application", 290, 8)
            program.ChooseFile("Open", app)
            program.Click("Apply")
            program.WaitGone(dialog)
            SelectHandler(program, "Autoplay Handler created by Autoplay Repair.")
            program.Quit()
            Dim handlerKeys As String = program.Registry(Handlers)
            ' Case-insensitive: a key named autoplaycustomhandler_ plus 14 digits whose section
            ' holds the action before the next "[", so the action must belong to that key.
            Assert.Matches("(?i)\\autoplaycustomhandler_\d{14}\][^[]*""Action""=""Open with player""", handlerKeys)
            Assert.Contains("""InvokeProgID""=""APR_MediaHandlers""", handlerKeys)
            Assert.Contains("""DefaultIcon""=""" & app & ",0""", handlerKeys)
            ' The new handler is registered under PlayMusicFilesOnArrival because it was added on
            ' the Audio files tab.
            Assert.Matches("""AutoPlayCustomHandler_\d{14}""=""""", program.Registry(EventHandlers & "PlayMusicFilesOnArrival"))
            ' The export of shell includes the command subkey, whose default value is the
            ' application followed by a quoted "%L".
            Assert.Contains("@=""" & app & " \""%L\""""", program.Registry("HKEY_LOCAL_MACHINE\SOFTWARE\Classes\APR_MediaHandlers\shell"))
        End Using
    End Sub

    <Fact>
    Public Sub SetAsDefaultMovesTheMark()
        Using program As New RunningProgram
            Dim y As Integer = SelectHandler(program, ThirdParty)
            ' Right-clicks the handler's row and picks the Set as default item 31 pixels below the
            ' click.
            program.Menu("Audio files", 60, y, SetDefault)
            program.WaitFor("(Default Handler", 10, False)
            program.Quit()
            ' The default is stored per user, under HKCU, as event name mapped to handler name.
            Assert.Contains("""PlayMusicFilesOnArrival""=""" & MediaBox & """", program.Registry("HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlersDefaultSelection"))
        End Using
    End Sub

    <Fact>
    Public Sub SendToAddsTheHandlerToAnotherCategory()
        Using program As New RunningProgram
            Dim y As Integer = SelectHandler(program, ThirdParty)
            program.Menu("Audio files", 60, y, SendTo, SubmenuItem * 5)
            program.Quit()
            Assert.Contains("""" & MediaBox & """", program.Registry(EventHandlers & "PlayDVDMovieOnArrival"))
        End Using
    End Sub

    <Fact>
    Public Sub RemoveAsksAndTakesTheHandlerFromThisCategoryOnly()
        Using program As New RunningProgram
            SelectHandler(program, ThirdParty)
            ' The Delete key asks first; No must leave everything as it was, which the assertions
            ' below confirm together with the later Remove.
            program.Key("Autoplay Repair", "Delete")
            program.Click("No")
            program.Menu("Audio files", 60, SelectHandler(program, ThirdParty), Remove)
            program.Click("Yes")
            program.Quit()
            ' Removal takes the handler out of PlayMusicFilesOnArrival only; it stays under
            ' PlayCDAudioOnArrival and its own Handlers key keeps its action.
            Assert.DoesNotContain(MediaBox, program.Registry(EventHandlers & "PlayMusicFilesOnArrival"))
            Assert.Contains(MediaBox, program.Registry(EventHandlers & "PlayCDAudioOnArrival"))
            Assert.Contains("""Action""=""Play music""", program.Registry(Handlers & MediaBox))
        End Using
    End Sub

    <Fact>
    Public Sub EraseTakesACustomHandlerFromEverywhere()
        Using program As New RunningProgram
            Dim app As String = NewApplication(program)
            program.Click("Add Handler")
            program.Click("Application", 290, 8)
            program.ChooseFile("Open", app)
            program.Click("Apply")
            program.WaitGone("Create new Autoplay Handler")
            Dim y As Integer = SelectHandler(program, "Autoplay Handler created by Autoplay Repair.")
            ' Sending the new handler to the first submenu item puts it under a second event, so
            ' Erase must clear it from more than one place.
            program.Menu("Audio files", 60, y, SendTo, SubmenuItem)
            program.Menu("Audio files", 60, y, EraseCompletely)
            program.Click("Yes")
            program.Quit()
            ' Key names are compared in lower case so the check does not depend on how the export
            ' spells their case.
            Assert.DoesNotContain("AutoPlayCustomHandler_", program.Registry(EventHandlers))
            Assert.DoesNotContain("autoplaycustomhandler_", program.Registry(Handlers).ToLower())
            Assert.DoesNotContain("autoplaycustomhandler_", program.Registry("HKEY_LOCAL_MACHINE\SOFTWARE\Classes\APR_MediaHandlers").ToLower())
        End Using
    End Sub

End Class
