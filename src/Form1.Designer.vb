<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.btnbrowse = New System.Windows.Forms.Button()
        Me.btnSetWallpaper = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.pic = New System.Windows.Forms.PictureBox()
        Me.lst_images = New System.Windows.Forms.ListBox()
        Me.chk_auto_start = New System.Windows.Forms.CheckBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.txt_time = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.rdo_hour = New System.Windows.Forms.RadioButton()
        Me.rdo_minutes = New System.Windows.Forms.RadioButton()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.StopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestoreToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnbrowse
        '
        Me.btnbrowse.Location = New System.Drawing.Point(5, 24)
        Me.btnbrowse.Name = "btnbrowse"
        Me.btnbrowse.Size = New System.Drawing.Size(152, 23)
        Me.btnbrowse.TabIndex = 0
        Me.btnbrowse.Text = "Set Wallpaper Directory"
        Me.btnbrowse.UseVisualStyleBackColor = True
        '
        'btnSetWallpaper
        '
        Me.btnSetWallpaper.Location = New System.Drawing.Point(6, 53)
        Me.btnSetWallpaper.Name = "btnSetWallpaper"
        Me.btnSetWallpaper.Size = New System.Drawing.Size(152, 23)
        Me.btnSetWallpaper.TabIndex = 1
        Me.btnSetWallpaper.Text = "Start"
        Me.btnSetWallpaper.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'pic
        '
        Me.pic.Location = New System.Drawing.Point(12, 28)
        Me.pic.Name = "pic"
        Me.pic.Size = New System.Drawing.Size(16, 10)
        Me.pic.TabIndex = 21
        Me.pic.TabStop = False
        Me.pic.Visible = False
        '
        'lst_images
        '
        Me.lst_images.FormattingEnabled = True
        Me.lst_images.Location = New System.Drawing.Point(6, 58)
        Me.lst_images.Name = "lst_images"
        Me.lst_images.Size = New System.Drawing.Size(42, 17)
        Me.lst_images.TabIndex = 22
        Me.lst_images.Visible = False
        '
        'chk_auto_start
        '
        Me.chk_auto_start.AutoSize = True
        Me.chk_auto_start.Location = New System.Drawing.Point(320, 30)
        Me.chk_auto_start.Name = "chk_auto_start"
        Me.chk_auto_start.Size = New System.Drawing.Size(99, 17)
        Me.chk_auto_start.TabIndex = 23
        Me.chk_auto_start.Text = "Run at startup?"
        Me.chk_auto_start.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(418, 24)
        Me.MenuStrip1.TabIndex = 24
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(35, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(92, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'txt_time
        '
        Me.txt_time.Location = New System.Drawing.Point(199, 28)
        Me.txt_time.Name = "txt_time"
        Me.txt_time.Size = New System.Drawing.Size(100, 20)
        Me.txt_time.TabIndex = 25
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(163, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(30, 13)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Time"
        '
        'rdo_hour
        '
        Me.rdo_hour.AutoSize = True
        Me.rdo_hour.Location = New System.Drawing.Point(166, 56)
        Me.rdo_hour.Name = "rdo_hour"
        Me.rdo_hour.Size = New System.Drawing.Size(48, 17)
        Me.rdo_hour.TabIndex = 27
        Me.rdo_hour.TabStop = True
        Me.rdo_hour.Text = "Hour"
        Me.rdo_hour.UseVisualStyleBackColor = True
        '
        'rdo_minutes
        '
        Me.rdo_minutes.AutoSize = True
        Me.rdo_minutes.Location = New System.Drawing.Point(237, 56)
        Me.rdo_minutes.Name = "rdo_minutes"
        Me.rdo_minutes.Size = New System.Drawing.Size(62, 17)
        Me.rdo_minutes.TabIndex = 28
        Me.rdo_minutes.TabStop = True
        Me.rdo_minutes.Text = "Minutes"
        Me.rdo_minutes.UseVisualStyleBackColor = True
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.NotifyIcon1.BalloonTipText = "Right click to view options. Double click to restore"
        Me.NotifyIcon1.BalloonTipTitle = "Wallpaper Changer"
        Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "Restore AWPC"
        Me.NotifyIcon1.Visible = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StopToolStripMenuItem, Me.RestoreToolStripMenuItem, Me.CloseToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(113, 70)
        '
        'StopToolStripMenuItem
        '
        Me.StopToolStripMenuItem.Name = "StopToolStripMenuItem"
        Me.StopToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.StopToolStripMenuItem.Text = "Stop"
        '
        'RestoreToolStripMenuItem
        '
        Me.RestoreToolStripMenuItem.Name = "RestoreToolStripMenuItem"
        Me.RestoreToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.RestoreToolStripMenuItem.Text = "Restore"
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.CloseToolStripMenuItem.Text = "Close"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(418, 80)
        Me.Controls.Add(Me.rdo_minutes)
        Me.Controls.Add(Me.rdo_hour)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txt_time)
        Me.Controls.Add(Me.chk_auto_start)
        Me.Controls.Add(Me.lst_images)
        Me.Controls.Add(Me.pic)
        Me.Controls.Add(Me.btnSetWallpaper)
        Me.Controls.Add(Me.btnbrowse)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximumSize = New System.Drawing.Size(426, 107)
        Me.MinimumSize = New System.Drawing.Size(426, 107)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Auto Wallpaper Changer"
        CType(Me.pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnbrowse As System.Windows.Forms.Button
    Friend WithEvents btnSetWallpaper As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents pic As System.Windows.Forms.PictureBox
    Friend WithEvents lst_images As System.Windows.Forms.ListBox
    Friend WithEvents chk_auto_start As System.Windows.Forms.CheckBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txt_time As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rdo_hour As System.Windows.Forms.RadioButton
    Friend WithEvents rdo_minutes As System.Windows.Forms.RadioButton
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents StopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestoreToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
