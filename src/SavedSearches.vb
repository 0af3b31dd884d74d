''' <summary>
''' Defines an empty public class that stores no values and performs no work.
''' </summary>
Public Class SavedSearches

End Class
