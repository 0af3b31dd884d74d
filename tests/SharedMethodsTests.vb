''' <summary>
''' Checks that SharedMethods parses the service's fixed date layout, also under a culture with
''' another calendar, and that its entity decoding touches only known escape sequences.
''' </summary>
Public Class SharedMethodsTests

    <Fact>
    Public Sub ParseTwitterDateReadsTheServiceLayout()
        Assert.Equal(New DateTime(2010, 2, 6, 23, 5, 57), SharedMethods.ParseTwitterDate("Sat Feb 06 23:05:57 +0000 2010"))
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() SharedMethods.ParseTwitterDate(""))
        ' A culture with another calendar reads the same English date.
        Globalization.CultureInfo.CurrentCulture = New Globalization.CultureInfo("ar-SA")
        Assert.Equal(New DateTime(2010, 2, 6, 23, 5, 57), SharedMethods.ParseTwitterDate("Sat Feb 06 23:05:57 +0000 2010"))
    End Sub

    <Fact>
    Public Sub MakeReadableTextReplacesOnlyItsSequences()
        ' Double-escaped &amp;lt; and &amp;gt; come out as bare angle brackets, not as &lt; and
        ' &gt;.
        Assert.Equal("üäöÖÜÄ"" < >", SharedMethods.MakeReadableText("&#252;&#228;&#246;&#214;&#220;&#196;&quot; &amp;lt; &amp;gt;"))
        Assert.Equal("plain & text; #1;", SharedMethods.MakeReadableText("plain & text; #1;"))
    End Sub

End Class
