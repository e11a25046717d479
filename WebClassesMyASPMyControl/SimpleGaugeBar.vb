''' <summary>
''' A horizontal bar filled in proportion to Value over Maximum, with the percentage written in it.
''' </summary>
Public Class SimpleGaugeBar
    Inherits WebControl

    Public Property Value() As Single
        Get
            ' An unset Value reads as 0 and an unset Maximum as 100, so a fresh bar renders at 0%.
            If ViewState("Value") Is Nothing Then Return 0
            Return CSng(ViewState("Value"))
        End Get
        Set(ByVal v As Single)
            ViewState("Value") = v
        End Set
    End Property

    Public Property Maximum() As Single
        Get
            If ViewState("Maximum") Is Nothing Then Return 100
            Return CSng(ViewState("Maximum"))
        End Get
        Set(ByVal v As Single)
            ViewState("Maximum") = v
        End Set
    End Property

    Protected Overrides ReadOnly Property TagKey() As HtmlTextWriterTag
        Get
            Return HtmlTextWriterTag.Div
        End Get
    End Property

    Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
        Dim Perc As Single = 0
        ' The percentage is clamped to 0..100, and a Maximum of zero or less gives 0 without
        ' dividing. Example: Value 45 and Maximum 60 give 75.
        If Maximum > 0 Then Perc = Math.Max(0, Math.Min(100, Value * 100 / Maximum))
        ' With the invariant culture the width always uses a dot, such as "66.67%", whatever the
        ' server culture is.
        writer.AddStyleAttribute(HtmlTextWriterStyle.Width, Perc.ToString("0.##", Globalization.CultureInfo.InvariantCulture) & "%")
        writer.AddStyleAttribute(HtmlTextWriterStyle.BackgroundColor, If(Perc >= 90, "red", "green"))
        ' The inner div takes the width and colour, so the outer div from TagKey acts as the
        ' full-length track. Fill is red at 90% or more.
        writer.RenderBeginTag(HtmlTextWriterTag.Div)
        ' The text rounds to a whole percent, so 66.67 shows as "67%".
        writer.Write(Perc.ToString("0") & "%")
        writer.RenderEndTag()
    End Sub
End Class
