Partial Class fMailConfClass
	Inherits GestioneUtenti.cFormClassGroup(Of cSingleMail, cInvioMail, fMailDlg, String)

	Private tbSMTP As System.Windows.Forms.TextBox
	Private tbIndMitt As System.Windows.Forms.TextBox
	Private tbSoggetto As System.Windows.Forms.TextBox
	Private tbCorpo As System.Windows.Forms.TextBox
	Private cbAbilitaOrario As System.Windows.Forms.CheckBox
	Private tbStSogg As System.Windows.Forms.TextBox
	Private tbStForRT As System.Windows.Forms.TextBox
	Private tbStForDL As System.Windows.Forms.TextBox
	Private nudPorta As System.Windows.Forms.NumericUpDown
	Private WithEvents cbAbilitaCredenziali As System.Windows.Forms.CheckBox
	Private tbNomeUtente As System.Windows.Forms.TextBox
	Private tbPassword As System.Windows.Forms.TextBox
	Private tbDominio As System.Windows.Forms.TextBox

End Class
