' A timestamped log window whose one text box backs both the InternalText property and the
' InsertLineText appender. A user's close only hides the form, so the instance and its text
' survive for reuse.
Imports System.Windows.Forms
Imports FonctionCSharp.Handler
Imports FonctionCSharp
Public Class frmErrorLogguer
    Public Property InternalText As String
        Get
            Return txtMessages.Text
        End Get
        Set(value As String)
            txtMessages.Text = value
        End Set
    End Property
    Public Sub New()
        InitializeComponent()
        LogInformation.Initialize()
        LogInformation.LogOpenCloseEvent = False
    End Sub
    Public Sub InsertLineText(ByVal Line As String)
        ' Each entry uses a 24-hour timestamp and ends with a newline, so each call adds exactly
        ' one line.
        txtMessages.Text &= Now.ToString("yyyy-MM-dd HH:mm:ss") & " - " & Line & ControlChars.NewLine
    End Sub
    Private Sub frmErrorLogguer_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only closes started by the user are cancelled; other close reasons, such as application
        ' shutdown, proceed normally.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Visible = False
        End If
    End Sub
End Class
