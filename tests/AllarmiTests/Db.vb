Imports System.Data.SqlClient

''' <summary>
''' The SQL Server stand-in (stubs/SqlServer) on a free port, with both databases installed by
''' cInstallDB, and the rows the tests configure.
''' </summary>
Public Class Db
    Inherits StandIn

    ''' <summary>
    ''' Installs both databases through cInstallDB using the Dati connection. A failed install
    ''' throws with the installer's message, so the test class constructor fails before any test
    ''' runs.
    ''' </summary>
    Public Sub New()
        Dim i As New ConfigurazioneDB.cInstallDB
        i.ConnectionString = Dati
        If Not i.InstallaDatabase() Then Throw New Exception(i.ExMessage)
    End Sub

    ''' <summary>
    ''' The Dati database is where SalvataggioTests reads samples from Blocchi and Misure. Alarms,
    ''' configuration and current values are read through Conf.
    ''' </summary>
    Public ReadOnly Property Dati() As String
        Get
            Return ConnStr("CEAMTF")
        End Get
    End Property
    Public ReadOnly Property Conf() As String
        Get
            Return ConnStr("CEAMTF_CONFIG")
        End Get
    End Property

    Public Overloads Function Esegui(ByVal Cnn As String, ByVal Sql As String, ParamArray Valori() As Object) As DataTable
        Using c As New SqlConnection(Cnn)
            c.Open()
            Dim cmd As New SqlCommand(Sql, c)
            For i As Integer = 0 To Valori.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, Valori(i))
            Next
            Dim t As New DataTable
            ' Load reads the whole result before Using closes the connection, so the returned
            ' table remains usable afterwards.
            t.Load(cmd.ExecuteReader)
            Return t
        End Using
    End Function

    ''' <summary>An input with one alarm in slot 0 and all other slots unused.</summary>
    Public Sub Ingresso(ByVal ID As String, ByVal Tipo As Integer, ByVal All As Integer, ByVal Sp As Single, ByVal Ritardo As Integer, ByVal Criticita As Integer, ByVal Attivita As Integer, Optional ByVal DataLogger As Boolean = False)
        ' The slot 5 columns are written with fixed zeros in the first list. Slots 1 to 4 are
        ' added by the loop.
        Dim col As String = "CC_ID, CC_Abilitato, CC_TipoIngresso, CC_DataLogger, CC_UM, CC_Decimali, CC_TempoCampionamento, CC_Ritardo5, CC_Criticita5, CC_Attivita51, CC_Uscita51, CC_Attivita52, CC_Uscita52"
        Dim val As String = "@p0, 1, @p1, @p2, '°C', 1, 60, 0, 0, 0, '', 0, ''"
        For i As Integer = 1 To 4
            col &= String.Format(", CC_Allarme{0}, CC_Sp{0}, CC_Ritardo{0}, CC_Criticita{0}, CC_Attivita{0}1, CC_Uscita{0}1, CC_Attivita{0}2, CC_Uscita{0}2", i)
            ' Only slot 1 takes @p3 to @p7 (alarm type, setpoint, delay, criticity, activity).
            ' Slots 2 to 4 get zeros and empty strings.
            val &= If(i = 1, ", @p3, @p4, @p5, @p6, @p7, '', 0, ''", ", 0, 0, 0, 0, 0, '', 0, ''")
        Next
        ' The argument order must match the placeholders: ID is @p0, Tipo @p1, DataLogger @p2,
        ' then All, Sp, Ritardo, Criticita and Attivita as @p3 to @p7.
        Esegui(Conf, "INSERT INTO ConfCanali (" & col & ") VALUES (" & val & ")", ID, Tipo, DataLogger, All, Sp, Ritardo, Criticita, Attivita)
        ' A second statement fills the remaining columns with zeros and empty strings, keyed on
        ' the row just inserted.
        Dim zero As String = "CC_AbilitaManutenzione=0, CC_AbilitaCalibrazione=0, CC_PrimaNotifica=0, CC_OgniNotifica=0, CC_MailManutenzione=0, CC_SmsManutenzione=0, CC_InManutenzione=0, CC_InCalibrazione=0, CC_MTBM=0"
        For Each c As String In {"Descrizione", "Dispositivo", "FullAddress", "Formula", "Sorgente", "Procedura", "Immagine", "Varie"}
            zero &= ", CC_" & c & "=''"
        Next
        ' Two webcam slots are filled, each with a rate of 1000 and empty device, address and
        ' credentials.
        For i As Integer = 1 To 2
            zero &= String.Format(", CC_WebCamStato{0}=0, CC_WebCamDevice{0}='', CC_WebCamRate{0}=1000, CC_WebCamImageUri{0}='', CC_WebCamCredenziali{0}=0, CC_WebCamUserName{0}='', CC_WebCamPassword{0}='', CC_WebCamDomain{0}=''", i)
        Next
        Esegui(Conf, "UPDATE ConfCanali SET " & zero & " WHERE CC_ID=@p0", ID)
    End Sub

    Public Sub Criticita(ByVal ID As Integer, ByVal Nota As Boolean, ByVal Invio As Integer, ByVal Accetta As Integer, ByVal TipoRipeti As Integer, ByVal MinRipeti As Integer)
        ' The arguments bind in order to @p0 to @p5. The name is always 'C'.
        Esegui(Conf, "INSERT INTO Criticita (CR_ID, CR_Nome, CR_RichiediNotaAcc, CR_Invio, CR_Accetta, CR_TipoRipeti, CR_MinRipeti) VALUES (@p0, 'C', @p1, @p2, @p3, @p4, @p5)", ID, Nota, Invio, Accetta, TipoRipeti, MinRipeti)
    End Sub
End Class
