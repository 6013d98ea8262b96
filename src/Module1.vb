Imports Microsoft.Win32
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Public Module Module1

    ''' <summary>
    ''' Values 1 and 2 select which handle GetIcon returns. Only the value Small changes the flag
    ''' passed by GetDefaultIcon; Large and anything else request the large icon.
    ''' </summary>
    Public Enum IconSize
        Small = 1
        Large = 2
    End Enum

    Public Enum _Panels
        AutoplayHandler = 0
        DisableAutoplay = 1
        Autorun = 2
        RestoreBackup = 3
        About = 4
    End Enum

    ''' <summary>
    ''' Each member is turned into a handler type name by GetHandlerTypeName, so a new member needs
    ''' a matching Case there.
    ''' </summary>
    Public Enum _EventHandlers As Integer
        MusikFiles = 0
        Pictures = 1
        VideoFiles = 2
        MixedContent = 3
        AudioCD = 4
        DVD = 5
        Burn = 6
    End Enum

    Public Structure _regkey_tag
        Dim regkey As Microsoft.Win32.RegistryKey
        Dim KeyName As String
        Dim Value As String
        Dim isParent As Boolean
    End Structure


    ''' <summary>
    ''' These three flags occupy separate bits, so ShowFileProperties can add them: 12 + &amp;H40 +
    ''' &amp;H400 = &amp;H44C, the same as combining them with Or.
    ''' </summary>
    Public Const SEE_MASK_INVOKEIDLIST As Integer = 12
    Public Const SEE_MASK_NOCLOSEPROCESS As Integer = &H40
    Public Const SEE_MASK_FLAG_NO_UI As Integer = &H400

    ''' <summary>
    ''' Layout handed to ShellExecuteEx by reference. The fields must stay in this order because the
    ''' native call reads them by position.
    ''' </summary>
    Private Structure SHELLEXECUTEINFO
        Public cbSize As Integer
        Public fMask As Integer
        Public hwnd As Integer
        Public lpVerb As String
        Public lpFile As String
        Public lpParameters As String
        Public lpDirectory As String
        Public nShow As Integer
        Public hInstApp As Integer
        Public lpIDList As Integer
        Public lpClass As String
        Public hkeyClass As Integer
        Public dwHotKey As Integer
        Public hIcon As Integer
        Public hProcess As Integer
    End Structure
    Private Declare Function ShellExecuteEx Lib "shell32.dll" (ByRef SEI As SHELLEXECUTEINFO) As Integer

    ''' <summary>
    ''' Fills the two one-element handle arrays with at most nIcons large and small icon handles.
    ''' The caller must release them with DestroyIcon.
    ''' </summary>
    Declare Auto Function ExtractIconEx Lib "shell32.dll" (ByVal lpszFile As String, ByVal nIconIndex As Integer, ByVal phiconLarge() As IntPtr, ByVal phiconSmall() As IntPtr, ByVal nIcons As Integer) As IntPtr
    Declare Auto Function DestroyIcon Lib "User32.dll" (ByVal phicon As IntPtr) As Boolean

    Private Declare Function LoadLibrary Lib "kernel32" Alias "LoadLibraryA" (ByVal lpLibFileName As String) As Integer
    Private Declare Function LoadString Lib "user32" Alias "LoadStringA" (ByVal hInstance As Integer, ByVal wID As Integer, ByVal lpBuffer As String, ByVal nBufferMax As Integer) As Integer


    ''' <summary>
    ''' The uFlags bits decide which members of SHFILEINFO are filled. GetDefaultIcon asks only for
    ''' hIcon.
    ''' </summary>
    Private Declare Auto Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, ByVal dwFileAttributes As Int32, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Int32, ByVal uFlags As Int32) As IntPtr
    ''' <summary>
    ''' SHGFI_LARGEICON is zero, so ORing it with SHGFI_ICON gives &amp;H100, while the small
    ''' variant gives &amp;H101.
    ''' </summary>
    Const SHGFI_ICON = &H100
    Const SHGFI_SMALLICON = &H1
    Const SHGFI_LARGEICON = &H0

    Private Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Int32
        Public dwAttributes As Int32
        Public szDisplayName As String
        Public szTypeName As String
    End Structure

    ''' <summary>
    ''' Public, mutable display captions for the media categories, shared module-wide.
    ''' </summary>
    Public sDVD As String = "DVD"
    Public sAudio As String = "Audio CD"
    Public sBurn As String = "Blank disc"
    Public sVideofiles As String = "Video files"
    Public sAudiofiles As String = "Audio files"
    Public sPics As String = "Images"
    Public sMix As String = "Mixed content"

    ''' <summary>
    ''' System folder path plus shell32.dll. GetIcon falls back to it when the requested file does
    ''' not exist.
    ''' </summary>
    Public Shell32Path As String = System.Environment.GetFolderPath(Environment.SpecialFolder.System) + "\shell32.dll"

    ''' <summary>
    ''' Holds the process id returned by Shell when UpdateApp launches the updater. It stays 0 until
    ''' then.
    ''' </summary>
    Public PID_Updater As Integer = 0
    Public Panel_Index As Integer = 0
    Public SelItem As ListBoxExItem

    ''' <summary>
    ''' Opens the shell's Properties dialog for File by invoking the "properties" verb. No UI is
    ''' shown for errors because of SEE_MASK_FLAG_NO_UI, and the ShellExecuteEx result is discarded.
    ''' </summary>
    Public Sub ShowFileProperties(ByVal hwnd As Long, ByVal File As String)
        Dim SEI As SHELLEXECUTEINFO = Nothing
        SEI.lpFile = File
        SEI.hwnd = hwnd
        ' INVOKEIDLIST makes the verb be looked up through the item's shell context menu, which is
        ' how "properties" is reached.
        SEI.fMask = SEE_MASK_INVOKEIDLIST + SEE_MASK_NOCLOSEPROCESS + SEE_MASK_FLAG_NO_UI
        SEI.lpVerb = "properties"
        SEI.lpParameters = Chr(0)
        SEI.lpDirectory = Chr(0)
        ' The native call checks cbSize against the structure it expects, so this is set after all
        ' string fields are assigned.
        SEI.cbSize = Len(SEI)
        SEI.nShow = 0
        SEI.hInstApp = 0
        SEI.lpIDList = 0
        ShellExecuteEx(SEI)
    End Sub

    ''' <summary>
    ''' Reads string resource ID from a module by loading it, letting LoadString write into a
    ''' 255-char buffer pre-filled with null characters, and then trimming the null padding that was
    ''' not overwritten.
    ''' </summary>
    Public Function GetStringFromDLL(ByVal Filename As String, ByVal ID As Integer) As String
        Dim Buffer As New String(New Char, 255)
        Dim LibId As Integer
        LibId = LoadLibrary(Filename)
        LoadString(LibId, ID, Buffer, 255)
        Return Buffer.Trim(Chr(0))
    End Function

    ''' <summary>
    ''' Extracts one icon at Index from File, clones the requested size, and destroys both native
    ''' handles. The returned Icon therefore does not depend on handles that have already been
    ''' released.
    ''' </summary>
    Public Function GetIcon(ByVal File As String, ByVal Index As Integer, ByVal size As Module1.IconSize) As Icon
        Dim hIcon() As IntPtr = {New IntPtr}
        Dim hIconSm() As IntPtr = {New IntPtr}
        Dim ret As Icon
        ' A missing file is replaced by shell32.dll with index -338. A negative index tells
        ' ExtractIconEx to treat the value as a resource identifier rather than a position.
        If Not System.IO.File.Exists(File) Then
            File = Shell32Path
            Index = -338
        End If
        ExtractIconEx(File, Index, hIcon, hIconSm, 1)
        If size = Module1.IconSize.Large Then
            ' Icon.FromHandle does not own the handle, so Clone must happen before DestroyIcon, or
            ' the returned icon would refer to a freed handle.
            ret = Icon.FromHandle(hIcon(0)).Clone
            DestroyIcon(hIcon(0))
            DestroyIcon(hIconSm(0))
            Return ret
        Else
            ret = Icon.FromHandle(hIconSm(0)).Clone
            DestroyIcon(hIconSm(0))
            DestroyIcon(hIcon(0))
            Return ret
        End If
    End Function

    ''' <summary>
    ''' Maps each _EventHandlers member to the handler type name string. A value outside the seven
    ''' members falls through the Select and returns Nothing.
    ''' </summary>
    Public Function GetHandlerTypeName(ByVal EventhandlerIndex As _EventHandlers) As String
        Select Case EventhandlerIndex
            Case _EventHandlers.AudioCD
                Return "PlayCDAudioOnArrival"
            Case _EventHandlers.DVD
                Return "PlayDVDMovieOnArrival"
            Case _EventHandlers.MixedContent
                Return "MixedContentOnArrival"
            Case _EventHandlers.MusikFiles
                Return "PlayMusicFilesOnArrival"
            Case _EventHandlers.Pictures
                Return "ShowPicturesOnArrival"
            Case _EventHandlers.VideoFiles
                Return "PlayVideoFilesOnArrival"
            Case _EventHandlers.Burn
                Return "HandleCDBurningOnArrival"
        End Select
    End Function

    ''' <summary>
    ''' Asks the shell for the icon it associates with FilePath, cloned so the native handle can be
    ''' destroyed. Any exception is swallowed and the function then returns Nothing.
    ''' </summary>
    Public Function GetDefaultIcon(ByVal FilePath As String, ByVal IconSize As Module1.IconSize) As System.Drawing.Icon
        Try
            Dim param As Integer
            Dim myFileInfo As New SHFILEINFO
            ' Example: Small gives SHGFI_ICON Or SHGFI_SMALLICON = &H101. Every other value gives
            ' &H100.
            If IconSize = IconSize.Small Then
                param = SHGFI_SMALLICON
            Else
                param = SHGFI_LARGEICON
            End If
            SHGetFileInfo(FilePath, 0&, myFileInfo, Marshal.SizeOf(myFileInfo), SHGFI_ICON Or param)
            GetDefaultIcon = Icon.FromHandle(myFileInfo.hIcon).Clone
            DestroyIcon(myFileInfo.hIcon)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Runs a silent update check on a new thread so the caller's thread is not blocked while Shell
    ''' starts the updater.
    ''' </summary>
    Public Sub thread_StartUpdateApp()
        Dim t_updateapp As New Thread(AddressOf thread_SilentUpdateApp)
        t_updateapp.Start()
    End Sub

    Public Sub thread_SilentUpdateApp()
        UpdateApp(1)
    End Sub

    ''' <summary>
    ''' Builds one "*"-delimited argument string for Updater.exe and starts it through Shell. A
    ''' SilentUpdate of 1 starts it without taking focus.
    ''' </summary>
    Public Sub UpdateApp(ByVal SilentUpdate As Integer)

        ' Every piece ends with "*", so the concatenated command line reads " *part1*part2*...*".
        ' The receiving program splits on that character, and the order of the pieces below is the
        ' order it reads them.
        Dim UpdatePath As String = "http://downloads.example/apr/" & "*"
        Dim UpdatetxtDown As String = "updates/apr_en.info" & "*"
        Dim UpdatesDown As String = "updates/apr/" & "*"
        Dim CurrentDir As String = System.Windows.Forms.Application.StartupPath & "\" & "*"
        Dim CurrentFile As String = "Autoplay Repair" & "*"
        Dim CacheDir As String = System.Windows.Forms.Application.StartupPath & "\Updates\" & "*"
        Dim PathToFile As String = System.Windows.Forms.Application.ExecutablePath & "*"
        Dim ProductVersion As String = System.Windows.Forms.Application.ProductVersion & "*"

        ' Fixed log flag "0*". The silent flag becomes "1*" or "0*" from the integer argument.
        Dim writelog As String = 0 & "*"
        Dim Silent As String = SilentUpdate & "*"

        Dim styles As AppWinStyle = AppWinStyle.NormalFocus
        Dim Updater As String = System.Windows.Forms.Application.StartupPath & "\Updater.exe"


        If SilentUpdate = 1 Then
            styles = AppWinStyle.NormalNoFocus
        End If

        ' Without the updater executable a critical message box is shown and nothing is launched,
        ' so PID_Updater keeps its previous value.
        If Not System.IO.File.Exists(Updater) Then
            MsgBox("Auto Update failed! Could not find '" & Updater & "'." & vbCrLf & "Please reinstall Autoplay Repair to install all missing components.", MsgBoxStyle.Critical) : Exit Sub
        End If

        ' With Wait set to False, Shell returns the new process id immediately, and that id is
        ' stored in PID_Updater.
        PID_Updater = Shell(Updater & " *" & UpdatePath & UpdatetxtDown & UpdatesDown & CurrentDir & CurrentFile & CacheDir & PathToFile & ProductVersion & writelog & Silent, styles, False, -1)

    End Sub

    ''' <summary>
    ''' Paints the About panel: centred title, version, build date and author lines stacked downward
    ''' from the top margin, a description block, and a rounded border around them.
    ''' </summary>
    Public Sub DrawPanelAbout(ByVal frm As Control, ByVal g As Graphics)

        'Declaration for the mainflow
        Dim PanelWidth, PanelHeight As Integer
        With frm
            PanelWidth = .ClientRectangle.Width
            PanelHeight = .ClientRectangle.Height
        End With

        'Declarationposition of the text
        Dim leftTopmargin As Integer = 20
        Dim leftBottommargin As Integer = 280

        'Declaration of the rectangles used to position the strings
        Dim Titlerect = New RectangleF(leftTopmargin, leftTopmargin + 24, PanelWidth - leftTopmargin * 2, 28)
        Dim Versionrect = New RectangleF(leftTopmargin, Titlerect.Bottom + 16, PanelWidth - leftTopmargin * 2, 16)
        Dim BuildDaterect = New RectangleF(leftTopmargin, Versionrect.Bottom, PanelWidth - leftTopmargin * 2, 16)
        Dim authorsrect = New RectangleF(leftTopmargin, BuildDaterect.Bottom + 12, PanelWidth - leftTopmargin * 2, 40)
        Dim textrect = New RectangleF(leftTopmargin, leftBottommargin - 60 - leftTopmargin, PanelWidth - leftTopmargin * 2, 100)

        Dim StringAlign As New StringFormat
        StringAlign.Alignment = StringAlignment.Center

        Dim Title, Authors, BuildDate, Version, Text As String
        Title = "Autoplay Repair"
        Authors = "by" & vbCrLf & "Alex Sample"
        Version = "Version " & Left(Application.ProductVersion, 5)
        ' The date shown is the executable's last write time on disk, reduced to the date part.
        BuildDate = "Compiled on " & File.GetLastWriteTime(Application.ExecutablePath).Date
        Text = "A tool designed to manage your Autoplay Handler collection." & vbCrLf & _
               "Attention: It is highly recommend to create a backup of your registry everytime before doing some changes!" & vbCrLf & _
               "Therefore use 'Autoplay Repair's' internal backup facility." & vbCrLf & vbCrLf & _
               "This program is freeware and may be distributed freely without any limitations."

        g.DrawString(Title, New Font(frm.Font.Name, 18, FontStyle.Regular, GraphicsUnit.Point), New SolidBrush(Color.FromArgb(50, 50, 50)), Titlerect, StringAlign)
        g.DrawString(Version, New Font(frm.Font.Name, 8, FontStyle.Bold, GraphicsUnit.Point), New SolidBrush(Color.FromArgb(110, 110, 110)), Versionrect, StringAlign)
        g.DrawString(BuildDate, New Font(frm.Font.Name, 8, FontStyle.Regular, GraphicsUnit.Point), New SolidBrush(Color.FromArgb(150, 150, 150)), BuildDaterect, StringAlign)
        g.DrawString(Authors, New Font(frm.Font.Name, 8, FontStyle.Bold, GraphicsUnit.Point), New SolidBrush(Color.FromArgb(100, 100, 100)), authorsrect, StringAlign)
        g.DrawString(Text, New Font(frm.Font, FontStyle.Regular), New SolidBrush(Color.FromArgb(50, 50, 50)), textrect, StringAlign)
        ' The border's height is leftBottommargin, so it encloses every rectangle above as long as
        ' they end before 308.
        DrawRoundRect(g, New Pen(Color.FromArgb(190, 190, 190)), 10, 28, PanelWidth - 20, leftBottommargin, 8)
        StringAlign.Dispose()

    End Sub

    ''' <summary>
    ''' Builds a closed rounded rectangle of four edges and four arcs of diameter 2*radius, then
    ''' strokes it with p. Consecutive segments are joined by straight lines, and CloseFigure joins
    ''' the last arc back to the first line.
    ''' </summary>
    Public Sub DrawRoundRect(ByVal g As Graphics, ByVal p As Pen, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, ByVal radius As Single)

        Dim gp As New Drawing2D.GraphicsPath
        gp.AddLine(x + radius, y, x + width - (radius * 2), y)
        ' Arc angles go clockwise from the positive x axis: 270 starts at the top of the top-right
        ' corner and sweeps 90 to its right side. The following arcs continue at 0, 90 and 180.
        gp.AddArc(x + width - (radius * 2), y, radius * 2, radius * 2, 270, 90)
        gp.AddLine(x + width, y + radius, x + width, y + height - (radius * 2))
        gp.AddArc(x + width - (radius * 2), y + height - (radius * 2), radius * 2, radius * 2, 0, 90)
        gp.AddLine(x + width - (radius * 2), y + height, x + radius, y + height)
        gp.AddArc(x, y + height - (radius * 2), radius * 2, radius * 2, 90, 90)
        gp.AddLine(x, y + height - (radius * 2), x, y + radius)
        gp.AddArc(x, y, radius * 2, radius * 2, 180, 90)
        gp.CloseFigure()
        g.DrawPath(p, gp)
        gp.Dispose()

    End Sub

    ''' <summary>
    ''' Fills the whole client area with a horizontal gradient, writes the control's Tag text
    ''' centred if it is not empty, and draws a light gray separator on the last pixel row.
    ''' </summary>
    Public Sub DrawPanelGradient(ByVal frm As Control, ByVal g As Graphics)

        'The width and height of the Panel
        Dim PanelWidth, PanelHeight As Integer
        With frm
            PanelWidth = .ClientRectangle.Width
            PanelHeight = .ClientRectangle.Height
        End With

        'drawing the main background
        'now with gradien
        Dim GradientRect As New Rectangle(0, 0, PanelWidth, PanelHeight)
        Dim ColorTopLeft As Color = Color.FromArgb(201, 216, 245)
        Dim ColorBottomRight As Color = Color.White

        'drawing the main Text
        Dim txt As String = frm.Tag
        Dim LinearBrush As Drawing2D.LinearGradientBrush
        Dim StringAlign As New StringFormat
        Dim MainTextRectangle As RectangleF
        StringAlign.Alignment = StringAlignment.Center
        ' Vertical centring uses frm.Height, the outer height, rather than the client height used
        ' for the gradient.
        MainTextRectangle = New RectangleF(0, frm.Height / 2 - (frm.Font.Height / 2), PanelWidth, frm.Font.Height)
        LinearBrush = New Drawing2D.LinearGradientBrush(GradientRect, ColorTopLeft, ColorBottomRight, Drawing2D.LinearGradientMode.Horizontal)
        ' A focus of 0.5 puts the ending colour, white, at the centre and fades back to the blue
        ' starting colour at both edges.
        LinearBrush.SetSigmaBellShape(0.5, 1.0)
        g.FillRectangle(LinearBrush, GradientRect)
        If txt <> "" Then
            Dim TextFont As New Font(frm.Font, FontStyle.Bold), TextBrush As New SolidBrush(Color.FromArgb(64, 64, 64))
            g.DrawString(txt, TextFont, TextBrush, MainTextRectangle, StringAlign)
            TextFont.Dispose() : TextBrush.Dispose()
        End If
        g.DrawLine(Pens.LightGray, 0, PanelHeight - 1, PanelWidth, PanelHeight - 1)
        LinearBrush.Dispose()
        StringAlign.Dispose()

    End Sub

    Public Sub DrawPanelRectangle(ByVal frm As Control, ByVal g As Graphics)

        ' Width and height are reduced by 1 so the pen's right and bottom edges fall on the last
        ' visible pixel instead of outside the client area.
        Dim Rectangle As New Rectangle(0, 0, frm.ClientRectangle.Width - 1, frm.ClientRectangle.Height - 1)
        Dim path As New Drawing2D.GraphicsPath
        path.AddRectangle(Rectangle)
        g.DrawPath(Pens.White, path)
        path.Dispose()
    End Sub

    ''' <summary>
    ''' Fills a blue header bar with rounded corners, draws an optional vertically centred icon, and
    ''' then draws Text in bold, shifted right when an icon is present.
    ''' </summary>
    Public Sub DrawPanelFrame(ByVal frm As Control, ByVal g As Graphics, ByVal Text As String, Optional ByVal Icon As Icon = Nothing)

        'Get the panels Height and with
        Dim PanelWidth, PanelHeight As Integer
        With frm
            PanelWidth = .ClientRectangle.Width
            PanelHeight = .ClientRectangle.Height
        End With

        'Draw the Border around the Panel
        Dim PanelRectangle As New Rectangle(0, 0, frm.ClientRectangle.Width, frm.ClientRectangle.Height)
        Dim ColorTopLeft As Color = Color.FromArgb(125, 163, 235)
        Dim ColorBottomRight As Color = Color.FromArgb(187, 210, 255)
        Dim textmargin As Integer = 10
        Dim linearbrush As New Drawing2D.LinearGradientBrush(PanelRectangle, ColorTopLeft, ColorBottomRight, Drawing2D.LinearGradientMode.Horizontal)
        Dim PanelPath As New Drawing2D.GraphicsPath
        ' The two lower arcs start at y = PanelHeight, below the client area. The fill therefore
        ' reaches the bottom edge, and only the top corners appear rounded.
        PanelPath.AddArc(-1, 0, 10, 10, 185, 80)
        PanelPath.AddArc(PanelWidth - 10, 0, 10, 10, 270, 90)
        PanelPath.AddArc(PanelWidth - 10, PanelHeight, 10, 10, 0, 90)
        PanelPath.AddArc(-1, PanelHeight, 10, 10, 95, 90)
        g.FillPath(linearbrush, PanelPath)

        'Draw the Description and the Icon
        If Icon IsNot Nothing Then
            g.DrawIcon(Icon, textmargin, CInt(PanelHeight / 2 - Icon.Height / 2))
            ' The icon occupies x 10 onward, so the text moves from 10 to 30.
            textmargin += 20
        End If
        Dim TextFont As New Font(frm.Font, FontStyle.Bold), TextBrush As New SolidBrush(Color.FromArgb(50, 50, 50))
        g.DrawString(Text, TextFont, TextBrush, textmargin, PanelHeight / 2 - (frm.Font.Height / 2))
        TextFont.Dispose() : TextBrush.Dispose()
        PanelPath.Dispose()
        linearbrush.Dispose()

    End Sub

    ''' <summary>
    ''' Fills the client area with a white-to-pale-blue diagonal gradient and draws Text at (10, 10)
    ''' in the control's own font.
    ''' </summary>
    Public Sub DrawPanelBackground(ByVal frm As Control, ByVal g As Graphics, ByVal Text As String)

        'Get the panels Height and with
        Dim PanelWidth, PanelHeight As Integer
        With frm
            PanelWidth = .ClientRectangle.Width
            PanelHeight = .ClientRectangle.Height
        End With

        'Draw a gradient backgound
        Dim GradientRectangle As New Rectangle(0, 0, frm.ClientRectangle.Width, frm.ClientRectangle.Height)
        Dim Color1 As Color = Color.White
        Dim Color2 As Color = Color.FromArgb(234, 238, 255)
        Dim LinearBrush = New Drawing2D.LinearGradientBrush(GradientRectangle, Color1, Color2, Drawing2D.LinearGradientMode.ForwardDiagonal)

        'draw a rectangle and the text
        g.FillRectangle(LinearBrush, frm.ClientRectangle)
        Dim TextBrush As New SolidBrush(Color.FromArgb(64, 64, 64))
        g.DrawString(Text, frm.Font, TextBrush, 10, 10)
        TextBrush.Dispose()
        LinearBrush.Dispose()

    End Sub

    ''' <summary>
    ''' Paints a blue vertical gradient background, then a white rounded panel inset by 10 pixels,
    ''' then a slightly smaller panel with a horizontal bell-shaped gradient. The blue stays visible
    ''' as a frame and the white as a thin rim.
    ''' </summary>
    Public Sub DrawVisualFrame(ByVal frm As Control, ByVal g As Graphics)

        'Declaration for the mainflow
        Dim PanelWidth, PanelHeight As Integer
        With frm
            PanelWidth = .ClientRectangle.Width
            PanelHeight = .ClientRectangle.Height
        End With

        'draw a litte something in the background
        Dim GradientRectangle As New Rectangle(0, 0, frm.ClientRectangle.Width, frm.ClientRectangle.Height)
        Dim Color1 As Color = Color.FromArgb(98, 160, 232)
        Dim Color2 As Color = Color.FromArgb(83, 115, 191)
        Dim LinearBrush As New Drawing2D.LinearGradientBrush(GradientRectangle, Color1, Color2, Drawing2D.LinearGradientMode.Vertical)
        g.FillRectangle(LinearBrush, frm.ClientRectangle)
        Dim WhiteBrush As SolidBrush = New SolidBrush(Color.White)

        'draw the frame a small frame around your content
        'make it a litte smaller and put it in the middle
        Dim path As New Drawing2D.GraphicsPath
        ' Each corner arc is 10x10. Starting angles of 185 and 95 with 80-degree sweeps trim 5
        ' degrees at the left corners, while the right corners use full quarter arcs.
        path.AddArc(10, 10, 10, 10, 185, 80)
        path.AddArc(PanelWidth - 21, 10, 10, 10, 270, 90)
        path.AddArc(PanelWidth - 21, PanelHeight - 20, 10, 10, 0, 90)
        path.AddArc(10, PanelHeight - 20, 10, 10, 95, 90)
        g.FillPath(WhiteBrush, path)

        'give the panelframe a litte gradient shadow
        Color1 = Color.FromArgb(205, 215, 255)
        Color2 = Color.FromArgb(247, 247, 255)
        ' The shadow brush spans 20 pixels less than the client area, so its gradient pattern
        ' repeats for the remaining strip at the right and bottom.
        Dim rect As New Rectangle(0, 0, frm.ClientRectangle.Width - 20, frm.ClientRectangle.Height - 20)
        Dim ShadowBrush As New Drawing2D.LinearGradientBrush(rect, Color1, Color2, Drawing2D.LinearGradientMode.Horizontal)
        ' A focus of 0.3 places the ending colour 30% of the way across the brush width, with the
        ' starting colour at both ends.
        ShadowBrush.SetSigmaBellShape(0.3, 1)
        Dim path2 As New Drawing2D.GraphicsPath
        ' This path is inset one pixel further than the white panel, leaving a one-pixel white
        ' edge between the blue background and the shaded fill.
        path2.AddArc(11, 11, 10, 10, 185, 80)
        path2.AddArc(PanelWidth - 22, 11, 10, 10, 270, 90)
        path2.AddArc(PanelWidth - 22, PanelHeight - 21, 10, 10, 0, 90)
        path2.AddArc(11, PanelHeight - 21, 8, 10, 95, 90)
        g.FillPath(ShadowBrush, path2)

        'Dispoing everthing and Cleaning up
        path2.Dispose()
        path.Dispose()
        WhiteBrush.Dispose()
        ShadowBrush.Dispose()
        LinearBrush.Dispose()

    End Sub

End Module
