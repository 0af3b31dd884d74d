' Fetches timeline XML from the Twitter service and scans it line by line, cutting field values
' out of single-line tags to build a Tweet. Both methods get their reader from SharedMethods,
' which reads a local fallback file when the request fails, and pass the raw date text to
' SharedMethods.ParseTwitterDate.
Imports System.IO

Public Class Timeline
    Public Shared Function GetLatestPublicTimelineEntry() As Tweet
        Dim NextLine As String
        Dim Username As String
        Dim Time As String
        Dim Status As String
        Dim MyReader As StreamReader

        'Connect to Twitter and get xml
        MyReader = SharedMethods.GetWebResponse("http://twitter.com/statuses/public_timeline.xml")

        'Initialize
        NextLine = ""
        Username = ""
        Status = ""
        Time = ""

        Do While MyReader.EndOfStream = False
            NextLine = MyReader.ReadLine()
            NextLine = NextLine.Trim()

            'Get creation date
            If NextLine.StartsWith("<created_at>") Then
                ' Strips the 12-character opening and 13-character closing tag:
                ' "<created_at>X</created_at>" is 26 long, so Substring(12, 1) gives "X".
                Time = NextLine.Substring(12, NextLine.Length - 25)
            End If

            'Get username
            If NextLine.StartsWith("<screen_name>") Then
                ' The opening and closing tags here are 13 and 14 characters long, which makes the
                ' 27.
                Username = NextLine.Substring(13, NextLine.Length - 27)
            End If

            'Get status
            If NextLine.StartsWith("<text>") Then
                Status = NextLine.Substring(6, NextLine.Length - 13)
            End If

            'Eureka
            If Username <> "" And Status <> "" And Time <> "" Then
                Exit Do
            End If
        Loop
        MyReader.Close()

        Return New Tweet(Username, Status, SharedMethods.ParseTwitterDate(Time))

    End Function

    Public Shared Function GetLatestUpdateOfUser(ByVal RequestedUserScreenName As String, ByVal Username As String, ByVal Password As String) As Tweet
        Dim MyReader As StreamReader
        Dim NextLine As String
        Dim Time As String
        Dim Status As String

        MyReader = SharedMethods.GetAuthenticatedWebResponse("https://twitter.com/statuses/user_timeline.xml?count=200&screen_name=" & RequestedUserScreenName, Username, Password)

        Status = ""
        Time = ""

        Do While MyReader.EndOfStream = False
            NextLine = MyReader.ReadLine()
            NextLine = NextLine.Trim()

            If NextLine.StartsWith("<created_at>") Then
                Time = NextLine.Substring(12, NextLine.Length - 25)
            End If

            If NextLine.StartsWith("<text>") Then
                Status = NextLine.Substring(6, NextLine.Length - 13)
            End If

            ' The author's name is not parsed here; the requested screen name is put on the Tweet
            ' instead.
            If Status <> "" And Time <> "" Then
                Exit Do
            End If
        Loop
        MyReader.Close()
        Return New Tweet(RequestedUserScreenName, Status, SharedMethods.ParseTwitterDate(Time))
    End Function
End Class
