Imports System.IO

Public Class User

    ''' <summary>
    ''' Returns an ArrayList of screen names as Strings of requested user's friends.
    ''' </summary>
    ''' <param name="RequestedUser">The username to get friends from</param>
    ''' <param name="Username">Your authenticated account's username</param>
    ''' <param name="Password">Your authenticated account's password</param>
    Public Shared Function GetFriends(ByVal RequestedUser As String, ByVal Username As String, ByVal Password As String) As ArrayList
        Dim MyReader As StreamReader
        MyReader = SharedMethods.GetAuthenticatedWebResponse("https://twitter.com/statuses/friends.xml?screen_name=" & RequestedUser, Username, Password)
        Dim NextLine As String
        NextLine = ""
        Dim Friends As New ArrayList

        'See http://apiwiki.twitter.com/REST API Documentation for the concept of this loop
        Do While Not (MyReader.EndOfStream())
            NextLine = MyReader.ReadLine()
            NextLine = NextLine.Trim()

            If NextLine.StartsWith("<screen_name>") = True Then
                ' Removes the 13-character opening tag and the 14-character closing tag; both must
                ' be on the same line.
                Friends.Add(NextLine.Substring(13, NextLine.Length - 27))
            End If

        Loop

        MyReader.Close()
        Return Friends
    End Function

    Public Shared Function GetStatus(ByVal RequestedUser As String, ByVal Username As String, ByVal Password As String) As Tweet
        ' Has the same parsing rules and exceptions as Timeline.GetLatestUpdateOfUser.
        Return Timeline.GetLatestUpdateOfUser(RequestedUser, Username, Password)
    End Function

End Class
