' Extends the standard label with colors and font style held as comma-separated strings, text
' rotation by 90 or 270 degrees, a composited background drawn when the border color is not black,
' and optional horizontal rules on both sides of the text. OnPaint applies the rotation transform
' first. It then paints either the composited background with text and border or the base label,
' and finally the side rules. While the rules are on, each paint replaces the marker in
' m_SetLigneAvantApres with the rules' coordinates, which GetLigneAvantApres returns.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Public Class EvrorenLabel
    Inherits Label

    ''' <summary>
    ''' The format is A,R,G,B,style, with style being the FontStyle as an integer; e.g. opaque red
    ''' bold reads "255,255,0,0,1". The setter applies the color only from four parts on and the
    ''' style only from five, so "255,0,0,255" changes the color and keeps the style.
    ''' </summary>
    Public Property ForeColorString() As String
        Get
            Return ForeColor.A.ToString + "," + ForeColor.R.ToString + "," + ForeColor.G.ToString + "," + ForeColor.B.ToString + "," + CStr(CInt(Font.Style))
        End Get
        Set(ByVal value As String)
            If Not IsNothing(value) Then
                Dim tab() = value.Split(","c)
                If tab.Length > 3 Then
                    ' A non-numeric part makes CInt throw, and a number outside 0 to 255 makes
                    ' Color.FromArgb throw.
                    ForeColor = Color.FromArgb(CInt(tab(0)), CInt(tab(1)), CInt(tab(2)), CInt(tab(3)))
                End If
                If tab.Length > 4 Then
                    Font = New Font(Font.Name, Font.Size, CType(CInt(tab(4)), FontStyle))
                End If
            End If
        End Set
    End Property
    Public Property AutoAddMeInTraduction As Boolean = True
    Public Property BackColorString() As String
        Get
            Return BackColor.A.ToString + "," + BackColor.R.ToString + "," + BackColor.G.ToString + "," + BackColor.B.ToString
        End Get
        Set(ByVal value As String)
            ' Unlike ForeColorString, fewer than four parts set Transparent instead of keeping the
            ' color; an empty string splits into one part and so gives Transparent. Nothing leaves
            ' the color unchanged.
            If Not IsNothing(value) Then
                Dim tab = value.Split(","c)
                If tab.Length > 3 Then
                    BackColor = Color.FromArgb(CInt(tab(0)), CInt(tab(1)), CInt(tab(2)), CInt(tab(3)))
                Else
                    BackColor = Color.Transparent
                End If
            End If
        End Set
    End Property

    Public Sub SetDatabindings(ByVal PorpertyName As String, ByVal Datasource As Object, ByVal Datamember As String)
        If Not IsNothing(DataBindings) Then
            ' Every existing binding is dropped first, so the label ends up with only the binding
            ' added here.
            DataBindings.Clear()
        End If
        DataBindings.Add(PorpertyName, Datasource, Datamember)
    End Sub

    ''' <summary>
    ''' Black means no border: any other color sends OnPaint down the composited background path and
    ''' draws a 3-pixel border.
    ''' </summary>
    Private BordColor As Color = Color.Black
    <EditorBrowsable(EditorBrowsableState.Never)>
    <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property BorderColor() As Color
        Get
            Return BordColor
        End Get
        Set(ByVal value As Color)
            BordColor = value
        End Set
    End Property

    ''' <summary>
    ''' Empty means no side rules. Otherwise it holds a marker until OnPaint replaces it with
    ''' "x1,y1,x2,y2|x1,y1,x2,y2" for the left and right rules.
    ''' </summary>
    Private m_SetLigneAvantApres As String
    <EditorBrowsable(EditorBrowsableState.Never)>
    <Browsable(False)>
    <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property LigneAvantApres() As Boolean
        Get
            Return m_SetLigneAvantApres <> String.Empty
        End Get
        Set(ByVal value As Boolean)
            If value Then
                m_SetLigneAvantApres = "Fillme"
            Else
                m_SetLigneAvantApres = String.Empty
            End If
            Refresh()
        End Set
    End Property

    Private m_AngleTexte As Integer
    <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Public Property TexteRotation() As Integer
        Get
            Return m_AngleTexte
        End Get
        Set(ByVal value As Integer)
            ' Any other angle, e.g. 180 or 45, is stored as 0, which means no rotation.
            If value = 90 Or value = 270 Then
                m_AngleTexte = value
            Else
                m_AngleTexte = 0
            End If
            Refresh()
        End Set
    End Property


    ''' <summary>
    ''' Gives the rule coordinates once a paint has run with the rules on, the marker before that,
    ''' and an empty string when the rules are off.
    ''' </summary>
    Public Function GetLigneAvantApres() As String
        If m_SetLigneAvantApres <> String.Empty Then
            Return m_SetLigneAvantApres
        End If
        Return String.Empty
    End Function


    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
        '--- Rotation 
        Dim Msw = Me.Width
        Dim msh = Me.Height

        If m_AngleTexte = 90 Then
            ' Moving the origin to the right edge and rotating 90 degrees clockwise maps the
            ' rotated frame onto the control with width and height swapped; e.g. a 20x100 label
            ' draws into a 100x20 frame.
            e.Graphics.TranslateTransform(Me.Width, 0)
            e.Graphics.RotateTransform(m_AngleTexte)
            Msw = Me.Height
            msh = Me.Width
        ElseIf m_AngleTexte = 270 Then
            ' Rotating by 270 and then shifting left by the height lands the same swapped frame on
            ' the control, with text reading bottom to top.
            e.Graphics.RotateTransform(m_AngleTexte)
            e.Graphics.TranslateTransform(-Me.Height, 0)
            Msw = Me.Height
            msh = Me.Width
        End If

        '-- BackColor with Alpha transparency
        If BordColor <> Color.Black Then
            Using bm As New Bitmap(Me.Parent.Width, Me.Parent.Height)
                ' Siblings with a higher child index, i.e. behind this label, whose bounds overlap
                ' it are drawn into a parent-sized bitmap from the backmost forward, so nearer
                ' ones cover farther ones.
                For Each o As Control In Me.Parent.Controls.Cast(Of Control).Where(Function(c) Me.Parent.Controls.GetChildIndex(c) > Me.Parent.Controls.GetChildIndex(Me)).Where(Function(c) c.Bounds.IntersectsWith(Me.Bounds)).OrderByDescending(Function(c) Me.Parent.Controls.GetChildIndex(c)).ToList
                    Try
                        o.DrawToBitmap(bm, o.Bounds)
                    Catch ex As Exception
                        BackColor = Color.Red
                    End Try
                Next
                '-- otherwise the image will include the alpha channel of our parent control
                Dim gs = e.Graphics.Save
                ' Resetting the transform places the bitmap in control coordinates even when the
                ' text is rotated. Offsetting by -Left,-Top puts the part under the label at its
                ' origin; e.g. a label at (30,10) draws the bitmap at (-30,-10).
                e.Graphics.ResetTransform()
                e.Graphics.DrawImage(bm, -Left, -Top)
                e.Graphics.Restore(gs)
                ' A BackColor with zero alpha skips the fill, leaving only the sibling image
                ' behind the text.
                If BackColor.A > 0 Then
                    Using p As New SolidBrush(BackColor)
                        e.Graphics.FillRectangle(p, New Rectangle(0, 0, Msw, msh))
                    End Using
                End If

                e.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
                ' Rotated text is drawn with DrawString into the swapped frame; unrotated text
                ' uses the base label paint over the composited background.
                If m_AngleTexte = 90 Or m_AngleTexte = 270 Then
                    Using tb As New SolidBrush(Me.ForeColor)
                        e.Graphics.DrawString(Me.Text, Me.Font, tb, New Rectangle(0, 0, Msw, msh))
                    End Using
                Else
                    MyBase.OnPaint(e)
                End If
                If BordColor <> Color.Black Then
                    Using bp As New Pen(BordColor, 3)
                        e.Graphics.DrawRectangle(bp, New Rectangle(Point.Empty, New Size(Msw - 1, msh - 1)))
                    End Using
                End If
            End Using
        Else
            ' With a black border color the label paints as usual, still under any rotation
            ' transform set above.
            MyBase.OnPaint(e)
        End If


        If m_SetLigneAvantApres <> String.Empty Then
            Try
                Dim format = New StringFormat()
                format.FormatFlags = StringFormatFlags.NoClip Or StringFormatFlags.DisplayFormatControl
                ' The nine TextAlign values map to vertical and horizontal alignment so the
                ' measured text sits where the label drew it.
                Select Case TextAlign
                    Case ContentAlignment.BottomCenter : format.LineAlignment = StringAlignment.Far : format.Alignment = StringAlignment.Center
                    Case ContentAlignment.BottomLeft : format.LineAlignment = StringAlignment.Far : format.Alignment = StringAlignment.Near
                    Case ContentAlignment.BottomRight : format.LineAlignment = StringAlignment.Far : format.Alignment = StringAlignment.Far
                    Case ContentAlignment.MiddleCenter : format.LineAlignment = StringAlignment.Center : format.Alignment = StringAlignment.Center
                    Case ContentAlignment.MiddleLeft : format.LineAlignment = StringAlignment.Center : format.Alignment = StringAlignment.Near
                    Case ContentAlignment.MiddleRight : format.LineAlignment = StringAlignment.Center : format.Alignment = StringAlignment.Far
                    Case ContentAlignment.TopCenter : format.LineAlignment = StringAlignment.Near : format.Alignment = StringAlignment.Center
                    Case ContentAlignment.TopLeft : format.LineAlignment = StringAlignment.Near : format.Alignment = StringAlignment.Near
                    Case ContentAlignment.TopRight : format.LineAlignment = StringAlignment.Near : format.Alignment = StringAlignment.Far
                End Select
                format.SetMeasurableCharacterRanges({New CharacterRange(0, Me.Text.Length)})
                ' The text is measured inside the client rectangle. Lines are drawn from the left
                ' edge to the start of the text and from its end to the right edge, at its
                ' vertical middle.
                Using mf As Font = CType(Me.Font.Clone, Font)
                Dim Regions As Region() = e.Graphics.MeasureCharacterRanges(Me.Text, mf, Me.ClientRectangle, format)
                For Each r As Region In Regions
                    Using p As New Pen(Brushes.Blue, 1)
                    Dim FirstRect As RectangleF = r.GetBounds(e.Graphics)
                    e.Graphics.DrawLine(p, 0, FirstRect.Top + FirstRect.Height / 2, FirstRect.Left, FirstRect.Top + FirstRect.Height / 2)
                    e.Graphics.DrawLine(p, FirstRect.Right, FirstRect.Top + FirstRect.Height / 2, Me.Width, FirstRect.Top + FirstRect.Height / 2)
                    ' The whole text is one character range, so one region comes back; e.g. text
                    ' from x 40 to 80 with its middle at y 12 in a 120-wide label stores
                    ' "0,12,40,12|80,12,120,12".
                    m_SetLigneAvantApres = 0 & "," & (FirstRect.Top + FirstRect.Height / 2) & "," & FirstRect.Left & "," & (FirstRect.Top + FirstRect.Height / 2) & "|" & FirstRect.Right & "," & (FirstRect.Top + FirstRect.Height / 2) & "," & Me.Width & "," & (FirstRect.Top + FirstRect.Height / 2)
                    End Using
                Next
                End Using
            Catch ex As Exception

            End Try
        End If

    End Sub
End Class
