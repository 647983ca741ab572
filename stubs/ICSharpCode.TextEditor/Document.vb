' Stand-in for ICSharpCode.TextEditor, which no package registry here serves: only the members that
' src/ calls, written from those callers.

Namespace Document

    ''' <summary>The text of one editor, its lines, undo history and highlighting.</summary>
    Public Class TextDocument
        ''' <summary>
        ''' Only LF splits lines here, so a lone CR stays inside its line; the library's line
        ''' manager also ends a line at a lone CR.
        ''' </summary>
        Private _text As String = ""
        Private _lineStarts As List(Of Integer)
        Public Property [ReadOnly] As Boolean
        Public Property HighlightingStrategy As DefaultHighlightingStrategy = HighlightingManager.Manager.FindHighlighter("")
        Public ReadOnly Property UndoStack As UndoStack

        ''' <summary>Raised whenever the text changes.</summary>
        Public Event Changed As EventHandler
        Public Event UpdateRequested As EventHandler

        Public Sub New()
            UndoStack = New UndoStack(Me)
        End Sub

        ''' <summary>The whole text; setting it empties the undo history.</summary>
        Public Property TextContent As String
            Get
                Return _text
            End Get
            Set(value As String)
                UndoStack.ClearAll()
                Replace(0, _text.Length, value)
            End Set
        End Property

        Public ReadOnly Property TextLength As Integer
            Get
                Return _text.Length
            End Get
        End Property

        Public Function GetText(offset As Integer, length As Integer) As String
            Return _text.Substring(offset, length)
        End Function

        Public Sub Insert(offset As Integer, text As String)
            Record(New TextEdit With {.Offset = offset, .Removed = "", .Inserted = text})
        End Sub

        Public Sub Remove(offset As Integer, length As Integer)
            Record(New TextEdit With {.Offset = offset, .Removed = _text.Substring(offset, length), .Inserted = ""})
        End Sub

        ''' <summary>Makes the edit and puts it on the undo stack; a read-only document takes none.</summary>
        Private Sub Record(edit As TextEdit)
            If [ReadOnly] OrElse edit.Removed & edit.Inserted = "" Then Return
            UndoStack.Push(edit)
            Replace(edit.Offset, edit.Removed.Length, edit.Inserted)
        End Sub

        ''' <summary>Changes the text without recording it.</summary>
        Friend Sub Replace(offset As Integer, length As Integer, text As String)
            _text = _text.Remove(offset, length).Insert(offset, text)
            _lineStarts = Nothing
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' The update's kind and position are ignored and a repaint is asked for at once, while the
        ''' library queues the request until CommitUpdate.
        ''' </summary>
        Public Sub RequestUpdate(update As TextAreaUpdate)
            RaiseEvent UpdateRequested(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The offset where each line starts; a line ends after its LF. Kept until the text changes.</summary>
        Private Function LineStarts() As List(Of Integer)
            If _lineStarts IsNot Nothing Then Return _lineStarts
            Dim starts As New List(Of Integer) From {0}
            Dim lf As Integer = _text.IndexOf(ControlChars.Lf)
            While lf >= 0
                starts.Add(lf + 1)
                lf = _text.IndexOf(ControlChars.Lf, lf + 1)
            End While
            _lineStarts = starts
            Return starts
        End Function

        Public ReadOnly Property TotalNumberOfLines As Integer
            Get
                Return LineStarts().Count
            End Get
        End Property

        Public Function GetLineNumberForOffset(offset As Integer) As Integer
            Dim line As Integer = LineStarts().BinarySearch(offset)
            Return If(line >= 0, line, (Not line) - 1)
        End Function

        ''' <summary>The line's offset and its length without the LF or CRLF that ends it.</summary>
        Public Function GetLineSegment(line As Integer) As LineSegment
            Dim starts As List(Of Integer) = LineStarts()
            If line + 1 = starts.Count Then Return New LineSegment(starts(line), _text.Length - starts(line))
            Dim lineEnd As Integer = starts(line + 1) - 1
            If lineEnd > starts(line) AndAlso _text(lineEnd - 1) = ControlChars.Cr Then lineEnd -= 1
            Return New LineSegment(starts(line), lineEnd - starts(line))
        End Function

        Public Function OffsetToPosition(offset As Integer) As TextLocation
            Dim line As Integer = GetLineNumberForOffset(offset)
            Return New TextLocation(offset - LineStarts()(line), line)
        End Function

        Public Function PositionToOffset(position As TextLocation) As Integer
            Return LineStarts()(position.Y) + position.X
        End Function
    End Class

    Public Class LineSegment
        Public ReadOnly Property Offset As Integer
        Public ReadOnly Property Length As Integer

        Public Sub New(offset As Integer, length As Integer)
            Me.Offset = offset
            Me.Length = length
        End Sub
    End Class

    Friend Class TextEdit
        Public Offset As Integer
        Public Removed As String
        Public Inserted As String
    End Class

    ''' <summary>Undo and redo steps; the edits between StartUndoGroup and EndUndoGroup are one step.</summary>
    Public Class UndoStack
        Private ReadOnly _document As TextDocument
        Private ReadOnly _undo As New Stack(Of List(Of TextEdit))
        Private ReadOnly _redo As New Stack(Of List(Of TextEdit))
        Private _group As List(Of TextEdit)

        Public Sub New(document As TextDocument)
            _document = document
        End Sub

        Public ReadOnly Property CanUndo As Boolean
            Get
                Return _undo.Count > 0
            End Get
        End Property

        Public ReadOnly Property CanRedo As Boolean
            Get
                Return _redo.Count > 0
            End Get
        End Property

        ''' <summary>
        ''' A second StartUndoGroup before EndUndoGroup drops the edits gathered so far from the
        ''' undo history, whereas the library counts the nesting depth and merges nested groups into
        ''' one step.
        ''' </summary>
        Public Sub StartUndoGroup()
            _group = New List(Of TextEdit)
        End Sub

        Public Sub EndUndoGroup()
            If _group.Count > 0 Then _undo.Push(_group)
            _group = Nothing
        End Sub

        Friend Sub Push(edit As TextEdit)
            _redo.Clear()
            If _group Is Nothing Then
                _undo.Push(New List(Of TextEdit) From {edit})
            Else
                _group.Add(edit)
            End If
        End Sub

        Friend Sub ClearAll()
            _undo.Clear()
            _redo.Clear()
        End Sub

        Public Sub Undo()
            If Not CanUndo Then Return
            Dim edits As List(Of TextEdit) = _undo.Pop()
            For i As Integer = edits.Count - 1 To 0 Step -1
                _document.Replace(edits(i).Offset, edits(i).Inserted.Length, edits(i).Removed)
            Next
            _redo.Push(edits)
        End Sub

        Public Sub Redo()
            If Not CanRedo Then Return
            Dim edits As List(Of TextEdit) = _redo.Pop()
            For Each edit As TextEdit In edits
                _document.Replace(edit.Offset, edit.Removed.Length, edit.Inserted)
            Next
            _undo.Push(edits)
        End Sub
    End Class

    Public Class Selection
        Private ReadOnly _document As TextDocument
        Public ReadOnly Property Offset As Integer
        Public ReadOnly Property Length As Integer

        Public Sub New(document As TextDocument, offset As Integer, length As Integer)
            _document = document
            Me.Offset = offset
            Me.Length = length
        End Sub

        Public ReadOnly Property SelectedText As String
            Get
                Return _document.GetText(Offset, Length)
            End Get
        End Property

        Public ReadOnly Property StartPosition As TextLocation
            Get
                Return _document.OffsetToPosition(Offset)
            End Get
        End Property
    End Class

    ''' <summary>At most one selection, kept even when empty; a change of the text clears it.</summary>
    Public Class SelectionManager
        Private ReadOnly _textArea As TextArea
        Public ReadOnly Property SelectionCollection As New List(Of Selection)

        Public Sub New(textArea As TextArea)
            _textArea = textArea
        End Sub

        Public Sub SetSelection(startPosition As TextLocation, endPosition As TextLocation)
            Dim document As TextDocument = _textArea.Document
            Dim offset As Integer = document.PositionToOffset(startPosition)
            SelectionCollection.Clear()
            SelectionCollection.Add(New Selection(document, offset, document.PositionToOffset(endPosition) - offset))
            _textArea.Invalidate()
        End Sub

        Public Sub ClearSelection()
            SelectionCollection.Clear()
            _textArea.Invalidate()
        End Sub

        Public ReadOnly Property HasSomethingSelected As Boolean
            Get
                Return SelectionCollection.Count > 0 AndAlso SelectionCollection(0).Length > 0
            End Get
        End Property

        Public ReadOnly Property SelectedText As String
            Get
                Return If(SelectionCollection.Count > 0, SelectionCollection(0).SelectedText, "")
            End Get
        End Property

        Public ReadOnly Property SelectionIsReadonly As Boolean
            Get
                Return _textArea.Document.ReadOnly
            End Get
        End Property

        ''' <summary>Removes the selected text and leaves the caret where it was.</summary>
        Public Sub RemoveSelectedText()
            If SelectionCollection.Count = 0 Then Return
            Dim selection As Selection = SelectionCollection(0)
            _textArea.Caret.Position = selection.StartPosition
            _textArea.Document.Remove(selection.Offset, selection.Length)
            ClearSelection()
        End Sub
    End Class
End Namespace
