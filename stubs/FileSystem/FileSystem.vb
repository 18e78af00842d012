' Stand-in for three members of Microsoft.VisualBasic.FileSystem (FileOpen, PrintLine and
' FileClose) as the program calls them. On the Japanese Windows the program was made for, these
' write text in the system code page; Mono's write UTF-8 whatever the locale. This module sits in
' the program's own namespace, so the existing calls bind to it unchanged and write with
' Encoding.Default, as .NET Framework does.
Friend Module FileSystem

    Private ReadOnly OpenFiles As New Collections.Generic.Dictionary(Of Integer, IO.StreamWriter)

    Public Sub FileOpen(FileNumber As Integer, FileName As String, Mode As OpenMode)
        OpenFiles(FileNumber) = New IO.StreamWriter(FileName, Mode = OpenMode.Append, Text.Encoding.Default)
    End Sub

    Public Sub PrintLine(FileNumber As Integer, Output As String)
        OpenFiles(FileNumber).WriteLine(Output)
    End Sub

    Public Sub FileClose()
        For Each writer As IO.StreamWriter In OpenFiles.Values
            writer.Close()
        Next
        OpenFiles.Clear()
    End Sub

End Module
