' A settings dialog that loads status-sending options (mail, SMS and blog flags, a period-or-time
' choice, interval, time and blog values) from a cGestioneInvioStato object into its controls and
' writes them back when OK is pressed. The caller sets ConnectionString, which is passed on to
' that object, then calls CaricaDati before showing the form. After the dialog closes, Modificato
' reports whether any value differed and was saved. UpdateLanguage replaces captions and error
' prefixes with localized text.
Imports ClassiBase

Public Class fStatoSistema
    Implements ClassiBase.ILanguage

    ''' <summary>
    ''' Raised at the start of both button handlers, before any validation, so listeners see
    ''' activity even when saving fails.
    ''' </summary>
    Public Event UserActive()

    Dim MyGest As New cGestioneInvioStato
    Dim mConnectionString As String
    ''' <summary>
    ''' Set only by ValidaCampi; it stays False when the user cancels, and is reset to False when
    ''' saving fails.
    ''' </summary>
    Dim mModificato As Boolean = False

    Dim mErrCar As String = "Errore nel caricamento dati. "
    Dim mErrSal As String = "Errore nel salvataggio dati. "

    Property ConnectionString() As String
        Get
            Return mConnectionString
        End Get
        Set(ByVal Value As String)
            mConnectionString = Value
            ' It must be set before CaricaDati or OK so that loading and saving use this
            ' connection.
            MyGest.ConnectionString = Value
        End Set
    End Property
    ReadOnly Property Modificato() As Boolean
        Get
            Return mModificato
        End Get
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        RaiseEvent UserActive()
        ' The dialog stays open when saving fails, so the user can retry or cancel.
        If ValidaCampi() = True Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        RaiseEvent UserActive()
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cbAttiva_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAttiva.CheckedChanged
        ' Both group boxes follow the master checkbox. CaricaDati repeats this explicitly because
        ' setting Checked to its current value raises no event.
        gbInvio.Enabled = cbAttiva.Checked
        gbIblog.Enabled = cbAttiva.Checked
    End Sub

    Private Function ValidaCampi() As Boolean
        ValidaCampi = True

        ' Each comparison uses the manager's loaded values, so it must run before the assignments
        ' below overwrite them. The values are then written back and saved even when nothing
        ' differs.
        If MyGest.AbilitaInvio <> cbAttiva.Checked Then
            mModificato = True
        End If

        If MyGest.Mail <> cbInviaMail.Checked Then
            mModificato = True
        End If

        If MyGest.Sms <> cbInviaSms.Checked Then
            mModificato = True
        End If

        If MyGest.Periodo <> rbPeriodo.Checked Then
            mModificato = True
        End If

        If MyGest.Intervallo <> CInt(nudIntervallo.Value) Then
            mModificato = True
        End If

        ' dtpOra.Value is a full DateTime, so a different date part also counts as a change.
        If MyGest.Ora <> dtpOra.Value Then
            mModificato = True
        End If

        If MyGest.Blog <> cbInviaBlog.Checked Then
            mModificato = True
        End If

        If MyGest.IDBlog <> CInt(nudIDBlog.Value) Then
            mModificato = True
        End If

        If MyGest.BlogIntervallo <> CInt(nudBlog.Value) Then
            mModificato = True
        End If

        MyGest.AbilitaInvio = cbAttiva.Checked
        MyGest.Mail = cbInviaMail.Checked
        MyGest.Sms = cbInviaSms.Checked
        MyGest.Periodo = rbPeriodo.Checked
        MyGest.Intervallo = CInt(nudIntervallo.Value)
        MyGest.Ora = dtpOra.Value
        MyGest.Blog = cbInviaBlog.Checked
        MyGest.IDBlog = CInt(nudIDBlog.Value)
        MyGest.BlogIntervallo = CInt(nudBlog.Value)


        ' On failure Modificato is cleared, although the manager's fields already hold the edited
        ' values.
        If MyGest.SalvaDati = False Then
            MsgBox(mErrSal & MyGest.ExMessage, MsgBoxStyle.Critical, Me.Text)
            ValidaCampi = False
            mModificato = False
        End If

    End Function

    Public Sub CaricaDati()
        ' If loading fails, the controls keep whatever values they already had.
        If MyGest.CaricaDati = False Then
            MsgBox(mErrCar & MyGest.ExMessage, MsgBoxStyle.Critical, Me.Text)
            Return
        End If


        cbAttiva.Checked = MyGest.AbilitaInvio

        gbInvio.Enabled = cbAttiva.Checked
        gbIblog.Enabled = cbAttiva.Checked

        cbInviaMail.Checked = MyGest.Mail
        cbInviaSms.Checked = MyGest.Sms
        cbInviaBlog.Checked = MyGest.Blog

        If MyGest.Periodo = True Then
            rbPeriodo.Checked = True
        Else
            rbOra.Checked = True
        End If

        ' Non-positive stored values fall back to 1, 1 and 15, so the numeric controls get a
        ' usable value. For example, a stored interval of 0 shows as 1, and pressing OK then
        ' writes 1 and marks the form as changed.
        If MyGest.Intervallo > 0 Then
            nudIntervallo.Value = MyGest.Intervallo
        Else
            nudIntervallo.Value = 1
        End If

        dtpOra.Value = MyGest.Ora

        If MyGest.IDBlog > 0 Then
            nudIDBlog.Value = MyGest.IDBlog
        Else
            nudIDBlog.Value = 1
        End If

        If MyGest.BlogIntervallo > 0 Then
            nudBlog.Value = MyGest.BlogIntervallo
        Else
            nudBlog.Value = 15
        End If


    End Sub

    Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        ' Each CercaVoce call gets the current text as its fallback, so a missing key leaves the
        ' existing caption. Only the cancel button's caption comes from the shared Generali
        ' section.
        If Lang.SetSection("fStatoSistema") Then
            mErrCar = Lang.CercaVoce("ErrCar", mErrCar)
            mErrSal = Lang.CercaVoce("ErrSal", mErrSal)

            Me.Text = Lang.CercaVoce("Title", Me.Text)
            cbAttiva.Text = Lang.CercaVoce("cbAttiva", cbAttiva.Text)
            gbInvio.Text = Lang.CercaVoce("gbInvio", gbInvio.Text)
            cbInviaMail.Text = Lang.CercaVoce("cbInviaMail", cbInviaMail.Text)
            cbInviaSms.Text = Lang.CercaVoce("cbInviaSms", cbInviaSms.Text)
            rbPeriodo.Text = Lang.CercaVoce("rbPeriodo", rbPeriodo.Text)
            rbOra.Text = Lang.CercaVoce("rbOra", rbOra.Text)
            lOre.Text = Lang.CercaVoce("lOre", lOre.Text)
            gbIblog.Text = Lang.CercaVoce("gbIblog", gbIblog.Text)
            cbInviaBlog.Text = Lang.CercaVoce("cbInviaBlog", cbInviaBlog.Text)
            lIdBlog.Text = Lang.CercaVoce("lIdBlog", lIdBlog.Text)
            lInviaBlog.Text = Lang.CercaVoce("lInviaBlog", lInviaBlog.Text)
            lMinuti.Text = Lang.CercaVoce("lMinuti", lMinuti.Text)

        End If

        If Lang.SetSection("Generali") Then
            Cancel_Button.Text = Lang.CercaVoce("bCancel", Cancel_Button.Text)
        End If

    End Sub


End Class
