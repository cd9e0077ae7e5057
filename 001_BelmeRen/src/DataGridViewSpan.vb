Imports System.Windows.Forms

Partial Public Class DataGridViewSpan

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.new()

        'This call is required by the Windows.Forms Class Composition Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

#Region "Spaning"

    ''' <summary>
    ''' Rebuilds the whole grid from the table; columns and rows from an earlier call are dropped.
    ''' </summary>
    Public Sub DGVDatabindWithSpan(dt As DataTable, ByRef visibleField As List(Of String), ByRef user As cEmployee)
        SetDGVDatabind(dt, visibleField, user)
    End Sub

    ''' <summary>
    ''' Uses the view's underlying table, so its row filter and sort are not applied.
    ''' </summary>
    Public Sub DGVDatabindWithSpan(dt As DataView, ByRef visibleField As List(Of String), ByRef user As cEmployee)
        SetDGVDatabind(dt.Table, visibleField, user)
    End Sub

    ''' <summary>
    ''' The table needs at least one column and "PutInOne" and "PutInOneText" columns whenever it
    ''' has rows.
    ''' </summary>
    Private Sub SetDGVDatabind(dt As DataTable, ByRef visibleField As List(Of String), ByRef user As cEmployee)

        Columns.Clear()
        Rows.Clear()


        'Load all Columns
        For Each dtColumn As DataColumn In dt.Columns

            ' Boolean and SByte columns become checkboxes; every other type becomes text, and all
            ' start read-only.
            If dtColumn.DataType Is GetType(Boolean) Or dtColumn.DataType Is GetType(SByte) Then
                Dim chkColumn As New SpannedDataGridView.DataGridViewCheckBoxColumnEx
                chkColumn.Name = dtColumn.ColumnName
                chkColumn.ReadOnly = True

                Me.Columns.Add(chkColumn)


            Else

                Dim txtColumn As New SpannedDataGridView.DataGridViewTextBoxColumnEx
                txtColumn.Name = dtColumn.ColumnName
                txtColumn.ReadOnly = True

                Me.Columns.Add(txtColumn)
            End If

        Next

        'Load all Rows
        For indexRow As Integer = 0 To dt.Rows.Count - 1

            Dim row As New DataGridViewRow
            row.CreateCells(Me)

            For indexColumn As Integer = 0 To dt.Columns.Count - 1
                ' Cells hold strings, and the grid is not bound, so edits never reach the table.
                row.Cells(indexColumn).Value = dt.Rows(indexRow).Item(indexColumn).ToString
            Next
            Me.Rows.Add(row)
        Next

        ' ============================ SPANNING THE CELLS ====================================================
        Dim lastRowIndex As Integer = Me.Rows.Count                 ' LAST VALID ROW INDEX

        ' Going bottom-up, each header's checkbox spans down to the header below it. With 6 rows
        ' and headers at 0 and 3: row 3 spans 6-3=3, then row 0 spans 3-0=3.
        For rowIndex As Integer = Me.Rows.Count - 1 To 0 Step -1    ' Processing starts from the last row

            If mEvroren.EvrorenCInt(Me.Rows(rowIndex).Cells("PutInOne").Value, 0) = 1 Then

                ' This cast needs PutInOneText to be a text column.
                Dim spanCellText As SpannedDataGridView.DataGridViewTextBoxCellEx = _
                   CType(Me.Rows(rowIndex).Cells("PutInOneText"), SpannedDataGridView.DataGridViewTextBoxCellEx)

                ' Spans every column but the last, which is left for the group checkbox; with 5
                ' columns it spans 4.
                spanCellText.ColumnSpan = Me.Columns.Count - 1

                spanCellText.Style.Font = New Font(Me.Font, FontStyle.Bold)
                spanCellText.Style.BackColor = Color.FromArgb(224, 224, 224)
                spanCellText = Nothing


                If Me.Columns(Me.Columns.Count - 1).CellType Is GetType(SpannedDataGridView.DataGridViewCheckBoxCellEx) Then
                    ' FINALLY, SPAN THE CELL IN QUESTION TILL THE CURRENT END POINT

                    Dim spanCellState As SpannedDataGridView.DataGridViewCheckBoxCellEx = _
                        CType(Me.Rows(rowIndex).Cells(Me.Columns.Count - 1), SpannedDataGridView.DataGridViewCheckBoxCellEx)

                    spanCellState.RowSpan = lastRowIndex - rowIndex
                    spanCellState.Style.Alignment = DataGridViewContentAlignment.TopCenter
                    lastRowIndex = rowIndex             ' THIS INDEX WILL TRAVERSE UP IN THE LOOP. REACHING TO STARTING POINT
                    spanCellState = Nothing
                End If
            End If

        Next

        ' -------------------------- Made below changes to avoid To be editable by default -----------
        ' if last column is checkbox then setting its readonly property to false so that user can edit it.
        ' as setting grid ReadOnly property to False; not giving the desired result.
        '---------------------------------------------------------------------------------------------

        For Each gridCol As DataGridViewColumn In Me.Columns
            ' Visibility is set after spanning; spans still count hidden columns.
            gridCol.Visible = visibleField.Contains(gridCol.Name)
        Next
        ' Only the final checkbox column becomes editable.
        If Me.Columns(Me.Columns.Count - 1).CellType Is GetType(SpannedDataGridView.DataGridViewCheckBoxCellEx) Then
            Me.Columns(Me.Columns.Count - 1).ReadOnly = False
        End If


    End Sub

#End Region

End Class
