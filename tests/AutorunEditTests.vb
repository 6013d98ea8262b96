Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Autoplay_Repair
Imports Xunit

' Autorun Cleanup's Edit: frmModifyReg's Apply, against Mono's HKLM registry in a folder of this run's own.
Public Class AutorunEditTests
    Shared ReadOnly RunKey As RegistryKey

    Shared Sub New()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "apr-registry-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(folder, "machine"))
        RunKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Run")
    End Sub

    Private Shared Sub Apply(ByVal keyName As String, ByVal description As String, ByVal path As String)
        Dim tag As New _regkey_tag
        tag.regkey = RunKey
        tag.KeyName = keyName
        tag.Value = RunKey.GetValue(keyName)
        ' The dialog is not shown: a window of the test process would take the display's keyboard
        ' from the program that the other tests drive.
        Using frm As New frmModifyReg
            frm.Tag = tag
            frm.Controls.Find("TextBox1", True)(0).Text = description
            frm.Controls.Find("TextBox2", True)(0).Text = path
            Dim apply As Button = frm.Controls.Find("Button1", True)(0)
            GetType(Button).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(apply, New Object() {EventArgs.Empty})
        End Using
    End Sub

    <Fact>
    Public Sub ApplyRenamesTheEntryAndChangesItsPath()
        RunKey.SetValue("Player", "C:\Tools\player.exe")
        Apply("Player", "Media Player", "C:\Tools\mplayer.exe /tray")
        Assert.Null(RunKey.GetValue("Player"))
        Assert.Equal("C:\Tools\mplayer.exe /tray", RunKey.GetValue("Media Player"))
        ' A description with a dot is kept whole.
        Apply("Media Player", "Media Player 2.0", "C:\Tools\mplayer.exe /tray")
        Assert.Equal("C:\Tools\mplayer.exe /tray", RunKey.GetValue("Media Player 2.0"))
        Assert.True(Directory.Exists(Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH")))
    End Sub

    <Fact>
    Public Sub ApplyWithAnEmptyDescriptionLeavesTheKeyAsItWas()
        RunKey.SetValue("Updater", "C:\Tools\update.exe")
        Apply("Updater", "", "C:\Tools\other.exe")
        Assert.Equal("C:\Tools\update.exe", RunKey.GetValue("Updater"))
        Assert.Null(RunKey.GetValue(""))
    End Sub
End Class
