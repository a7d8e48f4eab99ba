''' <summary>
''' Builds a shown form with a DataGridViewEX bound to a table of text, date, integer and decimal
''' columns. It checks the formatting of each column by type, what GetRowValues returns (DBNull
''' comes back as Nothing), reselection after a sort, and whether a mouse press reaches the base
''' handling. xUnit makes a new instance, and so a new grid, for each test, and Dispose closes the
''' form. The protected OnCellClick and OnMouseDown are invoked through reflection. In the sort
''' test, the descending sort turns B, A, C into C, B, A; selecting row 1 (B) and clicking header
''' row -1 saves it, so the ascending sort reselects B at index 1.
''' </summary>
Public Class DataGridViewEXTests
    Implements IDisposable

    Private _form As New Form
    Private _grid As New DataGridViewEX With {.Dock = DockStyle.Fill, .ColumnWidthDecimal = 77}

    Public Sub New()
        Dim table As New DataTable
        table.Columns.Add("CODE", GetType(String))
        table.Columns.Add("DAY", GetType(DateTime))
        table.Columns.Add("COUNT", GetType(Int32))
        table.Columns.Add("PRICE", GetType(Decimal))
        table.Rows.Add("B", New DateTime(2026, 1, 2), 2, 2D)
        table.Rows.Add("A", DBNull.Value, 1, 1D)
        table.Rows.Add("C", New DateTime(2026, 1, 3), 3, 3D)
        _form.Controls.Add(_grid)
        _form.Show()
        _grid.DataSource = table
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _form.Dispose()
    End Sub

    ' The program's grid sees presses and clicks through DataGridView's own mouse handling, which calls these.
    Private Sub Raise(ByVal method As String, ByVal e As EventArgs)
        GetType(DataGridViewEX).GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(_grid, New Object() {e})
    End Sub

    Private Sub CellClick(ByVal rowIndex As Integer)
        Raise("OnCellClick", New DataGridViewCellEventArgs(0, rowIndex))
    End Sub

    <Fact>
    Public Sub ColumnsAreFormattedByDataType()
        Assert.Equal(DataGridViewContentAlignment.MiddleLeft, _grid.Columns("CODE").DefaultCellStyle.Alignment)
        Assert.Equal(150, _grid.Columns("CODE").Width)
        Assert.Equal(DataGridViewContentAlignment.MiddleCenter, _grid.Columns("DAY").DefaultCellStyle.Alignment)
        Assert.Equal("yyyy/MM/dd HH:mm:ss", _grid.Columns("DAY").DefaultCellStyle.Format)
        Assert.Equal(DataGridViewContentAlignment.MiddleRight, _grid.Columns("COUNT").DefaultCellStyle.Alignment)
        Assert.Equal("#,###,###,##0", _grid.Columns("COUNT").DefaultCellStyle.Format)
        Using g As Graphics = _grid.CreateGraphics()
            Dim header As SizeF = g.MeasureString("COUNT", _grid.Font, _grid.Width, New StringFormat(StringFormat.GenericTypographic))
            Assert.Equal(CInt(header.Width) + 16, _grid.Columns("COUNT").Width)
        End Using
        Assert.Equal("#,###,###,##0.000", _grid.Columns("PRICE").DefaultCellStyle.Format)
        Assert.Equal(77, _grid.Columns("PRICE").Width)
    End Sub

    <Fact>
    Public Sub GetRowValuesGivesTheSelectedRowOrNothing()
        Assert.Null(_grid.GetRowValues)
        _grid.Rows(1).Selected = True
        Assert.Equal(New Object() {"A", Nothing, 1, 1D}, _grid.GetRowValues)
    End Sub

    <Fact>
    Public Sub SortSelectsTheSavedRowAgain()
        ' A row click saves no values, so a sort before any header press selects no row. Should it
        ' fail, the grid's error box would wait for a user, so a timer closes it.
        Using closer As New Timer With {.Interval = 500, .Enabled = True}
            AddHandler closer.Tick, Sub()
                                        For Each box As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                            If box IsNot _form Then box.Close()
                                        Next
                                    End Sub
            _grid.Rows(0).Selected = True
            CellClick(0)
            _grid.Sort(_grid.Columns("CODE"), ComponentModel.ListSortDirection.Descending)
        End Using
        Assert.Equal(0, _grid.SelectedRows.Count)

        _grid.Rows(1).Selected = True
        CellClick(-1)
        _grid.Sort(_grid.Columns("CODE"), ComponentModel.ListSortDirection.Ascending)
        Assert.Equal("B", _grid.SelectedRows(0).Cells("CODE").Value)
        Assert.Equal(1, _grid.SelectedRows(0).Index)
    End Sub

    <Fact>
    Public Sub HeaderPressReachesTheBaseOnlyWhenResizeIsAllowed()
        Dim presses As Integer = 0
        AddHandler _grid.MouseDown, Sub() presses += 1
        Dim header As New MouseEventArgs(MouseButtons.Left, 1, _grid.RowHeadersWidth + 10, 10, 0)
        Raise("OnMouseDown", header)
        Assert.Equal(1, presses)
        _grid.IsHeaderColumnResize = False
        Raise("OnMouseDown", header)
        Assert.Equal(1, presses)
    End Sub

End Class
