' A numeric text box that the DataGridView can host as a cell editor through
' IDataGridViewEditingControl. The grid pushes cell style and value into it and reads the value
' back as a string. Value changes mark the control changed and the grid's current cell dirty,
' while text changes write straight into the grid's current cell. The grid must assign
' EditingControlDataGridView before any value or text change, since both handlers dereference it.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing

Class NumboxControlEdit
    Inherits EvrorenNumbox

    Implements IDataGridViewEditingControl

    Private DataGridViewControl As DataGridView

    Private rowIndexNum As Integer

    Private valueIsChanged As Boolean = False

    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Records the change for EditingControlValueChanged and flags the grid's current cell as dirty
    ''' before the base class handles the change.
    ''' </summary>
    Protected Overrides Sub onValueChange()
        valueIsChanged = True
        EditingControlDataGridView.NotifyCurrentCellDirty(True)
        MyBase.onValueChange()
    End Sub

    ''' <summary>
    ''' Left empty: the GotFocus handler below does the selecting.
    ''' </summary>
    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements System.Windows.Forms.IDataGridViewEditingControl.PrepareEditingControlForEdit
    End Sub

    Public ReadOnly Property EditingPanelCursor() As System.Windows.Forms.Cursor Implements System.Windows.Forms.IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return MyBase.Cursor
        End Get
    End Property

#Region "IDataGridViewEditingControl interface"

    Public Function EditingControlWantsInputKey( _
           ByVal key As System.Windows.Forms.Keys, _
           ByVal DataGridViewWantsInputKey As Boolean) As Boolean _
           Implements System.Windows.Forms.IDataGridViewEditingControl. _
           EditingControlWantsInputKey

        ' Left and Right stay with the control while the caret can still move inside the text, and
        ' pass to the grid at the edges. For example, if the grid wants the key (True) and the
        ' caret is at 3 of 5 characters, the flag flips to False and the function returns True.
        ' Other keys go to the control only when the grid does not want them.
        Select Case key
            Case Keys.Left
                If (Me.SelectionStart + Me.SelectionLength) > 0 Then
                    DataGridViewWantsInputKey = Not DataGridViewWantsInputKey
                End If
                Exit Select
            Case Keys.Right
                If Me.SelectionStart < Me.TextLength Then
                    DataGridViewWantsInputKey = Not DataGridViewWantsInputKey
                End If
                Exit Select
        End Select

        Return Not DataGridViewWantsInputKey
    End Function

    Public Function GetEditingControlFormattedValue(ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts) _
        As Object Implements System.Windows.Forms.IDataGridViewEditingControl.GetEditingControlFormattedValue

        ' Same string as the EditingControlFormattedValue getter, whatever the error context.
        Return Me.Value.ToString()
    End Function

    Public Sub ApplyCellStyleToEditingControl(ByVal DataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle) _
        Implements System.Windows.Forms.IDataGridViewEditingControl.ApplyCellStyleToEditingControl

        Me.Font = DataGridViewCellStyle.Font
        Me.ForeColor = DataGridViewCellStyle.ForeColor
        Me.BackColor = DataGridViewCellStyle.BackColor

    End Sub

    Public Property EditingControlDataGridView() As System.Windows.Forms.DataGridView Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return DataGridViewControl
        End Get
        Set(ByVal value As System.Windows.Forms.DataGridView)
            DataGridViewControl = value
        End Set
    End Property

    Public Property EditingControlFormattedValue() As Object Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return Me.Value.ToString()
        End Get
        Set(ByVal value As Object)
            ' If ToString throws, as it does for Nothing, the box shows "0" instead.
            Try
                Text = value.ToString()
            Catch
                Text = "0"
            End Try
        End Set
    End Property

    Public Property EditingControlRowIndex() As Integer Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return rowIndexNum
        End Get
        Set(ByVal value As Integer)
            rowIndexNum = value
        End Set
    End Property

    Public Property EditingControlValueChanged() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return valueIsChanged
        End Get
        Set(ByVal value As Boolean)
            valueIsChanged = value
        End Set
    End Property

    Public Property PermetNegatifControl As Boolean
        Get
            Return AllowNegative
        End Get
        Set(value As Boolean)
            AllowNegative = value
        End Set
    End Property

    ''' <summary>
    ''' False keeps the editor's bounds fixed when the value changes.
    ''' </summary>
    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return False
        End Get
    End Property

#End Region

    Public Property SymbolBeforeControl() As String
        Get
            Return SymbolBefore
        End Get
        Set(value As String)
            SymbolBefore = value
        End Set
    End Property


    ''' <summary>
    ''' Selects the whole number on focus, then clears SelectAllOnFocus on the base control.
    ''' </summary>
    Private Sub NumboxControlEdit_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        Me.SelectAll()
        SelectAllOnFocus = False
    End Sub

    Private Sub NumboxControlEdit_TextChanged(sender As Object, e As System.EventArgs) Handles Me.TextChanged

        ' Blank or whitespace-only text stores DBNull in the cell and skips the integer conversion
        ' below.
        If MyBase.Text.Trim = "" Then
            EditingControlDataGridView.CurrentCell.Value = DBNull.Value
            Exit Sub
        End If


        ' With no decimal places the cell gets an Int32; for example, Value 12 is stored as 12.
        ' Other precisions leave the cell value untouched here.
        If DecimalPrecision = 0 Then
            EditingControlDataGridView.CurrentCell.Value = Convert.ToInt32(Me.Value)
        End If

    End Sub

End Class
