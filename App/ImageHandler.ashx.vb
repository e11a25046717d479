''' <summary>
''' Serves the program's pictures (footer links, synoptic backgrounds): ?Type=Image&amp;Image=name
''' reads name from the Immagini folder of the installation (cGlobal.gImagesPath).
''' </summary>
Public Class ImageHandler
    Implements IHttpHandler

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim Nome As String = context.Request("Image")
        If context.Request("Type") <> "Image" OrElse String.IsNullOrEmpty(Nome) Then
            context.Response.StatusCode = 400
            Exit Sub
        End If
        Dim MyGlobal As New cGlobal
        Dim File As String = System.IO.Path.Combine(MyGlobal.gImagesPath, System.IO.Path.GetFileName(Nome))
        If Not System.IO.File.Exists(File) Then
            context.Response.StatusCode = 404
            Exit Sub
        End If
        context.Response.ContentType = MimeMapping.GetMimeMapping(File)
        context.Response.WriteFile(File)
    End Sub

    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property
End Class
