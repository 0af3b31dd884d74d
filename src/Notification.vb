''' <summary>
''' Declares a public class without members; it inherits Object's methods and nothing else.
''' </summary>
Public Class Notification

End Class
