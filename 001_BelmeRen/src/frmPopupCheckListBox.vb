''' <summary>
''' Asks the user to tick items of a list (chklbChoix); OK closes with DialogResult.OK.
''' </summary>
Public Class frmPopupCheckListBox
    Inherits System.Windows.Forms.Form

    Public WithEvents chklbChoix As BoundCheckedListBox
    Public WithEvents btnOK As EvrorenButton
    Public WithEvents btnCancel As EvrorenButton

    Public Sub New(ByVal Titre As String)
        ' CheckOnClick ticks an item on its first click. Fill takes whatever space the two
        ' bottom-docked buttons leave.
        chklbChoix = New BoundCheckedListBox With {.CheckOnClick = True, .Dock = DockStyle.Fill}
        btnOK = New EvrorenButton With {.Text = "OK", .Dock = DockStyle.Bottom}
        btnCancel = New EvrorenButton With {.Text = "Annuler", .Dock = DockStyle.Bottom}
        Me.Text = Titre
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(300, 250)
        ' Docking is laid out from the last control added back to the first. Cancel therefore sits
        ' at the very bottom, OK above it, and the list fills the rest.
        Me.Controls.Add(chklbChoix)
        Me.Controls.Add(btnOK)
        Me.Controls.Add(btnCancel)
        ' Enter clicks OK and Esc clicks Cancel, so both keys go through the click handlers below.
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Setting DialogResult ends a form shown with ShowDialog. Close also closes the form when
        ' it was shown with Show.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
