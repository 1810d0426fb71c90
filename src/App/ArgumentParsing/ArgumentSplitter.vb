' Splits and searches command-line style text while honouring quoting, with the characters given
' to SetSource acting as quote marks and, when escaping is on, a backslash escaping the next
' character. The search methods find text lying outside any quoted span, and SplitArguments cuts a
' string on unquoted separators. SetSource must run before any search or split, because each one
' reads the source string.
#Region " Imports "
Imports System.Windows.Forms
Imports System.Text
#End Region

#Region " ArgumentSplitter "
Namespace App.ArgumentParsing
	Class ArgumentSplitter
		''' <summary>
		''' SplitArguments reads these as opening and closing pairs at even and odd indexes, while
		''' the search methods let each character close only itself.
		''' </summary>
		Private m_Source As String
		Private m_EscapeEnabled As Boolean

#Region " Public Methods "
		Public Function GetSource() As String
			Return m_Source
		End Function

		Public Sub SetSource(ByVal value As String)
			m_Source = value
		End Sub

		Public Function FindUnquotedIndex(ByVal str As String, ByVal snext As String) As Integer
			Return FindUnquotedIndexFrom(str, snext, 0)
		End Function

		''' <summary>
		''' Each match is checked by IsQuoted from start, so the quote state is rebuilt for every
		''' match; the result is -1 when there is no match or every match is quoted.
		''' </summary>
		Public Function FindUnquotedIndexFrom(ByVal str As String, ByVal snext As String, ByVal start As Integer) As Integer
			Dim found As Integer = str.IndexOf(snext, start)
			While found <> -1
				If Not IsQuoted(str, found, start) Then Exit While
				found = str.IndexOf(snext, found + 1)
			End While
			Return found
		End Function

		''' <summary>
		''' True when position lies inside an open quote or right after an odd run of backslashes.
		''' </summary>
		Private Function IsQuoted(ByVal str As String, ByVal position As Integer, ByVal start As Integer) As Boolean
			Dim openQuote As Char = Nothing
			Dim escaped As Boolean = False

			For index As Integer = start To position - 1
				Dim ch As Char = str.Chars(index)
				Dim quoteIndex As Integer = m_Source.IndexOf(ch)
				If quoteIndex > -1 AndAlso openQuote = m_Source.Chars(quoteIndex) AndAlso Not escaped Then
					openQuote = Nothing
				ElseIf openQuote = Nothing AndAlso quoteIndex > -1 AndAlso Not escaped Then
					openQuote = ch
				ElseIf ch = "\"c AndAlso m_EscapeEnabled Then
					escaped = Not escaped
				Else
					escaped = False
				End If
			Next

			If openQuote <> Nothing Then
				Return True
			End If
			Return escaped
		End Function

		Public Function FindUnquotedChar(ByVal str As String, ByVal trovare As Char) As Integer
			Dim openQuote As Char = Nothing
			Dim escaped As Boolean = False

			' A character listed in the source is always treated as a quote, so it can never be
			' the match.
			For i As Integer = 0 To str.Length - 1
				Dim c As Char = str.Chars(i)
				Dim quoteIndex As Integer = m_Source.IndexOf(c)
				If quoteIndex > -1 AndAlso openQuote = m_Source.Chars(quoteIndex) AndAlso Not escaped Then
					openQuote = Nothing
				ElseIf openQuote = Nothing AndAlso quoteIndex > -1 AndAlso Not escaped Then
					openQuote = c
				Else
					If openQuote = Nothing AndAlso c = trovare Then
						Return i
					End If
					If c = "\"c AndAlso m_EscapeEnabled Then
						escaped = Not escaped
					Else
						escaped = False
					End If
				End If
			Next
			Return -1
		End Function

		Public Function SplitArguments(ByVal str As String, ByVal seprators As String) As String()
			Dim arguments As New System.Collections.ArrayList
			Dim sb As New StringBuilder
			Dim escaped As Boolean = False
			Dim openQuote As Char = Nothing

			For x As Integer = 0 To str.Length - 1
				Dim ch As Char = str.Chars(x)

				' A separator outside quotes ends the current token, and a run of separators adds
				' no empty tokens.
				If seprators.IndexOf(ch) <> -1 AndAlso Not escaped Then
					If openQuote = Nothing Then
						If sb.Length > 0 Then
							arguments.Add(sb.ToString())
							sb.Remove(0, sb.Length)
						End If
					Else
						sb.Append(ch)
					End If
				ElseIf ch = "\"c AndAlso m_EscapeEnabled Then
					escaped = Not escaped
				Else
					Dim quoteIndex As Integer = m_Source.IndexOf(ch)
					If Not escaped AndAlso quoteIndex <> -1 Then
						' With source "()", "x (y z) w" splits on spaces into x, (y z) and w.
						' Index+1 is read, so the source needs an even length.
						If quoteIndex Mod 2 = 1 Then
							If openQuote = m_Source.Chars(quoteIndex - 1) Then
								openQuote = Nothing
							End If
						ElseIf openQuote = m_Source.Chars(quoteIndex + 1) Then
							openQuote = Nothing
						ElseIf openQuote = Nothing Then
							openQuote = ch
						End If
					End If
					sb.Append(ch)
					escaped = False
				End If
			Next

			If sb.Length > 0 Then
				arguments.Add(sb.ToString())
			End If
			Return CType(arguments.ToArray(GetType(String)), String())

		End Function

#End Region

	End Class
End Namespace
#End Region
