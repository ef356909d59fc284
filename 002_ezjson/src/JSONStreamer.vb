' Converts between JSON text and JSONValue trees in both directions. Reading is a
' recursive-descent parser over a StringReader: ReadJSONValue looks at the next non-space
' character and hands off to the object, array, string, number or literal reader, and each reader
' consumes exactly its own text, leaving the following character for its caller. Object and array
' readers call ReadJSONValue again for each member, so nesting follows the input. Writing passes a
' StreamWriter and a fresh Indenter down the value tree and collects the output through a
' MemoryStream, with EncodeString escaping string contents.
Imports System.IO

Public Class JSONStreamer
    Private Shared ReadOnly Backslash As Char = "\".ToCharArray()(0)
    Private Shared ReadOnly Quote As Char = """".ToCharArray()(0)
    Private Shared ReadOnly Forwardslash As Char = "/".ToCharArray()(0)
    Private Shared ReadOnly Backspace As Char = vbBack
    Private Shared ReadOnly Formfeed As Char = vbFormFeed
    Private Shared ReadOnly Linefeed As Char = vbLf
    Private Shared ReadOnly VerticalTab As Char = vbVerticalTab
    Private Shared ReadOnly CarriageReturn As Char = vbCr
    Private Shared ReadOnly Tab As Char = vbTab
    Private Shared ReadOnly OpenCBracket As Char = "{".ToCharArray()(0)
    Private Shared ReadOnly CloseCBracket As Char = "}".ToCharArray()(0)
    Private Shared ReadOnly OpenSqBracket As Char = "[".ToCharArray()(0)
    Private Shared ReadOnly CloseSqBracket As Char = "]".ToCharArray()(0)
    Private Shared ReadOnly Colon As Char = ":".ToCharArray()(0)
    Private Shared ReadOnly Comma As Char = ",".ToCharArray()(0)

    Private Shared ReadOnly cFalse() As Char = "false".ToCharArray
    Private Shared ReadOnly cTrue() As Char = "true".ToCharArray()
    Private Shared ReadOnly cNull() As Char = "null".ToCharArray()
    Private Shared ReadOnly cPeriod As Char = ".".ToCharArray()(0)
    Private Shared ReadOnly cE As Char = "e".ToCharArray()(0)

    ''' <summary>
    ''' Together these two arrays hold the nine characters that isControlChar reports and
    ''' EncodeString escapes; splitting them across two arrays does not change any result.
    ''' </summary>
    Private Shared ReadOnly ControlChars() As Char = {Backslash, Quote, Forwardslash, Tab}
    Private Shared ReadOnly ControlChars2() As Char = {Formfeed, Linefeed, VerticalTab, Backspace, CarriageReturn}
    ''' <summary>
    ''' The characters ReadJSONValue accepts as the start of a value. '.' is included, so ".5" is
    ''' read as a number; 't', 'f' and 'n' only pick the literal reader, which then checks the whole
    ''' word.
    ''' </summary>
    Private Shared ReadOnly PossibleValueStartingChars() As Char = {Quote, OpenCBracket, OpenSqBracket, cTrue(0), cFalse(0), cNull(0), "-".ToCharArray()(0), "0".ToCharArray()(0), "1".ToCharArray()(0), "2".ToCharArray()(0), "3".ToCharArray()(0), "4".ToCharArray()(0), "5".ToCharArray()(0), "6".ToCharArray()(0), "7".ToCharArray()(0), "8".ToCharArray()(0), "9".ToCharArray()(0), cPeriod}

    ''' <summary>
    ''' Writes the value tree into an in-memory stream and reads it back as a string, so the same
    ''' stream-based WriteJSON code serves string output.
    ''' </summary>
    Public Function WriteJSONData(pJSONObject As JSONObject) As String
        Dim myMemoryStream As New MemoryStream()
        Dim myStreamWriter As New StreamWriter(myMemoryStream)
        Try
            Dim ind As New Indenter()
            pJSONObject.WriteJSON(myStreamWriter, ind)

            ' The writer buffers characters, so without this flush the bytes may not have reached
            ' the memory stream yet and the read would return too little.
            myStreamWriter.Flush()
            ' After writing, the position sits at the end of the stream; rewinding is what lets
            ' ReadToEnd return the whole text instead of an empty string.
            myMemoryStream.Position = 0
            Dim myStreamReader As New StreamReader(myMemoryStream)
            Try
                Return myStreamReader.ReadToEnd()
            Catch ex As Exception
                myMemoryStream.Close()
                Throw ex
            End Try
        Catch ex As Exception
            Throw ex

        End Try
    End Function

    ''' <summary>
    ''' Wraps the text in quotes and escapes every character isControlChar reports. For example, the
    ''' input a"b followed by a line feed becomes "a\"b\n", and '/' comes out as \/.
    ''' </summary>
    Public Shared Function EncodeString(pString As String) As String
        Dim myCharList As New List(Of Char)
        myCharList.Add(Quote)
        For Each c As Char In pString.ToCharArray()
            If isControlChar(c) Then
                addCtrlCharEncoding(myCharList, c)
            Else
                myCharList.Add(c)
            End If
        Next
        myCharList.Add(Quote)
        Return New String(myCharList.ToArray)
    End Function

    ''' <summary>
    ''' Always writes the backslash first and then the letter or character that follows it, so the
    ''' caller only adds characters isControlChar has already accepted.
    ''' </summary>
    Private Shared Sub addCtrlCharEncoding(ByVal chars As List(Of Char), ByVal c As Char)
        chars.Add("\"c)
        Select Case c
            Case Tab
                chars.Add("t"c)
            Case Linefeed
                chars.Add("n"c)
            Case VerticalTab
                chars.AddRange("u000b")
            Case Backslash
                chars.Add(Backslash)
            Case Quote
                chars.Add(Quote)
            Case Forwardslash
                chars.Add(Forwardslash)
            Case Formfeed
                chars.Add("f"c)
            Case Backspace
                chars.Add("b"c)
            Case CarriageReturn
                chars.Add("r"c)
        End Select
    End Sub

    ''' <summary>
    ''' True only for the nine characters listed in ControlChars and ControlChars2; ReadJSONString
    ''' also relies on this to decide which escaped characters it accepts.
    ''' </summary>
    Public Shared Function isControlChar(ByVal myChar As Char) As Boolean
        For Each c As Char In ControlChars
            If myChar = c Then Return True
        Next

        For Each c As Char In ControlChars2
            If myChar = c Then Return True
        Next
        Return False
    End Function

    Public Shared Function xEncodeString(pString As String) As String
        Dim myCharList As New List(Of Char)
        myCharList.Add(Quote)
        For Each c As Char In pString.ToCharArray()
            For Each cc As Char In ControlChars
                If c = cc Then
                    myCharList.Add(Backslash)
                    Exit For
                End If
            Next
            myCharList.Add(c)
        Next
        myCharList.Add(Quote)
        Return New String(myCharList.ToArray)
    End Function

    ''' <summary>
    ''' The top-level value must be an object, because ReadJSONObject throws at any other opening
    ''' character. Reading stops at the object's closing brace, and nothing after it is examined.
    ''' </summary>
    Public Function ReadJSONData(ByVal pJSONData As StringReader) As Dictionary(Of String, JSONValue)
        Return ReadJSONObject(pJSONData).GetKnownObjectAsDictionary
    End Function
    ''' <summary>
    ''' The reader is closed in Finally, so it is released whether parsing succeeds or throws.
    ''' </summary>
    Public Function ReadJSONData(ByVal pJSONData As String) As Dictionary(Of String, JSONValue)
        Dim myStringReader As New StringReader(pJSONData)
        Try
            Return ReadJSONData(myStringReader)

        Catch ex As Exception
            Throw ex
        Finally
            myStringReader.Close()
        End Try

    End Function

    ''' <summary>
    ''' Expects '[' after optional whitespace, then reads values separated by commas until ']'. Each
    ''' element is parsed by ReadJSONValue, so arrays may hold any value type, including nested
    ''' arrays and objects.
    ''' </summary>
    Private Function ReadJSONArray(ByVal pStream As StringReader) As JSONValue
        SkipWhiteSpaceTo(pStream, OpenSqBracket)
        pStream.Read()

        Dim myList As New List(Of JSONValue)

        GoToNextNonWhiteSpaceChar(pStream)
        ' Handles "[]" and "[ ]" separately, because the loop below would otherwise try to read a
        ' value starting at ']' and throw.
        If ChrW(pStream.Peek) = CloseSqBracket Then
            pStream.Read()
            Return New JSONValue(myList)
        End If
        While True
            Dim nextValue As JSONValue = ReadJSONValue(pStream)
            myList.Add(nextValue)

            GoToNextNonWhiteSpaceChar(pStream)

            ' After each element only ']' (end) or ',' (another element follows) is allowed; a
            ' trailing comma leads into ReadJSONValue and throws there.
            Dim nextChar = ChrW(pStream.Peek)
            If nextChar = CloseSqBracket Then
                pStream.Read()
                Return New JSONValue(myList)
            ElseIf nextChar = Comma Then
                pStream.Read()
            Else
                Throw New Exception("Expected , or }")
            End If
        End While

    End Function

    Private Function ReadJSONNumber(ByVal pStream As StringReader) As Double
        Dim myResult As Double = 0.0
        Try
            ' JSON numbers always use '.', whatever the machine's culture. Any parse failure, including
            ' malformed text such as "1-2" or an end-of-input error from ReadToEndOfDigits, fails the read.
            myResult = Double.Parse(ReadToEndOfDigits(pStream), System.Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            Throw
        End Try
        Return myResult
    End Function

    ''' <summary>
    ''' Collects the longest run of digits, '.', 'e'/'E', '-' and '+', stopping before the first
    ''' other character without consuming it. For example, "-1.5e+3," yields "-1.5e+3" and leaves
    ''' the ',' for the caller. Double.Parse then turns that into -1500.
    ''' </summary>
    Private Function ReadToEndOfDigits(ByVal pStream As StringReader) As String
        Dim myCharList As New List(Of Char)
        While pStream.Peek() >= 0
            Dim c As Char = ChrW(pStream.Peek())
            If Char.IsDigit(c) OrElse c = cPeriod OrElse Char.ToLower(c) = cE OrElse Char.ToLower(c) = "-"c OrElse Char.ToLower(c) = "+"c Then
                myCharList.Add(c)
            Else
                Return New String(myCharList.ToArray)
            End If
            pStream.Read()
        End While
        ' Reaching end of input while still inside the number throws, so a number must be followed
        ' by another character; inside an object or array the closing bracket or comma fills that
        ' role.
        Throw New Exception("End of file reached.")
    End Function

    ''' <summary>
    ''' Expects '{' after optional whitespace, then reads "key": value pairs separated by commas
    ''' until '}'. Each value goes through ReadJSONValue, so objects nest through mutual recursion
    ''' with the array reader.
    ''' </summary>
    Private Function ReadJSONObject(ByVal pStream As StringReader) As JSONValue
        SkipWhiteSpaceTo(pStream, OpenCBracket)
        pStream.Read()

        Dim mydictionary As New Dictionary(Of String, JSONValue)

        GoToNextNonWhiteSpaceChar(pStream)
        If ChrW(pStream.Peek) = CloseCBracket Then
            pStream.Read()
            Return New JSONValue(mydictionary)
        End If

        While True
            ' Keys go through the same string reader as values, so they must be quoted and may
            ' contain escapes.
            Dim nextKey As String = ReadJSONString(pStream).GetKnownString

            SkipWhiteSpaceTo(pStream, Colon)
            pStream.Read()
            Dim nextValue As JSONValue = ReadJSONValue(pStream)

            ' Dictionary.Add throws ArgumentException on a repeated key, so input with duplicate
            ' keys fails instead of keeping one of the values.
            mydictionary.Add(nextKey, nextValue)

            GoToNextNonWhiteSpaceChar(pStream)

            Dim nextChar = ChrW(pStream.Peek)
            If nextChar = CloseCBracket Then
                pStream.Read()
                Return New JSONValue(mydictionary)
            ElseIf nextChar = Comma Then
                pStream.Read()
            Else
                Throw New Exception("Expected , or }")
            End If
        End While
    End Function

    ''' <summary>
    ''' Advances past whitespace and leaves the next character unread. Running out of input throws,
    ''' because every caller still expects a closing bracket or separator.
    ''' </summary>
    Private Sub GoToNextNonWhiteSpaceChar(ByVal pStream As StringReader)
        While pStream.Peek() >= 0
            If Char.IsWhiteSpace(ChrW(pStream.Peek)) Then
                pStream.Read()
            Else
                Return
            End If
        End While
        Throw New Exception("End of file reached.")
    End Sub
    ''' <summary>
    ''' Chooses the reader from the first non-space character alone; each reader then validates the
    ''' rest of its token.
    ''' </summary>
    Private Function ReadJSONValue(ByVal pStream As StringReader) As JSONValue
        SkipWhiteSpaceTo(pStream, PossibleValueStartingChars)


        Dim c As Char = ChrW(pStream.Peek)

        Select Case c
            Case Quote
                Return ReadJSONString(pStream)
            Case OpenCBracket
                Return ReadJSONObject(pStream)
            Case OpenSqBracket
                Return ReadJSONArray(pStream)
            Case "t"c
                Return ReadJSONTrue(pStream)
            Case "f"c
                Return ReadJSONFalse(pStream)
            Case "n"c
                Return ReadJSONNull(pStream)
            Case Else
                If Char.IsDigit(c) OrElse c = "-"c OrElse c = "."c Then
                    Return New JSONValue(ReadJSONNumber(pStream))
                Else
                    Throw New Exception("Unexpected character: " & c.ToString)
                End If
        End Select
    End Function

    ''' <summary>
    ''' Skips whitespace until the next character is one of pChars, leaving it unread. Any other
    ''' non-space character, or end of input, throws.
    ''' </summary>
    Private Sub SkipWhiteSpaceTo(ByVal pStream As StringReader, ByVal pChars() As Char)
        While pStream.Peek() >= 0
            If Not Char.IsWhiteSpace(ChrW(pStream.Peek())) Then
                For Each C As Char In pChars
                    If ChrW(pStream.Peek) = C Then Return
                Next
                Throw New Exception("Unexpected character.")
            Else
                pStream.Read()
            End If
        End While
        Throw New Exception("Expected: " + New String(pChars) + " End of file reached.")
    End Sub

    Private Function decodeEscapedUnicodeChar(ByVal pStream As StringReader) As Char
        Dim i As Integer = 0
        Dim myHexString(3) As Char

        While pStream.Peek >= 0 And i <= 3
            myHexString(i) = ChrW(pStream.Read)
            i += 1
        End While

        Dim myChar As Char = ChrW(Integer.Parse(New String(myHexString), System.Globalization.NumberStyles.HexNumber))
        Return myChar
    End Function
    ''' <summary>
    ''' Same as the array overload but for a single expected character, and the error names the
    ''' character that was expected.
    ''' </summary>
    Private Sub SkipWhiteSpaceTo(ByVal pStream As StringReader, ByVal pChar As Char)
        While pStream.Peek() >= 0
            Dim c As Char = ChrW(pStream.Peek)
            If c = pChar Then
                Return
            ElseIf Not Char.IsWhiteSpace(c) Then
                Throw New Exception("Expected: " & pChar.ToString)
            Else
                pStream.Read()
            End If
        End While
        Throw New Exception("Expected: " & pChar.ToString + " End of file reached.")
    End Sub

    ''' <summary>
    ''' Each literal reader consumes exactly the letters of its word and throws at the first
    ''' mismatch; the character after the word is left for the caller.
    ''' </summary>
    Private Function ReadJSONFalse(ByVal pStream As StringReader) As JSONValue
        For Each C As Char In cFalse
            If C <> ChrW(pStream.Read()) Then Throw New Exception("Expected: " + New String(cFalse))
        Next
        Return New JSONValue(False)
    End Function
    Private Function ReadJSONTrue(ByVal pStream As StringReader) As JSONValue
        For Each C As Char In cTrue
            If C <> ChrW(pStream.Read()) Then Throw New Exception("Expected: " + New String(cTrue))
        Next
        Return New JSONValue(True)
    End Function
    Private Function ReadJSONNull(ByVal pStream As StringReader) As JSONValue
        For Each C As Char In cNull
            If C <> ChrW(pStream.Read()) Then Throw New Exception("Expected: " + New String(cNull))
        Next
        Return New JSONValue
    End Function

    ''' <summary>
    ''' Reads a quoted string and resolves its escape sequences. The variable at counts the
    ''' characters consumed so far, so only the first character is checked against the opening
    ''' quote. An unescaped quote ends the string, and end of input before that throws.
    ''' </summary>
    Private Function ReadJSONString(ByVal pStream As StringReader) As JSONValue
        Dim at As Integer = 0
        Dim InEscape As Boolean = False
        Dim myCharList As New List(Of Char)
        SkipWhiteSpaceTo(pStream, Quote)
        While (pStream.Peek() >= 0)
            Dim myChar As Char = ChrW(pStream.Read())

            ' SkipWhiteSpaceTo has already checked that a quote comes next, so this check only
            ' fires if that guarantee is lost.
            If at = 0 Then
                If myChar <> Quote Then
                    Throw New Exception("String must begin with """"")
                End If
            ElseIf InEscape Then
                Dim hadEscape = False
                Select Case myChar
                    Case "u"c
                        myChar = decodeEscapedUnicodeChar(pStream)
                        hadEscape = True
                    Case "n"c
                        myChar = Linefeed
                    Case "t"c
                        myChar = Tab
                    Case "r"c
                        myChar = CarriageReturn
                    Case "f"c
                        myChar = Formfeed
                    Case "b"c
                        myChar = Backspace
                    Case Else
                        'Do nothing
                End Select

                If Not hadEscape AndAlso Not isControlChar(myChar) Then
                    Throw New Exception("String contains backslach without a following control character.")

                Else
                    myCharList.Add(myChar)
                    InEscape = False
                    hadEscape = False
                End If

            ElseIf myChar = Backslash Then
                ' The backslash itself is not stored; the next iteration handles what follows it.
                InEscape = True
            ElseIf myChar = Quote Then
                ' Only an unescaped quote ends the string; an escaped one was already stored in
                ' the branch above.
                Return New JSONValue(New String(myCharList.ToArray))
            Else
                myCharList.Add(myChar)
            End If
            at = at + 1
        End While

        Throw New Exception("End of file reached.")
    End Function
End Class
