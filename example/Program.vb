' Searches a product line for a keyword, prints what it finds and puts the first product into a
' new cart. Usage: mono example/bin/Debug/net48/Example.exe <keyword> <product line name or id>
Module Program

    ''' <summary>
    ''' Expects args(0) to be the keyword and args(1) to be a product line's id or display name.
    ''' </summary>
    Sub Main(ByVal args() As String)
        If args.Length < 2 Then
            Console.WriteLine("Usage: Example.exe <keyword> <product line name or id, as in DisplayProductLine>")
            Return
        End If
        ' Picks the row whose id equals args(1) or whose DisplayName equals it, ignoring case.
        ' FirstOrDefault gives Nothing when no row matches, and the next check handles that.
        Dim line As DataRow = AmazonWebServices3.DisplayProductLine.Rows.Cast(Of DataRow)().FirstOrDefault(
            Function(row) row("id") = args(1) OrElse String.Equals(row("DisplayName"), args(1), StringComparison.OrdinalIgnoreCase))
        If line Is Nothing Then
            Console.WriteLine("No product line is named " & args(1))
            Return
        End If

        Dim totalPages, totalResults As Int32
        ' The row id converts straight to AmazonProductLine because the enum values equal the
        ' table ids. Lite asks for page 1 of the base fields, and the call fills totalPages and
        ' totalResults.
        Dim products As AmazonProductCollection = AmazonWebServices3.KeywordSearch(args(0), CType(CInt(line("id")), AmazonProductLine), "",
                                                                                   AmazonSearchType.Lite, 1, totalPages, totalResults)
        ' A search with no matches gives an empty collection, not Nothing, as SearchTests checks.
        If products.Count = 0 Then
            Console.WriteLine("Nothing was found for """ & args(0) & """ in " & line("DisplayName"))
            Return
        End If
        ' totalResults counts every match, but products holds only page 1, so fewer lines may
        ' follow.
        Console.WriteLine(totalResults & " found for """ & args(0) & """ in " & line("DisplayName") & ":")
        For Each product As AmazonProduct In products
            Console.WriteLine("  " & product.ProductName & "  ASIN " & product.Asin & "  " & product.OurPrice)
        Next

        Dim cartID As String = Nothing, securityToken As String = Nothing
        ' Cart calls return Nothing when the service rejects them, as CartTests checks. Otherwise
        ' cartID and securityToken come back filled.
        Dim cart As String() = AmazonWebServices3.CreateNewShoppingCart(products(0).Asin, 1, "", cartID, securityToken)
        If cart Is Nothing Then
            Console.WriteLine("The cart could not be created.")
            Return
        End If
        Console.WriteLine("Cart " & cartID & ":")
        For Each cartLine As String In cart
            Console.WriteLine("  " & cartLine)
        Next
    End Sub

End Module
