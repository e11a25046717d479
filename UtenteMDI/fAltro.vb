''' <summary>
''' Settings dialog that loads, edits and saves options held in a cAltreImpostazioni object: topmost
''' alarms and an automatic restart with an on/off flag, a seconds count, a times count and a type.
''' The caller sets ConnectionString, then calls CaricaDati to fill the controls from the store. OK
''' compares each control with the loaded value, writes the values back and saves them. After the
''' dialog closes, the caller reads Modificato to see whether anything changed. The restart controls
''' are enabled only while the restart check box is checked, and UpdateLanguage relabels the
''' controls from a language section.
''' </summary>
Public Class fAltro
    Implements ClassiBase.ILanguage

    Private mConnectionString As String
    Private mAltreImpostazioni As New cAltreImpostazioni
    ''' <summary>
    ''' Set only by the OK handler and never reset to False, so once True it stays True for this
    ''' form's lifetime.
    ''' </summary>
    Private mModificato As Boolean = False

    Public Property ConnectionString() As String
        Set(ByVal Value As String)
            mConnectionString = Value
            ' Passed on to the settings object, so it must be set before CaricaDati or SalvaDati
            ' runs.
            mAltreImpostazioni.ConnectionString = Value
        End Set
        Get
            ConnectionString = mConnectionString
        End Get
    End Property
    Public ReadOnly Property Modificato() As Boolean
        Get
            Modificato = mModificato
        End Get
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' These comparisons must come before the assignments below, since afterwards every value
        ' would match. For example, stored seconds 30 and nudSec at 45 sets Modificato.
        If mAltreImpostazioni.TopMostAlarms <> cbTopMostAlarms.Checked Then mModificato = True
        If mAltreImpostazioni.AutoRestart <> cbAbResInt.Checked Then mModificato = True
        If mAltreImpostazioni.AutoRestartSeconds <> CType(nudSec.Value, Integer) Then mModificato = True
        If mAltreImpostazioni.AutoRestartTimes <> CType(nudVolte.Value, Integer) Then mModificato = True
        ' With only two choices, anything other than rbSec counts as the times mode.
        If rbSec.Checked = True Then
            If mAltreImpostazioni.AutoRestartType <> VariabiliGlobali.TIPO_RESTART.TR_SECONDI Then mModificato = True
        Else
            If mAltreImpostazioni.AutoRestartType <> VariabiliGlobali.TIPO_RESTART.TR_VOLTE Then mModificato = True
        End If

        mAltreImpostazioni.TopMostAlarms = cbTopMostAlarms.Checked
        mAltreImpostazioni.AutoRestart = cbAbResInt.Checked
        mAltreImpostazioni.AutoRestartSeconds = CType(nudSec.Value, Integer)
        mAltreImpostazioni.AutoRestartTimes = CType(nudVolte.Value, Integer)

        If rbSec.Checked = True Then
            mAltreImpostazioni.AutoRestartType = VariabiliGlobali.TIPO_RESTART.TR_SECONDI
        Else
            mAltreImpostazioni.AutoRestartType = VariabiliGlobali.TIPO_RESTART.TR_VOLTE
        End If
        ' When saving fails, the dialog stays open with no DialogResult set, so the user can retry
        ' or cancel, although Modificato may already be True.
        If mAltreImpostazioni.SalvaDati() = False Then
            MsgBox(mAltreImpostazioni.ExMessage, MsgBoxStyle.Exclamation, "Ralravik Telecontrollo")
            Exit Sub
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Function CaricaDati() As Boolean
        ' The result is True in every path. A load failure only shows a message and leaves the
        ' controls as designed.
        CaricaDati = True

        If mAltreImpostazioni.CaricaDati = True Then
            cbTopMostAlarms.Checked = mAltreImpostazioni.TopMostAlarms

            cbAbResInt.Checked = mAltreImpostazioni.AutoRestart
            ' Assigning a NumericUpDown a value outside its Minimum/Maximum throws
            ' ArgumentOutOfRangeException.
            nudSec.Value = mAltreImpostazioni.AutoRestartSeconds
            nudVolte.Value = mAltreImpostazioni.AutoRestartTimes
            ' A type matching neither case leaves the radio buttons unchanged.
            Select Case mAltreImpostazioni.AutoRestartType
                Case VariabiliGlobali.TIPO_RESTART.TR_SECONDI
                    rbSec.Checked = True
                Case VariabiliGlobali.TIPO_RESTART.TR_VOLTE
                    rbVolte.Checked = True
            End Select
            ' Called directly because setting Checked to its current value raises no
            ' CheckedChanged.
            IntEnabled(cbAbResInt.Checked)
        Else
            MsgBox(mAltreImpostazioni.ExMessage, MsgBoxStyle.Exclamation, "Ralravik Telecontrollo")

        End If

    End Function

    Public Function SalvaDati() As Boolean
        ' Returns True whether or not the save succeeds; a failure is shown only as a message.
        SalvaDati = True

        If mAltreImpostazioni.SalvaDati = True Then
        Else
            MsgBox(mAltreImpostazioni.ExMessage, MsgBoxStyle.Exclamation, "Ralravik Telecontrollo")

        End If


    End Function

    Private Sub cbAbResInt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAbResInt.CheckedChanged
        IntEnabled(cbAbResInt.Checked)
    End Sub

    Private Sub IntEnabled(ByVal MyBool As Boolean)
        rbSec.Enabled = MyBool
        rbVolte.Enabled = MyBool
        nudSec.Enabled = MyBool
        nudVolte.Enabled = MyBool
        lSec.Enabled = MyBool
        lVolte.Enabled = MyBool
        lLettura.Enabled = MyBool
    End Sub

    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        With Lang
            ' If the section is not found, every caption stays as it is. Note that the group-box
            ' keys are GroupBox1 and GroupBox2, not the control names.
            If .SetSection("fAltreImpostazioni") Then
                Me.Text = .CercaVoce("Title", Me.Text)
                Me.tpVisualizzazione.Text = .CercaVoce("tpVisualizzazione", Me.tpVisualizzazione.Text)
                Me.cbTopMostAlarms.Text = .CercaVoce("cbTopMostAlarms", Me.cbTopMostAlarms.Text)
                Me.tpReset.Text = .CercaVoce("tpReset", Me.tpReset.Text)
                Me.gbResInt.Text = .CercaVoce("GroupBox1", Me.gbResInt.Text)
                Me.cbAbResInt.Text = .CercaVoce("cbAbResInt", Me.cbAbResInt.Text)
                Me.rbSec.Text = .CercaVoce("rbSec", Me.rbSec.Text)
                Me.lSec.Text = .CercaVoce("lSec", Me.lSec.Text)
                Me.rbVolte.Text = .CercaVoce("rbVolte", Me.rbVolte.Text)
                Me.lVolte.Text = .CercaVoce("lVolte", Me.lVolte.Text)
                Me.lLettura.Text = .CercaVoce("lLettura", Me.lLettura.Text)
                Me.gbResEst.Text = .CercaVoce("GroupBox2", Me.gbResEst.Text)
                Me.lSerial.Text = .CercaVoce("lSerial", Me.lSerial.Text)
                Me.lTempoResEst.Text = .CercaVoce("lTempoResEst", Me.lTempoResEst.Text)
            End If
        End With
    End Sub
End Class
