<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class addserver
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(addserver))
        Me.ip = New System.Windows.Forms.TextBox()
        Me.okbut = New System.Windows.Forms.PictureBox()
        Me.cancelbut = New System.Windows.Forms.PictureBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.port = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.testbut = New System.Windows.Forms.PictureBox()
        Me.servername = New System.Windows.Forms.Label()
        Me.lcirc = New MRG.Controls.UI.LoadingCircle()
        CType(Me.okbut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cancelbut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.testbut, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ip
        '
        Me.ip.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ip.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ip.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ip.Location = New System.Drawing.Point(15, 54)
        Me.ip.MaxLength = 15
        Me.ip.Name = "ip"
        Me.ip.Size = New System.Drawing.Size(198, 24)
        Me.ip.TabIndex = 0
        Me.ip.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ip.WordWrap = False
        '
        'okbut
        '
        Me.okbut.BackColor = System.Drawing.Color.Transparent
        Me.okbut.Image = My.Resources.Resources.ok_button
        Me.okbut.Location = New System.Drawing.Point(59, 319)
        Me.okbut.Name = "okbut"
        Me.okbut.Size = New System.Drawing.Size(133, 54)
        Me.okbut.TabIndex = 25
        Me.okbut.TabStop = False
        Me.okbut.WaitOnLoad = True
        '
        'cancelbut
        '
        Me.cancelbut.BackColor = System.Drawing.Color.Transparent
        Me.cancelbut.Image = My.Resources.Resources.cancel_button
        Me.cancelbut.Location = New System.Drawing.Point(255, 319)
        Me.cancelbut.Name = "cancelbut"
        Me.cancelbut.Size = New System.Drawing.Size(133, 54)
        Me.cancelbut.TabIndex = 32
        Me.cancelbut.TabStop = False
        Me.cancelbut.WaitOnLoad = True
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(12, 12)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(322, 39)
        Me.Label5.TabIndex = 34
        Me.Label5.Text = "Please enter the IP address of your Maestro Media Server"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(12, 85)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(424, 39)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "Please enter the port number of your Maestro Media Server"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'port
        '
        Me.port.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.port.BackColor = System.Drawing.Color.WhiteSmoke
        Me.port.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.port.Location = New System.Drawing.Point(12, 131)
        Me.port.MaxLength = 5
        Me.port.Name = "port"
        Me.port.Size = New System.Drawing.Size(89, 24)
        Me.port.TabIndex = 36
        Me.port.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.port.WordWrap = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(12, 164)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(424, 59)
        Me.Label2.TabIndex = 37
        Me.Label2.Text = "You can test your server connection by pressing Test below. If a server name is r" & _
            "eturned, you are connected."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'testbut
        '
        Me.testbut.BackColor = System.Drawing.Color.Transparent
        Me.testbut.Image = CType(resources.GetObject("testbut.Image"), System.Drawing.Image)
        Me.testbut.Location = New System.Drawing.Point(15, 237)
        Me.testbut.Name = "testbut"
        Me.testbut.Size = New System.Drawing.Size(133, 54)
        Me.testbut.TabIndex = 38
        Me.testbut.TabStop = False
        Me.testbut.WaitOnLoad = True
        '
        'servername
        '
        Me.servername.BackColor = System.Drawing.Color.Transparent
        Me.servername.Font = New System.Drawing.Font("Verdana", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.servername.ForeColor = System.Drawing.Color.Green
        Me.servername.Location = New System.Drawing.Point(154, 247)
        Me.servername.Name = "servername"
        Me.servername.Size = New System.Drawing.Size(282, 22)
        Me.servername.TabIndex = 40
        Me.servername.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lcirc
        '
        Me.lcirc.Active = False
        Me.lcirc.BackColor = System.Drawing.Color.Transparent
        Me.lcirc.Color = System.Drawing.Color.FromArgb(CType(CType(23, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(136, Byte), Integer))
        Me.lcirc.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lcirc.InnerCircleRadius = 6
        Me.lcirc.Location = New System.Drawing.Point(277, 245)
        Me.lcirc.Name = "lcirc"
        Me.lcirc.NumberSpoke = 9
        Me.lcirc.OuterCircleRadius = 7
        Me.lcirc.RotationSpeed = 80
        Me.lcirc.Size = New System.Drawing.Size(42, 33)
        Me.lcirc.SpokeThickness = 4
        Me.lcirc.StylePreset = MRG.Controls.UI.LoadingCircle.StylePresets.Firefox
        Me.lcirc.TabIndex = 41
        '
        'addserver
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Red
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(448, 385)
        Me.ControlBox = False
        Me.Controls.Add(Me.lcirc)
        Me.Controls.Add(Me.testbut)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.port)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cancelbut)
        Me.Controls.Add(Me.okbut)
        Me.Controls.Add(Me.ip)
        Me.Controls.Add(Me.servername)
        Me.DoubleBuffered = True
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "addserver"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Change Server Name"
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.Red
        CType(Me.okbut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cancelbut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.testbut, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ip As System.Windows.Forms.TextBox
    Friend WithEvents okbut As System.Windows.Forms.PictureBox
    Friend WithEvents cancelbut As System.Windows.Forms.PictureBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents port As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents testbut As System.Windows.Forms.PictureBox
    Friend WithEvents servername As System.Windows.Forms.Label
    Private WithEvents lcirc As MRG.Controls.UI.LoadingCircle
End Class
