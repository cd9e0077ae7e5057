''' <summary>
''' Wraps the Windows Forms month calendar; it paints exactly as the base control does.
''' </summary>
Public Class MonthCalendar
    Inherits System.Windows.Forms.MonthCalendar

    Private Shared CurrentCulture As New Globalization.CultureInfo("en-US")

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub
End Class
