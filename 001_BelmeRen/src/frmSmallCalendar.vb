' Hosts a MonthCalendar in a small popup form and re-raises the calendar's date selection and
' focus loss as the form's own events for its owner to handle. The form disables minimize and
' maximize, and it fits itself to the calendar once shown.
Partial Public Class frmSmallCalendar

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub cTest_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        MinimizeBox = False
        MaximizeBox = False
    End Sub

    Public Event DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs)
    Public Event InternalLostFocus(ByVal sender As Object, ByVal e As System.EventArgs)

    Private Sub MonthCalendar1_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles mcPoPupCalendar.DateSelected
        RaiseEvent DateSelected(sender, e)
    End Sub

    Private Sub MonthCalendar_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mcPoPupCalendar.LostFocus
        RaiseEvent InternalLostFocus(sender, e)
    End Sub

    Private Sub frmSmallCalendar_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Sizing happens on Shown, after layout, so the client area matches the calendar exactly.
        Me.ClientSize = mcPoPupCalendar.Size
    End Sub
End Class
