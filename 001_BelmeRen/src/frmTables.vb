''' <summary>
''' Shows a table that failed to save beside the same table read back from the database, with the
''' error in txtMEssage.
''' </summary>
Public Class frmTables
    Inherits Form

    Public txtMEssage As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Top, .Height = 120}

    Public Sub New(ByVal Local As DataTable, ByVal Distant As DataTable)
        Dim Split As New SplitContainer With {.Dock = DockStyle.Fill}
        Split.Panel1.Controls.Add(New DataGridView With {.Dock = DockStyle.Fill, .DataSource = Local})
        Split.Panel2.Controls.Add(New DataGridView With {.Dock = DockStyle.Fill, .DataSource = Distant})
        Controls.Add(Split)
        Controls.Add(txtMEssage)
        Size = New Size(900, 600)
    End Sub
End Class
