' Reads an Excel workbook against a model's column definitions and resolves each cell to a
' database value in two passes. The first pass reads and resolves cells whose type has no
' dependencies. The second pass handles dependent cells, using the DatabaseValue the first pass
' set on the cells they point to.
Imports BelmeRen

Public Class ExcelModel

    Public Shared Function GetDataFromFichier(ByRef connexion As cConnectDatabase, ByVal modelID As Integer, ByVal codeLangue As e_LangueCode, ByVal filePath As String) As List(Of ExcelModelCell)

        Dim processedList = ExcelIntegration.GetListOfColumn(connexion, modelID, codeLangue, True)
        Dim excelWorkbook = ExcelLibrary.SpreadSheet.Workbook.Load(filePath)

        For Each cell In processedList.Where(Function(c) Not c.ExcelModelColumnType.DependsOnColumns.Any())
            cell.Value = ExcelIntegration.GetValueFromWorkBook(excelWorkbook, cell)
            cell.ExcelModelColumnType.DatabaseValue = ExcelModelCell.GetValue(connexion, cell)
        Next

        For Each cell In processedList.Where(Function(c) c.ExcelModelColumnType.DependsOnColumns.Any())
            cell.Value = ExcelIntegration.GetValueFromWorkBook(excelWorkbook, cell)

            Dim paramTable As New List(Of String)

            ' For each dependency index i, every cell whose TableColumn and TableName match
            ' DependsOnColumns(i) and DependsOnTables(i) adds its DatabaseValue. For example, a
            ' dependency on Client.ID matching a cell whose DatabaseValue is "42" yields {"42"}.
            ' These positions line up with DependsOnCurrentTableChecks in GetValue only while each
            ' index matches exactly one cell.
            For i = 0 To cell.ExcelModelColumnType.DependsOnColumns.Count - 1
                For Each processedCell In processedList
                    If processedCell.ExcelModelColumnType.TableColumn = cell.ExcelModelColumnType.DependsOnColumns(i) AndAlso _
                        processedCell.ExcelModelColumnType.TableName = cell.ExcelModelColumnType.DependsOnTables(i) Then

                        paramTable.Add(processedCell.ExcelModelColumnType.DatabaseValue)
                    End If
                Next
            Next

            ' The list is passed as the ParamArray, so an empty list still reaches the dependent
            ' overload and adds no extra condition.
            cell.ExcelModelColumnType.DatabaseValue = ExcelModelCell.GetValue(connexion, cell, paramTable.ToArray())

        Next

        Return processedList
    End Function

End Class
