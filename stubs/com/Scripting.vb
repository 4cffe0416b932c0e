' Stand-in for the Windows Script runtime's Scripting.FileSystemObject (ProgId kept so that
' CreateObject finds it): text files opened, read and written for real.
Namespace Scripting
    Public Enum IOMode
        ForReading = 1
        ForWriting = 2
        ForAppending = 8
    End Enum

    Public Enum Tristate
        TristateUseDefault = -2
        TristateTrue = -1
        TristateFalse = 0
    End Enum

    <Runtime.InteropServices.ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject
        ''' <summary>
        ''' TristateUseDefault opens Latin-1 text here, whereas the real FileSystemObject uses the
        ''' system default.
        ''' </summary>
        Public Function OpenTextFile(ByVal FileName As String, Optional ByVal IOMode As IOMode = IOMode.ForReading, Optional ByVal Create As Boolean = False, Optional ByVal Format As Tristate = Tristate.TristateFalse) As TextStream
            If Not Create AndAlso Not IO.File.Exists(FileName) Then Throw New IO.FileNotFoundException(FileName)
            ' A non-Unicode file is single-byte text (Latin-1), written with no byte-order mark.
            Dim encoding As Text.Encoding = If(Format = Tristate.TristateTrue, Text.Encoding.Unicode, Text.Encoding.GetEncoding(28591))
            Select Case IOMode
                Case IOMode.ForReading
                    If Not IO.File.Exists(FileName) Then IO.File.WriteAllText(FileName, "")
                    Return New TextStream(New IO.StreamReader(FileName, encoding), Nothing)
                Case Else
                    Return New TextStream(Nothing, New IO.StreamWriter(FileName, IOMode = IOMode.ForAppending, encoding))
            End Select
        End Function
    End Class

    Public Class TextStream
        Private ReadOnly mReader As IO.StreamReader
        Private ReadOnly mWriter As IO.StreamWriter

        Friend Sub New(ByVal reader As IO.StreamReader, ByVal writer As IO.StreamWriter)
            mReader = reader
            mWriter = writer
        End Sub

        Public ReadOnly Property AtEndOfStream As Boolean
            Get
                Return mReader.EndOfStream
            End Get
        End Property

        Public Function ReadAll() As String
            ' An empty file gives an empty string here, whereas the real ReadAll raises an
            ' input-past-end error.
            Return mReader.ReadToEnd()
        End Function

        Public Sub Write(ByVal Text As String)
            mWriter.Write(Text)
        End Sub

        Public Sub Close()
            If mReader IsNot Nothing Then mReader.Close()
            If mWriter IsNot Nothing Then mWriter.Close()
        End Sub
    End Class
End Namespace
