' Lets a user pick an input, a time interval, an archive and distribution parameters, then has the
' StatCtl1 control compute statistics and export them. Page_Load hands the connection strings to
' StatCtl1 and reloads the input catalogue on every request. It fills the dropdowns and text boxes
' only on the first load, so edits made on postbacks survive. Each popup OK button calls a Cambia
' method that validates the popup fields and pushes them into StatCtl1; bCalcola then runs the
' calculation. Captions and messages come from the language section "Statistiche", with the
' Italian strings below as fallbacks.
Imports ConfigurazioneCanali
Imports System.Globalization.CultureInfo

Public Class Statistiche
    Inherits System.Web.UI.Page
    Implements ClassiBase.ILanguage

    Protected WithEvents bCalcola As System.Web.UI.WebControls.ImageButton
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents ddlIng As System.Web.UI.WebControls.DropDownList
    Protected WithEvents bIntervallo As System.Web.UI.WebControls.ImageButton
    Protected WithEvents bPar As System.Web.UI.WebControls.ImageButton
    Protected WithEvents bEsporta As System.Web.UI.WebControls.ImageButton
    Protected WithEvents ddlEsporta As System.Web.UI.WebControls.DropDownList
    Protected WithEvents bArchivio As System.Web.UI.WebControls.ImageButton
    Protected WithEvents UpdateProgress1 As System.Web.UI.UpdateProgress
    Protected WithEvents StatCtl1 As StatCtl
    Protected WithEvents UpdatePanel1 As System.Web.UI.UpdatePanel
    Protected WithEvents lIntervallo As System.Web.UI.WebControls.Label
    Protected WithEvents lInizio As System.Web.UI.WebControls.Label
    Protected WithEvents tbDa As System.Web.UI.WebControls.TextBox
    Protected WithEvents ImageButton1 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents lFine As System.Web.UI.WebControls.Label
    Protected WithEvents tbA As System.Web.UI.WebControls.TextBox
    Protected WithEvents ImageButton2 As System.Web.UI.WebControls.ImageButton
    Protected WithEvents CalendarExtender1 As AjaxControlToolkit.CalendarExtender
    Protected WithEvents CalendarExtender2 As AjaxControlToolkit.CalendarExtender
    Protected WithEvents UpPanelTempo As System.Web.UI.UpdatePanel
    Protected WithEvents bOkTempo As System.Web.UI.WebControls.Button
    Protected WithEvents bCancelTempo As System.Web.UI.WebControls.Button
    Protected WithEvents bOkTempoFitt As System.Web.UI.WebControls.Button
    Protected WithEvents Panel2 As System.Web.UI.WebControls.Panel
    Protected WithEvents ModalPopupExtender2 As AjaxControlToolkit.ModalPopupExtender
    Protected WithEvents lArchivio As System.Web.UI.WebControls.Label
    Protected WithEvents ddlArchivio As System.Web.UI.WebControls.DropDownList
    Protected WithEvents bOkArchivio As System.Web.UI.WebControls.Button
    Protected WithEvents bCancelArchivio As System.Web.UI.WebControls.Button
    Protected WithEvents bOkArchivioFitt As System.Web.UI.WebControls.Button
    Protected WithEvents Panel3 As System.Web.UI.WebControls.Panel
    Protected WithEvents ModalPopupExtender3 As AjaxControlToolkit.ModalPopupExtender
    Protected WithEvents lPar As System.Web.UI.WebControls.Label
    Protected WithEvents lMin As System.Web.UI.WebControls.Label
    Protected WithEvents tbMin As System.Web.UI.WebControls.TextBox
    Protected WithEvents lMax As System.Web.UI.WebControls.Label
    Protected WithEvents tbMax As System.Web.UI.WebControls.TextBox
    Protected WithEvents lInt As System.Web.UI.WebControls.Label
    Protected WithEvents ddlInt As System.Web.UI.WebControls.DropDownList
    Protected WithEvents lAmp As System.Web.UI.WebControls.Label
    Protected WithEvents tbAmp As System.Web.UI.WebControls.TextBox
    Protected WithEvents UpdatePanel4 As System.Web.UI.UpdatePanel
    Protected WithEvents bOkPar As System.Web.UI.WebControls.Button
    Protected WithEvents bCancelPar As System.Web.UI.WebControls.Button
    Protected WithEvents bOkParFitt As System.Web.UI.WebControls.Button
    Protected WithEvents Panel1 As System.Web.UI.WebControls.Panel
    Protected WithEvents ModalPopupExtender1 As AjaxControlToolkit.ModalPopupExtender

    ''' <summary>
    ''' Assigned from Master at the start of Page_Load; every handler reads MyGlobal through it, so
    ''' nothing may use it before Load runs.
    ''' </summary>
    Dim MyMaster As MasterPopup

    ''' <summary>
    ''' Rebuilt and reloaded from the configuration database on every request, not only on the first
    ''' load.
    ''' </summary>
    Private mIngressi As New cListaIngressi

    ''' <summary>
    ''' Set on first entry to the matching Cambia method and never cleared, so within one page
    ''' instance each of those methods does its work at most once.
    ''' </summary>
    Private mCambiaIntervallo As Boolean = False
    Private mCambiaArchivio As Boolean = False
    Private mCambiaParametri As Boolean = False
    ''' <summary>
    ''' Becomes True only at the end of Page_Load; the two Calcola helpers do nothing before then.
    ''' </summary>
    Private mLoad As Boolean = False

    Private mDecimals As Integer = 1

    'Testi Messaggi
    Dim mInInv As String = "Data di Inizio non valida!"
    Dim mFineInv As String = "Data di Fine non valida!"
    Dim mMinInv As String = "Minimo non valido!"
    Dim mMaxInv As String = "Massimo non valido!"
    Dim mIntInv As String = "Numero Intervalli non valido!"
    Dim mAmpInv As String = "Ampiezza Intervalli non valida!"

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' An empty input selection is ignored. Otherwise the control gets the input ID and computes; a
    ''' False result means failure, and the control's ExMessage is shown in UpdatePanel1.
    ''' </summary>
    Protected Sub bCalcola_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bCalcola.Click
        If ddlIng.Text.Trim = "" Then
            Exit Sub
        End If

        StatCtl1.Ingresso = ddlIng.Text.Trim

        If StatCtl1.Calcola = False Then
            MyMaster.MyGlobal.VisMessMan(UpdatePanel1, StatCtl1.ExMessage)
        End If
    End Sub

    ''' <summary>
    ''' Connection strings are set before the IsPostBack check. Postback event handlers run after
    ''' Load, so they always find StatCtl1 configured.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        MyMaster = Master

        ' The language is applied first, so the localized messages are in place before any handler
        ' can show them.
        If MyMaster.MyGlobal.mLang IsNot Nothing Then
            UpdateLanguage(MyMaster.MyGlobal.mLang)
        End If

        StatCtl1.ConnectionString = MyMaster.MyGlobal.gConnStr
        StatCtl1.ConnectionStringConf = MyMaster.MyGlobal.gConnStrConf

        mIngressi.ConnectionString = MyMaster.MyGlobal.gConnStrConf
        mIngressi.CaricaDati()

        If IsPostBack = False Then
            Dim mTimeSep As String = Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat.TimeSeparator

            ' The Replace binds to the literal only, not to mDateFormat: " HH:mm:ss" becomes "
            ' HH.mm.ss" when the UI culture's time separator is ".".
            CalendarExtender1.Format = MyMaster.MyGlobal.mDateFormat & " HH:mm:ss".Replace(":", mTimeSep)
            CalendarExtender2.Format = MyMaster.MyGlobal.mDateFormat & " HH:mm:ss".Replace(":", mTimeSep)

            CaricaListaIngressi()

            ddlArchivio.Items.Clear()

            ' "CEAMTF" is always the first archive entry; historical databases are appended only
            ' when SerHistDB is True.
            ddlArchivio.Items.Add("CEAMTF")

            Dim mInstallDB As New ConfigurazioneDB.cInstallDB

            mInstallDB.ConnectionString = MyMaster.MyGlobal.gConnStr

            If mInstallDB.SerHistDB Then
                For Each mdb As String In mInstallDB.HistoricalDb
                    ddlArchivio.Items.Add(mdb)
                Next
            End If

            ddlEsporta.Items.Clear()
            ddlEsporta.Items.Add("Excel")
            ddlEsporta.Items.Add("Word")
            ddlEsporta.Items.Add("PDF")
            ddlEsporta.Items.Add("RTF")

            'Riempi la Dll degli Intervalli
            ddlInt.Items.Clear()

            ' Items 1 to 20 sit at indexes 0 to 19, so the interval count is always SelectedIndex
            ' + 1, both when reading and when writing.
            For x As Integer = 1 To 20
                ddlInt.Items.Add(x)
            Next x

            ' The text boxes are filled from StatCtl1's current values only on first load, so
            ' postbacks keep the user's edits.
            AggiornaPar()
            AggiornaText()
        End If

        mLoad = True

    End Sub
    ''' <summary>
    ''' Always returns True. When group checks are enabled (gAbGruppi), only inputs whose groups the
    ''' current user belongs to are listed; otherwise every input is listed. Items are added by
    ''' their ID.
    ''' </summary>
    Private Function CaricaListaIngressi() As Boolean

        Dim mRit As Boolean = True

        ddlIng.Items.Clear()

        If MyMaster.MyGlobal.gAbGruppi Then
            For Each mIng As cMainIngresso In mIngressi.Tipi.Values
                If MyMaster.MyGlobal.gUtente.AppartieneForza(mIng.Gruppi) Then
                    ddlIng.Items.Add(mIng.ID)
                End If
            Next
        Else
            For Each mIng As cMainIngresso In mIngressi.Tipi.Values
                ddlIng.Items.Add(mIng.ID)
            Next
        End If

        Return mRit
    End Function
    ''' <summary>
    ''' Parsing uses the current culture. An invalid start date stops before the end date is read. A
    ''' valid start with an invalid end leaves Inizio already updated and Fine unchanged.
    ''' </summary>
    Private Sub CambiaIntervallo()

        If mCambiaIntervallo Then Exit Sub

        mCambiaIntervallo = True

        If IsDate(tbDa.Text.Trim) Then
            StatCtl1.Inizio = CDate(tbDa.Text.Trim)
        Else
            MyMaster.MyGlobal.VisMessMan(UpPanelTempo, mInInv)
            Exit Sub
        End If

        If IsDate(tbA.Text.Trim) Then
            StatCtl1.Fine = CDate(tbA.Text.Trim)
        Else
            MyMaster.MyGlobal.VisMessMan(UpPanelTempo, mFineInv)
            Exit Sub
        End If

    End Sub
    Protected Sub bOkTempo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bOkTempo.Click
        CambiaIntervallo()
    End Sub
    Protected Sub bOkArchivio_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bOkArchivio.Click
        CambiaArchivio()
    End Sub
    ''' <summary>
    ''' The interval's end is taken from the archive name and the start is one day earlier.
    ''' Characters 7-8, 9-10 and 11-12 hold year, month and day; 13-14, 15-16 and 17-18 hold hours,
    ''' minutes and seconds.
    ''' </summary>
    Private Sub CambiaArchivio()

        Dim mFine As Date
        Dim mNomeHist As String
        If mCambiaArchivio Then Exit Sub

        mCambiaArchivio = True

        ' Throws if nothing is selected; the list always holds at least "CEAMTF" after the first
        ' load.
        mNomeHist = ddlArchivio.SelectedItem.ToString

        StatCtl1.Archivio = mNomeHist

        mFine = Now()

        ' Any failure here is swallowed and mFine stays Now(). That includes a name too short for
        ' Substring, such as "CEAMTF", or a string CDate rejects. Either way the interval becomes
        ' the last 24 hours.
        Try
            Dim mShDat As String = Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.ShortDatePattern
            Dim mTimeSep As String = Threading.Thread.CurrentThread.CurrentCulture.DateTimeFormat.TimeSeparator

            'Sistema il formato di arrivo in modo da metterlo generico
            mShDat = mShDat.Replace("dd", "d")
            ' Single-letter placeholders are built first so each one can be replaced by exactly
            ' two digits. For example, "dd/MM/yyyy" becomes "d/M/yy".
            mShDat = mShDat.Replace("MM", "M")
            mShDat = mShDat.Replace("yyyy", "yy")

            'Sostituisci ai caratteri generici quelli del Nome Archivio
            mShDat = mShDat.Replace("d", mNomeHist.Substring(11, 2))
            mShDat = mShDat.Replace("M", mNomeHist.Substring(9, 2))
            mShDat = mShDat.Replace("yy", mNomeHist.Substring(7, 2))

            ' The date part now follows the culture's own field order, and the time uses the
            ' culture's separator, so CDate reads it in the current culture.
            mFine = CDate(mShDat & " " & mNomeHist.Substring(13, 2) & mTimeSep & mNomeHist.Substring(15, 2) & mTimeSep & mNomeHist.Substring(17, 2))

        Catch ex As Exception

        End Try

        StatCtl1.Fine = mFine
        StatCtl1.Inizio = mFine.AddDays(-1)

        AggiornaText()

    End Sub
    ''' <summary>
    ''' In a .NET custom format, ":" prints the culture's time separator, so the text matches the
    ''' calendar extenders' format set in Page_Load.
    ''' </summary>
    Private Sub AggiornaText()
        tbDa.Text = StatCtl1.Inizio.ToString(MyMaster.MyGlobal.mDateFormat + " HH:mm:ss")
        tbA.Text = StatCtl1.Fine.ToString(MyMaster.MyGlobal.mDateFormat + " HH:mm:ss")
    End Sub
    ''' <summary>
    ''' Values are shown with one decimal, for example 12.345 as "12.3" in an invariant-style
    ''' culture. IntDistr must be between 1 and 20 to map to indexes 0 to 19.
    ''' </summary>
    Private Sub AggiornaPar()
        tbMin.Text = FormatNumber(StatCtl1.MinDistr, 1)
        tbMax.Text = FormatNumber(StatCtl1.MaxDistr, 1)
        ddlInt.SelectedIndex = StatCtl1.IntDistr - 1
        tbAmp.Text = FormatNumber(StatCtl1.AmpInt, 1)
    End Sub
    Protected Sub bOkPar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bOkPar.Click
        CambiaParametri()
    End Sub
    ''' <summary>
    ''' Min and max are validated in that order, and the first failure stops the method. A
    ''' conversion failure, or an exception from the StatCtl1 setter, shows its own message;
    ''' non-numeric text shows the localized one. The interval count cannot be invalid because it
    ''' comes from the fixed list.
    ''' </summary>
    Private Sub CambiaParametri()

        If mCambiaParametri Then Exit Sub

        mCambiaParametri = True

        If IsNumeric(tbMin.Text.Trim) Then
            Try
                StatCtl1.MinDistr = CSng(tbMin.Text.Trim)
            Catch ex As Exception
                MyMaster.MyGlobal.VisMessMan(UpdatePanel4, ex.Message)
                Exit Sub
            End Try
        Else
            MyMaster.MyGlobal.VisMessMan(UpdatePanel4, mMinInv)
            Exit Sub
        End If

        If IsNumeric(tbMax.Text.Trim) Then
            Try
                StatCtl1.MaxDistr = CSng(tbMax.Text.Trim)
            Catch ex As Exception
                MyMaster.MyGlobal.VisMessMan(UpdatePanel4, ex.Message)
                Exit Sub
            End Try
        Else
            MyMaster.MyGlobal.VisMessMan(UpdatePanel4, mMaxInv)
            Exit Sub
        End If

        StatCtl1.IntDistr = ddlInt.SelectedIndex + 1

        ' This is the last step, so a failure only reports and needs no Exit Sub.
        If IsNumeric(tbAmp.Text.Trim) Then
            Try
                StatCtl1.AmpInt = CSng(tbAmp.Text.Trim)
            Catch ex As Exception
                MyMaster.MyGlobal.VisMessMan(UpdatePanel4, ex.Message)
            End Try
        Else
            MyMaster.MyGlobal.VisMessMan(UpdatePanel4, mAmpInv)
        End If

        Exit Sub
    End Sub
    ''' <summary>
    ''' Amplitude is (max - min) / count. For example, min 0, max 100 and index 4 (five intervals)
    ''' give 20.0. Non-numeric text raises a conversion error, which is shown in UpdatePanel4.
    ''' </summary>
    Private Sub CalcolaAmpiezzaIntervalli()

        If mLoad = False Then Exit Sub

        Try
            Dim MyAmp As Single = (CSng(tbMax.Text) - CSng(tbMin.Text)) / (ddlInt.SelectedIndex + 1)
            tbAmp.Text = FormatNumber(MyAmp, 1)

        Catch ex As Exception
            MyMaster.MyGlobal.VisMessMan(UpdatePanel4, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Inverse of the amplitude calculation: max = min + count * amplitude. For example, 0 + 5 * 20
    ''' gives 100.0.
    ''' </summary>
    Private Sub CalcolaMaxDistr()
        If mLoad = False Then Exit Sub

        Try
            Dim MyMax As Single = (CSng(tbMin.Text)) + ((ddlInt.SelectedIndex + 1) * CSng(tbAmp.Text))
            tbMax.Text = FormatNumber(MyMax, 1)
        Catch ex As Exception
            MyMaster.MyGlobal.VisMessMan(UpdatePanel4, ex.Message)
        End Try
    End Sub
    Protected Sub bEsporta_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles bEsporta.Click
        EsportaDati()
    End Sub
    ''' <summary>
    ''' The dropdown text picks the format; text matching no case leaves the enum at its default
    ''' value.
    ''' </summary>
    Private Sub EsportaDati()
        Dim mTipoRep As ClassiBase.cEsporta.TIPO_ESPORTA
        Dim mUser As String = ""

        Select Case ddlEsporta.Text
            Case "Excel"
                mTipoRep = ClassiBase.cEsporta.TIPO_ESPORTA.Excel
            Case "Word"
                mTipoRep = ClassiBase.cEsporta.TIPO_ESPORTA.Word
            Case "PDF"
                mTipoRep = ClassiBase.cEsporta.TIPO_ESPORTA.PDF
            Case "RTF"
                mTipoRep = ClassiBase.cEsporta.TIPO_ESPORTA.RTF
        End Select

        ' The user name goes to the export only when user management is enabled and a user is
        ' logged in; otherwise an empty string is passed.
        If MyMaster.MyGlobal.gAbUtenti Then
            If MyMaster.MyGlobal.gUtente IsNot Nothing Then
                mUser = MyMaster.MyGlobal.gUtente.Nome
            End If
        End If

        StatCtl1.Esporta(mTipoRep, mUser)

    End Sub

    ''' <summary>
    ''' Each CercaVoce call passes the current text as the fallback, so keys missing from the
    ''' section keep their existing value. Nothing on the page changes when SetSection fails.
    ''' </summary>
    Public Sub UpdateLanguage(ByVal Lang As ClassiBase.cLanguage) Implements ClassiBase.ILanguage.UpdateLanguage

        If Lang.SetSection("Statistiche") Then

            'Carica testo statico
            'Messaggi
            mInInv = Lang.CercaVoce("mInInv", mInInv)
            mFineInv = Lang.CercaVoce("mFineInv", mFineInv)

            mMinInv = Lang.CercaVoce("mMinInv", mMinInv)
            mMaxInv = Lang.CercaVoce("mMaxInv", mMaxInv)
            mIntInv = Lang.CercaVoce("mIntInv", mIntInv)
            mAmpInv = Lang.CercaVoce("mAmpInv", mAmpInv)

            'Assegna Testo dal linguaggio alla pagina
            Title = Lang.CercaVoce("Title", Title)

            bCalcola.ToolTip = Lang.CercaVoce("bCalcola", bCalcola.ToolTip)
            Label4.Text = Lang.CercaVoce("Label4", Label4.Text)
            bIntervallo.ToolTip = Lang.CercaVoce("bIntervallo", bIntervallo.ToolTip)
            bPar.ToolTip = Lang.CercaVoce("bPar", bPar.ToolTip)
            bEsporta.ToolTip = Lang.CercaVoce("bEsporta", bEsporta.ToolTip)
            bArchivio.ToolTip = Lang.CercaVoce("bArchivio", bArchivio.ToolTip)

            lIntervallo.Text = Lang.CercaVoce("lIntervallo", lIntervallo.Text)
            lInizio.Text = Lang.CercaVoce("lInizio", lInizio.Text)
            lFine.Text = Lang.CercaVoce("lFine", lFine.Text)

            lArchivio.Text = Lang.CercaVoce("lArchivio", lArchivio.Text)

            lPar.Text = Lang.CercaVoce("lPar", lPar.Text)
            lMin.Text = Lang.CercaVoce("lMin", lMin.Text)
            lMax.Text = Lang.CercaVoce("lMax", lMax.Text)
            lInt.Text = Lang.CercaVoce("lInt", lInt.Text)
            lAmp.Text = Lang.CercaVoce("lAmp", lAmp.Text)

        End If

        ' Runs whether or not the section was found, so the control always gets the language
        ' object.
        StatCtl1.UpdateLanguage(Lang)

    End Sub
End Class
