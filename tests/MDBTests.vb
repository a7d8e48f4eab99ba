''' <summary>
''' Runs MDB.Server's calls against a fresh database that TestDatabase.Open builds in each test. Its
''' ITEM table holds three rows: the first by CODE is 4901234567894, and another is ABC-123. CountOf
''' fills a ReplaceString template to count the rows with a given code. The transaction test shows
''' that Commit and RollBack change nothing without BeginTransaction, that RollBack restores a
''' deleted row, and that a RollBack after Commit no longer brings the row back. The MDB collection
''' keeps these tests apart from frmBarCodeMakerTests, which use the same MDB.Server connection.
''' </summary>
<Collection("MDB")>
Public Class MDBTests

    Private Function CountOf(ByVal code As String) As Integer
        Dim sql As New ReplaceString("SELECT CODE FROM ITEM WHERE CODE = '$1'")
        sql.ChangeList.Add(code)
        Return MDB.Server.GetDataSet(sql.ChangeString()).Tables(0).Rows.Count
    End Function

    <Fact>
    Public Sub GetDataSetAndDataExistsReadTheDatabase()
        TestDatabase.Open()
        Dim table As DataTable = MDB.Server.GetDataSet("SELECT CODE, NAME FROM ITEM ORDER BY CODE").Tables(0)
        Assert.Equal(3, table.Rows.Count)
        Assert.Equal("4901234567894", table.Rows(0)("CODE"))
        Assert.True(MDB.Server.DataExists("SELECT CODE FROM ITEM WHERE CODE = 'ABC-123'"))
        Assert.False(MDB.Server.DataExists("SELECT CODE FROM ITEM WHERE CODE = 'NONE'"))
    End Sub

    <Fact>
    Public Sub ExecuteReturnsTheRowsChanged()
        TestDatabase.Open()
        Assert.Equal(3, MDB.Server.Execute("UPDATE ITEM SET NAME = 'X'"))
        Assert.Equal(0, MDB.Server.Execute("DELETE FROM ITEM WHERE CODE = 'NONE'"))
    End Sub

    <Fact>
    Public Sub RollBackUndoesAndCommitKeepsOnlyAfterBeginTransaction()
        TestDatabase.Open()
        ' Without BeginTransaction, Commit and RollBack change nothing.
        MDB.Server.Commit()
        MDB.Server.RollBack()
        Assert.Equal(1, CountOf("ABC-123"))

        MDB.Server.BeginTransaction()
        MDB.Server.Execute("DELETE FROM ITEM WHERE CODE = 'ABC-123'")
        Assert.Equal(0, CountOf("ABC-123"))
        MDB.Server.RollBack()
        Assert.Equal(1, CountOf("ABC-123"))

        MDB.Server.BeginTransaction()
        MDB.Server.Execute("DELETE FROM ITEM WHERE CODE = 'ABC-123'")
        MDB.Server.Commit()
        MDB.Server.RollBack()
        Assert.Equal(0, CountOf("ABC-123"))
    End Sub

    <Fact>
    Public Sub GetSysDateReturnsThePresentTime()
        TestDatabase.Open()
        Dim before As DateTime = DateTime.Now.AddSeconds(-1)
        Dim sysDate As DateTime = MDB.Server.GetSysDate()
        Assert.InRange(sysDate, before, DateTime.Now.AddSeconds(1))
    End Sub

    <Fact>
    Public Sub CloseClosesTheConnection()
        TestDatabase.Open()
        MDB.Server.Close()
        Assert.Equal(ConnectionState.Closed, MDB.Server.Connection.State)
    End Sub

End Class
