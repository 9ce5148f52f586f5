Namespace com.amazon.soap

    ''' <summary>
    ''' The SOAP client of the catalog search and cart service, as a Web Reference to it generates
    ''' it: one document/literal call for each operation this library uses. Its Url is the value of
    ''' the appSettings key UrlSetting in the calling program's .config.
    ''' </summary>
    <WebServiceBinding(Name:="AmazonSearchBinding", Namespace:=AmazonSearchService.ServiceNamespace)> _
    Public Class AmazonSearchService
        Inherits SoapHttpClientProtocol

        ''' <summary>
        ''' The CatalogService module reads and writes every element under this same namespace, so
        ''' the two must stay equal.
        ''' </summary>
        Public Const ServiceNamespace As String = "urn:catalog-search"
        ''' <summary>
        ''' CatalogService.Main reads the same key as a literal string, so renaming the key means
        ''' changing both places.
        ''' </summary>
        Public Const UrlSetting As String = "TorriTra.AmazonWebServices3.com.amazon.soap.AmazonSearchService"

        ''' <summary>
        ''' Read once, outside the constructor: under Mono's test host AppSettings read inside a
        ''' SoapHttpClientProtocol's constructor returns Nothing.
        ''' </summary>
        Public Shared ReadOnly ServiceUrl As String = System.Configuration.ConfigurationManager.AppSettings(UrlSetting)

        ''' <summary>
        ''' Every instance takes the one ServiceUrl read when the type was first used, so a .config
        ''' change takes effect only in a new process. A missing key leaves Url as Nothing.
        ''' </summary>
        Public Sub New()
            ' Set before any call, because Invoke posts to Url.
            Me.Url = ServiceUrl
        End Sub

        ''' <summary>
        ''' With no arguments the attribute keeps its defaults. The request is wrapped in an element
        ''' named after the method, and the reply is read from Name+"Response", which holds
        ''' Name+"Result". The string given to Invoke must equal the method name because Invoke
        ''' looks the method up by that name. Element (0) of Invoke's result is the return value.
        ''' </summary>
        <SoapDocumentMethod()> _
        Public Function ActorSearchRequest(ByVal request As com.amazon.soap.ActorRequest) As ProductInfo
            Return CType(Invoke("ActorSearchRequest", New Object() {request})(0), ProductInfo)
        End Function

        <SoapDocumentMethod()> _
        Public Function ArtistSearchRequest(ByVal request As com.amazon.soap.ArtistRequest) As ProductInfo
            Return CType(Invoke("ArtistSearchRequest", New Object() {request})(0), ProductInfo)
        End Function

        <SoapDocumentMethod()> _
        Public Function AsinSearchRequest(ByVal request As com.amazon.soap.AsinRequest) As ProductInfo
            Return CType(Invoke("AsinSearchRequest", New Object() {request})(0), ProductInfo)
        End Function

        <SoapDocumentMethod()> _
        Public Function AuthorSearchRequest(ByVal request As com.amazon.soap.AuthorRequest) As ProductInfo
            Return CType(Invoke("AuthorSearchRequest", New Object() {request})(0), ProductInfo)
        End Function

        <SoapDocumentMethod()> _
        Public Function BlendedSearchRequest(ByVal request As com.amazon.soap.BlendedRequest) As ProductLine()
            ' Returns one ProductLine per product line that has a match, each with its own
            ' ProductInfo, not one merged list.
            Return CType(Invoke("BlendedSearchRequest", New Object() {request})(0), ProductLine())
        End Function

        <SoapDocumentMethod()> _
        Public Function BrowseNodeSearchRequest(ByVal request As com.amazon.soap.BrowseNodeRequest) As ProductInfo
            Return CType(Invoke("BrowseNodeSearchRequest", New Object() {request})(0), ProductInfo)
        End Function

        <SoapDocumentMethod()> _
        Public Function DirectorSearchRequest(ByVal request As com.amazon.soap.DirectorRequest) As ProductInfo
            Return CType(Invoke("DirectorSearchRequest", New Object() {request})(0), ProductInfo)
        End Function

        <SoapDocumentMethod()> _
        Public Function KeywordSearchRequest(ByVal request As com.amazon.soap.KeywordRequest) As ProductInfo
            Return CType(Invoke("KeywordSearchRequest", New Object() {request})(0), ProductInfo)
        End Function

        <SoapDocumentMethod()> _
        Public Function ManufacturerSearchRequest(ByVal request As com.amazon.soap.ManufacturerRequest) As ProductInfo
            Return CType(Invoke("ManufacturerSearchRequest", New Object() {request})(0), ProductInfo)
        End Function

        <SoapDocumentMethod()> _
        Public Function SimilaritySearchRequest(ByVal request As com.amazon.soap.SimilarityRequest) As ProductInfo
            Return CType(Invoke("SimilaritySearchRequest", New Object() {request})(0), ProductInfo)
        End Function

        <SoapDocumentMethod()> _
        Public Function UpcSearchRequest(ByVal request As com.amazon.soap.UpcRequest) As ProductInfo
            Return CType(Invoke("UpcSearchRequest", New Object() {request})(0), ProductInfo)
        End Function

        <SoapDocumentMethod()> _
        Public Function AddShoppingCartItemsRequest(ByVal request As com.amazon.soap.AddShoppingCartItemsRequest) As ShoppingCart
            ' The cart calls each return the whole cart, with its CartId and HMAC, so the caller
            ' gets the new state from every reply.
            Return CType(Invoke("AddShoppingCartItemsRequest", New Object() {request})(0), ShoppingCart)
        End Function

        <SoapDocumentMethod()> _
        Public Function ClearShoppingCartRequest(ByVal request As com.amazon.soap.ClearShoppingCartRequest) As ShoppingCart
            Return CType(Invoke("ClearShoppingCartRequest", New Object() {request})(0), ShoppingCart)
        End Function

        <SoapDocumentMethod()> _
        Public Function GetShoppingCartRequest(ByVal request As com.amazon.soap.GetShoppingCartRequest) As ShoppingCart
            Return CType(Invoke("GetShoppingCartRequest", New Object() {request})(0), ShoppingCart)
        End Function

    End Class

    ''' <summary>What every search request carries.</summary>
    Public MustInherit Class SearchRequest
        ''' <summary>
        ''' XmlSerializer writes these field names as element names, so their lower case must stay.
        ''' CatalogService returns every field only when type is exactly "heavy"; any other value
        ''' gets the lite fields.
        ''' </summary>
        Public tag, type, devtag As String
    End Class

    Public Class ActorRequest
        Inherits SearchRequest
        ''' <summary>
        ''' Both are text. In CatalogService a missing mode or "aps" searches every product line,
        ''' and a missing page returns all matches instead of one page of ten.
        ''' </summary>
        Public actor, page, mode As String
    End Class

    Public Class ArtistRequest
        Inherits SearchRequest
        Public artist, page, mode As String
    End Class

    Public Class AsinRequest
        Inherits SearchRequest
        ''' <summary>
        ''' CatalogService splits this on commas and trims each part, so one request can carry
        ''' several ASINs or ISBNs.
        ''' </summary>
        Public asin As String
    End Class

    Public Class AuthorRequest
        Inherits SearchRequest
        Public author, page, mode As String
    End Class

    Public Class BlendedRequest
        Inherits SearchRequest
        ''' <summary>
        ''' Matched against ProductName in every product line; there is no mode to narrow it.
        ''' </summary>
        Public blended As String
    End Class

    Public Class BrowseNodeRequest
        Inherits SearchRequest
        ''' <summary>
        ''' A keywords left as Nothing is omitted from the XML, and CatalogService then matches on
        ''' browse_node alone.
        ''' </summary>
        Public browse_node, page, mode, keywords As String
    End Class

    Public Class DirectorRequest
        Inherits SearchRequest
        Public director, page, mode As String
    End Class

    Public Class KeywordRequest
        Inherits SearchRequest
        Public keyword, page, mode As String
    End Class

    Public Class ManufacturerRequest
        Inherits SearchRequest
        Public manufacturer, page, mode As String
    End Class

    Public Class SimilarityRequest
        Inherits SearchRequest
        ''' <summary>
        ''' A single ASIN; the reply holds the products listed as similar to it, not that product
        ''' itself.
        ''' </summary>
        Public asin As String
    End Class

    Public Class UpcRequest
        Inherits SearchRequest
        ''' <summary>
        ''' There is no page field, so CatalogService returns every match in the product line.
        ''' </summary>
        Public upc, mode As String
    End Class

    ''' <summary>What every cart request carries; no CartId starts a new cart.</summary>
    Public MustInherit Class CartRequest
        ''' <summary>
        ''' HMAC must be the value that came back with the cart. CatalogService checks it against
        ''' CartId and faults on any mismatch.
        ''' </summary>
        Public CartId, HMAC, tag, devtag As String
    End Class

    Public Class AddShoppingCartItemsRequest
        Inherits CartRequest
        ''' <summary>
        ''' CatalogService sets each ASIN's quantity to the one sent; it does not add to what is
        ''' already in the cart.
        ''' </summary>
        Public Items As AddItem()
    End Class

    ''' <summary>
    ''' Has no fields of its own; the operation is chosen by which Invoke call sends it.
    ''' </summary>
    Public Class ClearShoppingCartRequest
        Inherits CartRequest
    End Class

    Public Class GetShoppingCartRequest
        Inherits CartRequest
    End Class

    Public Class AddItem
        Public Asin As String
        Public Quantity As Int32
    End Class

    Public Class ProductInfo
        ''' <summary>
        ''' The totals arrive as text, not numbers.
        ''' </summary>
        Public TotalResults, TotalPages As String
        ''' <summary>
        ''' Each entry holds one product, with lite or heavy fields according to the request's type.
        ''' </summary>
        Public Details As Details()
    End Class

    ''' <summary>The results of a blended search for one product line.</summary>
    Public Class ProductLine
        Public Mode As String
        Public ProductInfo As ProductInfo
    End Class

    Public Class Details
        ''' <summary>
        ''' These names are the XML element names, so they differ in case from AmazonProduct's
        ''' properties (Url against URL, Upc against UPC).
        ''' </summary>
        Public Url, Asin, ProductName, Catalog As String
        Public Artists, Authors As String()
        Public ReleaseDate, Manufacturer, ImageUrlLarge, ImageUrlMedium, ImageUrlSmall, ListPrice, OurPrice, Status As String
        Public Accessories As String()
        Public AgeGroup, Availability As String
        ''' <summary>
        ''' The fields from here on are heavy-only in CatalogService's replies; a lite reply leaves
        ''' them Nothing.
        ''' </summary>
        Public BrowseList As BrowseNode()
        Public Directors As String()
        Public Distributor, Encoding, EsrbRating As String
        Public Features As String()
        Public Isbn, Media, MpaaRating, Mpn, NumMedia As String
        Public Platforms As String()
        Public Publisher, ReadingLevel As String
        Public Reviews As Reviews
        Public SalesRank As String
        ''' <summary>
        ''' XmlSerializer writes each string item as a "string" element, which is where
        ''' CatalogService reads SimilarProducts from.
        ''' </summary>
        Public SimilarProducts, Starring As String()
        Public TheatricalReleaseDate As String
        Public Tracks As Track()
        Public Upc As String
    End Class

    Public Class BrowseNode
        Public BrowseId, BrowseName As String
    End Class

    Public Class Reviews
        Public AvgCustomerRating As Decimal
        ''' <summary>
        ''' Holds the number of reviews, not a sum of ratings.
        ''' </summary>
        Public TotalCustomerReviews As Int32
        Public CustomerReviews As CustomerReview()
    End Class

    Public Class CustomerReview
        Public Rating As Int32
        Public Summary As String
    End Class

    Public Class Track
        Public TrackName As String
    End Class

    Public Class ShoppingCart
        ''' <summary>
        ''' Both come back on every cart reply, and the next request on the same cart must send
        ''' both.
        ''' </summary>
        Public CartId, HMAC As String
        Public Items As Item()
    End Class

    Public Class Item
        ''' <summary>
        ''' Tests see each Item rendered as "name - quantity".
        ''' </summary>
        Public ProductName As String
        Public Quantity As Int32
    End Class

End Namespace
