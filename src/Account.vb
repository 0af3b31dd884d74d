''' <summary>
''' Declares a public type with no fields, properties or methods of its own.
''' </summary>
Public Class Account

End Class
