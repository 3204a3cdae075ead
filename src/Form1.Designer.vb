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
        Me.ANSBox = New System.Windows.Forms.TextBox()
        Me.Write_Labe = New System.Windows.Forms.Label()
        Me.COMPort = New System.IO.Ports.SerialPort(Me.components)
        Me.Weight = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.usageleft = New System.Windows.Forms.TextBox()
        Me.MinusLabe = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ANSBox
        '
        Me.ANSBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ANSBox.Font = New System.Drawing.Font("Arial Narrow", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ANSBox.Location = New System.Drawing.Point(246, 24)
        Me.ANSBox.MaxLength = 32
        Me.ANSBox.Name = "ANSBox"
        Me.ANSBox.Size = New System.Drawing.Size(107, 32)
        Me.ANSBox.TabIndex = 1
        Me.ANSBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Write_Labe
        '
        Me.Write_Labe.AutoSize = True
        Me.Write_Labe.ForeColor = System.Drawing.Color.Lime
        Me.Write_Labe.Location = New System.Drawing.Point(359, 24)
        Me.Write_Labe.Name = "Write_Labe"
        Me.Write_Labe.Size = New System.Drawing.Size(32, 13)
        Me.Write_Labe.TabIndex = 2
        Me.Write_Labe.Text = "Write"
        Me.Write_Labe.Visible = False
        '
        'COMPort
        '
        Me.COMPort.BaudRate = 2400
        Me.COMPort.DataBits = 7
        Me.COMPort.Parity = System.IO.Ports.Parity.Even
        Me.COMPort.PortName = "COM2"
        Me.COMPort.RtsEnable = True
        '
        'Weight
        '
        Me.Weight.BackColor = System.Drawing.Color.Lime
        Me.Weight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Weight.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Weight.ForeColor = System.Drawing.Color.Fuchsia
        Me.Weight.Location = New System.Drawing.Point(34, 25)
        Me.Weight.Multiline = True
        Me.Weight.Name = "Weight"
        Me.Weight.Size = New System.Drawing.Size(206, 62)
        Me.Weight.TabIndex = 3
        Me.Weight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(104, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Live Weight"
        '
        'Timer1
        '
        Me.Timer1.Interval = 850
        '
        'Timer2
        '
        Me.Timer2.Interval = 800
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Red
        Me.Label2.Location = New System.Drawing.Point(47, 102)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(301, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "โปรแกรมจับค่าน้ำหนัก รุ่น ทดลองใช้งาน เพื่อประเมิน คุณสมบัติ"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(47, 126)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(108, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "สิทธิ์ใช้งาน คงเหลือ = "
        '
        'usageleft
        '
        Me.usageleft.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.usageleft.ForeColor = System.Drawing.Color.Red
        Me.usageleft.Location = New System.Drawing.Point(161, 123)
        Me.usageleft.Name = "usageleft"
        Me.usageleft.Size = New System.Drawing.Size(44, 21)
        Me.usageleft.TabIndex = 7
        Me.usageleft.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'MinusLabe
        '
        Me.MinusLabe.AutoSize = True
        Me.MinusLabe.ForeColor = System.Drawing.Color.Red
        Me.MinusLabe.Location = New System.Drawing.Point(246, 64)
        Me.MinusLabe.Name = "MinusLabe"
        Me.MinusLabe.Size = New System.Drawing.Size(95, 13)
        Me.MinusLabe.TabIndex = 8
        Me.MinusLabe.Text = "Weight below zero"
        Me.MinusLabe.Visible = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(394, 151)
        Me.Controls.Add(Me.MinusLabe)
        Me.Controls.Add(Me.usageleft)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Weight)
        Me.Controls.Add(Me.Write_Labe)
        Me.Controls.Add(Me.ANSBox)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form1"
        Me.Text = "PRIRERIX Weight Capture (Windows 10)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ANSBox As TextBox
    Friend WithEvents Write_Labe As Label
    Friend WithEvents COMPort As IO.Ports.SerialPort
    Friend WithEvents Weight As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Timer2 As Timer
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents usageleft As TextBox
    Friend WithEvents MinusLabe As Label
End Class
