' Keeps one tracked child radio button in step with two bindable values. A CheckedChanged handler
' is attached to each radio child as it is added and detached when it is removed; it records the
' newly checked child and raises the notifications. The two setters work the other way: they check
' the matching child, so that same handler reports the change, except that clearing with -1
' notifies directly. While nothing is tracked, the getters return -1 and an empty string.
Imports System.ComponentModel

''' <summary>
''' GroupBox that tracks which child EvrorenRadioButton is checked and exposes its NumValue or
''' StringValue for data binding. Each new selection raises PropertyChanged for both values, then
''' CheckValueChanged.
''' </summary>
Public Class EvrorenGroupRadioBox
    Inherits GroupBox
    Implements INotifyPropertyChanged
    Public Event CheckValueChanged As EventHandler
    ''' <summary>
    ''' The child last seen checked; Nothing until one is checked or after the numeric setter
    ''' receives -1.
    ''' </summary>
    Private m_SelectedRadionButton As EvrorenRadioButton
#Region "NotifyPropertyChanged"
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Private Sub NotifyPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub
#End Region


    Public Property SelectedRadionButtonNumValue() As Integer
        Get
            If IsNothing(m_SelectedRadionButton) Then Return -1
            Return m_SelectedRadionButton.NumValue
        End Get
        Set(ByVal value As Integer)
            ' -1 unchecks every child and clears the selection. Otherwise the first child with a
            ' matching NumValue is checked. If nothing matches, the current state is left as is.
            ' Checking a button fires EnfantCheckChange, which raises the change events. Clearing
            ' raises them here.
            Dim hadSelection As Boolean = Not IsNothing(m_SelectedRadionButton)
            For i As Integer = 0 To Me.Controls.Count - 1
                If TypeOf (Me.Controls.Item(i)) Is EvrorenRadioButton Then
                    Dim childRadio = DirectCast(Me.Controls.Item(i), EvrorenRadioButton)
                    ' With -1 no child matches and Exit For is never reached, so every radio child
                    ' is unchecked; e.g. three children are all set to unchecked.
                    If value = -1 Then
                        m_SelectedRadionButton = Nothing
                        childRadio.Checked = False
                    ElseIf childRadio.NumValue = value Then
                        m_SelectedRadionButton = childRadio
                        m_SelectedRadionButton.Checked = True
                        Exit For
                    End If
                End If
            Next
            ' Unchecking raises nothing through EnfantCheckChange, so the events are raised here,
            ' and only when a selection existed; setting -1 twice notifies once.
            If value = -1 AndAlso hadSelection Then
                NotifyPropertyChanged("SelectedRadionButtonNumValue")
                NotifyPropertyChanged("SelectedRadionButtonStringValue")
                RaiseEvent CheckValueChanged(Me, Nothing)
            End If
        End Set
    End Property

    <Bindable(True), Description("StringValue du RadioButton sélectionné."),
    Category("Properties"), Browsable(True)>
    Public Property SelectedRadionButtonStringValue() As String
        Get
            If IsNothing(m_SelectedRadionButton) Then Return ""
            Return m_SelectedRadionButton.StringValue
        End Get
        Set(ByVal value As String)
            ' There is no clearing value here: an unmatched string leaves the selection and the
            ' checks as they are.
            For i As Integer = 0 To Me.Controls.Count - 1
                If TypeOf (Me.Controls.Item(i)) Is EvrorenRadioButton Then
                    Dim childRadio = DirectCast(Me.Controls.Item(i), EvrorenRadioButton)
                    If childRadio.StringValue = value Then
                        m_SelectedRadionButton = childRadio
                        m_SelectedRadionButton.Checked = True
                        Exit For
                    End If
                End If
            Next
        End Set
    End Property


    Public ReadOnly Property GetSelectedControl() As EvrorenRadioButton
        Get
            If IsNothing(m_SelectedRadionButton) Then Return Nothing
            Return m_SelectedRadionButton
        End Get
    End Property

    Private Sub EnfantCheckChange(ByVal sender As Object, ByVal e As EventArgs)
        ' Only a child turning checked counts. When checking one child unchecks another, the
        ' unchecked sender is ignored, so one change raises the events once.
        If DirectCast(sender, EvrorenRadioButton).Checked Then
            m_SelectedRadionButton = sender
            NotifyPropertyChanged("SelectedRadionButtonNumValue")
            NotifyPropertyChanged("SelectedRadionButtonStringValue")
            RaiseEvent CheckValueChanged(Me, Nothing)
        End If
    End Sub

    Private Sub EvrorenGroupRadioBox_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' Wiring happens per child as it enters Controls, so buttons added by the designer or at
        ' run time both feed this box.
        If TypeOf e.Control Is EvrorenRadioButton Then
            AddHandler DirectCast(e.Control, EvrorenRadioButton).CheckedChanged, AddressOf EnfantCheckChange
        End If
    End Sub

    Private Sub EvrorenGroupRadioBox_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlRemoved
        If TypeOf e.Control Is EvrorenRadioButton Then
            ' Detaching stops a removed button from changing this box's selection through later
            ' checks.
            RemoveHandler DirectCast(e.Control, EvrorenRadioButton).CheckedChanged, AddressOf EnfantCheckChange
        End If
    End Sub


    Private Sub EvrorenGroupRadioBox_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Drops the reference to the tracked child when the box is disposed.
        If Not IsNothing(m_SelectedRadionButton) Then
            m_SelectedRadionButton = Nothing
        End If
    End Sub
End Class
