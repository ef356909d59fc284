' Decodes JSON text into a string-keyed dictionary of values, encodes such a dictionary back to
' text, and looks up nested values by slash-separated paths. Text handling is delegated to the
' streamer, which decodes strings and writes an object wrapper. The wrapper's WriteJSON emits
' braces, encoded keys and nested values, sharing one Indenter whose level is raised before
' members and lowered before the closing brace. A path lookup signals a miss through a found flag,
' while the wrapper's typed getters throw on unknown keys.
Imports System.IO
Public Class JSON


    ''' <summary>
    ''' Walks every segment but the last through nested objects, then requires the last key to exist
    ''' and hold pJsonType. Example: "a/b" on root {"a":{"b":1}}, asking for the type of that 1,
    ''' returns Found True; if "a" held a string, Found is False. A path without a slash skips the
    ''' loop and reads the root directly.
    ''' </summary>
    Public Shared Function GetValueOf(pPath As String, pRoot As System.Collections.Generic.Dictionary(Of String, ezjson.JSONValue), pJsonType As ezjson.JSONValue.JSONValueType) As ezjson.JSONRval

        'Parse the path into a string array
        Dim pathParts As String() = pPath.Split("/"c)
        Dim s As New JSONValue(pRoot)

        ' Stops one short so the final segment can also get the type check below.
        For i As Integer = 0 To pathParts.Length - 2
            'Evaluate the path 
            If (s.ValueType <> JSONValue.JSONValueType.Object) OrElse (Not s.GetKnownObjectAsDictionary().ContainsKey(pathParts(i))) Then
                Return New ezjson.JSONRval(Nothing, False)
            End If
            s = s.GetKnownObjectAsDictionary().Item(pathParts(i))
        Next

        ' Misses return Nothing with Found False rather than throwing, so callers must test Found
        ' before using Rval.
        If (s.ValueType <> JSONValue.JSONValueType.Object) OrElse (Not s.GetKnownObjectAsDictionary().ContainsKey(pathParts(pathParts.Length - 1))) Then
            Return New ezjson.JSONRval(Nothing, False)
        Else
            s = s.GetKnownObjectAsDictionary().Item(pathParts(pathParts.Length - 1))

            'Make sure that the value is the correct type 
            If s.ValueType <> pJsonType Then
                Return New ezjson.JSONRval(Nothing, False)
            Else
                Return New ezjson.JSONRval(s, True)
            End If
        End If

    End Function

    Public Shared Function DecodeFromStr(str As String) As System.Collections.Generic.Dictionary(Of String, ezjson.JSONValue)
        Dim p As New JSONStreamer()
        Return p.ReadJSONData(str)
    End Function

    Public Shared Function EncodeToStr(obj As System.Collections.Generic.Dictionary(Of String, ezjson.JSONValue)) As String
        Dim p As New JSONStreamer()
        Return p.WriteJSONData(New ezjson.JSONObject(obj))
    End Function

End Class

Public Class JSONRval

    Public ReadOnly Rval As JSONValue
    Public ReadOnly Found As Boolean

    Public Sub New(pRval As JSONValue, pFound As Boolean)
        Rval = pRval
        Found = pFound
    End Sub
End Class

''' <summary>
''' Holds a mutable depth shared by every nested write; Inc and Dec return the same instance so they
''' chain inside a Write call.
''' </summary>
Public Class Indenter
    Public Level As Integer = 0
    Public Function Inc() As Indenter
        Level += 1
        Return Me
    End Function

    Public Function Dec() As Indenter
        Level -= 1
        Return Me
    End Function
    ''' <summary>
    ''' At Level 2 this yields CR LF plus two tabs; a level of zero or below yields only the line
    ''' break.
    ''' </summary>
    Public Function CrAndTabs() As String
        Dim rval As String = vbCrLf
        For i As Integer = 0 To Level - 1
            rval += vbTab
        Next
        Return rval
    End Function
End Class


Public Class JSONObject

    Public ReadOnly Value As Dictionary(Of String, ezjson.JSONValue)

    Public Sub New(pValue As Dictionary(Of String, ezjson.JSONValue))
        ' Rejecting Nothing here lets every later member use Value without checks.
        If pValue Is Nothing Then Throw New Exception("pValue cannot be nothing.")
        Value = pValue
    End Sub

    Public Function GetKnownString(key As String) As String
        If Not Value.ContainsKey(key) Then
            Throw New Exception(key + " is an unknown key in this object")
        End If
        Return Value(key).GetKnownString()
    End Function

    Public Function GetKnownBoolean(key As String) As System.Boolean
        If Not Value.ContainsKey(key) Then
            Throw New Exception(key + " is an unknown key in this object")
        End If
        Return Value(key).GetKnownBoolean()
    End Function

    Public Function GetKnownDouble(key As String) As System.Double
        If Not Value.ContainsKey(key) Then
            Throw New Exception(key + " is an unknown key in this object")
        End If
        Return Value(key).GetKnownDouble()
    End Function

    Public Sub WriteJSON(pStreamWriter As StreamWriter, ind As Indenter)

        ' An empty object writes "{}" on one line and leaves the indent level unchanged.
        If Value.Count = 0 Then
            pStreamWriter.Write("{}")
        Else
            pStreamWriter.Write("{")
            pStreamWriter.Write(ind.Inc().CrAndTabs())

            Dim isFirst As Boolean = True

            ' Holds the dictionary's lock during iteration; this excludes only other code that
            ' locks the same dictionary.
            SyncLock Value
                For Each key As String In Value.Keys
                    If Not isFirst Then
                        pStreamWriter.Write(",")
                        pStreamWriter.Write(ind.CrAndTabs())
                    Else
                        isFirst = False
                    End If

                    pStreamWriter.Write(JSONStreamer.EncodeString(key))
                    pStreamWriter.Write(":")
                    ' Nested values get the same Indenter, so they indent deeper and must restore
                    ' its level before the next member.
                    Value(key).WriteJSON(pStreamWriter, ind)
                Next
            End SyncLock

            ' Dec undoes the earlier Inc, returning the caller's level before the closing brace.
            pStreamWriter.Write(ind.Dec().CrAndTabs())
            pStreamWriter.Write("}")
        End If
    End Sub

    Public Overrides Function ToString() As String
        Dim p As New JSONStreamer()
        Return p.WriteJSONData(Me)
    End Function

    Public Shared Function Parse(s As String) As JSONObject
        Dim p As New JSONStreamer()
        Return New JSONObject(p.ReadJSONData(s))
    End Function

End Class
