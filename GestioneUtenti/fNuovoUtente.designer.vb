<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fNuovoUtente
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fNuovoUtente))
        Dim cListaGruppi1 As GestioneUtenti.cListaGruppi = New GestioneUtenti.cListaGruppi
        Dim cUtente1 As GestioneUtenti.cUtente = New GestioneUtenti.cUtente
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.tNome = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cbLivello = New System.Windows.Forms.ComboBox
        Me.cbAbilita = New System.Windows.Forms.CheckBox
        Me.cbPrimaModifica = New System.Windows.Forms.CheckBox
        Me.cbScadenza = New System.Windows.Forms.CheckBox
        Me.nudScadenza = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.tPassword = New System.Windows.Forms.TextBox
        Me.ctlGruppi = New GestioneUtenti.ucGruppi
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.nudScadenza, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(147, 374)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 7
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 8
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 9
        Me.Cancel_Button.Text = "Annulla"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Nome:"
        '
        'tNome
        '
        Me.tNome.Location = New System.Drawing.Point(57, 14)
        Me.tNome.MaxLength = 100
        Me.tNome.Name = "tNome"
        Me.tNome.Size = New System.Drawing.Size(236, 20)
        Me.tNome.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 71)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Livello:"
        '
        'cbLivello
        '
        Me.cbLivello.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLivello.FormattingEnabled = True
        Me.cbLivello.Location = New System.Drawing.Point(57, 67)
        Me.cbLivello.Name = "cbLivello"
        Me.cbLivello.Size = New System.Drawing.Size(164, 21)
        Me.cbLivello.TabIndex = 2
        '
        'cbAbilita
        '
        Me.cbAbilita.AutoSize = True
        Me.cbAbilita.Location = New System.Drawing.Point(16, 170)
        Me.cbAbilita.Name = "cbAbilita"
        Me.cbAbilita.Size = New System.Drawing.Size(63, 17)
        Me.cbAbilita.TabIndex = 6
        Me.cbAbilita.Text = "Abilitato"
        Me.cbAbilita.UseVisualStyleBackColor = True
        '
        'cbPrimaModifica
        '
        Me.cbPrimaModifica.AutoSize = True
        Me.cbPrimaModifica.Location = New System.Drawing.Point(16, 98)
        Me.cbPrimaModifica.Name = "cbPrimaModifica"
        Me.cbPrimaModifica.Size = New System.Drawing.Size(191, 17)
        Me.cbPrimaModifica.TabIndex = 3
        Me.cbPrimaModifica.Text = "Cambia password al primo accesso"
        Me.cbPrimaModifica.UseVisualStyleBackColor = True
        '
        'cbScadenza
        '
        Me.cbScadenza.AutoSize = True
        Me.cbScadenza.Location = New System.Drawing.Point(16, 121)
        Me.cbScadenza.Name = "cbScadenza"
        Me.cbScadenza.Size = New System.Drawing.Size(154, 17)
        Me.cbScadenza.TabIndex = 4
        Me.cbScadenza.Text = "Imponi scadenza password"
        Me.cbScadenza.UseVisualStyleBackColor = True
        '
        'nudScadenza
        '
        Me.nudScadenza.Location = New System.Drawing.Point(190, 144)
        Me.nudScadenza.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.nudScadenza.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudScadenza.Name = "nudScadenza"
        Me.nudScadenza.Size = New System.Drawing.Size(64, 20)
        Me.nudScadenza.TabIndex = 5
        Me.nudScadenza.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(13, 146)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(171, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Intervallo scadenza password (gg):"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(13, 44)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Password:"
        '
        'tPassword
        '
        Me.tPassword.Location = New System.Drawing.Point(75, 41)
        Me.tPassword.MaxLength = 20
        Me.tPassword.Name = "tPassword"
        Me.tPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tPassword.Size = New System.Drawing.Size(148, 20)
        Me.tPassword.TabIndex = 1
        '
        'ctlGruppi
        '
        Me.ctlGruppi.CtlUtente = False
        Me.ctlGruppi.Gruppi = CType(resources.GetObject("ctlGruppi.Gruppi"), System.Collections.SortedList)
        cListaGruppi1.AbilitaGruppi = False
        CType(cListaGruppi1, ClassiBase.cMyTableColl(Of GestioneUtenti.cGruppo, String)).ConnectionString = Nothing
        cListaGruppi1.DeleteQuery = Nothing
        cListaGruppi1.SelectQuery = Nothing
        cListaGruppi1.StoredProcedure = Nothing
        Me.ctlGruppi.ListaGruppi = cListaGruppi1
        Me.ctlGruppi.Location = New System.Drawing.Point(7, 196)
        Me.ctlGruppi.Name = "ctlGruppi"
        Me.ctlGruppi.Size = New System.Drawing.Size(290, 164)
        Me.ctlGruppi.TabIndex = 13
        cUtente1.Abilitato = False
        cUtente1.Attivo = True
        cUtente1.ForzaGruppo = False
        cUtente1.Gruppi = CType(resources.GetObject("CUtente1.Gruppi"), System.Collections.SortedList)
        cUtente1.GruppoForzato = Nothing
        cUtente1.ID = 0
        cUtente1.IntervalloScadenza = 0
        cUtente1.Livello = GestioneUtenti.cUtente.LIVELLO_UTENTE.LU_OPERATORE
        cUtente1.ModificaPrima = False
        cUtente1.Modificato = False
        cUtente1.Nome = Nothing
        cUtente1.Password = Nothing
        cUtente1.TempoScadenza = New Date(CType(0, Long))
        Me.ctlGruppi.Utente = cUtente1
        '
        'fNuovoUtente
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(305, 415)
        Me.Controls.Add(Me.ctlGruppi)
        Me.Controls.Add(Me.tPassword)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.nudScadenza)
        Me.Controls.Add(Me.cbScadenza)
        Me.Controls.Add(Me.cbPrimaModifica)
        Me.Controls.Add(Me.cbAbilita)
        Me.Controls.Add(Me.cbLivello)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tNome)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fNuovoUtente"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Nuovo Utente"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.nudScadenza, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tNome As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbLivello As System.Windows.Forms.ComboBox
    Friend WithEvents cbAbilita As System.Windows.Forms.CheckBox
    Friend WithEvents cbPrimaModifica As System.Windows.Forms.CheckBox
    Friend WithEvents cbScadenza As System.Windows.Forms.CheckBox
    Friend WithEvents nudScadenza As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tPassword As System.Windows.Forms.TextBox
    Friend WithEvents ctlGruppi As GestioneUtenti.ucGruppi

End Class
