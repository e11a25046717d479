' Keeps the list of user groups and the global AbilitaGruppi switch, both loaded from and saved to
' the database. The switch is stored through cGen as a general property with the text "Si" or
' "No". It is always read or written before the Gruppi table itself, and a failure there sets
' ExMessage and stops the table step. RiempiCampi and CompilaParametri map a group to the GR_
' columns and to the INSERT_GRUPPI parameters, and lookups by ID scan the name-keyed list.
Imports ClassiBase
Imports System.Data.SqlClient
Imports ClassiGen

Public Class cListaGruppi : Inherits cMyTableCollPlus(Of cGruppo, String)
    Private mAbilitaGruppi As Boolean

    Public Property AbilitaGruppi() As Boolean
        Get
            Return mAbilitaGruppi
        End Get

        Set(ByVal value As Boolean)
            mAbilitaGruppi = value
        End Set
    End Property

    ''' <summary>
    ''' Scans every group in turn and returns the name of the first one with that ID, or an empty
    ''' string when none matches.
    ''' </summary>
    Public Function GruppoFromID(ByVal MyId As Short) As String
        Dim MyRet As String = ""

        For Each MyItem As cGruppo In Me.Tipi.Values
            If MyItem.ID = MyId Then
                MyRet = MyItem.Nome
                Exit For
            End If
        Next
        Return MyRet
    End Function

    Public Function GruppoObjFromID(ByVal MyId As Short) As cGruppo
        Dim MyObj As cGruppo = Nothing
        ' Any exception raised by the lookup is swallowed, and the method returns Nothing.
        Try
            Dim s As String = GruppoFromID(MyId)
            MyObj = Me.mTipi.Item(s)
        Catch ex As Exception
            MyObj = Nothing
        End Try
        Return MyObj
    End Function

    Public Overrides Function CaricaDati() As Boolean
        Dim MyQueryGen As String = ""
        Dim MyRet As Boolean = True
        Dim MyGen As New cGen
        MyGen.ConnectionString = ConnectionString
        If MyGen.LeggiProprieta("AbilitaGruppi", MyQueryGen) < 0 Then
            mExMessage = MyGen.ExMessage
            MyRet = False
        Else
            ' Only the exact text "Si" enables groups; any other stored value, including a
            ' different case, disables them.
            If MyQueryGen = "Si" Then
                mAbilitaGruppi = True
            Else
                mAbilitaGruppi = False
            End If
            SelectQuery = "SELECT * FROM Gruppi order by GR_Nome"
            MyRet = MyBase.CaricaDati()
        End If
        Return MyRet
    End Function


    Public Overrides Function SalvaDati() As Boolean
        Dim MyRet As Boolean = True
        Dim MyGen As New cGen
        MyGen.ConnectionString = ConnectionString
        Dim MyTestoAbilita As String
        If mAbilitaGruppi Then
            MyTestoAbilita = "Si"
        Else
            MyTestoAbilita = "No"
        End If
        If Not MyGen.ScriviProprieta("AbilitaGruppi", MyTestoAbilita) Then
            mExMessage = MyGen.ExMessage
            MyRet = False
        Else
            ' These are given to the base save only after the switch has been written
            ' successfully: a delete of every Gruppi row and the INSERT_GRUPPI procedure.
            DeleteQuery = "delete from Gruppi"
            StoredProcedure = "INSERT_GRUPPI"
            MyRet = MyBase.SalvaDati()
        End If
        Return MyRet
    End Function

    Protected Overrides Sub CompilaParametri(ByVal p As GestioneUtenti.cGruppo, ByVal Comm As System.Data.SqlClient.SqlCommand)
        ' Carico i dati del record corrente
        Dim Param As SqlParameter
        Param = Comm.Parameters.Add("@ID", SqlDbType.SmallInt)
        Param.Value = p.ID
        Param = Comm.Parameters.Add("@Nome", SqlDbType.VarChar, 100)
        Param.Value = p.Nome
        Param = Comm.Parameters.Add("@Attivo", SqlDbType.Bit)
        Param.Value = p.Attivo
    End Sub


    Protected Overrides Sub RiempiCampi(ByVal p As GestioneUtenti.cGruppo, ByVal myRow As System.Data.DataRow)
        With p
            .ID = CShort(myRow("GR_ID"))
            ' Names are trimmed here, which matters because Key is the name and lookups go through
            ' it.
            .Nome = myRow("GR_Nome").ToString.Trim
            .Attivo = CBool(myRow("GR_Attivo"))
        End With
    End Sub

    Protected Overrides Sub CaricaGruppi(ByVal cnn As SqlClient.SqlConnection)
        ' Guarantees the two base groups. An empty list gets VisAdmin with ID 1; the count is then
        ' 1, so Everyone with ID 2 follows. A list with one group gets only Everyone, and two or
        ' more are left alone.
        If Tipi.Count = 0 Then
            ' aggiungo un gruppo base VisAdmin
            Dim p As New cGruppo
            With p
                .ID = 1
                .Nome = "VisAdmin"
                .Attivo = True
            End With
            Me.Inserisci(p)
        End If
        If Tipi.Count = 1 Then
            ' aggiungo un gruppo base Everyone
            Dim p As New cGruppo
            With p
                .ID = 2
                .Nome = "Everyone"
                .Attivo = True
            End With
            Me.Inserisci(p)
        End If
    End Sub


End Class
