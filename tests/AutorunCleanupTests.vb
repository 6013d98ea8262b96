Imports System.IO
Imports Xunit

' Jobs 10 and 11, Disable Autoplay and Autorun Cleanup, driven in the running program; results read
' back from the registry and from what the stand-ins printed.
Public Class AutorunCleanupTests
    Const Panel As String = "Autorun Cleanup"
    Const HkcuRun As String = "HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Run"
    ' Pixels below the right-click of each item of the tree's context menu.
    Const AddNew As Integer = 13, Edit As Integer = 32, DeleteEntry As Integer = 51, MoveToDeleted As Integer = 70
    Const RunEntry As Integer = 95, Explore As Integer = 114, Properties As Integer = 133, ClearAll As Integer = 152

    ' The tree's rows in the panel: 0 Run (HKLM), 1 its entry, 2 Run Once (HKLM), 3 Run (HKCU),
    ' 4 Notes, 5 Run Once (HKCU), 6 Cleanup, 7 Deleted Entries.
    Private Shared Function Row(ByVal index As Integer) As Integer
        ' Rows are 16 pixels apart from y 39; Row(4), the Notes entry, is at y 103.
        Return 39 + 16 * index
    End Function

    Private Shared Function ShowAutorun() As RunningProgram
        Dim program As New RunningProgram
        ' The panel's button is clicked at 10, 8, and the returned program already shows Autorun
        ' Cleanup.
        program.Click(Panel, 10, 8)
        Return program
    End Function

    <Fact>
    Public Sub DisableAutoplayAppliesTheUncheckedDrivesAsAMaskAndDefaultClearsIt()
        Using program As New RunningProgram
            program.Click("Disable Autoplay", 10, 8)
            ' The seeded mask leaves A: and B: unchecked; C: is unchecked here.
            program.Click("Disable Autoplay", 23, 74, depth:=3)
            program.Click("Apply")
            ' Settle lets the write finish before the registry is read while the program still
            ' runs.
            program.Settle()
            Dim policy As String = "HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Policies\Explorer"
            Assert.Contains("""NoDriveAutoRun""=hex:07,00,00,00", program.Registry(policy))
            program.Click("Default")
            program.Quit()
            Assert.Contains("""NoDriveAutoRun""=hex:00,00,00,00", program.Registry(policy))
        End Using
    End Sub

    <Fact>
    Public Sub TheTreeListsTheSectionsAndF5RereadsThem()
        Using program As RunningProgram = ShowAutorun()
            File.WriteAllText(Path.Combine(program.Folder, "outside.reg"), "[HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce]" & vbCrLf & """Tray""=""C:\\Tools\\tray.exe""" & vbCrLf)
            program.Regedit("/s """ & Path.Combine(program.Folder, "outside.reg") & """")
            ' A tree row is selected before F5 is sent to the window.
            program.Click(Panel, 80, Row(0), depth:=3)
            program.Key("Autoplay Repair", "F5")
            ' After F5 the new Tray entry sits under Run Once (HKLM) as row 3, pushing Run (HKCU)
            ' down; so this deletes Tray, and Notes must survive.
            program.Menu(Panel, 80, Row(3), DeleteEntry, depth:=3)
            program.Click("Yes")
            program.Quit()
            Assert.DoesNotContain("Tray", program.Registry("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce"))
            Assert.Contains("""Notes""=""C:\\Tools\\notes.exe""", program.Registry(HkcuRun))
        End Using
    End Sub

    <Fact>
    Public Sub AddNewTakesTheChosenFileAndAsksBeforeOverwriting()
        Using program As RunningProgram = ShowAutorun()
            Dim notes As String = Path.Combine(program.Folder, "Notes.exe")
            File.WriteAllText(notes, "")
            program.Click(Panel, 80, Row(3), depth:=3)
            ' Insert on the Run (HKCU) section adds the chosen file; Notes.exe clashes with the
            ' existing Notes entry, so the program asks before overwriting.
            program.Key("Autoplay Repair", "Insert")
            program.ChooseFile("Choose a file...", notes)
            program.Click("No")
            program.Settle()
            ' After No the old command is still there.
            Assert.Contains("""Notes""=""C:\\Tools\\notes.exe""", program.Registry(HkcuRun))
            program.Menu(Panel, 80, Row(3), AddNew, depth:=3)
            program.ChooseFile("Choose a file...", notes)
            program.Click("Yes")
            program.Quit()
            ' After Yes the entry holds the chosen file's path.
            Assert.Contains("""Notes""=""" & notes & """", program.Registry(HkcuRun))
        End Using
    End Sub

    <Fact>
    Public Sub EditRenamesTheEntryAndChangesItsCommand()
        Using program As RunningProgram = ShowAutorun()
            ' A double click on the Notes row opens the Edit dialog; its fields are clicked 25
            ' pixels under their labels.
            program.Click(Panel, 80, Row(4), clicks:=2, depth:=3)
            program.Click("Description", 60, 25)
            program.Type("Edit Registry entry", "Notepad")
            program.Click("Path", 60, 25)
            program.Type("Edit Registry entry", "C:\Tools\notepad.exe /tray")
            program.Click("Apply")
            program.WaitGone("Edit Registry entry")
            program.Quit()
            Dim run As String = program.Registry(HkcuRun)
            Assert.Contains("""Notepad""=""C:\\Tools\\notepad.exe /tray""", run)
            ' Editing renames the value, so the old name is gone.
            Assert.DoesNotContain("""Notes""", run)
        End Using
    End Sub

    <Fact>
    Public Sub DeleteMoveToDeletedEntriesAndClearAll()
        Using program As RunningProgram = ShowAutorun()
            program.Menu(Panel, 80, Row(4), DeleteEntry, depth:=3)
            program.Click("Yes")
            ' Without Notes, Cleanup is row 5 and Deleted Entries row 6.
            program.Menu(Panel, 80, Row(5), MoveToDeleted, depth:=3)
            program.Settle()
            Assert.DoesNotContain("Notes", program.Registry(HkcuRun))
            ' HkcuRun & "Once" is the RunOnce key of the current user.
            Assert.DoesNotContain("Cleanup", program.Registry(HkcuRun & "Once"))
            Assert.Contains("""Cleanup""=""C:\\Tools\\cleanup.exe /once""", program.Registry("HKEY_CURRENT_USER\Software\APR\DeletedEntries"))
            ' After the move the tree is Run, its entry, Run Once, Run (HKCU), Run Once (HKCU),
            ' then Deleted Entries at row 5, so Clear All acts on that section.
            program.Menu(Panel, 80, Row(5), ClearAll, depth:=3)
            program.Click("Yes")
            program.Quit()
            Assert.DoesNotContain("Cleanup", program.Registry("HKEY_CURRENT_USER\Software\APR\DeletedEntries"))
        End Using
    End Sub

    <Fact>
    Public Sub RunExploreAndPropertiesHandTheEntryOn()
        Using program As RunningProgram = ShowAutorun()
            Dim notepad As String = Path.Combine(RunningProgram.Root, "stubs", "bin", "notepad.exe")
            Dim text As String = Path.Combine(program.Folder, "readme.txt")
            File.WriteAllText(text, "Hello from the Run entry")
            File.WriteAllText(Path.Combine(program.Folder, "viewer.reg"), "[HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce]" & vbCrLf & """Viewer""=""" & notepad & " " & text & """" & vbCrLf)
            program.Regedit("/s """ & Path.Combine(program.Folder, "viewer.reg") & """")
            program.Click(Panel, 80, Row(0), depth:=3)
            program.Key("Autoplay Repair", "F5")
            ' Viewer is the entry of Run Once (HKLM).
            Dim viewer As Integer = Row(3)
            program.Menu(Panel, 80, viewer, RunEntry, depth:=3)
            Assert.Contains("Hello from the Run entry", program.WaitForOutput("Hello from the Run entry"))
            program.Menu(Panel, 80, viewer, Explore, depth:=3)
            program.WaitForOutput("explorer: ")
            program.Menu(Panel, 80, viewer, Properties, depth:=3)
            ' Properties hands on the program part of the command, without the readme argument.
            Assert.Contains("ShellExecuteEx: properties " & notepad, program.WaitForOutput("ShellExecuteEx"))
        End Using
    End Sub

    <Fact>
    Public Sub DraggingAnEntryOntoAnotherSectionMovesIt()
        Using program As RunningProgram = ShowAutorun()
            ' Dragging Notes (row 4) onto Run (HKLM) (row 0) moves the value between the two keys.
            program.Drag(Panel, 80, Row(4), Row(0), depth:=3)
            program.Quit()
            Assert.DoesNotContain("Notes", program.Registry(HkcuRun))
            Assert.Contains("""Notes""=""C:\\Tools\\notes.exe""", program.Registry("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Run"))
        End Using
    End Sub

End Class
