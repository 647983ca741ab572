Imports System.Reflection
Imports System.Windows.Forms
Imports VB.netProjectAnalyzer
Imports Xunit

Public Class SearchTests

    Private Shared Function Part(Of T As Control)(search As Search, name As String) As T
        Return CType(search.Controls(name), T)
    End Function

    ''' <summary>Opens a dialog on the text, with searchText typed into its field.</summary>
    Private Shared Function Shown(wrap As TextEditorControlWrap, searchText As String) As Search
        Dim search As New Search(wrap)
        search.Show()
        Part(Of TextBox)(search, "txtSearchString").Text = searchText
        Return search
    End Function

    Private Shared Sub ClickNext(search As Search)
        Part(Of Button)(search, "cmdNextSearch").PerformClick()
    End Sub

    <Fact>
    Public Sub NextAndEnter_SelectEachHitInTurn()
        ' "cat" occurs at offsets 0 and 8, so the first click must select 0 and Enter the next hit
        ' at 8.
        Dim wrap As TextEditorControlWrap = TextEditorControlWrapTests.NewWrap("cat dog cat")
        Using search As Search = Shown(wrap, "cat")
            ClickNext(search)
            Assert.Equal(0, wrap.SelectionStart)
            Assert.Equal("cat", wrap.SelectedText)
            Dim enter As New KeyPressEventArgs(ChrW(Keys.Return))
            ' OnKeyPress is protected, so reflection raises the key press on the field; Handled
            ' shows the dialog took Enter as a search step.
            GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Part(Of TextBox)(search, "txtSearchString"), {enter})
            Assert.True(enter.Handled)
            Assert.Equal(8, wrap.SelectionStart)
            Assert.Equal(3, wrap.SelectionLength)
        End Using
    End Sub

    <Fact>
    Public Sub Options_SetWholeWordAndMatchCase()
        Dim wrap As TextEditorControlWrap = TextEditorControlWrapTests.NewWrap("Cats cats Cat cat")
        Using search As Search = Shown(wrap, "cat")
            Dim whole As CheckBox = Part(Of CheckBox)(search, "chkWhole")
            Dim match As CheckBox = Part(Of CheckBox)(search, "chkMatch")
            ' Each row is whole word, match case and the expected start in "Cats cats Cat cat" (0,
            ' 5, 10, 14): no option hits "Cat" inside "Cats" at 0, whole word alone takes "Cat" at
            ' 10, match case alone takes "cat" inside "cats" at 5, and both take 14.
            For Each expected As Integer() In {({0, 0, 0}), ({1, 0, 10}), ({0, 1, 5}), ({1, 1, 14})}
                whole.Checked = expected(0) = 1
                match.Checked = expected(1) = 1
                ' Putting the position back to -1 makes every row search from the top rather than
                ' after the previous row's hit.
                search.FindPosition = -1
                ClickNext(search)
                Assert.Equal(expected(2), wrap.SelectionStart)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Miss_ShowsNotFoundAndStartsAgainFromTheTop()
        Dim wrap As TextEditorControlWrap = TextEditorControlWrapTests.NewWrap("a cat")
        Using search As Search = Shown(wrap, "cat")
            ClickNext(search)
            Dim message As String = Nothing
            ' The miss opens a modal message box and ClickNext does not return until it closes, so
            ' a forms timer, which ticks on the box's own message loop, reads its text and closes
            ' it.
            Dim closer As New Timer With {.Interval = 50}
            AddHandler closer.Tick,
                Sub()
                    Dim box As Form = Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(f) f.Modal)
                    If box Is Nothing Then Return
                    closer.Stop()
                    ' Mono's message box keeps its text in this field.
                    message = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                    box.Close()
                End Sub
            closer.Start()
            ClickNext(search)
            Assert.Equal("""cat""が見つかりません。", message)
            ' After a miss the position is back at -1, so the next click starts from the top and
            ' finds "cat" at 2 again.
            Assert.Equal(-1, search.FindPosition)
            ClickNext(search)
            Assert.Equal(2, wrap.SelectionStart)
        End Using
    End Sub

    <Fact>
    Public Sub FirstShowing_TakesTheSelectionAndDisablesNextWhileEmpty()
        ' No selection here, so the field opens empty and Next stays disabled until something is
        ' typed.
        Dim wrap As TextEditorControlWrap = TextEditorControlWrapTests.NewWrap("cat dog")
        Using search As New Search(wrap)
            search.Show()
            Assert.False(Part(Of Button)(search, "cmdNextSearch").Enabled)
            Part(Of TextBox)(search, "txtSearchString").Text = "d"
            Assert.True(Part(Of Button)(search, "cmdNextSearch").Enabled)
        End Using
        ' Selecting offsets 4 to 7 picks "dog", which a new dialog takes as its search text.
        wrap.SelectionStart = 4
        wrap.SelectionLength = 3
        Using search As New Search(wrap)
            search.Show()
            Assert.Equal("dog", Part(Of TextBox)(search, "txtSearchString").Text)
            Assert.True(Part(Of Button)(search, "cmdNextSearch").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Cancel_HidesAndKeepsTheStateForTheNextShowing()
        Dim wrap As TextEditorControlWrap = TextEditorControlWrapTests.NewWrap("cat dog cat")
        Using search As Search = Shown(wrap, "cat")
            ClickNext(search)
            ' Cancel only hides the dialog, so the field and the position after the hit at 0
            ' survive and the next click goes on to 8.
            Part(Of Button)(search, "cmdCancel").PerformClick()
            Assert.False(search.Visible)
            search.Show()
            Assert.Equal("cat", Part(Of TextBox)(search, "txtSearchString").Text)
            ClickNext(search)
            Assert.Equal(8, wrap.SelectionStart)
        End Using
    End Sub
End Class
