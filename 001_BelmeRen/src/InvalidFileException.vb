''' <summary>
''' Exception that stores, besides its message, the path of the file concerned.
''' </summary>
Public Class InvalidFileException
    Inherits Exception

    Private _pathToFile As String

    Public Sub New(message As String, pathToFile As String)
        MyBase.New(message)
        _pathToFile = pathToFile

    End Sub
End Class
