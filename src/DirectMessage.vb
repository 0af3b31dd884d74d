''' <summary>
''' Declares a public class that adds no members, so creating it needs no arguments.
''' </summary>
Public Class DirectMessage

End Class
