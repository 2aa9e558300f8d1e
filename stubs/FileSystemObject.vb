' Stand-in for the Windows scripting runtime's COM object Scripting.FileSystemObject, which this
' machine does not have. CreateObject("Scripting.FileSystemObject") finds this class by its full
' name. It holds the one member that WinPopup calls, and asks the file system for real.
Namespace Scripting
    Public Class FileSystemObject
        Public Function FileExists(ByVal FileSpec As String) As Boolean
            Return System.IO.File.Exists(FileSpec)
        End Function
    End Class
End Namespace
