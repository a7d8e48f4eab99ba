<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBarCodeMaker
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dgvItem = New BarCodeMaker.DataGridViewEX()
        Me.grpType = New System.Windows.Forms.GroupBox()
        Me.rbCode39 = New BarCodeMaker.RadioButtonEX()
        Me.rbCode128 = New BarCodeMaker.RadioButtonEX()
        Me.rbEan13 = New BarCodeMaker.RadioButtonEX()
        Me.lblFileType = New System.Windows.Forms.Label()
        Me.cmbFileType = New System.Windows.Forms.ComboBox()
        Me.lblSaveDir = New System.Windows.Forms.Label()
        Me.txtSaveDir = New System.Windows.Forms.TextBox()
        Me.btnMake = New System.Windows.Forms.Button()
        Me.lblResult = New System.Windows.Forms.Label()
        CType(Me.dgvItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpType.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvItem
        '
        Me.dgvItem.AllowUserToAddRows = False
        Me.dgvItem.Location = New System.Drawing.Point(12, 12)
        Me.dgvItem.Name = "dgvItem"
        Me.dgvItem.Size = New System.Drawing.Size(360, 200)
        Me.dgvItem.TabIndex = 0
        '
        'grpType
        '
        Me.grpType.Controls.Add(Me.rbCode39)
        Me.grpType.Controls.Add(Me.rbCode128)
        Me.grpType.Controls.Add(Me.rbEan13)
        Me.grpType.Location = New System.Drawing.Point(12, 218)
        Me.grpType.Name = "grpType"
        Me.grpType.Size = New System.Drawing.Size(360, 48)
        Me.grpType.TabIndex = 1
        Me.grpType.TabStop = False
        Me.grpType.Text = "バーコードの種類"
        '
        'rbCode39
        '
        Me.rbCode39.Code = "CODE_39"
        Me.rbCode39.Location = New System.Drawing.Point(12, 18)
        Me.rbCode39.Name = "rbCode39"
        Me.rbCode39.Size = New System.Drawing.Size(100, 22)
        Me.rbCode39.TabIndex = 0
        Me.rbCode39.Text = "CODE39"
        '
        'rbCode128
        '
        Me.rbCode128.Code = "CODE_128"
        Me.rbCode128.Location = New System.Drawing.Point(124, 18)
        Me.rbCode128.Name = "rbCode128"
        Me.rbCode128.Size = New System.Drawing.Size(100, 22)
        Me.rbCode128.TabIndex = 1
        Me.rbCode128.Text = "CODE128"
        '
        'rbEan13
        '
        Me.rbEan13.Code = "EAN_13"
        Me.rbEan13.Location = New System.Drawing.Point(236, 18)
        Me.rbEan13.Name = "rbEan13"
        Me.rbEan13.Size = New System.Drawing.Size(100, 22)
        Me.rbEan13.TabIndex = 2
        Me.rbEan13.Text = "EAN13"
        '
        'lblFileType
        '
        Me.lblFileType.Location = New System.Drawing.Point(12, 278)
        Me.lblFileType.Name = "lblFileType"
        Me.lblFileType.Size = New System.Drawing.Size(70, 20)
        Me.lblFileType.TabIndex = 2
        Me.lblFileType.Text = "画像形式"
        '
        'cmbFileType
        '
        Me.cmbFileType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFileType.Location = New System.Drawing.Point(88, 275)
        Me.cmbFileType.Name = "cmbFileType"
        Me.cmbFileType.Size = New System.Drawing.Size(100, 20)
        Me.cmbFileType.TabIndex = 3
        '
        'lblSaveDir
        '
        Me.lblSaveDir.Location = New System.Drawing.Point(12, 308)
        Me.lblSaveDir.Name = "lblSaveDir"
        Me.lblSaveDir.Size = New System.Drawing.Size(70, 20)
        Me.lblSaveDir.TabIndex = 4
        Me.lblSaveDir.Text = "保存先"
        '
        'txtSaveDir
        '
        Me.txtSaveDir.Location = New System.Drawing.Point(88, 305)
        Me.txtSaveDir.Name = "txtSaveDir"
        Me.txtSaveDir.Size = New System.Drawing.Size(284, 19)
        Me.txtSaveDir.TabIndex = 5
        '
        'btnMake
        '
        Me.btnMake.Location = New System.Drawing.Point(297, 334)
        Me.btnMake.Name = "btnMake"
        Me.btnMake.Size = New System.Drawing.Size(75, 25)
        Me.btnMake.TabIndex = 6
        Me.btnMake.Text = "作成"
        Me.btnMake.UseVisualStyleBackColor = True
        '
        'lblResult
        '
        Me.lblResult.Location = New System.Drawing.Point(12, 368)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(360, 20)
        Me.lblResult.TabIndex = 7
        '
        'frmBarCodeMaker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 397)
        Me.Controls.Add(Me.dgvItem)
        Me.Controls.Add(Me.grpType)
        Me.Controls.Add(Me.lblFileType)
        Me.Controls.Add(Me.cmbFileType)
        Me.Controls.Add(Me.lblSaveDir)
        Me.Controls.Add(Me.txtSaveDir)
        Me.Controls.Add(Me.btnMake)
        Me.Controls.Add(Me.lblResult)
        Me.Name = "frmBarCodeMaker"
        Me.Text = "バーコード作成"
        CType(Me.dgvItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpType.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvItem As BarCodeMaker.DataGridViewEX
    Friend WithEvents grpType As System.Windows.Forms.GroupBox
    Friend WithEvents rbCode39 As BarCodeMaker.RadioButtonEX
    Friend WithEvents rbCode128 As BarCodeMaker.RadioButtonEX
    Friend WithEvents rbEan13 As BarCodeMaker.RadioButtonEX
    Friend WithEvents lblFileType As System.Windows.Forms.Label
    Friend WithEvents cmbFileType As System.Windows.Forms.ComboBox
    Friend WithEvents lblSaveDir As System.Windows.Forms.Label
    Friend WithEvents txtSaveDir As System.Windows.Forms.TextBox
    Friend WithEvents btnMake As System.Windows.Forms.Button
    Friend WithEvents lblResult As System.Windows.Forms.Label
End Class
