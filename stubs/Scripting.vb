' Stand-in for the Scripting runtime COM library (FileSystemObject, File, TextStream, IOMode):
' only the members the project calls, handed on to System.IO.
Namespace Scripting

    ''' <summary>
    ''' Writes UTF-8 here, where the Scripting runtime writes ASCII by default.
    ''' </summary>
    Public Enum IOMode
        ForWriting = 2
        ForAppending = 8
    End Enum

    Public Class FileSystemObject

        Public Function FileExists(ByVal FileSpec As String) As Boolean
            Return System.IO.File.Exists(FileSpec)
        End Function

        Public Function OpenTextFile(ByVal FileName As String, ByVal IOMode As IOMode, Optional ByVal Create As Boolean = False) As TextStream
            If Not Create AndAlso Not System.IO.File.Exists(FileName) Then
                Throw New System.IO.FileNotFoundException("File not found", FileName)
            End If
            Return New TextStream(New System.IO.StreamWriter(FileName, IOMode = IOMode.ForAppending))
        End Function

        Public Sub DeleteFile(ByVal FileSpec As String, Optional ByVal Force As Boolean = False)
            ' A missing file gives no error in this stub, unlike the Scripting runtime, which
            ' raises File not found; Force is ignored.
            System.IO.File.Delete(FileSpec)
        End Sub

        Public Function GetFile(ByVal FilePath As String) As File
            Return New File(New System.IO.FileInfo(FilePath))
        End Function

        Public Function CreateTextFile(ByVal FileName As String, Optional ByVal Overwrite As Boolean = True) As TextStream
            If Not Overwrite AndAlso System.IO.File.Exists(FileName) Then
                Throw New System.IO.IOException("File already exists: " & FileName)
            End If
            Return New TextStream(New System.IO.StreamWriter(FileName, False))
        End Function

    End Class

    Public Class File
        Private ReadOnly mInfo As System.IO.FileInfo

        Friend Sub New(ByVal info As System.IO.FileInfo)
            If Not info.Exists Then Throw New System.IO.FileNotFoundException("File not found", info.FullName)
            mInfo = info
        End Sub

        Public ReadOnly Property Size() As Long
            Get
                Return mInfo.Length
            End Get
        End Property
    End Class

    Public Class TextStream
        Private ReadOnly mWriter As System.IO.TextWriter

        Friend Sub New(ByVal writer As System.IO.TextWriter)
            mWriter = writer
        End Sub

        Public Sub Write(ByVal Text As String)
            mWriter.Write(Text)
        End Sub

        Public Sub WriteLine(Optional ByVal Text As String = "")
            mWriter.Write(Text & vbCrLf)
        End Sub

        Public Sub Close()
            mWriter.Close()
        End Sub

    End Class

End Namespace
