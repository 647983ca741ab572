' Stand-in for ICSharpCode.TextEditor, which no package registry here serves: only the members that
' src/ calls, written from those callers. The display is plain: no syntax colouring, typing or mouse.
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports ICSharpCode.TextEditor.Document

''' <summary>An editor control: one text area over one document.</summary>
Public Class TextEditorControl
    Inherits UserControl

    Public ReadOnly Property Document As New TextDocument()
    Public ReadOnly Property ActiveTextAreaControl As TextAreaControl
    Public Property ShowHRuler As Boolean
    Public Property ShowLineNumbers As Boolean

    Public Sub New()
        ActiveTextAreaControl = New TextAreaControl(Document) With {.Dock = DockStyle.Fill}
        Controls.Add(ActiveTextAreaControl)
    End Sub

    ''' <summary>Setting the text empties the undo history and the selection and puts the caret at 0.</summary>
    Public Overrides Property Text As String
        Get
            Return Document.TextContent
        End Get
        Set(value As String)
            Document.TextContent = value
            ActiveTextAreaControl.Caret.Position = New TextLocation(0, 0)
        End Set
    End Property

    Public Property IsReadOnly As Boolean
        Get
            Return Document.ReadOnly
        End Get
        Set(value As Boolean)
            Document.ReadOnly = value
        End Set
    End Property

    ''' <summary>Reads the file as its byte-order mark says, UTF-8 without one.</summary>
    Public Sub LoadFile(fileName As String)
        Text = File.ReadAllText(fileName)
    End Sub

    Public Sub Undo()
        Document.UndoStack.Undo()
    End Sub

    Public Sub Redo()
        Document.UndoStack.Redo()
    End Sub
End Class

Public Class TextAreaControl
    Inherits Panel

    Public ReadOnly Property TextArea As TextArea

    Public Sub New(document As TextDocument)
        TextArea = New TextArea(document) With {.Dock = DockStyle.Fill}
        Controls.Add(TextArea)
    End Sub

    Public ReadOnly Property Document As TextDocument
        Get
            Return TextArea.Document
        End Get
    End Property

    Public ReadOnly Property SelectionManager As SelectionManager
        Get
            Return TextArea.SelectionManager
        End Get
    End Property

    Public ReadOnly Property Caret As Caret
        Get
            Return TextArea.Caret
        End Get
    End Property

    ''' <summary>Puts the caret at the start of the line.</summary>
    Public Sub JumpTo(line As Integer)
        Caret.Position = New TextLocation(0, line)
    End Sub
End Class

