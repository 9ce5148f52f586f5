''' <summary>
''' One product as a search returns it. PopulateResultsList copies the base fields for every search
''' and the rest for Heavy only; whatever it leaves keeps its default of zero or empty.
''' </summary>
Public Class AmazonProduct

    ''' <summary>
    ''' Strings start as "" and arrays start empty, so any field a search leaves unset reads as ""
    ''' or as an empty array, never Nothing. The lite test relies on this when it checks UPC and the
    ''' rating.
    ''' </summary>
    Public Property URL As String = ""
    Public Property Asin As String = ""
    Public Property ProductName As String = ""
    Public Property Catalog As String = ""
    Public Property Artists As String() = {}
    Public Property Authors As String() = {}
    Public Property ReleaseDate As String = ""
    Public Property Manufacturer As String = ""
    Public Property ImageURLLarge As String = ""
    Public Property ImageURLMedium As String = ""
    Public Property ImageURLSmall As String = ""
    Public Property ListPrice As String = ""
    Public Property OurPrice As String = ""
    Public Property Status As String = ""

    Public Property Accessories As String() = {}
    Public Property AgeGroup As String = ""
    Public Property Availability As String = ""
    Public Property Directors As String() = {}
    Public Property Distributor As String = ""
    Public Property Encoding As String = ""
    Public Property EsrbRating As String = ""
    Public Property Features As String() = {}
    Public Property ISBN As String = ""
    Public Property Media As String = ""
    Public Property MpaaRating As String = ""
    Public Property Mpn As String = ""
    Public Property NumMedia As String = ""
    Public Property Platforms As String() = {}
    Public Property Publisher As String = ""
    Public Property ReadingLevel As String = ""
    ''' <summary>
    ''' A Decimal left unset reads 0, which is what the lite test expects.
    ''' </summary>
    Public Property AverageCustomerRating As Decimal
    ''' <summary>
    ''' For a product with two reviews rated 5 and 4, the FindAmazonProduct test expects 2 here.
    ''' That makes this a count of reviews, not a sum of ratings.
    ''' </summary>
    Public Property TotalCustomerRating As Int32
    Public Property SalesRank As String = ""
    Public Property SimilarProductIDs As String() = {}
    Public Property Starring As String() = {}
    Public Property TheatricalReleaseDate As String = ""
    Public Property UPC As String = ""

    ''' <summary>
    ''' These start empty and change only through the Populate methods, so lite results give empty
    ''' Tracks, Reviews and BrowseList.
    ''' </summary>
    Private _browseList As com.amazon.soap.BrowseNode() = {}
    Private _reviews As com.amazon.soap.CustomerReview() = {}
    Private _tracks As com.amazon.soap.Track() = {}

    ''' <summary>The browse nodes PopulateBrowseList was handed.</summary>
    Public ReadOnly Property BrowseList() As com.amazon.soap.BrowseNode()
        Get
            Return _browseList
        End Get
    End Property

    ''' <summary>The customer reviews PopulateReviews was handed.</summary>
    Public ReadOnly Property Reviews() As com.amazon.soap.CustomerReview()
        Get
            Return _reviews
        End Get
    End Property

    ''' <summary>The tracks PopulateTracks was handed.</summary>
    Public ReadOnly Property Tracks() As com.amazon.soap.Track()
        Get
            Return _tracks
        End Get
    End Property

    Public Sub PopulateBrowseList(ByVal browseList() As com.amazon.soap.BrowseNode)
        ' Keeps the caller's array itself, not a copy, so later changes to that array show through
        ' BrowseList. Passing Nothing makes BrowseList return Nothing.
        _browseList = browseList
    End Sub

    Public Sub PopulateReviews(ByVal reviews() As com.amazon.soap.CustomerReview)
        ' Same rule as PopulateBrowseList: the array is kept by reference, and Nothing replaces
        ' the empty default.
        _reviews = reviews
    End Sub

    Public Sub PopulateTracks(ByVal tracks() As com.amazon.soap.Track)
        ' Same rule as PopulateBrowseList: the array is kept by reference, and Nothing replaces
        ' the empty default.
        _tracks = tracks
    End Sub

End Class
