Imports System.Drawing.Drawing2D
<System.ComponentModel.ToolboxItem(True)> _
Public Class ucInfoPolices

    Private Declare Function GetScrollPos Lib "user32" (hwnd As Int32, nBar As Int32) As Integer
    Private Const SB_VERT As Integer = 1

    Dim FKPolice As Integer
    Dim LASTPOS As Integer

    Event PoliceSelected(ByVal PoliceNo As Integer)

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub SetPoliceInfo(ByRef RowPolice As DataRow, ByRef Langue As String)

        FKPolice = RowPolice.Item("PoliceNum")

        Dim txt As String
        txt = RowPolice.Item("NomCourt" & Langue).ToString & ControlChars.NewLine
        txt = txt & RowPolice.Item("NoPolice").ToString & "(" & RowPolice.Item("DescCourt" & Langue).ToString & ")" & ControlChars.NewLine
        txt = txt & RowPolice.Item("DateEffDLK").ToString & " - " & RowPolice.Item("DateEchDLK").ToString & ControlChars.NewLine
        If RowPolice.Item("Marque").ToString <> "" Or RowPolice.Item("Serie").ToString <> "" Then
            txt = txt & RowPolice.Item("Marque").ToString & "(" & RowPolice.Item("Serie").ToString & ")" & ControlChars.NewLine
        End If
        If RowPolice.Item("Emplacement").ToString <> "" Then
            txt = txt & RowPolice.Item("Emplacement").ToString & "(" & RowPolice.Item("Serie").ToString & ")" & ControlChars.NewLine
        End If
        txtPoliceText.Text = txt

    End Sub

    Private Sub txtPoliceText_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPoliceText.GotFocus

        RaiseEvent PoliceSelected(FKPolice)

    End Sub

    Private Sub txtPoliceText_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtPoliceText.MouseWheel

        LASTPOS = GetScrollPos(txtPoliceText.Handle, SB_VERT)
        Dim gr As Graphics = Graphics.FromHwndInternal(IntPtr.Zero)
        Dim sz As SizeF = gr.MeasureString(txtPoliceText.Text, txtPoliceText.Font, txtPoliceText.Width, New StringFormat(StringFormatFlags.MeasureTrailingSpaces))
        Dim NbLineDisplayable As Integer = txtPoliceText.Height / txtPoliceText.Font.Size
        Dim NbLine As Integer = sz.Height / txtPoliceText.Font.Size
        If e.Delta > 0 Then
            If LASTPOS = 0 Then
                Dim P As Integer = CType(Me.Parent, Panel).VerticalScroll.Value
                P = P - e.Delta
                CType(Me.Parent, Panel).VerticalScroll.Value = Math.Max(P, 0)
                CType(Me.Parent, Panel).VerticalScroll.Value = Math.Max(P, 0)
            End If
        Else
            If LASTPOS + NbLineDisplayable >= NbLine Then

                Dim P As Integer = CType(Me.Parent, Panel).VerticalScroll.Value
                P = P - e.Delta
                CType(Me.Parent, Panel).VerticalScroll.Value = Math.Min(P, CType(Me.Parent, Panel).VerticalScroll.Maximum)
                CType(Me.Parent, Panel).VerticalScroll.Value = Math.Min(P, CType(Me.Parent, Panel).VerticalScroll.Maximum)
            End If
        End If

    End Sub

    Private Sub btnShortCutSansPapier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShortCutSansPapier.Click
        MsgBox("Ouvrir la gestion multimédia comme dans le VELVOVO+")
    End Sub
End Class
