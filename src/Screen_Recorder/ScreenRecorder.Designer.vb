Namespace Screen_Recorder
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScreenRecorder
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ScreenRecorder))
        Me.Rec = New System.Windows.Forms.Button
        Me.STP = New System.Windows.Forms.Button
        Me.FileDIR = New System.Windows.Forms.TextBox
        Me.FileNUM = New System.Windows.Forms.TextBox
        Me.FileType = New System.Windows.Forms.TextBox
        Me.INT10 = New System.Windows.Forms.Button
        Me.INT50 = New System.Windows.Forms.Button
        Me.INT100 = New System.Windows.Forms.Button
        Me.INT250 = New System.Windows.Forms.Button
        Me.INT500 = New System.Windows.Forms.Button
        Me.INT1000 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.RECScreen = New System.Windows.Forms.Timer(Me.components)
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Rec
        '
        Me.Rec.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Rec.Location = New System.Drawing.Point(22, 31)
        Me.Rec.Name = "Rec"
        Me.Rec.Size = New System.Drawing.Size(75, 23)
        Me.Rec.TabIndex = 0
        Me.Rec.Text = "Record"
        Me.Rec.UseVisualStyleBackColor = True
        '
        'STP
        '
        Me.STP.BackColor = System.Drawing.SystemColors.Control
        Me.STP.ForeColor = System.Drawing.Color.Red
        Me.STP.Location = New System.Drawing.Point(271, 31)
        Me.STP.Name = "STP"
        Me.STP.Size = New System.Drawing.Size(75, 23)
        Me.STP.TabIndex = 1
        Me.STP.Text = "Stop"
        Me.STP.UseVisualStyleBackColor = False
        '
        'FileDIR
        '
        Me.FileDIR.Location = New System.Drawing.Point(140, 72)
        Me.FileDIR.Name = "FileDIR"
        Me.FileDIR.Size = New System.Drawing.Size(100, 20)
        Me.FileDIR.TabIndex = 2
        '
        'FileNUM
        '
        Me.FileNUM.Location = New System.Drawing.Point(140, 115)
        Me.FileNUM.Name = "FileNUM"
        Me.FileNUM.Size = New System.Drawing.Size(100, 20)
        Me.FileNUM.TabIndex = 3
        '
        'FileType
        '
        Me.FileType.Location = New System.Drawing.Point(140, 150)
        Me.FileType.Name = "FileType"
        Me.FileType.Size = New System.Drawing.Size(100, 20)
        Me.FileType.TabIndex = 4
        '
        'INT10
        '
        Me.INT10.Location = New System.Drawing.Point(22, 227)
        Me.INT10.Name = "INT10"
        Me.INT10.Size = New System.Drawing.Size(75, 23)
        Me.INT10.TabIndex = 5
        Me.INT10.Text = "10"
        Me.INT10.UseVisualStyleBackColor = True
        '
        'INT50
        '
        Me.INT50.Location = New System.Drawing.Point(140, 227)
        Me.INT50.Name = "INT50"
        Me.INT50.Size = New System.Drawing.Size(75, 23)
        Me.INT50.TabIndex = 6
        Me.INT50.Text = "50"
        Me.INT50.UseVisualStyleBackColor = True
        '
        'INT100
        '
        Me.INT100.Location = New System.Drawing.Point(271, 227)
        Me.INT100.Name = "INT100"
        Me.INT100.Size = New System.Drawing.Size(75, 23)
        Me.INT100.TabIndex = 7
        Me.INT100.Text = "100"
        Me.INT100.UseVisualStyleBackColor = True
        '
        'INT250
        '
        Me.INT250.Location = New System.Drawing.Point(22, 292)
        Me.INT250.Name = "INT250"
        Me.INT250.Size = New System.Drawing.Size(75, 23)
        Me.INT250.TabIndex = 8
        Me.INT250.Text = "250"
        Me.INT250.UseVisualStyleBackColor = True
        '
        'INT500
        '
        Me.INT500.Location = New System.Drawing.Point(140, 292)
        Me.INT500.Name = "INT500"
        Me.INT500.Size = New System.Drawing.Size(75, 23)
        Me.INT500.TabIndex = 9
        Me.INT500.Text = "500"
        Me.INT500.UseVisualStyleBackColor = True
        '
        'INT1000
        '
        Me.INT1000.Location = New System.Drawing.Point(271, 292)
        Me.INT1000.Name = "INT1000"
        Me.INT1000.Size = New System.Drawing.Size(75, 23)
        Me.INT1000.TabIndex = 10
        Me.INT1000.Text = "1000"
        Me.INT1000.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(51, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Label1"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(139, 431)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 12
        Me.Button1.Text = "Video ON"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(140, 474)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 13
        Me.Button2.Text = "Video OFF"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'RECScreen
        '
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(134, 31)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(42, 17)
        Me.CheckBox1.TabIndex = 14
        Me.CheckBox1.Text = "I/O"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Olive
        Me.GroupBox1.Location = New System.Drawing.Point(103, 348)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(162, 61)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Current Frame Rate"
        '
        'ScreenRecorder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(359, 509)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.INT1000)
        Me.Controls.Add(Me.INT500)
        Me.Controls.Add(Me.INT250)
        Me.Controls.Add(Me.INT100)
        Me.Controls.Add(Me.INT50)
        Me.Controls.Add(Me.INT10)
        Me.Controls.Add(Me.FileType)
        Me.Controls.Add(Me.FileNUM)
        Me.Controls.Add(Me.FileDIR)
        Me.Controls.Add(Me.STP)
        Me.Controls.Add(Me.Rec)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ScreenRecorder"
        Me.Text = "ScreenRecorder"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Rec As System.Windows.Forms.Button
    Friend WithEvents STP As System.Windows.Forms.Button
    Friend WithEvents FileDIR As System.Windows.Forms.TextBox
    Friend WithEvents FileNUM As System.Windows.Forms.TextBox
    Friend WithEvents FileType As System.Windows.Forms.TextBox
    Friend WithEvents INT10 As System.Windows.Forms.Button
    Friend WithEvents INT50 As System.Windows.Forms.Button
    Friend WithEvents INT100 As System.Windows.Forms.Button
    Friend WithEvents INT250 As System.Windows.Forms.Button
    Friend WithEvents INT500 As System.Windows.Forms.Button
    Friend WithEvents INT1000 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents RECScreen As System.Windows.Forms.Timer
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

End Class
End Namespace
