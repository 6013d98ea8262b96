Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents cTab As System.Windows.Forms.TabControl
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents lv As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel_Main As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents TV As System.Windows.Forms.TreeView
    Friend WithEvents panel_about As System.Windows.Forms.Panel
    Friend WithEvents panel_autoplay As System.Windows.Forms.Panel
    Friend WithEvents panel_disable As System.Windows.Forms.Panel
    Friend WithEvents panel_autorun As System.Windows.Forms.Panel
    Friend WithEvents panel_head As System.Windows.Forms.Panel
    Friend WithEvents cmd_panel_disable_Default As System.Windows.Forms.Button
    Friend WithEvents cmd_panel_disable_Apply As System.Windows.Forms.Button
    Friend WithEvents panel_backup As System.Windows.Forms.Panel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents LL_Autoplay As System.Windows.Forms.LinkLabel
    Friend WithEvents LL_Disable As System.Windows.Forms.LinkLabel
    Friend WithEvents LL_Autorun As System.Windows.Forms.LinkLabel
    Friend WithEvents LL_Backup As System.Windows.Forms.LinkLabel
    Friend WithEvents LL_About As System.Windows.Forms.LinkLabel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.LL_Backup = New System.Windows.Forms.LinkLabel
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.cTab = New System.Windows.Forms.TabControl
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.lv = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.cmd_panel_disable_Default = New System.Windows.Forms.Button
        Me.cmd_panel_disable_Apply = New System.Windows.Forms.Button
        Me.Panel_Main = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.LL_About = New System.Windows.Forms.LinkLabel
        Me.LL_Autorun = New System.Windows.Forms.LinkLabel
        Me.LL_Disable = New System.Windows.Forms.LinkLabel
        Me.LL_Autoplay = New System.Windows.Forms.LinkLabel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.panel_head = New System.Windows.Forms.Panel
        Me.panel_about = New System.Windows.Forms.Panel
        Me.panel_autoplay = New System.Windows.Forms.Panel
        Me.panel_disable = New System.Windows.Forms.Panel
        Me.panel_autorun = New System.Windows.Forms.Panel
        Me.TV = New System.Windows.Forms.TreeView
        Me.panel_backup = New System.Windows.Forms.Panel
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.cTab.SuspendLayout()
        Me.Panel_Main.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.panel_autoplay.SuspendLayout()
        Me.panel_disable.SuspendLayout()
        Me.panel_autorun.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.White
        Me.TabPage1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage1.Location = New System.Drawing.Point(4, 40)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(400, 300)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Music Files"
        '
        'LL_Backup
        '
        Me.LL_Backup.ActiveLinkColor = System.Drawing.Color.Black
        Me.LL_Backup.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LL_Backup.LinkColor = System.Drawing.Color.FromArgb(64, 64, 64)
        Me.LL_Backup.Location = New System.Drawing.Point(40, 88)
        Me.LL_Backup.Name = "LL_Backup"
        Me.LL_Backup.Size = New System.Drawing.Size(96, 16)
        Me.LL_Backup.TabIndex = 3
        Me.LL_Backup.TabStop = True
        Me.LL_Backup.Text = "Restore Backup"
        Me.LL_Backup.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LL_Backup.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.White
        Me.TabPage2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage2.Location = New System.Drawing.Point(4, 40)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(400, 300)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Pictures"
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.White
        Me.TabPage3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage3.Location = New System.Drawing.Point(4, 40)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(400, 300)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Video Files"
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.White
        Me.TabPage4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage4.Location = New System.Drawing.Point(4, 40)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(400, 300)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Mixed Content"
        '
        'TabPage5
        '
        Me.TabPage5.BackColor = System.Drawing.Color.White
        Me.TabPage5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage5.Location = New System.Drawing.Point(4, 40)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(400, 300)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Audio CD"
        '
        'cTab
        '
        Me.cTab.Controls.Add(Me.TabPage1)
        Me.cTab.Controls.Add(Me.TabPage5)
        Me.cTab.Controls.Add(Me.TabPage7)
        Me.cTab.Controls.Add(Me.TabPage2)
        Me.cTab.Controls.Add(Me.TabPage6)
        Me.cTab.Controls.Add(Me.TabPage4)
        Me.cTab.Controls.Add(Me.TabPage3)
        Me.cTab.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cTab.ItemSize = New System.Drawing.Size(120, 18)
        Me.cTab.Location = New System.Drawing.Point(10, 32)
        Me.cTab.Multiline = True
        Me.cTab.Name = "cTab"
        Me.cTab.SelectedIndex = 0
        Me.cTab.Size = New System.Drawing.Size(408, 344)
        Me.cTab.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.cTab.TabIndex = 0
        '
        'TabPage7
        '
        Me.TabPage7.BackColor = System.Drawing.Color.White
        Me.TabPage7.Location = New System.Drawing.Point(4, 40)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(400, 300)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "Empty Disc"
        '
        'TabPage6
        '
        Me.TabPage6.BackColor = System.Drawing.Color.White
        Me.TabPage6.Location = New System.Drawing.Point(4, 40)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(400, 300)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "DVD"
        '
        'lv
        '
        Me.lv.CheckBoxes = True
        Me.lv.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lv.FullRowSelect = True
        Me.lv.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lv.HideSelection = False
        Me.lv.Location = New System.Drawing.Point(8, 16)
        Me.lv.MultiSelect = False
        Me.lv.Name = "lv"
        Me.lv.Size = New System.Drawing.Size(272, 56)
        Me.lv.TabIndex = 0
        Me.lv.View = System.Windows.Forms.View.List
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Width = 200
        '
        'cmd_panel_disable_Default
        '
        Me.cmd_panel_disable_Default.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmd_panel_disable_Default.Location = New System.Drawing.Point(80, 96)
        Me.cmd_panel_disable_Default.Name = "cmd_panel_disable_Default"
        Me.cmd_panel_disable_Default.Size = New System.Drawing.Size(64, 24)
        Me.cmd_panel_disable_Default.TabIndex = 2
        Me.cmd_panel_disable_Default.Text = "Default"
        '
        'cmd_panel_disable_Apply
        '
        Me.cmd_panel_disable_Apply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmd_panel_disable_Apply.Location = New System.Drawing.Point(8, 96)
        Me.cmd_panel_disable_Apply.Name = "cmd_panel_disable_Apply"
        Me.cmd_panel_disable_Apply.Size = New System.Drawing.Size(64, 24)
        Me.cmd_panel_disable_Apply.TabIndex = 1
        Me.cmd_panel_disable_Apply.Text = "Apply"
        '
        'Panel_Main
        '
        Me.Panel_Main.Controls.Add(Me.Panel4)
        Me.Panel_Main.Controls.Add(Me.Panel1)
        Me.Panel_Main.Controls.Add(Me.Panel2)
        Me.Panel_Main.Controls.Add(Me.Panel3)
        Me.Panel_Main.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Main.Name = "Panel_Main"
        Me.Panel_Main.Size = New System.Drawing.Size(200, 416)
        Me.Panel_Main.TabIndex = 1
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Transparent
        Me.Panel4.Location = New System.Drawing.Point(24, 208)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(152, 24)
        Me.Panel4.TabIndex = 7
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel1.Controls.Add(Me.LL_About)
        Me.Panel1.Controls.Add(Me.LL_Autorun)
        Me.Panel1.Controls.Add(Me.LL_Disable)
        Me.Panel1.Controls.Add(Me.LL_Autoplay)
        Me.Panel1.Controls.Add(Me.LL_Backup)
        Me.Panel1.Location = New System.Drawing.Point(24, 48)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(152, 144)
        Me.Panel1.TabIndex = 0
        '
        'LL_About
        '
        Me.LL_About.ActiveLinkColor = System.Drawing.Color.Black
        Me.LL_About.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LL_About.LinkColor = System.Drawing.Color.FromArgb(64, 64, 64)
        Me.LL_About.Location = New System.Drawing.Point(40, 112)
        Me.LL_About.Name = "LL_About"
        Me.LL_About.Size = New System.Drawing.Size(96, 16)
        Me.LL_About.TabIndex = 4
        Me.LL_About.TabStop = True
        Me.LL_About.Text = "About"
        Me.LL_About.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LL_About.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'LL_Autorun
        '
        Me.LL_Autorun.ActiveLinkColor = System.Drawing.Color.Black
        Me.LL_Autorun.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LL_Autorun.LinkColor = System.Drawing.Color.FromArgb(64, 64, 64)
        Me.LL_Autorun.Location = New System.Drawing.Point(40, 64)
        Me.LL_Autorun.Name = "LL_Autorun"
        Me.LL_Autorun.Size = New System.Drawing.Size(96, 16)
        Me.LL_Autorun.TabIndex = 2
        Me.LL_Autorun.TabStop = True
        Me.LL_Autorun.Text = "Autorun Cleanup"
        Me.LL_Autorun.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LL_Autorun.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'LL_Disable
        '
        Me.LL_Disable.ActiveLinkColor = System.Drawing.Color.Black
        Me.LL_Disable.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LL_Disable.LinkColor = System.Drawing.Color.FromArgb(64, 64, 64)
        Me.LL_Disable.Location = New System.Drawing.Point(40, 40)
        Me.LL_Disable.Name = "LL_Disable"
        Me.LL_Disable.Size = New System.Drawing.Size(96, 16)
        Me.LL_Disable.TabIndex = 1
        Me.LL_Disable.TabStop = True
        Me.LL_Disable.Text = "Disable Autoplay"
        Me.LL_Disable.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LL_Disable.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'LL_Autoplay
        '
        Me.LL_Autoplay.ActiveLinkColor = System.Drawing.Color.Black
        Me.LL_Autoplay.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.LL_Autoplay.LinkColor = System.Drawing.Color.FromArgb(64, 64, 64)
        Me.LL_Autoplay.Location = New System.Drawing.Point(40, 16)
        Me.LL_Autoplay.Name = "LL_Autoplay"
        Me.LL_Autoplay.Size = New System.Drawing.Size(96, 16)
        Me.LL_Autoplay.TabIndex = 0
        Me.LL_Autoplay.TabStop = True
        Me.LL_Autoplay.Text = "Autoplay Manager"
        Me.LL_Autoplay.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LL_Autoplay.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel2.Location = New System.Drawing.Point(24, 232)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(152, 160)
        Me.Panel2.TabIndex = 1
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Transparent
        Me.Panel3.Location = New System.Drawing.Point(24, 24)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(152, 24)
        Me.Panel3.TabIndex = 6
        '
        'panel_head
        '
        Me.panel_head.BackColor = System.Drawing.Color.WhiteSmoke
        Me.panel_head.Location = New System.Drawing.Point(200, 0)
        Me.panel_head.Name = "panel_head"
        Me.panel_head.Size = New System.Drawing.Size(432, 32)
        Me.panel_head.TabIndex = 2
        '
        'panel_about
        '
        Me.panel_about.Location = New System.Drawing.Point(256, 432)
        Me.panel_about.Name = "panel_about"
        Me.panel_about.Size = New System.Drawing.Size(368, 56)
        Me.panel_about.TabIndex = 7
        '
        'panel_autoplay
        '
        Me.panel_autoplay.Controls.Add(Me.cTab)
        Me.panel_autoplay.Location = New System.Drawing.Point(200, 32)
        Me.panel_autoplay.Name = "panel_autoplay"
        Me.panel_autoplay.Size = New System.Drawing.Size(432, 384)
        Me.panel_autoplay.TabIndex = 8
        '
        'panel_disable
        '
        Me.panel_disable.Controls.Add(Me.cmd_panel_disable_Default)
        Me.panel_disable.Controls.Add(Me.cmd_panel_disable_Apply)
        Me.panel_disable.Controls.Add(Me.lv)
        Me.panel_disable.Location = New System.Drawing.Point(648, 8)
        Me.panel_disable.Name = "panel_disable"
        Me.panel_disable.Size = New System.Drawing.Size(288, 136)
        Me.panel_disable.TabIndex = 9
        '
        'panel_autorun
        '
        Me.panel_autorun.Controls.Add(Me.TV)
        Me.panel_autorun.Location = New System.Drawing.Point(648, 152)
        Me.panel_autorun.Name = "panel_autorun"
        Me.panel_autorun.Size = New System.Drawing.Size(288, 152)
        Me.panel_autorun.TabIndex = 10
        '
        'TV
        '
        Me.TV.AllowDrop = True
        Me.TV.HideSelection = False
        Me.TV.ImageIndex = -1
        Me.TV.Location = New System.Drawing.Point(8, 32)
        Me.TV.Name = "TV"
        Me.TV.SelectedImageIndex = -1
        Me.TV.ShowRootLines = False
        Me.TV.Size = New System.Drawing.Size(272, 72)
        Me.TV.TabIndex = 0
        '
        'panel_backup
        '
        Me.panel_backup.Location = New System.Drawing.Point(24, 432)
        Me.panel_backup.Name = "panel_backup"
        Me.panel_backup.Size = New System.Drawing.Size(216, 56)
        Me.panel_backup.TabIndex = 11
        '
        'Timer1
        '
        Me.Timer1.Interval = 10
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(946, 496)
        Me.Controls.Add(Me.panel_autoplay)
        Me.Controls.Add(Me.panel_autorun)
        Me.Controls.Add(Me.panel_disable)
        Me.Controls.Add(Me.panel_about)
        Me.Controls.Add(Me.panel_head)
        Me.Controls.Add(Me.Panel_Main)
        Me.Controls.Add(Me.panel_backup)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Autoplay Repair"
        Me.cTab.ResumeLayout(False)
        Me.Panel_Main.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.panel_autoplay.ResumeLayout(False)
        Me.panel_disable.ResumeLayout(False)
        Me.panel_autorun.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
