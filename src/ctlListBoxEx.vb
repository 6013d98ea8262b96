' Owner-draws a list box whose rows are ListBoxExItem objects, each with a white or bitmap
' background, an optional icon at the left and one or two lines of text starting 42 pixels in.
' Drawing measures the first line and cuts it to fit with "...", setting the item's
' TextStringTooLong flag. The mouse-move handler reads that flag to show the full text as a
' tooltip. Because of this, the flag only becomes meaningful once the row has been painted.
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Imports Microsoft.Win32

Public Class ListBoxEx
    Inherits System.Windows.Forms.ListBox
    ''' <summary>
    ''' Background drawn stretched across the whole client width behind the selected row, loaded
    ''' once in the constructor.
    ''' </summary>
    Private bmpSelected As Bitmap
    Private tp As ToolTip = New ToolTip
    ''' <summary>
    ''' fb (bold) is used for the first line of default and selected rows, fr (regular) for other
    ''' first lines and always for the second line.
    ''' </summary>
    Private fb As Font
    Private fr As Font
    Public Sub New()
        With Me
            ' Fixed owner draw gives every row the same 38-pixel height and sends all painting
            ' through OnDrawItem.
            .DrawMode = DrawMode.OwnerDrawFixed
            .ItemHeight = 38
            .SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)
        End With
        Dim ExeAssembly As System.Reflection.Assembly = System.Reflection.Assembly.LoadFrom(System.Windows.Forms.Application.ExecutablePath)
        Dim resnames As String() = ExeAssembly.GetManifestResourceNames
        fr = New Font("Tahoma", 11, FontStyle.Regular, GraphicsUnit.World)
        Try
            fb = New Font(fr, FontStyle.Bold)
        Catch ex As ArithmeticException
            fb = New Font(fr, FontStyle.Bold)
        End Try
        ' The selection bitmap is found by its exact manifest resource name in the running
        ' executable.
        Dim i As Integer = System.Array.IndexOf(resnames, "Autoplay_Repair.Select.png")
        Dim resname As String = resnames(i)
        Dim ResourceStream As System.IO.Stream = ExeAssembly.GetManifestResourceStream(resname)
        bmpSelected = Image.FromStream(ResourceStream)
    End Sub
    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim MenuTextBrush As Brush = SystemBrushes.MenuText
        Dim Text2Brush As Brush = Brushes.Gray
        Dim TextBrush As Brush = MenuTextBrush
        Dim e_left As Integer = e.Bounds.Left, _
            e_top As Integer = e.Bounds.Top, _
            e_width As Integer = e.Bounds.Width, _
            e_height As Integer = e.Bounds.Height, _
            clientRect_width As Integer = Me.ClientRectangle.Width
        Dim fnt As Font = fr
        Dim g As Graphics = e.Graphics
        MyBase.OnDrawItem(e)
        ' Index is -1 when the control paints with no items, so there is nothing to draw.
        If e.Index = -1 Then Exit Sub
        ' Every entry in Items must be a ListBoxExItem, or this conversion fails.
        Dim itm As ListBoxExItem = Me.Items(e.Index)
        '' initialize
        Dim itm_text As String = itm.Text
        ' A default item draws both lines in its own ItemColor, and its first line in bold.
        If itm.DefaultItem Then
            TextBrush = New SolidBrush(itm.ItemColor)
            Text2Brush = TextBrush : fnt = fb
        End If

        ' Selection overrides the first-line colour with the menu-text brush, but the second line
        ' keeps Text2Brush, so a selected default item still shows its second line in ItemColor.
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            g.DrawImage(Me.bmpSelected, e_left, e_top, clientRect_width, Me.ItemHeight)
            fnt = fb : TextBrush = MenuTextBrush
        Else
            g.FillRectangle(Brushes.White, e.Bounds)
        End If
        '' draw icon if it exists
        If itm.Icon IsNot Nothing Then g.DrawIcon(itm.Icon, e_left + 3, e_top + 3)
        Dim itm_text_temp As String = itm_text _
        , size As SizeF = g.MeasureString(itm_text, fnt)
        ' Text gets 45 pixels less than the client width, so at width 200 it must measure at most
        ' 155. The loop starts from the full text plus "..." and drops one character per pass
        ' until the result fits.
        If CInt(size.Width) >= clientRect_width - 45 Then
            itm.TextStringTooLong = True
            For q As Integer = itm_text.Length To 0 Step -1
                itm_text_temp = itm_text.Remove(q, itm_text.Length - q) + "..."
                size = g.MeasureString(itm_text_temp, fnt)
                If CInt(size.Width) <= clientRect_width - 45 Then Exit For
            Next q
            itm_text = itm_text_temp
        End If
        'texts
        If itm.Text2 = "" Then
            ' Vertically centred using the control font: with a 38-pixel row and a 13-pixel font,
            ' the top is 19 - 6.5 = 12.5 pixels down.
            g.DrawString(itm_text, fnt, TextBrush, New RectangleF(e_left + 42, e_top + e_height / 2 - Me.Font.Height / 2 _
            , e_width - 42 - 2, Me.Font.Height))
            'Draw the second line of text
        Else
            g.DrawString(itm_text, fnt, TextBrush, New RectangleF(e_left + 42, e_top + 6 _
            , e_width - 42 - 2, Me.Font.Height))
            ' Placed just under the first line, which starts 6 pixels down and is one control-font
            ' height tall.
            g.DrawString(itm.Text2, fr, Text2Brush, New RectangleF(e_left + 42, e_top + 7 + Me.Font.Height - 1 _
            , e_width - 42 - 2, Me.Font.Height))
        End If
        ' For default items Text2Brush still refers to the SolidBrush made above even if selection
        ' replaced TextBrush, so this frees that brush.
        If itm.DefaultItem Then Text2Brush.Dispose()
    End Sub
    Protected Overrides Sub OnMeasureItem(ByVal e As System.Windows.Forms.MeasureItemEventArgs)

        MyBase.OnMeasureItem(e)

        ' Reports 17-pixel rows spanning the full client width.
        e.ItemHeight = 17
        e.ItemWidth = Me.ClientRectangle.Width
    End Sub
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Clicking below the last row yields -1, which clears the selection.
        Me.SelectedIndex = IndexFromPoint(e.X, e.Y)
    End Sub
    Private Sub ListBoxEx_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Dim i As Integer = IndexFromPoint(e.X, e.Y)
        If i < 0 Then Exit Sub
        Dim myitem As ListBoxExItem = Me.Items(i)
        If myitem.TextStringTooLong Then
            ' The tooltip is only set when it shows another text, so moving within the item does not
            ' reset it on every move.
            If tp.GetToolTip(Me) <> myitem.Text + vbCrLf + myitem.Text2 Then tp.SetToolTip(Me, myitem.Text + vbCrLf + myitem.Text2) : Exit Sub
        Else
            ' Rows whose text fits remove any tooltip left from a previous row.
            tp.RemoveAll()
        End If
    End Sub
