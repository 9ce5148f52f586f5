''' <summary>
''' The searches of AmazonWebServices3, run against the stand-in service, which the first test
''' class to run starts at the library's Url setting.
''' </summary>
Public Class SearchTests
    Inherits ServiceTests

    Private Const Tag As String = "tests"
    ''' <summary>
    ''' Filled by reference by each search; each test reads them right after its own call.
    ''' </summary>
    Private totalPages, totalResults As Int32

    Private Shared Function Names(ByVal products As AmazonProductCollection) As String()
        Return products.Select(Function(p) p.ProductName).ToArray()
    End Function

    Private Shared Function IdOf(ByVal table As DataTable, ByVal displayName As String) As Int32
        ' displayName must not contain a single quote, because it is placed inside a quoted filter
        ' literal. (0) throws when no row has that name.
        Return CInt(table.Select("DisplayName = '" & displayName & "'")(0)("id"))
    End Function

    <Fact>
    Public Sub DisplayTableIdsConvertToTheEnumsTheSearchesTake()
        ' Checks every row id of every table against its enum, which is the rule that lets a
        ' selected id convert straight to the enum.
        Dim pairs As New Dictionary(Of DataTable, Type) From {
            {AmazonWebServices3.DisplayProductLine, GetType(AmazonProductLine)},
            {AmazonWebServices3.DisplayMusicProductLine, GetType(AmazonMusicProductLine)},
            {AmazonWebServices3.DisplayManufacturerProductLine, GetType(AmazonManufacturerProductLine)},
            {AmazonWebServices3.DisplayVideoProductLine, GetType(AmazonVideoProductLine)},
            {AmazonWebServices3.DisplaySearchTypes, GetType(AmazonSearchType)}}
        For Each pair In pairs
            For Each row As DataRow In pair.Key.Rows
                ' The message names the table and the row, so a failure points to the row whose id
                ' has no enum value.
                Assert.True([Enum].IsDefined(pair.Value, CInt(row("id"))), pair.Key.TableName & " " & row("DisplayName").ToString())
            Next
        Next
        ' Display names differ from enum names, so these pin a few rows by name to the expected
        ' member.
        Assert.Equal(AmazonProductLine.Photo, CType(IdOf(AmazonWebServices3.DisplayProductLine, "Camera & Photo"), AmazonProductLine))
        Assert.Equal(AmazonProductLine.ToolsAndHardware, CType(IdOf(AmazonWebServices3.DisplayProductLine, "Tools & Hardware"), AmazonProductLine))
        Assert.Equal(AmazonMusicProductLine.Music, CType(IdOf(AmazonWebServices3.DisplayMusicProductLine, "Popular Music"), AmazonMusicProductLine))
        Assert.Equal(AmazonManufacturerProductLine.VideoGames, CType(IdOf(AmazonWebServices3.DisplayManufacturerProductLine, "Video Games"), AmazonManufacturerProductLine))
        Assert.Equal(AmazonVideoProductLine.Video, CType(IdOf(AmazonWebServices3.DisplayVideoProductLine, "All Video"), AmazonVideoProductLine))
        Assert.Equal(AmazonSearchType.Heavy, CType(IdOf(AmazonWebServices3.DisplaySearchTypes, "Heavy"), AmazonSearchType))
    End Sub

    <Fact>
    Public Sub KeywordSearchFindsTheKeywordInTheProductLine()
        ' Upper-case "GARDEN" still matches because CatalogService compares ignoring case. Books
        ' limits the search to that line.
        Dim found = AmazonWebServices3.KeywordSearch("GARDEN", AmazonProductLine.Books, Tag, AmazonSearchType.Lite, 1, totalPages, totalResults)
        Assert.Equal({"The Lighthouse Keeper's Garden", "Garden Design Basics"}, Names(found))
        Assert.Equal("$17.46", found(0).OurPrice)
        ' The same word in Music matches nothing and gives an empty collection, not Nothing.
        Assert.Empty(AmazonWebServices3.KeywordSearch("garden", AmazonProductLine.Music, Tag, AmazonSearchType.Lite, 1, totalPages, totalResults))
    End Sub

    <Fact>
    Public Sub KeywordSearchPagesByTenWithTheTotals()
        ' With 13 matches, TotalPages is (13 + 10 - 1) \ 10 = 2. Page 2 skips the first 10 and
        ' takes the remaining 3.
        Dim found = AmazonWebServices3.KeywordSearch("e", AmazonProductLine.AllProducts, Tag, AmazonSearchType.Lite, 2, totalPages, totalResults)
        Assert.Equal(13, totalResults)
        Assert.Equal(2, totalPages)
        Assert.Equal(3, found.Count)
        ' With no match, TotalPages is (0 + 9) \ 10 = 0, not 1.
        AmazonWebServices3.KeywordSearch("zzz", AmazonProductLine.AllProducts, Tag, AmazonSearchType.Lite, 1, totalPages, totalResults)
        Assert.Equal(0, totalResults)
        Assert.Equal(0, totalPages)
    End Sub

    <Fact>
    Public Sub LiteLeavesTheHeavyFieldsEmptyAndHeavyFillsThem()
        ' The same search run lite and heavy. Lite keeps only the base fields, so Artists is
        ' filled while UPC, the rating and the three arrays keep their defaults.
        Dim lite = AmazonWebServices3.KeywordSearch("evening", AmazonProductLine.Music, Tag, AmazonSearchType.Lite, 1, totalPages, totalResults)(0)
        Dim heavy = AmazonWebServices3.KeywordSearch("evening", AmazonProductLine.Music, Tag, AmazonSearchType.Heavy, 1, totalPages, totalResults)(0)
        Assert.Equal({"The Harbor Lights"}, lite.Artists)
        Assert.Equal("", lite.UPC)
        Assert.Equal(0D, lite.AverageCustomerRating)
        Assert.Empty(lite.Tracks)
        Assert.Empty(lite.Reviews)
        Assert.Empty(lite.BrowseList)
        ' Heavy copies every field of the catalog entry, so the same product now carries UPC,
        ' rating, tracks and browse nodes.
        Assert.Equal("012345678905", heavy.UPC)
        Assert.Equal(4D, heavy.AverageCustomerRating)
        Assert.Equal(3, heavy.Tracks.Length)
        Assert.Equal("Rock", heavy.BrowseList(0).BrowseName)
    End Sub

    <Fact>
    Public Sub AuthorSearchFindsTheAuthorsBooks()
        ' A lower-case part of the name finds the books, because matching is a case-insensitive
        ' substring test.
        Dim found = AmazonWebServices3.AuthorSearch("mary ellen", Tag, AmazonSearchType.Lite, 1, totalPages, totalResults)
        Assert.Equal({"The Lighthouse Keeper's Garden", "Stone Bridges of the North"}, Names(found))
        Assert.Equal(2, totalResults)
    End Sub

    <Fact>
    Public Sub ArtistSearchFindsTheArtistInMusicOrClassical()
        ' The mode limits the product lines searched, so a name found under Classical is not found
        ' under Music.
        Assert.Equal({"Evening Tides", "Morning Songs"}, Names(AmazonWebServices3.ArtistSearch("harbor lights", AmazonMusicProductLine.Music, Tag, AmazonSearchType.Lite, 1, totalPages, totalResults)))
        Assert.Equal({"Piano Sonatas"}, Names(AmazonWebServices3.ArtistSearch("Marsh", AmazonMusicProductLine.Classical, Tag, AmazonSearchType.Lite, 1, totalPages, totalResults)))
        Assert.Empty(AmazonWebServices3.ArtistSearch("Marsh", AmazonMusicProductLine.Music, Tag, AmazonSearchType.Lite, 1, totalPages, totalResults))
    End Sub

    <Fact>
    Public Sub ActorSearchFindsTheActorOnDvdVhsOrBoth()
        ' Video covers both DVD and VHS lines, so the VHS title B000000501 joins the two DVDs.
        ' Heavy is needed for Starring to be filled.
        Dim all = AmazonWebServices3.ActorSearch("lena park", AmazonVideoProductLine.Video, Tag, AmazonSearchType.Heavy, 1, totalPages, totalResults)
        Assert.Equal({"B000000401", "B000000402", "B000000501"}, all.Select(Function(p) p.Asin).ToArray())
        Assert.Contains("Lena Park", all(2).Starring)
        ' Limiting the search to DVD leaves the two DVD titles.
        Assert.Equal(2, AmazonWebServices3.ActorSearch("lena park", AmazonVideoProductLine.DVD, Tag, AmazonSearchType.Lite, 1, totalPages, totalResults).Count)
    End Sub

    <Fact>
    Public Sub DirectorSearchFindsTheDirectorsFilms()
        ' VHS alone finds one title and DVD finds two, which shows each line is searched
        ' separately.
        Dim found = AmazonWebServices3.DirectorSearch("Whitfield", AmazonVideoProductLine.VHS, Tag, AmazonSearchType.Lite, 1, totalPages, totalResults)
        Assert.Equal({"B000000501"}, found.Select(Function(p) p.Asin).ToArray())
        Assert.Equal(2, AmazonWebServices3.DirectorSearch("Whitfield", AmazonVideoProductLine.DVD, Tag, AmazonSearchType.Lite, 1, totalPages, totalResults).Count)
    End Sub

    <Fact>
    Public Sub ManufacturerSearchFindsTheMakersProducts()
        ' Takes the enum through the table id, the same way a drop-down selection would.
        Dim electronics = CType(IdOf(AmazonWebServices3.DisplayManufacturerProductLine, "Electronics"), AmazonManufacturerProductLine)
        Dim found = AmazonWebServices3.ManufacturerSearch("brightwave", electronics, Tag, AmazonSearchType.Lite, 1, totalPages, totalResults)
        Assert.Equal({"Pocket Radio", "Noise Cancelling Headphones"}, Names(found))
        Assert.Equal("Brightwave", found(1).Manufacturer)
        ' The maker has no products under Software, so the result is empty.
        Assert.Empty(AmazonWebServices3.ManufacturerSearch("brightwave", AmazonManufacturerProductLine.Software, Tag, AmazonSearchType.Lite, 1, totalPages, totalResults))
    End Sub

    <Fact>
    Public Sub AsinIsbnSearchFindsEachOfTheList()
        ' Spaces around the ASINs are trimmed, and the unknown ASIN drops out without an error.
        ' Results follow catalog order, which here matches list order.
        Dim found = AmazonWebServices3.AsinIsbnSearch("0000000102, B000000601,NOSUCHASIN", Tag, AmazonSearchType.Lite)
        Assert.Equal({"Stone Bridges of the North", "Pocket Radio"}, Names(found))
    End Sub

    <Fact>
    Public Sub UpcSearchFindsTheRecording()
        Assert.Equal({"Piano Sonatas"}, Names(AmazonWebServices3.UPCSearch("098765432103", AmazonMusicProductLine.Classical, Tag, AmazonSearchType.Lite)))
        ' The UPC belongs to a Classical recording, so Music finds nothing.
        Assert.Empty(AmazonWebServices3.UPCSearch("098765432103", AmazonMusicProductLine.Music, Tag, AmazonSearchType.Lite))
    End Sub

    <Fact>
    Public Sub BrowseNodeSearchAloneOrNarrowedByAKeyword()
        ' Node 1001 alone gives both Books products filed under it.
        Assert.Equal({"The Lighthouse Keeper's Garden", "Garden Design Basics"}, Names(AmazonWebServices3.BrowseNodeSearch(1001, AmazonProductLine.Books, Tag, AmazonSearchType.Lite, 1, totalPages, totalResults)))
        ' A keyword narrows the node's products by ProductName, leaving one match, so totalResults
        ' is 1.
        Assert.Equal({"Garden Design Basics"}, Names(AmazonWebServices3.BrowseNodeWithKeywordSearch("design", 1001, AmazonProductLine.Books, Tag, AmazonSearchType.Lite, 1, totalPages, totalResults)))
        Assert.Equal(1, totalResults)
    End Sub

    <Fact>
    Public Sub SimilaritySearchReturnsTheSimilarProducts()
        ' Returns the products listed as similar to B000000401, not B000000401 itself.
        Dim found = AmazonWebServices3.SimilaritySearch("B000000401", Tag, AmazonSearchType.Lite)
        Assert.Equal({"B000000403", "B000000501"}, found.Select(Function(p) p.Asin).ToArray())
    End Sub

    <Fact>
    Public Sub BlendedSearchMixesEveryMatchingProductLine()
        Dim found = AmazonWebServices3.BlendedSearch("garden", Tag, AmazonSearchType.Lite)
        ' One flat collection comes back. The Catalog values show matches from three product
        ' lines, grouped line by line.
        Assert.Equal({"Book", "Book", "DVD", "Software"}, found.Select(Function(p) p.Catalog).ToArray())
    End Sub

    <Fact>
    Public Sub FindAmazonProductGivesTheFullDetailOrNothing()
        ' FindAmazonProduct returns the heavy fields, so browse nodes and reviews are filled.
        Dim product = AmazonWebServices3.FindAmazonProduct("0000000101", Tag)
        Assert.Equal({"Fiction"}, product.BrowseList.Select(Function(b) b.BrowseName).ToArray())
        Assert.Equal({5, 4}, product.Reviews.Select(Function(r) r.Rating).ToArray())
        Assert.Equal("A slow start", product.Reviews(1).Summary)
        ' Two reviews rated 5 and 4 give 2, which shows this is a review count.
        Assert.Equal(2, product.TotalCustomerRating)
        Assert.Equal({"Low Water", "Evening Tides", "Salt"}, AmazonWebServices3.FindAmazonProduct("B000000201", Tag).Tracks.Select(Function(t) t.TrackName).ToArray())
        ' An unknown ASIN gives Nothing, not an empty product.
        Assert.Null(AmazonWebServices3.FindAmazonProduct("NOSUCHASIN", Tag))
    End Sub

End Class
