' Runs against stubs/twitter.py (see README); statuses are shared state, so these stay in one class.
Public Class ServiceTests

    <Fact>
    Public Sub PostedStatusIsReadBack()
        ' The window opens one second early, so a posted time slightly before this line still
        ' passes InRange.
        Dim Before As DateTime = DateTime.UtcNow.AddSeconds(-1)
        Status.Update("Hello from <alice> & co", "alice", "wonderland")
        ' Reads alice's status while authenticated as another account, so the post must be visible
        ' to other users.
        Dim Latest As Tweet = User.GetStatus("alice", "bob", "builder")
        Assert.Equal("Hello from &lt;alice&gt; &amp; co", Latest.Status)
        Assert.InRange(Latest.Time, Before, DateTime.UtcNow)
        Dim PublicEntry As Tweet = Timeline.GetLatestPublicTimelineEntry()
        Assert.Equal("alice", PublicEntry.Username)
        Assert.Equal(Latest.Status, PublicEntry.Status)
    End Sub

    <Fact>
    Public Sub GetFriendsGivesTheFollowedAccountsInOrder()
        ' Assert.Equal compares elements in sequence, so the order must match.
        Assert.Equal(New ArrayList From {"bob", "carol"}, User.GetFriends("alice", "carol", "singer"))
    End Sub

    <Fact>
    Public Sub UpdateWithWrongPasswordThrowsAndPostsNothing()
        Status.Update("mine", "bob", "builder")
        Assert.Throws(Of Net.WebException)(Sub() Status.Update("not mine", "bob", "wrong"))
        Assert.Equal("mine", Timeline.GetLatestPublicTimelineEntry().Status)
    End Sub

    <Fact>
    Public Sub FailedRequestsReadTheFallback()
        Dim Fallback As String = "The request to Twitter was not possible."
        Assert.Contains(Fallback, SharedMethods.GetWebResponse("http://twitter.com/no/such/page.xml").ReadToEnd())
        ' Each failure surfaces differently: GetFriends returns an empty list, while
        ' GetLatestUpdateOfUser returns a Tweet whose Status is the fallback text.
        Assert.Empty(User.GetFriends("nobody", "alice", "wonderland"))
        Assert.Equal(Fallback, Timeline.GetLatestUpdateOfUser("alice", "alice", "wrong").Status)
    End Sub

End Class
