' Holds one JSON value of any kind, together with a tag saying which kind it is. Each constructor
' stores one private nested wrapper class and sets the matching ValueType, and every accessor and
' writer relies on those two staying in step. The typed getters cast the wrapper directly, so
' asking for the wrong kind throws. Writing dispatches on ValueType to the wrapper's own
' WriteJSON, which passes the Indenter on only for containers.
Imports System.IO

<Serializable()>
Public Class JSONValue
    ''' <summary>
    ''' Set once in a constructor and read by getValueAsObject and WriteJSON to decide how to cast
    ''' mNativeJSONClass.
    ''' </summary>
    Public ReadOnly ValueType As JSONValueType

    ''' <summary>
    ''' Always one of the nested wrapper classes, chosen by the constructor that was called.
    ''' </summary>
    Private ReadOnly mNativeJSONClass As Object

    Public Function IsNull() As Boolean
        ' Compares exact types, so it is true only for values built with the parameterless
        ' constructor.
        Return mNativeJSONClass.GetType Is GetType(JSONNull)
    End Function

    ''' <summary>
    ''' A null value reads as the empty string. Any other non-string kind fails in DirectCast with
    ''' InvalidCastException.
    ''' </summary>
    Public Function GetKnownString() As String
        If TypeOf (mNativeJSONClass) Is JSONNull Then
            Return ""
        End If
        Return DirectCast(mNativeJSONClass, JSONString).Value
    End Function
    ''' <summary>
    ''' Throws InvalidCastException unless the value was built from a Double.
    ''' </summary>
    Public Function GetKnownDouble() As Double
        Return DirectCast(mNativeJSONClass, JSONNumber).Value
    End Function
    Public Function GetKnownArrayAsList() As List(Of JSONValue)
        Return DirectCast(mNativeJSONClass, JSONArray).Value
    End Function

    ''' <summary>
    ''' Unwraps to the plain .NET value: a list, a dictionary, a Double, a String, or a Boolean.
    ''' </summary>
    Public Function getValueAsObject() As Object
        Select Case ValueType
            Case JSONValueType.Array
                Return CType(mNativeJSONClass, JSONArray).Value
            Case JSONValueType.false
                Return CType(mNativeJSONClass, JSONFalse).Value
            Case JSONValueType.null
                ' Null maps to DBNull.Value rather than Nothing, so callers can tell a JSON null
                ' apart from a missing object.
                Return DBNull.Value
            Case JSONValueType.Number
                Return CType(mNativeJSONClass, JSONNumber).Value
            Case JSONValueType.Object
                Return CType(mNativeJSONClass, JSONObject).Value
            Case JSONValueType.String
                Return CType(mNativeJSONClass, JSONString).Value
            Case JSONValueType.true
                Return CType(mNativeJSONClass, JSONTrue).Value
            Case Else
                Throw New Exception("Unknown value type: " + ValueType.ToString)
        End Select
    End Function

    ''' <summary>
    ''' Checks the wrapper type rather than ValueType; any non-boolean value throws.
    ''' </summary>
    Public Function GetKnownBoolean() As Boolean
        If mNativeJSONClass.GetType Is GetType(JSONTrue) Then
            Return True
        ElseIf mNativeJSONClass.GetType Is GetType(JSONFalse) Then
            Return False
        Else
            Throw New Exception("Not a boolean.")
        End If
    End Function

    Public Function GetKnownObjectAsDictionary() As Dictionary(Of String, JSONValue)
        Try
            Return DirectCast(mNativeJSONClass, JSONObject).Value
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#Region "Constructors"
    ''' <summary>
    ''' The seven JSON value kinds; the lowercase names are bracketed because they are Visual Basic
    ''' keywords.
    ''' </summary>
    Enum JSONValueType
        [String]
        Number
        Array
        [Object]
        [true]
        [false]
        [null]
    End Enum

    Public Sub New()
        mNativeJSONClass = New JSONNull
        ValueType = JSONValueType.null
    End Sub

    Public Sub New(pKnownString As String)
        mNativeJSONClass = New JSONString(pKnownString)
        ValueType = JSONValueType.String
    End Sub

    ''' <summary>
    ''' A date is stored as a string using the current culture's default format, and Date.MinValue
    ''' is stored as the empty string, so the written JSON carries a string, not a date.
    ''' </summary>
    Public Sub New(pDate As Date)
        Dim myString As String = pDate.ToString()
        If pDate = Date.MinValue Then
            myString = ""
        End If
        mNativeJSONClass = New JSONString(myString)
        ValueType = JSONValueType.String
    End Sub
    Public Sub New(pKnownDouble As Double)
        mNativeJSONClass = New JSONNumber(pKnownDouble)
        ValueType = JSONValueType.Number
    End Sub
    Public Sub New(pValue As List(Of JSONValue))
        mNativeJSONClass = New JSONArray(pValue)
        ValueType = JSONValueType.Array
    End Sub
    Public Sub New(pValue As Dictionary(Of String, JSONValue))
        mNativeJSONClass = New JSONObject(pValue)
        ValueType = JSONValueType.Object
    End Sub
    Public Sub New(pValue As Boolean)
        If pValue = True Then
            mNativeJSONClass = New JSONTrue
            ValueType = JSONValueType.true
        Else
            mNativeJSONClass = New JSONFalse
            ValueType = JSONValueType.false
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Strings and scalars write themselves directly; arrays and the object wrapper also receive
    ''' the Indenter so they can lay out their members.
    ''' </summary>
    Public Sub WriteJSON(ByVal pStream As StreamWriter, ind As Indenter)
        Select Case ValueType
            Case JSONValueType.Array
                CType(mNativeJSONClass, JSONArray).WriteJSON(pStream, ind)
            Case JSONValueType.false
                CType(mNativeJSONClass, JSONFalse).WriteJSON(pStream)
            Case JSONValueType.null
                CType(mNativeJSONClass, JSONNull).WriteJSON(pStream)
            Case JSONValueType.Number
                CType(mNativeJSONClass, JSONNumber).WriteJSON(pStream)
            Case JSONValueType.Object
                CType(mNativeJSONClass, JSONObject).WriteJSON(pStream, ind)
            Case JSONValueType.String
                CType(mNativeJSONClass, JSONString).WriteJSON(pStream)
            Case JSONValueType.true
                CType(mNativeJSONClass, JSONTrue).WriteJSON(pStream)
            Case Else
                Throw New Exception("Unknown value type: " + ValueType.ToString)
        End Select
    End Sub