End Class
Public Class ListBoxExItem
    Dim ImageVal As Image
    Dim IconVal As Icon
    Dim TagVal As Object
    Dim TextVal As String
    Dim Text2Val As String
    Public ItemColor As Color = Color.DarkBlue
    Public Property Icon() As Icon
        Get
            Return IconVal
        End Get
        Set(ByVal Value As Icon)
            IconVal = Value
        End Set
    End Property
    Public Property Image() As Image
        Get
            Return ImageVal
        End Get
        Set(ByVal Value As Image)
            ImageVal = Value
        End Set
    End Property
    Public Property Text() As String
        Get
            Return TextVal
        End Get
        Set(ByVal Value As String)
            TextVal = Value
        End Set
    End Property
    Public Property Text2() As String
        Get
            Return Text2Val
        End Get
        Set(ByVal Value As String)
            Text2Val = Value
        End Set
    End Property
    Public Property Tag() As Object
        Get
            Return TagVal
        End Get
        Set(ByVal Value As Object)
            TagVal = Value
        End Set
    End Property
    Public DefaultItem As Boolean = False
    Public TextStringTooLong As Boolean = False
    Public sAction As String
    Public sProvider As String
    Public sIconFile As String
    Public sIconIndex As Integer
    Public EventHandlerName As String
    Public regkey_DefaultHandler As RegistryKey
    Public regkey_HandlerKey As RegistryKey
    Public Sub New(ByVal Text As String, Optional ByVal Tag As Object = "", Optional ByVal Image As Image = Nothing, Optional ByVal icon As Icon = Nothing, Optional ByVal text2 As String = "")
        Me.Icon = icon
        Me.Image = Image
        Me.Text = Text
        Me.Text2 = text2
        Me.Tag = Tag
    End Sub
End Class
