' ボタンを押したときのハンドラ
Public Delegate Sub ChangeButtonHandler(ByVal sender As Object, ByVal e As System.EventArgs)
