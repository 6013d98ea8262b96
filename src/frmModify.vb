' Lets the user create or edit one AutoPlay handler in the local machine registry: its action
' text, provider, icon, and the command line stored under SOFTWARE\Classes. On load the form fills
' its boxes with placeholders in create mode, or from the handler key and item supplied by SelItem
' when editing, and then snapshots those values. On Apply the edit path writes back only values
' that differ from the snapshot, while create mode writes a new handler key, an event entry and a
' shell command. An icon panel lists the icons of a chosen file, loaded by a worker thread that
' hands the work back to the form's own thread. IconFile and IconIndex are the shared state that
' the pickers, the icon list and Apply all read.
Imports System.IO
Imports Microsoft.Win32

Public Class frmModify
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Passed to GetHandlerTypeName to name the EventHandlers subkey that a new handler is listed
    ''' under.
    ''' </summary>
    Public HandlerIndex As _EventHandlers
    ''' <summary>
    ''' Taken from SelItem on load; in create mode a non-empty value becomes the Handlers subkey and
    ''' event value name, and names starting with MS skip the executable check in Apply.
    ''' </summary>
    Public HandlerName As String
    ''' <summary>
    ''' Set by the caller before the form shows; load also switches it on when no handler key is
    ''' available, and Apply then creates instead of editing.
    ''' </summary>
    Public CreateMode As Boolean
    ''' <summary>
    ''' The existing handler key in edit mode; Apply reads and writes Action, Provider, DefaultIcon,
    ''' InvokeProgID and InvokeVerb through it.
    ''' </summary>
    Private regkey As RegistryKey
    Private IconFile As String
    Private IconIndex As Integer
    Private OldIconfile As String
    Private Oldindex As Integer
    'Snap shot
    Private text_action As String
    Private text_provider As String
    Private text_appANDargs As String
    Private text_icon As String
    Private text_iconindex As String

    ''' <summary>
    ''' Records the loaded values so Apply can tell which ones the user changed; the icon index is
    ''' kept as text, so Apply compares file and index joined, e.g. c:\x.dll with 3 as c:\x.dll3.
    ''' </summary>
    Sub CreateDataSnapShot()
        text_action = TextBox1.Text
        text_provider = TextBox2.Text
        ' Built in the same path, space, arguments form that Apply builds, so an untouched command
        ' compares equal.
        text_appANDargs = TextBox5.Text & " " & TextBox6.Text
        text_icon = IconFile
        text_iconindex = IconIndex
    End Sub

    'The addition of a new entry follows this procedure:
    'Create a AutoplayHandlers\Handlers\<Customhandler_yyyyMMddHHmmss> key
    'Create a AutoplayHandlers\EventHandlers\<HandlerName>\ [<Customhandler_yyyyMMddHHmmss>] key
    'Set SOFTWARE\Classes\
    Sub CreateNewEventhandler()
        Dim InvokeProgID, InvokeVerb As String
        Dim Handlerkeypath, Eventhandlerkeypath As String 'the Event handler hierarchy key
        InvokeProgID = "APR_MediaHandlers"
        ' The verb is the prefix followed by the current time as 14 digits, giving handlers
        ' created in different seconds their own shell verb.
        InvokeVerb = "AutoPlayCustomHandler_" & Format(Now, "yyyyMMddHHmmss")
        Dim CustomVerb As String = InvokeVerb
        Dim sHandlerTypeName As String = GetHandlerTypeName(Me.HandlerIndex)
        Handlerkeypath = "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\Handlers\"
        Eventhandlerkeypath = "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlers\"
        ' With a HandlerName, the Handlers subkey and event value take that name, while the verb
        ' under Classes stays the timestamped CustomVerb.
        If HandlerName = "" Then
            InvokeVerb = "AutoPlayCustomHandler_" & Format(Now, "yyyyMMddHHmmss")
        Else
            InvokeVerb = HandlerName
        End If
        Dim regkey As RegistryKey
        ' Handlers is opened, not created, so it must already exist; the new subkey is then
        ' reopened writable to set its values.
        Registry.LocalMachine.OpenSubKey(Handlerkeypath, True).CreateSubKey(InvokeVerb)
        regkey = Registry.LocalMachine.OpenSubKey(Handlerkeypath & InvokeVerb, True)
        regkey.SetValue("Action", TextBox1.Text)
        ' Stored as file,index, e.g. C:\App\run.exe,0.
        regkey.SetValue("DefaultIcon", IconFile & "," & IconIndex)
        regkey.SetValue("InvokeProgID", InvokeProgID)
        regkey.SetValue("InvokeVerb", CustomVerb)
        regkey.SetValue("Provider", TextBox2.Text)
        ' The event key below is also opened rather than created, so EventHandlers\<type name>
        ' must exist; the handler is listed there as a value named after InvokeVerb with empty
        ' data.
        regkey = Nothing
        '-----
        Registry.LocalMachine.OpenSubKey(Eventhandlerkeypath & sHandlerTypeName, True).SetValue(InvokeVerb, "")
        'Set the necessary values in Classes
        Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\", True).CreateSubKey(InvokeProgID & "\shell\" & CustomVerb & "\command\").SetValue("", TextBox5.Text & " " & TextBox6.Text)
        ' The verb's default value carries the action text, the same place Apply updates when the
        ' action changes.
        Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\", True).CreateSubKey(InvokeProgID & "\shell\" & CustomVerb).SetValue("", TextBox1.Text)
    End Sub

    Private Sub frmModify_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Const NULL_ACTION As String = "<Missing Action>"
        Const NULL_PROVIDER As String = "<Missing Provider>"
        ' When SelItem is set, it supplies the handler key and name that the edit path below
        ' reads.
        If Not SelItem Is Nothing Then
            'if all went well, a Selected Item can only be here by a Modify operation
            regkey = SelItem.regkey_HandlerKey
            HandlerName = SelItem.EventHandlerName
        End If

        ' 208 is the collapsed height; Button1 switches between it and 400 to show the icon panel,
        ' and Button3 treats a height above 300 as the panel being open.
        Me.Height = 208
        IconFile = Shell32Path
        IconIndex = -338
        If CreateMode = True Then
            TextBox1.Text = "<action>"
            TextBox2.Text = "<application name>"
            TextBox5.Text = "<application path>"
            TextBox6.Text = """%L"""
            Me.Icon = GetIcon(Shell32Path, -338, IconSize.Large)
            ' Create mode skips the snapshot, since Apply then calls CreateNewEventhandler, which
            ' reads the boxes directly.
            Exit Sub
        Else
            'Find out if this key is protected for not (@*)
            If regkey Is Nothing Then
                ' With no key to edit, the form falls back to creating a handler and fills the
                ' boxes with markers.
                CreateMode = True
                TextBox1.Text = NULL_ACTION
                TextBox2.Text = NULL_PROVIDER
                TextBox5.Text = "<Missing>"
                Exit Sub
            Else
                'work with registry data
                Dim currentAction As String = regkey.GetValue("Action", NULL_ACTION)
                ' A stored value starting with @ is shown as SelItem's text and the box is locked,
                ' so Apply never writes over it.
                If currentAction Like "@*" Then
                    TextBox1.Text = SelItem.sAction
                    TextBox1.ReadOnly = True
                Else
                    TextBox1.Text = regkey.GetValue("Action", NULL_ACTION)
                End If
                Dim CurrentProvider As String = regkey.GetValue("Provider", NULL_PROVIDER)
                If CurrentProvider Like "@*" Then
                    TextBox2.Text = SelItem.sProvider
                    TextBox2.ReadOnly = True
                Else
                    TextBox2.Text = regkey.GetValue("Provider", NULL_PROVIDER)
                End If
                'Icon
                Me.IconFile = SelItem.sIconFile
                ' The icon comes from SelItem rather than from the DefaultIcon value.
                Me.IconIndex = SelItem.sIconIndex
                'App and parameters
                Dim sInvokeProgID As String = regkey.GetValue("InvokeProgID", "<Missing>")
                Dim sInvokeVerb As String = regkey.GetValue("InvokeVerb", "<Missing>")
                Dim str As String
                Dim part As String
                Try
                    ' When the ProgID has a CLSID subkey, the command boxes and their buttons are
                    ' locked, and Apply also leaves the command alone.
                    If IsCLSIDonly(sInvokeProgID) = True Then
                        EnableIfMS(False)
                    End If
                    'this is for &Classes\
                    ' A space is appended so that a command of only the path matches too.
                    str = Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\" & sInvokeProgID & "\shell\" & sInvokeVerb & "\command", True).GetValue("", "") & " "
                    Dim counter As Integer
                    ' Takes the shortest prefix ending in a dot and three characters as the
                    ' executable, then moves one more character into it so a closing quote stays
                    ' with the path. For C:\App\run.exe "%L" the prefix of length 14 matches,
                    ' giving C:\App\run.exe and "%L". A command without such a path never matches
                    ' and both boxes keep their text.
                    For counter = 0 To Len(str) - 1
                        'Scan character by character, test if part of the string forms the executable
                        part = str.Substring(0, counter)
                        If part Like "*.???" Then
                            'has an executable
                            TextBox5.Text = (str.Substring(0, counter + 1)).Trim
                            TextBox6.Text = (str.Substring(counter + 1, Len(str) - counter - 1)).Trim
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    ' A missing command key makes OpenSubKey return Nothing and the GetValue call
                    ' throw; the <Unknown> marker later makes Apply skip rewriting the command.
                    TextBox5.Text = "<Unknown>"
                    TextBox5.Tag = False
                    TextBox6.Text = ""
                End Try
            End If
        End If
        ' Taken only after every box and icon field holds its loaded value.
        CreateDataSnapShot()
        'Make certain controls unavailable if the event handler is MSOpenFolder or MSCDBurningOnArrival
        If HandlerName = "MSOpenFolder" Or HandlerName = "MSCDBurningOnArrival" Then EnableIfMS(False)
    End Sub

    ''' <summary>
    ''' False makes the application path and arguments read-only and disables Button3 and Button4,
    ''' the controls that would change them.
    ''' </summary>
    Sub EnableIfMS(ByVal Enabled As Boolean)
        TextBox5.ReadOnly = Not Enabled
        TextBox6.ReadOnly = Not Enabled
        Button3.Enabled = Enabled
        Button4.Enabled = Enabled
    End Sub

    'All the keys starting with SOFTWARE\Classes\InvokeProgID Require
    'this condition for App and parameters to be writable
    Function IsCLSIDonly(ByVal sInvokeProgID As String) As Boolean
        ' Opened only to test whether the key exists; it is closed at once.
        Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\" & sInvokeProgID & "\CLSID\", True)
        If Not key Is Nothing Then key.Close()
        ' An empty ProgID gives False whatever the lookup found.
        If sInvokeProgID = "" Then Return False
        Return (Not key Is Nothing)
    End Function

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        ' Other handlers need TextBox5 to name an existing file once surrounding quotes are
        ' trimmed, e.g. "C:\App\run.exe" is checked as C:\App\run.exe.
        If Not HandlerName Like "MS*" Then
            If File.Exists(TextBox5.Text.Trim(""""c)) = False Then
                MsgBox("The following executable does not exist:" & vbCrLf & TextBox5.Text, MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        End If
        If File.Exists(IconFile.Trim(""""c)) = False Then
            MsgBox("The following icon file does not exist:" & vbCrLf & IconFile, MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If CreateMode = True Then
            CreateNewEventhandler()
        Else
            ' Read fresh from the key so that the @ tests below use the stored values, not the
            ' boxes.
            Dim Action As String = regkey.GetValue("Action", "")
            Dim strProvider As String = regkey.GetValue("Provider", "")
            'Icon
            Dim idx1 As String = IconIndex
            ' The icon is written only if file and index differ, ignoring case, from the snapshot;
            ' C:\X.dll with 3 against c:\x.dll with 3 counts as unchanged.
            If text_icon.ToLower & text_iconindex <> IconFile.ToLower & idx1 Then
                If File.Exists(IconFile) Then regkey.SetValue("DefaultIcon", IconFile & "," & idx1)
            End If
            Dim NewAction, NewProvider As String
            If TextBox1.ReadOnly = False Then
                NewAction = TextBox1.Text
                ' Written only when the box is editable, non-empty and changed, and the stored
                ' value has no @ prefix; the same text also goes to the shell verb so both places
                ' match.
                If NewAction <> "" AndAlso text_action <> NewAction Then
                    If Not Action Like "@*" Then
                        regkey.SetValue("Action", NewAction)
                        Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\", True).CreateSubKey(regkey.GetValue("InvokeProgID", "") & "\shell\" & regkey.GetValue("InvokeVerb", "")).SetValue("", NewAction)
                    End If
                End If
            End If
            If TextBox2.ReadOnly = False Then
                NewProvider = TextBox2.Text
                ' Same rules as the action, but the provider lives only in the handler key.
                If NewProvider <> "" AndAlso text_provider <> NewProvider Then
                    If Not strProvider Like "@*" Then
                        regkey.SetValue("Provider", NewProvider)
                    End If
                End If
            End If

            'Application and parameters. Get or Set depending on Handler name
            'this is for &Classes\
            Dim sInvokeProgID As String = regkey.GetValue("InvokeProgID", "")
            Dim newappANDARGS As String = TextBox5.Text & " " & TextBox6.Text
            ' GoTo EndApp jumps to the end of the edit branch, so the form still closes; it is
            ' taken for the <Unknown> marker or for a command unchanged apart from case.
            If TextBox5.Text = "<Unknown>" OrElse text_appANDargs.ToLower = newappANDARGS.ToLower Then GoTo EndApp
            If IsCLSIDonly(sInvokeProgID) = True Then GoTo EndApp
            Dim CustomVerb As String = "AutoPlayCustomHandler_" & Format(Now, "yyyyMMddHHmmss")
            ' Existing ProgID and verb are kept, and the defaults apply only when a value is
            ' missing. CustomVerb serves only as the fallback verb.
            Dim NewInvokeProgID As String = regkey.GetValue("InvokeProgID", "APR_MediaHandlers")
            Dim NewInvokeVerb As String = regkey.GetValue("InvokeVerb", CustomVerb)
            ' Writing both values back guarantees they exist for the Classes paths built from them
            ' below.
            regkey.SetValue("InvokeProgID", NewInvokeProgID)
            regkey.SetValue("InvokeVerb", NewInvokeVerb)
            ' CreateSubKey makes the command key and any missing parents; it is then reopened
            ' writable to store path and arguments as its default value.
            Registry.LocalMachine.CreateSubKey("SOFTWARE\Classes\" & NewInvokeProgID & "\shell\" & NewInvokeVerb & "\command")
            Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\" & NewInvokeProgID & "\shell\" & NewInvokeVerb & "\command", True).SetValue("", newappANDARGS)
            ' The verb's default value is set from the action box whether or not that box was
            ' editable.
            Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\", True).CreateSubKey(regkey.GetValue("InvokeProgID", "") & "\shell\" & regkey.GetValue("InvokeVerb", "")).SetValue("", TextBox1.Text)
EndApp:
        End If
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim diag As New OpenFileDialog
        ' Filter index 5 selects the last entry, which combines all four file types.
        diag.Filter = "Symbol (*.ico)|*.ico|Executables (*.exe)|*.exe|Libraries (*.dll)|*.dll|Icon libraries (*.icl)|*.icl| All files (*.ico, *.icl, *.dll, *.exe)|*.ico;*.exe;*.dll;*.icl"
        diag.FilterIndex = 5
        diag.CheckFileExists = True
        diag.ShowDialog(Me)
        ' Saved so LoadIcons can restore the icon file and index when the chosen file holds no
        ' icons.
        OldIconfile = IconFile
        Oldindex = IconIndex
        ' A cancelled dialog leaves FileName empty and the current icon stays; otherwise the list
        ' starts at the new file's first icon.
        If diag.FileName <> "" Then
            IconFile = diag.FileName
            IconIndex = 0
            threadloadicons()
        End If
    End Sub

    ''' <summary>
    ''' Each call replaces IconLoader with a fresh thread, so frmModify_Closing checks the most
    ''' recent load.
    ''' </summary>
    Public Sub threadloadicons()
        IconLoader = New System.Threading.Thread(New Threading.ThreadStart(AddressOf LoadIcons))
        IconLoader.Start()
    End Sub

    ''' <summary>
    ''' Starts as an unstarted thread so frmModify_Closing can read its state before any load;
    ''' Unstarted is not Running, so closing is allowed.
    ''' </summary>
    Private IconLoader As New Threading.Thread(New Threading.ThreadStart(AddressOf LoadIcons))

    Public Sub LoadIcons()
        ' The loader thread hands the work to the dialog's own thread, which alone may touch its controls.
        If Me.InvokeRequired Then Me.Invoke(New MethodInvoker(AddressOf LoadIcons)) : Exit Sub
        Dim currenticon As Icon = Me.Icon
        Dim item As New ListViewItem
        Dim itemlist As ArrayList
        Dim i As Integer = 0
        Dim ilist As New ImageList
        itemlist = New ArrayList
        ilist.ColorDepth = ColorDepth.Depth32Bit
        ilist.ImageSize = New Size(32, 32)
        ' Apply, Cancel and the icon browse button stay off while the list fills.
        EnableControls(False)
        TextBox3.Text = "Loading icons..."
        TextBox4.Text = "0"
        LV.Items.Clear()
        LV.LargeImageList = ilist
        LV.SmallImageList = ilist
        LV.BeginUpdate()
        Do
            Try
                ' Icons are requested at 0, 1, 2 and on until GetIcon throws, so a file with three
                ' icons stops at 3; each ImageIndex matches its ilist position because both grow
                ' together.
                currenticon = GetIcon(IconFile, i, IconSize.Large)
                ilist.Images.Add(currenticon)
                item = New ListViewItem
                item.Text = "Icon #" & i
                item.ImageIndex = i
                itemlist.Add(item)
                i = i + 1
            Catch ex As Exception
                Exit Do
            End Try
        Loop
        If itemlist.Count = 0 Then
            EnableControls(True)
            LV.EndUpdate()
            ' Assigning TextBox3 runs TextBox3_TextChanged at once; if the old file exists and
            ' differs from IconFile, that handler points IconFile at it and starts another load
            ' listing its icons, and the restore after it puts back the saved index.
            TextBox3.Text = OldIconfile
            TextBox4.Text = Oldindex
            If OldIconfile <> "" Then IconFile = OldIconfile : IconIndex = Oldindex
            MsgBox("No icons found in this file.", MsgBoxStyle.Information)
            Exit Sub
        End If
        LV.Items.AddRange(itemlist.ToArray(GetType(ListViewItem)))
        LV.EndUpdate()
        ' TextBox3_TextChanged sees the same path as IconFile here and returns, so no second load
        ' starts.
        TextBox3.Text = IconFile
        TextBox4.Text = IconIndex
        EnableControls(True)
    End Sub

    Sub EnableControls(ByVal Enabled As Boolean)
        Me.cmdCancel.Enabled = Enabled
        Me.cmdApply.Enabled = Enabled
        Me.Button2.Enabled = Enabled
        Me.TextBox3.ReadOnly = Not Enabled
    End Sub

    Private Sub LV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LV.Click
        On Error Resume Next
        Dim lvitem As System.Windows.Forms.ListViewItem 'Define the List item variable
        ' With nothing selected, SelectedItems(0) throws, On Error Resume Next skips it, and
        ' lvitem stays Nothing.
        lvitem = LV.SelectedItems(0) 'Tell it which item was clicked in the listview
        If lvitem Is Nothing Then Exit Sub
        ' The item index equals the icon index because LoadIcons adds the items in icon order.
        TextBox4.Text = lvitem.Index
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Opening loads icons only when IconFile names an existing file; the button is disabled
        ' afterwards, so it toggles once.
        If Me.Height = 208 Then
            If System.IO.File.Exists(IconFile) = True Then threadloadicons()
            Me.Height = 400
            Button1.Text = "Icon <<"
        Else
            Me.Height = 208
            Button1.Text = "Icon >>"
        End If
        Button1.Enabled = False
    End Sub

    Private Sub TextBox3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox3.TextChanged
        ' A typed path reloads only when it names an existing file other than IconFile, which
        ' keeps LoadIcons' own write to this box from starting another load.
        If System.IO.File.Exists(TextBox3.Text) = True Then
            If IconFile = TextBox3.Text Then Exit Sub
            IconFile = TextBox3.Text
            IconIndex = 0
            threadloadicons()
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim diag As New OpenFileDialog
        diag.Filter = "Executables (*.exe)|*.exe"
        diag.FilterIndex = 1
        diag.CheckFileExists = True
        diag.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        diag.ShowDialog(Me)

        OldIconfile = IconFile
        Oldindex = IconIndex
        ' The chosen executable becomes both the command path, with a quoted %L argument, and the
        ' icon file at index 0; if it yields no icon, the Shell32Path icon is shown.
        If diag.FileName <> "" Then
            IconFile = diag.FileName
            IconIndex = 0
            If Me.Height > 300 Then
                threadloadicons()
            End If
            TextBox5.Text = (diag.FileName)
            TextBox6.Text = """%L"""
            Try
                Me.Icon = GetIcon(IconFile, 0, IconSize.Large)
            Catch ex As Exception
                Me.Icon = GetIcon(Shell32Path, -338, IconSize.Large)
            End Try
        End If
        ' Repaints pic, whose Paint handler draws Me.Icon.
        pic.Refresh()
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        TextBox6.Text = """%L"""
    End Sub

    Private Sub Button4_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button4.MouseDown
        ' Shows the argument menu 22 pixels below the button's top-left corner.
        ContextMenu1.Show(Button4, New Drawing.Point(0, 22))
    End Sub

    Private Sub pic_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pic.Paint
        e.Graphics.DrawIcon(Me.Icon, 0, 0)
    End Sub

    Private Sub LV_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LV.SelectedIndexChanged
        Try
            ' Clearing the selection also raises this event; SelectedItems(0) then throws and the
            ' index falls back to 0.
            IconIndex = LV.SelectedItems(0).Index
        Catch ex As Exception
            IconIndex = 0
        End Try

    End Sub

    Private Sub frmModify_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Closing is refused while the latest loader thread is Running, which includes the time it
        ' waits in Me.Invoke for LoadIcons.
        If IconLoader.ThreadState = Threading.ThreadState.Running Then MsgBox("Still loading icons...", MsgBoxStyle.Information) : e.Cancel = True


    End Sub
End Class
