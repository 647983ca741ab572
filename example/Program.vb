Imports System.Windows.Forms
Imports ICSharpCode.TextEditor
Imports VB.netProjectAnalyzer

''' <summary>
''' The host's part: an editor window on the file named on the command line, in the VBNET mode,
''' and the find dialog at Ctrl+F. Run it from its output folder, which holds VBNET-Mode.xshd.
''' </summary>
Module Program
    Sub Main(args As String())
        Dim editor As New TextEditorControl With {.Dock = DockStyle.Fill}
        Dim window As New Form With {.Text = args(0), .KeyPreview = True, .Width = 800, .Height = 600}
        window.Controls.Add(editor)
        Dim wrap As New TextEditorControlWrap(editor)
        wrap.LoadFile(args(0), 0)
        wrap.TextMode = "VBNET"
        Dim search As New Search(wrap) With {.Owner = window}
        AddHandler window.KeyDown, Sub(sender, e)
                                       If e.KeyData = (Keys.Control Or Keys.F) Then search.Show()
                                   End Sub
        Application.Run(window)
    End Sub
End Module
