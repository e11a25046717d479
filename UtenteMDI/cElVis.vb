' Persists window layouts (size, position, state and focus flag per window identifier) in the
' ConfInterfaccia table. cElVis holds one window's values and exposes its ID as the collection
' key. cVis keeps these entries in its inherited collection. CaricaDati replaces that collection
' with the rows of one user, and SalvaDati writes the collection back by deleting that user's rows
' and reinserting every entry in a single transaction. AbilitaVisPers picks the user: with it on,
' Utente must be set and have a numeric ID, and with it off, both methods read and write the rows
' stored under user 1.
Imports System.Drawing
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlClient
Imports System.Math
Imports ClassiBase
Imports Utility

''' <summary>
''' One window's saved geometry; all fields are value types or String, so the shallow Clone gives a
''' copy whose fields can change without affecting the original.
''' </summary>
Public Class cElVis
    Implements ClassiBase.IMyCollObj(Of String)
    '
    Private mID As String
    Private mWidth As Integer
    Private mHeight As Integer
    Private mTop As Integer
    Private mLeft As Integer
    Private mWindowState As System.Windows.Forms.FormWindowState
    Private mFocused As Boolean
    '
#Region "Proprietà"
    Public Property ID() As String
        Get
            ID = mID
        End Get
        Set(ByVal Value As String)
            mID = Value
        End Set
    End Property
    Public Property Width() As Integer
        Get
            Width = mWidth
        End Get
        Set(ByVal Value As Integer)
            mWidth = Value
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Height = mHeight
        End Get
        Set(ByVal Value As Integer)
            mHeight = Value
        End Set
    End Property
    Public Property Top() As Integer
        Get
            Top = mTop
        End Get
        Set(ByVal Value As Integer)
            mTop = Value
        End Set
    End Property
    Public Property Left() As Integer
        Get
            Left = mLeft
        End Get
        Set(ByVal Value As Integer)
            mLeft = Value
        End Set
    End Property
    Public Property WindowState() As System.Windows.Forms.FormWindowState
        Get
            WindowState = mWindowState
        End Get
        Set(ByVal Value As System.Windows.Forms.FormWindowState)
            mWindowState = Value
        End Set
    End Property
    Public Property Focused() As Boolean
        Get
            Focused = mFocused
        End Get
        Set(ByVal Value As Boolean)
            mFocused = Value
        End Set
    End Property
#End Region
    '
