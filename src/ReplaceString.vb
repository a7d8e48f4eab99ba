Imports System.Collections.Specialized
''' <summary>
''' Fills numbered placeholders such as $1 and $2 in a base text with the values from ChangeList,
''' doubling single quotes in each value.
''' </summary>
Public Class ReplaceString
    Private _basetext As String
    ''' <summary>
    ''' The entry at index i fills the header followed by i+1, so the first entry fills $1.
    ''' </summary>
    Private _changeList As New StringCollection
    Private _replaceHeader As String = "$"


    Public Sub New(ByVal baseText As String)
        _basetext = baseText

    End Sub

    Public Function ChangeString() As String
        Dim replaceWord As String
        Dim changeWord As String
        Dim temp As String = _basetext
        Dim idx As Integer

        Try
            'サイドエフェクトが予測されるので、ここは降順ループ
            ' Placeholders first become markers, so that no value is searched for placeholders.
            For i As Integer = _changeList.Count - 1 To 0 Step -1
                ' The descending order turns $10 into its marker before $1 is processed;
                ' ascending, $1 would match the front of $10 and leave a stray 0.
                idx = i + 1
                replaceWord = _replaceHeader & idx.ToString
                temp = temp.Replace(replaceWord, ChrW(0) & idx.ToString & ChrW(0))
            Next

            ' This throws when a placeholder has no value.
            If temp.IndexOf(_replaceHeader) <> -1 Then
                Throw New Exception("置換する文字列が足りません。")
            End If

            For i As Integer = 0 To _changeList.Count - 1
                ' Single quotes are doubled for SQL literals, so O'Neil becomes O''Neil.
                changeWord = _changeList(i).Replace("'", "''")
                temp = temp.Replace(ChrW(0) & (i + 1).ToString & ChrW(0), changeWord)
            Next

            Return temp
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    Public Property BaseText() As String
        Get
            Return _basetext
        End Get
        Set(ByVal value As String)
            _basetext = value
        End Set
    End Property

    ''' <summary>
    ''' Only the reference is read-only; callers add values to this collection before calling
    ''' ChangeString.
    ''' </summary>
    Public ReadOnly Property ChangeList() As StringCollection
        Get
            Return _changeList
        End Get
    End Property

    Public Property ReplaceHeader() As String
        Get
            Return _replaceHeader
        End Get
        Set(ByVal value As String)
            _replaceHeader = value
        End Set
    End Property
End Class
