Imports System.Reflection

Namespace Nordatix.MiniFramework.Data
    Partial Public Class MySql_db_class
        Implements IDataBase, IDisposable

        ''' <summary>
        ''' Builds the statement text for one object from the table's metadata. The pieces, in
        ''' order, are a decoded prefix, the table name, an opening piece, the column names, a
        ''' decoded middle piece, the values as literals and a closing piece. MetaData returns
        ''' parallel arrays keyed by decoded names, one entry per column. The same index therefore
        ''' picks a column's name, type, flag and default from every array. Any exception while a
        ''' value is read makes the whole method return String.Empty.
        ''' </summary>
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
        Public Function GetInsertForSave(ByVal TableName As String, ByVal objdb As Object, ByVal CleanUp As Boolean) As String Implements IDataBase.GetInsertForSave
            Dim dict As New Dictionary(Of String, String())
            Dim index As Integer
            ' Set during the first loop and reused unchanged by the second, so the column it names
            ' is left out of both the names and the values.
            Dim autoIncrementField As String
            Dim G_values As String
            Dim NomeField() As String
            Dim typeObj As Type
            Dim fld As FieldInfo
            Dim typeObjValues As Type
            Dim fldValue As FieldInfo
            Dim baseType As String
            Dim typeName As String
            Dim dateParts() As String
            Dim dateTimeParts() As String
            Dim timeParts() As String
            Dim dateValue As String
            Dim dateTimeValue As String
            Dim timeValue As String
            Dim yearValue As String

            ' Both loops walk these arrays by the same index and apply the same filter, which is
            ' what keeps each value in the position of its column name.
            dict = Me.MetaData(TableName, False)
            autoIncrementField = ""
            G_values = DirectCast(ConcatThreeStrings(StringDecoder.cr("SQBOAFMARQBSAFQAIABJAE4AVABPACAA"), TableName, StringDecoder.cr("IAAoAA==")), String)

            For index = 0 To dict(StringDecoder.cr("bgBhAG0AZQA=")).Length - 1
                ' The column's entry in another metadata array is split on the first character of
                ' a decoded separator, and the marker search below runs on the resulting tokens.
                NomeField = DirectCast(SplitString(dict(StringDecoder.cr("ZQB4AHQAcgBhAA=="))(index), New Char() {CharFromString(StringDecoder.cr("IAA="))}), String())

                ' Array.IndexOf compares whole tokens exactly, so the marker must stand alone as a
                ' token; text that only contains it does not count.
                If Array.IndexOf(NomeField, StringDecoder.cr("YQB1AHQAbwBfAGkAbgBjAHIAZQBtAGUAbgB0AA==")) >= 0 Then
                    autoIncrementField = dict(StringDecoder.cr("bgBhAG0AZQA="))(index)
                End If

                If StringNotEquals(dict(StringDecoder.cr("bgBhAG0AZQA="))(index), autoIncrementField) AndAlso StringNotEquals(TrimString(dict(StringDecoder.cr("dAB5AHAAZQA="))(index)), StringDecoder.cr("")) Then
                    typeObj = objdb.GetType()
                    ' The flags leave out BindingFlags.Public, so only non-public fields are
                    ' found, and the name must match exactly. A column backed by a public field or
                    ' by a property is left out of both lists.
                    fld = typeObj.GetField(dict(StringDecoder.cr("bgBhAG0AZQA="))(index), BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic)

                    'Aggiungo campo se esiste
                    If fld IsNot Nothing Then
                        G_values = DirectCast(ConcatTwoStrings(G_values, dict(StringDecoder.cr("bgBhAG0AZQA="))(index)), String)
                        If index < dict(StringDecoder.cr("bgBhAG0AZQA=")).Length - 1 Then
                            G_values = DirectCast(ConcatTwoStrings(G_values, StringDecoder.cr("LAAgAA==")), String)
                        End If
                    End If
                End If
            Next

            ' Drops the last two characters only when they equal the separator. This covers the
            ' case where the final columns were skipped.
            If StringEquals(SubstringFrom(G_values, GetStringLength(G_values) - 2), StringDecoder.cr("LAAgAA==")) Then
                G_values = DirectCast(SubstringRange(G_values, 0, GetStringLength(G_values) - 2), String)
            End If
            ' Closes the name list and opens the value list in a single decoded piece.
            G_values = DirectCast(ConcatTwoStrings(G_values, StringDecoder.cr("KQAgAFYAQQBMAFUARQBTACAAKAA=")), String)

            'prendo valori da inserire
            For index = 0 To dict(StringDecoder.cr("bgBhAG0AZQA=")).Length - 1
                If StringNotEquals(dict(StringDecoder.cr("bgBhAG0AZQA="))(index), autoIncrementField) AndAlso StringNotEquals(TrimString(dict(StringDecoder.cr("dAB5AHAAZQA="))(index)), StringDecoder.cr("")) Then
                    typeObjValues = objdb.GetType()
                    fldValue = typeObjValues.GetField(dict(StringDecoder.cr("bgBhAG0AZQA="))(index), BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic)

                    If fldValue IsNot Nothing Then
                        ' Any exception up to the Catch is logged, and the method returns
                        ' String.Empty, so the caller gets no half-built text. Examples are
                        ' ToString on a field that holds Nothing, or DirectCast to Date on a field
                        ' of another type.
                        Try
                            ' IndexOf returns 0 when the decoded marker starts the type, and -1
                            ' when the type lacks it; in both cases the whole type text is kept.
                            ' Example: a marker at index 7 keeps characters 0 to 6 as the base
                            ' type.
                            If IndexOfString(dict(StringDecoder.cr("dAB5AHAAZQA="))(index), StringDecoder.cr("KAA=")) > 0 Then
                                baseType = DirectCast(SubstringRange(dict(StringDecoder.cr("dAB5AHAAZQA="))(index), 0, IndexOfString(dict(StringDecoder.cr("dAB5AHAAZQA="))(index), StringDecoder.cr("KAA="))), String)
                            Else
                                baseType = dict(StringDecoder.cr("dAB5AHAAZQA="))(index)
                            End If

                            ' rilevo il tipo
                            typeName = DirectCast(TrimString(baseType), String)

                            Select Case typeName
                                Case StringDecoder.cr("bgBhAHQAaQBvAG4AYQBsACAAYwBoAGEAcgA="), StringDecoder.cr("YwBoAGEAcgA="), StringDecoder.cr("dgBhAHIAYwBoAGEAcgA="), StringDecoder.cr("bgBhAHQAaQBvAG4AYQBsACAAdgBhAHIAYwBoAGEAcgA="), StringDecoder.cr(""), StringDecoder.cr("dABpAG4AeQB0AGUAeAB0AA=="), StringDecoder.cr("YgBsAG8AYgA="), StringDecoder.cr(""), StringDecoder.cr(""), StringDecoder.cr(""), StringDecoder.cr(""), StringDecoder.cr(""), StringDecoder.cr("ZQBuAHUAbQA="), StringDecoder.cr("cwBlAHQA"), StringDecoder.cr("")
                                    ' There are three outcomes. If the upper-cased flag equals a
                                    ' decoded word and the trimmed value equals a decoded
                                    ' constant, the raw value goes in unquoted. If only the value
                                    ' test holds, a decoded literal is appended. Otherwise the
                                    ' value is escaped and quoted.
                                    If StringEquals(ToUpperString(dict(StringDecoder.cr(""))(index)), StringDecoder.cr("WQBFAFMA")) AndAlso StringEquals(TrimString(GetFieldValue(fldValue, objdb).ToString()), StringDecoder.cr("")) Then
                                        G_values = DirectCast(ConcatTwoStrings(G_values, GetFieldValue(fldValue, objdb).ToString()), String)
                                    ElseIf StringEquals(TrimString(GetFieldValue(fldValue, objdb).ToString()), StringDecoder.cr("")) Then
                                        G_values = DirectCast(ConcatTwoStrings(G_values, StringDecoder.cr("JwAnAA==")), String)
                                    ElseIf CleanUp Then
                                        G_values = DirectCast(ConcatFourStrings(G_values, StringDecoder.cr("JwA="), CleanupText(GetFieldValue(fldValue, objdb).ToString()), StringDecoder.cr("JwA=")), String)
                                    Else
                                        G_values = DirectCast(ConcatFourStrings(G_values, StringDecoder.cr("JwA="), Global.MySql.Data.MySqlClient.MySqlHelper.EscapeString(GetFieldValue(fldValue, objdb).ToString()), StringDecoder.cr("JwA=")), String)
                                    End If

                                Case StringDecoder.cr("ZABhAHQAZQA=")
                                    If StringEquals(ToUpperString(dict(StringDecoder.cr(""))(index)), StringDecoder.cr("WQBFAFMA")) AndAlso StringEquals(TrimString(GetFieldValue(fldValue, objdb).ToString()), StringDecoder.cr("")) Then
                                        G_values = DirectCast(ConcatTwoStrings(G_values, GetFieldValue(fldValue, objdb).ToString()), String)
                                    Else
                                        ' Upper bound 4 gives five slots: year, separator, month,
                                        ' separator, day. Month and Day are not zero-padded, so
                                        ' month 3 and day 5 are written as 3 and 5.
                                        dateParts = New String(4) {}
                                        dateParts(0) = DirectCast(GetFieldValue(fldValue, objdb), Date).Year.ToString()
                                        dateParts(1) = StringDecoder.cr("LQA=")
                                        dateParts(2) = DirectCast(GetFieldValue(fldValue, objdb), Date).Month.ToString()
                                        dateParts(3) = StringDecoder.cr("LQA=")
                                        dateParts(4) = DirectCast(GetFieldValue(fldValue, objdb), Date).Day.ToString()
                                        dateValue = DirectCast(ConcatStringArray(dateParts), String)

                                        ' This is the first of three outcomes for a date that
                                        ' matches the decoded Like pattern. Here the flag holds
                                        ' and the default is missing, so a decoded literal is
                                        ' appended. The Is Nothing test comes first, and OrElse
                                        ' then skips trimming a Nothing default, which would
                                        ' throw.
                                        If MatchesPattern(dateValue, StringDecoder.cr("MQAtADEALQAxAA==")) AndAlso StringEquals(ToUpperString(dict(StringDecoder.cr(""))(index)), StringDecoder.cr("WQBFAFMA")) AndAlso (dict(StringDecoder.cr("ZABlAGYAYQB1AGwAdAA="))(index) Is Nothing OrElse StringEquals(TrimString(dict(StringDecoder.cr("ZABlAGYAYQB1AGwAdAA="))(index)), StringDecoder.cr(""))) Then
                                            G_values = DirectCast(ConcatTwoStrings(G_values, StringDecoder.cr("TgBVAEwATAA=")), String)
                                        ElseIf MatchesPattern(dateValue, StringDecoder.cr("MQAtADEALQAxAA==")) Then
                                            If IsNullOrEmptyString(dict(StringDecoder.cr("ZABlAGYAYQB1AGwAdAA="))(index)) Then
                                                G_values = DirectCast(ConcatTwoStrings(G_values, StringDecoder.cr("JwAwADAAMAAxAC0AMAAxAC0AMAAxACcA")), String)
                                            Else
                                                G_values = DirectCast(ConcatFourStrings(G_values, StringDecoder.cr("JwA="), dict(StringDecoder.cr("ZABlAGYAYQB1AGwAdAA="))(index), StringDecoder.cr("JwA=")), String)
                                            End If
                                        ElseIf CleanUp Then
                                            G_values = DirectCast(ConcatFourStrings(G_values, StringDecoder.cr("JwA="), CleanupText(dateValue), StringDecoder.cr("JwA=")), String)
                                        Else
                                            G_values = DirectCast(ConcatFourStrings(G_values, StringDecoder.cr("JwA="), dateValue, StringDecoder.cr("JwA=")), String)
                                        End If
                                    End If

                                Case StringDecoder.cr("")
                                    If StringEquals(ToUpperString(dict(StringDecoder.cr(""))(index)), StringDecoder.cr("WQBFAFMA")) AndAlso StringEquals(TrimString(GetFieldValue(fldValue, objdb).ToString()), StringDecoder.cr("")) Then
                                        G_values = DirectCast(ConcatTwoStrings(G_values, GetFieldValue(fldValue, objdb).ToString()), String)
                                    Else
                                        ' Upper bound 10 gives eleven slots: the date parts, then
                                        ' hour, minute and second, each unpadded. Hour uses the 0
                                        ' to 23 scale, so nine in the evening is written as 21.
                                        dateTimeParts = New String(10) {}
                                        dateTimeParts(0) = DirectCast(GetFieldValue(fldValue, objdb), Date).Year.ToString()
                                        dateTimeParts(1) = StringDecoder.cr("LQA=")
                                        dateTimeParts(2) = DirectCast(GetFieldValue(fldValue, objdb), Date).Month.ToString()
                                        dateTimeParts(3) = StringDecoder.cr("LQA=")
                                        dateTimeParts(4) = DirectCast(GetFieldValue(fldValue, objdb), Date).Day.ToString()
                                        dateTimeParts(5) = StringDecoder.cr("IAA=")
                                        dateTimeParts(6) = DirectCast(GetFieldValue(fldValue, objdb), Date).Hour.ToString()
                                        dateTimeParts(7) = StringDecoder.cr("OgA=")
                                        dateTimeParts(8) = DirectCast(GetFieldValue(fldValue, objdb), Date).Minute.ToString()
                                        dateTimeParts(9) = StringDecoder.cr("OgA=")
                                        dateTimeParts(10) = DirectCast(GetFieldValue(fldValue, objdb), Date).Second.ToString()
                                        dateTimeValue = DirectCast(ConcatStringArray(dateTimeParts), String)

                                        ' This is the same three-way choice as the date group,
                                        ' with its own fallback literal for a matching value that
                                        ' has no default.
                                        If MatchesPattern(dateTimeValue, StringDecoder.cr("MQAtADEALQAxAA==")) AndAlso StringEquals(ToUpperString(dict(StringDecoder.cr(""))(index)), StringDecoder.cr("WQBFAFMA")) AndAlso (dict(StringDecoder.cr("ZABlAGYAYQB1AGwAdAA="))(index) Is Nothing OrElse StringEquals(TrimString(dict(StringDecoder.cr("ZABlAGYAYQB1AGwAdAA="))(index)), StringDecoder.cr(""))) Then
                                            G_values = DirectCast(ConcatTwoStrings(G_values, StringDecoder.cr("TgBVAEwATAA=")), String)
                                        ElseIf MatchesPattern(dateTimeValue, StringDecoder.cr("MQAtADEALQAxAA==")) Then
                                            If IsNullOrEmptyString(dict(StringDecoder.cr("ZABlAGYAYQB1AGwAdAA="))(index)) Then
                                                G_values = DirectCast(ConcatTwoStrings(G_values, StringDecoder.cr("JwAwADAAMAAxAC0AMAAxAC0AMAAxACAAMAAwADoAMAAwADoAMAAwACcA")), String)
                                            Else
                                                G_values = DirectCast(ConcatFourStrings(G_values, StringDecoder.cr("JwA="), dict(StringDecoder.cr("ZABlAGYAYQB1AGwAdAA="))(index), StringDecoder.cr("JwA=")), String)
                                            End If
                                        ElseIf CleanUp Then
                                            G_values = DirectCast(ConcatFourStrings(G_values, StringDecoder.cr("JwA="), CleanupText(dateTimeValue), StringDecoder.cr("JwA=")), String)
                                        Else
                                            G_values = DirectCast(ConcatFourStrings(G_values, StringDecoder.cr("JwA="), dateTimeValue, StringDecoder.cr("JwA=")), String)
                                        End If
                                    End If

                                Case StringDecoder.cr("dABpAG0AZQA=")
                                    If StringEquals(ToUpperString(dict(StringDecoder.cr(""))(index)), StringDecoder.cr("WQBFAFMA")) AndAlso StringEquals(TrimString(GetFieldValue(fldValue, objdb).ToString()), StringDecoder.cr("")) Then
                                        G_values = DirectCast(ConcatTwoStrings(G_values, GetFieldValue(fldValue, objdb).ToString()), String)
                                    Else
                                        ' Only the time of day is taken from the Date. Unlike the
                                        ' date groups, this branch has no pattern test and no
                                        ' default, so the value is always quoted, and also trimmed
                                        ' and escaped when CleanUp is set.
                                        timeParts = New String(4) {}
                                        timeParts(0) = DirectCast(GetFieldValue(fldValue, objdb), Date).Hour.ToString()
                                        timeParts(1) = StringDecoder.cr("OgA=")
                                        timeParts(2) = DirectCast(GetFieldValue(fldValue, objdb), Date).Minute.ToString()
                                        timeParts(3) = StringDecoder.cr("OgA=")
                                        timeParts(4) = DirectCast(GetFieldValue(fldValue, objdb), Date).Second.ToString()
                                        timeValue = DirectCast(ConcatStringArray(timeParts), String)

                                        If CleanUp Then
                                            G_values = DirectCast(ConcatFourStrings(G_values, StringDecoder.cr("JwA="), CleanupText(timeValue), StringDecoder.cr("JwA=")), String)
                                        Else
                                            G_values = DirectCast(ConcatFourStrings(G_values, StringDecoder.cr("JwA="), timeValue, StringDecoder.cr("JwA=")), String)
                                        End If
                                    End If

                                Case StringDecoder.cr("eQBlAGEAcgA=")
                                    If StringEquals(ToUpperString(dict(StringDecoder.cr(""))(index)), StringDecoder.cr("WQBFAFMA")) AndAlso StringEquals(TrimString(GetFieldValue(fldValue, objdb).ToString()), StringDecoder.cr("")) Then
                                        G_values = DirectCast(ConcatTwoStrings(G_values, GetFieldValue(fldValue, objdb).ToString()), String)
                                    Else
                                        ' The year becomes text, such as 2000 written as 2000.
                                        ' When it matches the decoded Like pattern, the metadata
                                        ' default is quoted in its place.
                                        yearValue = DirectCast(GetFieldValue(fldValue, objdb), Date).Year.ToString()

                                        If MatchesPattern(yearValue, StringDecoder.cr("MQA=")) Then
                                            G_values = DirectCast(ConcatFourStrings(G_values, StringDecoder.cr("JwA="), dict(StringDecoder.cr("ZABlAGYAYQB1AGwAdAA="))(index), StringDecoder.cr("JwA=")), String)
                                        ElseIf CleanUp Then
                                            G_values = DirectCast(ConcatFourStrings(G_values, StringDecoder.cr("JwA="), CleanupText(yearValue), StringDecoder.cr("JwA=")), String)
                                        Else
                                            G_values = DirectCast(ConcatFourStrings(G_values, StringDecoder.cr("JwA="), yearValue, StringDecoder.cr("JwA=")), String)
                                        End If
                                    End If

                                Case StringDecoder.cr(""), StringDecoder.cr("YgBpAHQA"), StringDecoder.cr("YgBvAG8AbAA="), StringDecoder.cr(""), StringDecoder.cr(""), StringDecoder.cr("bQBlAGQAaQB1AG0AaQBuAHQA"), StringDecoder.cr("aQBuAHQA"), StringDecoder.cr("aQBuAHQAZQBnAGUAcgA="), StringDecoder.cr(""), StringDecoder.cr("ZgBsAG8AYQB0AA=="), StringDecoder.cr("ZABvAHUAYgBsAGUA"), StringDecoder.cr("ZABvAHUAYgBsAGUAIAB1AG4AcwBpAGcAbgBlAGQA"), StringDecoder.cr(""), StringDecoder.cr("cgBlAGEAbAA="), StringDecoder.cr("ZABlAGMAaQBtAGEAbAA="), StringDecoder.cr("ZABlAGMA"), StringDecoder.cr(""), StringDecoder.cr(""), StringDecoder.cr("")
                                    If StringEquals(ToUpperString(dict(StringDecoder.cr(""))(index)), StringDecoder.cr("WQBFAFMA")) AndAlso StringEquals(TrimString(GetFieldValue(fldValue, objdb).ToString()), StringDecoder.cr("")) Then
                                        G_values = DirectCast(ConcatTwoStrings(G_values, GetFieldValue(fldValue, objdb).ToString()), String)
                                    Else
                                        ' Every occurrence of one decoded character in the value's
                                        ' text is replaced with another before escaping. Values in
                                        ' this group are quoted like text.
                                        G_values = DirectCast(ConcatFourStrings(G_values, StringDecoder.cr("JwA="), Global.MySql.Data.MySqlClient.MySqlHelper.EscapeString(DirectCast(ReplaceString(GetFieldValue(fldValue, objdb).ToString(), StringDecoder.cr("LAA="), StringDecoder.cr("LgA=")), String)), StringDecoder.cr("JwA=")), String)
                                    End If

                                Case Else
                                    ' The log gets a new Exception that was never thrown, so it
                                    ' carries no stack trace. No value is appended for this
                                    ' column, and the loop goes on.
                                    LogException(DirectCast(ConcatThreeStrings(StringDecoder.cr("RQBSAFIATwBSACAARwBlAHQASQBuAHMAZQByAHQARgBvAHIAUwBhAHYAZQAoACkAIABtAGUAdABoAG8AZAAhAA0ACgANAAoA"), dict(StringDecoder.cr("dAB5AHAAZQA="))(index), StringDecoder.cr("IABUAHkAcABlACAAaQBzACAATgBvAHQAIABzAHUAcABwAG8AcgB0AGUAZAAhAA==")), String), New Exception())
                            End Select

                            If index < dict(StringDecoder.cr("bgBhAG0AZQA=")).Length - 1 Then
                                G_values = DirectCast(ConcatTwoStrings(G_values, StringDecoder.cr("LAAgAA==")), String)
                            End If
                        Catch ex As Exception
                            ' The log message names the column and its type. The method returns
                            ' String.Empty instead of a partial statement.
                            LogException(DirectCast(ConcatFourStrings(StringDecoder.cr("RQBSAFIATwBSACAARwBlAHQASQBuAHMAZQByAHQARgBvAHIAUwBhAHYAZQAoACkAIABtAGUAdABoAG8AZAAhAA0ACgANAAoARQByAHIAbwByACAAdwBoAGkAbABlACAAcAByAG8AYwBlAHMAcwBpAG4AZwAgAGYAaQBlAGwAZAA6AA0ACgAgAE4AYQBtAGUAOgA="), dict(StringDecoder.cr("bgBhAG0AZQA="))(index), StringDecoder.cr("DQAKACAAVAB5AHAAZQA6ACAA"), dict(StringDecoder.cr("dAB5AHAAZQA="))(index)), String), ex)
                            Return String.Empty
                        End Try
                    End If
                End If
            Next

            If StringEquals(SubstringFrom(G_values, GetStringLength(G_values) - 2), StringDecoder.cr("LAAgAA==")) Then
                G_values = DirectCast(SubstringRange(G_values, 0, GetStringLength(G_values) - 2), String)
            End If
            ' The closing piece is appended after the last value, and the text is returned as
            ' built, with no further checks.
            G_values = DirectCast(ConcatTwoStrings(G_values, StringDecoder.cr("KQAgAA==")), String)

            Return G_values
        End Function

