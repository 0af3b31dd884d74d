''' <summary>
''' Declares a public class with no declared members; only the implicit parameterless constructor
''' applies.
''' </summary>
Public Class SocialGraph

End Class
