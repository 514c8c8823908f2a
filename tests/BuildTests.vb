Public Class BuildTests
    <Fact>
    Public Sub HelperLoads()
        Assert.NotNull(GetType(PeldeNor.SharePointPublisherHelperP.cPhrase).Assembly)
    End Sub
End Class
