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
        Me.FrameRate = New System.Windows.Forms.Label
        Me.VideoON = New System.Windows.Forms.Button
        Me.VideoOFF = New System.Windows.Forms.Button
        Me.RECScreen = New System.Windows.Forms.Timer(Me.components)
        Me.Playback = New System.Windows.Forms.CheckBox
        Me.FrameRateGroup = New System.Windows.Forms.GroupBox
        Me.FrameRateGroup.SuspendLayout()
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
        'FrameRate
        '
        Me.FrameRate.AutoSize = True
        Me.FrameRate.ForeColor = System.Drawing.Color.Blue
        Me.FrameRate.Location = New System.Drawing.Point(51, 26)
        Me.FrameRate.Name = "FrameRate"
        Me.FrameRate.Size = New System.Drawing.Size(39, 13)
        Me.FrameRate.TabIndex = 11
        Me.FrameRate.Text = "Label1"
        '
        'VideoON
        '
        Me.VideoON.Location = New System.Drawing.Point(139, 431)
        Me.VideoON.Name = "VideoON"
        Me.VideoON.Size = New System.Drawing.Size(75, 23)
        Me.VideoON.TabIndex = 12
        Me.VideoON.Text = "Video ON"
        Me.VideoON.UseVisualStyleBackColor = True
        '
        'VideoOFF
        '
        Me.VideoOFF.Location = New System.Drawing.Point(140, 474)
        Me.VideoOFF.Name = "VideoOFF"
        Me.VideoOFF.Size = New System.Drawing.Size(75, 23)
        Me.VideoOFF.TabIndex = 13
        Me.VideoOFF.Text = "Video OFF"
        Me.VideoOFF.UseVisualStyleBackColor = True
        '
        'RECScreen
        '
        '
        'Playback
        '
        Me.Playback.AutoSize = True
        Me.Playback.Location = New System.Drawing.Point(134, 31)
        Me.Playback.Name = "Playback"
        Me.Playback.Size = New System.Drawing.Size(42, 17)
        Me.Playback.TabIndex = 14
        Me.Playback.Text = "I/O"
        Me.Playback.UseVisualStyleBackColor = True
        '
        'FrameRateGroup
        '
        Me.FrameRateGroup.Controls.Add(Me.FrameRate)
        Me.FrameRateGroup.ForeColor = System.Drawing.Color.Olive
        Me.FrameRateGroup.Location = New System.Drawing.Point(103, 348)
        Me.FrameRateGroup.Name = "FrameRateGroup"
        Me.FrameRateGroup.Size = New System.Drawing.Size(162, 61)
        Me.FrameRateGroup.TabIndex = 15
        Me.FrameRateGroup.TabStop = False
        Me.FrameRateGroup.Text = "Current Frame Rate"
        '
        'ScreenRecorder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(359, 509)
        Me.Controls.Add(Me.FrameRateGroup)
        Me.Controls.Add(Me.Playback)
        Me.Controls.Add(Me.VideoOFF)
        Me.Controls.Add(Me.VideoON)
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
        Me.FrameRateGroup.ResumeLayout(False)
        Me.FrameRateGroup.PerformLayout()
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
    Friend WithEvents FrameRate As System.Windows.Forms.Label
    Friend WithEvents VideoON As System.Windows.Forms.Button
    Friend WithEvents VideoOFF As System.Windows.Forms.Button
    Friend WithEvents RECScreen As System.Windows.Forms.Timer
    Friend WithEvents Playback As System.Windows.Forms.CheckBox
    Friend WithEvents FrameRateGroup As System.Windows.Forms.GroupBox

End Class
End Namespace
