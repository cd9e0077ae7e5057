''' <summary>
''' Sends a notification by opening a mail window addressed to a fixed list, with no CC.
''' </summary>
Public Class NotifyEvroren


  Private Shared _Emails As New List(Of String) From {"dev@support.example"}
  
  Public Shared Sub SendMail(ByVal sujet As String, ByVal body As String)
    PopNewMail(New List(Of String), _Emails, sujet, body)
  End Sub

End Class
