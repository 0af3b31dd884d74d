''' <summary>
''' Declares an empty public class; any instance behaves like a plain Object.
''' </summary>
Public Class Friendship

End Class
