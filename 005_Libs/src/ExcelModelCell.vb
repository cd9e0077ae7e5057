' Holds one mapped Excel cell and turns its raw text into a database value. When the type names a
' table, column and validation column and the text is non-empty, GetValue looks the text up in the
' validation table, optionally narrowed by other cells' values. Otherwise it returns the raw text.
' GetExcelColumnName maps a column number to a letter through a code table.
Imports MySql.Data.MySqlClient

Public Class ExcelModelCell
    Public Property ExcelSheet As String
    Public Property ExcelRow As Integer
    Public Property ExcelColumn As Integer
    Public Property ExcelColumnAsString As String
    Public Property FKExcelModelColumnType As Integer
    Public Property Value As String
    Public Property ExcelModelColumnType As ExcelModelCellType

    ''' <summary>
    ''' Template for each extra condition built by the dependent GetValue, producing for example Col
    ''' = '3'.
    ''' </summary>
    Const AdditionnalWhereStyle As String = "{0} = '{1}'"
    Public Function GetExcelColumnName(ByRef connexion As BelmeRen.cConnectDatabase) As String
        Return GetExcelColumnName(connexion, Me)
    End Function

    Public Shared Function GetExcelColumnName(ByRef connexion As BelmeRen.cConnectDatabase, ByVal colunm As ExcelModelCell) As String
        Return GetExcelColumnName(connexion, colunm.ExcelColumn)
    End Function

    ''' <summary>
    ''' Reads DescFR for the code equal to the column number in group GroupColumnExcel and keeps
    ''' only its first character. When no text comes back, the character array is empty and indexing
    ''' it throws.
    ''' </summary>
    Public Shared Function GetExcelColumnName(ByRef connexion As BelmeRen.cConnectDatabase, ByVal colunm As Integer) As String
        Return CStr(connexion.GetDataScalar(String.Format("SELECT DescFR FROM EvrorenPublic.CodeNonCSIO WHERE Groupe ='GroupColumnExcel' AND Code = '{0}';", colunm.ToString()), String.Empty).ToString().ToCharArray()(0))
    End Function

    Public Shared Function GetValue(connexion As BelmeRen.cConnectDatabase, ByVal excelModelCell As ExcelModelCell) As String

        ' TableName and TableColumn only gate the lookup. The query itself uses the Validation*
        ' properties.
        If Not String.IsNullOrEmpty(excelModelCell.ExcelModelColumnType.TableColumn) AndAlso
            Not String.IsNullOrEmpty(excelModelCell.ExcelModelColumnType.TableName) AndAlso
            Not String.IsNullOrEmpty(excelModelCell.ExcelModelColumnType.ValidationColumn) AndAlso
            Not String.IsNullOrEmpty(excelModelCell.Value) Then

            Return connexion.GetDataScalar(String.Format("SELECT {0} FROM {1} WHERE {2} = '{3}'",
                                                        excelModelCell.ExcelModelColumnType.ValidationColumnData,
                                                        excelModelCell.ExcelModelColumnType.ValidationTable,
                                                        excelModelCell.ExcelModelColumnType.ValidationColumn,
                                                        MySqlHelper.EscapeString(excelModelCell.Value)), String.Empty).ToString()
        End If

        ' With no lookup, the raw Excel text is returned unchanged, so an empty cell yields its
        ' empty value.
        Return excelModelCell.Value
    End Function

    Public Shared Function GetValue(connexion As BelmeRen.cConnectDatabase, ByVal excelModelCell As ExcelModelCell, ParamArray dependOnExcelIntegrationDatabaseValue As String()) As String

        If Not String.IsNullOrEmpty(excelModelCell.ExcelModelColumnType.TableColumn) AndAlso
           Not String.IsNullOrEmpty(excelModelCell.ExcelModelColumnType.TableName) AndAlso
           Not String.IsNullOrEmpty(excelModelCell.ExcelModelColumnType.ValidationColumn) AndAlso
           Not String.IsNullOrEmpty(excelModelCell.Value) Then

            Dim additionnalWhere As New List(Of String)

            ' Each dependency value i pairs with DependsOnCurrentTableChecks(i), so more values
            ' than checks throws. A Nothing value becomes an empty string before escaping.
            For i = 0 To dependOnExcelIntegrationDatabaseValue.Count - 1
                additionnalWhere.Add(String.Format(AdditionnalWhereStyle,
                                                  excelModelCell.ExcelModelColumnType.DependsOnCurrentTableChecks(i),
                                                  MySqlHelper.EscapeString(If(dependOnExcelIntegrationDatabaseValue(i), String.Empty))))
            Next

            ' Example: ValidationColumnData ID, ValidationTable Ville, ValidationColumn Nom, Value
            ' Paris and one check Pays = '3' give SELECT ID FROM Ville WHERE Nom = 'Paris' AND
            ' Pays = '3'. With no dependencies the trailing part is empty.
            Dim query = String.Format("SELECT {0} FROM {1} WHERE {2} = '{3}' {4}",
                                      excelModelCell.ExcelModelColumnType.ValidationColumnData,
                                      excelModelCell.ExcelModelColumnType.ValidationTable,
                                      excelModelCell.ExcelModelColumnType.ValidationColumn,
                                      MySqlHelper.EscapeString(excelModelCell.Value),
                                      If(additionnalWhere.Any, "AND " & String.Join(" AND ", additionnalWhere), String.Empty).ToString())

            Return connexion.GetDataScalar(query, String.Empty).ToString()
        End If

        Return excelModelCell.Value
    End Function

End Class
