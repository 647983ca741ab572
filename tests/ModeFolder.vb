Imports System.IO

''' <summary>
''' A temporary working directory holding a copy of the shipped VBNET-Mode.xshd, since the wrapper
''' reads and rewrites ".\VBNET-Mode.xshd". Dispose goes back to the previous directory.
''' </summary>
Public NotInheritable Class ModeFolder
    Implements IDisposable

    Private ReadOnly _previous As String = Environment.CurrentDirectory
    Public ReadOnly Property Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        Directory.CreateDirectory(Folder)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VBNET-Mode.xshd"), Path.Combine(Folder, "VBNET-Mode.xshd"))
        Environment.CurrentDirectory = Folder
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = _previous
        Directory.Delete(Folder, True)
    End Sub
End Class
