Imports Microsoft.Win32
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Threading
Public Class frmMain
    Dim Box, Box_Backup As New ListBoxEx
    Dim CM3, CM2, CM1, CM As New ContextMenu
    Dim IconImageList As ImageList
    Public Thread_ShowProperties As Thread
    Public Prop_File As String

    <STAThread()> _
    Public Shared Sub Main()
        Dim AppMutex As Mutex
        Dim IsNewInstance As Boolean
        AppMutex = New Mutex(True, "APR_{0820E593-0F3A-4c55-A3D1-3C23EB4FBC92}", IsNewInstance)

        If IsNewInstance Then
            Dim frm As New frmMain
            Dim PanelHeight, PanelWidth, PanelLeft, PanelTop As Integer

            With frm
                .SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
                .Box.TabIndex = 0
                .cTab.TabPages(0).Controls.Add(.Box)
                frm.Width = 632
                frm.Height = 448
                frm.LL_Autoplay.Focus()

                'Panels positionieren
                PanelLeft = frm.Panel_Main.Width
                PanelTop = frm.panel_head.Height
                PanelWidth = frm.ClientRectangle.Width - PanelLeft
                PanelHeight = frm.ClientRectangle.Height - PanelTop
                .panel_about.SetBounds(PanelLeft, PanelTop, PanelWidth, PanelHeight)
                .panel_autoplay.SetBounds(PanelLeft, PanelTop, PanelWidth, PanelHeight)
                .panel_autorun.SetBounds(PanelLeft, PanelTop, PanelWidth, PanelHeight)
                .panel_disable.SetBounds(PanelLeft, PanelTop, PanelWidth, PanelHeight)
                .panel_backup.SetBounds(PanelLeft, PanelTop, PanelWidth, PanelHeight)

                .panel_autoplay.Text = "Autoplay Manager"
                .panel_disable.Text = "Disable Autoplay"
                .panel_autorun.Text = "Autorun Cleanup"
                .panel_backup.Text = "Restore Backup"
                .panel_about.Text = "About"
            End With

            GC.KeepAlive(AppMutex)
            Application.EnableVisualStyles()
            Application.Run(frm)
            AppMutex.ReleaseMutex()
        Else
            Application.Exit()
        End If
    End Sub

    Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        cTab.TabPages(0).Text = sAudiofiles
        cTab.TabPages(1).Text = sPics
        cTab.TabPages(2).Text = sVideofiles
        cTab.TabPages(3).Text = sMix
        cTab.TabPages(4).Text = sAudio
        cTab.TabPages(5).Text = sDVD
        cTab.TabPages(6).Text = sBurn


        'Kontextmenüs füllen
        With CM.MenuItems
            .Add("&Modify...", AddressOf CM_OnClick)
            .Add("&Set as default Autoplay Handler", AddressOf CM_OnClick)
            .Add("-")
            .Add("Send &to", AddressOf CM_OnClick)
            .Add("Add new Autoplay Handler to '%s'...", AddressOf CM_OnClick)
            .Add("-")
            .Add("Remove from '%s'...", AddressOf CM_OnClick)
            .Add("&Erase completely...", AddressOf CM_OnClick)
        End With
        CM.MenuItems(0).DefaultItem = True 'Doppelklick

        With CM1.MenuItems
            .Add(sAudiofiles, AddressOf CM1_OnClick)
            .Add(sPics, AddressOf CM1_OnClick)
            .Add(sVideofiles, AddressOf CM1_OnClick)
            .Add(sMix, AddressOf CM1_OnClick)
            .Add(sAudio, AddressOf CM1_OnClick)
            .Add(sDVD, AddressOf CM1_OnClick)
        End With
        CM.MenuItems(3).MergeType = MenuMerge.Add
        CM.MenuItems(3).MergeMenu(CM1)
        For i As Integer = 0 To CM.MenuItems(3).MenuItems.Count - 1
            CM.MenuItems(3).MenuItems(i).RadioCheck = True
        Next

        With CM2.MenuItems
            .Add("&Restore...", AddressOf CM2_OnClick)
            .Add("&View", AddressOf CM2_OnClick)
            .Add("&Delete...", AddressOf CM2_OnClick)
            .Add("-")
            .Add("&Open Folder", AddressOf CM2_OnClick)
        End With
        CM2.MenuItems(0).DefaultItem = True 'Doppelklick


        With CM3.MenuItems
            .Add("&Add new...", AddressOf CM3_OnClick)
            .Add("&Edit...", AddressOf CM3_OnClick)
            .Add("&Delete...", AddressOf CM3_OnClick)
            .Add("Move to 'Deleted Entries'", AddressOf CM3_OnClick)
            .Add("-")
            .Add("&Run", AddressOf CM3_OnClick)
            .Add("E&xplore", AddressOf CM3_OnClick)
            .Add("&Properties", AddressOf CM3_OnClick)
            .Add("&Clear all...", AddressOf CM3_OnClick)
        End With


        TV.ContextMenu = CM3

        AddHandler Box.DoubleClick, AddressOf Box_OnDoubleClick
        AddHandler Box.MouseUp, AddressOf Box_OnMouseUp
        AddHandler Box.KeyDown, AddressOf Box_OnKeyDown

        AddHandler Box.SelectedIndexChanged, AddressOf On_BoxSelectedIndexChanged

        AddHandler CM.Popup, AddressOf CM_OnPopup
        AddHandler CM3.Popup, AddressOf CM3_OnPopup
        Box_Backup.IntegralHeight = False
        Box_Backup.TabIndex = 0
        AddHandler Box_Backup.DoubleClick, AddressOf Box_Backup_OnDoubleClick
        AddHandler Box_Backup.MouseUp, AddressOf Box_Backup_OnMouseUp
        AddHandler Box_Backup.KeyDown, AddressOf Box_Backup_OnKeyDown

        'NavigationsLabels
        AddHandler LL_Autoplay.MouseDown, AddressOf LL_Navigation_MouseDown
        AddHandler LL_Disable.MouseDown, AddressOf LL_Navigation_MouseDown
        AddHandler LL_Autorun.MouseDown, AddressOf LL_Navigation_MouseDown
        AddHandler LL_Backup.MouseDown, AddressOf LL_Navigation_MouseDown
        AddHandler LL_About.MouseDown, AddressOf LL_Navigation_MouseDown

        AddHandler LL_Autoplay.KeyDown, AddressOf LL_Navigation_KeyDown
        AddHandler LL_Disable.KeyDown, AddressOf LL_Navigation_KeyDown
        AddHandler LL_Autorun.KeyDown, AddressOf LL_Navigation_KeyDown
        AddHandler LL_Backup.KeyDown, AddressOf LL_Navigation_KeyDown
        AddHandler LL_About.KeyDown, AddressOf LL_Navigation_KeyDown


        'Linklabels mit Data-Attribut füllen
        LL_Autoplay.Links.Add(0, Len(LL_Autoplay.Text), _Panels.AutoplayHandler)
        LL_Disable.Links.Add(0, Len(LL_Disable.Text), _Panels.DisableAutoplay)
        LL_Autorun.Links.Add(0, Len(LL_Autorun.Text), _Panels.Autorun)
        LL_Backup.Links.Add(0, Len(LL_Backup.Text), _Panels.RestoreBackup)
        LL_About.Links.Add(0, Len(LL_About.Text), _Panels.About)

    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SaveIconsToImageList()
        GetAutoplayHandlers(cTab.SelectedIndex)
        If Box.Items.Count > 0 Then Box.SelectedIndex = 0

        Dim i As Integer

        cTab.ImageList = IconImageList
        For i = 0 To 6
            cTab.TabPages(i).ImageIndex = i
        Next i

        'Check for registrykey
        Registry.CurrentUser.OpenSubKey("Software", True).CreateSubKey("APR")

        ShowNormalPanel(Panel_Index)

        Dim AllowAutoCheck As Boolean = Registry.CurrentUser.OpenSubKey("Software\APR", True).GetValue("AllowAutoUpdate", True)
        If AllowAutoCheck = True Then
            Call thread_StartUpdateApp()
        End If

    End Sub


    Sub SaveIconsToImageList()
        IconImageList = New ImageList
        With IconImageList
            .ColorDepth = ColorDepth.Depth32Bit
            .ImageSize = New Size(16, 16)
            .Images.Add(GetIcon(Shell32Path, 116, IconSize.Small))
            .Images.Add(GetIcon(Shell32Path, 117, IconSize.Small))
            .Images.Add(GetIcon(Shell32Path, 115, IconSize.Small))
            .Images.Add(GetIcon(Shell32Path, 118, IconSize.Small))
            .Images.Add(GetIcon(Shell32Path, 40, IconSize.Small))
            .Images.Add(GetIcon(Shell32Path, 113, IconSize.Small))

            .Images.Add(GetIcon(Shell32Path, 181, IconSize.Small))
        End With
    End Sub


    Public Sub On_BoxSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim SelEventhandler As String
        Dim aItem As ListBoxExItem = Box.SelectedItem
        Dim desc As String
        If aItem Is Nothing Then Exit Sub

        SelEventhandler = aItem.EventHandlerName

        'handlertype
        Dim EHtype As String
        If SelEventhandler Like "AutoPlayCustomHandler_*" Then
            EHtype = "Autoplay Handler created by Autoplay Repair."
        ElseIf SelEventhandler = "MSOpenFolder" Then
            EHtype = "Microsoft 'Open folder' Autoplay Handler."
        ElseIf SelEventhandler Like "MS*" Then
            EHtype = "Microsoft Autoplay Eventhandler."
        Else
            EHtype = "Third party Autoplay Eventhandler"
        End If

        desc &= EHtype

        'isdefault
        If aItem.DefaultItem Then desc = desc & vbNewLine & "(Default Handler - This Handler will be selected everytime the autoplay dialog appears.)"
        Panel2.Tag = desc
        ShowDescription(desc)

    End Sub


    Function GetStringID(ByVal File As String) As String
        Dim pos As Integer
        pos = InStr(File, ",")
        GetStringID = File.Substring(pos).Replace("-", "")
    End Function
    Function GetResourceFileName(ByVal File As String) As String
        Dim pos As Integer
        Dim s As String
        pos = InStr(File, ",")
        s = File.Substring(0, pos - 1)
        s = s.Replace("@", "")
        s = Path.GetFileName(s)
        GetResourceFileName = s
    End Function

    Sub GetAutoplayHandlers(ByVal EventhandlerIndex As _EventHandlers)

        Dim Action, DefaultIconFile As String
        Dim ActionText As String = "<Missing Action>"
        Dim MissingProvider As String = "<Missing Provider>"
        Dim MissingIcon As String = "<Missing>"
        Dim Provider As String
        Dim ProviderString As String
        Dim path_shell32 As String = Environment.SystemDirectory & "\"


        Dim EventHandlerTYPEname As String
        EventHandlerTYPEname = GetHandlerTypeName(EventhandlerIndex)
        Dim DefaultHandlerName As String = GetDefaultHandler(EventHandlerTYPEname)

        Dim EventHandlerNames As String()
        Dim reg_handlerkey As RegistryKey
        Dim IconParts As String()
        Dim IconIndex As String
        Dim item As ListBoxExItem

        'Eventhandlers aus der Registry lesen
        Dim reg_eventhandlers As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlers\" & EventHandlerTYPEname, True)
        EventHandlerNames = reg_eventhandlers.GetValueNames()
        reg_eventhandlers.Close()

        Box.BeginUpdate()
        For Each OldItem As ListBoxExItem In Box.Items
            If Not OldItem.regkey_HandlerKey Is Nothing Then OldItem.regkey_HandlerKey.Close()
            If Not OldItem.regkey_DefaultHandler Is Nothing Then OldItem.regkey_DefaultHandler.Close()
        Next
        Box.Items.Clear()

        For Each EventHandler As String In EventHandlerNames
            'für jeden Eventhandler:
            ActionText = "<" & EventHandler & ">" 'defaultwert
            reg_handlerkey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\Handlers\" & EventHandler, True)
            If Not reg_handlerkey Is Nothing Then
                Action = reg_handlerkey.GetValue("Action", ActionText)
                Provider = reg_handlerkey.GetValue("Provider", MissingProvider)
                DefaultIconFile = reg_handlerkey.GetValue("DefaultIcon", MissingIcon)
                Try
                    If Provider Like "@*" Then
                        ProviderString = path_shell32 & GetResourceFileName(Provider)
                        Provider = GetStringFromDLL(ProviderString, GetStringID(Provider))
                    End If
                Catch ex As Exception
                    MsgBox("Konnte String nicht auslesen aus:" & Provider & vbNewLine & ex.Message)
                    Provider = MissingProvider
                End Try
                Try
                    If Action Like "@*" Then
                        Dim ActionString As String = path_shell32 & GetResourceFileName(Action)
                        Action = GetStringFromDLL(ActionString, GetStringID(Action))
                    End If
                Catch ex As Exception
                    MsgBox("Konnte String nicht auslesen aus:" & Action & vbNewLine & ex.Message)
                    Action = ActionText
                End Try

            Else
                Action = ActionText
                Provider = MissingProvider
                DefaultIconFile = MissingIcon
            End If

            If DefaultIconFile = MissingIcon Then
                IconParts = Array.CreateInstance(GetType(String), 2)
                IconParts(0) = Shell32Path
                IconParts(1) = -338
            Else
                DefaultIconFile = DefaultIconFile.Replace("""", "")
                IconParts = DefaultIconFile.Split(",")
            End If

            If IconParts.Length = 1 Then
                IconIndex = 0
            Else
                IconIndex = IconParts(1)
            End If

            '========== Create & save new ListBoxExItem ==========
            item = New ListBoxExItem(Action, "", Nothing, GetIcon(IconParts(0), IconIndex, IconSize.Large), Provider)
            With item
                .EventHandlerName = EventHandler '"MSUsePhoto"
                .regkey_HandlerKey = reg_handlerkey
                .sAction = Action
                .sProvider = Provider
                .sIconFile = IconParts(0)
                .sIconIndex = IconIndex
            End With

            '========== Default Item ==========
            If DefaultHandlerName = EventHandler Then
                item.DefaultItem = True
                item.Text &= " (Default)"
                item.regkey_DefaultHandler = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlersDefaultSelection\", True)
            End If

            '========== MSOpenFolder speziell behandeln ==========
            If item.EventHandlerName = "MSOpenFolder" Then
                Box.Items.Insert(0, item)
            Else
                Box.Items.Add(item)
            End If

        Next

        Box.EndUpdate()

    End Sub

    Function GetDefaultHandler(ByVal EventhandlerTYPEname As String) As String
        Dim reg_default As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlersDefaultSelection\", True)
        If Not reg_default Is Nothing Then
            GetDefaultHandler = reg_default.GetValue(EventhandlerTYPEname, "")
        End If
    End Function

    Sub ShowModifyDialog(ByVal regkey_ofHandler As RegistryKey, ByVal Title As String, ByVal CreateMode As Boolean)
        Dim item As ListBoxExItem = Box.SelectedItem
        Dim dialog As New frmModify
        Dim pos As Integer = Box.SelectedIndex

        SelItem = item
        With dialog
            .CreateMode = CreateMode
            If CreateMode Then
                SelItem = Nothing
            End If
            If Not item Is Nothing Then
                .Icon = item.Icon
            End If
            .HandlerIndex = cTab.SelectedIndex
            .Text = Title
            .Location = New Point(CInt(Me.Left + (Me.ClientRectangle.Width / 2 - dialog.Width / 2)), Me.Top + 20)
            .ShowDialog(Me)
        End With


        GetAutoplayHandlers(cTab.SelectedIndex)
        Box.SelectedIndex = pos
    End Sub


    Sub LoadTab()
        If Not Me.Created Then Exit Sub

        ShowDescription("")
        'hinzufügen wenn nicht vorhanden
        If cTab.TabPages(cTab.SelectedIndex).Controls.Count <> 1 Then
            cTab.TabPages(cTab.SelectedIndex).Controls.Add(Box)
        End If

        'liste laden
        GetAutoplayHandlers(cTab.SelectedIndex)

        'fokus auf liste setzen
        Box.Focus()

        If Box.Items.Count > 0 Then Box.SelectedIndex = 0
    End Sub

    Private Sub cTab_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cTab.SelectedIndexChanged
        LoadTab()
    End Sub

#Region "Autoplay Enabled"

    Sub SaveAutoplayEnabled()

        Try

            'create 2Bytearray > int32
            Dim s As String

            'read checkboxes values
            For i As Integer = 0 To lv.Items.Count - 1
                s = Convert.ToByte(Not (lv.Items(i).Checked)) & s
            Next

            Dim DriveMask As Integer = Convert.ToInt32(s, 2)

            'convert binaryvalue to 2Bytearray
            Dim ba(3) As Byte
            Dim ms As New System.IO.MemoryStream()
            Dim bw As New System.IO.BinaryWriter(ms)
            bw.Write(DriveMask)
            ms.Seek(0, IO.SeekOrigin.Begin)
            ms.Read(ba, 0, ba.Length)

            Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer", True).SetValue("NoDriveAutoRun", ba)

        Catch ex As Exception
            MsgBox("An unexcepted error has occured:" & vbNewLine & ex.Message, MsgBoxStyle.Critical)

        End Try


    End Sub

    Sub ReadAutoplayEnabled()

        Dim DrivesWithHandler As ArrayList
        Dim DriveIndex As Integer
        Dim Drives As String() = System.IO.Directory.GetLogicalDrives()


        lv.Items.Clear()
        DrivesWithHandler = New ArrayList

        Dim ascEncoding As New System.Text.ASCIIEncoding

        Dim item As ListViewItem
        Dim bytearray() As Byte
        Dim DriveBits As Collections.BitArray
        Dim keyvalues As String()


        Try
            'Welche Laufwerke haben einen Handler?
            For Each s As String In Drives
                DriveIndex = Convert.ToByte(ascEncoding.GetBytes(LCase(s)).GetValue(0)) - 97
                DrivesWithHandler.Add(DriveIndex)
            Next

            'set Iconlist
            IconImageList = New ImageList
            With IconImageList
                .ColorDepth = ColorDepth.Depth32Bit
                .ImageSize = New Size(16, 16)
                .Images.Add(GetIcon(Shell32Path, 109, IconSize.Small))
            End With
            lv.SmallImageList = IconImageList

            'tablecontent
            Dim drive As Char
            For i As Integer = 0 To 25
                drive = Chr(65 + i)
                item = New ListViewItem(drive.ToString & ":\")
                item.Checked = True
                Try
                    If DrivesWithHandler.Contains(i) Then
                        item.Font = New Font(lv.Font, FontStyle.Bold)
                        IconImageList.Images.Add(GetDefaultIcon(item.Text, IconSize.Small))
                        item.ImageIndex = IconImageList.Images.Count - 1
                    Else
                        item.ImageIndex = 0
                    End If
                Catch ex As Exception
                    item.ImageIndex = 0
                End Try
                lv.Items.Add(item)
            Next


            'check if key exists
            keyvalues = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer").GetValueNames()
            If Array.IndexOf(keyvalues, "NoDriveAutoRun") < 0 Then Exit Sub

            'retrieve bytearray from reg
            bytearray = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer").GetValue("NoDriveAutoRun", "")

            'convert binaryvalue to bitarray
            DriveBits = New Collections.BitArray(bytearray)

            For i As Integer = 0 To 25
                lv.Items(i).Checked = Not DriveBits(i)
            Next

        Catch ex As Exception
            MsgBox("An unexcepted error has occured:" & vbNewLine & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

#End Region

    Sub Sendto(ByVal EventhandlerIndex As _EventHandlers, ByVal HandlerName As String)
        Dim EventHandlerTYPEname = GetHandlerTypeName(EventhandlerIndex)
        Dim regkey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlers\" & EventHandlerTYPEname, True)
        regkey.SetValue(HandlerName, "")
    End Sub

#Region "Kontextmenüklicks"

    Sub CM1_OnClick(ByVal Sender As Object, ByVal e As EventArgs)
        'sendnto
        Dim Item As ListBoxExItem = Box.SelectedItem
        If Item Is Nothing Then Exit Sub

        Dim Cat As MenuItem = Sender   'wohin senden?
        Sendto(Cat.Index, Item.EventHandlerName)
    End Sub

    Sub CM_OnClick(ByVal Sender As Object, ByVal e As EventArgs)
        Dim Item As ListBoxExItem = Box.SelectedItem
        Dim itemindex As Integer = Box.SelectedIndex 'cursor posi
        Dim m As MenuItem = Sender

        Select Case m.Index
            Case 0
                Handler_Modify()
            Case 1
                Handler_SetAsDefault()
            Case 2
            Case 4
                Handler_Add()
            Case 6
                Handler_Delete()
            Case 7
                Handler_DeleteAll()
        End Select

        Try
            If itemindex > Box.Items.Count - 1 Then
                itemindex = itemindex - 1
            End If

            Box.Focus()
            Box.SelectedIndex = itemindex
        Catch ex As Exception
            Box.SelectedIndex = 0
        End Try
    End Sub

#End Region

    Public Sub Box_OnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If Box.SelectedItem Is Nothing Then Exit Sub
        Select Case e.KeyCode
            Case Keys.Enter
                Handler_Modify()
            Case Keys.Insert
                Handler_Add()
            Case Keys.Delete
                Handler_Delete()
            Case Keys.Apps
                CM.Show(Me, New Point(Box.Left + cTab.Left + 4, 48 + Box.Top))
        End Select

    End Sub

    Public Sub Box_OnMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        If Not e.Button = MouseButtons.Right Then Exit Sub
        CM.Show(Box, New Point(e.X, e.Y))
    End Sub

    Public Sub Box_OnDoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim Item As ListBoxExItem = Box.SelectedItem
        If Item Is Nothing Then Exit Sub
        Handler_Modify()

    End Sub

    Public Sub CM_OnPopup(ByVal sender As Object, ByVal e As EventArgs)
        Dim Item As ListBoxExItem = Box.SelectedItem
        Dim SelTabText As String = cTab.SelectedTab.Text
        Dim MenuText1 As String = "&Add new Autoplay Handler to '%s'..."
        Dim MenuText2 As String = "&Remove from '%s'..."

        For i As Integer = 0 To CM.MenuItems.Count - 1
            CM.MenuItems(i).Visible = True
        Next

        CM.MenuItems(4).Text = MenuText1.Replace("%s", SelTabText)
        CM.MenuItems(6).Text = MenuText2.Replace("%s", SelTabText)

        If Item Is Nothing Then
            CM.MenuItems(0).Visible = False
            CM.MenuItems(1).Visible = False
            CM.MenuItems(2).Visible = False
            CM.MenuItems(3).Visible = False
            CM.MenuItems(5).Visible = False
            CM.MenuItems(6).Visible = False
            CM.MenuItems(7).Visible = False
            Exit Sub
        End If

        'nicht löschbare Handler aus der Liste nehmen...
        Dim notremovable As Boolean
        notremovable = (Item.EventHandlerName = "MSOpenFolder") Or (Item.EventHandlerName = "MSCDBurningOnArrival")
        CM.MenuItems(3).Enabled = Not notremovable
        CM.MenuItems(6).Enabled = Not notremovable
        CM.MenuItems(7).Enabled = Not notremovable

        'setasdefault
        CM.MenuItems(1).Enabled = Not Item.DefaultItem
        CM.MenuItems(1).Checked = Item.DefaultItem

        For i As Integer = 0 To CM.MenuItems(3).MenuItems.Count - 1
            CM.MenuItems(3).MenuItems(i).Enabled = True
            CM.MenuItems(3).MenuItems(i).Checked = False
        Next

        'Menu cat
        If cTab.SelectedIndex = cTab.TabCount - 1 Then
            CM.MenuItems(3).Visible = False
        Else
            CM.MenuItems(3).Visible = True
            CM.MenuItems(3).MenuItems(cTab.SelectedIndex).Enabled = False
            CM.MenuItems(3).MenuItems(cTab.SelectedIndex).Checked = True
        End If


    End Sub

    Sub Handler_Add()
        Call ShowModifyDialog(Nothing, "Create new Autoplay Handler", True)

    End Sub

    Sub Handler_Modify()
        Dim Item As ListBoxExItem = Box.SelectedItem
        Call ShowModifyDialog(Item.regkey_HandlerKey, "Modify Autoplay Handler", False)
    End Sub

    Sub Handler_Delete()
        Dim Item As ListBoxExItem = Box.SelectedItem
        Dim hname As String = Item.EventHandlerName
        Dim ht As _EventHandlers = cTab.SelectedIndex
        Dim htname As String = GetHandlerTypeName(ht)


        Dim Answ As MsgBoxResult
        Answ = MsgBox("Delete Autoplay Handler from this category?", MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, "Confirm deleting")

        If Answ = MsgBoxResult.Yes Then
            Dim regkey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlers\" & htname, True)
            regkey.DeleteValue(hname)
            GetAutoplayHandlers(cTab.SelectedIndex)
        End If
    End Sub

    Sub DeleteFromAllCategories(ByVal HandlerName As String)
        Dim eventhandlerkeys As String()

        Dim EVcategories As String() = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlers\", True).GetSubKeyNames
        For Each category As String In EVcategories
            eventhandlerkeys = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlers\" & category, True).GetValueNames

            For Each a As String In eventhandlerkeys
                If a = HandlerName Then
                    Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlers\" & category, True).DeleteValue(a, False)
                End If
            Next
        Next


        'custom handler aus weiteren stellen löschen
        If HandlerName Like "AutoPlayCustomHandler_*" Then
            Try
                Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\APR_MediaHandlers\shell\", True).DeleteSubKeyTree(HandlerName)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Sub Handler_DeleteAll()
        Dim item As ListBoxExItem = Box.SelectedItem
        Dim HandlerName As String = item.EventHandlerName
        Dim Answ As MsgBoxResult
        Answ = MsgBox("Delete Autoplay Handler from ALL categories permanently?", MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, "Confirm deleting")
        If Answ <> MsgBoxResult.Yes Then Exit Sub

        If HandlerName Like "AutoPlayCustomHandler_*" Then

            DeleteFromAllCategories(HandlerName)

            'autoplay global option löschen.
            Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\Handlers\", True).DeleteSubKey(HandlerName, False)

            'custom handler aus weiteren stellen löschen
            Try
                Registry.LocalMachine.OpenSubKey("SOFTWARE\Classes\APR_MediaHandlers\shell\", True).DeleteSubKeyTree(HandlerName)
            Catch ex As Exception
            End Try

        Else
            DeleteFromAllCategories(HandlerName)

            'autoplay global option löschen.
            Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\Handlers\", True).DeleteSubKey(HandlerName, False)

        End If

        'liste updaten
        GetAutoplayHandlers(cTab.SelectedIndex)

    End Sub

    Sub Handler_SetAsDefault()
        Dim SelItem As ListBoxExItem = Box.SelectedItem
        Dim index As Integer = Box.SelectedIndex

        Try
            Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlersDefaultSelection\").SetValue(GetHandlerTypeName(cTab.SelectedIndex), SelItem.EventHandlerName)
        Catch ex As Exception
            MsgBox("An unexcepted error has occured:" & vbNewLine & ex.Message, MsgBoxStyle.Critical)
        End Try

        GetAutoplayHandlers(cTab.SelectedIndex)
        Box.SelectedIndex = index
    End Sub

    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                End
            Case Keys.F5
                GetAutoplayHandlers(cTab.SelectedIndex)
        End Select
    End Sub


    '=========================== AUTORUN ==========================

#Region "Autorun"

    Sub ReadAutorun()
        For Each ParentNode As TreeNode In TV.Nodes : CType(ParentNode.Tag, _regkey_tag).regkey.Close() : Next
        Dim Icons As ImageList
        Dim reg_hklm_run As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
        Dim reg_hklm_runonce As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce", True)
        Dim reg_hkcu_run As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", True)
        Dim reg_hkcu_runonce As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce", True)
        Registry.CurrentUser.CreateSubKey("SOFTWARE\APR\DeletedEntries")
        Dim reg_deleted As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\APR\DeletedEntries", True)

        Icons = New ImageList
        TV.ImageList = Icons

        Dim SelNode As TreeNode
        Dim SelPath As String

        'set Iconlist
        Icons.ImageSize = New Size(16, 16)
        Icons.ColorDepth = ColorDepth.Depth32Bit
        Icons.Images.Add(GetIcon(Shell32Path, 2, IconSize.Small))
        Icons.Images.Add(GetIcon(Environment.GetFolderPath(Environment.SpecialFolder.Windows) & "\Regedit.exe", 0, IconSize.Small))
        Icons.Images.Add(GetIcon(Shell32Path, 31, IconSize.Small))
        Icons.Images.Add(GetIcon(Shell32Path, 32, IconSize.Small))

        'Auswahl merken
        SelNode = TV.SelectedNode
        If Not SelNode Is Nothing Then
            SelPath = SelNode.FullPath
        End If

        TV.Nodes.Clear()
        ReadAutorunSection(reg_hklm_run, "Run (HKLM)", 1)
        ReadAutorunSection(reg_hklm_runonce, "Run Once (HKLM)", 1)
        ReadAutorunSection(reg_hkcu_run, "Run (HKCU)", 1)
        ReadAutorunSection(reg_hkcu_runonce, "Run Once (HKCU)", 1)
        ReadAutorunSection(reg_deleted, "Deleted Entries", 2)

        'Auswahl wiederherstellen
        For Each ParentNode As TreeNode In TV.Nodes
            If ParentNode.FullPath = SelPath Then
                TV.SelectedNode = ParentNode
                Exit Sub
            End If
            For Each ChildNode As TreeNode In ParentNode.Nodes
                If ChildNode.FullPath = SelPath Then
                    TV.SelectedNode = ChildNode
                    Exit Sub
                End If
            Next
        Next
    End Sub

    Sub ReadAutorunSection(ByVal section_regkey As RegistryKey, ByVal Description As String, ByVal ImageIndex As Integer)
        Dim Icons As ImageList = TV.ImageList
        Dim ParentIndex As Integer = TV.Nodes.Count
        Dim Node As TreeNode
        Dim rt As _regkey_tag
        Dim AppFile As String
        Dim ChildNodes As New ArrayList
        If section_regkey Is Nothing Then Exit Sub

        'Sektion
        rt = New _regkey_tag
        rt.isParent = True
        rt.regkey = section_regkey
        Node = New TreeNode
        Node.Text = Description
        Node.Tag = rt
        If ImageIndex = 2 AndAlso section_regkey.GetValueNames().Length > 0 Then
            ImageIndex += 1
        End If
        Node.ImageIndex = ImageIndex
        Node.SelectedImageIndex = Node.ImageIndex
        TV.Nodes.Add(Node)

        'Einträge
        For Each ValueName As String In section_regkey.GetValueNames()
            rt = New _regkey_tag
            rt.regkey = section_regkey
            rt.KeyName = ValueName
            rt.Value = section_regkey.GetValue(ValueName, "-")
            Node = New TreeNode
            Node.Text = ValueName & " (" & rt.Value & ")"
            Node.Tag = rt
            AppFile = getappstring(rt.Value, False)
            If File.Exists(AppFile) Then
                Icons.Images.Add(GetDefaultIcon(AppFile, IconSize.Small))
                Node.ImageIndex = Icons.Images.Count - 1
                Node.SelectedImageIndex = Node.ImageIndex
            End If
            ChildNodes.Add(Node)
        Next

        TV.Nodes(ParentIndex).Nodes.AddRange(ChildNodes.ToArray(GetType(TreeNode)))
        If section_regkey.GetValueNames().Length > 0 Then
            Node.Parent.Expand()
        End If
    End Sub

    Function getappstring(ByVal commandstring As String, Optional ByVal ReturnArguments As Boolean = False) As String
        Dim Pattern As String = "*.???"
        Dim part As String

        commandstring = commandstring.Trim("""")
        If commandstring.Split(".").Length > 2 AndAlso commandstring Like "*\*.*" Then
            Pattern = "*\*.???"
        End If

        For i As Integer = 0 To Len(commandstring) - 1
            part = commandstring.Substring(0, i + 1)
            If part Like Pattern Then
                If ReturnArguments Then
                    Return commandstring.Substring(i + 1, Len(commandstring) - i - 1).Trim
                End If
                Return commandstring.Substring(0, i + 1).Trim
            End If
        Next
    End Function

    Sub RunFile(ByVal filename As String)
        Try
            Process.Start(getappstring(filename, False), getappstring(filename, True))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Function Regkey_Add(ByVal File As String, ByVal Keyname As String, ByVal copytothisnode As TreeNode, Optional ByVal Updatelist As Boolean = True) As Boolean
        Dim regkey As RegistryKey

        If TV.SelectedNode Is Nothing Then
            MsgBox("Select a section first.", MsgBoxStyle.Information)
        Else
            Dim rt As _regkey_tag
            If File = "" Then
                Dim ofd As New OpenFileDialog
                ofd.CheckFileExists = True
                ofd.Filter = "Executables (*.exe)|*.exe|All files (*.*)|*.*"
                ofd.Multiselect = False
                ofd.Title = "Choose a file..."
                ofd.ShowDialog(Me)
                File = ofd.FileName
                Keyname = Path.GetFileNameWithoutExtension(File)
            End If

            rt = copytothisnode.Tag
            regkey = rt.regkey

            If File <> "" Then
                If Array.IndexOf(regkey.GetValueNames(), Keyname) <> -1 Then
                    Dim Answ As MsgBoxResult = MsgBox("The Registrykey '" & Keyname & "' already exists!" & vbNewLine & "Overwrite it anyway?", MsgBoxStyle.YesNo + MsgBoxStyle.Question)
                    If Answ = MsgBoxResult.No Then Return False
                End If
                regkey.SetValue(Keyname, File)
                If Updatelist Then ReadAutorun()
                Return True
            End If
        End If
    End Function

    Sub Regkey_Mod()
        If TV.SelectedNode Is Nothing Then
            MsgBox("Select a entry first.", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim frm As frmModifyReg
        Dim rt As _regkey_tag = TV.SelectedNode.Tag
        If rt.isParent Then
            Regkey_Add("", "", TV.SelectedNode, True)
            Exit Sub
        End If

        frm = New frmModifyReg
        frm.Tag = TV.SelectedNode.Tag
        frm.ShowDialog(Me)

        'nur aktualisieren wenn geändert
        If (rt.regkey.GetValue(rt.KeyName, "") = "") Or Not (rt.regkey.GetValue(rt.KeyName, "") = rt.Value) Then
            ReadAutorun()
        End If
    End Sub

    Sub Regkey_Del()
        If TV.SelectedNode Is Nothing Then
            MsgBox("Select a entry first.", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim regkey As RegistryKey
        Dim rt As _regkey_tag = TV.SelectedNode.Tag
        If rt.isParent Then Exit Sub

        regkey = rt.regkey
        Dim Answ As MsgBoxResult = MsgBox("Delete '" & rt.KeyName & "' from this section permanently?", MsgBoxStyle.YesNo + MsgBoxStyle.Question)
        If Answ = MsgBoxResult.Yes Then
            regkey.DeleteValue(rt.KeyName)
            ReadAutorun()
        End If
    End Sub

    Sub RegKey_MoveToTrash()
        If TV.SelectedNode Is Nothing Then
            MsgBox("Select a entry first.", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim rt As _regkey_tag = TV.SelectedNode.Tag
        If rt.isParent Then Exit Sub

        'in 'Deleted Entries' kopieren, dann löschen
        If Regkey_Add(rt.Value, rt.KeyName, TV.Nodes(TV.Nodes.Count - 1), False) Then
            rt.regkey.DeleteValue(rt.KeyName)
            ReadAutorun()
        End If
    End Sub

    Sub RegKey_DeleteAllValues()
        If TV.SelectedNode Is Nothing Then
            MsgBox("Select a entry first.", MsgBoxStyle.Information)
            Exit Sub
        End If

        Dim regkey As RegistryKey
        Dim rt As _regkey_tag = TV.SelectedNode.Tag
        If Not rt.isParent Then Exit Sub

        regkey = rt.regkey
        Dim Answ As MsgBoxResult = MsgBox("Clear 'Deleted Entries'?", MsgBoxStyle.YesNo + MsgBoxStyle.Question)
        If Answ = MsgBoxResult.Yes Then
            For Each ValueName As String In regkey.GetValueNames()
                regkey.DeleteValue(ValueName, False)
            Next
            ReadAutorun()
        End If
    End Sub

    Private Sub TV_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TV.DoubleClick
        Regkey_Mod()
    End Sub

    Private Sub TV_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TV.BeforeCollapse
        e.Cancel = True
    End Sub

    Private Sub TV_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TV.DragDrop
        Dim data As DataObject = e.Data
        Dim files As String()
        Dim rt As _regkey_tag
        Dim FilePath, Keyname As String
        Dim TargetNode As TreeNode
        Dim dragtag As _regkey_tag
        Dim DragNode As TreeNode
        Dim regkey As RegistryKey
        Dim Answ As MsgBoxResult

        TargetNode = TV.GetNodeAt(TV.PointToClient(New Point(e.X, e.Y)))
        rt = TargetNode.Tag
        regkey = rt.regkey

        'Datei aus dem Explorer
        If data.GetDataPresent("FileDrop") Then
            files = data.GetData("FileDrop")
            FilePath = files(0)
            Keyname = Path.GetFileNameWithoutExtension(FilePath)
            If Array.IndexOf(regkey.GetValueNames(), Keyname) <> -1 Then
                Answ = MsgBox("The Registrykey '" & Keyname & "' already exists!" & vbNewLine & "Overwrite it anyway?", MsgBoxStyle.YesNo + MsgBoxStyle.Question)
                If Answ = MsgBoxResult.No Then Exit Sub
            End If
            regkey.SetValue(Keyname, FilePath)
            ReadAutorun()
        End If

        'Eintrag in andere Sektion verschieben
        If data.GetDataPresent("treenode") Then
            DragNode = data.GetData("treenode")
            dragtag = DragNode.Tag
            If regkey Is dragtag.regkey Then Exit Sub
            If Regkey_Add(dragtag.Value, dragtag.KeyName, TargetNode, False) Then
                dragtag.regkey.DeleteValue(dragtag.KeyName)
                ReadAutorun()
            End If
        End If
    End Sub

    Private Sub TV_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TV.DragOver
        TV.Focus()
        e.Effect = DragDropEffects.None

        Dim TargetNode As TreeNode
        TargetNode = TV.GetNodeAt(TV.PointToClient(New Point(e.X, e.Y)))
        If Not TargetNode Is Nothing AndAlso TargetNode.Parent Is Nothing Then
            If e.Data.GetDataPresent("FileDrop") Then
                e.Effect = DragDropEffects.Link
            End If
            If e.Data.GetDataPresent("treenode") Then
                e.Effect = DragDropEffects.Move
            End If
            TV.SelectedNode = TV.GetNodeAt(TV.PointToClient(New Point(e.X, e.Y)))
        End If
    End Sub

    Private Sub TV_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles TV.ItemDrag
        Dim data As New DataObject
        If CType(TV.SelectedNode.Tag, _regkey_tag).isParent Then Exit Sub
        data.SetData("treenode", TV.SelectedNode)
        TV.DoDragDrop(data, DragDropEffects.Move)
    End Sub

    Private Sub TV_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TV.MouseDown
        TV.SelectedNode = TV.GetNodeAt(e.X, e.Y)
    End Sub

    Private Sub TV_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TV.KeyDown
        Select Case e.KeyCode
            Case Keys.Delete
                Regkey_Del()
            Case Keys.Insert
                Regkey_Add("", "", TV.SelectedNode, True)
            Case Keys.F5
                ReadAutorun()
            Case Keys.Enter
                Regkey_Mod()
        End Select
    End Sub

#End Region

    '=========================== NAVIGATION & PANELS ==========================

#Region "Panels"

    Private Sub Panel_Main_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel_Main.Paint
        DrawVisualFrame(Panel_Main, e.Graphics)
    End Sub

    Private Sub Panel3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel3.Paint
        DrawPanelFrame(Panel3, e.Graphics, "Tasks", GetIcon(Shell32Path, 57, IconSize.Small))
    End Sub

    Private Sub Panel4_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel4.Paint
        DrawPanelFrame(Panel4, e.Graphics, "Details", Nothing)
    End Sub

    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        Dim gr As Graphics = e.Graphics
        DrawPanelRectangle(Panel1, gr)
        gr.DrawIcon(GetIcon(Shell32Path, 157, IconSize.Small), LL_Autoplay.Left - 20, LL_Autoplay.Top)
        gr.DrawIcon(GetIcon(Shell32Path, 109, IconSize.Small), LL_Disable.Left - 20, LL_Disable.Top)
        gr.DrawIcon(GetIcon(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\Cleanmgr.exe", 0, IconSize.Small), LL_Autorun.Left - 20, LL_Autorun.Top)
        gr.DrawIcon(GetIcon(Environment.GetFolderPath(Environment.SpecialFolder.Windows) & "\Regedit.exe", 0, IconSize.Small), LL_Backup.Left - 20, LL_Backup.Top)
        gr.DrawIcon(GetIcon(Shell32Path, 221, IconSize.Small), LL_About.Left - 20, LL_About.Top)
    End Sub

    Private Sub Panel2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint
        DrawPanelRectangle(Panel2, e.Graphics)
    End Sub

    Private Sub LL_Navigation_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            LL_ShowPanel(sender)
        End If
    End Sub

    Private Sub LL_Navigation_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyData = Keys.Enter Then
            LL_ShowPanel(sender)
        End If
    End Sub

    Private Sub LL_ShowPanel(ByVal sender As Object)
        Dim index As Integer
        Dim LL As LinkLabel = sender
        index = LL.Links(0).LinkData
        If Panel_Index <> index Then
            ShowNormalPanel(index)
        End If
        Panel_Index = index
    End Sub

    Sub ShowNormalPanel(ByVal Panel As _Panels)
        Dim ExpandDetails As Boolean = False
        Dim ShowPanel As System.Windows.Forms.Panel

        Select Case Panel
            Case _Panels.AutoplayHandler
                ShowPanel = panel_autoplay
                cTab.SelectedIndex = 0
                LoadTab()
                ShowDetailsAutoPlay()
                ExpandDetails = True
            Case _Panels.DisableAutoplay
                ShowPanel = panel_disable
                Panel2.Tag = "Note: Drives which have been detected on your system are marked bold." & vbNewLine & vbNewLine & "By Default Autoplay is enabled on all drives."
                ReadAutoplayEnabled()
                ShowDetailsDisable()
                ExpandDetails = True
            Case _Panels.Autorun
                ShowPanel = panel_autorun
                Panel2.Tag = "Note: All changes are applied directly to the Registry." & vbNewLine & vbNewLine & "You can create a Backup of these Autorun sections."
                ReadAutorun()
                ShowDetailsAutoRun()
                ExpandDetails = True
            Case _Panels.RestoreBackup
                ShowPanel = panel_backup
                GetBackupFiles()
                ExpandDetails = False
            Case _Panels.About
                ShowPanel = panel_about
                ShowDetailsAbout()
                ExpandDetails = True
        End Select

        'Details ein-/ausklappen
        Timer1.Enabled = False
        AnimationAngle = 0
        RemoveHandler Timer1.Tick, AddressOf PanelCollapse
        RemoveHandler Timer1.Tick, AddressOf PanelExpand
        If ExpandDetails Then
            AddHandler Timer1.Tick, AddressOf PanelExpand
            Timer1.Start()
        ElseIf Panel2.Height = 160 Then
            AddHandler Timer1.Tick, AddressOf PanelCollapse
            Timer1.Start()
        ElseIf Panel2.Height < 160 Then
            Panel2.Height = 0
        End If

        panel_head.Tag = ShowPanel.Text
        panel_head.Refresh()

        'andere Panels ausblenden
        For Each p As System.Windows.Forms.Panel In Me.Controls
            If p.Text <> "" AndAlso Not p Is ShowPanel Then
                p.Visible = False
            End If
        Next

        ShowPanel.BringToFront()
        ShowPanel.Visible = True
    End Sub

    Sub RemoveAllControls()
        Panel2.Controls.Clear()
    End Sub

    Sub ShowDescription(ByVal Text As String)
        For Each c As Control In Panel2.Controls
            If c.Name = "desc" Then
                c.Text = Text
            End If
        Next
    End Sub

    Sub ShowDetailsAutoPlay()
        Dim ctrls As Array
        Dim cmd_AddHandler As New Button
        Dim cmd_Backup As New Button
        Dim desc As New Label

        desc.Text = Panel2.Tag
        desc.Name = "desc"
        AddHandler cmd_AddHandler.Click, AddressOf cmd_AddHandler_OnClick
        AddHandler cmd_Backup.Click, AddressOf cmd_Backup_AUTOPLAY_OnClick
        cmd_AddHandler.FlatStyle = FlatStyle.System
        cmd_Backup.FlatStyle = FlatStyle.System
        cmd_AddHandler.Text = "Add Handler"
        cmd_Backup.Text = "Backup Handlers"
        desc.SetBounds(10, 8, Panel2.Width - 20, 100)
        cmd_AddHandler.SetBounds(10, 96, Panel2.Width - 20, 24)
        cmd_Backup.SetBounds(10, 126, Panel2.Width - 20, 24)

        ctrls = Array.CreateInstance(GetType(Control), 3)
        ctrls(0) = cmd_AddHandler
        ctrls(1) = cmd_Backup
        ctrls(2) = desc
        RemoveAllControls()
        Panel2.Controls.AddRange(ctrls)
    End Sub

    Sub ShowDetailsDisable()
        Dim desc As New Label
        desc.Text = Panel2.Tag
        desc.Name = "desc"
        desc.SetBounds(10, 8, Panel2.Width - 20, 100)
        RemoveAllControls()
        Panel2.Controls.Add(desc)
    End Sub

    Sub ShowDetailsAutoRun()
        Dim ctrls As Array
        Dim cmd_Backup As New Button
        Dim desc As New Label

        desc.Text = Panel2.Tag
        desc.Name = "desc"
        AddHandler cmd_Backup.Click, AddressOf cmd_Backup_AUTORUN_OnClick
        cmd_Backup.FlatStyle = FlatStyle.System
        cmd_Backup.Text = "Backup Autoruns"
        cmd_Backup.SetBounds(10, 126, Panel2.Width - 20, 24)
        desc.SetBounds(10, 8, Panel2.Width - 20, 100)

        ctrls = Array.CreateInstance(GetType(Control), 2)
        ctrls(0) = cmd_Backup
        ctrls(1) = desc
        RemoveAllControls()
        Panel2.Controls.AddRange(ctrls)
    End Sub

    Sub ShowDetailsAbout()
        Dim chk_Update As CheckBox
        Dim LL_Links As New LinkLabel
        chk_Update = New CheckBox

        AddHandler LL_Links.LinkClicked, AddressOf OpenLinks
        AddHandler chk_Update.CheckedChanged, AddressOf ToggleAutoUpdate

        LL_Links.Text = "Web site:" & vbNewLine & "> www.toolbox.example" & vbNewLine & vbNewLine & "Updates:" & vbNewLine & "> Check for Updates..." & vbNewLine & vbNewLine & "Contact:" & vbNewLine & "> Feedback"
        LL_Links.Links.Add(13, 19, "www")
        LL_Links.Links.Add(48, 20, "update")
        LL_Links.Links.Add(84, 8, "mail")
        LL_Links.ActiveLinkColor = Color.Blue
        LL_Links.LinkBehavior = LinkBehavior.NeverUnderline
        LL_Links.SetBounds(10, 10, Panel2.Width - 20, 110)

        chk_Update.Text = "Check for Updates"
        chk_Update.FlatStyle = FlatStyle.System
        chk_Update.SetBounds(16, LL_Links.Bottom + 6, Panel2.Width - 20, 24)

        RemoveAllControls()
        Panel2.Controls.Add(LL_Links)
        Panel2.Controls.Add(chk_Update)

        Try
            chk_Update.Checked = Registry.CurrentUser.OpenSubKey("Software\APR", True).GetValue("AllowAutoUpdate", True)
        Catch ex As Exception
            chk_Update.Checked = True
        End Try
    End Sub

    Sub ToggleAutoUpdate(ByVal sender As Object, ByVal e As EventArgs)
        Dim chk As CheckBox = sender
        Registry.CurrentUser.CreateSubKey("Software\APR")
        Registry.CurrentUser.OpenSubKey("Software\APR", True).SetValue("AllowAutoUpdate", chk.Checked)
    End Sub

    Sub OpenLinks(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
        Dim LinkData As String = e.Link.LinkData
        Select Case LinkData
            Case "www"
                GotoURL("www.toolbox.example")
            Case "mail"
                Help_WriteFeedback()
            Case "update"
                UpdateApp(0)
        End Select
    End Sub

    Private Sub panel_disable_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panel_disable.Resize
        Dim w As Integer = panel_disable.Width
        lv.SetBounds(10, 28, w - 20, 260)
        cmd_panel_disable_Apply.Top = lv.Bottom + 8
        cmd_panel_disable_Default.Top = cmd_panel_disable_Apply.Top
    End Sub

    Private Sub cmd_panel_disable_Apply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_panel_disable_Apply.Click
        SaveAutoplayEnabled()
    End Sub

    Private Sub cmd_panel_disable_Default_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_panel_disable_Default.Click
        For i As Integer = 0 To lv.Items.Count - 1
            lv.Items(i).Checked = True
        Next
        SaveAutoplayEnabled()
    End Sub

    Private Sub panel_autorun_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panel_autorun.Resize
        Dim h As Integer
        Dim w As Integer = panel_autorun.Width
        h = panel_autorun.Height
        TV.SetBounds(10, 28, w - 20, h - 28 - 10)
    End Sub

    Private Sub panel_disable_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panel_disable.Paint
        DrawPanelBackground(panel_disable, e.Graphics, "Autoplay is enabled on these drives:")
    End Sub

    Private Sub panel_autoplay_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panel_autoplay.Paint
        DrawPanelBackground(panel_autoplay, e.Graphics, "Add new Handlers, modify them or remove unwanted or corrupted entries.")
    End Sub

    Private Sub panel_autorun_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panel_autorun.Paint
        DrawPanelBackground(panel_autorun, e.Graphics, "Simply use Drag & Drop to move entries into different sections.")
    End Sub

    Private Sub panel_autoplay_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panel_autoplay.Resize
        Dim h As Integer
        Dim w As Integer = panel_autoplay.Width
        h = panel_autoplay.Height
        cTab.SetBounds(10, 28, w - 20, h - 10 - 28)
        Box.SetBounds(10, 16, cTab.Width - 30, 280)
    End Sub

    Private Sub panel_about_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panel_about.Paint
        DrawPanelBackground(panel_about, e.Graphics, "Some information about this utility.")
        DrawPanelAbout(panel_about, e.Graphics)
    End Sub

    Private Sub panel_backup_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panel_backup.Paint
        DrawPanelBackground(panel_backup, e.Graphics, "Restore Backups of the Registry from different sections.")
    End Sub

    Private Sub panel_backup_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panel_backup.Resize
        Dim h As Integer
        Dim w As Integer = panel_autoplay.Width
        h = panel_autoplay.Height
        panel_backup.Controls.Add(Box_Backup)
        Box_Backup.SetBounds(10, 28, w - 20, h - 38)
    End Sub

#End Region


    '=========================== BACKUP/Restore HANDLER ========================== 


#Region "Restore Backup"


    Sub GetBackupFiles()
        Directory.CreateDirectory(Application.StartupPath & "\Backups")
        Dim BackupFiles() As String = IO.Directory.GetFiles(Application.StartupPath & "\Backups", "*.reg")
        Dim regeditpath As String = Environment.GetFolderPath(Environment.SpecialFolder.Windows) & "\regedit.exe"

        Box_Backup.Items.Clear()
        For Each BackupFile As String In BackupFiles
            'Backupdatei zu einer lv Klasse hinzufügen.
            Box_Backup.Items.Add(New ListBoxExItem(Path.GetFileName(BackupFile), BackupFile, Nothing, GetIcon(regeditpath, 0, IconSize.Large), "Backup from " & File.GetCreationTime(BackupFile)))
        Next
    End Sub

    Sub RestoreBackup()
        Dim Item As ListBoxExItem = Box_Backup.SelectedItem
        If Item Is Nothing Then Exit Sub

        Dim Answ As MsgBoxResult
        Answ = MsgBox("Restore " & Item.Text & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question)
        If Answ <> MsgBoxResult.Yes Then Exit Sub
        Shell("regedit.exe /s  """ & Item.Tag & """", AppWinStyle.MinimizedFocus, False)
    End Sub

    Sub ViewBackup()
        Dim Item As ListBoxExItem = Box_Backup.SelectedItem
        Shell("notepad.exe """ & Item.Tag & """", AppWinStyle.NormalFocus, False)
    End Sub

    Sub DeleteBackup()
        Dim Item As ListBoxExItem = Box_Backup.SelectedItem
        Dim filepath As String = Item.Tag
        Dim index As Integer = Box_Backup.SelectedIndex
        Dim Answ As MsgBoxResult

        Answ = MsgBox("Delete " & Item.Text2 & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation)
        If Answ = MsgBoxResult.Yes Then
            If System.IO.File.Exists(filepath) Then Kill(filepath)
            GetBackupFiles()
        End If

        'Positionieren
        Dim newcount As Integer = Box_Backup.Items.Count
        If newcount = 0 Then Exit Sub
        If index > (newcount - 1) Then index = newcount - 1
        Box_Backup.SelectedIndex = index
    End Sub

    Sub OpenBackupFolder()
        Dim Item As ListBoxExItem = Box_Backup.SelectedItem
        Shell("explorer.exe """ & Directory.GetParent(Item.Tag).FullName & """", AppWinStyle.NormalFocus, False)
    End Sub

    Sub Box_Backup_OnMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim Item As ListBoxExItem = Box_Backup.SelectedItem
        If Item Is Nothing Then Exit Sub

        If Not e.Button = MouseButtons.Right Then Exit Sub

        CM2.Show(Box_Backup, New Point(e.X, e.Y))
    End Sub

    Sub Box_Backup_OnDoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        RestoreBackup()
    End Sub

    Sub Box_Backup_OnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If Box_Backup.SelectedItem Is Nothing Then Exit Sub
        Select Case e.KeyCode
            Case Keys.Enter
                RestoreBackup()
            Case Keys.Delete
                DeleteBackup()
            Case Keys.F5
                GetBackupFiles()
        End Select
    End Sub

    Sub CM2_OnClick(ByVal Sender As Object, ByVal e As EventArgs)
        Dim m As MenuItem = Sender

        Select Case m.Index
            Case 0
                RestoreBackup()
            Case 1
                ViewBackup()
            Case 2
                DeleteBackup()
            Case 4
                OpenBackupFolder()
        End Select

    End Sub

#End Region

    '=========================== SHOWPROPERTIES =========================== 

#Region "showproperties"
    Private Sub panel_head_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles panel_head.Paint
        DrawPanelGradient(panel_head, e.Graphics)
    End Sub

    Sub Thread_Start_ShowProperties()
        Thread_ShowProperties = New Thread(AddressOf ShowProp)
        Thread_ShowProperties.Start()
    End Sub

    Sub ShowProp()
        Call ShowFileProperties(0, Prop_File)
        Thread_ShowProperties.Abort()
    End Sub
#End Region


    Public Sub CM3_OnClick(ByVal Sender As Object, ByVal e As EventArgs)
        Dim m As MenuItem = Sender
        Dim rt As _regkey_tag
        Dim value As String
        Dim appfolder As String = ""

        If TV.SelectedNode Is Nothing Then Exit Sub
        rt = TV.SelectedNode.Tag
        value = rt.Value


        Try
            Select Case m.Index
                Case 0 'add
                    Regkey_Add("", "", TV.SelectedNode)
                Case 1 'modify
                    Regkey_Mod()
                Case 2 'delete
                    Regkey_Del()
                Case 3 'move
                    RegKey_MoveToTrash()
                Case 5 'run
                    RunFile(value)
                Case 6 'explore
                    appfolder = Path.GetDirectoryName(getappstring(value))
                    If Not value Like "*:\*.*" Then appfolder = Environment.GetFolderPath(Environment.SpecialFolder.System)
                    Shell("explorer.exe """ & appfolder & """", AppWinStyle.NormalFocus)
                Case 7 'props
                    Prop_File = getappstring(value)
                    Thread_Start_ShowProperties()
                Case 8 'clearall
                    RegKey_DeleteAllValues()
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    Public Sub CM3_OnPopup(ByVal sender As Object, ByVal e As EventArgs)
        If TV.SelectedNode Is Nothing Then Exit Sub
        Dim rt As _regkey_tag = TV.SelectedNode.Tag
        Dim p As Boolean = rt.isParent
        Dim deleted As Boolean = (rt.regkey.Name.ToLower = "HKEY_CURRENT_USER\Software\APR\DeletedEntries".ToLower)

        CM3.MenuItems(0).Enabled = p And Not deleted
        CM3.MenuItems(1).Enabled = Not p
        CM3.MenuItems(2).Enabled = Not p
        CM3.MenuItems(3).Enabled = Not p And Not deleted
        CM3.MenuItems(4).Enabled = Not p
        CM3.MenuItems(5).Enabled = Not p
        CM3.MenuItems(6).Enabled = Not p
        CM3.MenuItems(7).Enabled = Not p
        CM3.MenuItems(8).Visible = deleted And p

    End Sub


#Region "Codeframework"


    Dim AnimationAngle As Double = 0


    '=================
    '     toggle
    '=================
    Sub PanelCollapse(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As Double = 0

        If Panel2.Height = 0 Then Exit Sub

        If a <= 1 Then
            a = Math.Sin(AnimationAngle)
            AnimationAngle += Math.PI / 64 ' In 64 Schritten einsmal Halbkreis
            Panel2.Height = 160 - (a * 160)

            If a > 0.99 Then
                Panel2.Height = Nothing
                Panel2.Controls.Clear()
                a = 0
                AnimationAngle = 0
                RemoveHandler Timer1.Tick, AddressOf PanelCollapse
                Timer1.Stop()

            End If
        End If

    End Sub

    Sub PanelExpand(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As Double = 0


        If Panel2.Height = 160 Then Exit Sub

        If a <= 1 Then

            a = Math.Sin(AnimationAngle)

            AnimationAngle += Math.PI / 32 ' In 32 Schritten einsmal Halbkreis

            Panel2.Height = a * 160
            Panel2.Refresh()


            If a = 1 Then
                a = 0
                AnimationAngle = 0
                RemoveHandler Timer1.Tick, AddressOf PanelExpand

                Timer1.Stop()

            End If

        End If

    End Sub

#End Region

#Region "Backup/Restore section"

    Sub cmd_AddHandler_OnClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Handler_Add()
    End Sub

    Sub cmd_Backup_AUTORUN_OnClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim register_keys As New ArrayList
        register_keys.Add(Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run", False))
        register_keys.Add(Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\RunOnce", False))
        register_keys.Add(Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", False))
        register_keys.Add(Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\RunOnce", False))
        register_keys.Add(Registry.CurrentUser.OpenSubKey("Software\APR\DeletedEntries", False))

        Make_Backup(register_keys)

    End Sub

    Sub cmd_Backup_AUTOPLAY_OnClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim register_keys As New ArrayList
        register_keys.Add(Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\EventHandlers", False))
        register_keys.Add(Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers\Handlers", False))
        Make_Backup(register_keys)

    End Sub

    Sub Make_Backup(ByVal Keys As ArrayList)
        Dim Filename_Suffix As String
        Dim strArguments As String

        Dim Backup_Time As String = Format(Date.Now, "HH-mm-ss")
        Dim Backup_Date As String = Format(Date.Today, "yy-MM-dd")
        Dim Backup_DateTime As String = Backup_Date & "_" & Backup_Time



        Dim strCommand As String = "regedit.exe /e "

        Dim FileName As String
        Dim KeyName As String
        Dim Extension As String = ".reg"

        Dim Parentkey As String
        Directory.CreateDirectory(Application.StartupPath & "\Backups")

        For Each reg As Microsoft.Win32.RegistryKey In Keys

            If reg Is Nothing OrElse (reg.ValueCount = 0 And reg.SubKeyCount = 0) Then Continue For

            KeyName = reg.Name
            Parentkey = KeyName.Split("\").GetValue(0)

            Select Case Parentkey
                Case "HKEY_LOCAL_MACHINE"
                    Filename_Suffix = "HKLM"
                Case "HKEY_CURRENT_USER"
                    Filename_Suffix = "HKCU"
            End Select

            FileName = Path.GetFileNameWithoutExtension(KeyName.Replace("\", "/"))

            'A bisschen unsauber das alles, ich weiss...:)
            strArguments = strCommand & """" & Application.StartupPath & "\Backups\" & Backup_DateTime & "_" & Filename_Suffix & "-" & FileName & Extension & """ " & KeyName
            Shell(strArguments, AppWinStyle.MinimizedFocus, True)

            reg.Close()
        Next

        GetBackupFiles()
        MsgBox("A backup of all affected sections has been created succesfully.", MsgBoxStyle.Information)
    End Sub

    Sub GotoURL(ByVal URL As String)
        Try
            Process.Start(URL)
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try
    End Sub


    Sub Help_WriteFeedback()
        Dim MailAddress As String = "feedback@toolbox.example"
        Dim psubject As String = "Feedback Autoplay Repair " & Application.ProductVersion

        Try
            Process.Start("mailto:" & MailAddress & "?Subject=" & psubject)
        Catch ex As System.Exception
            MsgBox(ex.Message, MsgBoxStyle.Information)
        End Try
    End Sub


#End Region

End Class
