''' <summary>
''' A check box that keeps Checked in step with an integer view and a string view, so either can be
''' data-bound. Writing NumValue or StringValue sets Checked. A change to Checked from elsewhere
''' writes 1/"1" or 0/"0" into both views and raises PropertyChanged for both, so a binding can push
''' the value back. m_InternalModify stops these updates from echoing into each other.
''' </summary>
Public Class EvrorenCheckBox
    Inherits CheckBox
    Implements System.ComponentModel.INotifyPropertyChanged

    Private m_NumValue As Integer = 0
    Private m_StringValue As String = "0"
    Private m_InternalModify As Boolean = False  ' Ces boolean sert a permettre l'update propre

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Property MyStatus As e_ControlStatus
    Public Property MyDefaultColors As System.Drawing.Color
    Public Property dataColumnName As String

    Property NumValue As Integer
        Set(ByVal value As Integer)
            m_NumValue = value
            If Not m_InternalModify Then
                m_InternalModify = True
                ' Any non-zero number, e.g. 5 or -1, checks the box; only 0 clears it.
                If Not m_NumValue = 0 Then
                    Me.Checked = True
                Else
                    Me.Checked = False
                End If
                m_InternalModify = False
            End If
        End Set
        Get
            Return Me.m_NumValue
        End Get
    End Property

    Property StringValue As String
        Set(ByVal value As String)
            m_StringValue = value
            If Not m_InternalModify Then
                m_InternalModify = True
                ' Nothing, "0", empty text and "false" in any casing clear the box. Any other
                ' text, e.g. "1" or "yes", checks it.
                If IsNothing(m_StringValue) Then
                    Me.Checked = False
                ElseIf m_StringValue = "0" Or m_StringValue.ToLower = "false" Or m_StringValue.ToLower = "" Then
                    Me.Checked = False
                Else
                    Me.Checked = True
                End If
                m_InternalModify = False
            End If
        End Set
        Get
            Return Me.m_StringValue
        End Get
    End Property

    Public Sub SetDatabindings(ByVal PorpertyName As String, ByVal Datasource As Object, ByVal Datamember As String)
        If Not IsNothing(Me.DataBindings) Then
            ' All earlier bindings are removed, including those on other properties, so this one
            ' is the only binding left.
            Me.DataBindings.Clear()
        End If
        ' The binding formats values and writes back on each property change, so a click reaches
        ' the source at once through the PropertyChanged events raised in CheckChanged. The last
        ' argument is the value the control gets when the source holds a null.
        Dim MyBind As New System.Windows.Forms.Binding(PorpertyName, Datasource, Datamember, True, DataSourceUpdateMode.OnPropertyChanged, 0)
        ' A null coming from the control is stored in the source as 0.
        MyBind.DataSourceNullValue = 0
        Me.DataBindings.Add(MyBind)
    End Sub

    ''' <summary>
    ''' When a NumValue or StringValue setter changed Checked, the flag is already set and this
    ''' handler does nothing.
    ''' </summary>
    Public Sub CheckChanged() Handles Me.CheckedChanged
        If Not m_InternalModify Then
            m_InternalModify = True
            If Me.Checked Then
                m_NumValue = 1
                ' The flag is set, so this setter only stores the text and does not touch Checked
                ' again.
                Me.StringValue = "1"
            Else
                m_NumValue = 0
                Me.StringValue = "0"
            End If
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("NumValue"))
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("StringValue"))
        End If
        ' This reset sits outside the If, so a nested call from a setter also clears the flag.
        m_InternalModify = False
    End Sub

    Private Sub EvrorenCheckBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        Me.ForeColor = System.Drawing.Color.DarkBlue
        ' Both focus handlers rebuild the font as Regular, so any bold or italic style is dropped
        ' on the first focus change.
        Me.Font = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Regular)
    End Sub

    Private Sub EvrorenCheckBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        Me.ForeColor = Me.MyDefaultColors
        Me.Font = New Font(Me.Font.Name, Me.Font.Size, FontStyle.Regular)
    End Sub

    Sub New()
        Me.MyStatus = e_ControlStatus.Normal
        Me.MyDefaultColors = Me.ForeColor
    End Sub


End Class
