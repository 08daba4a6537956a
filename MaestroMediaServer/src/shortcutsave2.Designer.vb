<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class shortcutsave2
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(shortcutsave2))
        Me.okbut = New System.Windows.Forms.PictureBox
        Me.cancelbut = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ipadds = New System.Windows.Forms.ComboBox
        CType(Me.okbut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cancelbut, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'okbut
        '
        Me.okbut.BackColor = System.Drawing.Color.Transparent
        Me.okbut.Image = Global.Maestro_Media_Server.My.Resources.Resources.ok_button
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
        Me.cancelbut.Image = Global.Maestro_Media_Server.My.Resources.Resources.cancel_button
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
        Me.Label1.Font = New System.Drawing.Font("Verdana", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(43, 82)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(361, 87)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "Please select the IP address of the PC running your Media Server."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ipadds
        '
        Me.ipadds.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ipadds.FormattingEnabled = True
        Me.ipadds.Location = New System.Drawing.Point(91, 189)
        Me.ipadds.Name = "ipadds"
        Me.ipadds.Size = New System.Drawing.Size(269, 26)
        Me.ipadds.TabIndex = 34
        '
        'shortcutsave2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Red
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(448, 385)
        Me.ControlBox = False
        Me.Controls.Add(Me.ipadds)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cancelbut)
        Me.Controls.Add(Me.okbut)
        Me.DoubleBuffered = True
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "shortcutsave2"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Change Server Name"
        Me.TopMost = True
        Me.TransparencyKey = System.Drawing.Color.Red
        CType(Me.okbut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cancelbut, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents okbut As System.Windows.Forms.PictureBox
    Friend WithEvents cancelbut As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ipadds As System.Windows.Forms.ComboBox
End Class
