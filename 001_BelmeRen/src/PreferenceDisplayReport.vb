Imports MySql.Data.MySqlClient

''' <summary>
''' A user's saved layout of a report grid (PreferenceEmployerDisplayRapport): the visible columns in
''' display order with their widths, and the sort column and direction.
''' </summary>
Public Class PreferenceDisplayReport
    ''' <summary>
    ''' Column names in display order. The list stays Nothing when the stored list is NULL or empty
    ''' (see GetItem).
    ''' </summary>
    Public VisibleField As List(Of String)
    ''' <summary>
    ''' Widths in pixels, paired by position with VisibleField.
    ''' </summary>
    Public VisibleFieldWidth As List(Of Double)
    Public OrderByField As String = ""
    Public OrderByDirection As String = ""

    ''' <summary>
    ''' Builds the column map shared by Insert and Update. Both lists are stored as comma-joined
    ''' text, with widths written in the invariant culture: 120.5 is stored as "120.5", never
    ''' "120,5", which would clash with the separator.
    ''' </summary>
    Private Shared Function Values(ByVal UserID As Integer, ByVal ReportID As Integer, ByVal Fields As List(Of String), ByVal Widths As List(Of Double), ByVal OrderField As String, ByVal Direction As String) As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object) From {{"FKUserID", UserID}, {"FKRapportID", ReportID}, {"VisibleField", String.Join(",", Fields)},
            {"VisibleFieldWidth", String.Join(",", Widths.Select(Function(w) w.ToString(Globalization.CultureInfo.InvariantCulture)))}, {"OrderByField", OrderField}, {"OrderByDirection", Direction}}
    End Function

    Public Shared Sub Insert(ByVal UserID As Integer, ByVal ReportID As Integer, ByVal Fields As List(Of String), ByVal Widths As List(Of Double), ByVal OrderField As String, ByVal Direction As String, ByVal Connection As cConnectDatabase)
        ' Insert adds a new row without checking for an existing layout for this user and report.
        ' Use Update when one is already saved.
        Connection.Insert("PreferenceEmployerDisplayRapport", Values(UserID, ReportID, Fields, Widths, OrderField, Direction))
    End Sub

    Public Shared Sub Update(ByVal UserID As Integer, ByVal ReportID As Integer, ByVal Fields As List(Of String), ByVal Widths As List(Of Double), ByVal OrderField As String, ByVal Direction As String, ByVal Connection As cConnectDatabase)
        ' The update matches on both user and report, and the two integers are concatenated into
        ' the WHERE text.
        Connection.Update("PreferenceEmployerDisplayRapport", Values(UserID, ReportID, Fields, Widths, OrderField, Direction), "FKUserID = " & UserID & " AND FKRapportID = " & ReportID)
    End Sub

    Private Shared Function Command(ByVal Sql As String, ByVal UserID As Integer, ByVal ReportID As Integer, ByVal Connection As MySqlConnection) As MySqlCommand
        Dim cmd As New MySqlCommand(Sql, Connection)
        cmd.Parameters.AddWithValue("@User", UserID)
        cmd.Parameters.AddWithValue("@Report", ReportID)
        Return cmd
    End Function

    ''' <summary>
    ''' Unlike the other members, Delete takes no connection argument and opens its own from
    ''' G_DBConnection.
    ''' </summary>
    Public Shared Sub Delete(ByVal UserID As Integer, ByVal ReportID As Integer)
        Using cn As New MySqlConnection(G_DBConnection.GetCOnnString)
            cn.Open()
            Command("DELETE FROM PreferenceEmployerDisplayRapport WHERE FKUserID = @User AND FKRapportID = @Report", UserID, ReportID, cn).ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>The saved layout, or Nothing when the user has none for this report.</summary>
    Public Shared Function GetItem(ByVal UserID As Integer, ByVal ReportID As Integer, ByVal Connection As cConnectDatabase) As PreferenceDisplayReport
        Using cn As New MySqlConnection(Connection.GetCOnnString)
            cn.Open()
            ' Only the first matching row is read.
            Using reader = Command("SELECT VisibleField, VisibleFieldWidth, OrderByField, OrderByDirection FROM PreferenceEmployerDisplayRapport WHERE FKUserID = @User AND FKRapportID = @Report", UserID, ReportID, cn).ExecuteReader()
                If Not reader.Read() Then Return Nothing
                Dim Layout As New PreferenceDisplayReport
                ' A NULL or empty field list leaves both lists Nothing. Otherwise the widths are
                ' parsed in the invariant culture, mirroring Values, so "80,120.5" gives 80 and
                ' 120.5.
                If Not reader.IsDBNull(0) AndAlso reader.GetString(0) <> "" Then
                    Layout.VisibleField = reader.GetString(0).Split(","c).ToList
                    Layout.VisibleFieldWidth = reader.GetString(1).Split(","c).Select(Function(w) Double.Parse(w, Globalization.CultureInfo.InvariantCulture)).ToList
                End If
                ' NULL sort settings become "", the same as the field initialisers.
                Layout.OrderByField = If(reader.IsDBNull(2), "", reader.GetString(2))
                Layout.OrderByDirection = If(reader.IsDBNull(3), "", reader.GetString(3))
                Return Layout
            End Using
        End Using
    End Function
End Class
