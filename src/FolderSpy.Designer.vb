<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FolderSpy
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FolderSpy))
        Me.Label1 = New System.Windows.Forms.Label
        Me.txt_watchpath = New System.Windows.Forms.TextBox
        Me.btn_browse = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.txt_folderakt = New System.Windows.Forms.TextBox
        Me.btn_beobachten = New System.Windows.Forms.Button
        Me.btn_stop = New System.Windows.Forms.Button
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.btn_logsave = New System.Windows.Forms.Button
        Me.chk_recurse = New System.Windows.Forms.CheckBox
        Me.btn_hwatch = New System.Windows.Forms.Button
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(127, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Zu überprüfender Ordner:"
        '
        'txt_watchpath
        '
        Me.txt_watchpath.Location = New System.Drawing.Point(6, 34)
        Me.txt_watchpath.Name = "txt_watchpath"
        Me.txt_watchpath.ReadOnly = True
        Me.txt_watchpath.Size = New System.Drawing.Size(550, 20)
        Me.txt_watchpath.TabIndex = 1
        '
        'btn_browse
        '
        Me.btn_browse.Location = New System.Drawing.Point(562, 34)
        Me.btn_browse.Name = "btn_browse"
        Me.btn_browse.Size = New System.Drawing.Size(49, 20)
        Me.btn_browse.TabIndex = 2
        Me.btn_browse.Text = ">>"
        Me.btn_browse.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Beobachtete Aktivitäten:"
        '
        'txt_folderakt
        '
        Me.txt_folderakt.Location = New System.Drawing.Point(8, 84)
        Me.txt_folderakt.Multiline = True
        Me.txt_folderakt.Name = "txt_folderakt"
        Me.txt_folderakt.ReadOnly = True
        Me.txt_folderakt.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txt_folderakt.Size = New System.Drawing.Size(603, 213)
        Me.txt_folderakt.TabIndex = 4
        '
        'btn_beobachten
        '
        Me.btn_beobachten.Location = New System.Drawing.Point(8, 306)
        Me.btn_beobachten.Name = "btn_beobachten"
        Me.btn_beobachten.Size = New System.Drawing.Size(93, 41)
        Me.btn_beobachten.TabIndex = 5
        Me.btn_beobachten.Text = "Beobachten"
        Me.btn_beobachten.UseVisualStyleBackColor = True
        '
        'btn_stop
        '
        Me.btn_stop.Location = New System.Drawing.Point(305, 306)
        Me.btn_stop.Name = "btn_stop"
        Me.btn_stop.Size = New System.Drawing.Size(93, 41)
        Me.btn_stop.TabIndex = 6
        Me.btn_stop.Text = "Stop"
        Me.btn_stop.UseVisualStyleBackColor = True
        '
        'FolderBrowserDialog
        '
        '
        'btn_logsave
        '
        Me.btn_logsave.Location = New System.Drawing.Point(206, 306)
        Me.btn_logsave.Name = "btn_logsave"
        Me.btn_logsave.Size = New System.Drawing.Size(93, 41)
        Me.btn_logsave.TabIndex = 7
        Me.btn_logsave.Text = "Log sichern"
        Me.btn_logsave.UseVisualStyleBackColor = True
        '
        'chk_recurse
        '
        Me.chk_recurse.AutoSize = True
        Me.chk_recurse.Checked = True
        Me.chk_recurse.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chk_recurse.Location = New System.Drawing.Point(414, 319)
        Me.chk_recurse.Name = "chk_recurse"
        Me.chk_recurse.Size = New System.Drawing.Size(189, 17)
        Me.chk_recurse.TabIndex = 8
        Me.chk_recurse.Text = "Unterordner ebenfalls überwachen"
        Me.chk_recurse.UseVisualStyleBackColor = True
        '
        'btn_hwatch
        '
        Me.btn_hwatch.Location = New System.Drawing.Point(107, 306)
        Me.btn_hwatch.Name = "btn_hwatch"
        Me.btn_hwatch.Size = New System.Drawing.Size(93, 41)
        Me.btn_hwatch.TabIndex = 9
        Me.btn_hwatch.Text = "Verdeckt beobachten"
        Me.btn_hwatch.UseVisualStyleBackColor = True
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "NotifyIcon1"
        '
        'FolderSpy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(615, 358)
        Me.Controls.Add(Me.btn_hwatch)
        Me.Controls.Add(Me.chk_recurse)
        Me.Controls.Add(Me.btn_logsave)
        Me.Controls.Add(Me.btn_stop)
        Me.Controls.Add(Me.btn_beobachten)
        Me.Controls.Add(Me.txt_folderakt)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btn_browse)
        Me.Controls.Add(Me.txt_watchpath)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FolderSpy"
        Me.Text = "BriteTro: Ordner-Spion 1.1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txt_watchpath As System.Windows.Forms.TextBox
    Friend WithEvents btn_browse As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txt_folderakt As System.Windows.Forms.TextBox
    Friend WithEvents btn_beobachten As System.Windows.Forms.Button
    Friend WithEvents btn_stop As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btn_logsave As System.Windows.Forms.Button
    Friend WithEvents chk_recurse As System.Windows.Forms.CheckBox
    Friend WithEvents btn_hwatch As System.Windows.Forms.Button
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon

End Class
