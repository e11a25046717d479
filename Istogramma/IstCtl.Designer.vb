<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IstCtl
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IstCtl))
        Me.pbIsto = New System.Windows.Forms.PictureBox
        Me.pDocIsto = New System.Drawing.Printing.PrintDocument
        Me.pdIsto = New System.Windows.Forms.PrintDialog
        Me.ppIsto = New System.Windows.Forms.PrintPreviewDialog
        CType(Me.pbIsto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbIsto
        '
        Me.pbIsto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbIsto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbIsto.Location = New System.Drawing.Point(0, 0)
        Me.pbIsto.Name = "pbIsto"
        Me.pbIsto.Size = New System.Drawing.Size(600, 300)
        Me.pbIsto.TabIndex = 0
        Me.pbIsto.TabStop = False
        '
        'pdIsto
        '
        Me.pdIsto.UseEXDialog = True
        '
        'ppIsto
        '
        Me.ppIsto.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.ppIsto.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.ppIsto.ClientSize = New System.Drawing.Size(400, 300)
        Me.ppIsto.Enabled = True
        Me.ppIsto.Icon = CType(resources.GetObject("ppIsto.Icon"), System.Drawing.Icon)
        Me.ppIsto.Name = "ppIsto"
        Me.ppIsto.Visible = False
        '
        'IstCtl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pbIsto)
        Me.MinimumSize = New System.Drawing.Size(1, 1)
        Me.Name = "IstCtl"
        Me.Size = New System.Drawing.Size(600, 300)
        CType(Me.pbIsto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pbIsto As System.Windows.Forms.PictureBox
    Friend WithEvents pDocIsto As System.Drawing.Printing.PrintDocument
    Friend WithEvents pdIsto As System.Windows.Forms.PrintDialog
    Friend WithEvents ppIsto As System.Windows.Forms.PrintPreviewDialog

End Class
