' Fills the cells of an Excel file from client, client-file and policy records, and creates those
' records from the cells of an uploaded workbook. A stored model maps each sheet, row and column
' to a table column and drives both directions. Each entry point first loads the model's rows into
' the shared m_ListOfModelRow and turns them into ExcelModelCell objects, so that loader must run
' before anything reads the property. Export reads the source rows with parameterized MySQL
' queries, swaps codes for labels through validation tables, and queues one UPDATE per filled cell
' on an ExcelFileConnexion. Import reads and validates every cell, collecting the errors, and only
' when none fail inserts a client, client file and policy, or only a policy, with UI-supplied
' values laid over the sheet's values.
Imports System.Collections.Generic
Imports System.Linq
Imports ExcelLibrary.SpreadSheet
Imports BelmeRen

Partial Public Class ExcelIntegration

#Region "Constants"

    ''' <summary>
    ''' These names are used three ways: as the table in SQL inserts and updates, as the DataSet
    ''' table name that the export fills, and as the value compared with each cell type's TableName
    ''' to send cells to the client, client-file or policy insert.
    ''' </summary>
    Private Const Clients As String = "Clients"
    Private Const Polices As String = "Polices"
    Private Const FicheClientTable As String = "FicheClient"

#End Region

    ''' <summary>
    ''' Holds the joined model rows of the last model loaded.
    ''' GetDataSetOfDataToPushAndListOfModelRow replaces it, GetExcelModelColumn builds cells from
    ''' it, and Export passes it on to pick which tables to read. Being Shared, it is one value for
    ''' all callers and reflects whichever model was loaded most recently.
    ''' </summary>
    Private Shared Property m_ListOfModelRow As cEvrorenDataTable


#Region "Export"

    ''' <summary>
    ''' Works in two phases: each cell's column letter and value are resolved while the source
    ''' DataSet is open, then the file is written. The values are plain strings on the
    ''' ExcelModelCell objects, so they stay usable after the DataSet is disposed.
    ''' </summary>
    Public Shared Sub Export(
                        connexion As cConnectDatabase,
                        modelID As Integer,
                        ficheClient As Integer,
                        noPolice As Integer,
                        fileName As String,
                        codeLangue As e_LangueCode
                        )

        ' Must come before the DataSet is built, because this call is what loads m_ListOfModelRow
        ' for the model.
        Dim ListOfColumn As List(Of ExcelModelCell) = GetListOfColumn(connexion, modelID, codeLangue, True)

        Using dataToPush As DataSet = GetDataSetOfDataToPushFromModelRow(connexion, m_ListOfModelRow, noPolice, ficheClient)
            For Each modelColumn In ListOfColumn
                ' WriteDataToDocument needs the letter to build the cell range.
                modelColumn.ExcelColumnAsString = GetColumnAsString(connexion, modelColumn)
                ' A cell whose table was not read, or whose lookup finds nothing, ends with an
                ' empty value and is skipped when writing.
                modelColumn.Value = GetValueForModelColumn(connexion, modelColumn, dataToPush, codeLangue)
            Next
        End Using

        Using fileConnexion As New ExcelFileConnexion(fileName)
            For Each item In ListOfColumn
                WriteDataToDocument(fileConnexion, item)
            Next

            ' WriteDataToDocument only queues the UPDATE statements and Flush applies them, so
            ' Flush has to run after the last cell is queued and before the connection is
            ' disposed.
            fileConnexion.Flush()
        End Using

    End Sub


    ''' <summary>
    ''' Renvoie la liste des cellules dans une classe objet ayant toutes les informations
    ''' </summary>
    ''' <param name="modelID">Model à remplir</param>
    Public Shared Function GetListOfColumn(
                                    ByRef connexion As cConnectDatabase,
                                    modelID As Integer,
                                    codeLangue As e_LangueCode,
                                    getData As Boolean
                                    ) As List(Of ExcelModelCell)

        ' Loads the model rows into the shared property that GetExcelModelColumn reads next, so
        ' these two calls must stay in this order.
        GetDataSetOfDataToPushAndListOfModelRow(connexion, modelID)

        Return GetExcelModelColumn(connexion, codeLangue)
    End Function


    Private Shared Function GetWhereOfDataToPush(
                                            tableColumn As String,
                                            noPolice As Integer,
                                            fkFicheClient As Integer?,
                                            fkClient As Integer
                                            ) As String
        Dim WhereClauseToReturn As String = String.Empty

        If (tableColumn = Clients) Then
            WhereClauseToReturn = $"PKClient = '{fkClient.ToString}'"
        ElseIf tableColumn = FicheClientTable Then
            If fkFicheClient.HasValue Then
                WhereClauseToReturn = $"PKFicheClient = '{fkFicheClient.ToString}'"
            End If
        ElseIf tableColumn = Polices AndAlso fkFicheClient.HasValue Then
            WhereClauseToReturn = $"PoliceNum = '{noPolice.ToString()}' AND FKFicheClient = '{fkFicheClient.ToString}'"
        End If

        Return WhereClauseToReturn
    End Function

    ''' <summary>
    ''' Renvoie la lettre de colonne à partir de l'entier
    ''' </summary>
    Private Shared Function GetColumnAsString(
                                        connexion As cConnectDatabase,
                                        item As ExcelModelCell
                                        ) As String
        Return item.GetExcelColumnName(connexion)
    End Function

    ''' <summary>
    ''' Fonction qui s'occupe de trouver la valeur pour une cellule données
    ''' </summary>
    Private Shared Function GetValueForModelColumn(
                                            connexion As cConnectDatabase,
                                            modelColumn As ExcelModelCell,
                                            dataToPush As DataSet,
                                            codeLangue As e_LangueCode
                                            ) As String
        Dim ValueToReturn As String = String.Empty

        ' The column type is queried again by its key instead of being taken from the
        ' ExcelModelCell, so TableName, TableColumn and the validation settings come straight from
        ' ExcelModelColumnType. Rows(0) expects that key to exist.
        Dim rowColumn As DataTable = connexion.GetDataTable($"SELECT * FROM ExcelModelColumnType WHERE PkExcelModelColumnType = {modelColumn.FKExcelModelColumnType.ToString()}", False)

        Dim modelRow As DataRow = rowColumn.Rows(0)

        ' Only tables the export actually read are consulted. When the table is present its first
        ' row supplies the value, so a table loaded with no matching row makes Rows(0) raise an
        ' exception.
        If dataToPush.Tables.Contains(modelRow("TableName").ToString) Then
            ' Without a validation table the stored value is written as it is. With one, the
            ' stored code is replaced by its label in the chosen language.
            If modelRow("ValidationTable").ToString.IsNullOrEmpty Then
                ' TableColumn names the field of that first row, and ToString turns a database
                ' NULL into an empty string.
                ValueToReturn = dataToPush.Tables.Item(modelRow("TableName").ToString).Rows(0).Item(modelRow("TableColumn").ToString).ToString
            Else
                ValueToReturn = GetValueFromValidationTable(connexion, modelRow, dataToPush, codeLangue)
            End If
        End If

        Return ValueToReturn
    End Function

    ''' <summary>
    ''' Reads the code stored in the source row's TableColumn, finds the validation-table row whose
    ''' ValidationColumnData equals it, and returns the label from the language column. Example:
    ''' with codeLangue FR, the field "ValidationColumnFR" names the label column, so the row found
    ''' for code 3 gives its French label. When no row is found the result is an empty string.
    ''' </summary>
    Private Shared Function GetValueFromValidationTable(
                                                connexion As cConnectDatabase,
                                                modelRow As DataRow,
                                                dataToPush As DataSet,
                                                codeLangue As e_LangueCode
                                                ) As String
        Dim ValueToReturn As String = String.Empty

        ' Both label columns are selected so that either language can be read afterwards. Only the
        ' compared value is escaped, by doubling its single quotes.
        Dim rows As cEvrorenDataTable = connexion.GetDataTable(
                                                    String.Format(
                                                            "SELECT {0}, {1} FROM {2} WHERE {3} = '{4}'",
                                                            modelRow("ValidationColumnFR").ToString(),
                                                            modelRow("ValidationColumnEN").ToString(),
                                                            modelRow("ValidationTable").ToString(),
                                                            modelRow("ValidationColumnData").ToString(),
                                                            dataToPush.Tables(modelRow("TableName").ToString).Rows(0)(modelRow("TableColumn").ToString).ToString().Replace("'", "''")
                                                            ),
                                                        False
                                                        )

        If rows.Rows.Count > 0 Then
            ' The language code's name is appended to "ValidationColumn" to find the model field
            ' that names the label column. When several rows match, the first one wins.
            ValueToReturn = rows.Rows(0).Item(modelRow("ValidationColumn" & codeLangue.ToString).ToString).ToString()
        End If

        Return ValueToReturn
    End Function

    ''' <summary>
    ''' Each cell becomes one UPDATE on a single-cell range, written as the sheet name, a dollar
    ''' sign, then the column letter and row twice, and it sets that range's column F1. Example:
    ''' sheet Polices, letter C and row 5 give [Polices$C5:C5]. Empty values are skipped, so the
    ''' template keeps its own content in those cells.
    ''' </summary>
    Private Shared Sub WriteDataToDocument(
                                    ByRef command As ExcelFileConnexion,
                                    item As ExcelModelCell
                                    )
        If Not item.Value.IsNullOrEmpty Then
            ' Single quotes are doubled so that a value such as d'été stays inside the SQL string
            ' literal.
            Dim escapedValue As String = item.Value.Replace("'", "''")
            command.AddToExecutionPlan($"UPDATE [{item.ExcelSheet}${item.ExcelColumnAsString & item.ExcelRow}:{item.ExcelColumnAsString & item.ExcelRow}] SET [F1] = '{escapedValue}';")
        End If
    End Sub

    ''' <summary>
    ''' One table per TableName of the model rows, named after it, holding that table's rows for
    ''' the client file: FicheClient by its key, Polices for the policy noPolice, the others by
    ''' FKFicheClient.
    ''' </summary>
    Private Shared Function GetDataSetOfDataToPushFromModelRow(
                                                connexion As cConnectDatabase,
                                                listOfModelRow As cEvrorenDataTable,
                                                noPolice As Integer,
                                                ficheClient As Integer
                                                ) As DataSet
        Dim dataToPush As New DataSet
        ' Distinct reads each table once even when many cells map to it. Each DataSet table is
        ' named after the model's TableName, which is how GetValueForModelColumn finds it later.
        For Each tableName As String In listOfModelRow.Rows.Cast(Of DataRow).Select(Function(r) r("TableName").ToString).Distinct
            ' Backticks quote the table name for MySQL. FicheClient is matched on its own key,
            ' Polices on the client file plus the policy number, and every other table on
            ' FKFicheClient. Example: for Polices the clause is FKFicheClient = @fiche AND
            ' PoliceNum = @police.
            Dim sql As String = "SELECT * FROM `" & tableName & "` WHERE " & If(tableName = "FicheClient", "PKFicheClient = @fiche", "FKFicheClient = @fiche") & If(tableName = "Polices", " AND PoliceNum = @police", "")
            ' The adapter opens its own connection from the connection string, apart from the
            ' queries run through connexion.
            Using adapter As New MySql.Data.MySqlClient.MySqlDataAdapter(sql, connexion.GetCOnnString)
                adapter.SelectCommand.Parameters.AddWithValue("@fiche", ficheClient)
                ' @police is bound on every command, but only the Polices query refers to it.
                adapter.SelectCommand.Parameters.AddWithValue("@police", noPolice)
                ' Fill adds the rows under the name tableName and creates that table in the
                ' DataSet if it is not there yet.
                adapter.Fill(dataToPush, tableName)
            End Using
        Next
        Return dataToPush
    End Function

    ''' <summary>
    ''' Renvoie dans une variable (m_ListOfModelRow) les informations
    ''' dans la table FichierModel, ExcelModelColumn et ExcelModelColumnType
    ''' pour le fichier modèle sélectionné
    ''' </summary>
    Private Shared Sub GetDataSetOfDataToPushAndListOfModelRow(
                                                    connexion As cConnectDatabase,
                                                    modelID As Integer
                                                    )
        ' Returns one row per model cell: the joins add each cell's type settings, and the filter
        ' keeps only the cells of the given model. A model with no cells gives an empty table, so
        ' the later loops do nothing.
        m_ListOfModelRow = connexion.GetDataTable($"SELECT TableName, TableColumn, ExcelSheet, ExcelRow, ExcelColumn, FKExcelModelColumnType, FKExcelModel, FKExcelModelColumnType, ValidationTable, ValidationColumnFR, ValidationColumnEN, ValidationColumnData FROM ExcelModel em JOIN ExcelModelColumn emc ON em.PKExcelModel = emc.FKExcelModel JOIN ExcelModelColumnType emct ON emct.PKExcelModelColumnType = emc.FKExcelModelColumnType WHERE FKExcelModel = {modelID.ToString}", False)
    End Sub

    ''' <summary>
    ''' Renvoie toutes les cellules pertinentes à remplir avec les informations sur la table et la colonne
    ''' </summary>
    ''' <returns>Liste des cellules à remplir</returns>
    Private Shared Function GetExcelModelColumn(
                                        ByRef connexion As cConnectDatabase,
                                        codeLangue As e_LangueCode
                                        ) As List(Of ExcelModelCell)
        Dim AllColumn = New List(Of ExcelModelCell)

        ' Builds one ExcelModelCell per model row, in the order the query returned the rows.
        For Each modelRow As DataRow In m_ListOfModelRow.Rows
            Dim ExcelModelColumn As New ExcelModelCell
            ExcelModelColumn.ExcelSheet = modelRow("ExcelSheet").ToString
            ' Integer.Parse throws a FormatException if a stored row, column or type key is not
            ' numeric.
            ExcelModelColumn.ExcelRow = Integer.Parse(modelRow("ExcelRow").ToString)
            ExcelModelColumn.ExcelColumn = Integer.Parse(modelRow("ExcelColumn").ToString)
            ExcelModelColumn.FKExcelModelColumnType = Integer.Parse(modelRow("FKExcelModelColumnType").ToString)

            ' The type is looked up again by its key to get fields the model query does not
            ' select, such as DefaultValue, Type and the DependsOn columns.
            Dim row As DataRow = connexion.GetDataTable($"SELECT * FROM ExcelModelColumnType WHERE PkExcelModelColumnType = {ExcelModelColumn.FKExcelModelColumnType.ToString()}", False).Rows(0)
            ExcelModelColumn.ExcelModelColumnType = New ExcelModelCellType
            ExcelModelColumn.ExcelModelColumnType.TableName = row("TableName").ToString
            ExcelModelColumn.ExcelModelColumnType.TableColumn = row("TableColumn").ToString
            ExcelModelColumn.ExcelModelColumnType.DefaultValue = row("DefaultValue").ToString
            ' Enum.Parse throws when the stored Type text matches no ExcelModelCellTypeType
            ' member.
            ExcelModelColumn.ExcelModelColumnType.ExcelModelColumnTypeType = CType([Enum].Parse(GetType(ExcelModelCellTypeType), row("Type").ToString), ExcelModelCellTypeType)
            'Set le champs validation columnName pour savoir quel est le champs linké à table.colonne dans UI
            ExcelModelColumn.ExcelModelColumnType.ValidationColumn = row("ValidationColumn" & codeLangue.ToString).ToString
            ExcelModelColumn.ExcelModelColumnType.ValidationColumnData = row("ValidationColumnData").ToString
            ExcelModelColumn.ExcelModelColumnType.ValidationTable = row("ValidationTable").ToString

            ExcelModelColumn.ExcelModelColumnType._dependsOnColumn = row("DependsOnColumn").ToString
            ExcelModelColumn.ExcelModelColumnType._dependsOnTable = row("DependsOnTable").ToString
            ExcelModelColumn.ExcelModelColumnType._dependsOnCurrentTableCheck = row("DependsOnCurrentTableCheck").ToString
            AllColumn.Add(ExcelModelColumn)
        Next

        Return AllColumn
    End Function

    Private Shared Sub AddMissingWorkSheet(highestPageNumber As Integer, excelDocument As ExcelLibrary.SpreadSheet.Workbook)
        For iLoop As Integer = 0 To (highestPageNumber - excelDocument.Worksheets.Count)
            excelDocument.Worksheets.Add(New ExcelLibrary.SpreadSheet.Worksheet("AddByExport" & iLoop))
        Next
    End Sub

