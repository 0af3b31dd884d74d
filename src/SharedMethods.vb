Imports System.Net
Imports System.IO

Public Class SharedMethods

    'Parses a date returned from twitter and returns the appropriate System.DateTime
    Public Shared Function ParseTwitterDate(ByVal TwitterDate As String) As DateTime
        'Sample Twitter Date:
        'Sat Feb 06 23:05:57 +0000 2010
        Dim DayOfWeek As String
        Dim Month As String
        Dim Year As String
        Dim Time As String
        Dim Day As String
        Dim DateString As String

        ' Expects the layout "Sat Feb 06 23:05:57 +0000 2010"; input shorter than 30 characters
        ' throws ArgumentOutOfRangeException, including an empty string.
        DayOfWeek = TwitterDate.Substring(0, 3).Trim()
        Month = TwitterDate.Substring(4, 3).Trim()
        Day = TwitterDate.Substring(8, 2).Trim()
        Time = TwitterDate.Substring(11, 9).Trim()
        Year = TwitterDate.Substring(25, 5).Trim()

        ' The sample gives "06-Feb-2010 23:05:57"; the "+0000" offset is dropped, and the string
        ' is parsed with the invariant culture, whose month names and calendar are the service's.
        DateString = String.Format("{0}-{1}-{2} {3}", Day, Month, Year, Time)

        Return DateTime.Parse(DateString, Globalization.CultureInfo.InvariantCulture)
    End Function

    'Replaces encoded text from twitter with the readable equivalent
    Public Shared Function MakeReadableText(ByVal Input As String) As String
        ' Only these nine sequences are replaced; any other text is returned unchanged.
        Input = Input.Replace("&#252;", "ü")
        Input = Input.Replace("&#228;", "ä")
        Input = Input.Replace("&#246;", "ö")
        Input = Input.Replace("&#214;", "Ö")
        Input = Input.Replace("&#220;", "Ü")
        Input = Input.Replace("&#196;", "Ä")
        Input = Input.Replace("&quot;", Chr(34))
        Input = Input.Replace("&amp;lt;", "<")
        Input = Input.Replace("&amp;gt;", ">")

        Return Input
    End Function

    'Returns full working directory string with delimiter
    Public Shared Function GetWorkingDirectory() As String
        ' CodeBase is a file URI, so LocalPath turns it into a disk path; the trailing separator
        ' lets callers append a file name.
        Return Path.GetDirectoryName(New Uri(System.Reflection.Assembly.GetExecutingAssembly.GetName.CodeBase).LocalPath) & Path.DirectorySeparatorChar
    End Function

    Public Shared Function GetWebResponse(ByVal RequestString As String) As StreamReader
        ' Create sits outside the Try, so a malformed address throws to the caller.
        Dim Request As HttpWebRequest = WebRequest.Create(RequestString)
        Try
            Dim Response As HttpWebResponse = Request.GetResponse
            Return New StreamReader(Response.GetResponseStream)
        Catch
            ' Any request failure yields a reader over this local file instead of an exception; if
            ' the file is absent, FileNotFoundException is thrown here.
            Return New StreamReader(GetWorkingDirectory() & "notpossible.dat")
        End Try
    End Function

    Public Shared Function GetAuthenticatedWebResponse(ByVal RequestString As String, ByVal Username As String, ByVal Password As String) As StreamReader
        Dim Request As HttpWebRequest
        Request = WebRequest.Create(RequestString)
        Dim MyCredentials As New Net.NetworkCredential(Username, Password)
        ' HttpWebRequest sends these credentials only after the server answers with an
        ' authentication challenge.
        Request.Credentials = MyCredentials
        Try
            Dim Response As HttpWebResponse = Request.GetResponse
            Return New StreamReader(Response.GetResponseStream)
        Catch
            Return New StreamReader(GetWorkingDirectory() & "notpossible.dat")
        End Try
    End Function

End Class
