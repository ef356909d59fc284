''' <summary>
''' Example.exe FILE PATH TYPE: prints the value of TYPE (String, Number, Array, Object, true, false
''' or null) that ezjson finds at the slash PATH in the JSON FILE, then the document as ezjson writes
''' it back.
''' </summary>
Module Program
    Function Main(args As String()) As Integer
        If args.Length <> 3 Then
            Console.WriteLine("Usage: Example.exe FILE PATH TYPE")
            Return 2
        End If
        Try
            Dim doc = JSON.DecodeFromStr(File.ReadAllText(args(0)))
            Dim type = CType([Enum].Parse(GetType(JSONValue.JSONValueType), args(2), True), JSONValue.JSONValueType)
            Dim result = JSON.GetValueOf(args(1), doc, type)
            If result.Found Then
                Console.Write(args(1) & " = ")
                Dim out As New StreamWriter(Console.OpenStandardOutput())
                result.Rval.WriteJSON(out, New Indenter())
                out.WriteLine()
                out.Flush()
            Else
                Console.WriteLine("No " & type.ToString() & " at " & args(1))
            End If
            Console.WriteLine(JSON.EncodeToStr(doc))
            Return 0
        Catch ex As Exception
            Console.WriteLine("Error: " & ex.Message)
            Return 1
        End Try
    End Function
End Module
