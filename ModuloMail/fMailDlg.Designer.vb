<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fMailDlg
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fMailDlg))
        Dim CListaGruppi1 As GestioneUtenti.cListaGruppi = New GestioneUtenti.cListaGruppi
        Dim CUtente1 As GestioneUtenti.cUtente = New GestioneUtenti.cUtente
        Dim COrario1 As GestioneOrario.cOrario = New GestioneOrario.cOrario
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.tbMail = New System.Windows.Forms.TextBox
        Me.tDescr = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ctlGruppi = New GestioneUtenti.ucGruppi
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.myOrario = New GestioneOrario.ucOrario
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(538, 450)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Annulla"
        '
        'tbMail
        '
        Me.tbMail.Location = New System.Drawing.Point(9, 50)
        Me.tbMail.MaxLength = 100
        Me.tbMail.Name = "tbMail"
        Me.tbMail.Size = New System.Drawing.Size(250, 20)
        Me.tbMail.TabIndex = 1
        '
        'tDescr
        '
        Me.tDescr.Location = New System.Drawing.Point(9, 101)
        Me.tDescr.MaxLength = 100
        Me.tDescr.Name = "tDescr"
        Me.tDescr.Size = New System.Drawing.Size(250, 20)
        Me.tDescr.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Indirizzo:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 85)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Descrizione:"
        '
        'ctlGruppi
        '
        Me.ctlGruppi.CtlUtente = False
        Me.ctlGruppi.Gruppi = CType(resources.GetObject("ctlGruppi.Gruppi"), System.Collections.SortedList)
        CListaGruppi1.AbilitaGruppi = False
        CListaGruppi1.ConnectionString = Nothing
        CListaGruppi1.DeleteQuery = Nothing
        CListaGruppi1.SelectQuery = Nothing
        CListaGruppi1.StoredProcedure = Nothing
        Me.ctlGruppi.ListaGruppi = CListaGruppi1
        Me.ctlGruppi.Location = New System.Drawing.Point(318, 12)
        Me.ctlGruppi.Name = "ctlGruppi"
        Me.ctlGruppi.Size = New System.Drawing.Size(290, 164)
        Me.ctlGruppi.TabIndex = 5
        CUtente1.Abilitato = False
        CUtente1.Attivo = True
        CUtente1.ForzaGruppo = False
        CUtente1.Gruppi = CType(resources.GetObject("CUtente1.Gruppi"), System.Collections.SortedList)
        CUtente1.GruppoForzato = Nothing
        CUtente1.ID = CType(0, Short)
        CUtente1.IntervalloScadenza = CType(0, Integer)
        CUtente1.Livello = CType(1, GestioneUtenti.cUtente.LIVELLO_UTENTE)
        CUtente1.ModificaPrima = False
        CUtente1.Modificato = False
        CUtente1.Nome = Nothing
        CUtente1.Password = Nothing
        CUtente1.TempoScadenza = New Date(CType(0, Long))
        Me.ctlGruppi.Utente = CUtente1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.tbMail)
        Me.GroupBox1.Controls.Add(Me.tDescr)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(273, 164)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dati Mail"
        '
        'myOrario
        '
        Me.myOrario.Location = New System.Drawing.Point(10, 181)
        Me.myOrario.Name = "myOrario"
        Me.myOrario.Orario = COrario1
        Me.myOrario.Size = New System.Drawing.Size(680, 260)
        Me.myOrario.TabIndex = 7
        '
        'fMailDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(696, 491)
        Me.Controls.Add(Me.myOrario)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ctlGruppi)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fMailDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Nuova Mail"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents tbMail As System.Windows.Forms.TextBox
    Friend WithEvents tDescr As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ctlGruppi As GestioneUtenti.ucGruppi
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents myOrario As GestioneOrario.ucOrario

End Class
