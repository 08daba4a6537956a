<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class manualip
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(manualip))
        Me.Label5 = New System.Windows.Forms.Label
        Me.okbut = New System.Windows.Forms.PictureBox
        Me.pl1 = New System.Windows.Forms.PictureBox
        Me.pl2 = New System.Windows.Forms.PictureBox
        Me.cancelbut = New System.Windows.Forms.PictureBox
        Me.mip = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        CType(Me.okbut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pl2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cancelbut, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Verdana", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(91, 45)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(266, 56)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "Please choose an IP address to use:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        'pl1
        '
        Me.pl1.BackColor = System.Drawing.Color.Transparent
        Me.pl1.Image = CType(resources.GetObject("pl1.Image"), System.Drawing.Image)
        Me.pl1.Location = New System.Drawing.Point(23, 131)
        Me.pl1.Name = "pl1"
        Me.pl1.Size = New System.Drawing.Size(50, 48)
        Me.pl1.TabIndex = 26
        Me.pl1.TabStop = False
        '
        'pl2
        '
        Me.pl2.BackColor = System.Drawing.Color.Transparent
        Me.pl2.Image = CType(resources.GetObject("pl2.Image"), System.Drawing.Image)
        Me.pl2.Location = New System.Drawing.Point(23, 201)
        Me.pl2.Name = "pl2"
        Me.pl2.Size = New System.Drawing.Size(50, 48)
        Me.pl2.TabIndex = 27
        Me.pl2.TabStop = False
        '
        'cancelbut
        '
        Me.cancelbut.BackColor = System.Drawing.Color.Transparent
        Me.cancelbut.Image = My.Resources.Resources.cancel_button
        Me.cancelbut.Location = New System.Drawing.Point(255, 319)
        Me.cancelbut.Name = "cancelbut"
        Me.cancelbut.Size = New System.Drawing.Size(133, 54)
        Me.cancelbut.TabIndex = 30
        Me.cancelbut.TabStop = False
        Me.cancelbut.WaitOnLoad = True
        '
        'mip
        '
        Me.mip.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.mip.BackColor = System.Drawing.Color.WhiteSmoke
        Me.mip.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mip.Location = New System.Drawing.Point(207, 212)
        Me.mip.MaxLength = 15
        Me.mip.Name = "mip"
        Me.mip.Size = New System.Drawing.Size(164, 24)
        Me.mip.TabIndex = 31
        Me.mip.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.mip.WordWrap = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(70, 144)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(134, 25)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "Auto-Detected:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(83, 212)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 25)
        Me.Label2.TabIndex = 35
        Me.Label2.Text = "Manual Entry:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.DataBindings.Add(New System.Windows.Forms.Binding("Text", My.MySettings.Default, "ipaddress", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.Label3.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(204, 144)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(134, 25)
        Me.Label3.TabIndex = 36
        Me.Label3.Text = My.MySettings.Default.ipaddress
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'manualip
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Red
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(448, 385)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.mip)
        Me.Controls.Add(Me.cancelbut)
        Me.Controls.Add(Me.pl2)
        Me.Controls.Add(Me.pl1)
        Me.Controls.Add(Me.okbut)
        Me.Controls.Add(Me.Label5)
        Me.DoubleBuffered = True
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "manualip"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Change Server Name"
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.Red
        CType(Me.okbut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pl2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cancelbut, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents okbut As System.Windows.Forms.PictureBox
    Friend WithEvents pl1 As System.Windows.Forms.PictureBox
    Friend WithEvents pl2 As System.Windows.Forms.PictureBox
    Friend WithEvents cancelbut As System.Windows.Forms.PictureBox
    Friend WithEvents mip As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
