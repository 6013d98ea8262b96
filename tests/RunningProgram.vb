Imports System.Diagnostics
Imports System.IO
Imports System.Text
Imports System.Threading
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Starts the real program the README's way (start.sh) on a registry folder of the test's own and
' drives it on the X display with xdotool, as a user would. Each control is an X window named
' after its text, so controls are found by their text.
Public Class RunningProgram
    Implements IDisposable

    Public Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
    Public Shared ReadOnly ProgramFolder As String = Path.Combine(Root, "src", "bin", "Debug", "net48")
    Shared ReadOnly RootWindow As String = Run("xdotool", "search --maxdepth 0 --name """"").Trim()
    Public ReadOnly Folder As String
    Private ReadOnly ownFolder As Boolean
    Private ReadOnly app As Process
    Private ReadOnly log As New StringBuilder

    ' Starts the program on a new registry folder, or on the folder of an earlier start.
    Public Sub New(Optional ByVal folder As String = Nothing)
        ownFolder = folder Is Nothing
        Me.Folder = If(folder, Path.Combine(Path.GetTempPath(), "apr-" & Guid.NewGuid().ToString("N")))
        Directory.CreateDirectory(Path.Combine(Me.Folder, "home"))
        Dim info As ProcessStartInfo = Tool("bash", Path.Combine(Root, "start.sh"))
        app = Process.Start(info)
        AddHandler app.OutputDataReceived, AddressOf Logged
        AddHandler app.ErrorDataReceived, AddressOf Logged
        app.BeginOutputReadLine()
        app.BeginErrorReadLine()
        WaitFor("Autoplay Repair", 180, depth:=1)
        Thread.Sleep(1500)
    End Sub

    ' A process with this test's registry folder, and the packages of the user who runs the tests.
    Private Function Tool(ByVal program As String, ByVal arguments As String) As ProcessStartInfo
        Dim info As New ProcessStartInfo(program, arguments)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        info.EnvironmentVariables("NUGET_PACKAGES") = If(Environment.GetEnvironmentVariable("NUGET_PACKAGES"), Path.Combine(Environment.GetEnvironmentVariable("HOME"), ".nuget", "packages"))
        info.EnvironmentVariables("DOTNET_CLI_HOME") = Environment.GetEnvironmentVariable("HOME")
        info.EnvironmentVariables("HOME") = Path.Combine(Folder, "home")
        info.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(Folder, "machine")
        Return info
    End Function

    Private Sub Logged(ByVal sender As Object, ByVal e As DataReceivedEventArgs)
        SyncLock log
            log.AppendLine(e.Data)
        End SyncLock
    End Sub

    ' What the program and the stand-ins it ran have printed.
    Public ReadOnly Property Output As String
        Get
            SyncLock log
                Return log.ToString()
            End SyncLock
        End Get
    End Property

    Public Function WaitForOutput(ByVal text As String, Optional ByVal seconds As Integer = 20) As String
        Dim deadline As Date = Date.Now.AddSeconds(seconds)
        Do Until Output.Contains(text) OrElse Date.Now > deadline
            Thread.Sleep(200)
        Loop
        Return Output
    End Function

    Public Shared Function Run(ByVal program As String, ByVal arguments As String) As String
        Dim p As Process = Process.Start(New ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        p.StandardError.ReadToEndAsync()
        Dim text As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return text
    End Function

    ' The visible X windows whose name is this text, or holds it where exact is False.
    ' depth limits the search to windows that many levels below the root: 1 for the top-level windows,
    ' 3 for the panels of the main window.
    Public Function Find(ByVal name As String, Optional ByVal exact As Boolean = True, Optional ByVal depth As Integer = 0) As String()
        Dim pattern As New StringBuilder(If(exact, "^", ""))
        For Each c As Char In name
            If ".[]()*+?{}|^$\".IndexOf(c) >= 0 Then pattern.Append("\")
            pattern.Append(c)
        Next
        Return Run("xdotool", "search --onlyvisible " & If(depth > 0, "--maxdepth " & depth & " ", "") & "--name """ & pattern.Append(If(exact, "$", "")).ToString().Replace("""", "\""") & """").Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Public Function WaitFor(ByVal name As String, Optional ByVal seconds As Integer = 20, Optional ByVal exact As Boolean = True, Optional ByVal depth As Integer = 0) As String
        Dim deadline As Date = Date.Now.AddSeconds(seconds)
        Do
            Dim found As String() = Find(name, exact, depth)
            If found.Length > 0 Then Return found(0)
            Assert.False(app.HasExited, "The program ended:" & vbLf & Output)
            Thread.Sleep(300)
        Loop Until Date.Now > deadline
        Assert.True(False, "No window '" & name & "' appeared:" & vbLf & Output)
        Return Nothing
    End Function

    Public Sub WaitGone(ByVal name As String)
        Dim deadline As Date = Date.Now.AddSeconds(20)
        Do While Find(name).Length > 0
            Assert.True(Date.Now < deadline, "The window '" & name & "' stayed.")
            Thread.Sleep(300)
        Loop
    End Sub

    ' Clicks the window with this text at x, y within it.
    Public Sub Click(ByVal name As String, Optional ByVal x As Integer = 5, Optional ByVal y As Integer = 5, Optional ByVal button As Integer = 1, Optional ByVal clicks As Integer = 1, Optional ByVal depth As Integer = 0, Optional ByVal exact As Boolean = True)
        Run("xdotool", "mousemove --window " & WaitFor(name, exact:=exact, depth:=depth) & " " & x & " " & y & " click --repeat " & clicks & " " & button)
        Thread.Sleep(800)
    End Sub

    ' Drags with the left button from x, y to x, toY in the window with this text.
    Public Sub Drag(ByVal name As String, ByVal x As Integer, ByVal y As Integer, ByVal toY As Integer, Optional ByVal depth As Integer = 0)
        Dim window As String = WaitFor(name, depth:=depth)
        Run("xdotool", "mousemove --window " & window & " " & x & " " & y & " mousedown 1")
        For i As Integer = 1 To 8
            Run("xdotool", "mousemove --window " & window & " " & x & " " & (y + (toY - y) * i \ 8))
            Thread.Sleep(150)
        Next
        Run("xdotool", "mouseup 1")
        Thread.Sleep(1500)
    End Sub

    ' Right-clicks the window with this text at x, y and clicks the context menu's item that lies
    ' item pixels below the pointer, then the submenu's item that lies subitem pixels below that.
    Public Sub Menu(ByVal name As String, ByVal x As Integer, ByVal y As Integer, ByVal item As Integer, Optional ByVal subitem As Integer = -1, Optional ByVal depth As Integer = 0)
        Click(name, x, y, 3, depth:=depth)
        Run("xdotool", "mousemove_relative 20 " & item & " click 1")
        Thread.Sleep(800)
        If subitem < 0 Then Return
        Run("xdotool", "mousemove_relative 280 0")
        Run("xdotool", "mousemove_relative 0 " & subitem & " click 1")
        Thread.Sleep(800)
    End Sub

    ' Sends keys to the window under the pointer, in the top-level window with this text. Without a
    ' window manager the keyboard goes where the pointer is only while the root window has it.
    Public Sub Key(ByVal window As String, ByVal ParamArray keys As String())
        WaitFor(window, depth:=1)
        Run("xdotool", "windowfocus " & RootWindow)
        Run("xdotool", "key --delay 150 " & String.Join(" ", keys))
        Thread.Sleep(800)
    End Sub

    ' Types into the control that was clicked last, replacing its text.
    Public Sub Type(ByVal window As String, ByVal text As String)
        Key(window, "ctrl+a")
        Run("xdotool", "type --delay 30 """ & text.Replace("""", "\""") & """")
        Thread.Sleep(500)
    End Sub

    ' Picks this file in the file dialog with this title.
    Public Sub ChooseFile(ByVal dialog As String, ByVal file As String)
        Click("File name:", 150, 10)
        Type(dialog, file)
        Key(dialog, "Return")
    End Sub

    ' Presses Escape once Mono has written the registry changes to disk and tells whether the
    ' program ended. Under Mono without a window manager, the keyboard may no
    ' longer reach the program once a dialog has closed; Dispose then ends it.
    Public Function Quit() As Boolean
        Settle()
        Key("Autoplay Repair", "Escape")
        Return app.WaitForExit(5000)
    End Function

    ' Waits until Mono has written the program's registry changes to disk.
    Public Sub Settle()
        Thread.Sleep(4000)
    End Sub

    ' Runs the regedit stand-in on this test's registry.
    Public Function Regedit(ByVal arguments As String) As Integer
        Dim p As Process = Process.Start(Tool("mono", Path.Combine(Root, "stubs", "bin", "regedit.exe") & " " & arguments))
        p.WaitForExit()
        Return p.ExitCode
    End Function

    ' The key and its subkeys as the regedit stand-in exports them, or "" where the key is missing.
    Public Function Registry(ByVal key As String) As String
        Dim file As String = Path.Combine(Folder, "export.reg")
        If Regedit("/e """ & file & """ """ & key.TrimEnd("\"c) & """") <> 0 Then Return ""
        Return System.IO.File.ReadAllText(file)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not app.HasExited Then app.Kill()
        app.WaitForExit()
        If ownFolder Then Directory.Delete(Folder, True)
    End Sub

End Class
