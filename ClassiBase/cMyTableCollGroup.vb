' Adds group membership to a database-backed collection. CaricaGruppi reads each loaded item's
' group codes with one query per item. SalvaGruppi rewrites them inside the caller's transaction
' by deleting the old rows and calling a stored procedure once per group. Subclasses supply the
' read and delete queries. TipoParametro chooses whether the item's key is passed as a number or
' as text.
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.Sql
Imports System.Data.SqlClient

Imports System.Windows.Forms


<Serializable()> _
Partial Public MustInherit Class cMyTableCollGroup(Of T1 As {New, IMyCollObjGroup(Of T2)}, T2 As IComparable)
    Inherits cMyTableCollPlus(Of T1, T2)
    Implements IMyTableCollGroup(Of T1, T2)

    Public Enum TIPO_PARAMETRO
        TP_INTEGER
        TP_STRING
    End Enum

    Private mStoredProcedureGruppi As String
    Private mParametro As String
    Private mCampoGruppo As String
    ''' <summary>
    ''' Chooses in SalvaGruppi whether Parametro is sent as SmallInt or as VarChar(20).
    ''' </summary>
    Private mTipoParametro As IMyTableCollGroup(Of T1, T2).TIPO_PARAMETRO

    Public Overridable Property CampoGruppo() As String Implements IMyTableCollGroup(Of T1, T2).CampoGruppo
        Get
            CampoGruppo = mCampoGruppo
        End Get
        Set(ByVal Value As String)
            mCampoGruppo = Value
        End Set
    End Property

    Public Overridable Property StoredProcedureGruppi() As String Implements IMyTableCollGroup(Of T1, T2).StoredProcedureGruppi
        Get
            StoredProcedureGruppi = mStoredProcedureGruppi
        End Get
        Set(ByVal Value As String)
            mStoredProcedureGruppi = Value
        End Set
    End Property

    Public Overridable Property Parametro() As String Implements IMyTableCollGroup(Of T1, T2).Parametro
        Get
            Parametro = mParametro
        End Get
        Set(ByVal Value As String)
            mParametro = Value
        End Set
    End Property

    Public Overridable Property TipoParametro() As IMyTableCollGroup(Of T1, T2).TIPO_PARAMETRO Implements IMyTableCollGroup(Of T1, T2).TipoParametro
        Get
            TipoParametro = mTipoParametro
        End Get
        Set(ByVal Value As IMyTableCollGroup(Of T1, T2).TIPO_PARAMETRO)
            mTipoParametro = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs one query per item on cnn and replaces the item's groups with the CampoGruppo values of
    ''' the result, using the text as key and the Short as value. An item with no group rows gets
    ''' group "1", which Appartiene treats as matching every filter.
    ''' </summary>
    Protected Overrides Sub CaricaGruppi(ByVal cnn As SqlConnection)
        Dim data As DataSet
        Dim Da As SqlDataAdapter
        Dim p As T1
        Dim rw As DataRow

        For Each p In mTipi.Values
            data = New DataSet
            Da = New SqlDataAdapter(QueryGruppi(p), cnn)
            Da.Fill(data, "MyGruppi")
            p.Gruppi.Clear()
            For Each rw In data.Tables("MyGruppi").Rows
                p.Gruppi.Add(rw.Item(CampoGruppo).ToString, CType(rw.Item(mCampoGruppo), Short))
            Next

            If p.Gruppi.Count = 0 Then p.Gruppi.Add("1", 1)
        Next
    End Sub

    ''' <summary>
    ''' Deletes p's stored groups, then inserts each group in p.Gruppi through the stored procedure,
    ''' with every command enlisted in sqlTran. Each group key must convert to an Integer and is
    ''' sent as a SmallInt parameter.
    ''' </summary>
    Protected Overrides Sub SalvaGruppi(ByVal p As T1, ByVal sqlTran As SqlTransaction, ByVal cnn As SqlConnection)
        Dim sqlComm As SqlCommand
        Dim sqlPar As SqlParameter
        Dim sQuery As String

        sQuery = DeleteQueryGruppi(p)
        sqlComm = New SqlCommand(sQuery, cnn)
        sqlComm.Transaction = sqlTran
        sqlComm.ExecuteNonQuery()

        'inserimento gruppi
        For Each nGruppo As String In p.Gruppi.Keys
            ' A fresh command per group, since each one carries its own parameters.
            sqlComm = New SqlCommand(mStoredProcedureGruppi, cnn)
            sqlComm.Transaction = sqlTran
            sqlComm.CommandType = CommandType.StoredProcedure

            If mTipoParametro = IMyTableCollGroup(Of T1, T2).TIPO_PARAMETRO.TP_INTEGER Then
                sqlPar = sqlComm.Parameters.Add(mParametro, SqlDbType.SmallInt)
                sqlPar.Value = ValoreParametroInt(p)
            Else
                sqlPar = sqlComm.Parameters.Add(mParametro, SqlDbType.VarChar, 20)
                sqlPar.Value = ValoreParametroStr(p)
            End If

            sqlPar = sqlComm.Parameters.Add("@Gruppo", SqlDbType.SmallInt)
            ' A key that is not numeric text makes this conversion throw.
            sqlPar.Value = CType(nGruppo, Integer)
            sqlComm.ExecuteNonQuery()
        Next
    End Sub

    ' Query that reads the group rows of p, for CaricaGruppi.
    Protected Overridable Function QueryGruppi(ByVal p As T1) As String
        ' The base supplies no query, so any subclass whose CaricaGruppi runs must override this.
        Throw New NotSupportedException("QueryGruppi")
    End Function

    ' Query that deletes the group rows of p, for SalvaGruppi.
    Protected Overridable Function DeleteQueryGruppi(ByVal p As T1) As String
        ' The base supplies no query, so any subclass whose SalvaGruppi runs must override this.
        Throw New NotSupportedException("DeleteQueryGruppi")
    End Function

    ' Value of Parametro for p when TipoParametro is TP_INTEGER: its key as a number.
    Protected Overridable Function ValoreParametroInt(ByVal p As T1) As Short
        ' A key outside the Short range, such as 40000, throws an OverflowException here.
        Return CShort(CObj(p.Key))
    End Function

    ' Value of Parametro for p when TipoParametro is TP_STRING: its key as text.
    Protected Overridable Function ValoreParametroStr(ByVal p As T1) As String
        Return p.Key.ToString
    End Function

    Protected Overrides Sub CompilaParametri(ByVal p As T1, ByVal Comm As SqlClient.SqlCommand)

    End Sub

    Protected Overrides Sub RiempiCampi(ByVal p As T1, ByVal myRow As System.Data.DataRow)

    End Sub
End Class
