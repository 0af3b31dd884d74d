''' <summary>
''' Command-line demo that takes a screen name, password and status text as arguments, posts the
''' status, then prints the newest public timeline entry, that account's latest status and the
''' account's friends.
''' </summary>
Module Program
    Sub Main(ByVal Args As String())
        If Args.Length < 3 Then
            Console.WriteLine("Usage: Example SCREEN_NAME PASSWORD ""STATUS TEXT""")
            Return
        End If

        Status.Update(Args(2), Args(0), Args(1))

        Dim Newest As Tweet = Timeline.GetLatestPublicTimelineEntry()
        ' Only this entry's status goes through MakeReadableText before printing.
        Console.WriteLine("Public timeline: {0} at {1}: {2}", Newest.Username, Newest.Time, SharedMethods.MakeReadableText(Newest.Status))

        Dim Latest As Tweet = User.GetStatus(Args(0), Args(0), Args(1))
        Console.WriteLine("Latest update of {0} at {1}: {2}", Latest.Username, Latest.Time, Latest.Status)

        Console.WriteLine("Friends of {0}:", Args(0))
        For Each FriendName As String In User.GetFriends(Args(0), Args(0), Args(1))
            Console.WriteLine(FriendName)
        Next
    End Sub
End Module
