Imports Xunit

Public Class JsonDecodeTests

    <Fact>
    Public Sub ObjectBecomesHashtableWithNestedArrayAndNumbers()
        Dim result = JSON.JSON.JsonDecode("{""eventName"":""betsUpdated"",""tabIndex"":2,""bets"":[""a~1"",""b~2""],""price"":1.5,""ok"":true,""none"":null,""when"":""2026-01-02T03:04:05Z""}")

        Dim table = Assert.IsType(Of Hashtable)(result)
        Assert.Equal("betsUpdated", table("eventName"))
        ' Numbers come back as Double, so the integer 2 in the text is compared as 2.0 rather than
        ' as an Integer.
        Assert.Equal(2.0, table("tabIndex"))
        Assert.Equal(1.5, table("price"))
        Assert.Equal(True, table("ok"))
        ' A JSON null keeps its key with a Nothing value, so ContainsKey tells it apart from a key
        ' that was never present.
        Assert.True(table.ContainsKey("none"))
        Assert.Null(table("none"))
        ' A date-shaped string is not converted and stays the same text.
        Assert.Equal("2026-01-02T03:04:05Z", table("when"))
        Dim bets = Assert.IsType(Of ArrayList)(table("bets"))
        Assert.Equal(New Object() {"a~1", "b~2"}, bets.ToArray())
    End Sub

    <Fact>
    Public Sub ArrayOfObjectsBecomesArrayListOfHashtables()
        Dim result = JSON.JSON.JsonDecode("[{""id"":1},{""id"":2}]")

        Dim list = Assert.IsType(Of ArrayList)(result)
        Assert.Equal(2, list.Count)
        Assert.Equal(2.0, CType(list(1), Hashtable)("id"))
    End Sub

    <Theory>
    <InlineData("{""a"":")>
    <InlineData("{""a"":1} trailing")>
    <InlineData("not json")>
    <InlineData("")>
    Public Sub MalformedTextGivesNothing(ByVal text As String)
        Assert.Null(JSON.JSON.JsonDecode(text))
    End Sub
End Class