#Region "Nested Classes"
    <Serializable()>
    Private Class JSONTrue
        Public ReadOnly Value As Boolean
        Sub New()
            Value = True
        End Sub
        Public Sub WriteJSON(ByVal pStreamWriter As StreamWriter)
            pStreamWriter.Write("true")
        End Sub
    End Class

    <Serializable()>
    Private Class JSONString
        Public Value As String

        ''' <summary>
        ''' Nothing becomes the empty string, so GetKnownString and WriteJSON never see a null
        ''' reference.
        ''' </summary>
        Sub New(pValue As String)
            If pValue Is Nothing Then
                Value = ""
            Else
                Value = pValue
            End If

        End Sub
        Sub New(pValue As Char())
            Value = New String(pValue)
        End Sub

        ''' <summary>
        ''' EncodeString adds the surrounding quotes and escapes, so the written text is a complete
        ''' JSON string token.
        ''' </summary>
        Public Sub WriteJSON(ByVal pStream As StreamWriter)
            pStream.Write(JSONStreamer.EncodeString(Value))
        End Sub
    End Class

    <Serializable()>
    Private Class JSONNumber
        Public ReadOnly Value As Double
        Sub New(pValue As Double)
            Value = pValue
        End Sub

        ''' <summary>
        ''' Confirms the text form parses back as a Double before writing, always with '.' whatever the
        ''' culture. NaN and infinity have no JSON form. On failure this throws and nothing is written
        ''' for this value.
        ''' </summary>
        Public Sub WriteJSON(ByVal pStream As StreamWriter)
            Try
                ' NaN and infinity are rejected here, and the resulting ArgumentException is
                ' replaced by the generic message below.
                If Double.IsNaN(Value) OrElse Double.IsInfinity(Value) Then Throw New ArgumentException()
                Double.Parse(Value.ToString(System.Globalization.CultureInfo.InvariantCulture), System.Globalization.CultureInfo.InvariantCulture)

            Catch ex As Exception
                Throw New Exception("Unable to parse numeric value.")
            End Try
            pStream.Write(Value.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End Sub

    End Class

    <Serializable()>
    Private Class JSONNull
        Public Sub WriteJSON(ByVal pStreamWriter As StreamWriter)
            pStreamWriter.Write("null")
        End Sub
    End Class

    <Serializable()>
    Private Class JSONFalse
        Public Value As Boolean
        Sub New()
            Value = False
        End Sub
        Public Sub WriteJSON(ByVal pStreamWriter As StreamWriter)
            pStreamWriter.Write("false")
        End Sub
    End Class

    <Serializable()>
    Private Class JSONArray
        Public ReadOnly Value As List(Of JSONValue)

        Sub New(pValue As List(Of JSONValue))
            If pValue Is Nothing Then Throw New Exception("pValue cannot be nothing.")
            Value = pValue
        End Sub
        ''' <summary>
        ''' Writes '[' and then each element on its own indented line, separated by commas. The
        ''' indent is raised before the first element and lowered before ']', so nested containers
        ''' line up. An empty list still writes the two line breaks between the brackets.
        ''' </summary>
        Public Sub WriteJSON(ByVal pStreamWriter As StreamWriter, ind As Indenter)
            pStreamWriter.Write("[")

            pStreamWriter.Write(ind.Inc.CrAndTabs())
            Dim isFirst As Boolean = True
            For Each myValue As JSONValue In Value
                If Not isFirst Then
                    pStreamWriter.Write(",")

                    ' Every element after the first starts on a new line at the raised indent
                    ' level.
                    pStreamWriter.Write(ind.CrAndTabs)
                Else
                    isFirst = False
                End If
                myValue.WriteJSON(pStreamWriter, ind)
            Next
            pStreamWriter.Write(ind.Dec.CrAndTabs())
            pStreamWriter.Write("]")
        End Sub
    End Class

#End Region


End Class
