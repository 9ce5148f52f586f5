''' <summary>
''' The typed list of products that every search returns.
''' </summary>
Public Class AmazonProductCollection
    Inherits System.Collections.ObjectModel.Collection(Of AmazonProduct)
End Class
