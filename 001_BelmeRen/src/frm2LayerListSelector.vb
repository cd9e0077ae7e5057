' Shows a two-step picker: choosing a row in the filter list narrows the selector list to matching
' rows, and OK closes the dialog only when both lists have a selection. The constructor stores the
' tables and column names, and Load binds the lists to them. After OK, callers read the chosen
' values through the two read-only properties. A flow panel that skips its own background painting
' is also defined here.
Option Explicit On
Option Strict On
Imports System.Data.SqlClient
Public Class frm2LayerListSelector
    Dim FilterColName As String
    Dim FilterValue As String
    Dim FilterDisdlay As String
    Dim SelectValue As String
    Dim SelectDisdlay As String
    Dim FilterFilter As String
    Dim TableFilter As cEvrorenDataTable
    Dim tableSelect As cEvrorenDataTable
    Public Sub New(ByRef user As cEmployee, ByRef TableFilter As cEvrorenDataTable, ByRef tableSelect As cEvrorenDataTable, ByRef TableFilterValue As String, _
                   ByRef TableFilterDisplay As String, ByRef TableFilterColumn As String, ByRef TableSelectValue As String, ByRef TableSelectDisplay As String, ByRef ColFilter As String)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        'Récupération des variables
        FilterColName = TableFilterColumn
        FilterValue = TableFilterValue
        FilterDisdlay = TableFilterDisplay
        SelectValue = TableSelectValue
        SelectDisdlay = TableSelectDisplay
        FilterFilter = ColFilter
        Me.TableFilter = TableFilter
        Me.tableSelect = tableSelect
    End Sub
 
    Private Sub frm2LayerListSelector_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Link to the ListSelctor 
        lbSelector.DataSource = tableSelect.DefaultView
        lbSelector.ValueMember = SelectValue
        lbSelector.DisplayMember = SelectDisdlay
        lbFilter.DataSource = TableFilter
        lbFilter.DisplayMember = FilterDisdlay
        lbFilter.ValueMember = FilterValue
        'Get the Value for the log
        SetLogParameter()
    End Sub
    Public Overrides Sub SetLogParameter()
        MyBase.SetLogParameter()
        LogInformation.Initialize()
    End Sub

    Private Sub lbFilter_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbFilter.SelectedValueChanged
        ' Builds the filter from the filter list's selected row. For example, with FilterFilter
        ' "CatId" and a value of 3 in FilterColName, the filter becomes "CatId = 3". The value is
        ' inserted without quotes.
        CType(lbSelector.DataSource, DataView).RowFilter = FilterFilter & " = " & CType(lbFilter.SelectedItem, DataRowView).Row(FilterColName).ToString
        ' Clears the selection, so a choice made under the previous filter is not returned.
        lbSelector.SelectedIndex = -1
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOk.Click
        If lbFilter.SelectedValue Is Nothing OrElse lbSelector.SelectedValue Is Nothing Then
            MsgBox("Assurez-vous d'avoir choisi de quoi dans les deux listes")
            Exit Sub
        End If
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Public ReadOnly Property GetFilterInfo() As String
        Get
            Return lbFilter.SelectedValue.ToString
        End Get
    End Property
    Public ReadOnly Property GetSelectedInfo() As String
        Get
            ' Returns "-1" when nothing is picked, so callers never get Nothing here.
            If lbSelector.SelectedValue Is Nothing Then
                Return "-1"
            Else
                Return lbSelector.SelectedValue.ToString
            End If
        End Get
    End Property
End Class

Public Class FLPTransparent
    Inherits FlowLayoutPanel

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' Adds an extended window style bit to the base parameters. OnPaintBackground below is
            ' empty, so no background is painted.
            cp.ExStyle = cp.ExStyle Or &H20
            Return cp
        End Get
    End Property

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        ' Do nothing
    End Sub
End Class
