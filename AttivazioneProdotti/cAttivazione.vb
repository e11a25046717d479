Imports Microsoft.Win32

''' <summary>
''' Keeps the serial key and activation key under a product subkey of HKLM\Software, checks them
''' against this machine, and runs the activation wizard. SoftwareKey must be set before any
''' registry method is called.
''' </summary>
Public Class cAttivazione
    Implements ClassiBase.ILanguage

    ''' <summary>
    ''' Result of ControllaAttivazione(): the trial states apply when the registry has no ActKey.
    ''' SA_ACT and SA_NO apply when it has one.
    ''' </summary>
    Public Enum STATO_ATTIVAZIONE
        'stati di attivazione
        SA_TRIAL_ACT
        SA_TRIAL_NO
        SA_ACT
        SA_NO
    End Enum
    ''' <summary>
    ''' Steps of the AttivaProdotto wizard: start, choice of method, serial key, registration data,
    ''' then the end step directly in internet mode or the manual key-entry step first.
    ''' </summary>
    Private Enum STATO_PROCEDURA
        'stati di procedura
        SP_INIZIO
        SP_SERIALKEY
        SP_DATIREG
        SP_INSKEY
        SP_SCELTA
        SP_FINE
    End Enum

    'dichiarazioni variabili
    Private mSerialKey As String 'serialkey salvato sul registro
    Private mSoftwareKey As String 'chiave per il registro
    Private mActKey As String 'chiave memorizzata sul registro
    ''' <summary>
    ''' 20 uppercase characters derived from the machine's ProductID. It becomes empty when
    ''' generation fails.
    ''' </summary>
    Private mActPassword As String 'chaive di attivazione generata dalla macchina
    ''' <summary>
    ''' Set to the version field of a valid activation key, or to the trial label when the registry
    ''' has no ActKey.
    ''' </summary>
    Private mLicenza As String 'licenza
    Private mNome As String 'nome
    Private mAzienda As String 'azienda
    Private mInstallTime As DateTime 'tempo di instsallazione
    ''' <summary>
    ''' Last error message. Failing methods overwrite it, and successful ones mostly leave it
    ''' unchanged.
    ''' </summary>
    Private mExMessage As String 'messaggio delleccezione

    ''' <summary>
    ''' One wizard dialog per step. Each one is created again every time its step is shown.
    ''' </summary>
    Private MyInfo As fInfoAttivazione
    Private MyScelta As fSceltaAttivazione
    Private MySK As fSerialKey
    Private MyDA As fDatiAzienda
    Private MyIns As fInsChiaveAttivazione
    Private MyFine As fFine

    ''' <summary>
    ''' True for the first manual key attempt and False after a rejected key. It is passed to the
    ''' key-entry dialog.
    ''' </summary>
    Private mTent As Boolean = True
    ''' <summary>
    ''' Activation method chosen in the wizard. It starts as internet and is reset at each
    ''' AttivaProdotto.
    ''' </summary>
    Private MyModo As fSceltaAttivazione.MODO_ATT = fSceltaAttivazione.MODO_ATT.MA_INTERNET

    ''' <summary>
    ''' Kept by UpdateLanguage so each dialog can be translated. Nothing leaves the dialogs in their
    ''' own text.
    ''' </summary>
    Private mLang As ClassiBase.cLanguage

    'costanti
    Private mCh1NonTr As String = "Chiave di registro 1 non trovata!"
    Private mCh2NonTr As String = "Chiave di registro 2 non trovata!"
    Private mCh3NonTr As String = "Chiave di registro 3 non trovata!"
    Private mCh4NonTr As String = "Chiave di registro 4 non trovata!"
    Private mCh5NonTr As String = "Chiave di registro 5 non trovata!"
    Private mErrConn As String = "L'applicazione non riesce a connettersi al sito www.supportoprodotti.example. Assicurarsi che questo computer abbia accesso ad internet, altrimenti contattare il servizio assistenza Velnara."
    Private mMsgBoxCap As String = "Attivazione Prodotto"
    Private mErrReg As String = "Errore nella scrittura dei registri"

    'proprietà pubbliche

    Public Property InstallTime() As DateTime
        Get
            Return mInstallTime
        End Get
        Set(ByVal Value As DateTime)
            mInstallTime = Value
        End Set
    End Property

    Public Property SerialKey() As String
        Get
            Return mSerialKey
        End Get
        Set(ByVal Value As String)
            mSerialKey = Value
        End Set
    End Property

    Public Property SoftwareKey() As String
        Get
            Return mSoftwareKey
        End Get
        Set(ByVal Value As String)
            mSoftwareKey = Value
        End Set
    End Property

    Public Property ActKey() As String
        Get
            Return mActKey
        End Get
        Set(ByVal Value As String)
            mActKey = Value
        End Set
    End Property

    Public Property Licenza() As String
        Get
            Return mLicenza
        End Get
        Set(ByVal Value As String)
            mLicenza = Value
        End Set
    End Property

    Public ReadOnly Property ExMessage() As String
        Get
            Return mExMessage
        End Get
    End Property

    'funzioni private
    Private Function FourChar(ByVal s As String) As String
        ' Left-pads a length with zeros to four characters, for example "7" becomes "0007". The
        ' three-argument GeneraChiaveAttivazione writes these fields, and
        ' DecodificaChiaveAttivazione reads them back with Substring(…, 4).
        Select Case s.Length
            Case 0
                FourChar = "0000"
            Case 1
                FourChar = "000" + s
            Case 2
                FourChar = "00" + s
            Case 3
                FourChar = "0" + s
            Case Else
                FourChar = s
        End Select
    End Function

    'creazione PWD attivazione
    Public Function GeneraPasswordAttivazione() As String
        Dim mProc As String = ""

        GeneraPasswordAttivazione = ""
        Try
            Dim mEnc As ClassiBase.cCrypto
            Dim mo As Object
            ' If any subkey in the chain is missing, OpenSubKey returns Nothing and the next call
            ' throws. The Catch then returns "".
            mo = My.Computer.Registry.LocalMachine.OpenSubKey("Software").OpenSubKey("Microsoft").OpenSubKey("Windows NT").OpenSubKey("CurrentVersion").GetValue("ProductID")
            If mo Is Nothing Then
                mExMessage = mCh1NonTr
            Else
                mEnc = New ClassiBase.cCrypto("<CRYPTO_KEY>")
                mProc = mEnc.EncryptData(mo.ToString)
                ' Keeps the first 10 and the last 10 characters of the ciphertext. For a
                ' 30-character text that means positions 0–9 and 20–29. A text shorter than 10
                ' characters throws, and the Catch turns that into "".
                mProc = mProc.Substring(0, 10) + mProc.Substring(mProc.Length - 10, 10)
                GeneraPasswordAttivazione = mProc
                GeneraPasswordAttivazione = GeneraPasswordAttivazione.ToUpper
                ' Stored so AttivaProdotto can send it to the service or show it in the key-entry
                ' dialog.
                mActPassword = GeneraPasswordAttivazione
            End If
        Catch ex As Exception
            mExMessage = ex.Message
            GeneraPasswordAttivazione = ""
            mActPassword = ""
        End Try
    End Function

    ''' <summary>
    ''' The presence of ActKey chooses the branch. With it, the serial key must also be present and
    ''' the pair must pass the two-argument check. Without it, the result depends only on the trial
    ''' period.
    ''' </summary>
    Public Function ControllaAttivazione() As STATO_ATTIVAZIONE
        If GetActKeyFromReg() Then
            'non in prova
            If Not GetSerialKeyFromReg() Then
                ControllaAttivazione = STATO_ATTIVAZIONE.SA_NO
            Else
                If ControllaAttivazione(mSerialKey, mActKey) Then
                    ControllaAttivazione = STATO_ATTIVAZIONE.SA_ACT
                Else
                    ControllaAttivazione = STATO_ATTIVAZIONE.SA_NO
                End If
            End If
        Else
            ' Set before the trial check so the info dialog has a licence text to show.
            mLicenza = "TRIAL 30 DAYS"
            ' Here only the Boolean result is used. AttivaProdotto calls ControllaProva again to
            ' get the day count.
            If ucAttivazioneTemporanea.ControllaProva(mInstallTime, -1) Then
                ControllaAttivazione = STATO_ATTIVAZIONE.SA_TRIAL_ACT
            Else
                ControllaAttivazione = STATO_ATTIVAZIONE.SA_TRIAL_NO
            End If
        End If
    End Function

    ''' <summary>
    ''' Regenerates this machine's password and decodes the key. It succeeds only if the decoded
    ''' password equals the machine's and the decoded serial equals iSerialKey. The decoded version
    ''' then becomes the licence.
    ''' </summary>
    Public Function ControllaAttivazione(ByVal iSerialKey As String, ByVal iActKey As String) As Boolean
        Dim mModo As ClassiBase.cCrypto = New ClassiBase.cCrypto("<CRYPTO_KEY>")
        Dim mPass As String = ""
        Dim mSK As String = ""
        Dim mPR As String = ""
        Dim mLic As String = ""

        ControllaAttivazione = False
        Try
            mPass = GeneraPasswordAttivazione()

            ' An empty password means the ProductID could not be read or encrypted, so no key can
            ' match.
            If mPass = "" Then Exit Function
            If iSerialKey = "" Then Exit Function
            If iActKey = "" Then Exit Function

            If DecodificaChiaveAttivazione(mSK, mPR, mLic, iActKey) Then
                If mPass = mPR And mSK = iSerialKey Then
                    ControllaAttivazione = True
                    mLicenza = mLic
                End If
            End If
        Catch ex As Exception
            mExMessage = ex.Message
            ControllaAttivazione = False
        End Try
    End Function

    ''' <summary>
    ''' Encrypts the serial followed by the password, then cuts the result to the same 20-character
    ''' uppercase form that GeneraPasswordAttivazione produces.
    ''' </summary>
    Public Function GeneraChiaveAttivazione(ByVal iSerialKey As String, ByVal iActPassword As String) As String
        Dim mModo As ClassiBase.cCrypto = New ClassiBase.cCrypto("<CRYPTO_KEY>")
        Dim mProc As String = ""

        GeneraChiaveAttivazione = ""
        Try
            mProc = mModo.EncryptData(iSerialKey + iActPassword)
            mProc = mProc.Substring(0, 10) + mProc.Substring(mProc.Length - 10, 10)
            mProc = mProc.ToUpper
            GeneraChiaveAttivazione = mProc
        Catch ex As Exception
            mExMessage = ex.Message
            GeneraChiaveAttivazione = ""
        End Try
    End Function

    Public Function GeneraChiaveAttivazione(ByVal iSerialKey As String, ByVal iActPassword As String, ByVal iVersion As String) As String
        Dim mModo As ClassiBase.cCrypto = New ClassiBase.cCrypto("<CRYPTO_KEY>")
        Dim mProc As String = ""

        GeneraChiaveAttivazione = ""
        Try
            ' Every field is prefixed by its four-digit length. For example, serial "ABC12", a
            ' 20-character password and version "PRO" give "0005ABC12" + "0020" + password +
            ' "0003PRO", which is encrypted whole and not truncated.
            mProc = mModo.EncryptData(FourChar(iSerialKey.Length.ToString) + iSerialKey + FourChar(iActPassword.Length.ToString) + iActPassword + FourChar(iVersion.Length.ToString) + iVersion)
            GeneraChiaveAttivazione = mProc
        Catch ex As Exception
            mExMessage = ex.Message
            GeneraChiaveAttivazione = ""
        End Try
    End Function

    ''' <summary>
    ''' Reverses the three-argument GeneraChiaveAttivazione. Any decryption error, non-numeric
    ''' length or text that is too short is caught and returns False, possibly after some ByRef
    ''' outputs have already been set.
    ''' </summary>
    Public Function DecodificaChiaveAttivazione(ByRef iSerialKey As String, ByRef iActPassword As String, ByRef iVersion As String, ByVal iActKey As String) As Boolean
        Dim mModo As ClassiBase.cCrypto = New ClassiBase.cCrypto("<CRYPTO_KEY>")
        Dim mProc As String = ""
        Dim L1 As Integer
        Dim L2 As Integer
        Dim L3 As Integer

        DecodificaChiaveAttivazione = True
        Try
            mProc = mModo.DecryptData(iActKey)
            ' In the example "0005ABC12…", L1 = 5 and the serial is characters 4–8. The next
            ' length starts at 4 + 5 = 9, the password at 13, the third length at 33 and the
            ' version at 37.
            L1 = CInt(mProc.Substring(0, 4))
            iSerialKey = mProc.Substring(4, L1)
            L2 = CInt(mProc.Substring(4 + L1, 4))
            iActPassword = mProc.Substring(8 + L1, L2)
            L3 = CInt(mProc.Substring(8 + L1 + L2, 4))
            iVersion = mProc.Substring(12 + L1 + L2, L3)
            DecodificaChiaveAttivazione = True
        Catch ex As Exception
            mExMessage = ex.Message
            DecodificaChiaveAttivazione = False
        End Try
    End Function

    ''' <summary>
    ''' The Get*FromReg methods share one pattern. A missing subkey throws inside the chain and
    ''' returns False with the exception's message. A missing value returns False with that method's
    ''' own message. On success the field is filled.
    ''' </summary>
    Public Function GetSerialKeyFromReg() As Boolean
        GetSerialKeyFromReg = False
        Try
            Dim lk As Object
            lk = My.Computer.Registry.LocalMachine.OpenSubKey("Software").OpenSubKey("Ralravik").OpenSubKey(mSoftwareKey).GetValue("SerialKey")
            If lk Is Nothing Then
                mExMessage = mCh2NonTr
            Else
                mSerialKey = lk.ToString
                GetSerialKeyFromReg = True
            End If
        Catch ex As Exception
            mExMessage = ex.Message
            GetSerialKeyFromReg = False
        End Try
    End Function

    Public Function GetActKeyFromReg() As Boolean
        GetActKeyFromReg = False
        Try
            Dim lk As Object
            lk = My.Computer.Registry.LocalMachine.OpenSubKey("Software").OpenSubKey("Ralravik").OpenSubKey(mSoftwareKey).GetValue("ActKey")
            If lk Is Nothing Then
                mExMessage = mCh3NonTr
            Else
                mActKey = lk.ToString
                GetActKeyFromReg = True
            End If
        Catch ex As Exception
            mExMessage = ex.Message
            GetActKeyFromReg = False
        End Try
    End Function

    Public Function GetNameFromReg() As Boolean
        GetNameFromReg = False
        Try
            Dim lk As Object
            lk = My.Computer.Registry.LocalMachine.OpenSubKey("Software").OpenSubKey("Ralravik").OpenSubKey(mSoftwareKey).GetValue("Name")
            If lk Is Nothing Then
                mExMessage = mCh4NonTr
            Else
                mNome = lk.ToString
                GetNameFromReg = True
            End If
        Catch ex As Exception
            mExMessage = ex.Message
            GetNameFromReg = False
        End Try
    End Function

    Public Function GetAziendaFromReg() As Boolean
        GetAziendaFromReg = False
        Try
            Dim lk As Object
            lk = My.Computer.Registry.LocalMachine.OpenSubKey("Software").OpenSubKey("Ralravik").OpenSubKey(mSoftwareKey).GetValue("Company")
            If lk Is Nothing Then
                mExMessage = mCh5NonTr
            Else
                mAzienda = lk.ToString
                GetAziendaFromReg = True
            End If
        Catch ex As Exception
            mExMessage = ex.Message
            GetAziendaFromReg = False
        End Try
    End Function

    ''' <summary>
    ''' The Set*ToReg methods use CreateSubKey, which builds any missing part of the path. A failed
    ''' write to HKLM, for example without enough rights, is caught and returns False.
    ''' </summary>
    Public Function SetSerialKeyToReg() As Boolean
        SetSerialKeyToReg = False
        Try
            My.Computer.Registry.LocalMachine.CreateSubKey("Software").CreateSubKey("Ralravik").CreateSubKey(mSoftwareKey).SetValue("SerialKey", mSerialKey, RegistryValueKind.String)
            SetSerialKeyToReg = True
        Catch ex As Exception
            mExMessage = ex.Message
            SetSerialKeyToReg = False
        End Try
    End Function

    Public Function SetActKeyToReg() As Boolean
        SetActKeyToReg = False
        Try
            My.Computer.Registry.LocalMachine.CreateSubKey("Software").CreateSubKey("Ralravik").CreateSubKey(mSoftwareKey).SetValue("ActKey", mActKey, RegistryValueKind.String)
            SetActKeyToReg = True
        Catch ex As Exception
            mExMessage = ex.Message
            SetActKeyToReg = False
        End Try
    End Function

    Public Function SetNameToReg() As Boolean
        SetNameToReg = False
        Try
            My.Computer.Registry.LocalMachine.CreateSubKey("Software").CreateSubKey("Ralravik").CreateSubKey(mSoftwareKey).SetValue("Name", mNome, RegistryValueKind.String)
            SetNameToReg = True
        Catch ex As Exception
            mExMessage = ex.Message
            SetNameToReg = False
        End Try
    End Function

    Public Function SetAziendaToReg() As Boolean
        SetAziendaToReg = False
        Try
            My.Computer.Registry.LocalMachine.CreateSubKey("Software").CreateSubKey("Ralravik").CreateSubKey(mSoftwareKey).SetValue("Company", mAzienda, RegistryValueKind.String)
            SetAziendaToReg = True
        Catch ex As Exception
            mExMessage = ex.Message
            SetAziendaToReg = False
        End Try
    End Function

    ''' <summary>
    ''' Current wizard step. AttivaProdotto resets it at each start.
    ''' </summary>
    Private mStatoAtt As STATO_PROCEDURA = STATO_PROCEDURA.SP_INIZIO

    ''' <summary>
    ''' Runs the wizard as a loop over mStatoAtt. In each dialog, OK moves forward, Yes goes back
    ''' where offered, and any other result ends the loop. The result is True only when a key has
    ''' passed the check and both SerialKey and ActKey were written. SaltaInizio skips the first
    ''' dialog, and VisFullLicence shows the whole licence text.
    ''' </summary>
    Public Function AttivaProdotto(ByVal SaltaInizio As Boolean, ByVal VisFullLicence As Boolean) As Boolean
        Dim InAct As Boolean = False
        Dim act As String = ""

        AttivaProdotto = False
        mStatoAtt = STATO_PROCEDURA.SP_INIZIO
        MyModo = fSceltaAttivazione.MODO_ATT.MA_INTERNET
        ' Clears the data of a previous run. mLicenza and mInstallTime are not reset here.
        mSerialKey = ""
        mNome = ""
        mAzienda = ""
        mActPassword = ""
        mTent = True
        mActKey = ""
        Try
            While True
                Select Case mStatoAtt
                    'inizio
                    Case STATO_PROCEDURA.SP_INIZIO
                        Dim sA As STATO_ATTIVAZIONE
                        ' As a side effect this reloads mSerialKey, mActKey and mLicenza from the
                        ' registry, so the serial dialog later opens with the stored serial.
                        sA = ControllaAttivazione()
                        If sA = STATO_ATTIVAZIONE.SA_ACT Then
                            InAct = True
                        Else
                            InAct = False
                        End If
                        If InAct Then
                            GetNameFromReg()
                            GetAziendaFromReg()
                        End If
                        ' Clears the message left by the check, because missing keys are expected
                        ' before activation.
                        mExMessage = ""
                        If SaltaInizio Then
                            mStatoAtt = STATO_PROCEDURA.SP_SCELTA
                        Else
                            Dim giorni As Integer = -1
                            If sA = STATO_ATTIVAZIONE.SA_TRIAL_ACT Or sA = STATO_ATTIVAZIONE.SA_TRIAL_NO Then
                                ' Called again to read the remaining trial days into giorni for
                                ' the dialog.
                                ucAttivazioneTemporanea.ControllaProva(mInstallTime, giorni)
                                Dim mm As New fAttivazioneTemporanea
                                mm.Days = giorni
                                Dim dr As DialogResult
                                If Not (mLang Is Nothing) Then
                                    mm.UpdateLanguage(mLang)
                                End If
                                dr = mm.ShowDialog()
                                If dr = DialogResult.OK Then
                                    mStatoAtt = STATO_PROCEDURA.SP_SCELTA
                                Else
                                    Exit While
                                End If
                            Else
                                If VisFullLicence Then
                                    MyInfo = New fInfoAttivazione(InAct, mNome, mAzienda, mLicenza)
                                Else
                                    ' Shows only the licence part before the first ';' and then
                                    ' before the first '+'. For example, "PRO+X;Y" gives "PRO".
                                    ' If(…, "") keeps a Nothing licence from throwing.
                                    MyInfo = New fInfoAttivazione(InAct, mNome, mAzienda, If(mLicenza, "").Split(";".ToCharArray)(0).Split("+".ToCharArray)(0))
                                End If
                                If Not (mLang Is Nothing) Then
                                    MyInfo.UpdateLanguage(mLang)
                                End If
                                Dim dr As DialogResult
                                dr = MyInfo.ShowDialog()
                                If dr = DialogResult.OK Then
                                    mStatoAtt = STATO_PROCEDURA.SP_SCELTA
                                Else
                                    Exit While
                                End If
                            End If
                        End If
                        'scelta metodo
                    Case STATO_PROCEDURA.SP_SCELTA
                        ' The dialog opens with the previous choice, so going back keeps the
                        ' method picked last time.
                        MyScelta = New fSceltaAttivazione(MyModo)
                        If Not (mLang Is Nothing) Then
                            MyScelta.UpdateLanguage(mLang)
                        End If
                        Dim dr As DialogResult
                        dr = MyScelta.ShowDialog()
                        If dr = DialogResult.OK Then
                            mStatoAtt = STATO_PROCEDURA.SP_SERIALKEY
                        Else
                            Exit While
                        End If
                        ' Reached only after OK, because Cancel has already left the loop.
                        MyModo = MyScelta.Modo
                        'serialkey
                    Case STATO_PROCEDURA.SP_SERIALKEY
                        MySK = New fSerialKey(mSerialKey)
                        If Not (mLang Is Nothing) Then
                            MySK.UpdateLanguage(mLang)
                        End If
                        Dim dr As DialogResult
                        dr = MySK.ShowDialog()
                        If dr = DialogResult.OK Then
                            ' The serial is taken only on OK. Yes returns to the method choice and
                            ' keeps the old serial.
                            mSerialKey = MySK.SK
                            mStatoAtt = STATO_PROCEDURA.SP_DATIREG
                        ElseIf dr = DialogResult.Yes Then
                            mStatoAtt = STATO_PROCEDURA.SP_SCELTA
                        Else
                            Exit While
                        End If
                        'dati regs
                    Case STATO_PROCEDURA.SP_DATIREG
                        If MyModo = fSceltaAttivazione.MODO_ATT.MA_INTERNET Then
                            MyDA = New fDatiAzienda(True, mNome, mAzienda)
                        Else
                            MyDA = New fDatiAzienda(False, mNome, mAzienda)
                        End If
                        If Not (mLang Is Nothing) Then
                            MyDA.UpdateLanguage(mLang)
                        End If
                        Dim dr As DialogResult
                        dr = MyDA.ShowDialog()
                        If dr = DialogResult.OK Then
                            mNome = MyDA.Nome
                            mAzienda = MyDA.Azienda
                            If MyModo = fSceltaAttivazione.MODO_ATT.MA_INTERNET Then
                                ' Regenerates mActPassword so the service receives this machine's
                                ' password.
                                GeneraPasswordAttivazione()
                                Dim s As New it.ceamsupport.www.Service
                                Try
                                    act = s.AttivaProdottoLicenza(mSerialKey, mActPassword, mNome, mAzienda, "<PRODUCT_ID>")
                                Catch ex As Exception
                                    ' A failed service call is reported, and the empty key sends
                                    ' the wizard to the end step as a failure.
                                    MsgBox(mErrConn, MsgBoxStyle.Exclamation, mMsgBoxCap)
                                    act = ""
                                End Try
                                If act <> "" Then
                                    ' The key from the service is accepted only if it also passes
                                    ' the local check for this machine and serial.
                                    If ControllaAttivazione(mSerialKey, act) Then
                                        AttivaProdotto = True
                                        mActKey = act
                                    End If
                                End If
                                ' Moves on even after a failure, so the final dialog reports the
                                ' result.
                                mStatoAtt = STATO_PROCEDURA.SP_FINE
                            Else
                                mTent = True
                                mStatoAtt = STATO_PROCEDURA.SP_INSKEY
                            End If
                        ElseIf dr = DialogResult.Yes Then
                            mStatoAtt = STATO_PROCEDURA.SP_SERIALKEY
                        Else
                            Exit While
                        End If
                        'ins chiave
                    Case STATO_PROCEDURA.SP_INSKEY
                        GeneraPasswordAttivazione()
                        ' act may still hold the last key that was tried, or the key returned by
                        ' the service.
                        MyIns = New fInsChiaveAttivazione(mActPassword, mTent, act)
                        If Not (mLang Is Nothing) Then
                            MyIns.UpdateLanguage(mLang)
                        End If
                        Dim dr As DialogResult
                        dr = MyIns.ShowDialog()
                        If dr = DialogResult.OK Then
                            act = MyIns.MyActKey
                            If act <> "" Then
                                ' A rejected key leaves the state at SP_INSKEY, so the loop
                                ' reopens the dialog with mTent set to False.
                                If ControllaAttivazione(mSerialKey, act) Then
                                    AttivaProdotto = True
                                    mActKey = act
                                    mStatoAtt = STATO_PROCEDURA.SP_FINE
                                End If
                            End If
                            If Not AttivaProdotto Then mTent = False
                        ElseIf dr = DialogResult.Yes Then
                            mStatoAtt = STATO_PROCEDURA.SP_DATIREG
                        Else
                            Exit While
                        End If
                        'fine
                    Case STATO_PROCEDURA.SP_FINE
                        If AttivaProdotto Then
                            Dim bfine As Boolean
                            bfine = True
                            ' Only the serial and activation keys decide success. Failures writing
                            ' the name or the company are ignored.
                            If Not SetSerialKeyToReg() Then bfine = False
                            If Not SetActKeyToReg() Then bfine = False
                            SetNameToReg()
                            SetAziendaToReg()
                            If Not bfine Then
                                AttivaProdotto = False
                                MsgBox(mErrReg, MsgBoxStyle.Exclamation, mMsgBoxCap)
                            End If
                        End If
                        ' The final dialog is shown for both success and failure.
                        MyFine = New fFine(AttivaProdotto)
                        If Not (mLang Is Nothing) Then
                            MyFine.UpdateLanguage(mLang)
                        End If
                        MyFine.ShowDialog()
                        Exit While
                End Select
            End While
        Catch ex As Exception
            ' An exception from any step ends the wizard and returns the value already held, which
            ' is False unless a key had been accepted before.
            mExMessage = ex.Message
        End Try
    End Function

    Public Function AttivaProdotto() As Boolean
        ' Default run: the first dialog is shown and only the short licence text appears.
        AttivaProdotto = AttivaProdotto(False, False)

    End Function

    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage
        mLang = Lang
        ' Each entry is looked up by name, with the current text passed as the second argument.
        ' The caption comes from the shared "Generali" section.
        If Lang.SetSection("cAttivazione") Then
            mCh1NonTr = Lang.CercaVoce("Ch1NonTr", mCh1NonTr)
            mCh2NonTr = Lang.CercaVoce("Ch2NonTr", mCh2NonTr)
            mCh3NonTr = Lang.CercaVoce("Ch3NonTr", mCh3NonTr)
            mCh4NonTr = Lang.CercaVoce("Ch4NonTr", mCh4NonTr)
            mCh5NonTr = Lang.CercaVoce("Ch5NonTr", mCh5NonTr)
            mErrConn = Lang.CercaVoce("ErrConn", mErrConn)
            mErrReg = Lang.CercaVoce("ErrReg", mErrReg)
        End If
        If Lang.SetSection("Generali") Then
            mMsgBoxCap = Lang.CercaVoce("MsgBoxCap", mMsgBoxCap)
        End If
    End Sub
End Class
