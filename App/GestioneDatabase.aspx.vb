' Shows the sizes of the CEAMTF and CEAMTF_CONFIG databases and, when the data source is SQL
' Express, how full each one is as a colour and a progress bar. CaricaDati asks cConfigDB for each
' size. A positive size is shown as text, zero shows the "not found" message, and a negative value
' shows cConfigDB's exception message. The language is applied in Page_Load before CaricaDati, so
' mDim and mNoDb are already translated.
Imports ConfigurazioneDB
Imports ClassiBase

Partial Public Class GestioneDatabase
    Inherits System.Web.UI.Page
    Implements ILanguage

    Private MyMaster As MasterPopup

    Private mConfDb As New cConfigDB

#Region "Valori lingua"
    Private mDim As String = "Dimensione: "
    Private mNoDb As String = "Database non trovato"

#End Region

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MyMaster = Me.Master

        If Not MyMaster.MyGlobal.mLang Is Nothing Then
            UpdateLanguage(MyMaster.MyGlobal.mLang)
        End If

        CaricaDati()

    End Sub

    Public Sub CaricaDati()
        Dim Dimensione As Long
        Dim PercUsata As Integer
        mConfDb.ConnectionString = MyMaster.MyGlobal.gConnStr
        ' The result is in KB, as the label suffix shows; 0 means the database was not found and a
        ' negative value means the query failed.
        Dimensione = mConfDb.DimensioneDatabase("CEAMTF")
        PercUsata = 0
        If Dimensione > 0 Then

            lDati.Text = mDim & Dimensione.ToString & "KB"
            If MyMaster.MyGlobal.mDataSource.ToLower = "sqlexpress" Then

                ' Percentage of 4,000,000 KB, rounded by FormatNumber and converted implicitly to
                ' Integer; for example, 3,000,000 KB gives 75.
                PercUsata = FormatNumber(Dimensione / 4000000 * 100, 0)
                ' Below 70 shows green, 70 to 89 yellow, and 90 or more red; 75 therefore shows
                ' yellow.
                If PercUsata < 70 Then
                    lDati.BackColor = Drawing.Color.FromName("#7ccd70")
                ElseIf PercUsata < 90 Then
                    lDati.BackColor = Drawing.Color.Yellow
                Else
                    lDati.BackColor = Drawing.Color.Red
                End If
                sgbDati.Value = CSng(PercUsata)
                sgbDati.Maximum = 100

                ' The bar value is capped at 100 so it never exceeds Maximum.
                If PercUsata <= 100 Then
                    sgbDati.Value = CSng(PercUsata)
                Else
                    sgbDati.Value = 100
                End If
            End If

        ElseIf Dimensione = 0 Then
            lDati.Text = mNoDb
        Else
            lDati.Text = mConfDb.ExMessage
        End If

        ' Same steps for the configuration database, reusing PercUsata and its own label and bar.
        Dimensione = mConfDb.DimensioneDatabase("CEAMTF_CONFIG")
        If Dimensione > 0 Then

            lConfig.Text = mDim & Dimensione.ToString & "KB"
            If MyMaster.MyGlobal.mDataSource.ToLower = "sqlexpress" Then

                PercUsata = FormatNumber(Dimensione / 4000000 * 100, 0)
                If PercUsata < 70 Then
                    lConfig.BackColor = Drawing.Color.FromName("#7ccd70")
                ElseIf PercUsata < 90 Then
                    lConfig.BackColor = Drawing.Color.Yellow
                Else
                    lConfig.BackColor = Drawing.Color.Red
                End If
                sgbConf.Maximum = 100

                If PercUsata <= 100 Then
                    sgbConf.Value = CSng(PercUsata)
                Else
                    sgbConf.Value = 100
                End If
            End If

        ElseIf Dimensione = 0 Then
            lConfig.Text = mNoDb
        Else
            lConfig.Text = mConfDb.ExMessage
        End If




    End Sub

#Region "Language"

    Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
        If Lang.SetSection("GestioneDatabase") Then
            mDim = Lang.CercaVoce("Dim", mDim)
            mNoDb = Lang.CercaVoce("NoDb", mNoDb)

            Me.Title = Lang.CercaVoce("Title", Title)
            Label1.Text = Lang.CercaVoce("Label1", Label1.Text)
            Panel1.GroupingText = Lang.CercaVoce("Dati", Panel1.GroupingText)
            Panel2.GroupingText = Lang.CercaVoce("Configurazione", Panel2.GroupingText)

        End If

    End Sub

#End Region

End Class
