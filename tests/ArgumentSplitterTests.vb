Imports App.ArgumentParsing

Public Class ArgumentSplitterTests

    Private Shared Function Splitter() As ArgumentSplitter
        Dim result As New ArgumentSplitter()
        result.SetSource("""""''")
        Return result
    End Function

    <Fact>
    Public Sub SplitArgumentsKeepsQuotedPartsWhole()
        Assert.Equal({"copy", """a b""", "'c d'", "e"}, Splitter().SplitArguments("copy  ""a b"" 'c d' e", " "))
    End Sub

    <Fact>
    Public Sub FindUnquotedSkipsQuotedText()
        Dim s As ArgumentSplitter = Splitter()
        Assert.Equal(7, s.FindUnquotedIndex("""a=b"" x=y", "="))
        Assert.Equal(-1, s.FindUnquotedIndex("""a=b""", "="))
        Assert.Equal(11, s.FindUnquotedIndexFrom("x=1 'y=2' z=3", "=", 2))
        Assert.Equal(11, s.FindUnquotedChar("'a;b' ""c;d"";", ";"c))
        Assert.Equal(-1, s.FindUnquotedChar("'a;b'", ";"c))
    End Sub

End Class
