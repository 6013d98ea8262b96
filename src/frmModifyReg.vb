' Edits one registry value in a dialog. The caller must put a _regkey_tag into Tag before showing
' the form, holding the open key plus the value's name and data. Button1 writes the boxes back
' under a possibly new name, and Button3 fills both boxes from a chosen executable.
Imports Microsoft.Win32
Imports System.IO
Public Class frmModifyReg

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmModifyReg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim regkey_tag As _regkey_tag = Me.Tag
        TextBox1.Text = regkey_tag.KeyName
        TextBox2.Text = regkey_tag.Value
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim regkey_tag As _regkey_tag = Me.Tag
        Dim keyname As String = TextBox1.Text
        Dim regkey As RegistryKey = regkey_tag.regkey
        If keyname = "" Then Exit Sub
        ' Deleting the old name first turns an edit into a rename. If the name is unchanged, the
        ' value is simply written again.
        regkey.DeleteValue(regkey_tag.KeyName)
        regkey.SetValue(keyname, TextBox2.Text)
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Using dlg As New OpenFileDialog
            With dlg
                .CheckFileExists = True
                .Filter = "Executables (*.exe)|*.exe|All files (*.*)|*.*"
                .Multiselect = False
                .Title = "Choose a file..."
                .ShowDialog(Me)
                Dim filename As String = .FileName
                ' Cancelling the dialog leaves FileName empty, so the boxes stay unchanged.
                If filename = "" Then Exit Sub
                TextBox1.Text = System.IO.Path.GetFileNameWithoutExtension(filename)
                TextBox2.Text = filename
            End With
        End Using
    End Sub
End Class
