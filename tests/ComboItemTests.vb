''' <summary>
''' Checks that a ComboBox shows a ComboItem's second constructor argument while Code keeps the
''' first, and that Clear empties both Code and Name.
''' </summary>
Public Class ComboItemTests

    <Fact>
    Public Sub ComboBoxShowsTheNameAndKeepsTheCode()
        Dim combo As New ComboBox
        combo.Items.Add(New ComboItem("png", "PNG"))
        combo.SelectedIndex = 0
        Assert.Equal("PNG", combo.GetItemText(combo.SelectedItem))
        Assert.Equal("png", CType(combo.SelectedItem, ComboItem).Code)

        Dim item As ComboItem = CType(combo.SelectedItem, ComboItem)
        item.Clear()
        Assert.Equal("", item.Code)
        Assert.Equal("", item.Name)
    End Sub

End Class
