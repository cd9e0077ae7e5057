''' <summary>
''' Reads a DataRow column by name, returning the given default when the cell is DBNull and
''' otherwise parsing the cell's ToString text as the default's type, which selects the overload.
''' </summary>
Module DataRowExtension

    ''' <summary>
    ''' Omitting the default makes a DBNull cell and an empty-text cell both yield an empty string.
    ''' </summary>
    Public Function ItemDefault(ByRef Row As DataRow, ByVal ColName As String, Optional DefValue As String = "") As String
        If IsDBNull(Row(ColName)) Then
            Return DefValue
        Else
            Return Row(ColName).ToString()
        End If
    End Function

    Public Function ItemDefault(ByRef Row As DataRow, ByVal ColName As String, DefValue As Boolean) As Boolean
        If IsDBNull(Row(ColName)) Then
            Return DefValue
        Else
            ' Boolean.Parse takes only True or False text, so a cell holding 1 throws
            ' FormatException.
            Return Boolean.Parse(Row(ColName).ToString)
        End If
    End Function

    Public Function ItemDefault(ByRef Row As DataRow, ByVal ColName As String, DefValue As Double) As Double
        If IsDBNull(Row(ColName)) Then
            Return DefValue
        Else
            ' Parsing uses the current culture, and bad text throws instead of falling back to the
            ' default.
            Return Double.Parse(Row(ColName).ToString)
        End If
    End Function

    Public Function ItemDefault(ByRef Row As DataRow, ByVal ColName As String, DefValue As Integer) As Integer
        If IsDBNull(Row(ColName)) Then
            Return DefValue
        Else
            Return Integer.Parse(Row(ColName).ToString)
        End If
    End Function

    Public Function ItemDefault(ByRef Row As DataRow, ByVal ColName As String, DefValue As Decimal) As Decimal
        If IsDBNull(Row(ColName)) Then
            Return DefValue
        Else
            Return Decimal.Parse(Row(ColName).ToString)
        End If
    End Function

    Public Function ItemDefault(ByRef Row As DataRow, ByVal ColName As String, DefValue As Date) As Date
        If IsDBNull(Row(ColName)) Then
            Return DefValue
        Else
            Return Date.Parse(Row(ColName).ToString)
        End If
    End Function

End Module
