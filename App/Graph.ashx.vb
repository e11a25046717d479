''' <summary>
''' Graph.ashx?Page=p: the live trend chart RTGraphCtl last drew for page p in this session (PNG).
''' </summary>
Public Class Graph
    Implements IHttpHandler, IReadOnlySessionState

    ''' <summary>
    ''' TryCast returns Nothing both when the session has no entry under "RTGraph" plus the Page
    ''' value and when that entry is not a byte array, so either case gives 404 with no body.
    ''' </summary>
    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim b As Byte() = TryCast(context.Session("RTGraph" & context.Request("Page")), Byte())
        If b Is Nothing Then
            context.Response.StatusCode = 404
            Exit Sub
        End If
        context.Response.ContentType = "image/png"
        ' NoCache makes the browser fetch the image again on every request, so it never shows a
        ' chart drawn earlier.
        context.Response.Cache.SetCacheability(HttpCacheability.NoCache)
        context.Response.OutputStream.Write(b, 0, b.Length)
    End Sub

    ''' <summary>
    ''' The handler keeps no per-request fields, so one instance can serve many requests.
    ''' </summary>
    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property
End Class

''' <summary>
''' Scala.ashx?Page=p&amp;PSH=h&amp;PSW=w: the value scale beside that chart, drawn by WindowsControlLibrary1's cGraphClass
''' from the state RTGraphCtl left in the session.
''' </summary>
Public Class Scala
    Implements IHttpHandler, IReadOnlySessionState

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim gc As WindowsControlLibrary1.cGraphClass = TryCast(context.Session("RTGraphState" & context.Request("Page")), WindowsControlLibrary1.cGraphClass)
        Dim w, h As Integer
        ' A zero or negative size would make the Bitmap constructor throw, so missing state,
        ' non-numeric sizes and sizes of 0 or less all end in 404 before any drawing starts.
        If gc Is Nothing OrElse Not Integer.TryParse(context.Request("PSW"), w) OrElse Not Integer.TryParse(context.Request("PSH"), h) OrElse w <= 0 OrElse h <= 0 Then
            context.Response.StatusCode = 404
            Exit Sub
        End If
        ' Using disposes the stream, the Graphics and the bitmap when the block ends, even if
        ' drawing throws.
        Using bmp As New System.Drawing.Bitmap(w, h), g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp), ms As New System.IO.MemoryStream
            ' A new Bitmap starts transparent, so it is filled with white before the scale is
            ' drawn on it.
            g.Clear(System.Drawing.Color.White)
            gc.DisegnaScala(g)
            ' The PNG encoder needs a seekable stream, so the image is encoded into memory first
            ' and then copied to the response.
            bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
            context.Response.ContentType = "image/png"
            context.Response.Cache.SetCacheability(HttpCacheability.NoCache)
            ms.WriteTo(context.Response.OutputStream)
        End Using
    End Sub

    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property
End Class
