#Region "Imports"
Imports System.Web.HttpServerUtility
Imports System.Web.HttpContext
Imports System.Web.UI.Page
Imports System.Web.HttpApplication
#End Region

''' <summary>
'''		Collection of static functions that are useed for searching through amazon's web service.
'''		Each of the search calls returns a ProductCollection object.  These are strictly functions used
'''		to retrieve information from Amazon.com, the actual search request is done on the Amason server;
''' </summary>
Public Class AmazonWebServices3
    ''' <summary>
    ''' Private so the class is used only through its shared members.
    ''' </summary>
    Private Sub New()
        'This Class cannot be instantiated
    End Sub

    ''' <summary>
    ''' Sent as devtag on every search and cart request in this class.
    ''' </summary>
    Private Const DEVELOPERKEY As String = "YOUR_DEVELOPER_TOKEN"
#Region " Private Methods "

    ''' <history>Moved Product Line here so shared and added Music, Video and Manufacture Classes</history>
    Public Shared ReadOnly Property DisplayProductLine() As DataTable
        Get

            ' A new table is built on every read, so a caller can bind or modify it without
            ' affecting other readers. The id column is typed String, so each integer literal
            ' below is stored as its string form, for example 4 becomes "4".
            Dim dt As New DataTable("AmazonProductLine")
            dt.Columns.Add("id", Type.GetType("System.String"))
            dt.Columns.Add("DisplayName", Type.GetType("System.String"))
            Dim newrow As DataRow = dt.NewRow
            newrow("id") = 1
            newrow("DisplayName") = "All Products"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 2
            newrow("DisplayName") = "Apparel"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 3
            newrow("DisplayName") = "Baby"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 4
            newrow("DisplayName") = "Books"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 5
            newrow("DisplayName") = "Camera & Photo"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 6
            newrow("DisplayName") = "Classical Music"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 7
            newrow("DisplayName") = "PC Hardware"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 8
            newrow("DisplayName") = "Video Games"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 9
            newrow("DisplayName") = "DVD"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 10
            newrow("DisplayName") = "Electronics"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 11
            newrow("DisplayName") = "Garden"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 12
            newrow("DisplayName") = "Kitchen"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 13
            newrow("DisplayName") = "Magazines"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 14
            newrow("DisplayName") = "Office Products"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 15
            newrow("DisplayName") = "Popular Music"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 16
            newrow("DisplayName") = "Software"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 17
            newrow("DisplayName") = "Toys & Games"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 18
            newrow("DisplayName") = "Tools & Hardware"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            ' No row uses id 19. The list goes from 18 straight to 20.
            newrow("id") = 20
            newrow("DisplayName") = "VHS"
            dt.Rows.Add(newrow)
            newrow = Nothing

            Return dt
        End Get
    End Property

    ''' <history>Moved Music here so useful to all</history>
    Public Shared ReadOnly Property DisplayMusicProductLine() As DataTable
        Get
            ' This table has the same name, AmazonProductLine, as the other product-line tables.
            ' Two of them cannot be added to one DataSet, because DataSet table names must be
            ' unique.
            Dim dt As New DataTable("AmazonProductLine")
            dt.Columns.Add("id", Type.GetType("System.String"))
            dt.Columns.Add("DisplayName", Type.GetType("System.String"))

            Dim newrow As DataRow = dt.NewRow
            newrow("id") = 6
            newrow("DisplayName") = "Classical Music"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 15
            newrow("DisplayName") = "Popular Music"
            dt.Rows.Add(newrow)
            newrow = Nothing


            Return dt
        End Get
    End Property

    ''' <history>Moved Manufacture here so useful to all</history>
    Public Shared ReadOnly Property DisplayManufacturerProductLine() As DataTable
        Get
            ' Rows are in alphabetical display order, not id order, so a drop-down bound to this
            ' table lists them that way.
            Dim dt As New DataTable("AmazonProductLine")
            dt.Columns.Add("id", Type.GetType("System.String"))
            dt.Columns.Add("DisplayName", Type.GetType("System.String"))

            Dim newrow As DataRow = dt.NewRow
            newrow("id") = 5
            newrow("DisplayName") = "Camera & Photo"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 10
            newrow("DisplayName") = "Electronics"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 12
            newrow("DisplayName") = "Kitchen"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 7
            newrow("DisplayName") = "PC Hardware"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 16
            newrow("DisplayName") = "Software"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 8
            newrow("DisplayName") = "Video Games"
            dt.Rows.Add(newrow)
            newrow = Nothing

            Return dt
        End Get
    End Property

    ''' <history>Moved Video here so useful to all</history>
    Public Shared ReadOnly Property DisplayVideoProductLine() As DataTable
        Get
            Dim dt As New DataTable("AmazonProductLine")
            dt.Columns.Add("id", Type.GetType("System.String"))
            dt.Columns.Add("DisplayName", Type.GetType("System.String"))

            ' Rows appear in this order: the id 100 entry first, then DVD, then VHS.
            Dim newrow As DataRow = dt.NewRow
            newrow("id") = 100
            newrow("DisplayName") = "All Video"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 9
            newrow("DisplayName") = "DVD"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 20
            newrow("DisplayName") = "VHS"
            dt.Rows.Add(newrow)
            newrow = Nothing

            Return dt
        End Get
    End Property

    ''' <history>Moved type here so useful in all</history>
    Public Shared ReadOnly Property DisplaySearchTypes() As DataTable
        Get
            ' Two rows, Lite with id "1" and Heavy with id "2". The ids are strings like in the
            ' product-line tables.
            Dim dt As New DataTable("AmazonSearchTypes")
            dt.Columns.Add("id", Type.GetType("System.String"))
            dt.Columns.Add("DisplayName", Type.GetType("System.String"))

            Dim newrow As DataRow = dt.NewRow
            newrow("id") = 1
            newrow("DisplayName") = "Lite"
            dt.Rows.Add(newrow)
            newrow = Nothing
            newrow = dt.NewRow
            newrow("id") = 2
            newrow("DisplayName") = "Heavy"
            dt.Rows.Add(newrow)
            newrow = Nothing

            Return dt
        End Get
    End Property

    ''' <summary>
    ''' Appends one AmazonProduct per entry in Details, in the order the service returned them, and
    ''' never clears results first. BlendedSearch relies on that when it calls this once per product
    ''' line on the same collection. A Nothing Details array throws to the caller. If a later entry
    ''' throws, the products already added stay in results.
    ''' </summary>
    Private Shared Sub PopulateResultsList(ByVal amazonResults As com.amazon.soap.ProductInfo, ByVal results As AmazonProductCollection, ByVal searchType As AmazonSearchType)

        Dim i As Int32 = 0
        Dim detail As com.amazon.soap.Details
        Dim productResult As AmazonProduct

        For i = 0 To amazonResults.Details.Length - 1
            detail = amazonResults.Details(i)
            productResult = New AmazonProduct()

            productResult.URL = detail.Url
            productResult.Asin = detail.Asin
            productResult.ProductName = detail.ProductName
            productResult.Catalog = detail.Catalog
            productResult.Artists = detail.Artists
            productResult.Authors = detail.Authors
            productResult.ReleaseDate = detail.ReleaseDate
            productResult.Manufacturer = detail.Manufacturer
            productResult.ImageURLLarge = detail.ImageUrlLarge
            productResult.ImageURLMedium = detail.ImageUrlMedium
            productResult.ImageURLSmall = detail.ImageUrlSmall
            productResult.ListPrice = detail.ListPrice
            productResult.OurPrice = detail.OurPrice
            productResult.Status = detail.Status

            ' In the case of lite set, stop here.
            If searchType = AmazonSearchType.Heavy Then

                ' Reached only for Heavy. Lite, and any value other than Heavy, keeps just the
                ' base fields copied above.
                productResult.Accessories = detail.Accessories
                productResult.AgeGroup = detail.AgeGroup
                productResult.Availability = detail.Availability
            
                ' A missing or empty browse list is skipped, so PopulateBrowseList is only called
                ' with at least one entry.
                If (detail.BrowseList IsNot Nothing) AndAlso (detail.BrowseList.Length > 0) Then
                    productResult.PopulateBrowseList(detail.BrowseList)
                End If

                productResult.Directors = detail.Directors
                productResult.Distributor = detail.Distributor
                productResult.Encoding = detail.Encoding
                productResult.EsrbRating = detail.EsrbRating
                productResult.Features = detail.Features
                productResult.ISBN = detail.Isbn
                productResult.Media = detail.Media
                productResult.MpaaRating = detail.MpaaRating
                productResult.Mpn = detail.Mpn
                productResult.NumMedia = detail.NumMedia
                productResult.Platforms = detail.Platforms
                productResult.Publisher = detail.Publisher
                productResult.ReadingLevel = detail.ReadingLevel

                If detail.Reviews IsNot Nothing Then
                    ' The average and total ratings are copied only when at least one customer
                    ' review is present. Otherwise they keep the defaults AmazonProduct gives
                    ' them, so a zero or empty rating can mean that no reviews came back.
                    If detail.Reviews.CustomerReviews IsNot Nothing AndAlso detail.Reviews.CustomerReviews.Length > 0 Then
                        productResult.AverageCustomerRating = detail.Reviews.AvgCustomerRating
                        productResult.TotalCustomerRating = detail.Reviews.TotalCustomerReviews
                        productResult.PopulateReviews(detail.Reviews.CustomerReviews)
                    End If
                End If

                productResult.SalesRank = detail.SalesRank
                productResult.SimilarProductIDs = detail.SimilarProducts
                productResult.Starring = detail.Starring
                productResult.TheatricalReleaseDate = detail.TheatricalReleaseDate

                ' A missing or empty track list is skipped, so PopulateTracks is only called with
                ' at least one entry.
                If (detail.Tracks IsNot Nothing) AndAlso (detail.Tracks.Length > 0) Then
                    productResult.PopulateTracks(detail.Tracks)
                End If

                productResult.UPC = detail.Upc

            End If

            results.Add(productResult)
            productResult = Nothing
            detail = Nothing
        Next

    End Sub

    Private Shared Function ItemsToStringArray(ByVal items() As com.amazon.soap.Item) As String()

        ' An upper bound of Length - 1 gives a zero-length array when the item list is empty, so
        ' an empty cart yields an empty array rather than Nothing. A Nothing item list throws
        ' here, and each cart method's catch turns that into Nothing.
        Dim cartItems(items.Length - 1) As String

        For i As Int32 = 0 To items.Length - 1
            ' Each entry is the product name, a space, a dash, a space and the quantity. A product
            ' named Lamp with quantity 3 becomes "Lamp - 3".
            cartItems(i) = items(i).ProductName & " - " & items(i).Quantity
        Next

        Return cartItems

    End Function

