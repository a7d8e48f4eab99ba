''' <summary>
''' Extends the WinForms RadioButton with a code string and its own group exclusion based on
''' container nesting. When the button becomes checked, getIncludedControls walks the form's control
''' tree and collects, outermost first, every control that contains this button. The innermost
''' collected container is then scanned, and any other RadioButtonEX directly inside it is
''' unchecked. After that ChangeActiveCode is raised, which RBGroupActiveCodeGetter forwards to the
''' form. IsActive and SetFocus map the IRadioButton interface onto Checked and Focus.
''' </summary>
Public Class RadioButtonEX
    Inherits RadioButton
    Implements IRadioButton

    'コントロール固有コード
    Private _code As String

    'このコントロールを含む親コントロール群
    Private _arrControls As New ArrayList

    Public Event ChangeActiveCode As ChangeButtonHandler Implements IRadioButton.ChangeActiveCode

    '-------------------------------------------------------
    ' コンストラクタ
    '-------------------------------------------------------
    Public Sub New()
        Me.UseVisualStyleBackColor = True
    End Sub

    '-------------------------------------------------------
    ' CheckChangeイベント
    '-------------------------------------------------------
    Private Sub Button_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CheckedChanged

        '一度全てをクリア
        _arrControls.Clear()
        ' Unchecking raises nothing, and a button not yet placed on a form is skipped because
        ' there is no tree to search.
        If Me.Checked AndAlso Me.FindForm IsNot Nothing Then

            'フォーム上全てのコントロールを別の変数に退避
            Call getIncludedControls(Me, Me.FindForm.Controls)

            ' The last entry is the deepest container: for Form > Panel > GroupBox > button the
            ' list is [Panel, GroupBox], and only the GroupBox's direct children are cleared. The
            ' count is zero when the button sits directly on the form, so no siblings are cleared
            ' then.
            If _arrControls.Count > 0 Then
                '２次元グルーピケースでは、一つのグループを構成するコントロールが2レイヤー目に含まれるため、一番子供の部分からのみ調査
                For Each ctrl As Control In CType(_arrControls(_arrControls.Count - 1), Control).Controls
                    'この場合、調査される対象は１レイヤー目のコントロールにあたる
                    If ctrl IsNot Me And TypeOf ctrl Is RadioButtonEX Then
                        'その１レイヤー目に含まれる他のラジオボタンのチェックを外す
                        DirectCast(ctrl, RadioButtonEX).Checked = False
                    End If
                Next
            End If
            'ボタンがチェックされた事を伝えるイベント
            RaiseEvent ChangeActiveCode(sender, e)

        End If

    End Sub

    '-------------------------------------------------------
    ' タブインデックス順に収集
    '-------------------------------------------------------
    Private Function sortControls(ByVal ctrls As Control.ControlCollection) As ArrayList
        ' Controls come back in ascending TabIndex order. With duplicate TabIndex values,
        ' searchControl returns the first match each time, so that control appears twice and the
        ' other is left out.
        Dim tabIndexList As New ArrayList
        Dim retList As New ArrayList

        For Each item As Control In ctrls
            tabIndexList.Add(item.TabIndex)
        Next

        tabIndexList.Sort()

        For Each item As Integer In tabIndexList
            retList.Add(searchControl(item, ctrls))
        Next

        Return retList
    End Function

    '-------------------------------------------------------
    ' タブインデックスにあったコントロールを返す
    '-------------------------------------------------------
    Private Function searchControl(ByVal tabIdx As Integer, ByVal ctrls As Control.ControlCollection) As Control

        For Each item As Control In ctrls
            If item.TabIndex = tabIdx Then
                Return item
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>指定コントロールを含む親コントロールを収集</summary>
    ''' <param name="target">調査対象</param>
    ''' <param name="ctrls">調査元</param>
    ''' <remarks></remarks>
    Private Sub getIncludedControls(ByVal target As Control, ByVal ctrls As Control.ControlCollection)

        '引数のコントロールコレクションからターゲットを含むもの全てを_arrControlsに追加
        For Each item As Control In ctrls
            ' Contains is true for any descendant, so each matching level is added before
            ' recursing into it, keeping the list ordered from outermost to innermost.
            If item.Contains(target) Then
                _arrControls.Add(item)
                'ターゲットを含む、さらに下位のコントロールを調査
                Call getIncludedControls(target, item.Controls)
            End If
        Next

    End Sub

    '-------------------------------------------------------
    ' コントロール固有のコード
    '-------------------------------------------------------
    Public Property Code() As String Implements IRadioButton.Code
        Get
            Return _code
        End Get
        Set(ByVal value As String)
            _code = value
        End Set
    End Property

    '-------------------------------------------------------
    ' チェック済みかどうか
    '-------------------------------------------------------
    Public Property IsActive() As Boolean Implements IRadioButton.IsActive
        Get
            Return Me.Checked
        End Get
        Set(ByVal value As Boolean)
            ' When the value changes, CheckedChanged fires, so setting True clears siblings and
            ' raises ChangeActiveCode just as a click would.
            Me.Checked = value
        End Set
    End Property

    '-------------------------------------------------------
    ' フォーカスを当てる
    '-------------------------------------------------------
    Public Sub SetFocus() Implements IRadioButton.SetFocus
        Me.Focus()
    End Sub
End Class
