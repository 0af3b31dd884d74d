''' <summary>
''' Holds one status update (author's screen name, text and creation time), set by the constructor
''' from parsed timeline fields.
''' </summary>
Public Class Tweet
    Public Username As String
    Public Status As String
    Public Time As DateTime

    Public Sub New(ByVal Username As String, ByVal Status As String, ByVal CreatedAt As DateTime)
        Me.Username = Username
        Me.Status = Status
        Time = CreatedAt
    End Sub
End Class
