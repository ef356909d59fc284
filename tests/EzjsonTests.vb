''' <summary>
''' Runs one document holding every JSON value type and string escape through ezjson's decoder and
''' encoder, then checks path lookup, the JSONObject wrapper, and culture, NaN and malformed-input
''' cases. AssertDoc sets out what a decoded document must contain, and the round-trip test applies
''' it both to the first decode and to a decode of the re-encoded text.
''' </summary>
Public Class EzjsonTests

    Private Const Doc As String = "{""name"":""q\""b\\s\/n\nt\t\u0041"", ""inner"":{""count"":42,""deep"":{""neg"":-1.5}}," &
        " ""list"":[1,""two"",{""three"":3},[]], ""yes"":true, ""no"":false, ""nothing"":null, ""empty"":{}}"

    Private Shared Sub AssertDoc(d As Dictionary(Of String, JSONValue))
        Assert.Equal("q""b\s/n" & vbLf & "t" & vbTab & "A", d("name").GetKnownString())
        Dim inner = d("inner").GetKnownObjectAsDictionary()
        ' Numbers are stored as Double, so the integer 42 is compared as 42.0.
        Assert.Equal(42.0, inner("count").GetKnownDouble())
        Assert.Equal(-1.5, inner("deep").GetKnownObjectAsDictionary()("neg").GetKnownDouble())
        Dim list = d("list").GetKnownArrayAsList()
        Assert.Equal(4, list.Count)
        Assert.Equal("two", list(1).GetKnownString())
        Assert.Equal(3.0, list(2).GetKnownObjectAsDictionary()("three").GetKnownDouble())
        ' The empty array and empty object check that an empty container decodes to an empty list
        ' or dictionary rather than failing.
        Assert.Empty(list(3).GetKnownArrayAsList())
        Assert.True(d("yes").GetKnownBoolean())
        Assert.False(d("no").GetKnownBoolean())
        Assert.True(d("nothing").IsNull())
        Assert.Empty(d("empty").GetKnownObjectAsDictionary())
    End Sub

    <Fact>
    Public Sub EveryValueTypeAndEscapeSurvivesARoundTrip()
        Dim decoded = JSON.DecodeFromStr(Doc)
        AssertDoc(decoded)
        Dim written = JSON.EncodeToStr(decoded)
        AssertDoc(JSON.DecodeFromStr(written))
        ' Encoding text that was itself produced by the encoder must give the same string again,
        ' so the written form is stable after one pass.
        Assert.Equal(written, JSON.EncodeToStr(JSON.DecodeFromStr(written)))
    End Sub

    <Fact>
    Public Sub NumbersAreReadAndWrittenWithAPointWhateverTheCulture()
        Dim was = Threading.Thread.CurrentThread.CurrentCulture
        ' German formatting uses a comma as the decimal separator, so a culture-dependent writer
        ' would produce 1,5 here and break both asserts.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim written = JSON.EncodeToStr(JSON.DecodeFromStr("{""n"":1.5}"))
            Assert.Contains("""n"":1.5", written)
            Assert.Equal(1.5, JSON.DecodeFromStr(written)("n").GetKnownDouble())
        Finally
            ' The culture is restored in Finally so later tests, which run one after another, keep
            ' the original culture even if an assert fails.
            Threading.Thread.CurrentThread.CurrentCulture = was
        End Try
        Dim notANumber As New Dictionary(Of String, JSONValue) From {{"n", New JSONValue(Double.NaN)}}
        ' NaN has no JSON form, and the test expects encoding to throw instead of writing it.
        Assert.ThrowsAny(Of Exception)(Sub() JSON.EncodeToStr(notANumber))
    End Sub

    <Fact>
    Public Sub GetValueOfFindsOnlyAValueOfTheAskedTypeAtThePath()
        Dim d = JSON.DecodeFromStr(Doc)
        ' Slashes separate object keys, so the lookup walks inner, then deep, then reads neg.
        Dim found = JSON.GetValueOf("inner/deep/neg", d, JSONValue.JSONValueType.Number)
        Assert.True(found.Found)
        Assert.Equal(-1.5, found.Rval.GetKnownDouble())
        Assert.True(JSON.GetValueOf("yes", d, JSONValue.JSONValueType.true).Found)

        ' The failures cover a missing last key, a missing first key, a value of the wrong type,
        ' and a path that continues past a number. The last case also leaves Rval as Nothing.
        Assert.False(JSON.GetValueOf("inner/missing", d, JSONValue.JSONValueType.Number).Found)
        Assert.False(JSON.GetValueOf("missing/count", d, JSONValue.JSONValueType.Number).Found)
        Assert.False(JSON.GetValueOf("inner/count", d, JSONValue.JSONValueType.String).Found)
        Dim through = JSON.GetValueOf("inner/count/x", d, JSONValue.JSONValueType.Number)
        Assert.False(through.Found)
        Assert.Null(through.Rval)
    End Sub

    <Fact>
    Public Sub JSONObjectGivesTypedValuesAndNamesAnUnknownKey()
        Dim o = JSONObject.Parse("{""s"":""text"",""b"":true,""d"":2.5}")
        Assert.Equal("text", o.GetKnownString("s"))
        Assert.True(o.GetKnownBoolean("b"))
        Assert.Equal(2.5, o.GetKnownDouble("d"))
        ' The exception message names the missing key, and the test checks its exact wording.
        Assert.Equal("zz is an unknown key in this object", Assert.ThrowsAny(Of Exception)(Sub() o.GetKnownDouble("zz")).Message)
        Assert.Equal(2.5, JSONObject.Parse(o.ToString()).GetKnownDouble("d"))
    End Sub

    ''' <summary>
    ''' A trailing comma, an unterminated object and a repeated key must each make decoding throw.
    ''' </summary>
    <Theory>
    <InlineData("{""a"":1,}")>
    <InlineData("{""a"":""x""")>
    <InlineData("{""a"":1,""a"":2}")>
    Public Sub MalformedInputOrARepeatedKeyThrows(text As String)
        Assert.ThrowsAny(Of Exception)(Sub() JSON.DecodeFromStr(text))
    End Sub
End Class
