''' <summary>
''' Checks RBGroupActiveCodeGetter with RadioButtonEX buttons whose AutoCheck is off. Setting
''' SetActiveButtonCode to B checks B and unchecks A in the same GroupBox. It leaves _outside, which
''' sits directly on the form, checked. It raises ChangeAciveButton with B as sender and makes B the
''' NowActiveButton. Initialize checks only InitialButton; with InitialButton set to Nothing it
''' unchecks every button and leaves NowActiveButton as Nothing.
''' </summary>
Public Class RadioButtonTests

    Private _form As New Form
    Private _group As New GroupBox
    Private _outside As New RadioButtonEX With {.Code = "OUT", .AutoCheck = False}
    Private _buttons As New RBGroupActiveCodeGetter

    ' AutoCheck is off, so only RadioButtonEX's own logic unchecks the other buttons.
    Private Function AddButton(ByVal code As String) As RadioButtonEX
        Dim button As New RadioButtonEX With {.Code = code, .AutoCheck = False}
        _group.Controls.Add(button)
        _buttons.AddButton(button)
        Return button
    End Function

    Public Sub New()
        _form.Controls.Add(_group)
        _form.Controls.Add(_outside)
    End Sub

    <Fact>
    Public Sub SetActiveButtonCodeChecksOneButtonInItsContainer()
        Dim a As RadioButtonEX = AddButton("A")
        Dim b As RadioButtonEX = AddButton("B")
        Dim changed As Object = Nothing
        AddHandler _buttons.ChangeAciveButton, Sub(sender, e) changed = sender
        _outside.Checked = True
        a.Checked = True

        _buttons.SetActiveButtonCode = "B"
        Assert.True(b.Checked)
        Assert.False(a.Checked)
        Assert.True(_outside.Checked)
        Assert.Same(b, changed)
        Assert.Same(b, _buttons.NowActiveButton)
    End Sub

    <Fact>
    Public Sub InitializeChecksOnlyTheInitialButton()
        Dim a As RadioButtonEX = AddButton("A")
        Dim b As RadioButtonEX = AddButton("B")
        a.Checked = True
        _buttons.InitialButton = b
        _buttons.Initialize()
        Assert.False(a.Checked)
        Assert.True(b.Checked)

        _buttons.InitialButton = Nothing
        _buttons.Initialize()
        Assert.False(b.Checked)
        Assert.Null(_buttons.NowActiveButton)
    End Sub

End Class
