Imports System.Drawing.Drawing2D

Public Class frmColorPicker
    ''' <summary>
    ''' Paints the red channel strip as a horizontal gradient. Only red changes, from 0 at the left
    ''' edge to 255 at the right, while green and blue stay at the form's current values, so the
    ''' strip previews every red choice for the present color.
    ''' </summary>
    Public Class panelR
        Inherits Panel

        Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
            Dim TailleR As New Rectangle(0, 0, Width, Height)
            ' Parent is cast to frmColorPicker, so this panel must sit directly on the form. For
            ' example, with G=128 and B=0 the brush runs from (0,128,0) to (255,128,0).
            Dim degrade As New LinearGradientBrush(TailleR, System.Drawing.Color.FromArgb(255, 0, CType(Parent, frmColorPicker).G, CType(Parent, frmColorPicker).B), System.Drawing.Color.FromArgb(255, 255, CType(Parent, frmColorPicker).G, CType(Parent, frmColorPicker).B), LinearGradientMode.Horizontal)

            pevent.Graphics.FillRectangle(degrade, TailleR)
            degrade.Dispose()
        End Sub

    End Class

    ''' <summary>
    ''' Uses the same gradient scheme as panelR, but green varies across the width while red and
    ''' blue stay fixed.
    ''' </summary>
    Public Class panelG
        Inherits Panel

        Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
            Dim TailleR As New Rectangle(0, 0, Width, Height)
            Dim degrade As New LinearGradientBrush(TailleR, System.Drawing.Color.FromArgb(255, CType(Parent, frmColorPicker).R, 0, CType(Parent, frmColorPicker).B), System.Drawing.Color.FromArgb(255, CType(Parent, frmColorPicker).R, 255, CType(Parent, frmColorPicker).B), LinearGradientMode.Horizontal)

            pevent.Graphics.FillRectangle(degrade, TailleR)
            degrade.Dispose()
        End Sub

    End Class

    ''' <summary>
    ''' Uses the same scheme with blue varying across the width while red and green stay fixed.
    ''' </summary>
    Public Class panelB
        Inherits Panel

        Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
            Dim TailleR As New Rectangle(0, 0, Width, Height)
            Dim degrade As New LinearGradientBrush(TailleR, System.Drawing.Color.FromArgb(255, CType(Parent, frmColorPicker).R, CType(Parent, frmColorPicker).G, 0), System.Drawing.Color.FromArgb(255, CType(Parent, frmColorPicker).R, CType(Parent, frmColorPicker).G, 255), LinearGradientMode.Horizontal)

            pevent.Graphics.FillRectangle(degrade, TailleR)
            degrade.Dispose()
        End Sub

    End Class

    ''' <summary>
    ''' The trackbars hold the picked color. R, G and B read them directly, and the gradient panels
    ''' draw from these properties.
    ''' </summary>
    Public ReadOnly Property R() As Integer
        Get
            Return tbR.Value
        End Get
    End Property

    Public ReadOnly Property G() As Integer
        Get
            Return tbG.Value
        End Get
    End Property

    Public ReadOnly Property B() As Integer
        Get
            Return tbB.Value
        End Get
    End Property

    ''' <summary>
    ''' Guards against re-entry and is shared by the scroll and number-box handlers. Each handler
    ''' sets it before writing to its paired control, so the handler that this write triggers sees
    ''' it set and does not write back, which stops a ping-pong loop.
    ''' </summary>
    Public InternalChanged As Boolean = False

    Public Event ColorChanged(ByVal NewColor As System.Drawing.Color)

    ''' <summary>
    ''' Serves all three trackbars. Every panel is invalidated because each gradient depends on the
    ''' other two channels, and listeners receive an opaque color.
    ''' </summary>
    Private Sub tbR_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbR.ValueChanged, tbG.ValueChanged, tbB.ValueChanged
        Panel1.Invalidate()
        Panel2.Invalidate()
        Panel3.Invalidate()
        RaiseEvent ColorChanged(Color.FromArgb(255, R, G, B))
    End Sub

    ''' <summary>
    ''' Scroll is raised only by user interaction, so this copies a dragged red value into its
    ''' number box. Programmatic changes reach the boxes through explicit Text writes instead.
    ''' </summary>
    Private Sub tbR_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbR.Scroll
        If Not InternalChanged Then
            InternalChanged = True
            EvrorenNumbox1.Value = tbR.Value
            InternalChanged = False
        End If
    End Sub

    Private Sub tbG_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbG.Scroll
        If Not InternalChanged Then
            InternalChanged = True
            EvrorenNumbox2.Value = tbG.Value
            InternalChanged = False
        End If
    End Sub

    Private Sub tbB_Scroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbB.Scroll
        If Not InternalChanged Then
            InternalChanged = True
            EvrorenNumbox3.Value = tbB.Value
            InternalChanged = False
        End If
    End Sub

    ''' <summary>
    ''' InitializeComponent must run first so the trackbars exist. A value outside a trackbar's
    ''' Minimum..Maximum makes its Value setter throw. The number-box text is set directly because
    ''' programmatic trackbar changes raise no Scroll.
    ''' </summary>
    Public Sub New(ByVal R As Integer, ByVal G As Integer, ByVal B As Integer)
        InitializeComponent()
        tbR.Value = R
        tbG.Value = G
        tbB.Value = B
        EvrorenNumbox1.Text = R.ToString
        EvrorenNumbox2.Text = G.ToString
        EvrorenNumbox3.Text = B.ToString
    End Sub

    ''' <summary>
    ''' Closes with DialogResult Cancel, which marks the pick as rejected.
    ''' </summary>
    Private Sub EvrorenButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EvrorenButton1.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
        tbG.Parent = Me
        tbB.Parent = Me
        tbR.Parent = Me
    End Sub

    ''' <summary>
    ''' Closes with DialogResult OK, so a caller showing this as a dialog can read R, G and B once
    ''' it returns.
    ''' </summary>
    Private Sub EvrorenButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EvrorenButton2.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens the system color dialog and, on OK, copies its channels into the trackbars and number
    ''' boxes. Cancelling there leaves the current color unchanged.
    ''' </summary>
    Private Sub EvrorenButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EvrorenButton3.Click
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            tbR.Value = ColorDialog1.Color.R
            tbG.Value = ColorDialog1.Color.G
            tbB.Value = ColorDialog1.Color.B
            EvrorenNumbox1.Text = ColorDialog1.Color.R.ToString
            EvrorenNumbox2.Text = ColorDialog1.Color.G.ToString
            EvrorenNumbox3.Text = ColorDialog1.Color.B.ToString
        End If
    End Sub

    ''' <summary>
    ''' Typed red input drives the trackbar. A value whose EvrorenCInt result exceeds 255 is pinned,
    ''' so 300 becomes 255 and the box is rewritten to "255". Setting tbR.Value raises ValueChanged,
    ''' which repaints the panels and raises ColorChanged.
    ''' </summary>
    Private Sub EvrorenNumbox1_ValueChange(ByVal sender As EvrorenNumbox, ByVal Value As Decimal) Handles EvrorenNumbox1.ValueChange
        If Not InternalChanged Then
            InternalChanged = True
            If EvrorenCInt(Value, 0) > 255 Then Value = 255 : EvrorenNumbox1.Text = "255"
            tbR.Value = EvrorenCInt(Value, 0)
            InternalChanged = False
        End If
    End Sub

    ''' <summary>
    ''' Green version of the red handler, with the same guard and the same 255 limit.
    ''' </summary>
    Private Sub EvrorenNumbox2_ValueChange(ByVal sender As EvrorenNumbox, ByVal Value As Decimal) Handles EvrorenNumbox2.ValueChange
        If Not InternalChanged Then
            InternalChanged = True
            If EvrorenCInt(Value, 0) > 255 Then Value = 255 : EvrorenNumbox2.Text = "255"
            tbG.Value = EvrorenCInt(Value, 0)
            InternalChanged = False
        End If
    End Sub

    ''' <summary>
    ''' Blue version of the red handler, with the same guard and the same 255 limit.
    ''' </summary>
    Private Sub EvrorenNumbox3_ValueChange(ByVal sender As EvrorenNumbox, ByVal Value As Decimal) Handles EvrorenNumbox3.ValueChange
        If Not InternalChanged Then
            InternalChanged = True
            If EvrorenCInt(Value, 0) > 255 Then Value = 255 : EvrorenNumbox3.Text = "255"
            tbB.Value = EvrorenCInt(Value, 0)
            InternalChanged = False
        End If
    End Sub

End Class
