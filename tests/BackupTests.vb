Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

' Jobs 9, 12 and 13: the backups that regedit writes into the program's Backups folder and Restore
' Backup, driven in the running program.
Public Class BackupTests
    ''' <summary>
    ''' The folder belongs to the program's install folder, shared by every run, which is why
    ''' NewProgram deletes it first.
    ''' </summary>
    Shared ReadOnly Backups As String = Path.Combine(RunningProgram.ProgramFolder, "Backups")
    Const EventHandlers As String = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlers\PlayMusicFilesOnArrival"
    ' Pixels below the right-click of each item of the backup list's context menu.
    Const RestoreItem As Integer = 13, View As Integer = 32, DeleteItem As Integer = 51, OpenFolder As Integer = 76

    ' The backups named as Make_Backup names them, once regedit has written them.
    Private Shared Function BackupFiles(ByVal count As Integer) As String()
        Dim deadline As Date = Date.Now.AddSeconds(20)
        Dim names As String() = {}
        ' Waits up to 20 seconds, polling every 300 ms, for at least count files; it returns
        ' whatever is there when time runs out, and callers assert the count.
        Do
            names = ListBackups()
            If names.Length >= count Then Exit Do
            Threading.Thread.Sleep(300)
        Loop Until Date.Now > deadline
        For Each name As String In names
            ' Each name is six two-digit groups, then the root HKLM or HKCU, then a word naming
            ' the key.
            Assert.Matches("^\d\d-\d\d-\d\d_\d\d-\d\d-\d\d_HK(LM|CU)-\w+\.reg$", name)
        Next
        Return names
    End Function

    Private Shared Function ListBackups() As String()
        If Not Directory.Exists(Backups) Then Return New String() {}
        Return Array.ConvertAll(Directory.GetFiles(Backups, "*.reg"), Function(f) Path.GetFileName(f))
    End Function

    Private Shared Function NewProgram() As RunningProgram
        ' Starting without backups keeps the counts and list positions from depending on earlier
        ' tests.
        If Directory.Exists(Backups) Then Directory.Delete(Backups, True)
        Return New RunningProgram
    End Function

    ' Backs up the handlers and gives the name of the backup that matches the pattern.
    Private Shared Function BackupHandlers(ByVal program As RunningProgram, ByVal pattern As String) As String
        program.Click("Backup Handlers")
        ' OK closes the program's message; BackupFiles(2) then waits for both exported files
        ' before the pattern picks one.
        program.Click("OK")
        BackupFiles(2)
        Return Path.GetFileName(Directory.GetFiles(Backups, pattern)(0))
    End Function

    ' The item of the backup list that holds this file.
    Private Shared Function ItemOf(ByVal fileName As String) As Integer
        ' Items are 38 pixels apart below a 28-pixel header, clicked 19 pixels into the item; this
        ' assumes the list shows files in the order Directory.GetFiles gives them.
        Return 28 + 19 + 38 * Array.IndexOf(ListBackups(), fileName)
    End Function

    <Fact>
    Public Sub BackupHandlersExportsEventHandlersAndHandlers()
        Using program As RunningProgram = NewProgram()
            Dim handlersFile As String = BackupHandlers(program, "*_HKLM-handlers.reg")
            Dim names As String = String.Join(" ", BackupFiles(2)).ToLower()
            Assert.Contains("_hklm-eventhandlers.reg", names)
            Assert.Contains("_hklm-handlers.reg", names)
            Dim eventHandlersFile As String = Directory.GetFiles(Backups, "*eventhandlers.reg")(0)
            Assert.Contains("""MediaBoxPlayMusicOnArrival""=""""", File.ReadAllText(eventHandlersFile))
            Assert.Contains("""Action""=""Play music""", File.ReadAllText(Path.Combine(Backups, handlersFile)))
        End Using
    End Sub

    <Fact>
    Public Sub BackupAutorunsExportsTheSectionsThatHoldAnything()
        Using program As RunningProgram = NewProgram()
            ' A section whose key is missing, here Run Once (HKLM), is left out.
            Directory.Delete(Path.Combine(program.Folder, "machine", "LocalMachine", "software", "microsoft", "windows", "currentversion", "runonce"), True)
            program.Click("Autorun Cleanup", 10, 8)
            program.Click("Backup Autoruns")
            program.Click("OK")
            Dim names As String = String.Join(" ", BackupFiles(3)).ToLower()
            Assert.Contains("_hklm-run.reg", names)
            Assert.Contains("_hkcu-run.reg", names)
            Assert.Contains("_hkcu-runonce.reg", names)
            Assert.Equal(3, BackupFiles(3).Length)
        End Using
    End Sub

    <Fact>
    Public Sub RestoreAsksThenImportsTheBackup()
        Using program As RunningProgram = NewProgram()
            Dim backup As String = BackupHandlers(program, "*eventhandlers.reg")
            ' Removes the second Audio files row, the seeded third-party handler, through the menu
            ' item 100 pixels below the click, so the backup later has something to restore.
            program.Menu("Audio files", 60, 35 + 38, 100)
            program.Click("Yes")
            program.Settle()
            Dim removed As String = program.Registry(EventHandlers)
            program.Click("Restore Backup", 10, 8)
            program.Menu("Restore Backup", 60, ItemOf(backup), RestoreItem, depth:=3)
            program.Click("No")
            program.Settle()
            ' Answering No must leave the key exactly as it was after the removal.
            Assert.Equal(removed, program.Registry(EventHandlers))
            program.Menu("Restore Backup", 60, ItemOf(backup), RestoreItem, depth:=3)
            program.Click("Yes")
            program.Settle()
            Assert.Contains("""MediaBoxPlayMusicOnArrival""=""""", program.Registry(EventHandlers))
            Assert.DoesNotContain("MediaBoxPlayMusicOnArrival", removed)
        End Using
    End Sub

    <Fact>
    Public Sub ViewOpenFolderAndDeleteTheBackup()
        Using program As RunningProgram = NewProgram()
            Dim backup As String = BackupHandlers(program, "*_HKLM-handlers.reg")
            program.Click("Restore Backup", 10, 8)
            program.Menu("Restore Backup", 60, ItemOf(backup), View, depth:=3)
            Assert.Contains("[HKEY_LOCAL_MACHINE", program.WaitForOutput("notepad: "))
            program.Menu("Restore Backup", 60, ItemOf(backup), OpenFolder, depth:=3)
            Assert.Contains("  " & backup, program.WaitForOutput("explorer: "))
            program.Menu("Restore Backup", 60, ItemOf(backup), DeleteItem, depth:=3)
            program.Click("Yes")
            ' The file must be gone straight after Yes.
            Assert.False(File.Exists(Path.Combine(Backups, backup)))
        End Using
    End Sub

End Class
