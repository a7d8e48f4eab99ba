''' <summary>
''' Drives the form end to end: with the test database open, it selects the second row (ABC-123 in
''' CODE order), picks Code 39, points the save folder at the temporary folder and clicks Make. It
''' then decodes the default PNG with ZXing to check the text and the format. The second test
''' deletes DB/DataBase.mdb beside the test assembly, starts BarCodeMaker.exe under mono, and waits
''' up to 30 seconds for the program to create the file before killing it.
''' </summary>
<Collection("MDB")>
Public Class frmBarCodeMakerTests

    <Fact>
    Public Sub MakeWritesAReadableBarCodeOfTheSelectedRow()
        Dim folder As String = TestDatabase.Open()
        Using form As New frmBarCodeMaker
            form.Show()
            CType(form.Controls.Find("dgvItem", True)(0), DataGridViewEX).Rows(1).Selected = True
            CType(form.Controls.Find("rbCode39", True)(0), RadioButtonEX).PerformClick()
            form.Controls.Find("txtSaveDir", True)(0).Text = folder
            CType(form.Controls.Find("btnMake", True)(0), Button).PerformClick()
        End Using
        Using image As New Bitmap(IO.Path.Combine(folder, "ABC-123.png"))
            Dim result As ZXing.Result = New ZXing.BarcodeReader().Decode(image)
            Assert.Equal("ABC-123", result.Text)
            Assert.Equal(ZXing.BarcodeFormat.CODE_39, result.BarcodeFormat)
        End Using
    End Sub

    <Fact>
    Public Sub StartOpensTheDatabaseBesideTheProgram()
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Dim database As String = IO.Path.Combine(folder, "DB", "DataBase.mdb")
        IO.File.Delete(database)
        Using program As Process = Process.Start("mono", """" & IO.Path.Combine(folder, "BarCodeMaker.exe") & """")
            Dim deadline As DateTime = DateTime.Now.AddSeconds(30)
            Do Until IO.File.Exists(database) OrElse DateTime.Now > deadline
                Threading.Thread.Sleep(200)
            Loop
            program.Kill()
        End Using
        Assert.True(IO.File.Exists(database))
    End Sub

End Class