#Region "Implementazione IMyCollObj"
    ''' <summary>
    ''' The collection key is the ID itself, so two entries with the same ID compete for one key.
    ''' </summary>
    Public ReadOnly Property [Key]() As String Implements ClassiBase.IMyCollObj(Of String).Key
        Get
            Return mID
        End Get
    End Property
    '
    Private Function CloneObj() As Object Implements ICloneable.Clone
        'performs a shallow copy
        Return Clone()
    End Function

    ' this version returns the right object type
    Public Function Clone() As cElVis
        ' performs a shallow copy
        Return DirectCast(Me.MemberwiseClone(), cElVis)
    End Function
#End Region
End Class
'
Public Class cVis
    Inherits ClassiBase.cMyTableColl(Of cElVis, String)
    '
    Private mExMessage As String
    Private mUtente As GestioneUtenti.cUtente
    Private mAbilitaVisPers As Boolean
    '
#Region "Proprietà"
    Public ReadOnly Property ExMessage() As String
        Get
            ExMessage = mExMessage
        End Get
    End Property
    Public Property Utente() As GestioneUtenti.cUtente
        Get
            Utente = mUtente
        End Get
        Set(ByVal Value As GestioneUtenti.cUtente)
            mUtente = Value
        End Set
    End Property
    Public Property AbilitaVisPers() As Boolean
        Get
            AbilitaVisPers = mAbilitaVisPers
        End Get
        Set(ByVal Value As Boolean)
            mAbilitaVisPers = Value
        End Set
    End Property
#End Region
#Region "Funzioni Pubbliche"
    ''' <summary>
    ''' Returns True only when the connection, the query and every row conversion succeed; on any
    ''' failure it stores the message in ExMessage and leaves through Exit Function without
    ''' assigning the result, so it returns False.
    ''' </summary>
    Public Function CaricaDati() As Boolean
        Dim Sql As String
        Dim Adpt As SqlDataAdapter
        Dim DsInt As DataSet
        Dim Ris As Boolean = True
        '
        Using Conn As New SqlConnection(ConnectionString)
            Try
                'apertura connessione
                Conn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                Ris = False
                Exit Function
            End Try
            Try
                DsInt = New DataSet
                Sql = "SELECT * FROM ConfInterfaccia where CI_Utente="
                If mAbilitaVisPers Then
                    ' Passing the ID through CInt before concatenating means only digits reach the
                    ' SQL text; a non-numeric ID throws here and is caught below.
                    Sql &= CStr(CInt(mUtente.ID))
                Else
                    Sql &= "1"
                End If
                Adpt = New SqlDataAdapter(Sql, Conn)
                Adpt.Fill(DsInt, "ConfInterfaccia")
                ' Cleared only after Fill succeeds, so a failed query keeps the previous entries,
                ' while a bad row later in the loop leaves a partly rebuilt collection.
                Tipi.Clear()
                Dim R As DataRow
                Dim Inter As cElVis
                For Each R In DsInt.Tables("ConfInterfaccia").Rows
                    Inter = New cElVis
                    With Inter
                        ' Trim strips padding from the stored ID, so the key matches the ID
                        ' without trailing spaces.
                        .ID = Trim(R("CI_ID"))
                        .Width = CInt(R("CI_Width"))
                        .Height = CInt(R("CI_Height"))
                        .Top = CInt(R("CI_Top"))
                        .Left = CInt(R("CI_Left"))
                        ' The byte maps onto FormWindowState, for example 2 gives Maximized and 0
                        ' gives Normal; the save stores it back as TinyInt.
                        .WindowState = CByte(R("CI_WindowState"))
                        .Focused = CBool(R("CI_Focused"))
                    End With
                    Me.Inserisci(Inter)
                Next
            Catch ex As Exception
                mExMessage = ex.Message
                Ris = False
                Exit Function
            End Try
        End Using
        CaricaDati = Ris
    End Function

    ''' <summary>
    ''' Replaces the selected user's stored layout with the current collection and returns True only
    ''' if the commit is reached; failures set ExMessage, restore the default cursor and return
    ''' False through the unassigned result.
    ''' </summary>
    Public Function SalvaDati() As Boolean
        Dim objTrans As SqlTransaction
        Dim comm As SqlCommand
        Dim par As SqlParameter
        Dim Sql As String
        Dim Ris As Boolean = True
        '
        Using Conn As New SqlConnection(ConnectionString)
            Try
                'apertura connessione
                Conn.Open()
            Catch ex As Exception
                mExMessage = ex.Message
                Ris = False
                Cursor.Current = Cursors.Default
                Exit Function
            End Try
            ' The delete and all the inserts share this transaction, so either the whole new
            ' layout replaces the old one or the old rows stay untouched.
            objTrans = Conn.BeginTransaction
            Try
                'GESTIONE TRANSAZIONALE
                If mAbilitaVisPers Then
                    ' Uses the same user choice as CaricaDati, so a save writes exactly the rows
                    ' that a later load reads.
                    Sql = "delete from ConfInterfaccia where CI_Utente=" & CStr(CInt(mUtente.ID))
                Else
                    Sql = "delete from ConfInterfaccia where CI_Utente=1"
                End If
                comm = New SqlCommand(Sql, Conn)
                comm.Transaction = objTrans
                comm.ExecuteNonQuery()
                ' Each entry gets a fresh command so its parameters do not pile up across
                ' iterations; an empty collection leaves the user with no stored rows after the
                ' commit.
                For Each deInt As cElVis In Tipi.Values
                    comm = New SqlCommand("INSERT_CONFINTERFACCIA", Conn)
                    comm.Transaction = objTrans
                    comm.CommandType = CommandType.StoredProcedure
                    par = comm.Parameters.Add("@Utente", SqlDbType.Int)
                    If mAbilitaVisPers Then
                        par.Value = CInt(mUtente.ID)
                    Else
                        par.Value = 1
                    End If
                    ' The ID parameter is limited to 50 characters.
                    par = comm.Parameters.Add("@ID", SqlDbType.VarChar, 50)
                    par.Value = deInt.ID
                    par = comm.Parameters.Add("@Width", SqlDbType.Int)
                    par.Value = deInt.Width
                    par = comm.Parameters.Add("@Height", SqlDbType.Int)
                    par.Value = deInt.Height
                    par = comm.Parameters.Add("@Top", SqlDbType.Int)
                    par.Value = deInt.Top
                    par = comm.Parameters.Add("@Left", SqlDbType.Int)
                    par.Value = deInt.Left
                    par = comm.Parameters.Add("@WindowState", SqlDbType.TinyInt)
                    par.Value = deInt.WindowState
                    par = comm.Parameters.Add("@Focused", SqlDbType.Bit)
                    par.Value = deInt.Focused
                    comm.ExecuteNonQuery()
                Next
                '
                ' Attiva la transazione.
                objTrans.Commit()
            Catch ex As Exception
                mExMessage = ex.Message
                Ris = False
                Cursor.Current = Cursors.Default
                ' Annulla la transazione.
                objTrans.Rollback()
                Exit Function
            End Try
        End Using
        SalvaDati = Ris
    End Function

#End Region
End Class
