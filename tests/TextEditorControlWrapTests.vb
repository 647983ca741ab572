Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports ICSharpCode.TextEditor
Imports VB.netProjectAnalyzer
Imports Xunit

' The controls and the working directory are shared state: one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class TextEditorControlWrapTests

    Friend Shared Function NewWrap(text As String) As TextEditorControlWrap
        ' Each test gets a fresh control that is never put on a form or shown.
        Dim wrap As New TextEditorControlWrap(New TextEditorControl())
        wrap.Text = text
        Return wrap
    End Function

    <Fact>
    Public Sub Find_GivesTheFirstStartFromPos()
        ' "Two" starts at 4 and "two" at 8; without options case is ignored, so a search from 0
        ' gives 4, from 5 gives 8, and from 9 nothing starts.
        Dim wrap As TextEditorControlWrap = NewWrap("one Two two")
        Assert.Equal(4, wrap.Find("two", 0, 11, 0))
        Assert.Equal(8, wrap.Find("two", 5, 11, 0))
        Assert.Equal(-1, wrap.Find("two", 9, 11, 0))
    End Sub

    <Fact>
    Public Sub Find_MatchCaseAndEndPosBound()
        Dim wrap As TextEditorControlWrap = NewWrap("one Two two")
        ' Option 4 skips "Two" at 4; with an end of 8 the hit starting at 8 is still found, while
        ' an end of 7 stops before it.
        Assert.Equal(8, wrap.Find("two", 0, 11, 4))
        Assert.Equal(8, wrap.Find("two", 0, 8, 4))
        Assert.Equal(-1, wrap.Find("two", 0, 7, 4))
    End Sub

    <Fact>
    Public Sub Find_WholeWordNeedsBoundariesOrTextEdges()
        ' "ab" stands alone at 0 and 11 but also sits in "xab" at 4 and "abx" at 7; option 2 from
        ' 1 passes over 4 and 7 to 11, while no option stops at 4.
        Dim wrap As TextEditorControlWrap = NewWrap("ab xab abx ab")
        Assert.Equal(0, wrap.Find("ab", 0, 13, 2))
        Assert.Equal(11, wrap.Find("ab", 1, 13, 2))
        Assert.Equal(4, wrap.Find("ab", 1, 13, 0))
    End Sub

    <Fact>
    Public Sub Selection_SelectsAndReplacesAsOneUndoStep()
        Dim wrap As TextEditorControlWrap = NewWrap("hello world")
        ' A start with no length selects nothing, so there is nothing to copy until the length is
        ' set.
        wrap.SelectionStart = 6
        Assert.False(wrap.CanCopy)
        wrap.SelectionLength = 5
        Assert.Equal("world", wrap.SelectedText)
        Assert.True(wrap.CanCopy)
        wrap.SelectedText = "there"
        Assert.Equal("hello there", wrap.Text)
        ' One Undo restores "world", so removing the selection and inserting its replacement form
        ' a single step.
        wrap.Undo()
        Assert.Equal("hello world", wrap.Text)
        wrap.SelectAll()
        Assert.Equal(0, wrap.SelectionStart)
        Assert.Equal("hello world", wrap.SelectedText)
        ' With nothing selected it is the caret's offset, here on the second line.
        wrap = NewWrap("ab" & vbCrLf & "cd")
        ' Offset 4 is the "c" after a, b, CR and LF, which Delete removes while the caret stays at
        ' 4.
        wrap.SelectionStart = 4
        wrap.SelectionLength = 1
        wrap.Delete()
        Assert.Equal(4, wrap.SelectionStart)
    End Sub

    <Fact>
    Public Sub CutCopyPaste_GoThroughTheClipboard()
        Dim wrap As TextEditorControlWrap = NewWrap("abc def")
        wrap.SelectionStart = 0
        wrap.SelectionLength = 4
        ' Cutting offsets 0 to 4 takes "abc " and leaves "def"; pasting at 3, its end, appends it
        ' to give "defabc ".
        wrap.Cut()
        Assert.Equal("def", wrap.Text)
        wrap.SelectionStart = 3
        Assert.True(wrap.CanPaste)
        wrap.Paste()
        Assert.Equal("defabc ", wrap.Text)
        wrap.SelectAll()
        wrap.Copy()
        Assert.Equal("defabc ", Clipboard.GetText())
    End Sub

    <Fact>
    Public Sub Delete_TakesTheSelectionElseTheCharacterElseTheLineBreak()
        Dim wrap As TextEditorControlWrap = NewWrap("ab" & vbCrLf & "cd")
        wrap.SelectionStart = 1
        wrap.SelectionLength = 1
        ' The first Delete takes the selected "b"; with nothing selected the next one takes CR and
        ' LF together as one line break, then the "c", and at offset 2, the end of "ad", it
        ' changes nothing.
        wrap.Delete()
        Assert.Equal("a" & vbCrLf & "cd", wrap.Text)
        wrap.Delete()
        Assert.Equal("acd", wrap.Text)
        wrap.Delete()
        Assert.Equal("ad", wrap.Text)
        wrap.SelectionStart = 2
        wrap.Delete()
        Assert.Equal("ad", wrap.Text)
    End Sub

    <Fact>
    Public Sub UndoRedo_FollowTheEditsAndModified()
        Dim wrap As TextEditorControlWrap = NewWrap("abc")
        Assert.False(wrap.Modified)
        wrap.SelectionStart = 3
        ' Modified turns True with the edit and False again once Undo brings back the loaded text,
        ' and the new edit leaves nothing to redo.
        wrap.SelectedText = "d"
        Assert.True(wrap.Modified)
        Assert.False(wrap.CanRedo)
        wrap.Undo()
        Assert.Equal("abc", wrap.Text)
        Assert.False(wrap.Modified)
        Assert.True(wrap.CanRedo)
        wrap.Redo()
        Assert.Equal("abcd", wrap.Text)
        Assert.True(wrap.CanUndo)
    End Sub

    <Fact>
    Public Sub Files_SaveWritesUtf8WithBomAndLoadReadsItBackInTheMode()
        Using folder As New ModeFolder()
            Dim fileName As String = Path.Combine(folder.Folder, "a.vb")
            ' The file starts out longer than the saved text, so its bytes after saving show it
            ' was overwritten rather than written over in part.
            File.WriteAllText(fileName, "a longer text that is overwritten")
            NewWrap("Dim ä").SaveFile(fileName, 0)
            ' The file must begin with the three-byte UTF-8 byte-order mark followed by the first
            ' byte of "Dim".
            Assert.Equal(New Byte() {&HEF, &HBB, &HBF, &H44}, File.ReadAllBytes(fileName).Take(4))
            Dim wrap As TextEditorControlWrap = NewWrap("x")
            wrap.TextMode = "VBNET"
            ' Loading must put a different strategy object on the document, so the mode is applied
            ' again after the text is read.
            Dim before As Object = wrap.ActiveTextAreaControl.Document.HighlightingStrategy
            wrap.LoadFile(fileName, 0)
            Assert.Equal("Dim ä", wrap.Text)
            Assert.False(wrap.Modified)
            Assert.NotSame(before, wrap.ActiveTextAreaControl.Document.HighlightingStrategy)
        End Using
    End Sub

    <Fact>
    Public Sub TextMode_TakesTheModeFileOrNoneForNormal()
        Using New ModeFolder()
            Dim wrap As TextEditorControlWrap = NewWrap("")
            wrap.TextMode = "VBNET"
            ' Sienna is the STRING colour in the shipped mode file, and the NORMAL mode carries no
            ' STRING colour at all.
            Assert.Equal(Color.Sienna, wrap.ActiveTextAreaControl.Document.HighlightingStrategy.GetColorFor("STRING").Color)
            wrap.TextMode = "NORMAL"
            Assert.Null(wrap.ActiveTextAreaControl.Document.HighlightingStrategy.GetColorFor("STRING"))
        End Using
    End Sub

    <Fact>
    Public Sub TextColor_RewritesTheModeFilesOutsideNormalAndAppliesThemAgain()
        Using folder As New ModeFolder()
            Dim fileName As String = Path.Combine(folder.Folder, "VBNET-Mode.xshd")
            Dim shipped As String = File.ReadAllText(fileName)
            Dim wrap As TextEditorControlWrap = NewWrap("")
            Dim colors As New TextEditorControlWrap.TXTCOLOR With {
                .literalColor = Color.FromArgb(30, 144, 255), .commentColor = Color.Red,
                .reserveColor = Color.Purple, .numberColor = Color.Teal}
            ' In the NORMAL mode the new colours are kept by the property, yet the mode file stays
            ' byte for byte as shipped.
            wrap.TextColor = colors
            Assert.Equal(shipped, File.ReadAllText(fileName))
            Assert.Equal(Color.Red, wrap.TextColor.commentColor)

            wrap.TextMode = "VBNET"
            wrap.TextColor = colors
            ' The literal colour 30, 144, 255 with full alpha is written as "#ff1e90ff": ff for
            ' alpha, then 1e, 90 and ff.
            Assert.Contains("""#ff1e90ff""", File.ReadAllText(fileName))
            ' The strategy is taken once here, so the BackColor checks below see it changed in
            ' place rather than replaced.
            Dim strategy = wrap.ActiveTextAreaControl.Document.HighlightingStrategy
            Assert.Equal(Color.FromArgb(30, 144, 255), strategy.GetColorFor("STRING").Color)
            Assert.Equal(Color.Red, strategy.GetColorFor("LINECOMMENT").Color)
            Assert.Equal(Color.Purple, strategy.GetColorFor("PreProcessor").Color)
            Assert.Equal(Color.Teal, strategy.GetColorFor("Digits").Color)

            wrap.BackColor = Color.Navy
            Assert.Equal(Color.Navy, strategy.GetColorFor("Default").BackgroundColor)
            Assert.Equal(Color.White, strategy.GetColorFor("Default").Color)
        End Using
    End Sub

    <Fact>
    Public Sub TextReadOnly_ReadsBackAndKeepsTheText()
        Dim wrap As TextEditorControlWrap = NewWrap("abc")
        wrap.TextReadOnly = True
        Assert.True(wrap.TextReadOnly)
        wrap.SelectAll()
        ' With the document read-only, selecting all and deleting leaves "abc" untouched.
        wrap.Delete()
        Assert.Equal("abc", wrap.Text)
        wrap.TextReadOnly = False
        wrap.Clear()
        Assert.Equal("", wrap.Text)
    End Sub

    <Fact>
    Public Sub Position_JumpToAndLineOfAnOffset()
        Dim wrap As TextEditorControlWrap = NewWrap("a" & vbLf & "bc" & vbCrLf & "d")
        Assert.Equal(1, wrap(3))
        Assert.Equal(2, wrap(6))
        wrap.JumpTo(2)
        Assert.Equal(2, wrap.GetCurrentRow)
        Assert.Equal(0, wrap.GetCurrentCol)
        wrap.SelectionStart = 4
        Assert.Equal(1, wrap.GetCurrentRow)
        Assert.Equal(2, wrap.GetCurrentCol)
    End Sub
End Class
