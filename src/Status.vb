Imports System.Net
Imports System.Text
Imports System.IO

Public Class Status
    Public Shared Sub Update(ByVal Status As String, ByVal Username As String, ByVal Password As String)
        Dim HptwitterCredentials As String

        ' Building the Basic header by hand sends the credentials with the first request, without
        ' waiting for a challenge.
        HptwitterCredentials = Convert.ToBase64String(Encoding.UTF8.GetBytes(Username & ":" & Password))
        ' EscapeDataString leaves only ASCII characters, so ASCII encoding loses nothing; a null
        ' status posts "status=".
        Dim NewStatusBytes As Byte() = Encoding.ASCII.GetBytes("status=" & Uri.EscapeDataString(If(Status, "")))

        Dim HptwitterRequest As HttpWebRequest

        ' Up to four attempts, each on a new request; the first successful post ends the loop, and
        ' the fourth failure is thrown to the caller.
        For x As Integer = 0 To 3
            HptwitterRequest = WebRequest.Create("https://twitter.com/statuses/update.xml")
            HptwitterRequest.Method = "POST"
            HptwitterRequest.Headers.Add("Authorization", "Basic " & HptwitterCredentials)
            HptwitterRequest.ContentType = "application/x-www-form-urlencoded"
            ' Must equal the number of bytes written below, or the request stream rejects the write.
            HptwitterRequest.ContentLength = NewStatusBytes.Length
            Try
                'The following line clears the default value "Expect: 100 continue".
                'This step is needed so the second POST parameter is sent
                'correctly and the folling update succeeds.
                ServicePointManager.Expect100Continue = False
                Dim RequestStream As Stream = HptwitterRequest.GetRequestStream()
                RequestStream.Write(NewStatusBytes, 0, NewStatusBytes.Length)
                RequestStream.Close()
                HptwitterRequest.GetResponse().Close()
                Exit For
            Catch When x < 3
            End Try
        Next
    End Sub

End Class
