' Stand-in for Scripting.FileSystemObject (Windows' COM library scrrun.dll), which Mono lacks.
' Mono's CreateObject makes the class of the program's folder whose ProgId fits, so
' CreateObject("Scripting.FileSystemObject") in LTCALC2 gets this class. Only the members
' that LTCALC2 calls are here, and they do the real file work.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

<ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject

    ''' <summary>
    ''' Creates the file, or empties it when it exists.
    ''' </summary>
    Public Function CreateTextFile(ByVal path As String) As TextStream
        Return New TextStream(New StreamWriter(path, False))
    End Function

    Public Function FileExists(ByVal path As String) As Boolean
        Return IO.File.Exists(path)
    End Function

    ''' <summary>
    ''' Raises FileNotFoundException when the file is not there.
    ''' </summary>
    Public Function GetFile(ByVal path As String) As FileInfo
        If Not IO.File.Exists(path) Then Throw New FileNotFoundException("File not found", path)
        Return New FileInfo(path)
    End Function

    Public Sub DeleteFile(ByVal path As String)
        If Not IO.File.Exists(path) Then Throw New FileNotFoundException("File not found", path)
        IO.File.Delete(path)
    End Sub

    ''' <summary>
    ''' Reads UTF-8, the encoding in which Mono's FileOpen/PrintLine write (susiki.数式保存).
    ''' </summary>
    Public Function OpenTextFile(ByVal path As String) As TextStream
        Return New TextStream(New StreamReader(path, Encoding.UTF8))
    End Function

End Class

''' <summary>
''' A text file opened by FileSystemObject, for reading or for writing.
''' </summary>
Public Class TextStream

    Private ReadOnly reader As StreamReader
    Private ReadOnly writer As StreamWriter

    Friend Sub New(ByVal reader As StreamReader)
        Me.reader = reader
    End Sub

    Friend Sub New(ByVal writer As StreamWriter)
        Me.writer = writer
    End Sub

    Public ReadOnly Property AtEndOfStream As Boolean
        Get
            Return reader.Peek() < 0
        End Get
    End Property

    Public Function ReadLine() As String
        Return reader.ReadLine()
    End Function

    Public Sub Close()
        If reader IsNot Nothing Then reader.Close()
        If writer IsNot Nothing Then writer.Close()
    End Sub

End Class
