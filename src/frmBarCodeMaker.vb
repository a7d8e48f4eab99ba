''' <summary>
''' Lists the items of the database and writes a bar code image of the selected one into the save
''' folder.
''' </summary>
Public Class frmBarCodeMaker

    'バーコードの種類を選ぶラジオボタンのグループ
    Private _rbGroup As New RBGroupActiveCodeGetter

    '-------------------------------------------------------
    ' ロード
    '-------------------------------------------------------
    Private Sub frmBarCodeMaker_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Column 0 must stay CODE, because btnMake_Click takes values(0) both as the text to
        ' encode and as the file name.
        dgvItem.DataSource = MDB.Server.GetDataSet("SELECT CODE, NAME FROM ITEM ORDER BY CODE").Tables(0)

        ' The buttons are added before InitialButton is set and Initialize is called, which checks
        ' rbCode128 and unchecks the others.
        _rbGroup.AddButton(rbCode39, rbCode128, rbEan13)
        _rbGroup.InitialButton = rbCode128
        _rbGroup.Initialize()

        ' The Code is the file's extension.
        cmbFileType.Items.Add(New ComboItem("png", "PNG"))
        cmbFileType.Items.Add(New ComboItem("bmp", "BMP"))
        cmbFileType.SelectedIndex = 0

        txtSaveDir.Text = My.Settings.SAVE_DIR
    End Sub

    '-------------------------------------------------------
    ' 作成：選択行のコードをバーコード画像にして保存先へ書き出す
    '-------------------------------------------------------
    Private Sub btnMake_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMake.Click
        Dim values As Object() = dgvItem.GetRowValues
        If values Is Nothing Then
            MessageBox.Show("行が選択されていません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' The folder is stored in the settings even when the check below rejects it.
        My.Settings.SAVE_DIR = txtSaveDir.Text
        If txtSaveDir.Text = "" OrElse Not IO.Directory.Exists(txtSaveDir.Text) Then
            MessageBox.Show("保存先フォルダがありません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim code As String = Convert.ToString(values(0))
        Dim fileType As ComboItem = CType(cmbFileType.SelectedItem, ComboItem)
        ' For example, code ABC-123 with PNG chosen gives <folder>/ABC-123.png.
        Dim path As String = IO.Path.Combine(txtSaveDir.Text, code & "." & fileType.Code)
        Try
            Dim writer As New ZXing.BarcodeWriter
            ' The active button's Code has to match a ZXing.BarcodeFormat name exactly, such as
            ' CODE_39 for rbCode39. A Code that does not match throws inside the Try and is shown
            ' like a refused code.
            writer.Format = CType([Enum].Parse(GetType(ZXing.BarcodeFormat), _rbGroup.NowActiveButton.Code), ZXing.BarcodeFormat)
            Using image As Bitmap = writer.Write(code)
                ' Any file type Code other than bmp is written as PNG.
                image.Save(path, If(fileType.Code = "bmp", Imaging.ImageFormat.Bmp, Imaging.ImageFormat.Png))
            End Using
            ' This line runs only when writing succeeded, so after a failure the label still shows
            ' the last saved path.
            lblResult.Text = path
        Catch ex As Exception
            ' A code that the bar code type refuses, such as letters for EAN_13.
            MessageBox.Show(ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
