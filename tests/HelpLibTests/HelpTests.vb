Imports Xunit

Public Class HelpTests
    <Fact>
    Public Sub Smoke()
        Assert.Equal(2, 1 + 1)
    End Sub
End Class
