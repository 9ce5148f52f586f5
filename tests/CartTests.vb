''' <summary>
''' The shopping cart calls of AmazonWebServices3, against the stand-in service.
''' </summary>
Public Class CartTests
    Inherits ServiceTests

    Private Const Tag As String = "tests"
    ''' <summary>
    ''' xUnit builds a new instance for each test, so the constructor gives every test its own cart
    ''' holding 2 of B000000201.
    ''' </summary>
    Private cartID, securityToken As String

    Public Sub New()
        ' cartID and securityToken are passed by reference and filled here; later calls need both.
        AmazonWebServices3.CreateNewShoppingCart("B000000201", 2, Tag, cartID, securityToken)
    End Sub

    <Fact>
    Public Sub CreateNewShoppingCartStartsACartWithTheItem()
        Dim otherID As String = Nothing, otherToken As String = Nothing
        ' A second cart must get an id and token of its own.
        Assert.Equal({"Pocket Radio - 1"}, AmazonWebServices3.CreateNewShoppingCart("B000000601", 1, Tag, otherID, otherToken))
        Assert.NotEmpty(otherID)
        Assert.NotEmpty(otherToken)
        Assert.NotEqual(cartID, otherID)
    End Sub

    <Fact>
    Public Sub AddItemToExistingCartAddsOrSetsTheQuantity()
        ' A new ASIN adds a line. Re-adding B000000201 with 5 gives 5, not 7, because the service
        ' sets the quantity rather than adding to it.
        Assert.Equal({"Evening Tides - 2", "Desert Wind - 1"}, AmazonWebServices3.AddItemToExistingCart("B000000402", 1, Tag, cartID, securityToken))
        Assert.Equal({"Evening Tides - 5", "Desert Wind - 1"}, AmazonWebServices3.AddItemToExistingCart("B000000201", 5, Tag, cartID, securityToken))
        ' The service faults on an unknown ASIN, and the call returns Nothing.
        Assert.Null(AmazonWebServices3.AddItemToExistingCart("NOSUCHASIN", 1, Tag, cartID, securityToken))
    End Sub

    <Fact>
    Public Sub GetShoppingCartReadsTheCart()
        Assert.Equal({"Evening Tides - 2"}, AmazonWebServices3.GetShoppingCart(cartID, securityToken, Tag))
    End Sub

    <Fact>
    Public Sub ClearExistingCartEmptiesTheCart()
        ' Clearing returns an empty array, not Nothing, and the cart stays empty when read again.
        Assert.Empty(AmazonWebServices3.ClearExistingCart(cartID, securityToken, Tag))
        Assert.Empty(AmazonWebServices3.GetShoppingCart(cartID, securityToken, Tag))
    End Sub

    <Fact>
    Public Sub CartCallsWithAWrongHmacReturnNothing()
        ' A wrong HMAC gets Nothing from all three calls.
        Assert.Null(AmazonWebServices3.GetShoppingCart(cartID, "wrong", Tag))
        Assert.Null(AmazonWebServices3.AddItemToExistingCart("B000000402", 1, Tag, cartID, "wrong"))
        Assert.Null(AmazonWebServices3.ClearExistingCart(cartID, "wrong", Tag))
        ' The rejected calls must not have changed the cart.
        Assert.Equal({"Evening Tides - 2"}, AmazonWebServices3.GetShoppingCart(cartID, securityToken, Tag))
    End Sub

End Class