#Region " Helpers "
        ''' <summary>
        ''' These helpers take Object and convert with CStr. String.Concat treats a Nothing argument
        ''' as empty, so concatenating a missing piece does not throw.
        ''' </summary>
        Friend Shared Function ConcatTwoStrings(ByVal first As Object, ByVal second As Object) As Object
            Return String.Concat(first, second)
        End Function

        Friend Shared Function ConcatThreeStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object) As Object
            Return String.Concat(first, second, third)
        End Function

        Friend Shared Function ConcatFourStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object, ByVal fourth As Object) As Object
            Return String.Concat(first, second, third, fourth)
        End Function

        ''' <summary>
        ''' DirectCast requires a String(); any other array type throws InvalidCastException.
        ''' Nothing elements are concatenated as empty.
        ''' </summary>
        Friend Shared Function ConcatStringArray(ByVal parts As Object) As Object
            Return String.Concat(DirectCast(parts, String()))
        End Function

        ''' <summary>
        ''' Split keeps empty entries, so two separators in a row give an empty token.
        ''' </summary>
        Friend Shared Function SplitString(ByVal text As Object, ByVal separators As Char()) As Object
            Return CStr(text).Split(separators)
        End Function

        ''' <summary>
        ''' Chars(0) throws IndexOutOfRangeException when the text is empty.
        ''' </summary>
        Friend Shared Function CharFromString(ByVal text As Object) As Char
            Return CStr(text).Chars(0)
        End Function

        ''' <summary>
        ''' String.Equals compares ordinally, so case and accents must match exactly.
        ''' </summary>
        Friend Shared Function StringEquals(ByVal first As Object, ByVal second As Object) As Boolean
            Return String.Equals(CStr(first), CStr(second))
        End Function

        Friend Shared Function StringNotEquals(ByVal first As Object, ByVal second As Object) As Boolean
            Return Not StringEquals(first, second)
        End Function

        ''' <summary>
        ''' CStr of Nothing stays Nothing, so trimming a Nothing value throws
        ''' NullReferenceException.
        ''' </summary>
        Friend Shared Function TrimString(ByVal text As Object) As Object
            Return CStr(text).Trim()
        End Function

        ''' <summary>
        ''' ToUpper uses the current culture, so the flag comparison can depend on the thread's
        ''' culture.
        ''' </summary>
        Friend Shared Function ToUpperString(ByVal text As Object) As Object
            Return CStr(text).ToUpper()
        End Function

        ''' <summary>
        ''' Substring throws when start is negative or past the end, so a text shorter than two
        ''' characters would make the tail check throw.
        ''' </summary>
        Friend Shared Function SubstringFrom(ByVal text As Object, ByVal start As Integer) As Object
            Return CStr(text).Substring(start)
        End Function

        Friend Shared Function SubstringRange(ByVal text As Object, ByVal start As Integer, ByVal length As Integer) As Object
            Return CStr(text).Substring(start, length)
        End Function

        Friend Shared Function GetStringLength(ByVal text As Object) As Integer
            Return CStr(text).Length
        End Function

        Friend Shared Function IndexOfString(ByVal text As Object, ByVal value As Object) As Integer
            Return CStr(text).IndexOf(CStr(value))
        End Function

        Friend Shared Function ReplaceString(ByVal text As Object, ByVal oldValue As Object, ByVal newValue As Object) As Object
            Return CStr(text).Replace(CStr(oldValue), CStr(newValue))
        End Function

        ''' <summary>
        ''' Nothing and an empty text both count here, unlike StringEquals.
        ''' </summary>
        Friend Shared Function IsNullOrEmptyString(ByVal text As Object) As Boolean
            Return String.IsNullOrEmpty(CStr(text))
        End Function

        ''' <summary>
        ''' For a static field, FieldInfo.GetValue ignores the target, so static and instance fields
        ''' read the same way here.
        ''' </summary>
        Friend Shared Function GetFieldValue(ByVal field As Object, ByVal target As Object) As Object
            Return DirectCast(field, FieldInfo).GetValue(target)
        End Function

        ''' <summary>The value trimmed and escaped for a quoted SQL literal.</summary>
        Friend Shared Function CleanupText(ByVal text As String) As String
            ' Text that is Nothing throws here; the callers pass ToString results.
            Return Global.MySql.Data.MySqlClient.MySqlHelper.EscapeString(text.Trim())
        End Function

        ''' <summary>True when the whole value matches the pattern (Visual Basic's Like).</summary>
        Friend Shared Function MatchesPattern(ByVal value As Object, ByVal pattern As Object) As Boolean
            ' Like treats *, ? and # and bracket lists as wildcards, and Option Compare decides
            ' whether case matters.
            Return CStr(value) Like CStr(pattern)
        End Function
#End Region

    End Class
End Namespace
