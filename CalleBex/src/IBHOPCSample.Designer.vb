<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IBHOPCSample
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    'Da dieser Code-Entwurf-Dokument von Windows Form-Designer benötigt wird,
    'kann er mit dem Windows Form-Designer geändert werden.  Die Bearbeitung mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.StartALVOVIKOpc = New System.Windows.Forms.Button
        Me.ReadFromOpc = New System.Windows.Forms.Button
        Me.WriteOpc = New System.Windows.Forms.Button
        Me.ExitALVOVIKOpc = New System.Windows.Forms.Button
        Me.TextBox_ReadVal = New System.Windows.Forms.TextBox
        Me.TextBox_ReadQuality = New System.Windows.Forms.TextBox
        Me.TextBox_TimeStamp = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextBox_WriteValue = New System.Windows.Forms.TextBox
        Me.TextBox_WriteResult = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.TextBox_TimeStamp1 = New System.Windows.Forms.TextBox
        Me.TextBox_TimeStamp0 = New System.Windows.Forms.TextBox
        Me.TextBox_DataQuality1 = New System.Windows.Forms.TextBox
        Me.TextBox_DataQuality0 = New System.Windows.Forms.TextBox
        Me.TextBox_DataValue1 = New System.Windows.Forms.TextBox
        Me.TextBox_DataValue0 = New System.Windows.Forms.TextBox
        Me.CheckBox_Active = New System.Windows.Forms.CheckBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'StartALVOVIKOpc
        '
        Me.StartALVOVIKOpc.Location = New System.Drawing.Point(24, 24)
        Me.StartALVOVIKOpc.Name = "StartALVOVIKOpc"
        Me.StartALVOVIKOpc.Size = New System.Drawing.Size(144, 24)
        Me.StartALVOVIKOpc.TabIndex = 0
        Me.StartALVOVIKOpc.Text = "Start ALVOVIK OPC Server"
        Me.StartALVOVIKOpc.UseVisualStyleBackColor = True
        '
        'ReadFromOpc
        '
        Me.ReadFromOpc.Location = New System.Drawing.Point(24, 56)
        Me.ReadFromOpc.Name = "ReadFromOpc"
        Me.ReadFromOpc.Size = New System.Drawing.Size(144, 24)
        Me.ReadFromOpc.TabIndex = 1
        Me.ReadFromOpc.Text = "Read MW0"
        Me.ReadFromOpc.UseVisualStyleBackColor = True
        '
        'WriteOpc
        '
        Me.WriteOpc.Location = New System.Drawing.Point(24, 88)
        Me.WriteOpc.Name = "WriteOpc"
        Me.WriteOpc.Size = New System.Drawing.Size(144, 24)
        Me.WriteOpc.TabIndex = 2
        Me.WriteOpc.Text = "Write MW0"
        Me.WriteOpc.UseVisualStyleBackColor = True
        '
        'ExitALVOVIKOpc
        '
        Me.ExitALVOVIKOpc.Location = New System.Drawing.Point(24, 120)
        Me.ExitALVOVIKOpc.Name = "ExitALVOVIKOpc"
        Me.ExitALVOVIKOpc.Size = New System.Drawing.Size(144, 24)
        Me.ExitALVOVIKOpc.TabIndex = 3
        Me.ExitALVOVIKOpc.Text = "Exit ALVOVIK OPC Server"
        Me.ExitALVOVIKOpc.UseVisualStyleBackColor = True
        '
        'TextBox_ReadVal
        '
        Me.TextBox_ReadVal.Location = New System.Drawing.Point(16, 40)
        Me.TextBox_ReadVal.Name = "TextBox_ReadVal"
        Me.TextBox_ReadVal.Size = New System.Drawing.Size(104, 20)
        Me.TextBox_ReadVal.TabIndex = 4
        '
        'TextBox_ReadQuality
        '
        Me.TextBox_ReadQuality.Location = New System.Drawing.Point(128, 40)
        Me.TextBox_ReadQuality.Name = "TextBox_ReadQuality"
        Me.TextBox_ReadQuality.Size = New System.Drawing.Size(104, 20)
        Me.TextBox_ReadQuality.TabIndex = 5
        '
        'TextBox_TimeStamp
        '
        Me.TextBox_TimeStamp.Location = New System.Drawing.Point(240, 40)
        Me.TextBox_TimeStamp.Name = "TextBox_TimeStamp"
        Me.TextBox_TimeStamp.Size = New System.Drawing.Size(136, 20)
        Me.TextBox_TimeStamp.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "MW0 Read Value"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(160, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Quality"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(272, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Timestamp"
        '
        'TextBox_WriteValue
        '
        Me.TextBox_WriteValue.Location = New System.Drawing.Point(16, 96)
        Me.TextBox_WriteValue.Name = "TextBox_WriteValue"
        Me.TextBox_WriteValue.Size = New System.Drawing.Size(104, 20)
        Me.TextBox_WriteValue.TabIndex = 10
        '
        'TextBox_WriteResult
        '
        Me.TextBox_WriteResult.Location = New System.Drawing.Point(128, 96)
        Me.TextBox_WriteResult.Name = "TextBox_WriteResult"
        Me.TextBox_WriteResult.Size = New System.Drawing.Size(248, 20)
        Me.TextBox_WriteResult.TabIndex = 11
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.TextBox_TimeStamp1)
        Me.GroupBox1.Controls.Add(Me.TextBox_TimeStamp0)
        Me.GroupBox1.Controls.Add(Me.TextBox_DataQuality1)
        Me.GroupBox1.Controls.Add(Me.TextBox_DataQuality0)
        Me.GroupBox1.Controls.Add(Me.TextBox_DataValue1)
        Me.GroupBox1.Controls.Add(Me.TextBox_DataValue0)
        Me.GroupBox1.Controls.Add(Me.CheckBox_Active)
        Me.GroupBox1.Location = New System.Drawing.Point(24, 160)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(544, 136)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "DataChange"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(304, 72)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(87, 13)
        Me.Label11.TabIndex = 12
        Me.Label11.Text = "Timestamp MW2"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(200, 72)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(68, 13)
        Me.Label10.TabIndex = 11
        Me.Label10.Text = "Quality MW2"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(88, 72)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(63, 13)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Value MW2"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(304, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(87, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Timestamp MW0"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(200, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(68, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Quality MW0"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(88, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Value MW0"
        '
        'TextBox_TimeStamp1
        '
        Me.TextBox_TimeStamp1.Location = New System.Drawing.Point(296, 88)
        Me.TextBox_TimeStamp1.Name = "TextBox_TimeStamp1"
        Me.TextBox_TimeStamp1.Size = New System.Drawing.Size(232, 20)
        Me.TextBox_TimeStamp1.TabIndex = 6
        '
        'TextBox_TimeStamp0
        '
        Me.TextBox_TimeStamp0.Location = New System.Drawing.Point(296, 40)
        Me.TextBox_TimeStamp0.Name = "TextBox_TimeStamp0"
        Me.TextBox_TimeStamp0.Size = New System.Drawing.Size(232, 20)
        Me.TextBox_TimeStamp0.TabIndex = 5
        '
        'TextBox_DataQuality1
        '
        Me.TextBox_DataQuality1.Location = New System.Drawing.Point(184, 88)
        Me.TextBox_DataQuality1.Name = "TextBox_DataQuality1"
        Me.TextBox_DataQuality1.Size = New System.Drawing.Size(104, 20)
        Me.TextBox_DataQuality1.TabIndex = 4
        '
        'TextBox_DataQuality0
        '
        Me.TextBox_DataQuality0.Location = New System.Drawing.Point(184, 40)
        Me.TextBox_DataQuality0.Name = "TextBox_DataQuality0"
        Me.TextBox_DataQuality0.Size = New System.Drawing.Size(104, 20)
        Me.TextBox_DataQuality0.TabIndex = 3
        '
        'TextBox_DataValue1
        '
        Me.TextBox_DataValue1.Location = New System.Drawing.Point(72, 88)
        Me.TextBox_DataValue1.Name = "TextBox_DataValue1"
        Me.TextBox_DataValue1.Size = New System.Drawing.Size(104, 20)
        Me.TextBox_DataValue1.TabIndex = 2
        '
        'TextBox_DataValue0
        '
        Me.TextBox_DataValue0.Location = New System.Drawing.Point(72, 40)
        Me.TextBox_DataValue0.Name = "TextBox_DataValue0"
        Me.TextBox_DataValue0.Size = New System.Drawing.Size(104, 20)
        Me.TextBox_DataValue0.TabIndex = 1
        '
        'CheckBox_Active
        '
        Me.CheckBox_Active.AutoSize = True
        Me.CheckBox_Active.Location = New System.Drawing.Point(8, 64)
        Me.CheckBox_Active.Name = "CheckBox_Active"
        Me.CheckBox_Active.Size = New System.Drawing.Size(56, 17)
        Me.CheckBox_Active.TabIndex = 0
        Me.CheckBox_Active.Text = "Active"
        Me.CheckBox_Active.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(24, 72)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(91, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "MW0 Write Value"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(200, 80)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 13)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Write Result"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.TextBox_WriteResult)
        Me.GroupBox2.Controls.Add(Me.TextBox_WriteValue)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.TextBox_TimeStamp)
        Me.GroupBox2.Controls.Add(Me.TextBox_ReadQuality)
        Me.GroupBox2.Controls.Add(Me.TextBox_ReadVal)
        Me.GroupBox2.Location = New System.Drawing.Point(176, 16)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(392, 136)
        Me.GroupBox2.TabIndex = 15
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Read / Write"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(40, 312)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(500, 13)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "PleaseNote: In order to run the sample, the PLC ""Steuerung1"" needs to be configured in the OPC Server"
        '
        'IBHOPCSample
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(588, 341)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ExitALVOVIKOpc)
        Me.Controls.Add(Me.WriteOpc)
        Me.Controls.Add(Me.ReadFromOpc)
        Me.Controls.Add(Me.StartALVOVIKOpc)
        Me.Name = "IBHOPCSample"
        Me.Text = "IBHOPC VB.Net Sample"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StartALVOVIKOpc As System.Windows.Forms.Button
    Friend WithEvents ReadFromOpc As System.Windows.Forms.Button
    Friend WithEvents WriteOpc As System.Windows.Forms.Button
    Friend WithEvents ExitALVOVIKOpc As System.Windows.Forms.Button
    Friend WithEvents TextBox_ReadVal As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_ReadQuality As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_TimeStamp As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox_WriteValue As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_WriteResult As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox_DataValue0 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox_Active As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox_TimeStamp1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_TimeStamp0 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_DataQuality1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_DataQuality0 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_DataValue1 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label

End Class