#End Region

#Region " Public Methods "

    ''' <summary>
    '''		Performns an Actor search on Amazon's web servers.  Only valid for the "DVD" and 
    '''		"VHS" catalog.
    ''' </summary>
    ''' <param name="actorName">Name of the Actor you wish to search for</param>
    ''' <param name="searchMode">Use 'AmazonVideoProductLine' to specify the search</param>
    ''' <param name="amazonAssociateID">Amazon's affilatiate ID, you get this from signing up</param>
    ''' <param name="searchType">Use 'AmazonSearchType' to specify the search type.</param>
    ''' <param name="page">Amazon's pagination is controled one page at time</param>
    ''' <param name="totalPages"></param>
    ''' <param name="totalResults"></param>
    ''' <returns>An 'AmazonProductCollection' containing the search results</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function ActorSearch(ByVal actorName As String, _
                                       ByVal searchMode As AmazonVideoProductLine, _
                                       ByVal amazonAssociateID As String, _
                                       ByVal searchType As AmazonSearchType, _
                                       ByVal page As Int32, _
                                       ByRef totalPages As Int32, _
                                       ByRef totalResults As Int32) As AmazonProductCollection

        ' Each call builds its own service proxy and request objects, so no state carries over
        ' from one search to the next.
        Dim request As com.amazon.soap.ActorRequest
        Dim searchItem As com.amazon.soap.AmazonSearchService

        Dim result As AmazonProductCollection = New AmazonProductCollection()
        Dim productResults As com.amazon.soap.ProductInfo

        searchItem = New com.amazon.soap.AmazonSearchService()
        request = New com.amazon.soap.ActorRequest()

        ' Every request carries the class-wide developer key as devtag and the caller's associate
        ' ID as tag.
        request.devtag = DEVELOPERKEY
        request.tag = amazonAssociateID

        ' Any searchType other than Heavy is sent as lite. This agrees with PopulateResultsList,
        ' which copies only the base fields for anything but Heavy.
        Select Case searchType
            Case AmazonSearchType.Heavy
                request.type = "heavy"
            Case AmazonSearchType.Lite
                request.type = "lite"
            Case Else
                request.type = "lite"
        End Select

        ' A searchMode that matches none of these cases leaves mode unset on the request.
        Select Case searchMode
            Case AmazonVideoProductLine.DVD
                request.mode = "dvd"
            Case AmazonVideoProductLine.VHS
                request.mode = "vhs"
            Case AmazonVideoProductLine.Video
                request.mode = "video"
        End Select

        request.actor = actorName
        request.page = page

        ' Every failure here is thrown on to the caller. That covers the service call, the count
        ' conversions and the result copying, so an error is never taken for a search with no
        ' matches.
        Try
            productResults = searchItem.ActorSearchRequest(request)

            ' totalPages is assigned before totalResults. If the second conversion fails,
            ' totalPages is already updated while totalResults keeps the caller's value. If the
            ' call itself fails, both keep the caller's values.
            totalPages = CType(productResults.TotalPages, Integer)
            totalResults = CType(productResults.TotalResults, Integer)

            PopulateResultsList(productResults, result, searchType)

            productResults = Nothing

        Catch ex As Exception
            Throw
        End Try

        request = Nothing

        searchItem = Nothing

        Return result

    End Function

    ''' <summary>
    '''  'ArtistSearch' performs an Artist search on Amazon's web servers.  Only valid for the 'Classical Music'
    '''  and 'Music' catalogs.
    ''' </summary>
    ''' <param name="artistName">Name of the artist you are looking for</param>
    ''' <param name="searchMode">ENUM to specify the classifcation of search</param>
    ''' <param name="amazonAssociateID">Your Amazon Associate ID</param>
    ''' <param name="searchType">ENUM to specificy the amount of information you want returned</param>
    ''' <param name="page">Amazon's pagination is controled one page at time</param>
    ''' <param name="totalPages"></param>
    ''' <param name="totalResults"></param>
    ''' <returns>An 'AmazonProductCollection'containing the search results</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function ArtistSearch(ByVal artistName As String, _
                                        ByVal searchMode As AmazonMusicProductLine, _
                                        ByVal amazonAssociateID As String, _
                                        ByVal searchType As AmazonSearchType, _
                                        ByVal page As Int32, _
                                        ByRef totalPages As Int32, _
                                        ByRef totalResults As Int32) As AmazonProductCollection

        ' Same pattern as ActorSearch: a fresh proxy and request on every call, with errors
        ' thrown on to the caller.
        Dim request As com.amazon.soap.ArtistRequest
        Dim searchItem As com.amazon.soap.AmazonSearchService
        Dim result As AmazonProductCollection = New AmazonProductCollection
        Dim productResults As com.amazon.soap.ProductInfo

        searchItem = New com.amazon.soap.AmazonSearchService()
        request = New com.amazon.soap.ArtistRequest()

        request.devtag = DEVELOPERKEY
        request.tag = amazonAssociateID

        ' Anything other than Heavy is sent as lite.
        Select Case searchType
            Case AmazonSearchType.Heavy
                request.type = "heavy"
            Case AmazonSearchType.Lite
                request.type = "lite"
            Case Else
                request.type = "lite"
        End Select

        ' A searchMode other than Classical or Music leaves mode unset.
        Select Case searchMode
            Case AmazonMusicProductLine.Classical
                request.mode = "classical"
            Case AmazonMusicProductLine.Music
                request.mode = "music"
        End Select

        request.artist = artistName
        request.page = page

        ' A failure is thrown on to the caller, and the totals keep their previous values unless
        ' already assigned.
        Try

            productResults = searchItem.ArtistSearchRequest(request)

            totalPages = CType(productResults.TotalPages, Integer)
            totalResults = CType(productResults.TotalResults, Integer)

            PopulateResultsList(productResults, result, searchType)

            productResults = Nothing

        Catch ex As Exception
            Throw
        End Try

        request = Nothing

        searchItem = Nothing

        Return result

    End Function

    ''' <summary>
    ''' Performs an Asin or Isbn search of Amazon's web service.
    ''' </summary>
    ''' <param name="asinIsbn">The Asin or Isbn (comma separated)</param>
    ''' <param name="amazonAssociateID">Your Amazon Associate ID</param>
    ''' <param name="searchType">ENUM to sepcificty the amount of returned information you want</param>
    ''' <returns>An 'AmazonProductCollection' containing the 'AmazonProduct' information</returns>
    ''' <remarks>DO NOT Modify without testing or consult unless you know what you are doing:! When passing back a "collection" of products from Amazon
    ''' expect the items in "collection" to be an array of item objects
    ''' </remarks>
    Public Shared Function AsinIsbnSearch(ByVal asinIsbn As String, _
                                          ByVal amazonAssociateID As String, _
                                          ByVal searchType As AmazonSearchType) As AmazonProductCollection

        ' Unlike the paged searches, this takes no page and reports no totals. The whole
        ' comma-separated list goes out in one request.
        Dim request As com.amazon.soap.AsinRequest
        Dim searchItem As com.amazon.soap.AmazonSearchService
        Dim result As AmazonProductCollection = New AmazonProductCollection()
        Dim productResults As com.amazon.soap.ProductInfo

        searchItem = New com.amazon.soap.AmazonSearchService()
        request = New com.amazon.soap.AsinRequest()

        request.devtag = DEVELOPERKEY
        request.tag = amazonAssociateID

        Select Case searchType
            Case AmazonSearchType.Heavy
                request.type = "heavy"
            Case AmazonSearchType.Lite
                request.type = "lite"
            Case Else
                request.type = "lite"
        End Select

        ' The string is passed through unchanged, so the separators must be commas.
        request.asin = asinIsbn

        ' Errors are thrown on to the caller, so an empty collection means no match.
        Try

            productResults = searchItem.AsinSearchRequest(request)

            PopulateResultsList(productResults, result, searchType)

            productResults = Nothing

        Catch ex As Exception
            Throw
        End Try

        request = Nothing

        searchItem = Nothing

        Return result

    End Function

    ''' <summary>
    '''		Performns an Author search on Amazon's web servers.  Only valid for the "Books" catalog.
    ''' </summary>
    ''' <param name="authorName">Name of the author you are looking for</param>
    ''' <param name="amazonAssociateID">Your Amazon Associate ID</param>
    ''' <param name="searchType">ENUM to determine specifiy how much information you want returned</param>
    ''' <param name="page">Amazon's pagination is controled one page at time</param>
    ''' <param name="totalPages"></param>
    ''' <param name="totalResults"></param>
    ''' <returns>An 'AmazonProductCollection' containing the search results</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function AuthorSearch(ByVal authorName As String, _
                                        ByVal amazonAssociateID As String, _
                                        ByVal searchType As AmazonSearchType, _
                                        ByVal page As Int32, _
                                        ByRef totalPages As Int32, _
                                        ByRef totalResults As Int32) As AmazonProductCollection

        Dim request As com.amazon.soap.AuthorRequest
        Dim searchItem As com.amazon.soap.AmazonSearchService
        Dim result As AmazonProductCollection = New AmazonProductCollection
        Dim productResults As com.amazon.soap.ProductInfo

        searchItem = New com.amazon.soap.AmazonSearchService()
        request = New com.amazon.soap.AuthorRequest()

        request.devtag = DEVELOPERKEY
        request.tag = amazonAssociateID

        Select Case searchType
            Case AmazonSearchType.Heavy
                request.type = "heavy"
            Case AmazonSearchType.Lite
                request.type = "lite"
            Case Else
                request.type = "lite"
        End Select

        ' Mode is fixed to books, so the caller cannot pick another catalog.
        request.mode = "books"
        request.author = authorName
        request.page = page

        ' A failure is thrown on to the caller, and the totals keep their previous values unless
        ' already assigned.
        Try

            productResults = searchItem.AuthorSearchRequest(request)

            totalPages = CType(productResults.TotalPages, Integer)
            totalResults = CType(productResults.TotalResults, Integer)

            PopulateResultsList(productResults, result, searchType)

            productResults = Nothing

        Catch ex As Exception
            Throw
        End Try

        request = Nothing

        searchItem = Nothing

        Return result

    End Function

    ''' <summary>
    '''		Performns an Blended search on Amazon's web servers.
    '''		
    '''		This is a lite search.  This command returns 128 results for each of the product lines.  
    '''		Each line is returned in the order in which it is specified.  
    ''' </summary>
    ''' <param name="keyword">A title of a movie or some text that you want to search for.</param>
    ''' <param name="amazonAssociateID">Your Amazon Associate ID</param>
    ''' <param name="searchType">ENUM to specify the amount of information you want returned.  However if you use the heavy search, take note that the collection that will be returned will be 5000 items. Even with the lite search the collection size is 1280.</param>
    ''' <returns>An 'AmazonProductCollection' containing the search results</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function BlendedSearch(ByVal keyword As String, _
                                         ByVal amazonAssociateID As String, _
                                         ByVal searchType As AmazonSearchType) As AmazonProductCollection

        Dim searchItem As com.amazon.soap.AmazonSearchService
        Dim request As com.amazon.soap.BlendedRequest
        Dim result As AmazonProductCollection = New AmazonProductCollection
        Dim productResults() As com.amazon.soap.ProductLine
        Dim productResult As com.amazon.soap.ProductLine

        searchItem = New com.amazon.soap.AmazonSearchService()
        request = New com.amazon.soap.BlendedRequest()

        request.devtag = DEVELOPERKEY
        request.tag = amazonAssociateID

        Select Case searchType
            Case AmazonSearchType.Heavy
                request.type = "heavy"
            Case AmazonSearchType.Lite
                request.type = "lite"
            Case Else
                request.type = "lite"
        End Select

        ' Here we set the meat of our search request
        request.blended = keyword
        ' Request.mode can not be specified...

        Try

            ' This request takes no page and reports no totals. The full result set for every line
            ' arrives in one response.
            productResults = searchItem.BlendedSearchRequest(request)

            ' Each product line's results are appended in the order the service returns the lines,
            ' so one collection mixes catalogs. If any line fails, the whole search throws.
            For Each productResult In productResults

                PopulateResultsList(productResult.ProductInfo, result, searchType)

            Next

            productResults = Nothing

        Catch ex As Exception
            Throw
        End Try

        request = Nothing

        searchItem = Nothing

        Return result

    End Function

    ''' <summary>
    '''		Performns an BrowseNode or BrowseNode specific searchn Amazon's web servers.  Only valid for
    '''		the "Books" and "Music" catalog.
    ''' </summary>
    ''' <param name="browseNodeID">Browse Node ID</param>
    ''' <param name="productLine">Specify the ProductLine via the 'Globals.AmazonProductLine' enumerated type.</param>
    ''' <param name="amazonAssociateID">Your Amazon Associate ID</param>
    ''' <param name="searchType">ENUM to specify the amount of information you wish returned</param>
    ''' <param name="page">Amazon's pagination is controled one page at time</param>
    ''' <param name="totalPages"></param>
    ''' <param name="totalResults"></param>
    ''' <returns>An 'AmazonProductCollection' containing the search results</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function BrowseNodeSearch(ByVal browseNodeID As Int32, _
                                            ByVal productLine As AmazonProductLine, _
                                            ByVal amazonAssociateID As String, _
                                            ByVal searchType As AmazonSearchType, _
                                            ByVal page As Int32, _
                                            ByRef totalPages As Int32, _
                                            ByRef totalResults As Int32) As AmazonProductCollection

        ' Passes an empty keyword so that BrowseNodeWithKeywordSearch leaves keywords unset and
        ' searches the node alone.
        Return BrowseNodeWithKeywordSearch("", _
                                           browseNodeID, _
                                           productLine, _
                                           amazonAssociateID, _
                                           searchType, _
                                           page, _
                                            totalPages, _
                                            totalResults)

    End Function

    ''' <summary>
    '''		Performns an BrowseNode having a filter specific searchn Amazon's web servers.  Only valid for
    '''		the "Books" and "Music" catalog.
    ''' </summary>
    ''' <param name="keyword">A title of movie or a keyword that you want to filter out the results with</param>
    ''' <param name="browseNodeID">Browse Node ID</param>
    ''' <param name="productLine">Specify the ProductLine via the 'Globals.AmazonProductLine' enumerated type.</param>
    ''' <param name="amazonAssociateID">Your Amazon Associate ID</param>
    ''' <param name="searchType">ENUM to specify the amount of information you wish returned</param>
    ''' <param name="page">Amazon's pagination is controled one page at time</param>
    ''' <param name="totalPages"></param>
    ''' <param name="totalResults"></param>
    ''' <returns>An 'AmazonProductCollection' containing the search results</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function BrowseNodeWithKeywordSearch(ByVal keyword As String, _
                                                       ByVal browseNodeID As Int32, _
                                                       ByVal productLine As AmazonProductLine, _
                                                       ByVal amazonAssociateID As String, _
                                                       ByVal searchType As AmazonSearchType, _
                                                       ByVal page As Int32, _
                                                       ByRef totalPages As Int32, _
                                                       ByRef totalResults As Int32) As AmazonProductCollection

        ' Shared implementation for BrowseNodeSearch and keyword-filtered node searches.
        Dim searchItem As com.amazon.soap.AmazonSearchService
        Dim request As com.amazon.soap.BrowseNodeRequest
        Dim result As AmazonProductCollection = New AmazonProductCollection
        Dim productResults As com.amazon.soap.ProductInfo

        searchItem = New com.amazon.soap.AmazonSearchService()
        request = New com.amazon.soap.BrowseNodeRequest()

        request.devtag = DEVELOPERKEY
        request.tag = amazonAssociateID

        Select Case searchType
            Case AmazonSearchType.Heavy
                request.type = "heavy"
            Case AmazonSearchType.Lite
                request.type = "lite"
            Case Else
                request.type = "lite"
        End Select

        ' This mapping matches the one in KeywordSearch, and the two must be changed together.
        ' ToolsAndHardware is sent as universal. An AmazonProductLine value not listed here leaves
        ' mode unset.
        Select Case productLine
            Case AmazonProductLine.AllProducts
                request.mode = "aps"
            Case AmazonProductLine.Apparel
                request.mode = "apparel"
            Case AmazonProductLine.Baby
                request.mode = "baby"
            Case AmazonProductLine.Books
                request.mode = "books"
            Case AmazonProductLine.Classical
                request.mode = "classical"
            Case AmazonProductLine.DVD
                request.mode = "dvd"
            Case AmazonProductLine.Electronics
                request.mode = "electronics"
            Case AmazonProductLine.Garden
                request.mode = "garden"
            Case AmazonProductLine.Kitchen
                request.mode = "kitchen"
            Case AmazonProductLine.Magazines
                request.mode = "magazines"
            Case AmazonProductLine.Music
                request.mode = "music"
            Case AmazonProductLine.OfficeProducts
                request.mode = "office-products"
            Case AmazonProductLine.PcHardware
                request.mode = "pc-hardware"
            Case AmazonProductLine.Photo
                request.mode = "photo"
            Case AmazonProductLine.Software
                request.mode = "software"
            Case AmazonProductLine.Toys
                request.mode = "toys"
            Case AmazonProductLine.Travel
                request.mode = "travel"
            Case AmazonProductLine.ToolsAndHardware
                request.mode = "universal" ' hardware and tools
            Case AmazonProductLine.VHS
                request.mode = "vhs"
            Case AmazonProductLine.VideoGames
                request.mode = "videogames"
            Case AmazonProductLine.WirelessPhones
                request.mode = "wireless-phones"
        End Select

        ' Here we set the meat of our search request
        request.browse_node = browseNodeID
        request.page = page

        ' U can search for a keyword under a browse node id
        If keyword.Trim.Length > 0 Then
            ' Reached only when keyword holds non-blank text, so blank or whitespace-only keywords
            ' are never sent. A Nothing keyword throws NullReferenceException to the caller at the
            ' Trim in the test above.
            request.keywords = keyword
        End If

        ' A failure is thrown on to the caller, and the totals keep their previous values unless
        ' already assigned.
        Try

            productResults = searchItem.BrowseNodeSearchRequest(request)

            totalPages = CType(productResults.TotalPages, Integer)
            totalResults = CType(productResults.TotalResults, Integer)

            PopulateResultsList(productResults, result, searchType)

            productResults = Nothing

        Catch ex As Exception
            Throw
        End Try

        request = Nothing

        searchItem = Nothing

        Return result

    End Function

    ''' <summary>
    '''		Performns an Director or Director specific searchn Amazon's web servers.  Only valid for
    '''		the "DVD" or "VHS" catalog.
    ''' </summary>
    ''' <param name="directorName">Name of the director you are looking for</param>
    ''' <param name="searchMode">ENUM to specifiy the classfication of search to do</param>
    ''' <param name="amazonAssociateID">Your Amazon Associate ID</param>
    ''' <param name="searchType">ENUM to specify the amount of information you wish returned</param>
    ''' <param name="page">Amazon's pagination is controled one page at time</param>
    ''' <param name="totalPages"></param>
    ''' <param name="totalResults"></param>
    ''' <returns>An 'AmazonProductCollection' containing the search results</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function DirectorSearch(ByVal directorName As String, _
                                          ByVal searchMode As AmazonVideoProductLine, _
                                          ByVal amazonAssociateID As String, _
                                          ByVal searchType As AmazonSearchType, _
                                          ByVal page As Int32, _
                                          ByRef totalPages As Int32, _
                                          ByRef totalResults As Int32) As AmazonProductCollection

        ' Same pattern as ActorSearch, with the same three video modes.
        Dim request As com.amazon.soap.DirectorRequest
        Dim searchItem As com.amazon.soap.AmazonSearchService

        Dim result As AmazonProductCollection = New AmazonProductCollection
        Dim productResults As com.amazon.soap.ProductInfo

        searchItem = New com.amazon.soap.AmazonSearchService()
        request = New com.amazon.soap.DirectorRequest()

        request.devtag = DEVELOPERKEY
        request.tag = amazonAssociateID

        Select Case searchType
            Case AmazonSearchType.Heavy
                request.type = "heavy"
            Case AmazonSearchType.Lite
                request.type = "lite"
            Case Else
                request.type = "lite"
        End Select

        ' A searchMode outside these three cases leaves mode unset.
        Select Case searchMode
            Case AmazonVideoProductLine.DVD
                request.mode = "dvd"
            Case AmazonVideoProductLine.VHS
                request.mode = "vhs"
            Case AmazonVideoProductLine.Video
                request.mode = "video"
        End Select

        request.director = directorName
        request.page = page

        ' Errors are thrown on to the caller, and the totals keep their previous values unless
        ' already assigned.
        Try

            productResults = searchItem.DirectorSearchRequest(request)

            totalPages = CType(productResults.TotalPages, Integer)
            totalResults = CType(productResults.TotalResults, Integer)

            PopulateResultsList(productResults, result, searchType)

            productResults = Nothing

        Catch ex As Exception
            Throw
        End Try

        request = Nothing

        searchItem = Nothing

        Return result

    End Function

    ''' <summary>
    '''		Performns an 'Actor' search on Amazon's web servers.  Only valid for the "DVD" and "VHS" catagories
    ''' </summary>
    ''' <param name="keyword">A title of movie or a keyword that you want to filter out the results with</param>
    ''' <param name="productLine">Product line (catalog) to search for the item in</param>
    ''' <param name="amazonAssociateID">Amazon's affiliate ID. (formerly tag)</param>
    ''' <param name="searchType">Controls how verbose the results.</param>
    ''' <param name="page">Amazon's pagination is controled one page at time</param>
    ''' <param name="totalPages"></param>
    ''' <param name="totalResults"></param>
    ''' <returns>An 'AmazonProductCollection' containing the search results</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function KeywordSearch(ByVal keyword As String, _
                                         ByVal productLine As AmazonProductLine, _
                                         ByVal amazonAssociateID As String, _
                                         ByVal searchType As AmazonSearchType, _
                                         ByVal page As Int32, _
                                         ByRef totalPages As Int32, _
                                         ByRef totalResults As Int32) As AmazonProductCollection


        ' Same pattern as the other paged searches, using the full product-line mapping.
        Dim searchItem As com.amazon.soap.AmazonSearchService
        Dim request As com.amazon.soap.KeywordRequest
        Dim result As AmazonProductCollection = New AmazonProductCollection
        Dim productResults As com.amazon.soap.ProductInfo

        searchItem = New com.amazon.soap.AmazonSearchService()
        request = New com.amazon.soap.KeywordRequest()

        request.devtag = DEVELOPERKEY
        request.tag = amazonAssociateID

        Select Case searchType
            Case AmazonSearchType.Heavy
                request.type = "heavy"
            Case AmazonSearchType.Lite
                request.type = "lite"
            Case Else
                request.type = "lite"
        End Select

        ' This mapping matches BrowseNodeWithKeywordSearch and must be kept in step with it. An
        ' unlisted value leaves mode unset.
        Select Case productLine
            Case AmazonProductLine.AllProducts
                request.mode = "aps"
            Case AmazonProductLine.Apparel
                request.mode = "apparel"
            Case AmazonProductLine.Baby
                request.mode = "baby"
            Case AmazonProductLine.Books
                request.mode = "books"
            Case AmazonProductLine.Classical
                request.mode = "classical"
            Case AmazonProductLine.DVD
                request.mode = "dvd"
            Case AmazonProductLine.Electronics
                request.mode = "electronics"
            Case AmazonProductLine.Garden
                request.mode = "garden"
            Case AmazonProductLine.Kitchen
                request.mode = "kitchen"
            Case AmazonProductLine.Magazines
                request.mode = "magazines"
            Case AmazonProductLine.Music
                request.mode = "music"
            Case AmazonProductLine.OfficeProducts
                request.mode = "office-products"
            Case AmazonProductLine.PcHardware
                request.mode = "pc-hardware"
            Case AmazonProductLine.Photo
                request.mode = "photo"
            Case AmazonProductLine.Software
                request.mode = "software"
            Case AmazonProductLine.Toys
                request.mode = "toys"
            Case AmazonProductLine.Travel
                request.mode = "travel"
            Case AmazonProductLine.ToolsAndHardware
                request.mode = "universal" ' hardware and tools
            Case AmazonProductLine.VHS
                request.mode = "vhs"
            Case AmazonProductLine.VideoGames
                request.mode = "videogames"
            Case AmazonProductLine.WirelessPhones
                request.mode = "wireless-phones"
        End Select

        ' Here we set the meat of our search request
        request.keyword = keyword
        ' The page is passed as given. Reading totalPages from one call tells the caller how many
        ' pages exist for the next.
        request.page = page

        Try

            ' Rest the object is ready to invoke a call:)
            productResults = searchItem.KeywordSearchRequest(request)

            totalPages = CType(productResults.TotalPages, Integer)
            totalResults = CType(productResults.TotalResults, Integer)

            PopulateResultsList(productResults, result, searchType)

            productResults = Nothing

        Catch ex As Exception
            Throw
        End Try

        request = Nothing

        searchItem = Nothing

        Return result

    End Function

    ''' <summary>
    '''		Performns an Manufacturer or Manufacturer specific search on Amazon's web servers.  Only valid for
    '''		the "Electronics", "Kitchen", "Photo", "PCHardware", "Software", "Video Games" catalogs.
    ''' </summary>
    ''' <param name="manufacturerName">Name of the manufacturer you are looking for</param>
    ''' <param name="searchMode">ENUM to specify the classification of the search</param>
    ''' <param name="amazonAssociateID">Your amazon associate ID</param>
    ''' <param name="searchType">ENUM which specifies how much information you wish returned</param>
    ''' <param name="page">Amazon's pagination is controled one page at time</param>
    ''' <param name="totalPages"></param>
    ''' <param name="totalResults"></param>
    ''' <returns>An 'AmazonProductCollection' containing the search results</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function ManufacturerSearch(ByVal manufacturerName As String, _
                                              ByVal searchMode As AmazonManufacturerProductLine, _
                                              ByVal amazonAssociateID As String, _
                                              ByVal searchType As AmazonSearchType, _
                                              ByVal page As Int32, _
                                              ByRef totalPages As Int32, _
                                              ByRef totalResults As Int32) As AmazonProductCollection

        ' Same pattern as ActorSearch, limited to the six manufacturer catalogs.
        Dim request As com.amazon.soap.ManufacturerRequest
        Dim searchItem As com.amazon.soap.AmazonSearchService

        Dim result As AmazonProductCollection = New AmazonProductCollection
        Dim productResults As com.amazon.soap.ProductInfo

        searchItem = New com.amazon.soap.AmazonSearchService()
        request = New com.amazon.soap.ManufacturerRequest()

        request.devtag = DEVELOPERKEY
        request.tag = amazonAssociateID

        Select Case searchType
            Case AmazonSearchType.Heavy
                request.type = "heavy"
            Case AmazonSearchType.Lite
                request.type = "lite"
            Case Else
                request.type = "lite"
        End Select

        ' A searchMode outside these six cases leaves mode unset.
        Select Case searchMode
            Case AmazonManufacturerProductLine.Electronics
                request.mode = "electronics"
            Case AmazonManufacturerProductLine.Kitchen
                request.mode = "kitchen"
            Case AmazonManufacturerProductLine.PcHardware
                request.mode = "pc-hardware"
            Case AmazonManufacturerProductLine.Photo
                request.mode = "photo"
            Case AmazonManufacturerProductLine.Software
                request.mode = "software"
            Case AmazonManufacturerProductLine.VideoGames
                request.mode = "videogames"
        End Select

        request.manufacturer = manufacturerName
        request.page = page

        ' Errors are thrown on to the caller, and the totals keep their previous values unless
        ' already assigned.
        Try

            productResults = searchItem.ManufacturerSearchRequest(request)

            totalPages = CType(productResults.TotalPages, Integer)
            totalResults = CType(productResults.TotalResults, Integer)

            PopulateResultsList(productResults, result, searchType)

            productResults = Nothing

        Catch ex As Exception
            Throw
        End Try

        request = Nothing

        searchItem = Nothing

        Return result

    End Function

    ''' <summary>
    '''		Performns an Similarity search on Amazon's web servers.  Similarity Lite operates in 
    '''		"PowerShopper" mode and only searches in Electronics, PCHardware and Software.
    '''		This call cannot be used in POST mode.
    ''' </summary>
    ''' <param name="asin">The ASIN for an item to get another list of similar products</param>
    ''' <param name="amazonAssociateID">Your Amazon Associate ID</param>
    ''' <param name="searchType">ENUM to specify the amount of information you wanst to retrieve</param>
    ''' <returns>An 'AmazonProductCollection' containing the search results</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function SimilaritySearch(ByVal asin As String, _
                                            ByVal amazonAssociateID As String, _
                                            ByVal searchType As AmazonSearchType) As AmazonProductCollection

        ' Takes a single ASIN with no page and no totals.
        Dim request As com.amazon.soap.SimilarityRequest
        Dim searchItem As com.amazon.soap.AmazonSearchService
        Dim result As AmazonProductCollection = New AmazonProductCollection
        Dim productResults As com.amazon.soap.ProductInfo

        searchItem = New com.amazon.soap.AmazonSearchService()
        request = New com.amazon.soap.SimilarityRequest()

        request.devtag = DEVELOPERKEY
        request.tag = amazonAssociateID

        Select Case searchType
            Case AmazonSearchType.Heavy
                request.type = "heavy"
            Case AmazonSearchType.Lite
                request.type = "lite"
            Case Else
                request.type = "lite"
        End Select

        request.asin = asin

        Try

            ' Any failure here is thrown on to the caller.
            productResults = searchItem.SimilaritySearchRequest(request)
            PopulateResultsList(productResults, result, searchType)
            productResults = Nothing

        Catch ex As Exception
            Throw
        End Try

        request = Nothing

        searchItem = Nothing

        Return result

    End Function

    ''' <summary>
    '''		Performns an UPC search on Amazon's web servers.  Only valid for the 'Classical Music'
    '''		and 'Music' catalogs.
    ''' </summary>
    ''' <param name="upc">The one item you are looking for (need to get actual params, not documented)</param>
    ''' <param name="searchMode">ENUM to specify the classification of the search</param>
    ''' <param name="amazonAssociateID">Your Amazon Associate ID (formerly tag)</param>
    ''' <param name="searchType">ENUM which specifies how much information you wish returned</param>
    ''' <returns>An 'AmazonProductCollection' containing the search results</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function UPCSearch(ByVal upc As String, _
                                     ByVal searchMode As AmazonMusicProductLine, _
                                     ByVal amazonAssociateID As String, _
                                     ByVal searchType As AmazonSearchType) As AmazonProductCollection

        ' Takes a single UPC with no page and no totals.
        Dim request As com.amazon.soap.UpcRequest
        Dim searchItem As com.amazon.soap.AmazonSearchService

        Dim result As AmazonProductCollection = New AmazonProductCollection
        Dim productResults As com.amazon.soap.ProductInfo

        searchItem = New com.amazon.soap.AmazonSearchService()
        request = New com.amazon.soap.UpcRequest()

        request.devtag = DEVELOPERKEY
        request.tag = amazonAssociateID

        Select Case searchType
            Case AmazonSearchType.Heavy
                request.type = "heavy"
            Case AmazonSearchType.Lite
                request.type = "lite"
            Case Else
                request.type = "lite"
        End Select

        ' A searchMode other than Classical or Music leaves mode unset.
        Select Case searchMode
            Case AmazonMusicProductLine.Classical
                request.mode = "classical"
            Case AmazonMusicProductLine.Music
                request.mode = "music"
        End Select

        request.upc = upc

        ' Any failure here is thrown on to the caller.
        Try

            productResults = searchItem.UpcSearchRequest(request)

            PopulateResultsList(productResults, result, searchType)

            productResults = Nothing

        Catch ex As Exception
            Throw
        End Try

        request = Nothing

        searchItem = Nothing

        Return result

    End Function

