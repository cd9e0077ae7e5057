''' <summary>
''' Holds a call ID, a unique ID and a description, all set together by the class's only
''' constructor.
''' </summary>
Public Class B2B2CDragDrop
    Public CallID As String
    Public UniqID As String
    Public Description As String

    Public Sub New(ByVal mCallID As String, ByVal mUniqueID As String, ByVal mDesc As String)
        Me.CallID = mCallID
        Me.UniqID = mUniqueID
        Me.Description = mDesc
    End Sub
End Class

''' <summary>
''' A structure, so assignment copies it, though SenderForm and SenderLst still refer to the same
''' form and listbox objects.
''' </summary>
Public Structure SansPapierDragDrop
    Public FileId As String
    Public SenderForm As EvrorenForm
    Public SenderLst As EvrorenListbox

    Public Sub New(mFileID As String, mSender As EvrorenForm, mlstSender As EvrorenListbox)
        Me.FileId = mFileID
        Me.SenderForm = mSender
        Me.SenderLst = mlstSender
    End Sub
End Structure
