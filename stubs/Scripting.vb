' Stand-in for the Windows Scripting runtime (a COM library), which this machine cannot have. It
' holds only the members the program calls, and does the work on real files through System.IO.
' CreateObject("Scripting.FileSystemObject") finds this class by its full name.
Imports System.IO

Namespace Scripting

    Public Enum IOMode
        ForReading = 1
    End Enum

    Public Enum Tristate
        TristateFalse = 0
    End Enum

    Public Class FileSystemObject

        Public Function FileExists(ByVal FileSpec As String) As Boolean
            Return File.Exists(FileSpec)
        End Function

        ''' <summary>
        ''' The program opens files for reading only; a missing file raises FileNotFoundException.
        ''' The reader takes the encoding from the file's byte-order mark, plain text otherwise.
        ''' </summary>
        Public Function OpenTextFile(ByVal FileName As String, Optional ByVal IOMode As IOMode = IOMode.ForReading, Optional ByVal Create As Boolean = False, Optional ByVal Format As Tristate = Tristate.TristateFalse) As TextStream
            Return New TextStream(New StreamReader(FileName))
        End Function

        Public Function CreateTextFile(ByVal FileName As String, Optional ByVal Overwrite As Boolean = True, Optional ByVal Unicode As Boolean = False) As TextStream
            If Not Overwrite AndAlso File.Exists(FileName) Then
                Throw New IOException("File already exists: " & FileName)
            End If
            Return New TextStream(New StreamWriter(FileName, False, If(Unicode, System.Text.Encoding.Unicode, New System.Text.UTF8Encoding(False))))
        End Function

    End Class

    Public Class TextStream
        Private m_Reader As TextReader
        Private m_Writer As TextWriter

        Friend Sub New(ByVal oReader As TextReader)
            m_Reader = oReader
        End Sub

        Friend Sub New(ByVal oWriter As TextWriter)
            m_Writer = oWriter
        End Sub

        Public ReadOnly Property AtEndOfStream() As Boolean
            Get
                Return m_Reader.Peek() = -1
            End Get
        End Property

        Public Function ReadLine() As String
            Return m_Reader.ReadLine()
        End Function

        Public Sub WriteLine(Optional ByVal Text As String = "")
            m_Writer.Write(Text & vbCrLf)
        End Sub

        Public Sub Close()
            If m_Reader IsNot Nothing Then m_Reader.Close()
            If m_Writer IsNot Nothing Then m_Writer.Close()
        End Sub

    End Class

End Namespace
