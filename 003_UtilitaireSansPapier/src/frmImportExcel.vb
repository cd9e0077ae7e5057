' Lets a user import an insurer's Excel report: the form lists active insurers, picks a file,
' reads its first sheet into a data table and passes it to the import routine matching the chosen
' insurer's key. Choosing a file sets the path, and the path's text change enables Import only
' when that file exists. An import click converts the sheet, dispatches on the combo value, shows
' a message for the returned code, then clears both text boxes. The user given to the constructor
' supplies the ID recorded with each import.
Imports BelmeRen
Imports Microsoft.Office.Interop
Imports MySql.Data.MySqlClient

Public Class frmImportExcel

    ''' <summary>
    ''' The user is stored before the designer runs so the import handlers always find it set.
    ''' </summary>
    Public Sub New(ByRef user As cEmployee)
        m_user = user
        InitializeComponent()
        SetLogParameter()
    End Sub

    Public Overrides Sub SetLogParameter()
        MyBase.SetLogParameter()
        LogInformation.Initialize()
    End Sub

    Private Sub frmImportExcel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadAssureur()
    End Sub

    Private Sub LoadAssureur()
        ' Only insurers flagged active are offered; their key drives the dispatch in the import
        ' click.
        Dim q As String = "SELECT PKConciliationAssureur, NomAssu
FROM ConciliationAssureur
WHERE Actif"

        ' Display and value members are set before the data source so the binding picks them up
        ' when rows arrive.
        cbAssureur.DisplayMember = "NomAssu"
        cbAssureur.ValueMember = "PKConciliationAssureur"
        cbAssureur.DataSource = BelmeRen.mEvroren.G_DBConnection.GetDataTable(q, False)

    End Sub

    Private Sub btImport_Click(sender As Object, e As EventArgs) Handles btImport.Click
        btImport.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Dim myDT As cEvrorenDataTable = Nothing
        ' Any failure while reading the workbook is turned into a null table, which leads to the
        ' "cannot read" message below.
        Try
            myDT = ExcellToDatatable()
        Catch ex As Exception
            myDT = Nothing
        End Try
        If Not IsNothing(myDT) Then
            Dim result As Integer
            ' Keys 1 to 4 each map to one insurer-specific import; any other key gives -1.
            Select Case cbAssureur.SelectedValue
                Case 1              'Unique
                    result = excelAssureurDocoder.ImportUniqueFile(myDT, m_user.ID, txtNomDocument.Text, txtPath.Text)
                Case 2              'Intact
                    result = (excelAssureurDocoder.ImportIntactFile(myDT, m_user.ID, txtNomDocument.Text, txtPath.Text))
                Case 3              'Economical
                    result = (excelAssureurDocoder.ImportEconomicalFile(myDT, m_user.ID, txtNomDocument.Text, txtPath.Text))
                Case 4              'Novapro
                    result = (excelAssureurDocoder.ImportNovaproFile(myDT, m_user.ID, txtNomDocument.Text, txtPath.Text))
                Case Else
                    result = -1
            End Select

            ' Code -1 shows nothing, whether the key was unknown or the import raised an error.
            Select Case result
                Case -1     'Exception lancé
                Case 0      'Colonne manquante
                    MsgBox("Colonne manquante. Contacter Evroren")
                Case 1      'OK
                    MsgBox("Importation terminé")

            End Select
        Else        'MyDT is nothing
            MsgBox("Impossible de lire le document.")
        End If

        txtPath.Text = ""
        txtNomDocument.Text = ""
        Me.Cursor = Cursors.Default
        ' The path was just cleared, so this always leaves Import disabled until a new existing
        ' file is chosen.
        btImport.Enabled = Not txtPath.Text = "" AndAlso System.IO.File.Exists(txtPath.Text)


    End Sub

    ''' <summary>
    ''' Reads the used range of the first sheet, uses the first row with a non-empty cell as column
    ''' headers and copies each later row by position; Excel is closed even when reading fails.
    ''' </summary>
    Private Function ExcellToDatatable() As cEvrorenDataTable
        Dim oExcel As New Microsoft.Office.Interop.Excel.Application
        Dim oBooks As Microsoft.Office.Interop.Excel.Workbook
        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim oRange As Microsoft.Office.Interop.Excel.Range
        Dim myValues(,) As Object
        Dim rw As Integer
        Dim cl As Integer
        Try
        'Import de l'excel
        oBooks = oExcel.Workbooks.Open(txtPath.Text)
        oSheet = oBooks.Sheets(1)
        oRange = oSheet.UsedRange
        myValues = oRange.Value(Excel.XlRangeValueDataType.xlRangeValueDefault)

        'Transfert dans un datatable
        Dim myDt As cEvrorenDataTable = New cEvrorenDataTable
        Dim columnsAdded As Boolean = False
        ' The range value array is 1-based in both dimensions, so row 1 and column 1 are the first
        ' cells.
        For rw = 1 To myValues.GetLength(0)
            Dim dr As Data.DataRow
            If columnsAdded Then
                ' If the sheet is wider than the headers found, some header cells were empty, so
                ' the headers are dropped and this row is read as the header row instead.
                If myValues.GetLength(1) > myDt.Columns.Count Then
                    myDt.Columns.Clear()
                    columnsAdded = False
                Else
                    dr = myDt.NewRow
                End If
            End If
            For cl = 1 To myValues.GetLength(1)
                If columnsAdded Then        'Columns already added, add a new loaded row
                    dr.Item(cl - 1) = myValues(rw, cl)
                Else
                    If Not IsNothing(myValues(rw, cl)) Then       'add a new datatable column 
                        ' A header text already taken gives a column with a default name.
                        myDt.Columns.Add(If(myDt.Columns.Contains(myValues(rw, cl).ToString), "", myValues(rw, cl)))
                    End If
                End If
            Next
            If myDt.Columns.Count > 0 Then
                columnsAdded = True
            End If
            If Not IsNothing(dr) Then
                myDt.Rows.Add(dr)
            End If
        Next

        Return myDt
        Finally
            ' Closing the workbook and quitting Excel here stops the Excel process staying open
            ' after an error, which then reaches the caller.
            If Not IsNothing(oBooks) Then oBooks.Close()
            oExcel.Quit()
        End Try
    End Function

    Private Sub btCancel_Click(sender As Object, e As EventArgs) Handles btCancel.Click
            Me.Close()
    End Sub

    Private Sub txtPath_TextChanged(sender As Object, e As EventArgs) Handles txtPath.TextChanged
        btImport.Enabled = False
        ' Import is enabled only for a non-empty path to an existing file.
        If Not txtPath.Text.ToString = "" AndAlso System.IO.File.Exists(txtPath.Text) Then
            btImport.Enabled = True
        End If
    End Sub

    Private Sub btBrowse_Click(sender As Object, e As EventArgs) Handles btBrowse.Click
        Dim result = ofdExcel.ShowDialog()
        If result = DialogResult.OK Then
            txtPath.Text = ofdExcel.FileName
        End If

    End Sub
End Class
