Imports System.Data.SqlClient

''' <summary>
''' Base for collections loaded by SelectQuery and saved by StoredProcedure, one call per item. Each
''' method returns False and leaves the reason in ExMessage instead of throwing.
''' </summary>
<Serializable()> _
Public MustInherit Class cMyTableCollPlus(Of T1 As {IMyCollObj(Of T2), New}, T2 As IComparable)
    Inherits cMyTableColl(Of T1, T2)
    Implements IMyTableCollPlus(Of T1, T2)

#Region " Variabili Private della Collection "

    ' L'ultimo Messaggio di Errore
    Protected mExMessage As String
    ' la query SQL
    Private mSelectQuery As String
    ' la query di DELETE SQL
    Private mDeleteQuery As String
    ' la Stored Procedure di SALVA (per le INSERT)
    Private mStoredProcedure As String

#End Region

#Region " ==== Propriety di IMyTableCollPlus "

    ''' <summary>
    ''' Only the Catch blocks set this, so after a successful call it still holds the previous error
    ''' message.
    ''' </summary>
    Public ReadOnly Property ExMessage() As String Implements IMyTableCollPlus(Of T1, T2).ExMessage
        Get
            Return mExMessage
        End Get
    End Property

    ' la query SQL
    Public Property SelectQuery() As String
        Get
            Return mSelectQuery
        End Get
        Set(ByVal value As String)
            mSelectQuery = value
        End Set
    End Property

    ' la query di DELETE SQL
    Public Property DeleteQuery() As String
        Get
            Return mDeleteQuery
        End Get
        Set(ByVal value As String)
            mDeleteQuery = value
        End Set
    End Property

    ' la Stored Procedure di SALVA (per le INSERT)
    Public Property StoredProcedure() As String
        Get
            Return mStoredProcedure
        End Get
        Set(ByVal value As String)
            mStoredProcedure = value
        End Set
    End Property

#End Region

#Region " ==== Collection di Output "

    ' carica i dati sulla base della Select
    '   per implementazione non unica: memorizza in 
    '   una collection "normale", poi sarà compito di 
    '   una sub di livello successivo trasferire i dati 
    '   nella Collection Unica
    Public Overridable Function CaricaDati() As Boolean Implements IMyTableCollPlus(Of T1, T2).CaricaDati
        Dim bOK As Boolean = True
        Using oSqlConn As New SqlConnection(mConnStr)
            Try
                oSqlConn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                bOK = False
                ' The Using block still disposes the connection on this early return.
                Return bOK
            End Try
            Try
                ' creo DataSet e DataAdapter
                Dim dSet As New DataSet
                Dim daArt As New SqlDataAdapter(mSelectQuery, oSqlConn)
                ' carico il DataSet prendendo i dati dalla Select
                daArt.Fill(dSet, "MyColl")
                ' svuoto la collection (ottimizzazione di routine B/O)
                mTipi.Clear()
                ' ora va spostato l'insieme di records  nella Collection 
                '   il DataSet
                Dim xRow As DataRow
                For Each xRow In dSet.Tables("MyColl").Rows
                    ' The New constraint on T1 lets each row get a fresh item here.
                    Dim objTemp As New T1
                    ' carico i campi con PK (serve anche ereditare per utilizzare 
                    ' l'item di tipo diverso!!!
                    RiempiCampi(objTemp, xRow)
                    ' inserisce nella collection l'oggetto appena creato
                    Me.Inserisci(objTemp)
                Next
                ' richiama routine PROTECTED per il caricamento dei gruppi, 
                ' da implementare come routine di ESTENSIONE in caso di necessità:
                ' SE necessario, si RIPORTA nella classe succ il codice di questa sub,
                ' COMPLETANDOLO con la parte dei gruppi...
                CaricaGruppi(oSqlConn)
                ' esce con esito positivo ritornando TRUE
            Catch ex As Exception
                mExMessage = ex.Message
                bOK = False
            End Try
        End Using
        Return bOK
    End Function

    ' salva i dati nel DataBase (Insert e/o Update);
    '   l'implementazione in TRANSAZIONE (separazione in classe 
    '   successiva) include la DELETE precedente 
    '   (se specificata apposita Query SQL)
    Public Overridable Function SalvaDati() As Boolean Implements IMyTableCollPlus(Of T1, T2).SalvaDati
        Dim bOK As Boolean = True
        ' Creo il Command SQL (solo chiamata SP ed eventuale DELETE)
        Dim Comm As SqlCommand
        ' apro la connessione e la transazione (immediatamente)
        Dim c As New SqlConnection(mConnStr)
        Try
            Try
                c.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                bOK = False
                Return bOK
            End Try
            Dim t As SqlTransaction
            ' The transaction starts before the delete, so the delete and every procedure call
            ' commit or roll back together. Each command must be given this transaction, because
            ' SqlClient rejects commands on a connection with a pending local transaction
            ' otherwise.
            t = c.BeginTransaction()
            ' avvio transazione 
            Try
                ' eseguo eventuale comando di DELETE
                Dim s As String = Me.DeleteQuery
                ' In VB a Nothing string compares equal to "", so an unset DeleteQuery also skips
                ' the delete.
                If s <> "" Then
                    Comm = New SqlCommand(s, c)
                    Comm.Transaction = t
                    Comm.ExecuteNonQuery()
                End If
                ' ciclo di richiamo della SP
                For Each objTemp As T1 In mTipi.Values
                    '  creo il comando che richiamerà la SP
                    Comm = New SqlCommand(mStoredProcedure, c)
                    ' assegno il link alla transazione attuale
                    Comm.Transaction = t
                    ' comunico il tipo di comando
                    Comm.CommandType = CommandType.StoredProcedure
                    ' ne compilo i parametri
                    CompilaParametri(objTemp, Comm)
                    ' lo eseguo, senza recuperare nulla
                    Comm.ExecuteNonQuery()
                    ' ... e richiamo routine PROTECTED per i dati dei gruppi
                    SalvaGruppi(objTemp, t, c)
                Next
                ' se ha completato senza errori, esegue il commit ed esce
                t.Commit()
            Catch ex As Exception
                mExMessage = ex.Message
                bOK = False
                ' This undoes the delete and any rows already saved, so a failure on one item
                ' leaves the table as it was.
                t.Rollback()
                Exit Try
            End Try
        Finally
            If Not c Is Nothing Then c.Dispose()
        End Try
        Return bOK
    End Function

#End Region

#Region " ==== Metodi Protetti da overridare in eventuale implementazione di Gruppi "

    ' Parte del salvataggio relativa a dati di Gruppi 
    '   (default = non fare nulla)
    Protected Overridable Sub SalvaGruppi(ByVal p As T1, ByVal sqlTran As SqlTransaction, ByVal cnn As SqlConnection) Implements IMyTableCollPlus(Of T1, T2).SalvaGruppi

    End Sub

    ' Parte del caricamento 
    '   (default = non fare nulla)
    Protected Overridable Sub CaricaGruppi(ByVal cnn As SqlConnection) Implements IMyTableCollPlus(Of T1, T2).CaricaGruppi

    End Sub

    ' compila i parametri della Stored Procedure di SALVA con i campi dell'item
    Protected MustOverride Sub CompilaParametri(ByVal p As T1, ByVal Comm As SqlCommand)

    ' riempie i campi dell'item con quelli della riga letta dalla Select
    Protected MustOverride Sub RiempiCampi(ByVal p As T1, ByVal myRow As DataRow)

#End Region

End Class
