Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

''' <summary>
''' Exports a report document to a file chosen by the user (EsportaWindows) or to the web response
''' as an attachment (EsportaWeb). Each method returns False and leaves the reason in ExMessage.
''' </summary>
Public Class cEsporta

    Public Enum TIPO_ESPORTA
        EXCEL
        WORD
        PDF
        RTF
    End Enum

    Private mTipoEsporta As TIPO_ESPORTA = TIPO_ESPORTA.PDF
    Private mReport As ReportDocument
    Private mFileName As String = "Report"
    Private mExportDirectory As String = ""
    Private mExMessage As String = ""

    Public Property TipoEsporta() As TIPO_ESPORTA
        Get
            Return mTipoEsporta
        End Get
        Set(ByVal value As TIPO_ESPORTA)
            mTipoEsporta = value
        End Set
    End Property

    Public Property MyReportDocument() As ReportDocument
        Get
            Return mReport
        End Get
        Set(ByVal value As ReportDocument)
            mReport = value
        End Set
    End Property

    ' nome proposto per il file, senza estensione
    Public Property FileName() As String
        Get
            Return mFileName
        End Get
        Set(ByVal value As String)
            mFileName = value
        End Set
    End Property

    ' cartella dell'ultimo file esportato
    Public ReadOnly Property ExportDirectory() As String
        Get
            Return mExportDirectory
        End Get
    End Property

    Public ReadOnly Property ExMessage() As String
        Get
            Return mExMessage
        End Get
    End Property

    Private ReadOnly Property Formato() As ExportFormatType
        Get
            Select Case mTipoEsporta
                Case TIPO_ESPORTA.EXCEL : Return ExportFormatType.Excel
                Case TIPO_ESPORTA.WORD : Return ExportFormatType.WordForWindows
                Case TIPO_ESPORTA.RTF : Return ExportFormatType.RichText
                Case Else : Return ExportFormatType.PortableDocFormat
            End Select
        End Get
    End Property

    Private ReadOnly Property Estensione() As String
        Get
            Select Case mTipoEsporta
                Case TIPO_ESPORTA.EXCEL : Return "xls"
                Case TIPO_ESPORTA.WORD : Return "doc"
                Case TIPO_ESPORTA.RTF : Return "rtf"
                Case Else : Return "pdf"
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Asks for the file, starting in InitialDir, and writes it. Cancelling returns False with an
    ''' empty ExMessage.
    ''' </summary>
    Public Function EsportaWindows(ByVal InitialDir As String) As Boolean
        mExMessage = ""
        Using dlg As New SaveFileDialog
            dlg.InitialDirectory = InitialDir
            dlg.FileName = mFileName & "." & Estensione
            dlg.DefaultExt = Estensione
            dlg.Filter = Estensione.ToUpper & " (*." & Estensione & ")|*." & Estensione
            dlg.OverwritePrompt = True
            If dlg.ShowDialog() <> DialogResult.OK Then Return False
            Return EsportaFile(dlg.FileName)
        End Using
    End Function

    ''' <summary>
    ''' Writes the report to NomeFile and keeps its folder in ExportDirectory.
    ''' </summary>
    Public Function EsportaFile(ByVal NomeFile As String) As Boolean
        mExMessage = ""
        Try
            mReport.ExportToDisk(Formato, NomeFile)
            mExportDirectory = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(NomeFile))
            Return True
        Catch ex As Exception
            mExMessage = ex.Message
            Return False
        End Try
    End Function

    Public Function EsportaWeb(ByVal Response As System.Web.HttpResponse) As Boolean
        mExMessage = ""
        Try
            mReport.ExportToHttpResponse(Formato, Response, True, mFileName)
            Return True
        Catch ex As Exception
            mExMessage = ex.Message
            Return False
        End Try
    End Function
End Class
