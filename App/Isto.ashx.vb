''' <summary>
''' Isto.ashx: the histogram of StatCtl (?Input, Inizio, Fine as Date.ToBinary, Min, Max, Int, Amp,
''' Archivio, Tot, Height, Width), a PNG drawn by Istogramma's IstCtl. Each of the Int classes from Min, Amp
''' wide, counts the input's samples of the archive as ModuloStatistiche's fStatistiche does, in percent of Tot.
''' </summary>
Public Class Isto
    Implements IHttpHandler

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim MyGlobal As New cGlobal
        Dim Lang As New ClassiBase.cLanguage
        Dim r As HttpRequest = context.Request
        ' StatCtl wrote the numbers in the culture of the site's language, as the master pages set it.
        If Lang.ReadLangFromXml(context.Server.MapPath("~/Lang/" & MyGlobal.mLangFile)) Then MyGlobal.mCulture = Lang.Culture
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.CreateSpecificCulture(MyGlobal.mCulture)
        Dim Inizio As String = Date.FromBinary(CLng(r("Inizio"))).ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
        Dim Fine As String = Date.FromBinary(CLng(r("Fine"))).ToString("yyyy-dd-MM HH:mm:ss").Replace(".", ":")
        Dim Min As Single = CSng(r("Min")), Amp As Single = CSng(r("Amp")), NumInt As Integer = CInt(r("Int")), Tot As Long = CLng(r("Tot"))
        Dim Ist As New Istogramma.IstCtl
        Dim nMax As Single = 0
        Using cn As New SqlClient.SqlConnection(MyGlobal.gConnStr.Replace("CEAMTF", r("Archivio")))
            cn.Open()
            For i As Integer = 0 To If(Tot > 0, NumInt - 1, -1)
                ' The last class also takes its upper bound.
                Dim cmd As New SqlClient.SqlCommand("select Count=count(*) from misure inner join Blocchi on misure.numblocco=blocchi.numblocco and IDCanale=@IDCanale and dateadd(second,blocchi.TempoCampionamento*(Misure.IndiceBlocco-1),Blocchi.TempoInizio)>=@Inizio and dateadd(second,blocchi.TempoCampionamento*(Misure.IndiceBlocco-1),Blocchi.TempoInizio)<=@Fine and Valore>=@Da and Valore" & If(i < NumInt - 1, "<", "<=") & "@A", cn)
                cmd.Parameters.AddWithValue("@IDCanale", r("Input"))
                cmd.Parameters.AddWithValue("@Inizio", Inizio)
                cmd.Parameters.AddWithValue("@Fine", Fine)
                cmd.Parameters.AddWithValue("@Da", (Min + i * Amp).ToString.Replace(",", "."))
                cmd.Parameters.AddWithValue("@A", (Min + (i + 1) * Amp).ToString.Replace(",", "."))
                Dim El As New Istogramma.cIstoElement
                El.BarValue = CLng(cmd.ExecuteScalar()) * 100 / Tot
                El.CapSup = FormatNumber(El.BarValue, 1) & "%"
                El.CapInf = CDbl(FormatNumber(Min + i * Amp, 1)).ToString & "|" & CDbl(FormatNumber(Min + (i + 1) * Amp, 1)).ToString
                If El.BarValue > nMax Then nMax = El.BarValue
                Ist.BarList.Add(El)
            Next
        End Using
        ' With no sample in any class the scale falls back to 1, as on the desktop.
        Ist.MaxValue = If(nMax > 0, nMax, 1)
        Using bmp As New System.Drawing.Bitmap(CInt(r("Width")), CInt(r("Height"))), g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp), ms As New System.IO.MemoryStream
            Ist.DisegnaGraph(g, System.Drawing.Color.White, bmp.Width, bmp.Height)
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
