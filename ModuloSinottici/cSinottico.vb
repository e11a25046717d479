Imports System.Data.SqlClient
Imports ConfigurazioneCanali

''' <summary>
''' One element placed on a synoptic page at X, Y (pixels of the background image): an input
''' showing its value, a link to another page (ID = its Descrizione) or an output command (ID = the
''' output, Azione = ACCENDI / SPEGNI / PULSE).
''' </summary>
<Serializable()> _
Public Class cElementoSinottico
    Public Enum TIPO_ELEMENTO
        INGRESSO = 0
        SINOTTICO = 1
        COMANDO = 2
    End Enum

    Public Property Tipo As TIPO_ELEMENTO
    Public Property ID As String = ""
    Public Property X As Integer
    Public Property Y As Integer
    Public Property Azione As cIngresso.TIPO_ATTIVITA
End Class

''' <summary>
''' A synoptic page of Sinottici: a background image (file name in Immagini\) with the elements
''' placed on it, kept in SinotticiElementi. Keyed by Descrizione, the name its menu item shows.
''' </summary>
<Serializable()> _
Public Class cSinottico
    Implements ClassiBase.IMyCollObj(Of String)

    Private mDescrizione As String = ""
    Private mImmagine As String = ""
    Private mElementi As New List(Of cElementoSinottico)

    Public Property Descrizione() As String
        Get
            Return mDescrizione
        End Get
        Set(ByVal value As String)
            mDescrizione = value
        End Set
    End Property
    Public Property Immagine() As String
        Get
            Return mImmagine
        End Get
        Set(ByVal value As String)
            mImmagine = value
        End Set
    End Property
    Public ReadOnly Property Elementi() As List(Of cElementoSinottico)
        Get
            Return mElementi
        End Get
    End Property

    ''' <summary>
    ''' How many of the page's inputs the user may see, as cPaginaTrend.Appartiene: a page is
    ''' listed for the user when this is above 0.
    ''' </summary>
    Public Function Appartiene(ByVal iIngressi As cConfCanali, ByVal iUtente As GestioneUtenti.cUtente) As Integer
        Dim n As Integer = 0
        For Each el As cElementoSinottico In mElementi
            If el.Tipo = cElementoSinottico.TIPO_ELEMENTO.INGRESSO AndAlso iIngressi.Tipi.Contains(el.ID) Then
                Dim ing As cIngresso = iIngressi.Tipi(el.ID)
                If iUtente.AppartieneForza(ing.Gruppi) Then n += 1
            End If
        Next
        Return n
    End Function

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
''' The synoptic pages of Sinottici, keyed by Descrizione. Saving replaces both tables in one
''' transaction.
''' </summary>
<Serializable()> _
Public Class cListaSinottici
    Inherits ClassiBase.cMyTableCollPlus(Of cSinottico, String)

    Public Sub New()
        SelectQuery = "SELECT * FROM Sinottici ORDER BY SI_Descrizione"
        DeleteQuery = "DELETE FROM SinotticiElementi; DELETE FROM Sinottici"
        StoredProcedure = "INSERT_SINOTTICI"
    End Sub

    Protected Overrides Sub RiempiCampi(ByVal p As cSinottico, ByVal r As DataRow)
        p.Descrizione = r("SI_Descrizione").ToString.Trim
        p.Immagine = r("SI_Immagine").ToString.Trim
    End Sub

    Protected Overrides Sub CompilaParametri(ByVal p As cSinottico, ByVal c As SqlCommand)
        c.Parameters.Add("@Descrizione", SqlDbType.VarChar, 50).Value = p.Descrizione
        c.Parameters.Add("@Immagine", SqlDbType.VarChar, 255).Value = p.Immagine
    End Sub

    ''' <summary>
    ''' The placed elements, read after the pages; rows of unknown pages are skipped.
    ''' </summary>
    Protected Overrides Sub CaricaGruppi(ByVal cnn As SqlConnection)
        Using Comm As New SqlCommand("SELECT SE_Sinottico, SE_Tipo, SE_ID, SE_X, SE_Y, SE_Azione FROM SinotticiElementi", cnn), rd As SqlDataReader = Comm.ExecuteReader()
            While rd.Read()
                Dim nome As String = rd.GetValue(0).ToString.Trim
                If Not mTipi.Contains(nome) Then Continue While
                Dim el As New cElementoSinottico
                el.Tipo = CInt(rd.GetValue(1))
                el.ID = rd.GetValue(2).ToString.Trim
                el.X = CInt(rd.GetValue(3))
                el.Y = CInt(rd.GetValue(4))
                el.Azione = CInt(rd.GetValue(5))
                CType(mTipi(nome), cSinottico).Elementi.Add(el)
            End While
        End Using
    End Sub

    Protected Overrides Sub SalvaGruppi(ByVal p As cSinottico, ByVal t As SqlTransaction, ByVal cnn As SqlConnection)
        For Each el As cElementoSinottico In p.Elementi
            Using Comm As New SqlCommand("INSERT_SINOTTICIELEMENTI", cnn, t)
                Comm.CommandType = CommandType.StoredProcedure
                Comm.Parameters.Add("@Sinottico", SqlDbType.VarChar, 50).Value = p.Descrizione
                Comm.Parameters.Add("@Tipo", SqlDbType.Int).Value = CInt(el.Tipo)
                Comm.Parameters.Add("@ID", SqlDbType.VarChar, 50).Value = el.ID
                Comm.Parameters.Add("@X", SqlDbType.Int).Value = el.X
                Comm.Parameters.Add("@Y", SqlDbType.Int).Value = el.Y
                Comm.Parameters.Add("@Azione", SqlDbType.Int).Value = CInt(el.Azione)
                Comm.ExecuteNonQuery()
            End Using
        Next
    End Sub

End Class
