<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class serverPort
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(serverPort))
        Me.entertext = New System.Windows.Forms.TextBox
        Me.okbut = New System.Windows.Forms.PictureBox
        Me.cancelbut = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        CType(Me.okbut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cancelbut, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'entertext
        '
        Me.entertext.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.entertext.BackColor = System.Drawing.Color.WhiteSmoke
        Me.entertext.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.entertext.Location = New System.Drawing.Point(73, 230)
        Me.entertext.MaxLength = 5
        Me.entertext.Name = "entertext"
        Me.entertext.Size = New System.Drawing.Size(303, 24)
        Me.entertext.TabIndex = 0
        Me.entertext.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.entertext.WordWrap = False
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
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(78, 121)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(294, 87)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "The port is used to communicate between Maestro clients and the server.  If you a" & _
            "re unsure, you may leave the default."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Verdana", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(93, 51)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(253, 57)
        Me.Label5.TabIndex = 34
        Me.Label5.Text = "What port would you like to use?"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'serverPort
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Red
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(448, 385)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cancelbut)
        Me.Controls.Add(Me.okbut)
        Me.Controls.Add(Me.entertext)
        Me.DoubleBuffered = True
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "serverPort"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Change Server Name"
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.Red
        CType(Me.okbut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cancelbut, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents entertext As System.Windows.Forms.TextBox
    Friend WithEvents okbut As System.Windows.Forms.PictureBox
    Friend WithEvents cancelbut As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
