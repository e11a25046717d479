Imports Peldedor.Nivina.Controls

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fSM1WPT100DL
    Inherits CALRAVEL.Nodes.Devices.DeviceWindow

    'Form override dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Me.grpDeviceSettings = New System.Windows.Forms.GroupBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.txtMeanInterval = New Peldedor.Nivina.Controls.PeldedorCtlTextBoxEx
        Me.Label4 = New System.Windows.Forms.Label
        Me.label1 = New System.Windows.Forms.Label
        Me.btnSetMean = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnSetDLTime = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblTimeDevice = New System.Windows.Forms.Label
        Me.lblTimePC = New System.Windows.Forms.Label
        Me.tmrRead = New System.Windows.Forms.Timer(Me.components)
        CType(Me.pctHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDeviceSettings.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpDeviceSettings
        '
        Me.grpDeviceSettings.BackColor = System.Drawing.Color.Transparent
        Me.grpDeviceSettings.Controls.Add(Me.Panel2)
        Me.grpDeviceSettings.Controls.Add(Me.Panel1)
        Me.grpDeviceSettings.Location = New System.Drawing.Point(164, 123)
        Me.grpDeviceSettings.Name = "grpDeviceSettings"
        Me.grpDeviceSettings.Size = New System.Drawing.Size(385, 194)
        Me.grpDeviceSettings.TabIndex = 7
        Me.grpDeviceSettings.TabStop = False
        Me.grpDeviceSettings.Text = "Device Settings"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel2.Controls.Add(Me.txtMeanInterval)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.label1)
        Me.Panel2.Controls.Add(Me.btnSetMean)
        Me.Panel2.Location = New System.Drawing.Point(6, 108)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(371, 73)
        Me.Panel2.TabIndex = 9
        '
        'txtMeanInterval
        '
        Me.txtMeanInterval.Location = New System.Drawing.Point(97, 28)
        Me.txtMeanInterval.Name = "txtMeanInterval"
        Me.txtMeanInterval.OnlyNumbers = False
        Me.txtMeanInterval.Size = New System.Drawing.Size(82, 21)
        Me.txtMeanInterval.TabIndex = 9
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(185, 31)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "(seconds)"
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(7, 31)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(91, 13)
        Me.label1.TabIndex = 7
        Me.label1.Text = "Mean Interval:"
        '
        'btnSetMean
        '
        Me.btnSetMean.BackColor = System.Drawing.SystemColors.Control
        Me.btnSetMean.Location = New System.Drawing.Point(254, 27)
        Me.btnSetMean.Name = "btnSetMean"
        Me.btnSetMean.Size = New System.Drawing.Size(42, 20)
        Me.btnSetMean.TabIndex = 6
        Me.btnSetMean.Text = "Set"
        Me.btnSetMean.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel1.Controls.Add(Me.btnSetDLTime)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.lblTimeDevice)
        Me.Panel1.Controls.Add(Me.lblTimePC)
        Me.Panel1.Location = New System.Drawing.Point(6, 29)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(371, 73)
        Me.Panel1.TabIndex = 8
        '
        'btnSetDLTime
        '
        Me.btnSetDLTime.BackColor = System.Drawing.SystemColors.Control
        Me.btnSetDLTime.Location = New System.Drawing.Point(254, 37)
        Me.btnSetDLTime.Name = "btnSetDLTime"
        Me.btnSetDLTime.Size = New System.Drawing.Size(42, 20)
        Me.btnSetDLTime.TabIndex = 9
        Me.btnSetDLTime.Text = "Set"
        Me.btnSetDLTime.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(21, 41)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Device time:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(98, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Computer time:"
        '
        'lblTimeDevice
        '
        Me.lblTimeDevice.AutoSize = True
        Me.lblTimeDevice.Location = New System.Drawing.Point(104, 41)
        Me.lblTimeDevice.Name = "lblTimeDevice"
        Me.lblTimeDevice.Size = New System.Drawing.Size(75, 13)
        Me.lblTimeDevice.TabIndex = 8
        Me.lblTimeDevice.Text = "Device time"
        '
        'lblTimePC
        '
        Me.lblTimePC.AutoSize = True
        Me.lblTimePC.Location = New System.Drawing.Point(104, 11)
        Me.lblTimePC.Name = "lblTimePC"
        Me.lblTimePC.Size = New System.Drawing.Size(93, 13)
        Me.lblTimePC.TabIndex = 8
        Me.lblTimePC.Text = "Computer time"
        '
        'tmrRead
        '
        Me.tmrRead.Interval = 1000
        '
        'fSM1WPT100DL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(553, 318)
        Me.Controls.Add(Me.grpDeviceSettings)
        Me.Name = "fSM1WPT100DL"
        Me.Text = "fSM1WAnalog"
        Me.Controls.SetChildIndex(Me.pctHeader, 0)
        Me.Controls.SetChildIndex(Me.lblHeader, 0)
        Me.Controls.SetChildIndex(Me.grpDeviceSettings, 0)
        CType(Me.pctHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDeviceSettings.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents grpDeviceSettings As System.Windows.Forms.GroupBox
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents btnSetMean As System.Windows.Forms.Button
    Private WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents lblTimePC As System.Windows.Forms.Label
    Private WithEvents lblTimeDevice As System.Windows.Forms.Label
    Friend WithEvents tmrRead As System.Windows.Forms.Timer
    Private WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents btnSetDLTime As System.Windows.Forms.Button
    Friend WithEvents txtMeanInterval As Peldedor.Nivina.Controls.PeldedorCtlTextBoxEx
End Class
