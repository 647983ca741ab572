' Stand-in for ICSharpCode.TextEditor, which no package registry here serves: only the members that
' src/ calls, written from those callers.
Imports ICSharpCode.TextEditor.Document

Namespace Util

    Public Class TextUtility

        ''' <summary>True when the text at offset is word; False when word would pass the end.</summary>
        Public Shared Function RegionMatches(document As TextDocument, caseSensitive As Boolean, offset As Integer, length As Integer, word As String) As Boolean
            If offset < 0 OrElse offset + length > document.TextLength Then Return False
            Return String.Equals(document.GetText(offset, length), word, If(caseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class
End Namespace
