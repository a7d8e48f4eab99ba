''' <summary>
''' Contract for a button that carries an active flag and a code, and reports changes through a
''' ChangeButtonHandler event.
''' </summary>
Public Interface IRadioButton

    ' プロパティ
    Property IsActive() As Boolean
    Property Code() As String

    ' イベント
    Event ChangeActiveCode As ChangeButtonHandler
    Sub SetFocus()

End Interface
