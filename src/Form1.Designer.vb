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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.m_cboCtrlSetPort = New System.Windows.Forms.ComboBox()
        Me.m_cboCtrlBaud = New System.Windows.Forms.ComboBox()
        Me.m_cboCtrlProtocol = New System.Windows.Forms.ComboBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.OPEN = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.BITMAP = New System.Windows.Forms.Button()
        Me.SAMPLE = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.chkTcpip = New System.Windows.Forms.CheckBox()
        Me.textIPaddress = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(55, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(42, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "PORT:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(24, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "BAUDRATE:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(21, 76)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(76, 12)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "PROTOCOL:"
        '
        'm_cboCtrlSetPort
        '
        Me.m_cboCtrlSetPort.FormattingEnabled = True
        Me.m_cboCtrlSetPort.Location = New System.Drawing.Point(133, 18)
        Me.m_cboCtrlSetPort.Name = "m_cboCtrlSetPort"
        Me.m_cboCtrlSetPort.Size = New System.Drawing.Size(121, 20)
        Me.m_cboCtrlSetPort.TabIndex = 3
        '
        'm_cboCtrlBaud
        '
        Me.m_cboCtrlBaud.FormattingEnabled = True
        Me.m_cboCtrlBaud.Location = New System.Drawing.Point(133, 44)
        Me.m_cboCtrlBaud.Name = "m_cboCtrlBaud"
        Me.m_cboCtrlBaud.Size = New System.Drawing.Size(121, 20)
        Me.m_cboCtrlBaud.TabIndex = 4
        '
        'm_cboCtrlProtocol
        '
        Me.m_cboCtrlProtocol.FormattingEnabled = True
        Me.m_cboCtrlProtocol.Location = New System.Drawing.Point(133, 73)
        Me.m_cboCtrlProtocol.Name = "m_cboCtrlProtocol"
        Me.m_cboCtrlProtocol.Size = New System.Drawing.Size(121, 20)
        Me.m_cboCtrlProtocol.TabIndex = 5
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(23, 147)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(231, 21)
        Me.TextBox1.TabIndex = 6
        '
        'OPEN
        '
        Me.OPEN.Location = New System.Drawing.Point(153, 181)
        Me.OPEN.Name = "OPEN"
        Me.OPEN.Size = New System.Drawing.Size(101, 23)
        Me.OPEN.TabIndex = 7
        Me.OPEN.Text = "OPEN"
        Me.OPEN.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(23, 181)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(101, 23)
        Me.Button10.TabIndex = 8
        Me.Button10.Text = "CLOSE"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'BITMAP
        '
        Me.BITMAP.Location = New System.Drawing.Point(153, 297)
        Me.BITMAP.Name = "BITMAP"
        Me.BITMAP.Size = New System.Drawing.Size(101, 23)
        Me.BITMAP.TabIndex = 10
        Me.BITMAP.Text = "BITMAP"
        Me.BITMAP.UseVisualStyleBackColor = True
        '
        'SAMPLE
        '
        Me.SAMPLE.Location = New System.Drawing.Point(23, 326)
        Me.SAMPLE.Name = "SAMPLE"
        Me.SAMPLE.Size = New System.Drawing.Size(101, 23)
        Me.SAMPLE.TabIndex = 9
        Me.SAMPLE.Text = "SAMPLE"
        Me.SAMPLE.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(23, 210)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(101, 23)
        Me.Button1.TabIndex = 12
        Me.Button1.Text = "2 Track"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(153, 210)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(101, 23)
        Me.Button2.TabIndex = 11
        Me.Button2.Text = "3 Track"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(23, 239)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(101, 23)
        Me.Button3.TabIndex = 14
        Me.Button3.Text = "2/3 Track"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(153, 239)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(101, 23)
        Me.Button4.TabIndex = 13
        Me.Button4.Text = "CANCEL"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(153, 326)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(101, 23)
        Me.Button6.TabIndex = 15
        Me.Button6.Text = "EXIT"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(23, 268)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(101, 23)
        Me.Button7.TabIndex = 18
        Me.Button7.Text = "1D BAR"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(153, 268)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(101, 23)
        Me.Button8.TabIndex = 17
        Me.Button8.Text = "2D BAR"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'chkTcpip
        '
        Me.chkTcpip.AutoSize = True
        Me.chkTcpip.Location = New System.Drawing.Point(23, 110)
        Me.chkTcpip.Name = "chkTcpip"
        Me.chkTcpip.Size = New System.Drawing.Size(60, 16)
        Me.chkTcpip.TabIndex = 19
        Me.chkTcpip.Text = "TCPIP"
        Me.chkTcpip.UseVisualStyleBackColor = True
        '
        'textIPaddress
        '
        Me.textIPaddress.Location = New System.Drawing.Point(107, 105)
        Me.textIPaddress.Name = "textIPaddress"
        Me.textIPaddress.Size = New System.Drawing.Size(147, 21)
        Me.textIPaddress.TabIndex = 20
        Me.textIPaddress.Text = "192.168.123.107"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(23, 355)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(231, 64)
        Me.TextBox2.TabIndex = 21
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(23, 297)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(101, 23)
        Me.Button5.TabIndex = 22
        Me.Button5.Text = "GS1 Databar"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 460)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.textIPaddress)
        Me.Controls.Add(Me.chkTcpip)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.BITMAP)
        Me.Controls.Add(Me.SAMPLE)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.OPEN)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.m_cboCtrlProtocol)
        Me.Controls.Add(Me.m_cboCtrlBaud)
        Me.Controls.Add(Me.m_cboCtrlSetPort)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents m_cboCtrlSetPort As System.Windows.Forms.ComboBox
    Friend WithEvents m_cboCtrlBaud As System.Windows.Forms.ComboBox
    Friend WithEvents m_cboCtrlProtocol As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents OPEN As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents BITMAP As System.Windows.Forms.Button
    Friend WithEvents SAMPLE As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents chkTcpip As System.Windows.Forms.CheckBox
    Friend WithEvents textIPaddress As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Button5 As System.Windows.Forms.Button

End Class
