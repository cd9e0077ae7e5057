Partial Class EvrorenDataGridView

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()

        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)

        If Not IsNothing(Comboboxes) Then Comboboxes.Clear()
        If Not IsNothing(HeaderLabels) Then HeaderLabels.Clear()
        If Not IsNothing(HeaderLabelsList) Then HeaderLabelsList.Clear()
        If Not IsNothing(M_ColumnDisplayNames) Then M_ColumnDisplayNames.Clear()

        If Not IsNothing(m_ColoneToCheck) Then m_ColoneToCheck.Clear()
        If Not IsNothing(m_ColoneByGroupe) Then m_ColoneByGroupe.Clear()
        If Not IsNothing(m_ColoneGroupNumber) Then m_ColoneGroupNumber.Clear()

        If Not IsNothing(VisibleColumns) Then VisibleColumns.Clear()

        If Not IsNothing(ColumnSelector) Then
            For Each tsmi As ToolStripMenuItem In ColumnSelector.Items
                RemoveHandler tsmi.Click, AddressOf MenuItemCheckChange
            Next
            ColumnSelector.Items.Clear()
            ColumnSelector.Dispose()
        End If

        Comboboxes = Nothing
        HeaderLabels = Nothing
        HeaderLabelsList = Nothing
        M_ColumnDisplayNames = Nothing

        m_ColoneToCheck = Nothing
        m_ColoneByGroupe = Nothing
        m_ColoneGroupNumber = Nothing

        VisibleColumns = Nothing
        ColumnSelector = Nothing
        ParentForm = Nothing

        If Not IsNothing(components) Then
            components.Dispose()
        End If
        components = Nothing

    End Sub

End Class