#End Region

#Region "Import"

    ''' <summary>
    ''' Returns the client-file key: the newly created one, or the ficheClient passed in when only a
    ''' policy is added. The database is written only if every cell passes validation, because all
    ''' checks run before TreatExcelModelColumn.
    ''' </summary>
    Public Shared Function Import(
                            connexion As cConnectDatabase,
                            modelID As Integer,
                            fileName As String,
                            ficheClient As Integer?,
                            codeLangue As e_LangueCode,
                            mode As ExcelModelAction,
                            policyUIData As Dictionary(Of String, String),
                            clientUIData As Dictionary(Of String, String),
                            ficheClientUIData As Dictionary(Of String, String)
                            ) As Integer
        'Va chercher le document Excel en prenant le chemin passé en paramètre de la fonction
        'Va chercher l'ensemble de la colonne dans le modèle et les colonnes dans le fichier excel pour générer les données à envoyer
        Dim document As Workbook = Workbook.Load(fileName)
        ' Loading the model also replaces the shared model rows.
        Dim listOfColumn As List(Of ExcelModelCell) = GetListOfColumn(connexion, modelID, codeLangue, False)

        'Récupérer les données du fichier et les mettre dans valeur
        For Each modelColumn In listOfColumn
            ' Values are read for every cell first, and validation then rewrites some of them in
            ' place.
            modelColumn.Value = GetValueFromWorkBook(document, modelColumn)
        Next

        ' Validation can change Value: dates and numbers are normalized and validation-table
        ' labels become codes, so the inserts see the converted values.
        Dim listException As List(Of ExcelIntegrationException) = ValidateData(connexion, listOfColumn, codeLangue)

        If Not listException.Any Then
            ficheClient = TreatExcelModelColumn(connexion, listOfColumn, ficheClient, mode, policyUIData, clientUIData, ficheClientUIData)
            Return ficheClient.Value
        Else
            ' All failures travel together inside one exception, so the caller can report every
            ' bad cell at once.
            Throw New ExcelIntegrationException("Impossible de faire l'importation voir les InnerExcellIntegrationException", listException)
        End If
    End Function

    ''' <summary>
    ''' Fonction qui va s'occuper de faire toutes les validations des données avant de les envoyer dans la base de données
    ''' </summary>
    Private Shared Function ValidateData(
                                connexion As cConnectDatabase,
                                listOfField As List(Of ExcelModelCell),
                                codeLangue As e_LangueCode
                                ) As List(Of ExcelIntegrationException)
        Dim ExceptionToReturn As New List(Of ExcelIntegrationException)

        ' Each cell is checked on its own, so one bad cell does not stop the checks on the others.
        ' Only ExcelIntegrationException is caught; any other exception escapes and ends the
        ' import.
        For Each column In listOfField
            Try
                ValidateDataFromWorkBook(connexion, column, codeLangue)
            Catch ex As ExcelIntegrationException
                ExceptionToReturn.Add(ex)
            End Try
        Next

        Return ExceptionToReturn
    End Function

    ''' <summary>
    ''' Retourne la valeur contenue dans la cellule du fichier Excel en fonction d'un modèle de cellule
    ''' </summary>
    ''' <param name="excelDocument">Le fichier Excel à tester</param>
    ''' <param name="column">Le modèle de cellule nécessaire pour trouver la cellule</param>
    ''' <returns>Le String de la valeur entrée dans la cellule dans le fichier</returns>
    Public Shared Function GetValueFromWorkBook(excelDocument As Workbook, column As ExcelModelCell) As String
        Dim valueToReturn = String.Empty
        ' An unknown sheet name gives an index equal to the sheet count, which fails the check
        ' below. The result then stays empty and no default is applied.
        Dim sheetIndex As Integer = GetWorkSheetIndex(excelDocument, column.ExcelSheet)

        If (excelDocument.Worksheets.Count - 1) >= sheetIndex Then
            ' Model rows count from 1 while the worksheet's row index starts at 0, hence the minus
            ' one; the column is used unchanged. Example: ExcelRow 5 and ExcelColumn 2 read
            ' Cells(4, 2).
            Dim cell = excelDocument.Worksheets(sheetIndex).Cells(column.ExcelRow - 1, column.ExcelColumn)

            If cell.IsEmpty = False Then
                valueToReturn = cell.Value.ToString()
            Else
                ' An empty cell takes its type's default, which for date types is worked out from
                ' the current time.
                valueToReturn = GetDefaultValue(column)
            End If
        End If

        Return valueToReturn
    End Function

    ''' <summary>
    ''' Fonction qui valide la valeur du document Excel
    ''' </summary>
    Private Shared Sub ValidateDataFromWorkBook(
                                        ByRef connexion As cConnectDatabase,
                                        ByRef excelModelColumn As ExcelModelCell,
                                        codelangue As e_LangueCode
                                        )
        Dim rowModelColumnType As DataRow = connexion.GetDataTable($"SELECT * FROM ExcelModelColumnType WHERE PkExcelModelColumnType = {excelModelColumn.FKExcelModelColumnType.ToString()}", False).Rows(0)

        ' The order matters: the required check sees the raw text, the type check then normalizes
        ' it, and the validation-table lookup compares the normalized value. The first failing
        ' check throws, so each cell records at most one error.
        ValidateRequired(rowModelColumnType, excelModelColumn)
        ValidaterSelonLeType(rowModelColumnType, excelModelColumn)
        ValiderValidationTable(connexion, rowModelColumnType, excelModelColumn, codelangue)
    End Sub

    Private Shared Function TreatExcelModelColumn(
                                        connexion As cConnectDatabase,
                                        columns As List(Of ExcelModelCell),
                                        ficheClient As Integer?,
                                        modeAction As ExcelModelAction,
                                        policyUIData As Dictionary(Of String, String),
                                        clientUIData As Dictionary(Of String, String),
                                        ficheClientUIData As Dictionary(Of String, String)
                                        ) As Integer
        ' The two new-client modes create a client, a client file and a policy. The two others add
        ' a policy to the existing client file, so ficheClient must have a value or .Value throws
        ' InvalidOperationException. Quote and proposal modes differ only in the policy status
        ' they request.
        Select Case modeAction
            Case ExcelModelAction.NouveauClientProposition
                ficheClient = CreateFicheClientCotation(connexion, columns, ExcelPoliceAction.Proposition, policyUIData, clientUIData, ficheClientUIData)
            Case ExcelModelAction.NouvellePropoposition
                ficheClient = CreatePoliceAccordingToPoliceAction(connexion, columns, ficheClient.Value, ExcelPoliceAction.Proposition, policyUIData)
            Case ExcelModelAction.NouveauProspectCotation
                ficheClient = CreateFicheClientCotation(connexion, columns, ExcelPoliceAction.Cotation, policyUIData, clientUIData, ficheClientUIData)
            Case ExcelModelAction.NouvelleCotation
                ficheClient = CreatePoliceAccordingToPoliceAction(connexion, columns, ficheClient.Value, ExcelPoliceAction.Cotation, policyUIData)
        End Select

        ' For a mode that none of the cases match, the incoming ficheClient is returned unchanged,
        ' and it must then have a value.
        Return ficheClient.Value
    End Function

    Private Shared Function CreateFicheClientCotation(
                                            ByRef connexion As cConnectDatabase,
                                            columns As List(Of ExcelModelCell),
                                            policeAction As ExcelPoliceAction,
                                            policyUIData As Dictionary(Of String, String),
                                            clientUIData As Dictionary(Of String, String),
                                            ficheClientUIData As Dictionary(Of String, String)
                                            ) As Integer
        ' Only Clients and FicheClient cells are passed on. Where is lazy, so the filter runs when
        ' CreateFicheClientEtClient enumerates it.
        Dim FicheClientID As Integer = CreateFicheClientEtClient(connexion, columns.Where(Function(modelColumn) modelColumn.ExcelModelColumnType.TableName = Clients Or modelColumn.ExcelModelColumnType.TableName = FicheClientTable), clientUIData, ficheClientUIData)

        ' Cotation selects the new-quote status, and every other action selects the new-proposal
        ' status.
        Dim statusPolice = GetStatusPolice(If(policeAction = ExcelPoliceAction.Cotation, g_Config.PoliceStatus.NewQuote, g_Config.PoliceStatus.NewProp))

        ' The policy is created after the client file so that the client file's key can be stored
        ' on the policy.
        CreatePolice(connexion, FicheClientID, statusPolice, columns.Where(Function(modelColumn) modelColumn.ExcelModelColumnType.TableName = Polices), policeAction, policyUIData)

        Return FicheClientID
    End Function

    ''' <summary>
    ''' Crée le client et la fiche client, puis les relie l'un à l'autre
    ''' </summary>
    Private Shared Function CreateFicheClientEtClient(
                                            ByRef connexion As cConnectDatabase,
                                            columnsOfClientAndFicheClient As IEnumerable(Of ExcelModelCell),
                                            ByRef clientUIData As Dictionary(Of String, String),
                                            ByRef ficheClientUIData As Dictionary(Of String, String)
                                            ) As Integer
        ' The client is inserted first, then the client file, and each insert carries only sheet
        ' and UI values. The two updates below then set the links in both directions, once both
        ' keys are known.
        Dim ClientID As Integer = CreateClient(connexion, columnsOfClientAndFicheClient.Where(Function(modelColumn) modelColumn.ExcelModelColumnType.TableName = Clients), clientUIData)
        Dim FicheClientID As Integer = CreateFicheClient(connexion, ClientID, columnsOfClientAndFicheClient.Where(Function(modelColumn) modelColumn.ExcelModelColumnType.TableName = FicheClientTable), ficheClientUIData)

        ' The client receives FKFicheClient, and the client file receives FKClient and FKAssure,
        ' both set to the new client.
        UpdateFicheClientDeClient(connexion, FicheClientID, ClientID)
        UpdateClientDeFicheClient(connexion, ClientID, FicheClientID)

        Return FicheClientID
    End Function

    ''' <summary>
    ''' Va créer une police selon le statusPolice passé en paramètre
    ''' </summary>
    Private Shared Function CreatePoliceAccordingToPoliceAction(
                                            connexion As cConnectDatabase,
                                            columns As List(Of ExcelModelCell),
                                            ficheClient As Integer,
                                            policeAction As ExcelPoliceAction,
                                            policyUIData As Dictionary(Of String, String)
                                            ) As Integer
        'CHANGER LE STATUS POLICE EN FONCTION DE LA DEMANDE DE LA PERSONNE
        Dim statusPoliceToSelect As Integer
        ' Cotation maps to the new-quote status and any other action to the new-proposal status.
        If policeAction = ExcelPoliceAction.Cotation Then
            statusPoliceToSelect = GetStatusPolice(g_Config.PoliceStatus.NewQuote)
        Else
            statusPoliceToSelect = GetStatusPolice(g_Config.PoliceStatus.NewProp)
        End If

        CreatePolice(
            connexion,
            ficheClient,
            statusPoliceToSelect,
            columns.Where(Function(modelColumn) modelColumn.ExcelModelColumnType.TableName = Polices),
            ExcelPoliceAction.Proposition,
            policyUIData
            )

        ' Returns the key that was passed in, not the new policy's key.
        Return ficheClient
    End Function


    '############################## Fonction pour créer les polices ######################################
    '#####################################################################################################

    Private Shared Function CreatePolice(
                                connexion As cConnectDatabase,
                                ficheClient As Integer,
                                statusPolice As Integer,
                                columnsOfPolice As IEnumerable(Of ExcelModelCell),
                                policeAction As ExcelPoliceAction,
                                policiyUIData As Dictionary(Of String, String)
                                ) As Integer
        'Chercher le client id à créer étant donné que ce sera la même personne
        Dim ClientID As Integer = CInt(connexion.GetDataScalarNumeric($"SELECT FKClient FROM FicheClient WHERE PKFicheClient = {ficheClient.ToString()}", 0))

        ' The link fields are added before the sheet values. Dictionary.Add throws
        ' ArgumentException if a policy cell maps to one of these column names, or if two cells
        ' map to the same column.
        Dim policyData As New Dictionary(Of String, String)
        policyData.Add("FKAssure", ClientID.ToString)
        policyData.Add("FKClient", ClientID.ToString)
        policyData.Add("FKFicheClient", ficheClient.ToString)
        'Set le statusPolice
        policyData.Add("FKStatusPolice", statusPolice.ToString)
        For Each ExcelModel In columnsOfPolice
            policyData.Add(ExcelModel.ExcelModelColumnType.TableColumn, ExcelModel.Value)
        Next

        ' UI values replace sheet values that share a key, including the link and status fields
        ' set above.
        policyData = MergedUIDataAndExcelData(policiyUIData, policyData)

        'Créer la police 
        Return connexion.Insert(Polices, policyData)
    End Function

    '############################## Fonction pour créer les clients ######################################
    '#####################################################################################################

    Private Shared Function CreateClient(
                                    connexion As cConnectDatabase,
                                    columnsOfClient As IEnumerable(Of ExcelModelCell),
                                    ByRef clientUIData As Dictionary(Of String, String)
                                    ) As Integer
        Dim clientData As New Dictionary(Of String, String)

        For Each modelColumn In columnsOfClient
            ' As for policies, two client cells mapped to the same column make Add throw.
            clientData.Add(modelColumn.ExcelModelColumnType.TableColumn, modelColumn.Value)
        Next

        ' Fields supplied by the UI override fields read from the sheet.
        clientData = MergedUIDataAndExcelData(clientUIData, clientData)

        Return connexion.Insert(Clients, clientData)
    End Function

    '############################### Fonction pour créer les fiches clients ##############################
    '#####################################################################################################

    Private Shared Function CreateFicheClient(
                                        connexion As cConnectDatabase,
                                        clientID As Integer,
                                        columnOfFicheClient As IEnumerable(Of ExcelModelCell),
                                        ByRef ficheClientUIData As Dictionary(Of String, String)
                                        ) As Integer
        Dim FicheClientData As New Dictionary(Of String, String)

        For Each modelColumn In columnOfFicheClient
            ' Two client-file cells mapped to the same column make Add throw an ArgumentException.
            FicheClientData.Add(modelColumn.ExcelModelColumnType.TableColumn, modelColumn.Value)
        Next

        ' UI fields for the client file take precedence over the sheet's values.
        FicheClientData = MergedUIDataAndExcelData(ficheClientUIData, FicheClientData)

        Return connexion.Insert(FicheClientTable, FicheClientData)
    End Function

    ''' <summary>
    ''' Copies the sheet values first, then lays the UI values over them, so the UI wins on a shared
    ''' key and adds any keys the sheet lacks. Example: sheet {Nom: A, Ville: B} and UI {Ville: C,
    ''' Tel: D} give {Nom: A, Ville: C, Tel: D}. Neither input is changed, and a Nothing dictionary
    ''' makes its loop throw.
    ''' </summary>
    Private Shared Function MergedUIDataAndExcelData(
                                            uiData As Dictionary(Of String, String),
                                            excelData As Dictionary(Of String, String)
                                            ) As Dictionary(Of String, String)
        Dim MergedData As New Dictionary(Of String, String)

        For Each item In excelData
            MergedData.Add(item.Key, item.Value)
        Next

        For Each item In uiData
            If MergedData.ContainsKey(item.Key) Then
                MergedData.Item(item.Key) = item.Value
            Else
                MergedData.Add(item.Key, item.Value)
            End If
        Next

        Return MergedData
    End Function

#Region "Validations"

    ''' <summary>
    ''' Date.TryParse uses the current culture. A parsed date is returned as the MySQL text from
    ''' ToMysqlDateTimeString. Text that does not parse, empty text included, raises
    ''' DateTimeValueNotPresentException with the cell's sheet, row and column.
    ''' </summary>
    Private Shared Function ValiderDate(excelModelColumn As ExcelModelCell) As String
        Dim dateValue As Date
        If Date.TryParse(excelModelColumn.Value, dateValue) Then
            Return dateValue.ToMysqlDateTimeString
        Else
            Throw New DateTimeValueNotPresentException("Conversion vers une date est impossible", excelModelColumn.ExcelSheet, excelModelColumn.ExcelRow, excelModelColumn.ExcelColumn)
        End If
    End Function

    ''' <summary>
    ''' Parsed with the current culture and returned through Decimal.ToString, which drops leading
    ''' zeros but keeps the scale. Example: "007" becomes "7", and where the decimal separator is a
    ''' point, "12.50" stays "12.50". Text that does not parse raises
    ''' NombreValueNotPresentException.
    ''' </summary>
    Private Shared Function ValiderNombre(excelModelColumn As ExcelModelCell) As String
        Dim nombre As Decimal
        If Decimal.TryParse(excelModelColumn.Value, nombre) Then
            Return nombre.ToString()
        Else
            Throw New NombreValueNotPresentException("Conversion vers un nombre est impossible", excelModelColumn.ExcelSheet, excelModelColumn.ExcelRow, excelModelColumn.ExcelColumn)
        End If
    End Function

    Private Shared Sub ValiderValidationTable(
                                        ByRef connexion As cConnectDatabase,
                                        modelColumnTypeRow As DataRow,
                                        excelModelColumn As ExcelModelCell,
                                        codeLangue As e_LangueCode
                                        )
        ' Only types with a validation table are checked here; other cells keep their value.
        If Not modelColumnTypeRow("ValidationTable").ToString.IsNullOrEmpty Then
            ' Works the other way from the export lookup: the cell must hold a label found in the
            ' current language's column, and Value takes that row's data code in its place.
            Dim rows As cEvrorenDataTable = connexion.GetDataTable(String.Format("SELECT {0} FROM {1} WHERE {2} = '{3}'", modelColumnTypeRow("ValidationColumnData").ToString, modelColumnTypeRow("ValidationTable").ToString, modelColumnTypeRow("ValidationColumn" & codeLangue.ToString).ToString(), If(excelModelColumn.Value, String.Empty).Replace("'", "''")), False)
            ' When no label matches, ValidationDataException is raised. When several rows match,
            ' the first row's data column is used.
            If rows.Rows.Count = 0 Then
                Throw New ValidationDataException("Impossible de trouver la valeur dans la base de données", excelModelColumn.ExcelSheet, excelModelColumn.ExcelRow, excelModelColumn.ExcelColumn)
            End If
            ' Column 0 is the only column selected, ValidationColumnData, so Value now holds the
            ' stored code instead of the label.
            excelModelColumn.Value = rows.Rows(0)(0).ToString
        End If
    End Sub

    Private Shared Sub ValidateRequired(
                                modelColumnTypeRow As DataRow,
                                excelModelColumn As ExcelModelCell
                                )
        ' Only 1 means required and any other number means optional. A Required value that is not
        ' numeric throws a FormatException, which ValidateData does not collect.
        Dim required = Integer.Parse(modelColumnTypeRow("Required").ToString) = 1

        If required AndAlso excelModelColumn.Value.IsNullOrEmpty Then
            ' The message uses the French description and the type name; the sheet, row and column
            ' let the caller point at the cell.
            Throw New RequiredFieldNotFilledException(
                            $"Champs {modelColumnTypeRow("DescFR").ToString} de type {modelColumnTypeRow("Type").ToString} requis non fournis",
                            excelModelColumn.ExcelSheet,
                            excelModelColumn.ExcelRow,
                            excelModelColumn.ExcelColumn
                            )
        End If
    End Sub

    Private Shared Sub ValidaterSelonLeType(
                                        modelColumnTypeRow As DataRow,
                                        ByRef excelModelColumn As ExcelModelCell
                                        )
        ' Enum.Parse throws on an unknown Type. Types other than DateValidation and Nombre leave
        ' the value untouched.
        Select Case CType([Enum].Parse(GetType(ExcelModelCellTypeType), modelColumnTypeRow("Type").ToString), ExcelModelCellTypeType)
            Case ExcelModelCellTypeType.DateValidation
                excelModelColumn.Value = ValiderDate(excelModelColumn)
            Case ExcelModelCellTypeType.Nombre
                excelModelColumn.Value = ValiderNombre(excelModelColumn)
        End Select
    End Sub

#End Region

    ''' <summary>
    ''' Retourne l'index de la WorkSheet dont le nom est passé en paramètre dans le document Excel
    ''' </summary>
    ''' <param name="excelDocument">Le document Excel dans lequel on veut allez chercher l'index de la WorkSheet</param>
    ''' <param name="sheetName">Le nom de la WorkSheet</param>
    ''' <returns>INT: l'index de la WorkSheet dont le nom est passé en paramètres</returns>
    Private Shared Function GetWorkSheetIndex(excelDocument As Workbook, sheetName As String) As Integer
        ' When no sheet has the name, the sheet count is returned, an index past the last sheet,
        ' so the caller reads no cell.
        Dim index = -1

        ' Worksheets are scanned in order, and the first one whose name equals sheetName wins.
        For Each worksheet In excelDocument.Worksheets
            index = index + 1
            If worksheet.Name = sheetName Then
                Return index
            End If
        Next

        Return excelDocument.Worksheets.Count
    End Function

#End Region

    Private Shared Sub UpdateFicheClientDeClient(
                                        connexion As cConnectDatabase,
                                        ficheClientID As Integer,
                                        clientID As Integer
                                        )
        Dim data As New Dictionary(Of String, String)
        'Update le fkFiche client du client
        data.Add("FKFicheClient", ficheClientID.ToString)
        ' Links the new client to its client file through FKFicheClient.
        connexion.Update(Clients, data, $"PKClient = {clientID.ToString}", False)
    End Sub

    Private Shared Sub UpdateClientDeFicheClient(
                                        connexion As cConnectDatabase,
                                        clientID As Integer,
                                        ficheClientID As Integer
                                        )
        'Update le fkClient et le fkAssure de la ficheClient
        Dim data As New Dictionary(Of String, String)
        data.Add("FKClient", clientID.ToString)
        data.Add("FKAssure", clientID.ToString)
        ' Points the client file at the new client as both client and insured party.
        connexion.Update(FicheClientTable, data, $"PKFicheClient = {ficheClientID.ToString}", False)
    End Sub


    ''' <summary>
    ''' Maps the configured status to a one-letter code and looks up the active lstStatusPolice row
    ''' with that code, using G_DBConnection instead of a passed connection. Any other input leaves
    ''' the code empty. When no active row matches, the default String.Empty reaches Integer.Parse,
    ''' which throws a FormatException.
    ''' </summary>
    Private Shared Function GetStatusPolice(statusPolice As Integer) As Integer
        Dim StatusPoliceCode As String = String.Empty

        'Prendre le pkStatusPoliceCode 
        Select Case statusPolice
            Case g_Config.PoliceStatus.NewProp
                StatusPoliceCode = "P"
            Case g_Config.PoliceStatus.NewQuote
                StatusPoliceCode = "Q"
        End Select

        'Le deuxième paramètre sert à trouver la valeur par défaut
        Return Integer.Parse(
                        G_DBConnection.GetDataScalar(
                                    "SELECT PKStatusPolice FROM lstStatusPolice WHERE Code = '" & StatusPoliceCode & "' AND Active = 1",
                                    String.Empty
                                    ).ToString()
                        )
    End Function

#Region "Retourne la valeur par défaut selon la variable"

    ''' <summary>
    ''' Fonction qui renvoie la valeur par default selon la variable par défaut dans la table ExcelModelColumnType
    ''' </summary>
    Private Shared Function GetDefaultValue(excelModelColumn As ExcelModelCell) As String
        ' Only date types compute a default. Every other type returns the stored DefaultValue
        ' text, which may be empty.
        Select Case excelModelColumn.ExcelModelColumnType.ExcelModelColumnTypeType
            Case ExcelModelCellTypeType.DateValidation
                ' The comparison ignores case and surrounding spaces. "NOW+1YEAR" adds one year to
                ' the current time, while NOW or any other text gives the current time.
                If excelModelColumn.ExcelModelColumnType.DefaultValue.ToUpperInvariant().Trim = "NOW" Then
                    Return Date.Now.ToMysqlDateTimeString()
                ElseIf excelModelColumn.ExcelModelColumnType.DefaultValue.ToUpperInvariant().Trim() = "NOW+1YEAR" Then
                    'Ajout de 1 an à la date actuelle comme par défaut
                    Return Date.Now.AddYears(1).ToMysqlDateTimeString()
                Else
                    Return Date.Now.ToMysqlDateTimeString
                End If

            Case Else
                Return excelModelColumn.ExcelModelColumnType.DefaultValue
        End Select
    End Function

#End Region

End Class
