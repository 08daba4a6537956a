<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MMS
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MMS))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.trayicon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.changebut1 = New System.Windows.Forms.PictureBox()
        Me.changebut2 = New System.Windows.Forms.PictureBox()
        Me.changebut3 = New System.Windows.Forms.PictureBox()
        Me.sPort = New System.Windows.Forms.Label()
        Me.sPlayer = New System.Windows.Forms.Label()
        Me.scutbut = New System.Windows.Forms.PictureBox()
        Me.ssh2 = New System.Windows.Forms.Label()
        Me.okbut = New System.Windows.Forms.PictureBox()
        Me.cancelbut = New System.Windows.Forms.PictureBox()
        Me.sName = New System.Windows.Forms.Label()
        Me.serversbut = New System.Windows.Forms.PictureBox()
        Me.startupbut = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.manualipbut = New System.Windows.Forms.PictureBox()
        Me.serverurltext = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.changebut1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.changebut2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.changebut3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.scutbut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.okbut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cancelbut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.serversbut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.startupbut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.manualipbut, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(10, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(0, 39)
        Me.Label2.TabIndex = 2
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'trayicon
        '
        Me.trayicon.ContextMenuStrip = Me.ContextMenuStrip1
        Me.trayicon.Icon = CType(resources.GetObject("trayicon.Icon"), System.Drawing.Icon)
        Me.trayicon.Text = "Maestro Media Server"
        Me.trayicon.Visible = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ContextMenuStrip1.ShowImageMargin = False
        Me.ContextMenuStrip1.ShowItemToolTips = False
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(154, 48)
        Me.ContextMenuStrip1.Text = "Options"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(153, 22)
        Me.ToolStripMenuItem1.Text = "Edit Server Options"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(153, 22)
        Me.ToolStripMenuItem2.Text = "Close Server"
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox3.Image = My.Resources.Resources.selector_sname
        Me.PictureBox3.InitialImage = My.Resources.Resources.selector_sname
        Me.PictureBox3.Location = New System.Drawing.Point(164, 137)
        Me.PictureBox3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(413, 65)
        Me.PictureBox3.TabIndex = 7
        Me.PictureBox3.TabStop = False
        Me.PictureBox3.WaitOnLoad = True
        '
        'PictureBox4
        '
        Me.PictureBox4.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox4.Image = My.Resources.Resources.selector_port
        Me.PictureBox4.InitialImage = My.Resources.Resources.selector_port
        Me.PictureBox4.Location = New System.Drawing.Point(164, 195)
        Me.PictureBox4.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(413, 66)
        Me.PictureBox4.TabIndex = 8
        Me.PictureBox4.TabStop = False
        Me.PictureBox4.WaitOnLoad = True
        '
        'PictureBox5
        '
        Me.PictureBox5.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox5.Image = My.Resources.Resources.selector_port
        Me.PictureBox5.InitialImage = My.Resources.Resources.selector_port
        Me.PictureBox5.Location = New System.Drawing.Point(164, 255)
        Me.PictureBox5.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(413, 62)
        Me.PictureBox5.TabIndex = 9
        Me.PictureBox5.TabStop = False
        Me.PictureBox5.WaitOnLoad = True
        '
        'changebut1
        '
        Me.changebut1.BackColor = System.Drawing.Color.Transparent
        Me.changebut1.Image = My.Resources.Resources.selector_button
        Me.changebut1.InitialImage = My.Resources.Resources.selector_button
        Me.changebut1.Location = New System.Drawing.Point(36, 137)
        Me.changebut1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.changebut1.Name = "changebut1"
        Me.changebut1.Size = New System.Drawing.Size(130, 54)
        Me.changebut1.TabIndex = 10
        Me.changebut1.TabStop = False
        Me.changebut1.WaitOnLoad = True
        '
        'changebut2
        '
        Me.changebut2.BackColor = System.Drawing.Color.Transparent
        Me.changebut2.Image = My.Resources.Resources.selector_button
        Me.changebut2.InitialImage = My.Resources.Resources.selector_button
        Me.changebut2.Location = New System.Drawing.Point(36, 195)
        Me.changebut2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.changebut2.Name = "changebut2"
        Me.changebut2.Size = New System.Drawing.Size(130, 56)
        Me.changebut2.TabIndex = 11
        Me.changebut2.TabStop = False
        Me.changebut2.WaitOnLoad = True
        '
        'changebut3
        '
        Me.changebut3.BackColor = System.Drawing.Color.Transparent
        Me.changebut3.Image = My.Resources.Resources.selector_button
        Me.changebut3.InitialImage = My.Resources.Resources.selector_button
        Me.changebut3.Location = New System.Drawing.Point(36, 255)
        Me.changebut3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.changebut3.Name = "changebut3"
        Me.changebut3.Size = New System.Drawing.Size(130, 54)
        Me.changebut3.TabIndex = 12
        Me.changebut3.TabStop = False
        Me.changebut3.WaitOnLoad = True
        '
        'sPort
        '
        Me.sPort.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.sPort.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sPort.ForeColor = System.Drawing.Color.Black
        Me.sPort.Location = New System.Drawing.Point(337, 203)
        Me.sPort.Name = "sPort"
        Me.sPort.Size = New System.Drawing.Size(208, 28)
        Me.sPort.TabIndex = 14
        Me.sPort.Text = "8080"
        Me.sPort.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sPlayer
        '
        Me.sPlayer.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.sPlayer.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sPlayer.ForeColor = System.Drawing.Color.Black
        Me.sPlayer.Location = New System.Drawing.Point(337, 263)
        Me.sPlayer.Name = "sPlayer"
        Me.sPlayer.Size = New System.Drawing.Size(208, 28)
        Me.sPlayer.TabIndex = 15
        Me.sPlayer.Text = "iTunes"
        Me.sPlayer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'scutbut
        '
        Me.scutbut.BackColor = System.Drawing.Color.Transparent
        Me.scutbut.Image = My.Resources.Resources.shortcut_button
        Me.scutbut.InitialImage = My.Resources.Resources.shortcut_button
        Me.scutbut.Location = New System.Drawing.Point(42, 431)
        Me.scutbut.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.scutbut.Name = "scutbut"
        Me.scutbut.Size = New System.Drawing.Size(188, 44)
        Me.scutbut.TabIndex = 22
        Me.scutbut.TabStop = False
        Me.scutbut.WaitOnLoad = True
        '
        'ssh2
        '
        Me.ssh2.BackColor = System.Drawing.Color.Transparent
        Me.ssh2.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ssh2.ForeColor = System.Drawing.Color.Black
        Me.ssh2.Location = New System.Drawing.Point(75, 343)
        Me.ssh2.Name = "ssh2"
        Me.ssh2.Size = New System.Drawing.Size(218, 20)
        Me.ssh2.TabIndex = 23
        Me.ssh2.Text = "Media Maestro URL Address: "
        Me.ssh2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'okbut
        '
        Me.okbut.BackColor = System.Drawing.Color.Transparent
        Me.okbut.Image = My.Resources.Resources.ok_button
        Me.okbut.InitialImage = My.Resources.Resources.ok_button
        Me.okbut.Location = New System.Drawing.Point(190, 494)
        Me.okbut.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.okbut.Name = "okbut"
        Me.okbut.Size = New System.Drawing.Size(139, 57)
        Me.okbut.TabIndex = 24
        Me.okbut.TabStop = False
        Me.okbut.WaitOnLoad = True
        '
        'cancelbut
        '
        Me.cancelbut.BackColor = System.Drawing.Color.Transparent
        Me.cancelbut.Image = My.Resources.Resources.cancel_button
        Me.cancelbut.InitialImage = My.Resources.Resources.cancel_button
        Me.cancelbut.Location = New System.Drawing.Point(335, 494)
        Me.cancelbut.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cancelbut.Name = "cancelbut"
        Me.cancelbut.Size = New System.Drawing.Size(139, 57)
        Me.cancelbut.TabIndex = 25
        Me.cancelbut.TabStop = False
        Me.cancelbut.WaitOnLoad = True
        '
        'sName
        '
        Me.sName.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.sName.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sName.ForeColor = System.Drawing.Color.Black
        Me.sName.Location = New System.Drawing.Point(337, 145)
        Me.sName.Name = "sName"
        Me.sName.Size = New System.Drawing.Size(208, 28)
        Me.sName.TabIndex = 13
        Me.sName.Text = "Media Maestro Server"
        Me.sName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'serversbut
        '
        Me.serversbut.BackColor = System.Drawing.Color.Transparent
        Me.serversbut.Image = My.Resources.Resources.servers_button
        Me.serversbut.InitialImage = My.Resources.Resources.servers_button
        Me.serversbut.Location = New System.Drawing.Point(429, 431)
        Me.serversbut.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.serversbut.Name = "serversbut"
        Me.serversbut.Size = New System.Drawing.Size(147, 44)
        Me.serversbut.TabIndex = 26
        Me.serversbut.TabStop = False
        Me.serversbut.WaitOnLoad = True
        '
        'startupbut
        '
        Me.startupbut.BackColor = System.Drawing.Color.Transparent
        Me.startupbut.Image = My.Resources.Resources.startup_button
        Me.startupbut.InitialImage = My.Resources.Resources.startup_button
        Me.startupbut.Location = New System.Drawing.Point(236, 431)
        Me.startupbut.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.startupbut.Name = "startupbut"
        Me.startupbut.Size = New System.Drawing.Size(193, 44)
        Me.startupbut.TabIndex = 27
        Me.startupbut.TabStop = False
        Me.startupbut.WaitOnLoad = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = My.Resources.Resources.logoicon
        Me.PictureBox1.InitialImage = My.Resources.Resources.logoicon
        Me.PictureBox1.Location = New System.Drawing.Point(49, 15)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(105, 101)
        Me.PictureBox1.TabIndex = 28
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.WaitOnLoad = True
        '
        'manualipbut
        '
        Me.manualipbut.BackColor = System.Drawing.Color.Transparent
        Me.manualipbut.Image = My.Resources.Resources.changeIP
        Me.manualipbut.InitialImage = My.Resources.Resources.startup_button
        Me.manualipbut.Location = New System.Drawing.Point(236, 389)
        Me.manualipbut.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.manualipbut.Name = "manualipbut"
        Me.manualipbut.Size = New System.Drawing.Size(193, 44)
        Me.manualipbut.TabIndex = 29
        Me.manualipbut.TabStop = False
        Me.manualipbut.WaitOnLoad = True
        '
        'serverurltext
        '
        Me.serverurltext.BackColor = System.Drawing.Color.Transparent
        Me.serverurltext.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.serverurltext.ForeColor = System.Drawing.Color.MediumBlue
        Me.serverurltext.Location = New System.Drawing.Point(290, 342)
        Me.serverurltext.Name = "serverurltext"
        Me.serverurltext.Size = New System.Drawing.Size(285, 20)
        Me.serverurltext.TabIndex = 30
        Me.serverurltext.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MMS
        '
        Me.AccessibleName = ""
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = My.Resources.Resources.main_background
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(594, 568)
        Me.Controls.Add(Me.serverurltext)
        Me.Controls.Add(Me.manualipbut)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.startupbut)
        Me.Controls.Add(Me.ssh2)
        Me.Controls.Add(Me.serversbut)
        Me.Controls.Add(Me.okbut)
        Me.Controls.Add(Me.cancelbut)
        Me.Controls.Add(Me.scutbut)
        Me.Controls.Add(Me.changebut3)
        Me.Controls.Add(Me.sPlayer)
        Me.Controls.Add(Me.sPort)
        Me.Controls.Add(Me.changebut2)
        Me.Controls.Add(Me.changebut1)
        Me.Controls.Add(Me.PictureBox5)
        Me.Controls.Add(Me.sName)
        Me.Controls.Add(Me.PictureBox4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.PictureBox3)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Navy
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "MMS"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TransparencyKey = System.Drawing.Color.Fuchsia
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.changebut1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.changebut2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.changebut3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.scutbut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.okbut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cancelbut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.serversbut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.startupbut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.manualipbut, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents trayicon As System.Windows.Forms.NotifyIcon
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents changebut1 As System.Windows.Forms.PictureBox
    Friend WithEvents changebut2 As System.Windows.Forms.PictureBox
    Friend WithEvents changebut3 As System.Windows.Forms.PictureBox
    Friend WithEvents sPort As System.Windows.Forms.Label
    Friend WithEvents sPlayer As System.Windows.Forms.Label
    Friend WithEvents scutbut As System.Windows.Forms.PictureBox
    Friend WithEvents ssh2 As System.Windows.Forms.Label
    Friend WithEvents okbut As System.Windows.Forms.PictureBox
    Friend WithEvents cancelbut As System.Windows.Forms.PictureBox
    Friend WithEvents sName As System.Windows.Forms.Label
    Friend WithEvents serversbut As System.Windows.Forms.PictureBox
    Friend WithEvents startupbut As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents manualipbut As System.Windows.Forms.PictureBox
    Friend WithEvents serverurltext As System.Windows.Forms.Label
End Class
