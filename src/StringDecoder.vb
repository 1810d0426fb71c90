''' <summary>
''' Stand-in: the code hides its own strings behind cr(…). This stand-in decodes nothing and
''' returns its argument unchanged.
''' </summary>
Friend NotInheritable Class StringDecoder

    Public Shared Function cr(ByVal text As String) As String
        Return text
    End Function

End Class
