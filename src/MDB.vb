''' <summary>
''' OleDbを用いたデータベースアクセスを行うクラス
''' </summary>
''' <remarks></remarks>
Public Class MDB
    Implements IDisposable

    'データベース接続用
    Private _conn As System.Data.OleDb.OleDbConnection
    ''' <summary>
    ''' Holds the result of the latest baseExecute call. GetDataSet hands out this same object, and
    ''' the next query replaces the field with a new one.
    ''' </summary>
    Private _dataSet As System.Data.DataSet
    ''' <summary>
    ''' Rebuilt by each baseExecute and Execute call, and only the latest command is kept for
    ''' Dispose.
    ''' </summary>
    Private _command As System.Data.OleDb.OleDbCommand
    Private _adapter As System.Data.OleDb.OleDbDataAdapter
    ''' <summary>
    ''' Set only between BeginTransaction and Commit or RollBack. While it is set, every command
    ''' built by baseExecute and Execute is enlisted in it.
    ''' </summary>
    Private _trans As System.Data.OleDb.OleDbTransaction
    ''' <summary>
    ''' Starts as Commit, so Commit and RollBack do nothing until BeginTransaction has run.
    ''' </summary>
    Private _tranState As TranState = TranState.Commit

    '単一インスタンス種
    Private Shared _instance As New MDB()


    '-------------------------------------------------------
    ' コンストラクタ
    '-------------------------------------------------------
    Public Sub New()
    End Sub

    '-------------------------------------------------------
    ' 設定されたSQLを実行する
    '-------------------------------------------------------
    ''' <summary>ExecuteNonQuery以外のStatement実行（Select）</summary>
    ''' <param name="sql">実行するSQL</param>
    ''' <remarks></remarks>
    Private Sub baseExecute(ByVal sql As String)
        ' The Finally block is empty, so errors from building the command or from Fill reach the
        ' caller unchanged.
        Try
            'トランザクション中かどうかにより、コマンド生成を切分け
            If _trans Is Nothing Then
                _command = New OleDb.OleDbCommand(sql, _conn)
            Else
                ' OleDb requires a command on a connection with a pending local transaction to
                ' carry that transaction. Passing it here also lets the query see the
                ' transaction's uncommitted changes.
                _command = New OleDb.OleDbCommand(sql, _conn, _trans)
            End If
            _adapter = New OleDb.OleDbDataAdapter(_command)
            ' A fresh DataSet is made per call, and Fill puts the first result at table index 0,
            ' which DataExists and GetSysDate read.
            _dataSet = New DataSet("Table1")
            '実行と同時に結果を返す
            _adapter.Fill(_dataSet)
        Finally
        End Try

    End Sub

    '-------------------------------------------------------
    ' データセットを返す
    '-------------------------------------------------------
    ''' <summary>
    ''' データセットを返す
    ''' </summary>
    ''' <param name="sql">実行するSQL</param>
    ''' <returns>データセット</returns>
    ''' <remarks></remarks>
    Public Function GetDataSet(ByVal sql As String) As DataSet
        Try
            baseExecute(sql)
            Return _dataSet
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' データの有無のみを返す
    ''' </summary>
    ''' <param name="sql">実行するSQL</param>
    ''' <returns>True:データ有り False:データなし</returns>
    ''' <remarks></remarks>
    Public Function DataExists(ByVal sql As String) As Boolean
        Try
            baseExecute(sql)
            ' Only the first table is checked, so a query returning 3 rows gives True and one
            ' returning 0 rows gives False.
            Return _dataSet.Tables(0).Rows.Count > 0
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    '-------------------------------------------------------
    ' SQL（Insert,Update,Deleteなど）を実行する
    '------------------------------------------------------- 
    ''' <summary>
    ''' Execute以外のstatement実行（Insert,Update,Delete）
    ''' </summary>
    ''' <param name="sql">実行するSQL</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Execute(ByVal sql As String) As Int32

        Try
            'トランザクション中かどうかで、使用オブジェクトを切分け
            If _trans Is Nothing Then
                _command = New OleDb.OleDbCommand(sql, _conn)
            Else
                ' Update statements are enlisted in the open transaction the same way as queries,
                ' so RollBack can undo them.
                _command = New OleDb.OleDbCommand(sql, _conn, _trans)
            End If
            '更新実行（Insert,update,Deleteなど）
            ' ExecuteNonQuery returns the number of rows affected by Insert, Update or Delete.
            Return _command.ExecuteNonQuery()

        Catch ex As System.Exception
            Throw ex

        End Try

    End Function

    '-------------------------------------------------------
    ' トランザクション開始
    '-------------------------------------------------------
    Public Sub BeginTransaction()
        ' Requires a connection already opened through Open. The new transaction is used by every
        ' later command until Commit or RollBack clears it.
        _trans = _conn.BeginTransaction()
        _tranState = TranState.Began
    End Sub

    '-------------------------------------------------------
    ' コミット
    '-------------------------------------------------------
    Public Sub Commit()
        'トランザクション中ならコミット
        If _tranState = TranState.Began Then
            ' The state check turns a second Commit, or a Commit without BeginTransaction, into a
            ' no-op instead of touching a Nothing _trans.
            _trans.Commit()
            ' Clearing the field makes later commands run outside any transaction.
            _trans = Nothing
            _tranState = TranState.Commit
        End If
    End Sub

    '-------------------------------------------------------
    ' ロールバック
    '-------------------------------------------------------
    Public Sub RollBack()
        If _tranState = TranState.Began Then
            _trans.Rollback()
            _trans = Nothing
            ' Commit state also marks the rolled-back case, so the next BeginTransaction starts
            ' cleanly.
            _tranState = TranState.Commit
        End If
    End Sub

    '-------------------------------------------------------
    ' DBサーバーの現在日時を返す
    '-------------------------------------------------------
    ''' <summary>
    ''' DBサーバーの現在日時を返す
    ''' </summary>
    ''' <returns>サーバーDate型</returns>
    ''' <remarks></remarks>
    Public Function GetSysDate() As DateTime
        Try
            ' NOW() is evaluated by the database engine, so the time comes from the data source
            ' and not from this process's clock.
            baseExecute("SELECT NOW() AS SYSDATE")
            ' Reads column SYSDATE of row 0 of the first table, and the single-row query ensures
            ' that row exists.
            Return Convert.ToDateTime(_dataSet.Tables(0).Rows(0).Item("SYSDATE"))
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    '-------------------------------------------------------
    ' 設定された接続文字列を使ってDB接続を開く
    '-------------------------------------------------------
    Public Function Open() As System.Data.OleDb.OleDbConnection
        'すでに開かれている場合はそのまま返す
        Try

            ' An already open connection is returned as is, so repeated Open calls do not reopen
            ' it. Otherwise _conn must already have been created through Connection and given a
            ' connection string.
            If _conn IsNot Nothing AndAlso _conn.State = ConnectionState.Open Then
                Return _conn
            End If
            '開く
            _conn.Open()
            Return _conn
        Catch ex As System.Exception
            Throw ex
        End Try
    End Function

    '-------------------------------------------------------
    ' Connection Close
    '-------------------------------------------------------
    Public Sub Close()
        Try
            ' Closing only an open connection makes a repeated Close do nothing.
            If _conn.State = ConnectionState.Open Then
                _conn.Close()
            End If
        Catch ex As System.Exception
            Throw ex
        End Try
    End Sub

    '-------------------------------------------------------
    ' Connection
    '-------------------------------------------------------
    Public ReadOnly Property Connection() As System.Data.OleDb.OleDbConnection
        Get
            If _conn Is Nothing Then
                ' Created on first access without a connection string, which the caller sets on
                ' the returned object before calling Open.
                _conn = New System.Data.OleDb.OleDbConnection
                Return _conn
            End If
            Return _conn
        End Get
    End Property


    '-------------------------------------------------------
    ' 共有インスタンスを返す
    '------------------------------------------------------- 
    Public Shared ReadOnly Property Server() As MDB
        Get
            ' Every caller of Server gets the same instance, so its connection, transaction and
            ' last DataSet are shared among all of them.
            Return _instance
        End Get
    End Property

    '-------------------------------------------------------
    ' オブジェクトの削除を行う
    '------------------------------------------------------- 
    Public Sub Dispose() Implements System.IDisposable.Dispose

        If _conn IsNot Nothing Then
            ' Disposing the connection also closes it if it is still open.
            _conn.Dispose()
        End If
        If _command IsNot Nothing Then
            _command.Dispose()
        End If
        If _dataSet IsNot Nothing Then
            _dataSet.Dispose()
        End If
        If _adapter IsNot Nothing Then
            _adapter.Dispose()
        End If
        If _trans IsNot Nothing Then
            _trans.Dispose()
        End If

    End Sub

    ''' <summary>トランザクションステータス</summary>
    ''' <remarks></remarks>
    Enum TranState
        Began       'トランザクション開始後
        Commit      'コミット完了後
    End Enum

End Class
