' Models one account code row in the GLCode table, with an optional parent (FKCode), a nesting
' depth and a debit flag, and gives GLEntity persistence its table name, key name and column
' dictionary. Shared helpers query GLCode directly through a cConnectDatabase: existence checks,
' key lookups by code or by name, and formatted lists for one GLGestion used for selection and CSV
' export. DeepPrequel is built from DeepLevel, stored in the row on save, and read back by the SQL
' of the formatted lists.
Imports BelmeRen.mEvroren
Imports System.Text

Public Class GLCode
    Inherits GLEntity

    ''' <summary>
    ''' Nothing means the code has no parent, and the save dictionary then carries
    ''' DBNull.Value.ToString, an empty string.
    ''' </summary>
    Private _FKCode As Integer?
    ''' <summary>
    ''' Saved under the column FKGLGestion, not FKSuccursale.
    ''' </summary>
    Private _FKSuccursale As Integer
    Private _Name As String
    Private _Code As Integer
    Private _Note As String
    ''' <summary>
    ''' Drives both the DeepPrequel indentation and the number of leading commas in ExportListAsCSV.
    ''' </summary>
    Private _DeepLevel As Integer
    Private _IsDebit As Boolean

    Public Property FKCode As Integer?
        Get
            Return _FKCode
        End Get
        Set(ByVal value As Integer?)
            _FKCode = value
        End Set
    End Property

    Public Property FKSuccursale As Integer
        Get
            Return _FKSuccursale
        End Get
        Set(ByVal value As Integer)
            _FKSuccursale = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Property Code As Integer
        Get
            Return _Code
        End Get
        Set(ByVal value As Integer)
            _Code = value
        End Set
    End Property

    Public Property Note As String
        Get
            Return _Note
        End Get
        Set(ByVal value As String)
            _Note = value
        End Set
    End Property

    Public Property DeepLevel As Integer
        Get
            Return _DeepLevel
        End Get
        Set(ByVal value As Integer)
            _DeepLevel = value
        End Set
    End Property

    Public Property IsDebit As Boolean
        Get
            Return _IsDebit
        End Get
        Set(ByVal value As Boolean)
            _IsDebit = value
        End Set
    End Property

    Public ReadOnly Property DeepPrequel As String
        Get
            Dim prequel As String = String.Empty
            ' The range 0 To DeepLevel is inclusive, so DeepLevel + 1 spaces are added: DeepLevel
            ' 0 gives one space and DeepLevel 2 gives three, while a negative level skips the loop
            ' and gives none.
            For i As Integer = 0 To DeepLevel
                prequel &= " "
            Next
            Return prequel
        End Get
    End Property

    ''' <summary>
    ''' Used with the entity's _ID by cConnectDatabaseForComptabilite.Update to build the WHERE
    ''' clause, for example PKGLCode=5.
    ''' </summary>
    Friend Overrides ReadOnly Property PrimaryKey As String
        Get
            Return "PKGLCode"
        End Get
    End Property

    Friend Overrides ReadOnly Property TableName As String
        Get
            Return "GLCode"
        End Get
    End Property

    ''' <summary>
    ''' Doubles backslashes and single quotes so the value can sit inside a quoted SQL literal, so
    ''' O'Brien becomes O''Brien, and turns Nothing into an empty string.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

    Public Shared Function GetIdentifier(ByRef code As Integer, ByRef connexion As BelmeRen.cConnectDatabase) As Integer
        ' Runs a COUNT first and only then reads the key, returning 0 when none exists. Unlike the
        ' other lookups it is not limited to a GLGestion or to active rows.
        If Integer.Parse(connexion.GetDataScalar("SELECT COUNT(*) FROM GLCode WHERE Code = " & code).ToString) > 0 Then
            Return Integer.Parse(CStr(connexion.GetDataScalar("SELECT PKGLCode FROM GLCode WHERE Code = " & code)))
        Else
            Return 0
        End If
    End Function

    Public Shared Function Exist(code As String, GLID As Integer, ByRef connexion As BelmeRen.cConnectDatabase) As Boolean
        ' Code is compared here as a quoted string, limited to active rows of the given GLGestion.
        Return Integer.Parse(connexion.GetDataScalar("SELECT COUNT(*) FROM GLCode WHERE Code = '" & EscapeSql(code) & "' AND FKGLGestion = " & GLID & " AND Active = 1").ToString) > 0
    End Function

    Public Shared Function ExistByName(code As String, GLID As Integer, ByRef connexion As BelmeRen.cConnectDatabase) As Boolean
        ' The parameter is named code but is compared to the Name column.
        Return Integer.Parse(connexion.GetDataScalar("SELECT COUNT(*) FROM GLCode WHERE Name = '" & EscapeSql(code) & "' AND FKGLGestion = " & GLID & " AND Active = 1").ToString) > 0
    End Function

    Public Shared Function GetIDFromCode(code As String, GLID As Integer, connexion As BelmeRen.cConnectDatabase) As Integer
        ' Same scope as Exist, but with no prior COUNT, so it relies on a matching row being
        ' present.
        Return Integer.Parse(connexion.GetDataScalar("SELECT PKGLCode FROM GLCode WHERE Code = '" & EscapeSql(code) & "' AND FKGLGestion = " & GLID & " AND Active = 1").ToString)
    End Function

    ''' <summary>
    ''' Limited to the given GLGestion. The name is lowercased and matched with LIKE, so % and _ in
    ''' it act as wildcards. Rows(0) throws when nothing matches. The key is returned as a
    ''' string.
    ''' </summary>
    Public Shared Function GetIDFromName(name As String, GLID As Integer, connexion As BelmeRen.cConnectDatabase) As String
        Dim dt As DataTable = connexion.GetDataTable("SELECT PKGLCode FROM GLCode WHERE Name LIKE '" & EscapeSql(name.ToLowerInvariant) & "' AND FKGLGestion = " & GLID & " AND Active = 1", False)
        Return dt.Rows(0)("PKGLCode").ToString
    End Function

    Public Shared Function GetFormatedCodeList(GLID As Integer, connexion As BelmeRen.cConnectDatabase) As DataTable
        ' FormatedName is "Code - Name" with no indentation, and every type code is listed
        ' together with its FKTypeCode.
        Return connexion.GetDataTable("SELECT PKGLCode, FKCode, CONCAT(Code, ' - ', Name) AS FormatedName, Code, DeepLevel, IsBankAccount, FKTypeCode FROM GLCode WHERE Active AND FKGLGestion = " & GLID.ToString & " ORDER BY Code", False)
    End Function

    Public Shared Function GetFormatedCodeListForOperation(GLID As Integer, connexion As BelmeRen.cConnectDatabase) As DataTable
        ' REPLACE drops each pair of spaces from DeepPrequel, so one space remains only when the
        ' count is odd: DeepLevel 0 keeps one space, 1 (two spaces) keeps none, and 2 (three
        ' spaces) keeps one. Only FKTypeCode 2 or 4 is kept, and IsPaye is returned for the
        ' caller.
        Return connexion.GetDataTable("SELECT PKGLCode, FKCode, CONCAT(REPLACE(DeepPrequel, '  ', ''), Code, '-', Name) AS FormatedName, IsPaye, Code, DeepLevel, IsBankAccount FROM GLCode WHERE Active AND FKTypeCode IN (2, 4) AND FKGLGestion = " & GLID.ToString & " ORDER BY Code", False)
    End Function

    Public Shared Function GetFormatedCodeListForPaye(GLID As Integer, connexion As BelmeRen.cConnectDatabase) As DataTable
        ' Same rows and formatting as the operation list, narrowed to codes whose IsPaye is true.
        Return connexion.GetDataTable("SELECT PKGLCode, FKCode, CONCAT(REPLACE(DeepPrequel, '  ', ''), Code, '-', Name) AS FormatedName, Code, DeepLevel, IsBankAccount FROM GLCode WHERE Active AND FKTypeCode IN (2, 4) AND IsPaye AND FKGLGestion = " & GLID.ToString & " ORDER BY Code", False)
    End Function

    Public Shared Function GetFormatedCodeListForBankAccount(GLID As Integer, connexion As BelmeRen.cConnectDatabase) As DataTable
        ' Lists bank accounts of any type code, with the same odd/even indentation rule.
        Return connexion.GetDataTable("SELECT PKGLCode, FKCode, CONCAT(REPLACE(DeepPrequel, '  ', ''), Code, '-', Name) AS FormatedName, Code, DeepLevel, IsBankAccount FROM GLCode WHERE Active AND IsBankAccount = 1 AND FKGLGestion = " & GLID.ToString & " ORDER BY Code", False)
    End Function

    Public Shared Function ExportListAsCSV(GLID As Integer, connexion As BelmeRen.cConnectDatabase) As String
        Dim stb As New StringBuilder
        Dim dt As DataTable = connexion.GetDataTable(String.Format("SELECT *, Concat(DeepPrequel, Code,' - ', Name) AS `FormatedName` FROM GLCode WHERE Active AND FKGLGestion = {0} ORDER BY Code", GLID.ToString), False)
        For Each dr As DataRow In dt.Rows
            ' Writes one leading comma per DeepLevel so deeper codes land in later columns:
            ' DeepLevel 2, Code 4110, Name Clients gives ",,4110, Clients".
            For i As Integer = 0 To Integer.Parse(dr("DeepLevel").ToString) - 1
                stb.AppendFormat(",")
            Next
            stb.AppendFormat("{0}, {1}" & System.Environment.NewLine, dr("Code").ToString, dr("Name").ToString)
        Next
        Return stb.ToString
    End Function

    ''' <summary>
    ''' Keys are column names. Active is always sent as "1", and DeepPrequel is recomputed from the
    ''' current DeepLevel on every save.
    ''' </summary>
    Friend Overrides Function GetListForDatabaseOperations() As System.Collections.Generic.Dictionary(Of String, String)
        Dim dico As New Dictionary(Of String, String)

        If FKCode Is Nothing Then
            dico.Add("FKCode", DBNull.Value.ToString)
        Else
            dico.Add("FKCode", FKCode.ToString)
        End If

        dico.Add("FKGLGestion", FKSuccursale.ToString)
        dico.Add("Name", Name)
        dico.Add("Code", Code.ToString)
        dico.Add("Note", Note)
        dico.Add("DeepLevel", DeepLevel.ToString)
        ' The boolean is stored as the text "1" or "0".
        dico.Add("IsDebit", If(IsDebit, "1", "0"))
        dico.Add("Active", "1")
        dico.Add("DeepPrequel", Me.DeepPrequel)

        Return dico
    End Function
End Class
