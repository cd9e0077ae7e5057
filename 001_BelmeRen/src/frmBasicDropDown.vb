''' <summary>
''' Modal dialog that shows a question above a combo box bound to a DataTable the caller supplies.
''' After it closes with OK, the caller reads SelectedValue for the value-member column or
''' SelectedRow for the whole chosen row.
''' </summary>
Public Class frmBasicDropDown
    Private m_Question As String = String.Empty
    Private m_Titre As String = String.Empty
    Public ReadOnly Property SelectedValue As Object
        Get
            Return cboList.SelectedValue
        End Get
    End Property
    Public ReadOnly Property SelectedRow As DataRow
        Get
            ' Items of a combo bound to a DataTable are DataRowView objects; with no selection,
            ' SelectedItem is Nothing and reading Row raises an exception.
            Return CType(cboList.SelectedItem, DataRowView).Row
        End Get
    End Property
    Public Sub New(ByRef questionText As String, ByRef dropdownDataSource As DataTable, ByVal dropdownDisplayText As String, ByVal dropDownValueMember As String, Optional ByRef TitreText As String = "")
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation après l'appel InitializeComponent().
        lblQuestion.Text = questionText
        m_Question = questionText
        m_Titre = TitreText
        If Not String.IsNullOrEmpty(TitreText) Then Me.Text = TitreText
        cboList.DisplayMember = dropdownDisplayText
        cboList.ValueMember = dropDownValueMember
        ' DataSource is assigned after DisplayMember and ValueMember so the items bind with those
        ' columns already set.
        cboList.DataSource = dropdownDataSource
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
