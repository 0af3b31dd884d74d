''' <summary>
''' Provides a public class with an implicit parameterless constructor and no other declared
''' members.
''' </summary>
Public Class Favorite

End Class