''' <summary>Paints the document's lines in the "Default" colour and marks the selection.</summary>
Public Class TextArea
    Inherits Control

    Public ReadOnly Property Document As TextDocument
    Public ReadOnly Property Caret As Caret
    Public ReadOnly Property SelectionManager As SelectionManager
    Private _firstLine As Integer
    Private ReadOnly _format As New StringFormat(StringFormat.GenericTypographic) With {.FormatFlags = StringFormatFlags.MeasureTrailingSpaces}

    Public Sub New(document As TextDocument)
        Me.Document = document
        Caret = New Caret(document, Me)
        SelectionManager = New SelectionManager(Me)
        DoubleBuffered = True
        BackColor = SystemColors.Window
        AddHandler document.Changed, Sub() SelectionManager.ClearSelection()
        AddHandler document.UpdateRequested, Sub() Invalidate()
    End Sub

    ''' <summary>Inserts at the caret and puts the caret after the text.</summary>
    Public Sub InsertString(text As String)
        Dim offset As Integer = Caret.Offset
        Dim length As Integer = Document.TextLength
        Document.Insert(offset, text)
        Caret.Position = Document.OffsetToPosition(offset + Document.TextLength - length)
    End Sub

    ' Windows Forms already gathers repaints, so an update block has nothing to hold back.
    Public Sub BeginUpdate()
    End Sub

    Public Sub EndUpdate()
    End Sub

    ' The caret's line is brought into view at each paint, and brackets are not marked.
    Public Sub ScrollToCaret()
        Invalidate()
    End Sub

    Public Sub UpdateMatchingBracket()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim defaultColor As HighlightColor = Document.HighlightingStrategy.GetColorFor("Default")
        Dim fore As Color = If(defaultColor Is Nothing, ForeColor, defaultColor.Color)
        e.Graphics.Clear(If(defaultColor Is Nothing, BackColor, defaultColor.BackgroundColor))
        Dim selectionStart, selectionEnd As Integer
        If SelectionManager.HasSomethingSelected Then
            selectionStart = SelectionManager.SelectionCollection(0).Offset
            selectionEnd = selectionStart + SelectionManager.SelectionCollection(0).Length
        End If
        Dim visibleLines As Integer = Math.Max(1, ClientSize.Height \ Font.Height)
        _firstLine = Math.Min(Caret.Line, Math.Max(_firstLine, Caret.Line - visibleLines + 1))
        For line As Integer = _firstLine To Math.Min(Document.TotalNumberOfLines - 1, _firstLine + visibleLines)
            Dim segment As LineSegment = Document.GetLineSegment(line)
            Dim lineEnd As Integer = segment.Offset + segment.Length
            Dim markStart As Integer = Math.Min(Math.Max(selectionStart, segment.Offset), lineEnd)
            Dim markEnd As Integer = Math.Min(Math.Max(selectionEnd, markStart), lineEnd)
            Dim y As Integer = (line - _firstLine) * Font.Height
            Dim x As Single = DrawPiece(e.Graphics, segment.Offset, markStart, 0, y, fore, Color.Empty)
            x = DrawPiece(e.Graphics, markStart, markEnd, x, y, SystemColors.HighlightText, SystemColors.Highlight)
            DrawPiece(e.Graphics, markEnd, lineEnd, x, y, fore, Color.Empty)
        Next
    End Sub

    ''' <summary>Draws the text from offset up to endOffset at x and gives the x after it.</summary>
    Private Function DrawPiece(g As Graphics, offset As Integer, endOffset As Integer, x As Single, y As Integer, fore As Color, back As Color) As Single
        Dim text As String = Document.GetText(offset, endOffset - offset)
        Dim width As Single = g.MeasureString(text, Font, PointF.Empty, _format).Width
        If Not back.IsEmpty Then
            Using brush As New SolidBrush(back)
                g.FillRectangle(brush, x, y, width, Font.Height)
            End Using
        End If
        Using brush As New SolidBrush(fore)
            g.DrawString(text, Font, brush, x, y, _format)
        End Using
        Return x + width
    End Function
End Class

''' <summary>The caret, kept as an offset into the document.</summary>
Public Class Caret
    Private ReadOnly _document As TextDocument
    Private ReadOnly _view As Control
    Private _offset As Integer

    Public Sub New(document As TextDocument, view As Control)
        _document = document
        _view = view
    End Sub

    ''' <summary>An offset past the end of a shortened text reads as the end.</summary>
    Public ReadOnly Property Offset As Integer
        Get
            Return Math.Min(_offset, _document.TextLength)
        End Get
    End Property

    Public Property Position As TextLocation
        Get
            Return _document.OffsetToPosition(Offset)
        End Get
        Set(value As TextLocation)
            _offset = _document.PositionToOffset(value)
            _view.Invalidate()
        End Set
    End Property

    Public ReadOnly Property Line As Integer
        Get
            Return Position.Y
        End Get
    End Property

    Public ReadOnly Property Column As Integer
        Get
            Return Position.X
        End Get
    End Property
End Class

''' <summary>A place in the text: X the column, Y the line, both from 0.</summary>
Public Structure TextLocation
    Public Property X As Integer
    Public Property Y As Integer

    Public Sub New(column As Integer, line As Integer)
        X = column
        Y = line
    End Sub
End Structure

Public Enum TextAreaUpdateType
    PositionToEnd
End Enum

''' <summary>A repaint request; this display repaints the whole area for any of them.</summary>
Public Class TextAreaUpdate
    Public Sub New(type As TextAreaUpdateType, position As TextLocation)
    End Sub
End Class
