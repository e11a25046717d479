<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fDimData
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lvDb = New System.Windows.Forms.ListView()
        Me.chNome = New System.Windows.Forms.ColumnHeader()
        Me.chDim = New System.Windows.Forms.ColumnHeader()
        Me.lInfo = New System.Windows.Forms.Label()
        Me.bInstalla = New System.Windows.Forms.Button()
        Me.bArchivia = New System.Windows.Forms.Button()
        Me.bAggiorna = New System.Windows.Forms.Button()
        Me.bChiudi = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lvDb
        '
        Me.lvDb.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chNome, Me.chDim})
        Me.lvDb.FullRowSelect = True
        Me.lvDb.Location = New System.Drawing.Point(12, 12)
        Me.lvDb.Name = "lvDb"
        Me.lvDb.Size = New System.Drawing.Size(400, 200)
        Me.lvDb.TabIndex = 0
        Me.lvDb.View = System.Windows.Forms.View.Details
        Me.chNome.Text = "Database"
        Me.chNome.Width = 220
        Me.chDim.Text = "Dimensione"
        Me.chDim.Width = 160
        '
        'lInfo
        '
        Me.lInfo.Location = New System.Drawing.Point(12, 220)
        Me.lInfo.Name = "lInfo"
        Me.lInfo.Size = New System.Drawing.Size(400, 34)
        Me.lInfo.TabIndex = 1
        '
        'bInstalla
        '
        Me.bInstalla.Location = New System.Drawing.Point(12, 262)
        Me.bInstalla.Name = "bInstalla"
        Me.bInstalla.Size = New System.Drawing.Size(94, 25)
        Me.bInstalla.TabIndex = 2
        Me.bInstalla.Text = "Installa"
        '
        'bArchivia
        '
        Me.bArchivia.Location = New System.Drawing.Point(114, 262)
        Me.bArchivia.Name = "bArchivia"
        Me.bArchivia.Size = New System.Drawing.Size(94, 25)
        Me.bArchivia.TabIndex = 3
        Me.bArchivia.Text = "Archivia"
        '
        'bAggiorna
        '
        Me.bAggiorna.Location = New System.Drawing.Point(216, 262)
        Me.bAggiorna.Name = "bAggiorna"
        Me.bAggiorna.Size = New System.Drawing.Size(94, 25)
        Me.bAggiorna.TabIndex = 4
        Me.bAggiorna.Text = "Aggiorna"
        '
        'bChiudi
        '
        Me.bChiudi.Location = New System.Drawing.Point(318, 262)
        Me.bChiudi.Name = "bChiudi"
        Me.bChiudi.Size = New System.Drawing.Size(94, 25)
        Me.bChiudi.TabIndex = 5
        Me.bChiudi.Text = "Chiudi"
        '
        'fDimData
        '
        Me.ClientSize = New System.Drawing.Size(424, 299)
        Me.Controls.Add(Me.lvDb)
        Me.Controls.Add(Me.lInfo)
        Me.Controls.Add(Me.bInstalla)
        Me.Controls.Add(Me.bArchivia)
        Me.Controls.Add(Me.bAggiorna)
        Me.Controls.Add(Me.bChiudi)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "fDimData"
        Me.Text = "Database"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents lvDb As System.Windows.Forms.ListView
    Friend WithEvents chNome As System.Windows.Forms.ColumnHeader
    Friend WithEvents chDim As System.Windows.Forms.ColumnHeader
    Friend WithEvents lInfo As System.Windows.Forms.Label
    Friend WithEvents bInstalla As System.Windows.Forms.Button
    Friend WithEvents bArchivia As System.Windows.Forms.Button
    Friend WithEvents bAggiorna As System.Windows.Forms.Button
    Friend WithEvents bChiudi As System.Windows.Forms.Button
End Class
