' Holds the user list together with the login settings (user switch, logout time, custom view,
' minimum password length, password criterion). The settings are loaded from and saved to named
' properties through cGen, while the users themselves go through the base collection. CaricaDati
' reads the settings first and only then lets the base load rows: RiempiCampi fills each user with
' a decrypted password, and CaricaGruppi supplies the group column. SalvaDati writes the settings
' back and then sets the delete query and stored procedures the base save uses, with
' CompilaParametri encrypting each password. ModificaPassword updates a single user on its own,
' and AbilitaManutenzione must be set before CaricaDati because the level rule it drives is
' applied while rows are read.
Imports System.Data.SqlClient
Imports ClassiBase
Imports ClassiGen
Public Class cListaUtenti
	Inherits cMyTableCollGroup(Of cUtente, String)  'Classe di gestione della tabella degli utenti
    Private mAbilitaUtenti As Boolean
    Private mAbilitaVisPers As Boolean
    Private mTempoLogout As Integer
    ''' <summary>
    ''' Kept between 1 and 20 by CaricaDati; any other stored value falls back to 1.
    ''' </summary>
    Private mMinLenPass As Integer = 1
    Private mCritPass As Boolean = False
    ''' <summary>
    ''' Neither read from nor written to storage here; it only changes how RiempiCampi maps levels
    ''' above administrator.
    ''' </summary>
    Private mAbilitaManutenzione As Boolean = False

    Public Property AbilitaUtenti() As Boolean
        Get
            Return mAbilitaUtenti
        End Get
        Set(value As Boolean)
            mAbilitaUtenti = value
        End Set
    End Property
    Public Property AbilitaVisualizzazionePersonalizzata() As Boolean
        Get
            Return mAbilitaVisPers
        End Get
        Set(value As Boolean)
            mAbilitaVisPers = value
        End Set
    End Property
    Public Property TempoLogout() As Integer
        Get
            Return mTempoLogout
        End Get
        Set(value As Integer)
            mTempoLogout = value
        End Set
    End Property
    Public Property MinLenPass() As Integer
        Get
            Return mMinLenPass
        End Get
        Set(value As Integer)
            mMinLenPass = value
        End Set
    End Property
    Public Property CritPass() As Boolean
        Get
            Return mCritPass
        End Get
        Set(value As Boolean)
            mCritPass = value
        End Set
    End Property
    Public Property AbilitaManutenzione() As Boolean
        Get
            Return mAbilitaManutenzione
        End Get
        Set(value As Boolean)
            mAbilitaManutenzione = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True only if the password has at least 7 characters, shares no three-character run
    ''' with the user name (case ignored), and mixes at least three of lowercase, uppercase, digits
    ''' and other characters. The length of 7 is fixed here and does not follow MinLenPass. Example:
    ''' name "Marco", password "Lux2024x": none of "mar", "arc", "rco" occurs, and the password
    ''' holds lowercase, uppercase and digits, three kinds, so the result is True.
    ''' </summary>
    Public Shared Function SoddisfaCriterio(iPass As String, iNome As String) As Boolean
        Dim MaiuscoleIn, MinuscoleIn, NumeriIn, AltriIn, SoddisfaIn As Boolean
        Dim NumCriteri As Integer
        Dim i As Integer

        SoddisfaIn = True
        MaiuscoleIn = False
        MinuscoleIn = False
        NumeriIn = False
        AltriIn = False

        If iPass.Length < 7 Then
            SoddisfaIn = False
        Else
            ' With a name of three or more characters every window of three is tried, so "Marco"
            ' gives i from 0 to 2. Shorter names are searched whole, and an empty name is
            ' contained in any password, so it always fails.
            If iNome.Length > 2 Then
                For i = 0 To iNome.Length - 3
                    ' A match jumps past the character scan straight to the result, which is
                    ' already False.
                    If iPass.ToLower.Contains(iNome.ToLower.Substring(i, 3)) Then
                        SoddisfaIn = False
                        GoTo Fine
                    End If
                Next
            Else
                If iPass.ToLower.Contains(iNome.ToLower) Then
                    SoddisfaIn = False
                    GoTo Fine
                End If
            End If
            For i = 0 To iPass.Length - 1
                ' A letter that is not lowercase counts as uppercase; anything that is neither
                ' letter nor digit, spaces included, counts as other.
                If Char.IsLetter(iPass.Chars(i)) Then
                    If Char.IsLower(iPass.Chars(i)) Then
                        MinuscoleIn = True
                    Else
                        MaiuscoleIn = True
                    End If
                Else
                    If Char.IsDigit(iPass.Chars(i)) Then
                        NumeriIn = True
                    Else
                        AltriIn = True
                    End If
                End If
            Next
            NumCriteri = 0
            If MinuscoleIn Then NumCriteri = NumCriteri + 1
            If MaiuscoleIn Then NumCriteri = NumCriteri + 1
            If NumeriIn Then NumCriteri = NumCriteri + 1
            If AltriIn Then NumCriteri = NumCriteri + 1

            ' Three or four kinds are needed, so "abc12345" has only two and fails despite its
            ' length.
            If NumCriteri > 2 Then
                SoddisfaIn = True
            Else
                SoddisfaIn = False
            End If
        End If
