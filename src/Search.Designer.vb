<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Search
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblSearchString = New System.Windows.Forms.Label
        Me.txtSearchString = New System.Windows.Forms.TextBox
        Me.cmdNextSearch = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.chkWhole = New System.Windows.Forms.CheckBox
        Me.chkMatch = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'lblSearchString
        '
        Me.lblSearchString.AutoSize = True
        Me.lblSearchString.Location = New System.Drawing.Point(10, 9)
        Me.lblSearchString.Name = "lblSearchString"
        Me.lblSearchString.Size = New System.Drawing.Size(106, 12)
        Me.lblSearchString.TabIndex = 0
        Me.lblSearchString.Text = "検索する文字列：(&N)"
        '
        'txtSearchString
        '
        Me.txtSearchString.Location = New System.Drawing.Point(116, 6)
        Me.txtSearchString.Name = "txtSearchString"
        Me.txtSearchString.Size = New System.Drawing.Size(199, 19)
        Me.txtSearchString.TabIndex = 1
        '
        'cmdNextSearch
        '
        Me.cmdNextSearch.Location = New System.Drawing.Point(328, 4)
        Me.cmdNextSearch.Name = "cmdNextSearch"
        Me.cmdNextSearch.Size = New System.Drawing.Size(75, 20)
        Me.cmdNextSearch.TabIndex = 4
        Me.cmdNextSearch.Text = "次を検索"
        Me.cmdNextSearch.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(328, 34)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 20)
        Me.cmdCancel.TabIndex = 5
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'chkWhole
        '
        Me.chkWhole.AutoSize = True
        Me.chkWhole.Location = New System.Drawing.Point(10, 34)
        Me.chkWhole.Name = "chkWhole"
        Me.chkWhole.Size = New System.Drawing.Size(121, 16)
        Me.chkWhole.TabIndex = 2
        Me.chkWhole.Text = "単語単位で探す(&W)"
        Me.chkWhole.UseVisualStyleBackColor = True
        '
        'chkMatch
        '
        Me.chkMatch.AutoSize = True
        Me.chkMatch.Location = New System.Drawing.Point(10, 55)
        Me.chkMatch.Name = "chkMatch"
        Me.chkMatch.Size = New System.Drawing.Size(172, 16)
        Me.chkMatch.TabIndex = 3
        Me.chkMatch.Text = "大文字と小文字を区別する(&C)"
        Me.chkMatch.UseVisualStyleBackColor = True
        '
        'frmSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(412, 83)
        Me.Controls.Add(Me.chkMatch)
        Me.Controls.Add(Me.chkWhole)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdNextSearch)
        Me.Controls.Add(Me.txtSearchString)
        Me.Controls.Add(Me.lblSearchString)
        Me.Name = "frmSearch"
        Me.Text = "検索"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSearchString As System.Windows.Forms.Label
    Friend WithEvents txtSearchString As System.Windows.Forms.TextBox
    Friend WithEvents cmdNextSearch As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents chkWhole As System.Windows.Forms.CheckBox
    Friend WithEvents chkMatch As System.Windows.Forms.CheckBox
End Class
