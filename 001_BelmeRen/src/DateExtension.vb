Imports System.Runtime.CompilerServices

''' <summary>
''' Dates as MySQL literals, and the month arithmetic of the policy terms.
''' </summary>
Public Module DateExtension

    <Extension()>
    Public Function ToMysqlDateString(ByVal Value As Date) As String
        Return Value.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
    End Function

    <Extension()>
    Public Function ToMysqlDateTimeString(ByVal Value As Date) As String
        Return Value.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
    End Function

    <Extension()>
    Public Function ToMysqlTimeString(ByVal Value As Date) As String
        Return Value.ToString("HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Whole calendar months from Since to Value.</summary>
    <Extension()>
    Public Function MonthDifference(ByVal Value As Date, ByVal Since As Date) As Integer
        Return (Value.Year - Since.Year) * 12 + Value.Month - Since.Month
    End Function

    Public Function Max(ByVal First As Date, ByVal Second As Date) As Date
        Return If(First > Second, First, Second)
    End Function

    Public Function Min(ByVal First As Date, ByVal Second As Date) As Date
        Return If(First < Second, First, Second)
    End Function
End Module

''' <summary>
''' Tests a value against a list of values.
''' </summary>
Public Module ObjectExtension

    <Extension()>
    Public Function [In](Of T)(ByVal Value As T, ByVal ParamArray Values() As T) As Boolean
        Return Values.Contains(Value)
    End Function
End Module

''' <summary>
''' Dictionary helpers for the value lists given to Insert and Update.
''' </summary>
Public Module DictionaryExtension

    <Extension()>
    Public Sub UpdateOrAddIfNotExist(Of TKey, TValue)(ByVal Dictio As Dictionary(Of TKey, TValue), ByVal Key As TKey, ByVal Value As TValue)
        Dictio(Key) = Value
    End Sub

    ''' <summary>Adds the pair only when the key is absent; an existing value stays.</summary>
    <Extension()>
    Public Sub AddIfNotExist(Of TKey, TValue)(ByVal Dictio As Dictionary(Of TKey, TValue), ByVal Key As TKey, ByVal Value As TValue)
        If Not Dictio.ContainsKey(Key) Then Dictio.Add(Key, Value)
    End Sub

    ''' <summary>key=value pairs on one line, for the error log.</summary>
    <Extension()>
    Public Function ToStringFlatDicti(Of TKey, TValue)(ByVal Dictio As Dictionary(Of TKey, TValue)) As String
        If Dictio Is Nothing Then Return ""
        Return String.Join("; ", Dictio.Select(Function(kv) kv.Key.ToString & "=" & Convert.ToString(kv.Value)))
    End Function

    ''' <summary>The value under Key, or Fallback when the key is absent (a setting with its default).</summary>
    <Extension()>
    Public Function ValueOr(Of TKey, TValue)(ByVal Dictio As Dictionary(Of TKey, TValue), ByVal Key As TKey, ByVal Fallback As TValue) As TValue
        Return If(Dictio.ContainsKey(Key), Dictio(Key), Fallback)
    End Function
End Module