Fine:
        SoddisfaCriterio = SoddisfaIn
    End Function
    Public Overrides Function CaricaDati() As Boolean
        Dim Gen As cGen
        Dim TempStr As String = ""

        ' Each of the first three reads returns False with cGen's message on a negative result,
        ' before any user is loaded.
        CaricaDati = True
        Gen = New cGen
        Gen.ConnectionString = mConnStr
        If Gen.LeggiProprieta("AbilitaUtenti", TempStr) < 0 Then
            mExMessage = Gen.ExMessage
            CaricaDati = False
            Exit Function
        End If
        ' Only the exact text "Si" enables the setting; "si", "No" or an empty value all give
        ' False.
        If TempStr = "Si" Then
            mAbilitaUtenti = True
        Else
            mAbilitaUtenti = False
        End If
        If Gen.LeggiProprieta("TempoLogout", TempStr) < 0 Then
            mExMessage = Gen.ExMessage
            CaricaDati = False
            Exit Function
        End If
        ' A non-numeric value, empty included, gives 0.
        If IsNumeric(TempStr) Then
            mTempoLogout = CInt(TempStr)
        Else
            mTempoLogout = 0
        End If
        If Gen.LeggiProprieta("AbilitaVisPers", TempStr) < 0 Then
            mExMessage = Gen.ExMessage
            CaricaDati = False
            Exit Function
        End If
        If TempStr = "Si" Then
            mAbilitaVisPers = True
        Else
            mAbilitaVisPers = False
        End If
        If Gen.LeggiProprieta("MinLenPass", TempStr) < 0 Then
            mExMessage = Gen.ExMessage
            ' Return Nothing in a Boolean function yields False, so a failed read here also ends
            ' the load with False, though mExMessage is the only thing set.
            Return Nothing
        End If
        If IsNumeric(TempStr) Then
            mMinLenPass = CInt(TempStr)
            ' Example: a stored "25" or "0" becomes 1, while "8" stays 8.
            If mMinLenPass < 1 Or mMinLenPass > 20 Then
                mMinLenPass = 1
            End If
        Else
            mMinLenPass = 1
        End If
        TempStr = ""
        If Gen.LeggiProprieta("CritPass", TempStr) < 0 Then
            mExMessage = Gen.ExMessage
            Return Nothing
        End If
        If TempStr = "Si" Then
            mCritPass = True
        Else
            mCritPass = False
        End If

        ' US_ID>0 keeps rows with zero or negative IDs out of the list, and SalvaDati's delete
        ' uses the same filter, so such rows are neither loaded nor deleted; users come sorted by
        ' name.
        SelectQuery = "SELECT * FROM Utenti where US_ID>0 order by US_Nome"
        ' The base result becomes this function's result, which the master reset below checks.
        CaricaDati = MyBase.CaricaDati
        ' Master reset: when the users table is read and holds no users, an administrator is added
        ' in memory so someone can still log in. A failed read adds none.
        If CaricaDati AndAlso Tipi.Count = 0 Then
            'Master reset: creo virtualmente un utente Administrator
            Dim NuovoUtente As New cUtente
            With NuovoUtente
                .Attivo = True
                .Abilitato = True
                .Nome = "Administrator"
                .ID = 1
                .Password = "a"
                .Livello = cUtente.LIVELLO_UTENTE.LU_AMMINISTRATORE
                .IntervalloScadenza = 0
                .TempoScadenza = Now
                .ModificaPrima = False
                .Modificato = True
            End With
            Inserisci(NuovoUtente)
        End If
    End Function

    Protected Overrides Sub CaricaGruppi(cnn As SqlClient.SqlConnection)
        ' The group column name is set before delegating, so the base load reads group codes from
        ' UG_Gruppo.
        CampoGruppo = "UG_Gruppo"
        MyBase.CaricaGruppi(cnn)
    End Sub
    Protected Overrides Sub SalvaGruppi(p As cUtente, sqlTran As Data.SqlClient.SqlTransaction, cnn As Data.SqlClient.SqlConnection)
        MyBase.SalvaGruppi(p, sqlTran, cnn)
    End Sub

    Public Overrides Function SalvaDati() As Boolean
        Dim MyGen As cGen
        Dim Val As String

        SalvaDati = True
        MyGen = New cGen
        MyGen.ConnectionString = ConnectionString
        ' Booleans are stored as "Si" or "No", the same texts CaricaDati tests, and numbers as
        ' their ToString text. Writing stops at the first failure, leaving the earlier properties
        ' already written and the users unsaved.
        If mAbilitaUtenti Then
            Val = "Si"
        Else
            Val = "No"
        End If
        If Not MyGen.ScriviProprieta("AbilitaUtenti", Val) Then
            mExMessage = MyGen.ExMessage
            SalvaDati = False
            Exit Function
        End If
        Val = mTempoLogout.ToString
        If Not MyGen.ScriviProprieta("TempoLogout", Val) Then
            mExMessage = MyGen.ExMessage
            SalvaDati = False
            Exit Function
        End If
        If mAbilitaVisPers Then
            Val = "Si"
        Else
            Val = "No"
        End If
        If Not MyGen.ScriviProprieta("AbilitaVisPers", Val) Then
            mExMessage = MyGen.ExMessage
            SalvaDati = False
            Exit Function
        End If
        Val = mMinLenPass.ToString
        If Not MyGen.ScriviProprieta("MinLenPass", Val) Then
            mExMessage = MyGen.ExMessage
            SalvaDati = False
            Exit Function
        End If
        If mCritPass Then
            Val = "Si"
        Else
            Val = "No"
        End If
        If Not MyGen.ScriviProprieta("CritPass", Val) Then
            mExMessage = MyGen.ExMessage
            SalvaDati = False
            Exit Function
        End If
        ' These settings drive the base save: the delete query targets users with positive IDs,
        ' INSERT_UTENTI receives the parameters from CompilaParametri, Parametro and TipoParametro
        ' name the key parameter as an integer, and INSERT_UTENTIGRUPPI stores the groups.
        DeleteQuery = "delete from Utenti where US_ID>0"
        StoredProcedure = "INSERT_UTENTI"
        Parametro = "@Utente"
        TipoParametro = TIPO_PARAMETRO.TP_INTEGER
        StoredProcedureGruppi = "INSERT_UTENTIGRUPPI"
        SalvaDati = MyBase.SalvaDati()
    End Function
	''' <summary>
	''' Updates one user's password and expiry time through UPDATE_UTENTE, identified by name, on
	''' its own connection and without touching the rest of the list. The password is encrypted with
	''' the same cCrypto key that CompilaParametri and RiempiCampi use, so a later load decrypts it.
	''' Returns False with the message in mExMessage if opening or executing fails, and the Using
	''' block closes the connection on every exit.
	''' </summary>
	Public Function ModificaPassword(MyUt As cUtente) As Boolean
		Dim Comm As SqlCommand
        Dim Crypto As cCrypto = New cCrypto("<CHIAVE_CRITTOGRAFIA>")
        Dim sParam As SqlParameter
        Dim CriptPass As String

        ModificaPassword = True
        Using cnn As SqlConnection = New SqlConnection(ConnectionString)
            Try
                cnn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
				ModificaPassword = False
				' Restores the default mouse cursor on failure.
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
				Exit Function
			End Try
            Try
                Comm = New SqlCommand("UPDATE_UTENTE", cnn)
                Comm.CommandType = CommandType.StoredProcedure
                sParam = Comm.Parameters().Add("@Nome", SqlDbType.VarChar, 100)
                sParam.Value = MyUt.Nome
                CriptPass = Crypto.EncryptData(MyUt.Password)
                sParam = Comm.Parameters().Add("@Password", SqlDbType.VarChar, 100)
                sParam.Value = CriptPass
                ' Comparing a Date with Nothing tests for its default value, so an unset expiry is
                ' sent as an empty string.
                If MyUt.TempoScadenza = Nothing Then
                    CriptPass = ""
                Else
                    ' The custom format writes year, day and month in that order. Because ":" in a
                    ' .NET format is the culture time separator, the Replace turns any "."
                    ' separator back into ":".
                    CriptPass = MyUt.TempoScadenza.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
                End If
                sParam = Comm.Parameters().Add("@Tempo", SqlDbType.VarChar, 20)
                sParam.Value = CriptPass
                Comm.ExecuteNonQuery()
            Catch ex As Exception
                mExMessage = ex.Message
                ModificaPassword = False
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Exit Function
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Fills the INSERT_UTENTI parameters for one user; names and SQL types must match the
    ''' procedure, with ID as SmallInt for its Short and level as TinyInt. Unlike ModificaPassword,
    ''' this always formats the expiry, even when it was never set.
    ''' </summary>
    Protected Overrides Sub CompilaParametri(p As cUtente, Comm As SqlCommand)
        Dim sParam As SqlParameter
        Dim Crypto As cCrypto = New cCrypto("<CHIAVE_CRITTOGRAFIA>")
        Dim CriptPass As String

        sParam = Comm.Parameters.Add("@ID", SqlDbType.SmallInt)
        sParam.Value = p.ID
        sParam = Comm.Parameters.Add("@Nome", SqlDbType.VarChar, 100)
        sParam.Value = p.Nome
        sParam = Comm.Parameters.Add("@Livello", SqlDbType.TinyInt)
        sParam.Value = p.Livello
        CriptPass = Crypto.EncryptData(p.Password)
        sParam = Comm.Parameters.Add("@Password", SqlDbType.VarChar, 100)
        sParam.Value = CriptPass
        sParam = Comm.Parameters.Add("@ModificaPrima", SqlDbType.Bit)
        sParam.Value = p.ModificaPrima
        sParam = Comm.Parameters.Add("@IntervalloScadenza", SqlDbType.Int)
        sParam.Value = p.IntervalloScadenza
        CriptPass = p.TempoScadenza.ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
        sParam = Comm.Parameters.Add("@TempoScadenza", SqlDbType.VarChar, 20)
        sParam.Value = CriptPass
        sParam = Comm.Parameters.Add("@Abilitato", SqlDbType.Bit)
        sParam.Value = p.Abilitato
		sParam = Comm.Parameters.Add("@Modificato", SqlDbType.Bit)
		sParam.Value = p.Modificato
		sParam = Comm.Parameters.Add("@Attivo", SqlDbType.Bit)
        sParam.Value = p.Attivo
    End Sub
	''' <summary>
	''' Builds one user from a Utenti row: name and password are trimmed, then the password is
	''' decrypted with the same key used when saving.
	''' </summary>
	Protected Overrides Sub RiempiCampi(p As cUtente, myRow As DataRow)
		Dim Crypto As cCrypto = New cCrypto("<CHIAVE_CRITTOGRAFIA>")

		With p
			.Abilitato = CBool(myRow.Item("US_Abilitato"))
			.ID = CShort(myRow.Item("US_ID"))
            .Nome = Trim(CStr(myRow.Item("US_Nome")))
            .Password = Trim(CStr(myRow.Item("US_Password")))
            .Password = Crypto.DecryptData(.Password)
			.Livello = CType(CInt(myRow.Item("US_Livello")), cUtente.LIVELLO_UTENTE)
            ' Without maintenance enabled, levels above administrator (4 to 6) are loaded as
            ' operator, so a stored 5 becomes LU_OPERATORE. Because this runs per row at load
            ' time, changing AbilitaManutenzione later does not remap users already loaded.
            If Not mAbilitaManutenzione AndAlso .Livello > cUtente.LIVELLO_UTENTE.LU_AMMINISTRATORE Then
                .Livello = cUtente.LIVELLO_UTENTE.LU_OPERATORE
            End If
            .IntervalloScadenza = CInt(myRow.Item("US_IntervalloScadenza"))
            ' A null expiry leaves TempoScadenza at the value the object already had.
            If Not IsDBNull(myRow.Item("US_TempoScadenza")) Then
                .TempoScadenza = CDate(myRow.Item("US_TempoScadenza"))
            End If
            .ModificaPrima = CBool(myRow.Item("US_ModificaPrima"))
			.Modificato = CBool(myRow.Item("US_Modificato"))
			.Attivo = CBool(myRow.Item("US_Attivo"))
		End With
	End Sub

    ''' <summary>
    ''' The numeric ID is concatenated into the SQL, and QueryGruppi uses the same user key to
    ''' filter UtentiGruppi for loading.
    ''' </summary>
    Protected Overrides Function DeleteQueryGruppi(p As cUtente) As String
        DeleteQueryGruppi = "delete from UtentiGruppi where UG_Utente = " & CStr(p.ID)
    End Function
    Protected Overrides Function QueryGruppi(p As cUtente) As String
        QueryGruppi = "SELECT * FROM UtentiGruppi where UG_Utente=" & CStr(p.ID)
    End Function
    ''' <summary>
    ''' Both return the user ID, one as a Short and one as text.
    ''' </summary>
    Protected Overrides Function ValoreParametroInt(p As cUtente) As Short
        ValoreParametroInt = p.ID
    End Function
    Protected Overrides Function ValoreParametroStr(p As cUtente) As String
        ValoreParametroStr = p.ID.ToString
    End Function
End Class
