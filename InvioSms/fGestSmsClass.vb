' Form that edits the SMS configuration: serial port, baud rate, timeout, subject and three text
' strings, plus a grid of phone numbers. CaricaDati fills the controls from MyTableColl after the
' base load succeeds. MySalva copies the controls back and sets mMod when any value differs, and
' it runs before both the base save and the base closing handler. Deleting a number only marks it
' inactive, so it stays in MyTableColl.Tipi and is reused if the same number is added again.
' UpdateLanguage swaps the message texts and hands them back to the base class.
Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing
Imports ClassiBase

Public Class fGestSmsClass
    Inherits GestioneUtenti.cFormClassGroup(Of cSingleSms, cSms, InvioSms.fSmsDlg, String)
#Region " Campi da personalizzare "
    ''' <summary>
    ''' Baud rates offered in cbBaud; a stored rate that is not in this list falls back to the last
    ''' entry.
    ''' </summary>
    Private BaudRateList() As Integer = New Integer() {300, 1200, 2400, 4800, 9600, 19200, 38400, 57600, 115200}

    Private cbPorta As System.Windows.Forms.ComboBox
    Private cbBaud As System.Windows.Forms.ComboBox
    Private nudTimeout As System.Windows.Forms.NumericUpDown
    Private tbSoggetto As System.Windows.Forms.TextBox
    Private cbAbilitaOrario As System.Windows.Forms.CheckBox
    Private tbStSogg As System.Windows.Forms.TextBox
    Private tbStForRT As System.Windows.Forms.TextBox
    Private tbStForDL As System.Windows.Forms.TextBox


    ''' <summary>
    ''' These properties hand in the controls; CaricaDati and MySalva use the fields directly, so
    ''' all eight must be assigned before either runs.
    ''' </summary>
    Public Property Porta() As System.Windows.Forms.ComboBox
        Get
            Porta = cbPorta
        End Get
        Set(ByVal Value As System.Windows.Forms.ComboBox)
            cbPorta = Value
        End Set
    End Property
    Public Property Baud() As System.Windows.Forms.ComboBox
        Get
            Baud = cbBaud
        End Get
        Set(ByVal Value As System.Windows.Forms.ComboBox)
            cbBaud = Value
        End Set
    End Property
    Public Property Timeout() As System.Windows.Forms.NumericUpDown
        Get
            Timeout = nudTimeout
        End Get
        Set(ByVal Value As System.Windows.Forms.NumericUpDown)
            nudTimeout = Value
        End Set
    End Property
    Public Property Soggetto() As System.Windows.Forms.TextBox
        Get
            Soggetto = tbSoggetto
        End Get
        Set(ByVal Value As System.Windows.Forms.TextBox)
            tbSoggetto = Value
        End Set
    End Property

    Public Property AbilitaOrario() As CheckBox
        Get
            AbilitaOrario = cbAbilitaOrario
        End Get
        Set(ByVal Value As CheckBox)
            cbAbilitaOrario = Value
        End Set
    End Property
    Public Property StSogg() As TextBox
        Get
            StSogg = tbStSogg
        End Get
        Set(ByVal Value As TextBox)
            tbStSogg = Value
        End Set
    End Property
    Public Property StForRT() As TextBox
        Get
            StForRT = tbStForRT
        End Get
        Set(ByVal Value As TextBox)
            tbStForRT = Value
        End Set
    End Property
    Public Property StForDL() As TextBox
        Get
            StForDL = tbStForDL
        End Get
        Set(ByVal Value As TextBox)
            tbStForDL = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Returns the base result; if the base load fails, Exit Function returns the default False and
    ''' no control is touched.
    ''' </summary>
    Public Overrides Function CaricaDati() As Boolean
        Dim Fatto As Boolean = True
        Dim NumPorta As Integer = -1
        Dim IndicePorta As Integer = -1
        Dim Esito As Boolean = MyBase.CaricaDati

        ' codice aggiunto dalla classe personalizzata
        If Not Esito Then Exit Function
        cbPorta.Items.Clear()
        ' NumPorta starts at -1 and ends as the index of the last port added, while IndicePorta
        ' keeps the index of the stored port. With ports COM1 and COM3 and stored COM3, both end
        ' at 1.
        For Each NomePorta As String In My.Computer.Ports.SerialPortNames
            cbPorta.Items.Add(NomePorta)
            NumPorta = NumPorta + 1
            If NomePorta = MyTableColl.Porta Then
                IndicePorta = NumPorta
            End If
        Next
        ' With no serial ports, NumPorta stays -1, nothing is selected and no warning is shown;
        ' with ports present but the stored one gone, the first is selected and Fatto triggers the
        ' warning.
        If NumPorta >= 0 Then
            If IndicePorta >= 0 Then
                cbPorta.SelectedIndex = IndicePorta
            Else
                cbPorta.SelectedIndex = 0
                Fatto = False
            End If
        End If

        cbBaud.Items.Clear()
        ' IndicePorta is reused here as the index of the stored baud rate.
        IndicePorta = -1
        For j As Integer = 0 To BaudRateList.Length - 1
            cbBaud.Items.Add(BaudRateList(j))
            If BaudRateList(j) = MyTableColl.BaudRate Then
                IndicePorta = j
            End If
        Next
        If IndicePorta >= 0 Then
            cbBaud.SelectedIndex = IndicePorta
        Else
            cbBaud.SelectedIndex = BaudRateList.Length - 1
        End If

        ' NumericUpDown rejects a value outside its Minimum and Maximum, so the stored timeout
        ' must fit the control's range.
        nudTimeout.Value = MyTableColl.Timeout
        tbSoggetto.Text = MyTableColl.Soggetto
        tbStSogg.Text = MyTableColl.StSogg
        tbStForRT.Text = MyTableColl.StForRT
        tbStForDL.Text = MyTableColl.StForDL

        ' The missing-port warning is shown only after every field has been filled.
        If Not Fatto Then
            MsgBox(mPort & MyTableColl.Porta & mSel, MsgBoxStyle.Exclamation, mMsgBoxCap)
        End If

        cbAbilitaOrario.Checked = MyTableColl.AbilitaOrario
        ' qui ho praticamente finito

        Return Esito
    End Function

    ''' <summary>
    ''' Default message texts; UpdateLanguage may replace them, and mPort and mSel wrap the stored
    ''' port name in the warning.
    ''' </summary>
    Private mPort As String = "Attenzione, la porta "
    Private mSel As String = " che era stata selezionata non è più presente!"
    Private mErrCar As String = "Errore nel caricamento della configurazione sms. "
    Private mErrSalva As String = "Errore nel salvataggio della configurazione sms. "
    Private mElNum As String = "Elimina il numero?"
    Private mNumPres As String = "Numero già presente nella configurazione"


    ''' <summary>
    ''' The base class shows ErrCarica, ErrSalva and StringElimina, so the default texts are copied
    ''' in here and again after each language change.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ErrCarica = mErrCar
        ErrSalva = mErrSalva
        StringElimina = mElNum

        ' questa è una classe che mette in elenco una configurazione!!!

    End Sub
    Public Overrides Sub Salva(ByVal e As EventArgs)
        ' update degli oggetti
        MySalva()
        ' MySalva runs first so the base save sees the updated values and mMod.
        MyBase.Salva(e)
    End Sub
    ''' <summary>
    ''' Each control is compared with the stored value and any difference sets mMod; the values are
    ''' then written back in every case. Text fields are trimmed on both sides, so only leading or
    ''' trailing spaces never count as a change.
    ''' </summary>
    Private Sub MySalva()
        ' codice aggiunto dalla classe personalizzata
        If MyTableColl.Porta <> cbPorta.Text Then
            mMod = True
        End If
        ' CInt(cbBaud.Text) needs numeric text, which holds when an item from BaudRateList is
        ' selected.
        If MyTableColl.BaudRate <> CInt(cbBaud.Text) Then
            mMod = True
        End If
        If MyTableColl.Timeout <> CInt(nudTimeout.Value) Then
            mMod = True
        End If
        If MyTableColl.Soggetto <> Trim(tbSoggetto.Text) Then
            mMod = True
        End If
        If MyTableColl.AbilitaOrario <> cbAbilitaOrario.Checked Then
            mMod = True
        End If
        If MyTableColl.StSogg <> tbStSogg.Text.Trim Then
            mMod = True
        End If
        If MyTableColl.StForRT <> tbStForRT.Text.Trim Then
            mMod = True
        End If
        If MyTableColl.StForDL <> tbStForDL.Text.Trim Then
            mMod = True
        End If
        MyTableColl.Porta = cbPorta.Text
        MyTableColl.BaudRate = CInt(cbBaud.Text)
        MyTableColl.Timeout = CInt(nudTimeout.Value)
        MyTableColl.Soggetto = tbSoggetto.Text.Trim
        MyTableColl.AbilitaOrario = cbAbilitaOrario.Checked
        MyTableColl.StSogg = tbStSogg.Text.Trim
        MyTableColl.StForRT = tbStForRT.Text.Trim
        MyTableColl.StForDL = tbStForDL.Text.Trim
    End Sub

    Public Overrides Sub BaseFormClosing(ByVal e As FormClosingEventArgs)
        ' update degli oggetti
        MySalva()
        ' Saving into MyTableColl before the base closing handler lets it see pending changes
        ' through mMod.
        MyBase.BaseFormClosing(e)
    End Sub


    ''' <summary>
    ''' Only active numbers are added to the grid. The result is -1 for an inactive entry, 0 when
    ''' the number equals str and 1 otherwise.
    ''' </summary>
    Protected Overrides Function AddToGrid(ByVal myObj As cSingleSms, ByVal str As String) As Integer
        Dim Ritorno As Integer
        With myObj
            If .Attivo Then
                Me.Dgw.Rows.Add(New Object() {.Numero, .Nome})
                If myObj.Numero = str Then
                    Ritorno = 0
                Else
                    Ritorno = 1
                End If
            Else
                Ritorno = -1
            End If
        End With
        Return Ritorno
    End Function

    Protected Overrides Sub CustomNuovoOk(ByVal fNI As InvioSms.fSmsDlg)

        ' serve per gestire il precedente oggetto cancellato e riciclarlo
        Dim ok As Boolean = False
        Dim myObj As New cSingleSms

        ' The object created above is replaced at once by the one the dialog built.
        myObj = fNI.SingleSms
        ' An active number already present is refused with a message. An inactive one gives its ID
        ' to the new object and is removed before insertion, so the key is not duplicated.
        If MyTableColl.Tipi.Contains(myObj.Numero) Then
            Dim tmpObj As cSingleSms
            tmpObj = CType(MyTableColl.Tipi(myObj.Numero), cSingleSms)
            If tmpObj.Attivo Then
                MsgBox(mNumPres, MsgBoxStyle.Information, mMsgBoxTitle)
            Else
                myObj.ID = tmpObj.ID
                ok = True
                ' elimino l'oggetto vecchio
                MyTableColl.Tipi.Remove(tmpObj.Numero)
            End If
        Else
            ' The count includes inactive entries. With three entries, one inactive, the new ID is
            ' 4.
            myObj.ID = CShort(MyTableColl.Tipi.Count + 1)
            ok = True
        End If
        If ok Then
            mMod = True
            MyTableColl.Inserisci(myObj)
        End If
        ' The grid is refreshed even when nothing was inserted.
        RefreshGrid()
        StatusLabel.Text = mPronto
    End Sub
    Protected Overrides Sub CustomCopiaOk(ByVal fNI As InvioSms.fSmsDlg)
        ' A copy goes through the same duplicate and reuse checks as a new number.
        CustomNuovoOk(fNI)
    End Sub
    Protected Overrides Sub CustomEliminato(ByVal myObj As cSingleSms)
        ' The entry is kept in Tipi and only marked inactive, so AddToGrid hides it and
        ' CustomNuovoOk can reuse its ID.
        myObj.Attivo = False
        RefreshGrid()
        StatusLabel.Text = mPronto
        mMod = True
    End Sub
    Protected Overrides Sub CustomNuovo(ByVal MyCollObj As InvioSms.cSingleSms, ByVal fNI As InvioSms.fSmsDlg)
        MyBase.CustomNuovo(MyCollObj, fNI)
        ' After the base fills the dialog, it receives the current time-enable checkbox state.
        fNI.AbilitaOrario = cbAbilitaOrario.Checked
    End Sub
    Protected Overrides Function CustomModifica(ByVal MyCollObj As InvioSms.cSingleSms, ByVal fNI As InvioSms.fSmsDlg) As Boolean
        Dim Fatto As Boolean = MyBase.CustomModifica(MyCollObj, fNI)
        ' When the base reports failure, this returns False and the dialog is not updated.
        If Not Fatto Then Exit Function
        fNI.AbilitaOrario = cbAbilitaOrario.Checked
        Return Fatto
    End Function
    Protected Overrides Sub CustomCopia(ByVal MyCollObj As InvioSms.cSingleSms, ByVal fNI As InvioSms.fSmsDlg)
        MyBase.CustomCopia(MyCollObj, fNI)
        fNI.AbilitaOrario = cbAbilitaOrario.Checked
    End Sub

    Public Overrides Sub UpdateLanguage(ByVal Lang As cLanguage)
        MyBase.UpdateLanguage(Lang)
        MyTableColl.UpdateLanguage(Lang)
        ' Each lookup uses the current text as its default, so keys missing from the section keep
        ' their old text.
        If Lang.SetSection("fGestSmsClass") Then
            mPort = Lang.CercaVoce("Port", mPort)
            mSel = Lang.CercaVoce("Sel", mSel)
            mErrCar = Lang.CercaVoce("ErrCar", mErrCar)
            mErrSalva = Lang.CercaVoce("ErrSalva", mErrSalva)
            mElNum = Lang.CercaVoce("ElNum", mElNum)
            mNumPres = Lang.CercaVoce("NumPres", mNumPres)
        End If
        ' These run even when the section is not found, keeping the base strings in step with the
        ' message fields.
        ErrCarica = mErrCar
        ErrSalva = mErrSalva
        StringElimina = mElNum
    End Sub

End Class
