''' <summary>
''' Pairs a code with a display name for list controls: ToString returns only the name, so a combo
''' box shows the name while the code travels with the item, and Clear empties both to String.Empty.
''' </summary>
Public Class ComboItem
    Private _strCode As String
    Private _strName As String
    Sub New(ByVal strCode As String, ByVal strName As String)
        _strCode = strCode
        _strName = strName
    End Sub
    Public Sub Clear()
        _strCode = String.Empty
        _strName = String.Empty
    End Sub
    Public Property Code As String
        Set(value As String)
            _strCode = value
        End Set
        Get
            Return _strCode
        End Get
    End Property
    Public Property Name As String
        Set(value As String)
            _strName = value
        End Set
        Get
            Return _strName
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return _strName
    End Function
End Class
