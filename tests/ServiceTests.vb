''' <summary>
''' Starts the stand-in service of stubs/ once for the test run, at the library's Url setting.
''' </summary>
Public MustInherit Class ServiceTests

    Shared Sub New()
        CatalogService.CatalogService.Start(com.amazon.soap.AmazonSearchService.ServiceUrl)
    End Sub

End Class
