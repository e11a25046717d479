<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fD9111
    Inherits CALRAVEL.Nodes.Devices.DeviceWindow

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
        Me.components = New System.ComponentModel.Container()
        Me.grpDeviceSettings = New System.Windows.Forms.GroupBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnResetDevice = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnSetOut8 = New System.Windows.Forms.Button()
        Me.btnSetOut7 = New System.Windows.Forms.Button()
        Me.btnSetOut6 = New System.Windows.Forms.Button()
        Me.cbOut8 = New System.Windows.Forms.CheckBox()
        Me.cbOut7 = New System.Windows.Forms.CheckBox()
        Me.cbOut6 = New System.Windows.Forms.CheckBox()
        Me.cbOut5 = New System.Windows.Forms.CheckBox()
        Me.btnSetOut5 = New System.Windows.Forms.Button()
        Me.btnSetOut4 = New System.Windows.Forms.Button()
        Me.btnSetOut3 = New System.Windows.Forms.Button()
        Me.btnSetOut2 = New System.Windows.Forms.Button()
        Me.cbOut4 = New System.Windows.Forms.CheckBox()
        Me.cbOut3 = New System.Windows.Forms.CheckBox()
        Me.cbOut2 = New System.Windows.Forms.CheckBox()
        Me.cbOut1 = New System.Windows.Forms.CheckBox()
        Me.btnSetOut1 = New System.Windows.Forms.Button()
        Me.tmrRead = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        CType(Me.pctHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDeviceSettings.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpDeviceSettings
        '
        Me.grpDeviceSettings.BackColor = System.Drawing.Color.Transparent
        Me.grpDeviceSettings.Controls.Add(Me.Panel2)
        Me.grpDeviceSettings.Location = New System.Drawing.Point(164, 247)
        Me.grpDeviceSettings.Name = "grpDeviceSettings"
        Me.grpDeviceSettings.Size = New System.Drawing.Size(385, 70)
        Me.grpDeviceSettings.TabIndex = 7
        Me.grpDeviceSettings.TabStop = False
        Me.grpDeviceSettings.Text = "Device Reset"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel2.Controls.Add(Me.btnResetDevice)
        Me.Panel2.Location = New System.Drawing.Point(7, 19)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(371, 44)
        Me.Panel2.TabIndex = 9
        '
        'btnResetDevice
        '
        Me.btnResetDevice.BackColor = System.Drawing.SystemColors.Control
        Me.btnResetDevice.Location = New System.Drawing.Point(102, 12)
        Me.btnResetDevice.Name = "btnResetDevice"
        Me.btnResetDevice.Size = New System.Drawing.Size(155, 20)
        Me.btnResetDevice.TabIndex = 6
        Me.btnResetDevice.Text = "Reset Device"
        Me.btnResetDevice.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.btnSetOut8)
        Me.Panel1.Controls.Add(Me.btnSetOut7)
        Me.Panel1.Controls.Add(Me.btnSetOut6)
        Me.Panel1.Controls.Add(Me.cbOut8)
        Me.Panel1.Controls.Add(Me.cbOut7)
        Me.Panel1.Controls.Add(Me.cbOut6)
        Me.Panel1.Controls.Add(Me.cbOut5)
        Me.Panel1.Controls.Add(Me.btnSetOut5)
        Me.Panel1.Controls.Add(Me.btnSetOut4)
        Me.Panel1.Controls.Add(Me.btnSetOut3)
        Me.Panel1.Controls.Add(Me.btnSetOut2)
        Me.Panel1.Controls.Add(Me.cbOut4)
        Me.Panel1.Controls.Add(Me.cbOut3)
        Me.Panel1.Controls.Add(Me.cbOut2)
        Me.Panel1.Controls.Add(Me.cbOut1)
        Me.Panel1.Controls.Add(Me.btnSetOut1)
        Me.Panel1.Location = New System.Drawing.Point(7, 19)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(371, 142)
        Me.Panel1.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(38, 115)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(292, 13)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Updating..."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label1.Visible = False
        '
        'btnSetOut8
        '
        Me.btnSetOut8.BackColor = System.Drawing.SystemColors.Control
        Me.btnSetOut8.Location = New System.Drawing.Point(288, 81)
        Me.btnSetOut8.Name = "btnSetOut8"
        Me.btnSetOut8.Size = New System.Drawing.Size(42, 20)
        Me.btnSetOut8.TabIndex = 24
        Me.btnSetOut8.Text = "Set"
        Me.btnSetOut8.UseVisualStyleBackColor = False
        '
        'btnSetOut7
        '
        Me.btnSetOut7.BackColor = System.Drawing.SystemColors.Control
        Me.btnSetOut7.Location = New System.Drawing.Point(288, 58)
        Me.btnSetOut7.Name = "btnSetOut7"
        Me.btnSetOut7.Size = New System.Drawing.Size(42, 20)
        Me.btnSetOut7.TabIndex = 23
        Me.btnSetOut7.Text = "Set"
        Me.btnSetOut7.UseVisualStyleBackColor = False
        '
        'btnSetOut6
        '
        Me.btnSetOut6.BackColor = System.Drawing.SystemColors.Control
        Me.btnSetOut6.Location = New System.Drawing.Point(288, 35)
        Me.btnSetOut6.Name = "btnSetOut6"
        Me.btnSetOut6.Size = New System.Drawing.Size(42, 20)
        Me.btnSetOut6.TabIndex = 22
        Me.btnSetOut6.Text = "Set"
        Me.btnSetOut6.UseVisualStyleBackColor = False
        '
        'cbOut8
        '
        Me.cbOut8.AutoSize = True
        Me.cbOut8.Location = New System.Drawing.Point(207, 84)
        Me.cbOut8.Name = "cbOut8"
        Me.cbOut8.Size = New System.Drawing.Size(75, 17)
        Me.cbOut8.TabIndex = 21
        Me.cbOut8.Text = "Output 8"
        Me.cbOut8.UseVisualStyleBackColor = True
        '
        'cbOut7
        '
        Me.cbOut7.AutoSize = True
        Me.cbOut7.Location = New System.Drawing.Point(207, 61)
        Me.cbOut7.Name = "cbOut7"
        Me.cbOut7.Size = New System.Drawing.Size(75, 17)
        Me.cbOut7.TabIndex = 20
        Me.cbOut7.Text = "Output 7"
        Me.cbOut7.UseVisualStyleBackColor = True
        '
        'cbOut6
        '
        Me.cbOut6.AutoSize = True
        Me.cbOut6.Location = New System.Drawing.Point(207, 38)
        Me.cbOut6.Name = "cbOut6"
        Me.cbOut6.Size = New System.Drawing.Size(75, 17)
        Me.cbOut6.TabIndex = 19
        Me.cbOut6.Text = "Output 6"
        Me.cbOut6.UseVisualStyleBackColor = True
        '
        'cbOut5
        '
        Me.cbOut5.AutoSize = True
        Me.cbOut5.Location = New System.Drawing.Point(207, 15)
        Me.cbOut5.Name = "cbOut5"
        Me.cbOut5.Size = New System.Drawing.Size(75, 17)
        Me.cbOut5.TabIndex = 18
        Me.cbOut5.Text = "Output 5"
        Me.cbOut5.UseVisualStyleBackColor = True
        '
        'btnSetOut5
        '
        Me.btnSetOut5.BackColor = System.Drawing.SystemColors.Control
        Me.btnSetOut5.Location = New System.Drawing.Point(288, 12)
        Me.btnSetOut5.Name = "btnSetOut5"
        Me.btnSetOut5.Size = New System.Drawing.Size(42, 20)
        Me.btnSetOut5.TabIndex = 17
        Me.btnSetOut5.Text = "Set"
        Me.btnSetOut5.UseVisualStyleBackColor = False
        '
        'btnSetOut4
        '
        Me.btnSetOut4.BackColor = System.Drawing.SystemColors.Control
        Me.btnSetOut4.Location = New System.Drawing.Point(119, 81)
        Me.btnSetOut4.Name = "btnSetOut4"
        Me.btnSetOut4.Size = New System.Drawing.Size(42, 20)
        Me.btnSetOut4.TabIndex = 16
        Me.btnSetOut4.Text = "Set"
        Me.btnSetOut4.UseVisualStyleBackColor = False
        '
        'btnSetOut3
        '
        Me.btnSetOut3.BackColor = System.Drawing.SystemColors.Control
        Me.btnSetOut3.Location = New System.Drawing.Point(119, 58)
        Me.btnSetOut3.Name = "btnSetOut3"
        Me.btnSetOut3.Size = New System.Drawing.Size(42, 20)
        Me.btnSetOut3.TabIndex = 15
        Me.btnSetOut3.Text = "Set"
        Me.btnSetOut3.UseVisualStyleBackColor = False
        '
        'btnSetOut2
        '
        Me.btnSetOut2.BackColor = System.Drawing.SystemColors.Control
        Me.btnSetOut2.Location = New System.Drawing.Point(119, 35)
        Me.btnSetOut2.Name = "btnSetOut2"
        Me.btnSetOut2.Size = New System.Drawing.Size(42, 20)
        Me.btnSetOut2.TabIndex = 14
        Me.btnSetOut2.Text = "Set"
        Me.btnSetOut2.UseVisualStyleBackColor = False
        '
        'cbOut4
        '
        Me.cbOut4.AutoSize = True
        Me.cbOut4.Location = New System.Drawing.Point(38, 84)
        Me.cbOut4.Name = "cbOut4"
        Me.cbOut4.Size = New System.Drawing.Size(75, 17)
        Me.cbOut4.TabIndex = 13
        Me.cbOut4.Text = "Output 4"
        Me.cbOut4.UseVisualStyleBackColor = True
        '
        'cbOut3
        '
        Me.cbOut3.AutoSize = True
        Me.cbOut3.Location = New System.Drawing.Point(38, 61)
        Me.cbOut3.Name = "cbOut3"
        Me.cbOut3.Size = New System.Drawing.Size(75, 17)
        Me.cbOut3.TabIndex = 12
        Me.cbOut3.Text = "Output 3"
        Me.cbOut3.UseVisualStyleBackColor = True
        '
        'cbOut2
        '
        Me.cbOut2.AutoSize = True
        Me.cbOut2.Location = New System.Drawing.Point(38, 38)
        Me.cbOut2.Name = "cbOut2"
        Me.cbOut2.Size = New System.Drawing.Size(75, 17)
        Me.cbOut2.TabIndex = 11
        Me.cbOut2.Text = "Output 2"
        Me.cbOut2.UseVisualStyleBackColor = True
        '
        'cbOut1
        '
        Me.cbOut1.AutoSize = True
        Me.cbOut1.Location = New System.Drawing.Point(38, 15)
        Me.cbOut1.Name = "cbOut1"
        Me.cbOut1.Size = New System.Drawing.Size(75, 17)
        Me.cbOut1.TabIndex = 10
        Me.cbOut1.Text = "Output 1"
        Me.cbOut1.UseVisualStyleBackColor = True
        '
        'btnSetOut1
        '
        Me.btnSetOut1.BackColor = System.Drawing.SystemColors.Control
        Me.btnSetOut1.Location = New System.Drawing.Point(119, 12)
        Me.btnSetOut1.Name = "btnSetOut1"
        Me.btnSetOut1.Size = New System.Drawing.Size(42, 20)
        Me.btnSetOut1.TabIndex = 9
        Me.btnSetOut1.Text = "Set"
        Me.btnSetOut1.UseVisualStyleBackColor = False
        '
        'tmrRead
        '
        Me.tmrRead.Interval = 1000
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Panel1)
        Me.GroupBox1.Location = New System.Drawing.Point(164, 73)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(385, 168)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Device Digital Outputs"
        '
        'fD9111
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(553, 318)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpDeviceSettings)
        Me.Name = "fD9111"
        Me.Text = "fSM1WAnalog"
        Me.Controls.SetChildIndex(Me.pctHeader, 0)
        Me.Controls.SetChildIndex(Me.lblHeader, 0)
        Me.Controls.SetChildIndex(Me.grpDeviceSettings, 0)
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        CType(Me.pctHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDeviceSettings.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents grpDeviceSettings As System.Windows.Forms.GroupBox
    Private WithEvents btnResetDevice As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tmrRead As System.Windows.Forms.Timer
    Private WithEvents btnSetOut1 As System.Windows.Forms.Button
    Private WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents btnSetOut8 As System.Windows.Forms.Button
    Private WithEvents btnSetOut7 As System.Windows.Forms.Button
    Private WithEvents btnSetOut6 As System.Windows.Forms.Button
    Friend WithEvents cbOut8 As System.Windows.Forms.CheckBox
    Friend WithEvents cbOut7 As System.Windows.Forms.CheckBox
    Friend WithEvents cbOut6 As System.Windows.Forms.CheckBox
    Friend WithEvents cbOut5 As System.Windows.Forms.CheckBox
    Private WithEvents btnSetOut5 As System.Windows.Forms.Button
    Private WithEvents btnSetOut4 As System.Windows.Forms.Button
    Private WithEvents btnSetOut3 As System.Windows.Forms.Button
    Private WithEvents btnSetOut2 As System.Windows.Forms.Button
    Friend WithEvents cbOut4 As System.Windows.Forms.CheckBox
    Friend WithEvents cbOut3 As System.Windows.Forms.CheckBox
    Friend WithEvents cbOut2 As System.Windows.Forms.CheckBox
    Friend WithEvents cbOut1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
