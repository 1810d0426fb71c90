#Region " Imports "
Imports System.Windows.Forms
Imports System.Text
#End Region

#Region " ArgumentSplitter "
Namespace App.ArgumentParsing
	Class ArgumentSplitter
		Private m_Source As Object
		Private m_EscapeEnabled As Boolean

#Region " Public Methods "
		Public Function GetSource() As String
			Return CStr(m_Source)
		End Function

		Public Sub SetSource(ByVal value As String)
			m_Source = value
		End Sub

		Public Function FindUnquotedIndex(ByVal str As String, ByVal snext As String) As Integer
			Return FindUnquotedIndexFrom(str, snext, 0)
		End Function

		Public Function FindUnquotedIndexFrom(ByVal str As String, ByVal snext As String, ByVal start As Integer) As Integer
			Dim snow As Integer = IndexOfFrom(str, snext, start)
			While snow <> -1
				If Not IsQuoted(str, snow, start) Then Exit While
				snow = IndexOfFrom(str, snext, snow + 1)
			End While
			Return snow
		End Function

		Private Function IsQuoted(ByVal str As String, ByVal position As Integer, ByVal start As Integer) As Boolean
			Dim openQuote As Char = Nothing
			Dim escaped As Boolean = False

			For index As Integer = start To position - 1
				Dim ch As Char = CharAt(str, index)
				Dim quoteIndex As Integer = IndexOfChar(m_Source, ch)
				If quoteIndex > -1 AndAlso openQuote = CharAt(m_Source, quoteIndex) AndAlso Not escaped Then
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

			For i As Integer = 0 To GetLength(str) - 1
				Dim c As Char = CharAt(str, i)
				Dim quoteIndex As Integer = IndexOfChar(m_Source, c)
				If quoteIndex > -1 AndAlso openQuote = CharAt(m_Source, quoteIndex) AndAlso Not escaped Then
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
			Dim alz As New System.Collections.ArrayList
			Dim sb As New StringBuilder
			Dim escaped As Boolean = False
			Dim openQuote As Char = Nothing

			For x As Integer = 0 To GetLength(str) - 1
				Dim nCo As Char = CharAt(str, x)

				If IndexOfChar(seprators, nCo) <> -1 AndAlso Not escaped Then
					If openQuote = Nothing Then
						If GetBuilderLength(sb) > 0 Then
							AddItem(alz, sb.ToString())
							RemoveChars(sb, 0, GetBuilderLength(sb))
						End If
					Else
						AppendChar(sb, nCo)
					End If
				ElseIf nCo = "\"c AndAlso m_EscapeEnabled Then
					escaped = Not escaped
				Else
					Dim quoteIndex As Integer = IndexOfChar(m_Source, nCo)
					If Not escaped AndAlso quoteIndex <> -1 Then
						If quoteIndex Mod 2 = 1 Then
							If openQuote = CharAt(m_Source, quoteIndex - 1) Then
								openQuote = Nothing
							End If
						ElseIf openQuote = CharAt(m_Source, quoteIndex + 1) Then
							openQuote = Nothing
						ElseIf openQuote = Nothing Then
							openQuote = nCo
						End If
					End If
					AppendChar(sb, nCo)
					escaped = False
				End If
			Next

			If GetBuilderLength(sb) > 0 Then
				AddItem(alz, sb.ToString())
			End If
			Return CType(ToTypedArray(alz, GetTypeOf(GetType(String).TypeHandle)), String())

		End Function

#End Region

#Region " Helpers "
		Friend Shared Function AlwaysTrue() As Boolean
			Return True
		End Function

		Friend Shared Function AlwaysFalse() As Boolean
			Return False
		End Function

		Friend Shared Function IndexOfFrom(ByVal text As Object, ByVal value As Object, ByVal start As Integer) As Integer
			Return CStr(text).IndexOf(CStr(value), start)
		End Function

		Friend Shared Function CharAt(ByVal text As Object, ByVal index As Integer) As Char
			Return CStr(text).Chars(index)
		End Function

		Friend Shared Function IndexOfChar(ByVal text As Object, ByVal value As Char) As Integer
			Return CStr(text).IndexOf(value)
		End Function

		Friend Shared Function GetLength(ByVal text As Object) As Integer
			Return CStr(text).Length
		End Function

		Friend Shared Function AppendChar(ByVal builder As Object, ByVal value As Char) As Object
			Return DirectCast(builder, StringBuilder).Append(value)
		End Function

		Friend Shared Function GetBuilderLength(ByVal builder As Object) As Integer
			Return DirectCast(builder, StringBuilder).Length
		End Function

		Friend Shared Function AddItem(ByVal list As Object, ByVal item As Object) As Integer
			Return DirectCast(list, System.Collections.ArrayList).Add(item)
		End Function

		Friend Shared Function RemoveChars(ByVal builder As Object, ByVal startIndex As Integer, ByVal length As Integer) As Object
			Return DirectCast(builder, StringBuilder).Remove(startIndex, length)
		End Function

		Friend Shared Function GetTypeOf(ByVal handle As RuntimeTypeHandle) As Type
			Return Type.GetTypeFromHandle(handle)
		End Function

		Friend Shared Function ToTypedArray(ByVal list As Object, ByVal elementType As Type) As Object
			Return DirectCast(list, System.Collections.ArrayList).ToArray(elementType)
		End Function
#End Region
	End Class
End Namespace
#End Region