#End Region

#Region " Utility & Convenience Functions "

    ''' <summary>
    '''		Convience function.
    '''		Does a Heavy search for an item with a given ASIN.  If found, it returns the 'AmazonProduct' object
    '''		that is assosciated with that search, otherwise it returns 'Nothing'.
    ''' </summary>
    ''' <param name="asin">The ASIN for the item you are looking for.</param>
    ''' <param name="amazonAssociateID">Your Amazon Associate ID</param>
    ''' <returns>An 'AmazonProduct' if an item match is found, 'Nothing' otherwise.</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function FindAmazonProduct(ByVal asin As String, _
                                             ByVal amazonAssociateID As String) As AmazonProduct

        Dim searchResults As AmazonProductCollection

        ' Perform the search
        searchResults = AsinIsbnSearch(asin, amazonAssociateID, AmazonSearchType.Heavy)

        ' Check to see if there is anything in the results list
        If searchResults.Count > 0 Then
            ' Only the first product is returned. A comma-separated asin that matches several
            ' items still yields a single product.
            Return searchResults.Item(0)
        Else
            ' Nothing means no match. A failed call throws from AsinIsbnSearch instead.
            Return Nothing
        End If

    End Function

#End Region

#Region " Shopping Cart Code "

    ''' <summary>
    '''		Convenience method to create a new Amazon shopping cart and add an item to it.
    '''		This call creates a new CartId and HMAC value.  This means there can only be one item
    '''		in the cart.  And it can not be empty upon return.
    ''' </summary>
    ''' <param name="asin">ASIN of the item to be added to the cart.</param>
    ''' <param name="qty">The initial quantity of the item.  If an item exists, this call can modify the quantity.</param>
    ''' <param name="amazonAssociateID">Your Amazon Associate ID</param>
    ''' <param name="cartID">'cartID' to be used with all subsequente operations on the cart.</param>
    ''' <param name="securityToken">'securityToken' to be used for all subsequente operations on the cart.</param>
    ''' <returns>Returns an array of items in the cart.</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function CreateNewShoppingCart(ByVal asin As String, _
                                                 ByVal qty As Int32, _
                                                 ByVal amazonAssociateID As String, _
                                                 ByRef cartID As String, _
                                                 ByRef securityToken As String) As String()

        Try

            Dim searchItem As com.amazon.soap.AmazonSearchService
            Dim tmpCart As com.amazon.soap.ShoppingCart
            Dim request As com.amazon.soap.AddShoppingCartItemsRequest
            Dim cartItems() As com.amazon.soap.AddItem


            searchItem = New com.amazon.soap.AmazonSearchService()
            request = New com.amazon.soap.AddShoppingCartItemsRequest()

            request.tag = amazonAssociateID
            request.devtag = DEVELOPERKEY

            ' Only one AddItem is sent per call, so adding several products takes one call each.
            ReDim cartItems(0)
            cartItems(0) = New com.amazon.soap.AddItem()

            cartItems(0).Asin = asin
            cartItems(0).Quantity = qty

            request.Items = cartItems

            ' No CartId or HMAC is set on this request, so the service starts a new cart. The
            ' CartId and HMAC it returns are what every later cart call in this class needs.
            tmpCart = searchItem.AddShoppingCartItemsRequest(request)

            ' cartID and securityToken are written before the items are converted. If
            ' ItemsToStringArray throws, the caller gets Nothing but still holds the new cart's
            ' CartId and HMAC.
            cartID = tmpCart.CartId
            securityToken = tmpCart.HMAC

            searchItem = Nothing

            Return ItemsToStringArray(tmpCart.Items)

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    '''		Convenience method to add or set an item or items in the cart.
    '''		This call needs 'cartID' and 'securityToken' in order to work.  If not the call will fail.
    ''' </summary>
    ''' <param name="asin">ASIN of the item to be added to the cart.</param>
    ''' <param name="qty">The initial quantity of the item.  If an item exists, this call can modify the quantity.</param>
    ''' <param name="amazonAssociateID">Your Amazon Associate ID</param>
    ''' <param name="cartID">'cartID' is required for this call.</param>
    ''' <param name="securityToken">'securityToken' is required for this call.</param>
    ''' <returns>Returns an array of items in the cart.</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function AddItemToExistingCart(ByVal asin As String, _
                                                 ByVal qty As Int32, _
                                                 ByVal amazonAssociateID As String, _
                                                 ByVal cartID As String, _
                                                 ByVal securityToken As String) As String()

        ' Any failure returns Nothing, including a service rejection or a cart that comes back
        ' with a Nothing item list.
        Try

            Dim searchItem As com.amazon.soap.AmazonSearchService
            Dim tmpCart As com.amazon.soap.ShoppingCart
            Dim request As com.amazon.soap.AddShoppingCartItemsRequest
            Dim cartItems() As com.amazon.soap.AddItem


            searchItem = New com.amazon.soap.AmazonSearchService()
            request = New com.amazon.soap.AddShoppingCartItemsRequest()

            ' CartId and HMAC must both come from an earlier call that created or returned this
            ' cart.
            request.CartId = cartID
            request.tag = amazonAssociateID
            request.devtag = DEVELOPERKEY
            request.HMAC = securityToken

            ReDim cartItems(0)
            cartItems(0) = New com.amazon.soap.AddItem()

            cartItems(0).Asin = asin
            cartItems(0).Quantity = qty

            request.Items = cartItems

            tmpCart = searchItem.AddShoppingCartItemsRequest(request)

            cartID = tmpCart.CartId
            securityToken = tmpCart.HMAC

            searchItem = Nothing

            Return ItemsToStringArray(tmpCart.Items)

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    '''		Convenience function to clear a given cart.
    '''		This call needs 'cartID' and 'securityToken' in order to work.  If not the call will fail.
    ''' </summary>
    ''' <param name="cartID">The cartID for the cart to be cleared.</param>
    ''' <param name="securityToken">The security key of the cart.</param>
    ''' <param name="amazonAssociateID">Your Amazon Associate ID</param>
    ''' <returns>Returns an array of items in the cart.  Should be empty, except when an error occurs.</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function ClearExistingCart(ByVal cartID As String, ByVal securityToken As String, ByVal amazonAssociateID As String) As String()

        ' Any exception, including a rejected CartId or HMAC, returns Nothing.
        Try

            Dim searchItem As com.amazon.soap.AmazonSearchService
            Dim tmpCart As com.amazon.soap.ShoppingCart
            Dim request As com.amazon.soap.ClearShoppingCartRequest


            searchItem = New com.amazon.soap.AmazonSearchService()
            request = New com.amazon.soap.ClearShoppingCartRequest()

            ' CartId and HMAC must be the pair returned when the cart was created.
            request.CartId = cartID
            request.tag = amazonAssociateID
            request.devtag = DEVELOPERKEY
            request.HMAC = securityToken

            tmpCart = searchItem.ClearShoppingCartRequest(request)

            searchItem = Nothing

            ' The returned cart is converted only when its item list is empty, which yields a
            ' zero-length array. If any item remains, Nothing is returned, so Nothing here means
            ' either that items are still in the cart or that the call failed.
            If tmpCart.Items.Length <= 0 Then
                Return ItemsToStringArray(tmpCart.Items)
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    '''		Convenience function to retrieve the contents of a given cart.
    '''		This call needs 'cartID' and 'securityToken' in order to work.  If not the call will fail.
    ''' </summary>
    ''' <param name="cartID">The cartID for the cart to be cleared</param>
    ''' <param name="securityToken">The security key of the given cart.</param>
    ''' <param name="amazonAssociateID">Your Amazon Associate ID</param>
    ''' <returns>Returns an array of items in the cart.</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function GetShoppingCart(ByVal cartID As String, ByVal securityToken As String, _
                                           ByVal amazonAssociateID As String) As String()

        ' Returns one "name - quantity" string per cart item. An empty cart gives an empty array,
        ' and any failure gives Nothing.
        Try

            Dim searchItem As com.amazon.soap.AmazonSearchService
            Dim tmpCart As com.amazon.soap.ShoppingCart
            Dim request As com.amazon.soap.GetShoppingCartRequest

            searchItem = New com.amazon.soap.AmazonSearchService()
            request = New com.amazon.soap.GetShoppingCartRequest()

            ' CartId and HMAC must be the pair returned when the cart was created.
            request.CartId = cartID
            request.tag = amazonAssociateID
            request.devtag = DEVELOPERKEY
            request.HMAC = securityToken

            tmpCart = searchItem.GetShoppingCartRequest(request)

            searchItem = Nothing

            Return ItemsToStringArray(tmpCart.Items)

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

#End Region

End Class
