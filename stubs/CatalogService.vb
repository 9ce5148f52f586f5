' A stand-in for the retired catalog search and cart SOAP service that AmazonWebServices3 calls.
' It listens with HttpListener at the library's Url setting, answers the fourteen document/literal
' operations of com.amazon.soap from catalog.xml, and keeps carts in memory. Not the real service.
Imports <xmlns:c="urn:catalog-search">
Imports <xmlns:soap="http://schemas.xmlsoap.org/soap/envelope/">

Public Module CatalogService

    Private Const PageSize As Int32 = 10
    Private ReadOnly Catalog As XElement = XElement.Load(GetType(CatalogService).Assembly.GetManifestResourceStream("catalog.xml"))
    Private ReadOnly LiteFields As String() = {"Url", "Asin", "ProductName", "Catalog", "Artists", "Authors", "ReleaseDate", "Manufacturer", _
                                               "ImageUrlLarge", "ImageUrlMedium", "ImageUrlSmall", "ListPrice", "OurPrice", "Status"}
    ' The request field and the Details field each search matches case-insensitively.
    Private ReadOnly TextSearches As New Dictionary(Of String, String()) From {
        {"KeywordSearchRequest", {"keyword", "ProductName"}}, {"ActorSearchRequest", {"actor", "Starring"}},
        {"ArtistSearchRequest", {"artist", "Artists"}}, {"AuthorSearchRequest", {"author", "Authors"}},
        {"DirectorSearchRequest", {"director", "Directors"}}, {"ManufacturerSearchRequest", {"manufacturer", "Manufacturer"}}}
    Private ReadOnly Carts As New Dictionary(Of String, Dictionary(Of String, Int32))
    Private ReadOnly CartKey As New HMACSHA256()
    Private Listener As HttpListener

    ''' <summary>Serves at the address given on the command line, else at the Url setting, until stopped.</summary>
    Sub Main(ByVal args() As String)
        Dim url As String = If(args.Length > 0, args(0), Configuration.ConfigurationManager.AppSettings("TorriTra.AmazonWebServices3.com.amazon.soap.AmazonSearchService"))
        Start(url)
        Console.WriteLine("Catalog stand-in listening on " & url & " (Ctrl+C stops it)")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>Starts listening at url and answers its requests one at a time on a background thread.</summary>
    Public Sub Start(ByVal url As String)
        Listener = New HttpListener()
        Listener.Prefixes.Add(If(url.EndsWith("/"), url, url & "/"))
        Listener.Start()
        Dim serving As New Threading.Thread(Sub()
                                                Do
                                                    Serve(Listener.GetContext())
                                                Loop
                                            End Sub)
        serving.IsBackground = True
        serving.Start()
    End Sub

    Private Sub Serve(ByVal context As HttpListenerContext)
        Dim envelope As XElement
        Try
            Dim operation As XElement = XElement.Load(context.Request.InputStream).<soap:Body>.Elements().First()
            Dim name As String = operation.Name.LocalName
            context.Response.StatusCode = 200
            envelope = <soap:Envelope><soap:Body><%= New XElement(GetXmlNamespace(c) + (name & "Response"),
                                                       New XElement(GetXmlNamespace(c) + (name & "Result"), Answer(name, operation.Elements().First()))) %></soap:Body></soap:Envelope>
        Catch ex As Exception
            context.Response.StatusCode = 500
            envelope = <soap:Envelope><soap:Body><soap:Fault><faultcode>soap:Client</faultcode><faultstring><%= ex.Message %></faultstring></soap:Fault></soap:Body></soap:Envelope>
        End Try
        context.Response.ContentType = "text/xml; charset=utf-8"
        Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(envelope.ToString())
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub

    ''' <summary>The content of the operation's Result element.</summary>
    Private Function Answer(ByVal operation As String, ByVal request As XElement) As Object
        If operation.EndsWith("ShoppingCartRequest") OrElse operation = "AddShoppingCartItemsRequest" Then Return CartAnswer(operation, request)
        Dim heavy As Boolean = request.<c:type>.Value = "heavy"
        If operation = "BlendedSearchRequest" Then
            Return From line In Catalog.<c:ProductLine>
                   Let matched = line.<c:Details>.Where(Function(d) HasText(d, "ProductName", request.<c:blended>.Value)).ToList()
                   Where matched.Count > 0
                   Select <c:ProductLine><c:Mode><%= line.<c:Mode>.Value %></c:Mode><c:ProductInfo><%= ProductInfo(matched, Nothing, heavy) %></c:ProductInfo></c:ProductLine>
        End If

        Dim mode As String = If(request.<c:mode>.Value, "aps")
        Dim products As IEnumerable(Of XElement) = Catalog.<c:ProductLine>.Where(Function(line) mode = "aps" OrElse line.<c:Mode>.Value = mode OrElse
                                                                                     (mode = "video" AndAlso (line.<c:Mode>.Value = "dvd" OrElse line.<c:Mode>.Value = "vhs"))).<c:Details>
        Dim found As IEnumerable(Of XElement)
        If TextSearches.ContainsKey(operation) Then
            Dim search As String() = TextSearches(operation)
            found = products.Where(Function(d) HasText(d, search(1), request.Elements(GetXmlNamespace(c) + search(0)).Single().Value))
        Else
            Select Case operation
                Case "AsinSearchRequest"
                    Dim asins As String() = request.<c:asin>.Value.Split(","c).Select(Function(a) a.Trim()).ToArray()
                    found = products.Where(Function(d) asins.Contains(d.<c:Asin>.Value))
                Case "UpcSearchRequest"
                    found = products.Where(Function(d) d.<c:Upc>.Value = request.<c:upc>.Value)
                Case "BrowseNodeSearchRequest"
                    found = products.Where(Function(d) d.<c:BrowseList>.<c:BrowseNode>.<c:BrowseId>.Any(Function(id) id.Value = request.<c:browse_node>.Value) AndAlso
                                               (request.<c:keywords>.Value Is Nothing OrElse HasText(d, "ProductName", request.<c:keywords>.Value)))
                Case "SimilaritySearchRequest"
                    Dim similar = products.Where(Function(d) d.<c:Asin>.Value = request.<c:asin>.Value).<c:SimilarProducts>.<c:string>.Select(Function(s) s.Value).ToList()
                    found = products.Where(Function(d) similar.Contains(d.<c:Asin>.Value))
                Case Else
                    Throw New NotSupportedException("Unknown operation " & operation)
            End Select
        End If
        Return ProductInfo(found.ToList(), request.<c:page>.Value, heavy)
    End Function

    Private Function HasText(ByVal product As XElement, ByVal field As String, ByVal text As String) As Boolean
        Return product.Elements(GetXmlNamespace(c) + field).DescendantNodes().OfType(Of XText)().Any(
            Function(t) t.Value.IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0)
    End Function

    ''' <summary>Totals and the products of the page asked for (all of them when no page is sent), lite or heavy.</summary>
    Private Function ProductInfo(ByVal found As List(Of XElement), ByVal page As String, ByVal heavy As Boolean) As XElement()
        Dim shown As IEnumerable(Of XElement) = found
        If page IsNot Nothing Then shown = found.Skip((Math.Max(CInt(page), 1) - 1) * PageSize).Take(PageSize)
        Return {<c:TotalResults><%= found.Count %></c:TotalResults>, <c:TotalPages><%= (found.Count + PageSize - 1) \ PageSize %></c:TotalPages>,
                <c:Details><%= shown.Select(Function(d) New XElement(d.Name, d.Elements().Where(Function(e) heavy OrElse LiteFields.Contains(e.Name.LocalName)))) %></c:Details>}
    End Function

    Private Function CartAnswer(ByVal operation As String, ByVal request As XElement) As XElement()
        Dim cartId As String = request.<c:CartId>.Value
        If cartId Is Nothing AndAlso operation = "AddShoppingCartItemsRequest" Then
            cartId = Guid.NewGuid().ToString("N")
            Carts(cartId) = New Dictionary(Of String, Int32)
        ElseIf cartId Is Nothing OrElse Not Carts.ContainsKey(cartId) OrElse request.<c:HMAC>.Value <> Hmac(cartId) Then
            Throw New InvalidOperationException("Unknown cart or wrong HMAC")
        End If
        Dim cart As Dictionary(Of String, Int32) = Carts(cartId)
        Select Case operation
            Case "AddShoppingCartItemsRequest"
                For Each item As XElement In request.<c:Items>.<c:AddItem>
                    If Not Catalog...<c:Asin>.Any(Function(a) a.Value = item.<c:Asin>.Value) Then Throw New ArgumentException("No product has ASIN " & item.<c:Asin>.Value)
                    cart(item.<c:Asin>.Value) = CInt(item.<c:Quantity>.Value)
                Next
            Case "ClearShoppingCartRequest"
                cart.Clear()
        End Select
        Return {<c:CartId><%= cartId %></c:CartId>, <c:HMAC><%= Hmac(cartId) %></c:HMAC>,
                <c:Items><%= From line In cart Select <c:Item><c:ProductName><%= Catalog...<c:Details>.First(Function(d) d.<c:Asin>.Value = line.Key).<c:ProductName>.Value %></c:ProductName>
                                                                     <c:Quantity><%= line.Value %></c:Quantity></c:Item> %></c:Items>}
    End Function

    Private Function Hmac(ByVal cartId As String) As String
        Return Convert.ToBase64String(CartKey.ComputeHash(Text.Encoding.UTF8.GetBytes(cartId)))
    End Function

End Module
