Imports System.Data.SqlClient

''' <summary>
''' A trend page of PagineTrend: up to NUM_CANALI inputs drawn with their colours and up to
''' NUM_ALLARMI alarm lines, each the set point of one alarm slot (AllarmeIndex, 1-based, 0 =
''' none) of input AllarmeIng. Colours are ARGB values.
''' </summary>
<Serializable()> _
Public Class cPaginaTrend
    Implements ClassiBase.IMyCollObj(Of String)

    ''' <summary>
    ''' NUM_CANALI drives the loops and the column suffixes, while mIDIngresso and mColore are
    ''' literal three-element arrays. Changing the constant therefore also needs new initializers
    ''' and new PT_ columns.
    ''' </summary>
    Public Const NUM_CANALI As Integer = 3
    ''' <summary>
    ''' mAllarmeIng, mAllarmeColore and mVisRealTime are literal four-element arrays and must follow
    ''' this constant. mAllarmeIndex is the only array sized from it.
    ''' </summary>
    Public Const NUM_ALLARMI As Integer = 4

    Private mDescrizione As String = ""
    ''' <summary>
    ''' Index 0 here pairs with column PT_IDIngresso1. An empty ID matches no input in Appartiene,
    ''' unless the collection holds an empty key.
    ''' </summary>
    Private mIDIngresso() As String = {"", "", ""}
    ''' <summary>
    ''' The default colours are blue, green and red for channels 0, 1 and 2, kept as ARGB integers
    ''' that IntToPen turns back into colours.
    ''' </summary>
    Private mColore() As Integer = {Color.Blue.ToArgb, Color.Green.ToArgb, Color.Red.ToArgb}
    Private mAllarmeIng() As String = {"", "", "", ""}
    ''' <summary>
    ''' The upper bound NUM_ALLARMI - 1 gives four elements, all 0, so a new page draws no alarm
    ''' lines.
    ''' </summary>
    Private mAllarmeIndex(NUM_ALLARMI - 1) As Integer
    Private mAllarmeColore() As Integer = {Color.Red.ToArgb, Color.Red.ToArgb, Color.Red.ToArgb, Color.Red.ToArgb}
    Private mVisRealTime() As Boolean = {True, True, True, True}
    ''' <summary>
    ''' A new page has a vertical range of 0 to 100 until RiempiCampi overwrites it.
    ''' </summary>
    Private mLimiteAlto As Single = 100
    Private mLimiteBasso As Single = 0
    Private mZoom As Integer
    Private mAggiornamento As Integer

    Public Property Descrizione() As String
        Get
            Return mDescrizione
        End Get
        Set(ByVal value As String)
            mDescrizione = value
        End Set
    End Property
    ''' <summary>
    ''' The index is 0-based while the columns are 1-based. A value outside 0 to NUM_CANALI - 1
    ''' raises IndexOutOfRangeException.
    ''' </summary>
    Public Property IDIngresso(ByVal index As Integer) As String
        Get
            Return mIDIngresso(index)
        End Get
        Set(ByVal value As String)
            mIDIngresso(index) = value
        End Set
    End Property
    Public Property Colore(ByVal index As Integer) As Integer
        Get
            Return mColore(index)
        End Get
        Set(ByVal value As Integer)
            mColore(index) = value
        End Set
    End Property
    Public Property AllarmeIng(ByVal index As Integer) As String
        Get
            Return mAllarmeIng(index)
        End Get
        Set(ByVal value As String)
            mAllarmeIng(index) = value
        End Set
    End Property
    Public Property AllarmeIndex(ByVal index As Integer) As Integer
        Get
            Return mAllarmeIndex(index)
        End Get
        Set(ByVal value As Integer)
            mAllarmeIndex(index) = value
        End Set
    End Property
    Public Property AllarmeColore(ByVal index As Integer) As Integer
        Get
            Return mAllarmeColore(index)
        End Get
        Set(ByVal value As Integer)
            mAllarmeColore(index) = value
        End Set
    End Property
    ''' <summary>
    ''' Whether the alarm line is also drawn in the real-time window.
    ''' </summary>
    Public Property VisRealTime(ByVal index As Integer) As Boolean
        Get
            Return mVisRealTime(index)
        End Get
        Set(ByVal value As Boolean)
            mVisRealTime(index) = value
        End Set
    End Property
    Public Property LimiteAlto() As Single
        Get
            Return mLimiteAlto
        End Get
        Set(ByVal value As Single)
            mLimiteAlto = value
        End Set
    End Property
    Public Property LimiteBasso() As Single
        Get
            Return mLimiteBasso
        End Get
        Set(ByVal value As Single)
            mLimiteBasso = value
        End Set
    End Property
    ''' <summary>
    ''' Scale factor of the time axis; 0 lets the graph choose from the sampling times.
    ''' </summary>
    Public Property Zoom() As Integer
        Get
            Return mZoom
        End Get
        Set(ByVal value As Integer)
            mZoom = value
        End Set
    End Property
    ''' <summary>
    ''' Seconds between two real-time refreshes; 0 uses the inputs' sampling time.
    ''' </summary>
    Public Property Aggiornamento() As Integer
        Get
            Return mAggiornamento
        End Get
        Set(ByVal value As Integer)
            mAggiornamento = value
        End Set
    End Property

    ''' <summary>
    ''' Each call builds a new Pen, and Pen is IDisposable, so the caller owns it and should dispose
    ''' it.
    ''' </summary>
    Public Function IntToPen(ByVal iColore As Integer) As Pen
        Return New Pen(Color.FromArgb(iColore))
    End Function

    ''' <summary>
    ''' How many of the page's inputs the user may see: those present in iIngressi whose groups
    ''' the user belongs to. A page is shown to the user when this is above 0.
    ''' </summary>
    Public Function Appartiene(ByVal iIngressi As cConfCanali, ByVal iUtente As GestioneUtenti.cUtente) As Integer
        ' The count covers each slot separately, so an input listed in two slots counts twice. For
        ' example, with T1 in a group of the user and T2 not, slots {T1, T2, ""} give 1.
        Dim n As Integer = 0
        For i As Integer = 0 To NUM_CANALI - 1
            ' Contains is checked first because an ID missing from iIngressi, such as a deleted
            ' input, is simply skipped.
            If iIngressi.Tipi.Contains(mIDIngresso(i)) Then
                Dim ing As cIngresso = iIngressi.Tipi(mIDIngresso(i))
                ' An input counts only when AppartieneForza accepts its Gruppi.
                If iUtente.AppartieneForza(ing.Gruppi) Then n += 1
            End If
        Next
        Return n
    End Function

    ''' <summary>
    ''' The page is keyed by its description, so renaming a page changes its key.
    ''' </summary>
    Public ReadOnly Property Key() As String Implements ClassiBase.IMyCollObj(Of String).Key
        Get
            Return mDescrizione
        End Get
    End Property

    Public Function Clone() As Object Implements ICloneable.Clone
        Return ClassiBase.GlobalFunctions.CloneObject(Me)
    End Function

End Class

''' <summary>
''' The trend pages of PagineTrend, keyed by Descrizione.
''' </summary>
<Serializable()> _
Public Class cConfTrend
    Inherits ClassiBase.cMyTableCollPlus(Of cPaginaTrend, String)

    Public Sub New()
        SelectQuery = "SELECT * FROM PagineTrend ORDER BY PT_Descrizione"
        DeleteQuery = "DELETE FROM PagineTrend"
        StoredProcedure = "INSERT_PAGINETREND"
    End Sub

    ''' <summary>
    ''' In VB + binds tighter than &amp;, so i + 1 is computed first. For example, i = 0 reads
    ''' column "PT_IDIngresso1".
    ''' </summary>
    Protected Overrides Sub RiempiCampi(ByVal p As cPaginaTrend, ByVal r As DataRow)
        p.Descrizione = r("PT_Descrizione").ToString.Trim
        For i As Integer = 0 To cPaginaTrend.NUM_CANALI - 1
            p.IDIngresso(i) = r("PT_IDIngresso" & i + 1).ToString.Trim
            p.Colore(i) = CInt(r("PT_Colore" & i + 1))
        Next
        For i As Integer = 0 To cPaginaTrend.NUM_ALLARMI - 1
            p.AllarmeIng(i) = r("PT_AllarmeIng" & i + 1).ToString.Trim
            ' AllarmeIndex comes from a TinyInt column, so it is 0–255, and 0 means no alarm line.
            p.AllarmeIndex(i) = CInt(r("PT_AllarmeIndex" & i + 1))
            p.AllarmeColore(i) = CInt(r("PT_AllarmeColore" & i + 1))
            p.VisRealTime(i) = CBool(r("PT_VisRealTime" & i + 1))
        Next
        p.LimiteAlto = CSng(r("PT_LimiteAlto"))
        p.LimiteBasso = CSng(r("PT_LimiteBasso"))
        p.Zoom = CInt(r("PT_Zoom"))
        p.Aggiornamento = CInt(r("PT_Aggiornamento"))
    End Sub

    ''' <summary>
    ''' The parameter names repeat the 1-based suffixes of the columns. CByte on AllarmeIndex
    ''' overflows outside 0–255.
    ''' </summary>
    Protected Overrides Sub CompilaParametri(ByVal p As cPaginaTrend, ByVal c As SqlCommand)
        With c.Parameters
            .Add("@Descrizione", SqlDbType.VarChar, 50).Value = p.Descrizione
            For i As Integer = 0 To cPaginaTrend.NUM_CANALI - 1
                .Add("@IDIngresso" & i + 1, SqlDbType.VarChar, 20).Value = p.IDIngresso(i)
                .Add("@Colore" & i + 1, SqlDbType.Int).Value = p.Colore(i)
            Next
            For i As Integer = 0 To cPaginaTrend.NUM_ALLARMI - 1
                .Add("@AllarmeIng" & i + 1, SqlDbType.VarChar, 20).Value = p.AllarmeIng(i)
                .Add("@AllarmeIndex" & i + 1, SqlDbType.TinyInt).Value = CByte(p.AllarmeIndex(i))
                .Add("@AllarmeColore" & i + 1, SqlDbType.Int).Value = p.AllarmeColore(i)
                .Add("@VisRealTime" & i + 1, SqlDbType.Bit).Value = p.VisRealTime(i)
            Next
            ' The limits are sent as Real, matching the Single fields.
            .Add("@LimiteAlto", SqlDbType.Real).Value = p.LimiteAlto
            .Add("@LimiteBasso", SqlDbType.Real).Value = p.LimiteBasso
            .Add("@Zoom", SqlDbType.Int).Value = p.Zoom
            .Add("@Aggiornamento", SqlDbType.Int).Value = p.Aggiornamento
        End With
    End Sub

End Class
