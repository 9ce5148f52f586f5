''' <summary>
''' Declares an empty public class that has no members, fields or behaviour of its own.
''' </summary>
Public Class AmazonAuthor

End Class
