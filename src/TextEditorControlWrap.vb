' Wraps an ICSharpCode TextEditorControl behind a RichTextBox-like surface of selection offsets,
' clipboard commands, RichTextBoxFinds-based search and file load/save, passing most members
' straight to the wrapped control or its active text area. Syntax highlighting follows TextMode,
' which registers a file-based syntax mode provider over the current directory and looks up a
' highlighter by name. Setting TextColor writes the chosen colors into the "<mode>-Mode.xshd" file
' of each mode in EnableTextMode and then assigns the highlighter again, so those files are
' rewritten on disk. _textMode and definedTextColor are the shared state, and TextColor only
' pushes colors when _textMode is neither "NORMAL" nor empty, so TextMode must be set before
' TextColor for the colors to show.
Option Strict On
Imports ICSharpCode.TextEditor
Imports ICSharpCode.TextEditor.Document
Imports ICSharpCode.TextEditor.Util
Imports System.Xml
Imports System.IO
Imports System.ComponentModel
Imports System.Text.RegularExpressions


Public Class TextEditorControlWrap

    ''' <summary>
    ''' Current highlighting mode name, read by TextColor's setter to decide whether to rewrite and
    ''' reapply highlighting, and reapplied by LoadFile.
    ''' </summary>
    Private _textMode As String = "NORMAL"

    Private _TextEditorControl As TextEditorControl

    ''' <summary>
    ''' Modes whose xshd files are rewritten each time TextColor is set; SubSetColorToXML only
    ''' changes colors when the mode is "VBNET", so any other entry would have its file loaded and
    ''' saved back unchanged.
    ''' </summary>
    Public EnableTextMode As String() = {"VBNET"}
    

    Public Sub New(ByVal oTextEditorControl As TextEditorControl)

        _TextEditorControl = oTextEditorControl
    End Sub

    Public ReadOnly Property ActiveTextAreaControl() As TextAreaControl
        Get
            Return _TextEditorControl.ActiveTextAreaControl
        End Get
    End Property

    '編集状態チェック
    Public ReadOnly Property Modified() As Boolean
        Get
            ' Reports an edit whenever the undo stack holds anything, so it tracks undoable
            ' changes rather than comparing against the last saved file.
            If _TextEditorControl.ActiveTextAreaControl.Document.UndoStack.CanUndo Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Named colors map to their name, e.g. "Red"; for other colors Color.Name is the ARGB value in
    ''' hex, so FromArgb(255, 18, 52, 86) becomes "#ff123456".
    ''' </summary>
    Private Function GetXMLColor(ByVal color As System.Drawing.Color) As String
        If color.IsNamedColor Then
            Return (color.Name)
        Else
            Return ("#" + color.Name)
        End If
    End Function

    ''' <summary>
    ''' Loads "&lt;mode&gt;-Mode.xshd", overwrites color attributes from definedTextColor and saves
    ''' it over the same file; a missing or malformed file raises an exception from Load that
    ''' propagates to the TextColor setter.
    ''' </summary>
    Private Sub SubSetColorToXML(ByVal mode As String)
        Dim doc As XmlDocument = New XmlDocument()
        ' Clearing the resolver stops Load from fetching external resources such as a referenced
        ' DTD.
        doc.XmlResolver = Nothing
        Dim dllDir As String
        ' A relative path, so the file is looked up in the process's current working directory
        ' rather than beside the assembly.
        dllDir = ".\"


        'xshdファイルのロード
        doc.Load(dllDir + mode + "-Mode.xshd")

        Dim root As XmlElement = doc.DocumentElement

        ' 数
        Dim digitsList As XmlNodeList = root.GetElementsByTagName("Digits")
        If (0 < digitsList.Count) Then
            ' Only the first Digits element is recolored; it must carry a color attribute, since
            ' otherwise GetNamedItem yields Nothing and InnerText cannot be set.
            digitsList.Item(0).Attributes.GetNamedItem("color").InnerText = GetXMLColor(definedTextColor.numberColor)
        End If

        ' スパンマーカー
        Dim spanList As XmlNodeList = root.GetElementsByTagName("Span")
        If (0 < spanList.Count) Then
            For i As Integer = 0 To spanList.Count - 1
                If (mode = "VBNET") Then
                    ' Spans are identified by the value of their first attribute, so the span's
                    ' name attribute has to come first in the element for the cases below to
                    ' match.
                    Select Case spanList.Item(i).Attributes(0).Value
                        Case "STRING"
                            spanList.Item(i).Attributes.GetNamedItem("color").InnerText = GetXMLColor(definedTextColor.literalColor)
                        Case "DATELITERAL"
                            ' Date literals and preprocessor directives share the reserved-word
                            ' color, strings take literalColor and line comments commentColor; any
                            ' other span keeps the color already in the file.
                            spanList.Item(i).Attributes.GetNamedItem("color").InnerText = GetXMLColor(definedTextColor.reserveColor)
                        Case "PREPROCESSORDIRECTIVE"
                            spanList.Item(i).Attributes.GetNamedItem("color").InnerText = GetXMLColor(definedTextColor.reserveColor)
                        Case "LINECOMMENT"
                            spanList.Item(i).Attributes.GetNamedItem("color").InnerText = GetXMLColor(definedTextColor.commentColor)
                        Case Else
                    End Select

                End If

            Next
        End If


        Dim KeyWordsList As XmlNodeList = root.GetElementsByTagName("KeyWords")


        If (0 < KeyWordsList.Count) Then
            '予約語色設定
            For i As Integer = 0 To KeyWordsList.Count - 1

                If (mode = "VBNET") Then
                    ' As with spans, the group is recognised by its first attribute; every group
                    ' listed here gets reserveColor, and unlisted groups keep their file color.
                    Select Case KeyWordsList.Item(i).Attributes(0).Value
                        Case "DataTypes"
                            KeyWordsList.Item(i).Attributes.GetNamedItem("color").InnerText = GetXMLColor(definedTextColor.reserveColor)
                        Case "Operators"
                            KeyWordsList.Item(i).Attributes.GetNamedItem("color").InnerText = GetXMLColor(definedTextColor.reserveColor)
                        Case "Constants"
                            KeyWordsList.Item(i).Attributes.GetNamedItem("color").InnerText = GetXMLColor(definedTextColor.reserveColor)
                        Case "CommonKeywords"
                            KeyWordsList.Item(i).Attributes.GetNamedItem("color").InnerText = GetXMLColor(definedTextColor.reserveColor)
                        Case "FunctionKeywords"
                            KeyWordsList.Item(i).Attributes.GetNamedItem("color").InnerText = GetXMLColor(definedTextColor.reserveColor)
                        Case "ParamModifiers"
                            KeyWordsList.Item(i).Attributes.GetNamedItem("color").InnerText = GetXMLColor(definedTextColor.reserveColor)
                        Case "AccessModifiers"
                            KeyWordsList.Item(i).Attributes.GetNamedItem("color").InnerText = GetXMLColor(definedTextColor.reserveColor)
                        Case "OtherModifiers"
                            KeyWordsList.Item(i).Attributes.GetNamedItem("color").InnerText = GetXMLColor(definedTextColor.reserveColor)
                        Case "Statements"
                            KeyWordsList.Item(i).Attributes.GetNamedItem("color").InnerText = GetXMLColor(definedTextColor.reserveColor)
                        Case "GlobalConstructs"
                            KeyWordsList.Item(i).Attributes.GetNamedItem("color").InnerText = GetXMLColor(definedTextColor.reserveColor)
                        Case "TypeLevelConstructs"
                            KeyWordsList.Item(i).Attributes.GetNamedItem("color").InnerText = GetXMLColor(definedTextColor.reserveColor)
                        Case "Constructs"
                            KeyWordsList.Item(i).Attributes.GetNamedItem("color").InnerText = GetXMLColor(definedTextColor.reserveColor)
                        Case "ContextKeywords"
                            KeyWordsList.Item(i).Attributes.GetNamedItem("color").InnerText = GetXMLColor(definedTextColor.reserveColor)
                        Case "PreProcessor"
                            KeyWordsList.Item(i).Attributes.GetNamedItem("color").InnerText = GetXMLColor(definedTextColor.reserveColor)

                    End Select
                End If
            Next
        End If





        ' Overwrites the source file, which is what the FileSyntaxModeProvider registered
        ' afterwards in TextColor reads from.
        doc.Save(dllDir + mode + "-Mode.xshd")

    End Sub

    ''' <summary>
    ''' Holds the colors last assigned through TextColor; SubSetColorToXML reads it when rewriting
    ''' the xshd files.
    ''' </summary>
    Private definedTextColor As TXTCOLOR
    ''' <summary>
    ''' Six color slots for the categories of text the wrapper can color.
    ''' </summary>
    Public Structure TXTCOLOR
        Public basicColor As System.Drawing.Color
        Public reserveColor As System.Drawing.Color
        Public commentColor As System.Drawing.Color
        Public symbolColor As System.Drawing.Color
        Public literalColor As System.Drawing.Color
        Public numberColor As System.Drawing.Color
    End Structure

    Public Property TextColor() As TXTCOLOR
        Get
            Return (definedTextColor)
        End Get
        Set(ByVal value As TXTCOLOR)
            definedTextColor.basicColor = value.basicColor
            definedTextColor.commentColor = value.commentColor
            definedTextColor.literalColor = value.literalColor
            definedTextColor.numberColor = value.numberColor
            definedTextColor.reserveColor = value.reserveColor
            definedTextColor.symbolColor = value.symbolColor

            ' In "NORMAL" or empty mode the colors are only stored; they reach the xshd files only
            ' on a later TextColor set made while another mode is active.
            If ((_textMode <> "NORMAL") And (_textMode <> "")) Then

                For i As Integer = 0 To (EnableTextMode.Length - 1)


                    ' Every mode in EnableTextMode is rewritten, not just the one currently shown.
                    SubSetColorToXML(EnableTextMode(i))
                Next


                Dim dllDir As String
                dllDir = ".\"

                '構文設定ファイルを変更する

                HighlightingManager.Manager.AddSyntaxModeFileProvider(New FileSyntaxModeProvider(dllDir))
                ' Registers a provider over the same directory and looks up the highlighter for
                ' the current mode again, so the editor is assigned highlighting after the files
                ' were saved.
                _TextEditorControl.Document.HighlightingStrategy = HighlightingManager.Manager.FindHighlighter(_textMode)
            End If
        End Set
    End Property

    Public Property SelectionStart() As Integer

        '選択されていた場合は取得位置を返す
        '選択されていなければキャレットの文書内オフセットを返す

        Get
            ' Only the first selection counts; with several selections the others are ignored.
            If _TextEditorControl.ActiveTextAreaControl.SelectionManager.SelectionCollection.Count > 0 Then
                Return (_TextEditorControl.ActiveTextAreaControl.SelectionManager.SelectionCollection.Item(0).Offset)
            Else
                Return (_TextEditorControl.ActiveTextAreaControl.Caret.Offset)

            End If

        End Get

        Set(ByVal value As Integer)
            ' Start and end are the same location, so this leaves an empty selection and puts the
            ' caret at that offset.
            Dim location As TextLocation = _TextEditorControl.Document.OffsetToPosition(value)
            _TextEditorControl.ActiveTextAreaControl.SelectionManager.SetSelection(location, location)
            Me._TextEditorControl.ActiveTextAreaControl.Caret.Position = location

        End Set
    End Property

    Public Property SelectionLength() As Integer

        Get
            ' Length of the first selection, or 0 when nothing is selected.
            If Me._TextEditorControl.ActiveTextAreaControl.SelectionManager.SelectionCollection.Count > 0 Then
                Return (_TextEditorControl.ActiveTextAreaControl.SelectionManager.SelectionCollection.Item(0).Length)
            End If
            Return (0)
        End Get

        Set(ByVal value As Integer)
            Dim offset As Integer
            ' The new length is measured from the start of the existing first selection, so a
            ' selection must already exist; e.g. a selection starting at offset 10 with value 5
            ' becomes offsets 10 to 15.
            offset = Me._TextEditorControl.ActiveTextAreaControl.SelectionManager.SelectionCollection.Item(0).Offset
            Dim startLocation As TextLocation = _TextEditorControl.Document.OffsetToPosition(offset)
            Dim endLocation As TextLocation = _TextEditorControl.Document.OffsetToPosition(offset + value)
            _TextEditorControl.ActiveTextAreaControl.SelectionManager.SetSelection(startLocation, endLocation)
        End Set
    End Property

    Public Property Font() As Font
        Get

            Return (_TextEditorControl.Font)
        End Get
        Set(ByVal value As Font)
            _TextEditorControl.Font = value
        End Set
    End Property


    '可視性
    Public Property Visible() As Boolean
        Get
            Return (_TextEditorControl.Visible)
        End Get
        Set(ByVal value As Boolean)
            _TextEditorControl.Visible = value

        End Set
    End Property

    '読み取り専用
    Public Property TextReadOnly() As Boolean
        Get
            Return (_TextEditorControl.Document.ReadOnly)
        End Get
        Set(ByVal value As Boolean)
            _TextEditorControl.Document.ReadOnly = value
        End Set

    End Property

    ' 領域削除
    Public Sub Clear()
        ' Clears the text and repaints the control at once.
        _TextEditorControl.Text = ""
        _TextEditorControl.Refresh()


    End Sub

    Public Sub Undo()
        _TextEditorControl.Undo()

    End Sub

    Public Sub Redo()
        _TextEditorControl.Redo()
    End Sub

    Public ReadOnly Property CanUndo() As Boolean
        Get
            Return (_TextEditorControl.Document.UndoStack.CanUndo)
        End Get
    End Property
    Public ReadOnly Property CanRedo() As Boolean
        Get
            Return (_TextEditorControl.Document.UndoStack.CanRedo)
        End Get
    End Property
    Public ReadOnly Property CanCopy() As Boolean
        Get
            ' Copy is possible only when the first selection exists and is non-empty.
            If _TextEditorControl.ActiveTextAreaControl.SelectionManager.SelectionCollection.Count > 0 Then
                If _TextEditorControl.ActiveTextAreaControl.SelectionManager.SelectionCollection.Item(0).Length > 0 Then
                    Return True
                End If
                Return False
            End If
            Return False

        End Get
    End Property

    Public ReadOnly Property CanPaste() As Boolean

        Get
            Return (True)
        End Get
    End Property

    Public Sub Copy()
        ' Copies the first selection only; clipboard errors are shown in a message box instead of
        ' propagating to the caller.
        If _TextEditorControl.ActiveTextAreaControl.SelectionManager.SelectionCollection.Count > 0 Then
            Try

                Clipboard.SetText(_TextEditorControl.ActiveTextAreaControl.SelectionManager.SelectionCollection.Item(0).SelectedText)
            Catch ex As Exception
                MsgBox("クリップボードへのコピーに失敗しました。", MsgBoxStyle.Critical)
            End Try

        End If
    End Sub


    Public Sub Paste()
        ' Inserts at the caret through the text area; Clipboard.GetText returns an empty string
        ' when the clipboard holds no text, so nothing is inserted then.
        _TextEditorControl.ActiveTextAreaControl.TextArea.InsertString(Clipboard.GetText())
    End Sub

    ''' <summary>
    ''' Moves the caret to the start of the first selection before removing it so the caret ends
    ''' where the text was; BeginUpdate and EndUpdate batch the repaint. Callers must ensure a
    ''' selection exists.
    ''' </summary>
    Private Sub DeleteSelection(ByVal TextArea As ICSharpCode.TextEditor.TextArea)

        TextArea.BeginUpdate()
        TextArea.Caret.Position = TextArea.SelectionManager.SelectionCollection(0).StartPosition
        TextArea.SelectionManager.RemoveSelectedText()
        TextArea.ScrollToCaret()
        TextArea.EndUpdate()

    End Sub

    '切り取り
    Public Sub Cut()

        Dim TextArea As ICSharpCode.TextEditor.TextArea = _TextEditorControl.ActiveTextAreaControl.TextArea

        ' Cut proceeds only for an existing, editable selection, and copies before deleting so the
        ' text is not lost.
        If Not TextArea.SelectionManager.SelectionIsReadonly AndAlso TextArea.SelectionManager.SelectionCollection.Count <> 0 Then
            Copy()
            DeleteSelection(TextArea)
        End If
    End Sub


    '削除
    Public Sub Delete()

        Dim TextArea As ICSharpCode.TextEditor.TextArea = _TextEditorControl.ActiveTextAreaControl.TextArea

        ' Mirrors the Delete key: a selection is removed whole, otherwise the character after the
        ' caret, provided the control is editable and the caret is not at the end of the document.
        If TextArea.SelectionManager.HasSomethingSelected Then
            DeleteSelection(TextArea)
        ElseIf Not _TextEditorControl.IsReadOnly AndAlso TextArea.Caret.Offset < TextArea.Document.TextLength Then
            TextArea.BeginUpdate()
            Dim lineNumber As Integer = TextArea.Document.GetLineNumberForOffset(TextArea.Caret.Offset)
            Dim lineSegment As ICSharpCode.TextEditor.Document.LineSegment = TextArea.Document.GetLineSegment(lineNumber)

            ' Caret at the end of a line: the line delimiter is removed by deleting from the caret
            ' to the next line's start, e.g. two characters for CR LF; on the last line nothing
            ' happens.
            If lineSegment.Offset + lineSegment.Length = TextArea.Caret.Offset Then
                If lineNumber + 1 < TextArea.Document.TotalNumberOfLines Then
                    Dim nextLine As ICSharpCode.TextEditor.Document.LineSegment = TextArea.Document.GetLineSegment(lineNumber + 1)
                    TextArea.Document.Remove(TextArea.Caret.Offset, nextLine.Offset - TextArea.Caret.Offset)
                    ' Lines below shift up after the join, so the repaint is requested from column
                    ' 0 of this line to the end.
                    TextArea.Document.RequestUpdate(New ICSharpCode.TextEditor.TextAreaUpdate(ICSharpCode.TextEditor.TextAreaUpdateType.PositionToEnd, New ICSharpCode.TextEditor.TextLocation(0, lineNumber)))
                End If
            Else
                ' Inside a line exactly one character after the caret is removed.
                TextArea.Document.Remove(TextArea.Caret.Offset, 1)
            End If

            ' Refreshes bracket matching because the character next to the caret may have changed.
            TextArea.UpdateMatchingBracket()
            TextArea.EndUpdate()
        End If
    End Sub

    '全選択
    Public Sub SelectAll()
        ' Selects from offset 0 to the full text length, covering every line.
        Dim startLocation As TextLocation = _TextEditorControl.ActiveTextAreaControl.Document.OffsetToPosition(0)
        Dim endLocation As TextLocation = _TextEditorControl.ActiveTextAreaControl.Document.OffsetToPosition(_TextEditorControl.Text.Length)
        _TextEditorControl.ActiveTextAreaControl.SelectionManager.SetSelection(startLocation, endLocation)
    End Sub

    'ファイル保存
    Public Sub SaveFile(ByVal fileName As String, ByVal type As Integer)

        ' Writes the whole text as UTF-8, replacing the file (append is False) rather than adding
        ' to it.
        Dim enc As System.Text.Encoding = System.Text.Encoding.UTF8
        Dim writer As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(fileName, False, enc)

        writer.Write(_TextEditorControl.Text)

        writer.Close()
    End Sub

    Public Sub LoadFile(ByVal fileName As String, ByVal type As Integer)
        ' Reapplies the current TextMode after loading so the mode chosen through this wrapper
        ' replaces any highlighting the control set while loading the file.
        _TextEditorControl.LoadFile(fileName)
        Me.TextMode = _textMode
    End Sub

    'ルーラ表示非表示
    Public Property RulerEnabled() As Boolean
        Get

            Return _TextEditorControl.ShowHRuler

        End Get
        Set(ByVal value As Boolean)

            _TextEditorControl.ShowHRuler = value

        End Set

    End Property


    '行番号表示
    Public Property LineNoEnabled() As Boolean

        Get
            Return _TextEditorControl.ShowLineNumbers
        End Get
        Set(ByVal value As Boolean)
            _TextEditorControl.ShowLineNumbers = value
        End Set

    End Property

    Public Property ForeColor() As Color
        Get
            Return _TextEditorControl.ActiveTextAreaControl.TextArea.ForeColor
        End Get
        Set(ByVal value As Color)
            _TextEditorControl.ActiveTextAreaControl.TextArea.ForeColor = value
        End Set
    End Property
    Public Property BackColor() As Color
        Get
            Return _TextEditorControl.ActiveTextAreaControl.TextArea.BackColor
        End Get
        Set(ByVal value As Color)
            '背景色を変える場合

            Dim hlc As ICSharpCode.TextEditor.Document.HighlightColor = New ICSharpCode.TextEditor.Document.HighlightColor(Color.White, value, False, False)
            ' Replaces the "Default" color of the current highlighting strategy with white text on
            ' the given background; the strategy must be a DefaultHighlightingStrategy or the cast
            ' throws.
            CType(_TextEditorControl.Document.HighlightingStrategy, DefaultHighlightingStrategy).SetColorFor("Default", hlc)

        End Set
    End Property

    '上位座標（Y)
    Public Property Top() As Integer
        Get

            Return _TextEditorControl.Top
        End Get
        Set(ByVal value As Integer)
            _TextEditorControl.Top = value
        End Set

    End Property

    '右端で折り返し
    Public Property WordWrap() As Boolean

        Get
            Return (False)
        End Get

        Set(ByVal value As Boolean)

            'サポートしていない

        End Set
    End Property

    '選択されているテキスト
    Public Property SelectedText() As String
        Get

            Return _TextEditorControl.ActiveTextAreaControl.SelectionManager.SelectedText

        End Get

        Set(ByVal value As String)


            _TextEditorControl.ActiveTextAreaControl.TextArea.BeginUpdate()
            _TextEditorControl.Document.UndoStack.StartUndoGroup()
            _TextEditorControl.ActiveTextAreaControl.TextArea.SelectionManager.RemoveSelectedText()
            _TextEditorControl.ActiveTextAreaControl.TextArea.InsertString(value)
            _TextEditorControl.Document.UndoStack.EndUndoGroup()
            _TextEditorControl.ActiveTextAreaControl.TextArea.EndUpdate()
        End Set


    End Property

    ''' <summary>
    ''' Scans offset by offset from pos up to endPos and returns the first offset where keyword
    ''' matches, or -1. mode is a RichTextBoxFinds bit set; MatchCase and WholeWord are honored. For
    ''' "cat" with WholeWord in "a cat." the hit at 2 is returned, since ' ' and '.' surround it,
    ''' while in "scat" the hit at 1 is rejected because 's' precedes it.
    ''' </summary>
    Public Function Find(ByVal keyword As String, ByVal pos As Integer, ByVal endPos As Integer, ByVal mode As Integer) As Integer
        Dim index As Integer = pos
        Dim matchCase As Boolean
        Dim wholeWord As Boolean = False

        If (mode And RichTextBoxFinds.MatchCase) = RichTextBoxFinds.MatchCase Then
            matchCase = True
        Else
            matchCase = False
        End If
        If (mode And RichTextBoxFinds.WholeWord) = RichTextBoxFinds.WholeWord Then
            wholeWord = True
        End If


        ' The offset pos is always tested once, because the endPos check only runs after the
        ' increment.
        While True
            ' 検索範囲終了位置より大きくなれば抜ける

            If (TextUtility.RegionMatches(_TextEditorControl.ActiveTextAreaControl.Document, matchCase, index, keyword.Length, keyword)) Then
                Dim sword As String = ""
                Dim eword As String = ""
                Dim sFlag As Boolean = False
                Dim eFlag As Boolean = False
                If wholeWord Then
                    If index > 0 Then
                        ' A whole word needs a character before the hit that is not an ASCII
                        ' letter or digit; at offset 0 there is none, which counts as a boundary.
                        sword = Me._TextEditorControl.Text.Substring(index - 1, 1)
                    Else
                        sword = ""
                    End If


                    If sword <> "" Then

                        If Not Regex.IsMatch(sword, "[0-9a-zA-Z]") Then
                            sFlag = True
                        End If
                    Else
                        sFlag = True
                    End If


                    If Not Regex.IsMatch(sword, "[0-9a-zA-Z]") Then
                        ' A hit reaching the end of the document has no following character, which
                        ' counts as a boundary.
                        If index + keyword.Length < Me._TextEditorControl.ActiveTextAreaControl.Document.TextLength Then
                            eword = Me._TextEditorControl.Text.Substring(index + keyword.Length, 1)
                        Else
                            eFlag = True
                        End If

                        If Not Regex.IsMatch(eword, "[0-9a-zA-Z]") Then
                            eFlag = True
                        End If

                    End If
                    If sFlag = True And eFlag = True Then
                        Return index

                    End If
                Else

                    Return index

                End If

            End If

            index = index + 1

            ' endPos is inclusive: offset endPos is still tested, and the loop stops once index
            ' passes it.
            If (index > endPos) Then Exit While

        End While
        Return -1

    End Function
    Public Function Focus() As Boolean
        Return (Me._TextEditorControl.Focus())

    End Function


    Public Property HideSelection() As Boolean
        Get
            Return Nothing
        End Get
        Set(ByVal value As Boolean)
            ' not support
        End Set
    End Property

    Public Property Text() As String
        Get
            Return Me._TextEditorControl.Text

        End Get
        Set(ByVal value As String)
            Me._TextEditorControl.Text = value
        End Set
    End Property

    Public Property Left() As Integer
        Get
            Return Me._TextEditorControl.Left
        End Get
        Set(ByVal value As Integer)
            Me._TextEditorControl.Left = value
        End Set
    End Property


    Public Property Width() As Integer
        Get
            Return Me._TextEditorControl.Width
        End Get
        Set(ByVal value As Integer)
            Me._TextEditorControl.Width = value
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return Me._TextEditorControl.Height
        End Get
        Set(ByVal value As Integer)
            Me._TextEditorControl.Height = value
        End Set
    End Property

    ''' <summary>
    ''' Default indexed property, so wrap(offset) gives the zero-based line number containing that
    ''' character offset.
    ''' </summary>
    Default Public ReadOnly Property GetLineFromCharIndex(ByVal index As Integer) As Integer
        Get
            Return (Me._TextEditorControl.ActiveTextAreaControl.Document.GetLineNumberForOffset(index))
        End Get
    End Property


    Public ReadOnly Property GetCurrentRow() As Integer
        Get
            ' Zero-based line and column of the caret, taken from the active text area.
            Return (Me._TextEditorControl.ActiveTextAreaControl.Caret.Line)
        End Get
    End Property

    Public ReadOnly Property GetCurrentCol() As Integer
        Get
            Return (Me._TextEditorControl.ActiveTextAreaControl.Caret.Column)
        End Get
    End Property

    ''' <summary>
    ''' "NORMAL" maps to the highlighter looked up by an empty name; any other value is looked up by
    ''' that name. A provider over the current directory is registered on every set, and the value
    ''' is stored so TextColor and LoadFile can use it.
    ''' </summary>
    Public Property TextMode() As String
        Set(ByVal value As String)
            Dim dllDir As String
            dllDir = ".\"

            If value = "NORMAL" Then

                '構文設定ファイルを変更する
                HighlightingManager.Manager.AddSyntaxModeFileProvider(New FileSyntaxModeProvider(dllDir)) ' Attach to the text editor.
                _TextEditorControl.Document.HighlightingStrategy = HighlightingManager.Manager.FindHighlighter("")
            Else
                '構文設定ファイルを変更する
                HighlightingManager.Manager.AddSyntaxModeFileProvider(New FileSyntaxModeProvider(dllDir)) ' Attach to the text editor.

                Me._TextEditorControl.Document.HighlightingStrategy = HighlightingManager.Manager.FindHighlighter(value)
            End If

            _textMode = value

        End Set

        Get
            Return _textMode
        End Get
    End Property

    Public Sub Dispose()
        ' Disposes the wrapped control itself, after which none of this wrapper's members can be
        ' used.
        _TextEditorControl.Dispose()
    End Sub

    Public Sub KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)

    End Sub

    Public Sub MouseUp(ByVal sender As Object, ByVal e As KeyEventArgs)

    End Sub

    Public Sub JumpTo(ByVal lineNumber As Integer)
        ' Passes the line number straight to the active text area, which moves the caret there and
        ' scrolls it into view.
        Me._TextEditorControl.ActiveTextAreaControl.JumpTo(lineNumber)
    End Sub

End Class
