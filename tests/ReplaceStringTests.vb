''' <summary>
''' Checks ReplaceString.ChangeString. $1 through $n take the ChangeList items in order, and $10 is
''' not read as $1 followed by 0. A quote inside a value is doubled, and a value that itself holds
''' $5 or $1 is left as it is. A placeholder without a value throws.
''' </summary>
Public Class ReplaceStringTests

    <Fact>
    Public Sub ChangeStringFillsEveryPlaceholderAndDoublesQuotes()
        Dim sql As New ReplaceString("WHERE A = '$1' AND B = '$10' AND C = '$2'")
        sql.ChangeList.Add("O'Neil")
        For i As Integer = 2 To 10
            sql.ChangeList.Add("v" & i)
        Next
        Assert.Equal("WHERE A = 'O''Neil' AND B = 'v10' AND C = 'v2'", sql.ChangeString())
    End Sub

    <Fact>
    Public Sub ChangeStringLeavesTheHeaderInsideValues()
        Dim sql As New ReplaceString("WHERE A = '$1' AND B = '$2'")
        sql.ChangeList.Add("$5")
        sql.ChangeList.Add("$1")
        Assert.Equal("WHERE A = '$5' AND B = '$1'", sql.ChangeString())
    End Sub

    <Fact>
    Public Sub ChangeStringThrowsWhenAPlaceholderHasNoValue()
        Dim sql As New ReplaceString("WHERE A = '$1' AND B = '$2'")
        sql.ChangeList.Add("a")
        Assert.ThrowsAny(Of Exception)(Function() sql.ChangeString())
    End Sub

End Class
