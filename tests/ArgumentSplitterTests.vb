Imports System.Reflection
Imports App.ArgumentParsing

Public Class ArgumentSplitterTests

    ''' <summary>
    ''' SetSource receives two double quotes followed by two single quotes, and the assertions below
    ''' treat both quote kinds as delimiters. m_EscapeEnabled is set by reflection, so renaming that
    ''' field makes GetField return Nothing and SetValue throw.
    ''' </summary>
    Private Shared Function Splitter(Optional ByVal escaping As Boolean = False) As ArgumentSplitter
        Dim result As New ArgumentSplitter()
        result.SetSource("""""''")
        GetType(ArgumentSplitter).GetField("m_EscapeEnabled", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(result, escaping)
        Return result
    End Function

    <Fact>
    Public Sub SplitArgumentsKeepsQuotedPartsWhole()
        ' Quotes stay in the split items, and the double space after copy yields no empty item.
        ' With escaping on, a backslash-space stays inside one item.
        Assert.Equal({"copy", """a b""", "'c d'", "e"}, Splitter().SplitArguments("copy  ""a b"" 'c d' e", " "))
        Assert.Equal({"a b", "c"}, Splitter(True).SplitArguments("a\ b c", " "))
    End Sub

    <Fact>
    Public Sub FindUnquotedSkipsQuotedText()
        Dim s As ArgumentSplitter = Splitter()
        Assert.Equal(7, s.FindUnquotedIndex("""a=b"" x=y", "="))
        Assert.Equal(-1, s.FindUnquotedIndex("""a=b""", "="))
        ' The search starts at index 2, past the first =. In "x=1 'y=2' z=3" the = inside quotes
        ' at 6 is skipped, so the result is 11.
        Assert.Equal(11, s.FindUnquotedIndexFrom("x=1 'y=2' z=3", "=", 2))
        Assert.Equal(11, s.FindUnquotedChar("'a;b' ""c;d"";", ";"c))
        Assert.Equal(-1, s.FindUnquotedChar("'a;b'", ";"c))
        ' With escaping on, \x is one escaped pair, and the quote at 2 still opens quoted text, so
        ' in \x'a=b'= the first unquoted = is at 7.
        Assert.Equal(7, Splitter(True).FindUnquotedIndex("\x'a=b'=", "="))
        Assert.Equal(7, Splitter(True).FindUnquotedChar("\x'a;b';", ";"c))
    End Sub

End Class
