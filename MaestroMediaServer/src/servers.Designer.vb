<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class servers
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(servers))
        Me.okbut = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.serverlist = New System.Windows.Forms.CheckedListBox()
        Me.addbut = New System.Windows.Forms.PictureBox()
        Me.removebut = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.brdcastchk = New System.Windows.Forms.PictureBox()
        Me.lcirc = New MRG.Controls.UI.LoadingCircle()
        Me.editbut = New System.Windows.Forms.PictureBox()
        CType(Me.okbut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.addbut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.removebut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.brdcastchk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.editbut, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'okbut
        '
        Me.okbut.BackColor = System.Drawing.Color.Transparent
        Me.okbut.Image = Global.Maestro_Media_Server.My.Resources.Resources.ok_button
        Me.okbut.Location = New System.Drawing.Point(164, 319)
        Me.okbut.Name = "okbut"
        Me.okbut.Size = New System.Drawing.Size(133, 54)
        Me.okbut.TabIndex = 25
        Me.okbut.TabStop = False
        Me.okbut.WaitOnLoad = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(17, 43)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(424, 20)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "To hide the server from Maestro Clients uncheck the box"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Verdana", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(93, 13)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(261, 35)
        Me.Label5.TabIndex = 34
        Me.Label5.Text = "Maestro Media Servers"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'serverlist
        '
        Me.serverlist.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.serverlist.FormattingEnabled = True
        Me.serverlist.Location = New System.Drawing.Point(47, 71)
        Me.serverlist.Name = "serverlist"
        Me.serverlist.Size = New System.Drawing.Size(354, 109)
        Me.serverlist.TabIndex = 36
        Me.serverlist.ThreeDCheckBoxes = True
        '
        'addbut
        '
        Me.addbut.BackColor = System.Drawing.Color.Transparent
        Me.addbut.Image = CType(resources.GetObject("addbut.Image"), System.Drawing.Image)
        Me.addbut.Location = New System.Drawing.Point(31, 196)
        Me.addbut.Name = "addbut"
        Me.addbut.Size = New System.Drawing.Size(133, 54)
        Me.addbut.TabIndex = 37
        Me.addbut.TabStop = False
        '
        'removebut
        '
        Me.removebut.BackColor = System.Drawing.Color.Transparent
        Me.removebut.Image = CType(resources.GetObject("removebut.Image"), System.Drawing.Image)
        Me.removebut.Location = New System.Drawing.Point(303, 196)
        Me.removebut.Name = "removebut"
        Me.removebut.Size = New System.Drawing.Size(133, 54)
        Me.removebut.TabIndex = 38
        Me.removebut.TabStop = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(75, 265)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(360, 20)
        Me.Label2.TabIndex = 39
        Me.Label2.Text = "Broadcast This Maestro Server To Other Servers"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'brdcastchk
        '
        Me.brdcastchk.BackColor = System.Drawing.Color.Transparent
        Me.brdcastchk.Image = CType(resources.GetObject("brdcastchk.Image"), System.Drawing.Image)
        Me.brdcastchk.Location = New System.Drawing.Point(35, 260)
        Me.brdcastchk.Name = "brdcastchk"
        Me.brdcastchk.Size = New System.Drawing.Size(35, 35)
        Me.brdcastchk.TabIndex = 40
        Me.brdcastchk.TabStop = False
        '
        'lcirc
        '
        Me.lcirc.Active = False
        Me.lcirc.BackColor = System.Drawing.Color.White
        Me.lcirc.Color = System.Drawing.Color.FromArgb(CType(CType(23, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(136, Byte), Integer))
        Me.lcirc.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lcirc.InnerCircleRadius = 6
        Me.lcirc.Location = New System.Drawing.Point(198, 123)
        Me.lcirc.Name = "lcirc"
        Me.lcirc.NumberSpoke = 9
        Me.lcirc.OuterCircleRadius = 7
        Me.lcirc.RotationSpeed = 80
        Me.lcirc.Size = New System.Drawing.Size(42, 33)
        Me.lcirc.SpokeThickness = 4
        Me.lcirc.StylePreset = MRG.Controls.UI.LoadingCircle.StylePresets.Firefox
        Me.lcirc.TabIndex = 42
        '
        'editbut
        '
        Me.editbut.BackColor = System.Drawing.Color.Transparent
        Me.editbut.Image = CType(resources.GetObject("editbut.Image"), System.Drawing.Image)
        Me.editbut.Location = New System.Drawing.Point(168, 196)
        Me.editbut.Name = "editbut"
        Me.editbut.Size = New System.Drawing.Size(133, 54)
        Me.editbut.TabIndex = 43
        Me.editbut.TabStop = False
        '
        'servers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Red
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(448, 385)
        Me.ControlBox = False
        Me.Controls.Add(Me.editbut)
        Me.Controls.Add(Me.brdcastchk)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.removebut)
        Me.Controls.Add(Me.addbut)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.okbut)
        Me.Controls.Add(Me.serverlist)
        Me.Controls.Add(Me.lcirc)
        Me.DoubleBuffered = True
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "servers"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Change Server Name"
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.Red
        CType(Me.okbut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.addbut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.removebut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.brdcastchk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.editbut, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents okbut As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents serverlist As System.Windows.Forms.CheckedListBox
    Friend WithEvents addbut As System.Windows.Forms.PictureBox
    Friend WithEvents removebut As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents brdcastchk As System.Windows.Forms.PictureBox
    Private WithEvents lcirc As MRG.Controls.UI.LoadingCircle
    Friend WithEvents editbut As System.Windows.Forms.PictureBox
End Class
