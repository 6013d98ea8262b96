' Stand-in for the Windows programs that Autoplay Repair starts through Shell, which don't exist
' under Mono on Linux. One program serves them all by the name it was started under:
'   regedit.exe /e file key   writes the key and its subkeys to a .reg file (Mono's registry)
'   regedit.exe /s file       imports such a file into Mono's registry
'   notepad.exe file          prints the file
'   explorer.exe folder       prints the folder and what it holds
'   Updater.exe *fields*      the maker's update program, whose server can't be had: prints what it
'                             was asked to check, and that no update server is reachable
Imports System.IO
Imports System.Text
Imports Microsoft.Win32

Module Program

    Function Main(ByVal args As String()) As Integer
        Dim name As String = Path.GetFileNameWithoutExtension(Environment.GetCommandLineArgs()(0)).ToLower()
        Select Case name
            Case "regedit"
                If args.Length = 3 AndAlso args(0).ToLower() = "/e" Then Return Export(args(1), args(2))
                If args.Length = 2 AndAlso args(0).ToLower() = "/s" Then Return Import(args(1))
                Console.Error.WriteLine("regedit: usage: regedit.exe /e file key | regedit.exe /s file")
                Return 2
            Case "notepad"
                Console.WriteLine("notepad: " & args(0))
                Console.WriteLine(File.ReadAllText(args(0)))
            Case "explorer"
                Console.WriteLine("explorer: " & args(0))
                If Directory.Exists(args(0)) Then
                    For Each entry As String In Directory.GetFileSystemEntries(args(0))
                        Console.WriteLine("  " & Path.GetFileName(entry))
                    Next
                End If
            Case "updater"
                Dim fields As String() = String.Join(" ", args).Split("*"c)
                Console.WriteLine("Updater: " & fields(5) & " " & fields(8) & ", checking " & fields(1) & fields(2))
                Console.WriteLine("Updater: no update server is reachable.")
                Return 1
        End Select
        Return 0
    End Function

    Function OpenKey(ByVal fullName As String, ByVal create As Boolean) As RegistryKey
        Dim parts As String() = fullName.Split(New Char() {"\"c}, 2)
        Dim root As RegistryKey
        Select Case parts(0).ToUpper()
            Case "HKEY_LOCAL_MACHINE", "HKLM" : root = Registry.LocalMachine
            Case "HKEY_CURRENT_USER", "HKCU" : root = Registry.CurrentUser
            Case "HKEY_CLASSES_ROOT" : root = Registry.ClassesRoot
            Case "HKEY_USERS" : root = Registry.Users
            Case Else : Throw New ArgumentException("Unknown registry root: " & parts(0))
        End Select
        If parts.Length = 1 Then Return root
        If create Then Return root.CreateSubKey(parts(1))
        Return root.OpenSubKey(parts(1))
    End Function

    Function Export(ByVal fileName As String, ByVal keyName As String) As Integer
        Dim key As RegistryKey = OpenKey(keyName, False)
        If key Is Nothing Then
            Console.Error.WriteLine("regedit: the key " & keyName & " does not exist.")
            Return 1
        End If
        Dim text As New StringBuilder("Windows Registry Editor Version 5.00" & vbCrLf)
        ExportKey(key, keyName.TrimEnd("\"c), text)
        File.WriteAllText(fileName, text.ToString(), Encoding.Unicode)
        Return 0
    End Function

    Sub ExportKey(ByVal key As RegistryKey, ByVal keyName As String, ByVal text As StringBuilder)
        text.Append(vbCrLf & "[" & keyName & "]" & vbCrLf)
        For Each valueName As String In key.GetValueNames()
            Dim data As Object = key.GetValue(valueName)
            Dim line As String = If(valueName = "", "@", Quote(valueName)) & "="
            ' Every value kind other than binary and DWORD is written here as a quoted string,
            ' while Windows regedit writes expandable strings, multi-strings and QWORDs as hex(2),
            ' hex(7) and hex(b) byte lists.
            Select Case key.GetValueKind(valueName)
                Case RegistryValueKind.Binary
                    line &= "hex:" & BitConverter.ToString(CType(data, Byte())).Replace("-", ",").ToLower()
                Case RegistryValueKind.DWord
                    line &= "dword:" & CInt(data).ToString("x8")
                Case Else
                    line &= Quote(CStr(data))
            End Select
            text.Append(line & vbCrLf)
        Next
        For Each subKeyName As String In key.GetSubKeyNames()
            ExportKey(key.OpenSubKey(subKeyName), keyName & "\" & subKeyName, text)
        Next
    End Sub

    Function Quote(ByVal s As String) As String
        Return """" & s.Replace("\", "\\").Replace("""", "\""") & """"
    End Function

    Function Unquote(ByVal s As String) As String
        Return s.Substring(1, s.Length - 2).Replace("\""", """").Replace("\\", "\")
    End Function

    Function Import(ByVal fileName As String) As Integer
        Dim key As RegistryKey = Nothing
        For Each line As String In File.ReadAllLines(fileName)
            line = line.Trim()
            ' Windows regedit deletes a key written as [-name] and a value written as "name"=-;
            ' this stub has no such case, so a [-name] line reaches OpenKey and is rejected as an
            ' unknown root.
            If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                key = OpenKey(line.Substring(1, line.Length - 2), True)
            ElseIf key IsNot Nothing AndAlso (line.StartsWith("""") OrElse line.StartsWith("@=")) Then
                Dim separator As Integer = If(line.StartsWith("@"), 1, line.IndexOf("""=", 1) + 1)
                Dim valueName As String = If(separator = 1, "", Unquote(line.Substring(0, separator)))
                Dim data As String = line.Substring(separator + 1)
                If data.StartsWith("dword:") Then
                    key.SetValue(valueName, Convert.ToInt32(data.Substring(6), 16), RegistryValueKind.DWord)
                ElseIf data.StartsWith("hex:") Then
                    Dim hex As String() = data.Substring(4).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                    key.SetValue(valueName, Array.ConvertAll(hex, Function(h) Convert.ToByte(h, 16)), RegistryValueKind.Binary)
                Else
                    key.SetValue(valueName, Unquote(data))
                End If
            End If
        Next
        Return 0
    End Function

End Module
