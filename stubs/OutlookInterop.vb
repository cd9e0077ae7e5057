' Stands in for Microsoft.Office.Interop.Outlook (the Outlook object model): the application,
' its active explorer, the selection and mail items, with only the members the callers use.
' An item saves its subject and body as a text file. Mono's GetObject/CreateObject find a loaded
' class by its ProgId, so GetObject("", "Outlook.Application") hands out this class.
Namespace Microsoft.Office.Interop.Outlook

    <System.Runtime.InteropServices.ProgId("Outlook.Application")>
    Public Class Application
        ''' <summary>The running Outlook's window: every instance shares it, so the items dropped there reach GetObject's caller.</summary>
        Public Shared ReadOnly Property Explorer As New Explorer

        Public Function ActiveExplorer() As Explorer
            Return Explorer
        End Function
    End Class

    Public Class Explorer
        Public ReadOnly Property Selection As New Selection
    End Class

    ''' <summary>The selected items, 1-based as in Outlook.</summary>
    Public Class Selection
        Inherits System.Collections.Generic.List(Of Object)

        Default Public Overloads ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                Return MyBase.Item(index - 1)
            End Get
        End Property
    End Class

    Public Class MailItem
        Public Property Subject As String
        Public Property Body As String

        Public Sub SaveAs(ByVal path As String)
            System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(path))
            System.IO.File.WriteAllText(path, "Subject: " & Subject & vbCrLf & vbCrLf & Body)
        End Sub
    End Class
End Namespace
