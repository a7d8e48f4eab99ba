''' <summary>
''' Tracks a set of IRadioButton controls as one group, reports which one is checked, and lets the
''' form reset the group or select a button by code. AddButton stores each button in the inherited
''' list and subscribes to its ChangeActiveCode event. That event is forwarded unchanged as
''' ChangeAciveButton, so the owning form hears a single event for the whole group. InitialButton
''' should be set before Initialize, which checks and focuses that button and unchecks the rest.
''' NowActiveButton and SetActiveButtonCode both scan the list in the order the buttons were added.
''' </summary>
Public Class RBGroupActiveCodeGetter
    Inherits CollectionBase

    '同グループで複数のラジオボタンのどれがアクティブかを返すクラス

    'アクティブボタンの変更を親フォームに伝えるイベント
    Public Event ChangeAciveButton As ChangeButtonHandler
    '初期状態時にアクティブになるラジオボタン
    Private _initial As IRadioButton

    '-------------------------------------------------------
    ' ボタンの追加
    ' ボタンをコレクションへの追加と、イベントハンドリング
    '-------------------------------------------------------
    Public Sub AddButton(ByVal ParamArray [active] As IRadioButton())
        For Each btn As IRadioButton In [active]
            MyBase.List.Add(btn)
            ' A handler is added on every call, so adding the same button twice makes each of its
            ' changes raise the group event twice.
            AddHandler btn.ChangeActiveCode, AddressOf _ctrl_ChangeActiveCode
        Next
    End Sub

    '-------------------------------------------------------
    ' ロード時や、初期状態にあるヵ所から呼ばれる(初期化メソッド)
    ' 意図としては、Initialボタン以外をクリア
    '-------------------------------------------------------
    Public Sub Initialize()
        For Each btn As IRadioButton In Me.List
            ' If InitialButton was never set, _initial is Nothing and every button in the list is
            ' unchecked.
            If btn Is _initial Then
                btn.IsActive = True
                btn.SetFocus()
            Else
                btn.IsActive = False
            End If
        Next
    End Sub

    '-------------------------------------------------------
    ' ラジオボタンのアクティブ状態が変わった時に受け取り
    '-------------------------------------------------------
    Private Sub _ctrl_ChangeActiveCode(ByVal sender As Object, ByVal e As EventArgs)
        '親フォームに状態変化を伝える
        RaiseEvent ChangeAciveButton(sender, e)
    End Sub

    '-------------------------------------------------------
    ' 現在アクティブになっているラジオボタンを返す
    '-------------------------------------------------------
    Public ReadOnly Property NowActiveButton() As IRadioButton
        Get
            For Each btn As IRadioButton In Me.List
                If btn.IsActive Then
                    ' The first checked button in insertion order wins, and Nothing means no
                    ' button in the group is checked.
                    Return btn
                End If
            Next
            Return Nothing
        End Get
    End Property

    '-------------------------------------------------------
    ' 初期状態時にアクティブになるラジオボタン
    '-------------------------------------------------------
    Public WriteOnly Property InitialButton() As IRadioButton
        Set(ByVal value As IRadioButton)
            _initial = value
        End Set
    End Property

    '-------------------------------------------------------
    ' コードをセット：指定コードを持つラジオボタンをアクティブにする
    '-------------------------------------------------------
    Public WriteOnly Property SetActiveButtonCode() As String
        Set(ByVal value As String)

            For Each btn As IRadioButton In Me.List
                ' Every button whose Code equals the value is checked and focused, while an
                ' unmatched code changes nothing. Other buttons are unchecked only if the button
                ' itself clears its siblings.
                If btn.Code = value Then
                    btn.IsActive = True
                    btn.SetFocus()
                End If
            Next

        End Set
    End Property

End Class
