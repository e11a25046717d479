''' <summary>
''' The picture of a network webcam of an input (?Input=id&amp;WebCam=0|1), fetched with the
''' address and credentials of the input's configuration through WebCam's cWebCam.
''' </summary>
Public Class WebCamHandler
    Implements IHttpHandler, IRequiresSessionState

    ''' <summary>
    ''' Loads the full input configuration on every request because the handler keeps no state
    ''' between requests.
    ''' </summary>
    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim MyGlobal As New cGlobal
        Dim Ingressi As New ConfigurazioneCanali.cListaIngressi
        Dim Cam As Integer
        Ingressi.ConnectionString = MyGlobal.gConnStrConf
        Ingressi.CaricaDati()
        ' WebCam selects one of the input's two camera slots, so only 0 and 1 are accepted. An
        ' unknown input also gives 404.
        If Not Integer.TryParse(context.Request("WebCam"), Cam) OrElse Cam < 0 OrElse Cam > 1 OrElse Not Ingressi.Tipi.Contains(context.Request("Input")) Then
            context.Response.StatusCode = 404
            Exit Sub
        End If
        Dim I As ConfigurazioneCanali.cMainIngresso = CType(Ingressi.Tipi(context.Request("Input")), ConfigurazioneCanali.cMainIngresso)
        ' Only cameras configured as network cameras can be fetched here.
        If I.WebCamStato(Cam) <> ConfigurazioneCanali.VariabiliGlobali.TIPO_WEBCAM.WEBCAM_NETWORK Then
            context.Response.StatusCode = 404
            Exit Sub
        End If
        Dim ms As System.IO.MemoryStream = Nothing
        Dim W As New WebCam.cWebCam
        ' The image arrives through the ByRef stream. A failed fetch reports 502, because the
        ' error lies with the camera rather than with the request.
        If W.GetImageFromNetwork(I.WebCamImageUri(Cam), I.WebCamAbilitaCredenziali(Cam), I.WebCamUserName(Cam), I.WebCamPassword(Cam), I.WebCamDomain(Cam), ms) Then
            context.Response.ContentType = "image/jpeg"
            ms.WriteTo(context.Response.OutputStream)
        Else
            context.Response.StatusCode = 502
        End If
    End Sub

    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            ' The handler is not pooled, so each request gets a new instance.
            Return False
        End Get
    End Property
End Class
