''' <summary>
''' A search form that finds text in the TextEditorControlWrap passed to its constructor. On load it
''' resets FindPosition and fills the search box with the control's current selection. The Next
''' button and the Enter key both run PrcSearchNext, which builds RichTextBoxFinds flags from the
''' two check boxes, searches forward from the last hit and selects the match. FindPosition persists
''' between calls, so repeated searches walk forward through the text.
''' </summary>
Public Class Search

#Region " Setting "

  ' フィールド宣言
  ' 検索オプション
  Private Enum FR_options
    FR_DOWN = 1
    FR_WHOLEWORD = 2
    FR_MATCHCASE = 4
    FR_FINDNEXT = 8
    FR_REPLACE = 16
    FR_REPLACEALL = 32
  End Enum
  Private Flag As RichTextBoxFinds
  ''' <summary>
  ''' Holds the last match start; -1 means none, so the next search begins at index 0.
  ''' </summary>
  Public FindPosition As Integer

  ''' <summary>
  ''' The control given to the constructor; every event handler searches this one.
  ''' </summary>
  Private moTextBox As TextEditorControlWrap          'Form側からのテキストボックスを保持

  '-----------------------------------------------------------------------------

#End Region

  '-----------------------------------------------------------------------------

  Public Sub New(ByVal oRichTextBox As TextEditorControlWrap)
    InitializeComponent()
    moTextBox = oRichTextBox
  End Sub

  '-----------------------------------------------------------------------------

  ' 前方検索
  '
  ' 機能 　検索処理を実行する
  ' 引数 　oRichTextBox 検索対象のテキストボックス
  ' 戻り値 なし
  '
  Public Sub PrcSearchNext(ByVal oRichTextBox As TextEditorControlWrap)
    ' 検索オプション設定処理
    Flag = RichTextBoxFinds.None
    If chkWhole.CheckState = CheckState.Checked Then  ' 単語単位で探す
      Flag = RichTextBoxFinds.WholeWord
    End If
    If chkMatch.CheckState = CheckState.Checked Then  ' 大文字と小文字を区別する
      ' Or keeps WholeWord if it was set on the line above, so both boxes checked gives WholeWord
      ' Or MatchCase.
      Flag = Flag Or RichTextBoxFinds.MatchCase
    End If

    ' 対象文字列設定
    Dim strTarget As String = txtSearchString.Text
    ' 検索文字列設定
    Dim strDoc As String = oRichTextBox.Text

    '検索文字列長セット
    Dim iTotal As Integer = Len(strDoc) * 2
    ' 指定位置から検索
    FindPosition = oRichTextBox.Find(strTarget, FindPosition + 1, iTotal, Flag)

    ' 検索目的の文字が見つかればその位置を選択する
    If FindPosition = -1 Then
      MsgBox("""" & strTarget & """が見つかりません。")
    Else
      oRichTextBox.SelectionStart = FindPosition
      oRichTextBox.SelectionLength = Len(strTarget)
    End If
  End Sub

  Private Sub cmdNextSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNextSearch.Click
    Call PrcSearchNext(moTextBox)
  End Sub

  Private Sub frmSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' 変数初期化処理
    FindPosition = -1
    ' テキストボックスで選択されている部分を検索文字列に設定
    txtSearchString.Text = moTextBox.SelectedText
    ' 検索文字列が空なら
    If txtSearchString.Text = String.Empty Then
      ' [次を検索]ボタンを使用不可に設定
      cmdNextSearch.Enabled = False
    End If
  End Sub

  Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
    ' Hiding rather than closing keeps the instance, and its FindPosition, for later use.
    Me.Hide()
  End Sub

  Private Sub txtSearchString_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSearchString.KeyPress
    ' Enterキーが押されていれば
    If e.KeyChar = Chr(Keys.Return) Then
      ' キーを無効にする
      e.Handled = True
      ' 検索処理を実行
      Call PrcSearchNext(moTextBox)
    End If
  End Sub

  Private Sub txtSearchString_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearchString.TextChanged
    ' テキストを変更後、テキストが空でないなら
    If txtSearchString.Text <> String.Empty Then
      ' [次を検索]ボタンを使用可能に変更する
      cmdNextSearch.Enabled = True
    Else
      ' 空なら使用不可に戻す
      cmdNextSearch.Enabled = False
    End If
  End Sub

  '-----------------------------------------------------------------------------

End Class
