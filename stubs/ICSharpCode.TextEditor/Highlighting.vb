' Stand-in for ICSharpCode.TextEditor, which no package registry here serves: only the members that
' src/ calls, written from those callers. A strategy holds the colours of its mode's file by name;
' the display paints in "Default" alone.
Imports System.Drawing
Imports System.Xml

Namespace Document

    Public Class HighlightColor
        Public ReadOnly Property Color As Color
        Public ReadOnly Property BackgroundColor As Color

        ''' <summary>Bold and italic are not drawn by this display.</summary>
        Public Sub New(color As Color, backColor As Color, bold As Boolean, italic As Boolean)
            Me.Color = color
            BackgroundColor = backColor
        End Sub
    End Class

    Public Class DefaultHighlightingStrategy
        Private ReadOnly _colors As New Dictionary(Of String, HighlightColor)

        Public Sub New()
        End Sub

        ''' <summary>Reads the color of each element of the mode's file that has a name.</summary>
        Friend Sub New(file As XmlDocument)
            For Each element As XmlElement In file.SelectNodes("//*[@name and @color]")
                Dim color As String = element.GetAttribute("color")
                SetColorFor(element.GetAttribute("name"), New HighlightColor(If(color.StartsWith("#"), Drawing.Color.FromArgb(Convert.ToInt32(color.Substring(1), 16)), Drawing.Color.FromName(color)), Drawing.Color.Empty, False, False))
            Next
        End Sub

        Public Sub SetColorFor(name As String, color As HighlightColor)
            _colors(name) = color
        End Sub

        ''' <summary>Nothing when the name has no colour.</summary>
        Public Function GetColorFor(name As String) As HighlightColor
            Dim color As HighlightColor = Nothing
            _colors.TryGetValue(name, color)
            Return color
        End Function
    End Class

    ''' <summary>The *.xshd files of a folder, each mode named by its root's name.</summary>
    Public Class FileSyntaxModeProvider
        Public ReadOnly Property SyntaxModeFiles As New Dictionary(Of String, String)

        Public Sub New(directory As String)
            For Each fileName As String In IO.Directory.GetFiles(directory, "*.xshd")
                Dim file As New XmlDocument()
                file.Load(fileName)
                SyntaxModeFiles(file.DocumentElement.GetAttribute("name")) = fileName
            Next
        End Sub
    End Class

    Public Class HighlightingManager
        Public Shared ReadOnly Property Manager As New HighlightingManager()
        Private ReadOnly _modeFiles As New Dictionary(Of String, String)
        Private ReadOnly _default As New DefaultHighlightingStrategy()

        Public Sub AddSyntaxModeFileProvider(provider As FileSyntaxModeProvider)
            For Each mode As KeyValuePair(Of String, String) In provider.SyntaxModeFiles
                _modeFiles(mode.Key) = mode.Value
            Next
        End Sub

        ''' <summary>A new strategy read from the mode's file; the default one for "" or an unknown name.</summary>
        Public Function FindHighlighter(name As String) As DefaultHighlightingStrategy
            Dim fileName As String = Nothing
            If Not _modeFiles.TryGetValue(name, fileName) Then Return _default
            Dim file As New XmlDocument()
            file.Load(fileName)
            Return New DefaultHighlightingStrategy(file)
        End Function
    End Class
End Namespace
