''' <summary>
''' A radio button that carries a spare number and string alongside its check state, and can save
''' and restore its colours and font style as comma-separated text. Focus handlers turn the text
''' dark blue on entry and back to MyDefaultColors on exit, first taken from ForeColor in the
''' constructor. SetDatabindings replaces every existing binding with one that writes back on each
''' property change.
''' </summary>
Public Class EvrorenRadioButton
    Inherits RadioButton


#Region "Properties"
    Private m_NumValue As Integer = 0
    Private m_StringValue As String = "0"

    Private m_InternalModify As Boolean = False

    Public Property MyDefaultColors As Color

    Private _MyStatus As e_ControlStatus = e_ControlStatus.Normal

    Public Property MyStatus() As e_ControlStatus
        Get
            Return _MyStatus
        End Get
        Set(ByVal value As e_ControlStatus)
            _MyStatus = value
        End Set
    End Property

    Public Property ForeColorString() As String
        Get
            ' Five fields are written: alpha, red, green, blue and the style as an integer, so
            ' opaque red in bold gives "255,255,0,0,1".
            Return ForeColor.A.ToString & "," & ForeColor.R.ToString & "," & ForeColor.G.ToString & "," & ForeColor.B.ToString & "," & CInt(Font.Style)
        End Get
        Set(ByVal value As String)
            If Not IsNothing(value) Then
                Dim SSplit As String = value
                Dim JSplit() As String
                JSplit = SSplit.Split(",")

                ' Colour changes only with at least four fields; fewer leave ForeColor as it is.
                If JSplit.Length > 3 Then
                    ForeColor = Color.FromArgb(CInt(JSplit(0)), CInt(JSplit(1)), CInt(JSplit(2)), CInt(JSplit(3)))
                End If

                ' A fifth field rebuilds the font with the same name and size, so this setter
                ' reads back what the getter writes.
                If JSplit.Length > 4 Then
                    Font = New Font(Font.Name, Font.Size, CType(CInt(JSplit(4)), FontStyle))
                End If

            End If

        End Set
    End Property
    Public Property BackColorString() As String
        Get
            ' Only the four ARGB fields, with no font style.
            Return BackColor.A.ToString & "," & BackColor.R.ToString & "," & BackColor.G.ToString & "," & BackColor.B.ToString
        End Get
        Set(ByVal value As String)
            If Not IsNothing(value) Then
                Dim SSplit As String = value
                Dim JSplit() As String
                JSplit = SSplit.Split(",")

                If JSplit.Length > 3 Then
                    BackColor = Color.FromArgb(CInt(JSplit(0)), CInt(JSplit(1)), CInt(JSplit(2)), CInt(JSplit(3)))
                End If
            End If

        End Set
    End Property
    Public Property NumValue() As Integer
        Get
            Return m_NumValue
        End Get
        Set(ByVal value As Integer)
            m_NumValue = value
        End Set
    End Property
    Public Property StringValue() As String
        Get
            Return m_StringValue
        End Get
        Set(ByVal value As String)
            m_StringValue = value
        End Set
    End Property

#Region "databinds"
    Public Sub SetDatabindings(ByVal PorpertyName As String, ByVal Datasource As Object, ByVal Datamember As String)
        If Not IsNothing(DataBindings) Then
            ' This drops the control's bindings for every property, so only the latest call's
            ' binding survives.
            DataBindings.Clear()
        End If
        Dim t As Binding = New Binding(PorpertyName, Datasource, Datamember, True, DataSourceUpdateMode.OnPropertyChanged, 0)
        DataBindings.Add(t)
    End Sub
#End Region

#End Region


#Region "EventHandler"
    Private Sub EvrorenCheckBox_GotFocus(sender As Object, e As EventArgs) Handles MyBase.GotFocus
        ForeColor = Color.DarkBlue
        Font = New Font(Font.Name, Font.Size, FontStyle.Regular)
    End Sub

    Private Sub EvrorenCheckBox_LostFocus(sender As Object, e As EventArgs) Handles MyBase.LostFocus
        ' Regular style on both focus changes discards any style set through ForeColorString.
        ForeColor = MyDefaultColors
        Font = New Font(Font.Name, Font.Size, FontStyle.Regular)
    End Sub

#End Region

#Region "Initialisation Code"
    Public Sub New()
        ' Properties assigned after construction have not run yet, so this captures the base
        ' control's initial ForeColor.
        MyDefaultColors = ForeColor
    End Sub

#End Region
End Class
