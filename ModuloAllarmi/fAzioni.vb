' Shows the saved alarm actions in a grid and lets the user delete the selected ones. CaricaDati
' reads the Azioni table through its own SQL connection and refills the grid. The delete button
' passes each selected row's ID (column 0) to the shared cGestioneAllarmi object and then calls
' CaricaDati again. UpdateLanguage replaces the error texts, the caption, the button text and the
' five column headers with the translated versions.
Imports ConfigurazioneCanali
Imports StruttureDati
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports GestioneUtenti
Imports ClassiBase

Public Class fAzioni
  Implements ILanguage
#Region "Declares"
  ''' <summary>
  ''' CaricaDati opens a new connection with this string on each call and disposes it before
  ''' returning.
  ''' </summary>
  Private mConnectionstring As String
  ''' <summary>
  ''' Every deletion goes through this object; it is set in the constructor and released when the
  ''' form closes.
  ''' </summary>
  Private mGestioneAllarmi As cGestioneAllarmi
  ''' <summary>
  ''' Holds the ID of the row being read; after a load it keeps the last row's ID.
  ''' </summary>
  Private mIdAz As Integer
  Private mDbData As Date
#End Region
#Region "Events Definitions and Properties"
  Public Event UserActive()
#End Region
#Region "Databases Query Functions"
  ''' <summary>
  ''' caricamento di tutte le azzioni in memoria
  ''' </summary>
  Public Function CaricaDati() As Boolean
    ' Becomes False if the connection fails to open or reading fails; rows already added before a
    ' reading error stay in the grid.
    Dim ris As Boolean = True
    Dim mStDate As String
    Dim dbConnection As New SqlConnection(mConnectionstring)
    Try
      Try
        dbConnection.Open()
      Catch ex As Exception
        ' An open failure returns early, but the outer Finally still disposes the connection.
        MsgBox(mErrCar & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, mMsgBoxCap)
        ris = False
        Return ris
      End Try
      Try
        mStDate = Now().ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
        Dim dbAdapter As SqlDataAdapter
        Dim ds As DataSet
        Dim Query As String
        Dim cAz As cEventoAzione
        ds = New DataSet()
        ' Rows are ordered by AZ_Tempo, so the grid follows that order.
        Query = "SELECT * FROM Azioni order by AZ_Tempo"
        dbAdapter = New SqlDataAdapter(Query, dbConnection)
        dbAdapter.Fill(ds, "Azioni")
        ' Clearing first keeps repeated calls, such as the one after a deletion, from duplicating
        ' rows.
        dgwAzioni.Rows.Clear()
        Dim r As DataRow
        For Each r In ds.Tables("Azioni").Rows
          cAz = New cEventoAzione
          With cAz
            mIdAz = r("AZ_ID")
            .IDIng = Trim(r("AZ_Ing"))
            .Allarme = CType(r("AZ_All"), cIngresso.TIPO_ALLARME)
            .Azione = CType(r("AZ_Azione"), cIngresso.TIPO_ATTIVITA)
            mDbData = r("AZ_TempoAzione")
            ' Column 0 holds AZ_ID, which bElimina_Click reads back; these five columns match the
            ' header loop in UpdateLanguage.
            Me.dgwAzioni.Rows.Add(mIdAz, .IDIng, ConfigurazioneCanali.VariabiliGlobali.StringaTipoAllarme(.Allarme), ConfigurazioneCanali.VariabiliGlobali.StringaTipoAttività(.Azione), mDbData.ToString(mDateFormat & " HH:mm:ss"))
          End With
        Next
      Catch ex As Exception
        MsgBox(mErrCar & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, mMsgBoxCap)
        ris = False
      End Try
    Finally
      If dbConnection IsNot Nothing Then
        dbConnection.Dispose()
      End If
    End Try
    Return ris
  End Function
#End Region
#Region "Constructors and Distructors"
  ''' <summary>
  ''' costruttore
  ''' </summary>
  ''' <param name="ConnectionString">Stringa di connessione al db</param>
  Public Sub New(ByVal ConnectionString As String, ByVal GestioneAllarmi As cGestioneAllarmi, ByVal VisButton As Boolean)

    ' Chiamata richiesta da Progettazione Windows Form.
    InitializeComponent()

    mConnectionstring = ConnectionString
    mGestioneAllarmi = GestioneAllarmi
    ' VisButton only enables or disables deletion; the grid is always shown.
    Me.bElimina.Enabled = VisButton

  End Sub
#End Region
#Region "Form Events"
  Private Sub bElimina_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bElimina.Click
    Dim ris As Boolean = True
    Dim id As Integer
    RaiseEvent UserActive()
    Try
      For Each dr As DataGridViewRow In dgwAzioni.SelectedRows
        id = dr.Cells(0).Value
        ' Each selected row is deleted separately, and a failure is reported without stopping the
        ' remaining rows.
        ris = mGestioneAllarmi.CancellaAzione(id)
        If Not ris Then MsgBox(mErrEl & mGestioneAllarmi.ExMessage, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, mMsgBoxCap)
      Next
    Catch ex As Exception
      MsgBox(mErrEl & ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, mMsgBoxCap)
    End Try
    ' The grid is reloaded even if some deletions failed, so it matches the database.
    CaricaDati()
  End Sub

  Private Sub fAzioni_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    mGestioneAllarmi = Nothing
  End Sub
#End Region
#Region "Support Functions"
  ''' <summary>
  ''' Shortens the year in the culture pattern, e.g. "dd/MM/yyyy" becomes "dd/MM/yy".
  ''' </summary>
  Private mDateFormat As String = My.Application.Culture.DateTimeFormat.ShortDatePattern.Replace("yyyy", "yy")
  Private mErrCar As String = "Errore nel caricamento: "
  Private mMsgBoxCap As String = "Attenzione"
  Private mErrEl As String = "Errore nell'eliminazione: "
#End Region
#Region "Language Functions"
  ''' <summary>
  ''' Each lookup passes the current text as its default, so a missing key keeps the existing text.
  ''' </summary>
  Public Sub UpdateLanguage(ByVal Lang As cLanguage) Implements ILanguage.UpdateLanguage
    If Lang.SetSection("fAzioni") Then
      mErrCar = Lang.CercaVoce("ErrCar", mErrCar)
      mErrEl = Lang.CercaVoce("ErrEl", mErrEl)
      Me.Text = Lang.CercaVoce("Title", Me.Text)
      bElimina.Text = Lang.CercaVoce("bElimina", bElimina.Text)
      ' Keys dgwAzioniCol1 to dgwAzioniCol5 map to columns 0 to 4.
      For i As Integer = 0 To 4
        dgwAzioni.Columns(i).HeaderText = Lang.CercaVoce("dgwAzioniCol" & CStr(i + 1), dgwAzioni.Columns(i).HeaderText)
      Next

    End If
    If Lang.SetSection("Generali") Then
      mMsgBoxCap = Lang.CercaVoce("MsgBoxCap", mMsgBoxCap)
    End If
  End Sub
#End Region
End Class
