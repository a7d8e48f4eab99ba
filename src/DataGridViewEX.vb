' Extends the grid into a read-only, single-row-select table that formats, aligns and sizes its
' columns from the bound DataTable's column types each time a data source is bound, and keeps the
' selected row across header sorts. A click at row index -1 (a header or the area outside the
' rows) copies the selected row's values into a buffer. The Sorted handler then searches the
' reordered rows for one whose values all match as strings and reselects it. The buffer and the
' selected-row flag are shared by the click, mouse and sort handlers and are reset whenever new
' data is bound.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Graphics
''' <summary>
''' Column formats and widths set through the properties below take effect only at the next
''' DataSourceChanged, because that handler is the only place they are read.
''' </summary>
Public Class DataGridViewEX
    Inherits DataGridView
    ''' <summary>
    ''' Values of the selected row, one per column index, captured when a click lands at row index
    ''' -1; after a sort they are compared column by column against every row, so the array's length
    ''' must match ColumnCount at that time.
    ''' </summary>
    Private _objBfr() As Object

    Private _cellBfrCollection As DataGridViewCellCollection

    ''' <summary>
    ''' A String column always gets this fixed width, while DateTime columns keep their current
    ''' width and types not listed in the Select Case are left untouched.
    ''' </summary>
    Private _columnWidthString As Integer = 150
    ''' <summary>
    ''' Custom numeric formats: with these, 1234567 shows as 1,234,567 and 0 shows as 0, and the
    ''' Decimal and Double patterns show 1234.5 as 1,234.500.
    ''' </summary>
    Private _formatInt16 As String = "###,##0"
    ''' <summary>
    ''' A width of 0 means the column is sized from its header text; any other value is used as the
    ''' column width directly.
    ''' </summary>
    Private _columnWidthInt16 As Integer = 0
    Private _formatInt32 As String = "#,###,###,##0"
    Private _columnWidthInt32 As Integer = 0
    Private _formatInt64 As String = "#,###,###,##0"
    Private _columnWidthInt64 As Integer = 0
    Private _formatDecimal As String = "#,###,###,##0.000"
    Private _columnWidthDecimal As Integer = 0
    Private _formatDouble As String = "#,###,###,##0.000"
    Private _columnWidthDouble As Integer = 0

    ''' <summary>
    ''' Set by any click on a data row and reset only when new data is bound; the Sorted handler
    ''' restores a selection only while it is True.
    ''' </summary>
    Private _bolSelectedRow As Boolean = False
    ''' <summary>
    ''' Receives focus after the Sorted handler has reselected a row; when it is Nothing, focus is
    ''' left alone.
    ''' </summary>
    Private _focusControl As Control
    ''' <summary>
    ''' True from a press until either the release or the first move after it; OnMouseMove uses it
    ''' to treat that first move as a click.
    ''' </summary>
    Private _bolMouseDown As Boolean = False
    ''' <summary>
    ''' When False, presses and the first drag move on the column headers never reach the base grid.
    ''' </summary>
    Private _isHeaderColumnResize As Boolean = True

    ''' <summary>
    ''' Sets the grid up as a non-editable, single-selection, full-row viewer that Tab skips. The
    ''' empty NullValue shows null cells as blank, and the header height and row-header width are
    ''' locked at 30 and 20.
    ''' </summary>
    Public Sub New()
        With Me
            .EnableHeadersVisualStyles = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .TabStop = False
            .ReadOnly = True
            .MultiSelect = False
            .DefaultCellStyle.NullValue = ""
            .DefaultCellStyle.SelectionForeColor = Color.White
            .AlternatingRowsDefaultCellStyle.BackColor = Color.White
            .GridColor = Color.FromArgb(192, 192, 255)
            .ColumnHeadersHeight = 30
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .ColumnHeadersDefaultCellStyle.BackColor = Color.WhiteSmoke
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            .RowHeadersWidth = 20
            .RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .RowHeadersDefaultCellStyle.SelectionForeColor = Color.Black
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .Font = New Font("MS UI Gothic", 9, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        End With

    End Sub

    ''' <summary>
    ''' Runs after each bind. DataSource is cast to DataTable, and grid column i is styled from
    ''' table column i, so the grid's columns must match the table's columns in count and order.
    ''' </summary>
    Private Sub DataGridViewEX_DataSourceChanged( _
            ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles MyBase.DataSourceChanged
        Dim i As Integer = 0
        For i = 0 To ColumnCount - 1
            Dim dataColumnType As Type = CType(DataSource, DataTable).Columns(i).DataType
            ' A Graphics and a StringFormat are created and disposed for each column so that
            ' header text can be measured with the grid's own font.
            Dim g As Graphics = Graphics.FromHwnd(Me.Handle)
            Dim sf As New StringFormat(StringFormat.GenericTypographic)

            Select Case dataColumnType.Name
                Case "String"
                    Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    Columns(i).Width = _columnWidthString
                Case "DateTime"
                    Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Columns(i).DefaultCellStyle.Format = "yyyy/MM/dd HH:mm:ss"
                Case "Int16"
                    Columns(i).DefaultCellStyle.Format = _formatInt16
                    Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    If _columnWidthInt16 = 0 Then
                        ' Auto width is the measured header text plus 16 pixels of padding: a
                        ' header measuring 40.4 wide rounds to 40 and gives 56. The grid's width
                        ' is passed as the maximum layout width for the measurement.
                        Columns(i).Width = CInt(g.MeasureString(Columns(i).HeaderText, Font, Width, sf).Width) + 16
                    Else
                        Columns(i).Width = _columnWidthInt16
                    End If
                Case "Int32"
                    Columns(i).DefaultCellStyle.Format = _formatInt32
                    Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    If _columnWidthInt32 = 0 Then
                        Columns(i).Width = CInt(g.MeasureString(Columns(i).HeaderText, Font, Width, sf).Width) + 16
                    Else
                        Columns(i).Width = _columnWidthInt32
                    End If
                Case "Int64"
                    Columns(i).DefaultCellStyle.Format = _formatInt64
                    Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    If _columnWidthInt64 = 0 Then
                        Columns(i).Width = CInt(g.MeasureString(Columns(i).HeaderText, Font, Width, sf).Width) + 16
                    Else
                        Columns(i).Width = _columnWidthInt64
                    End If
                Case "Decimal"
                    Columns(i).DefaultCellStyle.Format = _formatDecimal
                    Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    If _columnWidthDecimal = 0 Then
                        Columns(i).Width = CInt(g.MeasureString(Columns(i).HeaderText, Font, Width, sf).Width) + 16
                    Else
                        Columns(i).Width = _columnWidthDecimal
                    End If
                Case "Double"
                    Columns(i).DefaultCellStyle.Format = _formatDouble
                    Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    If _columnWidthDouble = 0 Then
                        Columns(i).Width = CInt(g.MeasureString(Columns(i).HeaderText, Font, Width, sf).Width) + 16
                    Else
                        Columns(i).Width = _columnWidthDouble
                    End If
            End Select
            g.Dispose()
            sf.Dispose()
        Next
        ' New data makes the saved row meaningless, so the saved values and flags are reset. A later
        ' sort then does not try to reselect a row from the old table.
        ClearSelection()
        CurrentCell = Nothing
        _objBfr = Nothing
        _bolSelectedRow = False
        _bolMouseDown = False
    End Sub

    Private Sub DataGridViewEX_EnabledChanged( _
            ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles MyBase.EnabledChanged
        ' Header and cell text turn gray when the grid is disabled and black when it is enabled;
        ' the selection is cleared either way, so re-enabling shows no selected row.
        Select Case Me.Enabled
            Case False
                Me.ColumnHeadersDefaultCellStyle.ForeColor = SystemColors.GrayText
                Me.DefaultCellStyle.ForeColor = SystemColors.GrayText
            Case True
                Me.ColumnHeadersDefaultCellStyle.ForeColor = Color.Black
                Me.DefaultCellStyle.ForeColor = Color.Black
        End Select
        ClearSelection()
        CurrentCell = Nothing
    End Sub

    ''' <summary>
    ''' Reselects the row buffered before the sort. Rows are scanned top to bottom and the first row
    ''' whose every cell matches the buffer as a string wins, so among duplicate rows the topmost
    ''' one is chosen.
    ''' </summary>
    Private Sub DataGridViewEX_Sorted( _
            ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles MyBase.Sorted
        ClearSelection()
        CurrentCell = Nothing
        Try
            Me.Cursor = Cursors.WaitCursor
            If _bolSelectedRow = True AndAlso Not _objBfr Is Nothing Then
                Dim matchCount As Integer = 0
                For i As Integer = 0 To RowCount - 1
                    For j As Integer = 0 To ColumnCount - 1
                        ' matchCount counts the leading columns that match and stops at the first
                        ' mismatch: with 3 columns and a mismatch at column 2 it reaches 2, not 3,
                        ' so the row is skipped and the count is reset.
                        If Not Convert.ToString(Rows(i).Cells(j).Value) = Convert.ToString(_objBfr(j)) Then Exit For
                        matchCount = matchCount + 1
                    Next
                    If matchCount = ColumnCount Then
                        Rows(i).Selected = True
                        ' CurrentCell is set to the first visible column of the matched row; if no
                        ' column is visible, CurrentCell stays Nothing.
                        For k As Integer = 0 To ColumnCount - 1
                            If Columns(k).Visible = True Then
                                CurrentCell = Me(k, i)
                                Exit For
                            End If
                        Next
                        If Not _focusControl Is Nothing Then
                            _focusControl.Focus()
                        End If
                        ' Exit Sub still runs the Finally block, so the cursor is restored on
                        ' every path out of this handler.
                        Exit Sub
                    End If
                    matchCount = 0
                Next
            End If
        Catch ex As Exception
            ' The error is shown to the user and then rethrown to the caller.
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Throw ex
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Clicks on data rows only mark that a row was selected and then pass through to the base. A
    ''' RowIndex of -1 is not passed to the base; instead the selected row's values are copied into
    ''' _objBfr before a sort can reorder them.
    ''' </summary>
    Protected Overrides Sub OnCellClick(ByVal e As DataGridViewCellEventArgs)
        Try
            If e.RowIndex > -1 Then
                _bolSelectedRow = True
                MyBase.OnCellClick(e)
                Exit Sub
            End If
            ' With no rows or no selection, the previous buffer is kept unchanged.
            If RowCount > 0 AndAlso SelectedRows.Count > 0 Then
                ReDim _objBfr(ColumnCount - 1)
                For i As Integer = 0 To ColumnCount - 1
                    _objBfr(i) = SelectedRows(0).Cells(i).Value
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Header presses skip the base when _isHeaderColumnResize is False, so the base grid never
    ''' sees them and cannot start a column resize from them.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        Try
            _bolMouseDown = True
            Dim hit As HitTestInfo = Me.HitTest(e.X, e.Y)

            If hit.Type = DataGridViewHitTestType.ColumnHeader Then
                Select Case _isHeaderColumnResize
                    Case False
                        Exit Sub
                    Case True
                        MyBase.OnMouseDown(e)
                End Select
                Exit Sub
            End If

            MyBase.OnMouseDown(e)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Clears the press flag so that later moves go straight to the base.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        Try
            _bolMouseDown = False
            MyBase.OnMouseUp(e)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Only the first move after a press is intercepted. It clears the flag and replays a click at
    ''' the pointer position. If that point has row index -1, it raises Sorted at once so the
    ''' just-buffered row is reselected. For points outside the headers, that first move is not
    ''' passed to the base, but later moves are.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        Try
            If _bolMouseDown = True Then
                Dim hit As HitTestInfo = Me.HitTest(e.X, e.Y)
                _bolMouseDown = False
                OnCellClick(New DataGridViewCellEventArgs(hit.ColumnIndex, hit.RowIndex))
                If hit.RowIndex = -1 Then
                    MyBase.OnSorted(New EventArgs())
                End If
                If hit.Type = DataGridViewHitTestType.ColumnHeader Then
                    Select Case _isHeaderColumnResize
                        Case False
                            Exit Sub
                        Case True
                            MyBase.OnMouseMove(e)
                    End Select
                    Exit Sub
                End If
            Else
                MyBase.OnMouseMove(e)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns a new array of the first selected row's cell values by column index, with DBNull
    ''' turned into Nothing, or Nothing when no row is selected, so callers must check for Nothing
    ''' before indexing.
    ''' </summary>
    Public ReadOnly Property GetRowValues As Object()
        Get
            Dim objAry(ColumnCount - 1) As Object

            Try
                If SelectedRows.Count > 0 Then
                    For i As Integer = 0 To ColumnCount - 1

                        If TypeOf SelectedRows(0).Cells(i).Value Is Global.System.DBNull Then
                            objAry(i) = Nothing
                        Else
                            objAry(i) = SelectedRows(0).Cells(i).Value
                        End If
                    Next
                Else
                    objAry = Nothing
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Throw ex
            End Try

            Return objAry
        End Get
    End Property

    ''' <summary>
    ''' Applied at the next data bind, as are the Format and ColumnWidth properties below; for the
    ''' numeric ColumnWidth properties, 0 means size the column from its header text.
    ''' </summary>
    Public Property ColumnWidthString As Integer
        Set(ByVal value As Integer)
            _columnWidthString = value
        End Set
        Get
            Return _columnWidthString
        End Get
    End Property

    Public Property FormatInt32 As String
        Set(ByVal value As String)
            _formatInt32 = value
        End Set
        Get
            Return _formatInt32
        End Get
    End Property

    Public Property ColumnWidthInt32 As Integer
        Set(ByVal value As Integer)
            _columnWidthInt32 = value
        End Set
        Get
            Return _columnWidthInt32
        End Get
    End Property

    Public Property FormatInt64 As String
        Set(ByVal value As String)
            _formatInt64 = value
        End Set
        Get
            Return _formatInt64
        End Get
    End Property

    Public Property ColumnWidthInt64 As Integer
        Set(ByVal value As Integer)
            _columnWidthInt64 = value
        End Set
        Get
            Return _columnWidthInt64
        End Get
    End Property

    Public Property FormatDecimal As String
        Set(ByVal value As String)
            _formatDecimal = value
        End Set
        Get
            Return _formatDecimal
        End Get
    End Property

    Public Property ColumnWidthDecimal As Integer
        Set(ByVal value As Integer)
            _columnWidthDecimal = value
        End Set
        Get
            Return _columnWidthDecimal
        End Get
    End Property

    Public Property FormatDouble As String
        Set(ByVal value As String)
            _formatDouble = value
        End Set
        Get
            Return _formatDouble
        End Get
    End Property

    Public Property ColumnWidthDouble As Integer
        Set(ByVal value As Integer)
            _columnWidthDouble = value
        End Set
        Get
            Return _columnWidthDouble
        End Get
    End Property

    ''' <summary>
    ''' Control that receives focus after a sort has restored the selected row.
    ''' </summary>
    Public Property FocusControl As Control
        Set(ByVal value As Control)
            _focusControl = value
        End Set
        Get
            Return _focusControl
        End Get
    End Property

    ''' <summary>
    ''' Its default is True, which leaves header mouse handling to the base grid.
    ''' </summary>
    Public WriteOnly Property IsHeaderColumnResize As Boolean
        Set(ByVal value As Boolean)
            _isHeaderColumnResize = value
        End Set
    End Property
End Class
