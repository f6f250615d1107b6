' Stand-in for the Windows scripting runtime's COM object Scripting.FileSystemObject, which this
' machine has no COM to make. CreateObject("Scripting.FileSystemObject") finds it by its ProgId. It
' holds only what Module1.ReplaceString calls, and does the real file work in code page 874, the
' code page the program writes its XML files in, so Thai text comes back byte for byte.
Imports System.Runtime.InteropServices

<ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject

    Public Function OpenTextFile(ByVal path As String, ByVal mode As Integer) As TextStream
        ' Shared for writing: ReplaceString recreates the file before it closes this stream.
        Return New TextStream(New IO.StreamReader(New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite), TextStream.CodePage))
    End Function

    Public Function CreateTextFile(ByVal path As String, ByVal overwrite As Boolean) As TextStream
        Return New TextStream(New IO.StreamWriter(path, Not overwrite, TextStream.CodePage))
    End Function
End Class

Public Class TextStream
    Friend Shared ReadOnly CodePage As Text.Encoding = Text.Encoding.GetEncoding(874)
    Private ReadOnly stream As IDisposable

    Friend Sub New(ByVal stream As IDisposable)
        Me.stream = stream
    End Sub

    Public Function ReadAll() As String
        Return CType(stream, IO.StreamReader).ReadToEnd()
    End Function

    Public Sub Write(ByVal s As String)
        CType(stream, IO.StreamWriter).Write(s)
    End Sub

    Public Sub Close()
        stream.Dispose()
    End Sub
End Class
