' Stand-in for List & Label 16's preview file (see ListLabel.vb): a preview file here holds the
' plain-text report that ListLabel.Print writes for the PRV target.

Public Class PreviewFile
    Implements IDisposable

    Private ReadOnly fileName As String
    Private ReadOnly openedReadOnly As Boolean
    Private content As String

    Public Sub New(ByVal fileName As String, ByVal openedReadOnly As Boolean)
        Me.fileName = fileName
        Me.openedReadOnly = openedReadOnly
        content = File.ReadAllText(fileName)
    End Sub

    Public Sub Append(ByVal other As PreviewFile)
        If openedReadOnly Then Throw New InvalidOperationException(fileName & " is opened read-only.")
        content &= other.content
    End Sub

    ''' <summary>Writes the merged content back when the file was opened writable.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not openedReadOnly Then File.WriteAllText(fileName, content)
    End Sub

End Class
