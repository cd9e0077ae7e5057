' Extracts typed subsets of the parsed lines held in lstTrans, chosen by the four-character group
' designator in each line's header, and links child groups to parents through the reference fields
' of the sub-header. Entete and SousEntete slice a raw line's fixed-width header (characters 1 to
' 10) and sub-header (11 to 30), and rebuild them padded. A child points at its parent by holding
' the parent's designator, level and iteration in its Ref fields. ChampDownload holds one
' fixed-width field value, and DTX, DT8, DT6 and DT4 add date checking, parsing and formatting on
' top of it. Dispose empties every field, then the line list and the warning list.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Reflection

Partial Public Class cDownload
    Implements IDisposable

#Region "Méthode outil popuplation ListeDownload"

    ''' <summary>
    ''' Builds the list on the first call only. The Static local keeps it for the life of this
    ''' cDownload instance, so lines added to lstTrans afterwards are not picked up. Each matching
    ''' LigneDownload is converted to ld_6ODI implicitly under Option Strict Off, which throws
    ''' InvalidCastException at run time if the object is not of that type.
    ''' </summary>
    Public Function Get_6ODIs() As List(Of ld_6ODI)
        Static _lst6ODI As List(Of ld_6ODI) = Nothing
        If _lst6ODI Is Nothing Then
            _lst6ODI = New List(Of ld_6ODI)
            For Each tmpDwn As LigneDownload In lstTrans
                If tmpDwn.Entete.GroupDesignator = "6ODI" Then _lst6ODI.Add(tmpDwn)
            Next
        End If
        Return _lst6ODI
    End Function
    ''' <summary>
    ''' Same cached filter as Get_6ODIs, for "5PTS". Each Get_ method has its own Static list, so
    ''' each one is cached independently of the others.
    ''' </summary>
    Public Function Get_5PTSs() As List(Of ld_5PTS)
        Static _lst5PTSs As List(Of ld_5PTS) = Nothing
        If _lst5PTSs Is Nothing Then
            _lst5PTSs = New List(Of ld_5PTS)
            For Each tmpDwn As LigneDownload In lstTrans
                If tmpDwn.Entete.GroupDesignator = "5PTS" Then _lst5PTSs.Add(tmpDwn)
            Next
        End If
        Return _lst5PTSs
    End Function
    Public Function Get_5RMKs() As List(Of ld_5RMK)
        Static _lst5RMKs As List(Of ld_5RMK) = Nothing
        If _lst5RMKs Is Nothing Then
            _lst5RMKs = New List(Of ld_5RMK)
            For Each tmpDwn As LigneDownload In lstTrans
                If tmpDwn.Entete.GroupDesignator = "5RMK" Then _lst5RMKs.Add(tmpDwn)
            Next
        End If
        Return _lst5RMKs
    End Function
    Public Function Get_6SADs() As List(Of ld_6SAD)
        Static _lst6SADs As List(Of ld_6SAD) = Nothing
        If _lst6SADs Is Nothing Then
            _lst6SADs = New List(Of ld_6SAD)
            For Each tmpDwn As LigneDownload In lstTrans
                If tmpDwn.Entete.GroupDesignator = "6SAD" Then _lst6SADs.Add(tmpDwn)
            Next
        End If
        Return _lst6SADs
    End Function
    Public Function Get_6SAVs() As List(Of ld_6SAV)
        Static _lst6SAVs As List(Of ld_6SAV) = Nothing
        If _lst6SAVs Is Nothing Then
            _lst6SAVs = New List(Of ld_6SAV)
            For Each tmpDwn As LigneDownload In lstTrans
                If tmpDwn.Entete.GroupDesignator = "6SAV" Then _lst6SAVs.Add(tmpDwn)
            Next
        End If
        Return _lst6SAVs
    End Function
    Public Function Get_5SNGs() As List(Of ld_5SNG)
        Static _lst5SNGs As List(Of ld_5SNG) = Nothing
        If _lst5SNGs Is Nothing Then
            _lst5SNGs = New List(Of ld_5SNG)
            For Each tmpDwn As LigneDownload In lstTrans
                If tmpDwn.Entete.GroupDesignator = "5SNG" Then _lst5SNGs.Add(tmpDwn)
            Next
        End If
        Return _lst5SNGs
    End Function
    ''' <summary>
    ''' Unlike the Get_ methods above, this builds a fresh list on every call, with no caching. A
    ''' 5AOI line is kept when its three Ref fields equal the parent's designator, level and
    ''' iteration, the same three values SetParent copies. Values are compared as strings, so "01"
    ''' and "1" do not match. EnfantDe is only read, despite ByRef.
    ''' </summary>
    Public Function Get_5AOIs_EnfantDe(ByRef EnfantDe As LigneDownload) As List(Of ld_5AOI)
        Dim _lst5AOI As List(Of ld_5AOI) = Nothing
        If _lst5AOI Is Nothing Then _lst5AOI = New List(Of ld_5AOI)
        For Each tmpLD As LigneDownload In lstTrans
            If tmpLD.Entete.GroupDesignator = "5AOI" Then
                ' The parent's designator comes from its Entete, while its level and iteration
                ' come from its SousEntete.
                If EnfantDe.Entete.GroupDesignator = tmpLD.SousEntete.RefGroupDesignator AndAlso EnfantDe.SousEntete.GroupLevel = tmpLD.SousEntete.RefGroupLevel AndAlso EnfantDe.SousEntete.Iteration = tmpLD.SousEntete.RefIteration Then
                    _lst5AOI.Add(tmpLD)
                End If
            End If
        Next
        Return _lst5AOI
    End Function
    ''' <summary>
    ''' Same child search as Get_5AOIs_EnfantDe, filtered on "6CVH". An empty list, never Nothing,
    ''' means there is no child.
    ''' </summary>
    Public Function Get_6CVHs_EnfantDe(ByRef EnfantDe As LigneDownload) As List(Of ld_6CVH)
        Dim _lst6CVH As List(Of ld_6CVH) = Nothing
        If _lst6CVH Is Nothing Then _lst6CVH = New List(Of ld_6CVH)
        For Each tmpLD As LigneDownload In lstTrans
            If tmpLD.Entete.GroupDesignator = "6CVH" Then
                If EnfantDe.Entete.GroupDesignator = tmpLD.SousEntete.RefGroupDesignator AndAlso EnfantDe.SousEntete.GroupLevel = tmpLD.SousEntete.RefGroupLevel AndAlso EnfantDe.SousEntete.Iteration = tmpLD.SousEntete.RefIteration Then
                    _lst6CVH.Add(tmpLD)
                End If
            End If
        Next
        Return _lst6CVH
    End Function
    Public Function Get_6HRUs_EnfantDe(ByRef EnfantDe As LigneDownload) As List(Of ld_6HRU)
        Dim _lst6HRU As List(Of ld_6HRU) = Nothing
        If _lst6HRU Is Nothing Then _lst6HRU = New List(Of ld_6HRU)
        For Each tmpLD As LigneDownload In lstTrans
            If tmpLD.Entete.GroupDesignator = "6HRU" Then
                If EnfantDe.Entete.GroupDesignator = tmpLD.SousEntete.RefGroupDesignator AndAlso EnfantDe.SousEntete.GroupLevel = tmpLD.SousEntete.RefGroupLevel AndAlso EnfantDe.SousEntete.Iteration = tmpLD.SousEntete.RefIteration Then
                    _lst6HRU.Add(tmpLD)
                End If
            End If
        Next
        Return _lst6HRU
    End Function
    Public Function Get_6IIGs_EnfantDe(ByRef EnfantDe As LigneDownload) As List(Of ld_6IIG)
        Dim _lst6IIG As List(Of ld_6IIG) = Nothing
        If _lst6IIG Is Nothing Then _lst6IIG = New List(Of ld_6IIG)
        For Each tmpLD As LigneDownload In lstTrans
            If tmpLD.Entete.GroupDesignator = "6IIG" Then
                If EnfantDe.Entete.GroupDesignator = tmpLD.SousEntete.RefGroupDesignator AndAlso EnfantDe.SousEntete.GroupLevel = tmpLD.SousEntete.RefGroupLevel AndAlso EnfantDe.SousEntete.Iteration = tmpLD.SousEntete.RefIteration Then
                    _lst6IIG.Add(tmpLD)
                End If
            End If
        Next
        Return _lst6IIG
    End Function
    Public Function Get_6PPIs_EnfantDe(ByRef EnfantDe As LigneDownload) As List(Of ld_6PPI)
        Dim _lst6PPI As List(Of ld_6PPI) = Nothing
        If _lst6PPI Is Nothing Then _lst6PPI = New List(Of ld_6PPI)
        For Each tmpLD As LigneDownload In lstTrans
            If tmpLD.Entete.GroupDesignator = "6PPI" Then
                If EnfantDe.Entete.GroupDesignator = tmpLD.SousEntete.RefGroupDesignator AndAlso EnfantDe.SousEntete.GroupLevel = tmpLD.SousEntete.RefGroupLevel AndAlso EnfantDe.SousEntete.Iteration = tmpLD.SousEntete.RefIteration Then
                    _lst6PPI.Add(tmpLD)
                End If
            End If
        Next
        Return _lst6PPI
    End Function
    Public Function Get_6PPSs_EnfantDe(ByRef EnfantDe As LigneDownload) As List(Of ld_6PPS)
        Dim _lst6PPS As List(Of ld_6PPS) = Nothing
        If _lst6PPS Is Nothing Then _lst6PPS = New List(Of ld_6PPS)
        For Each tmpLD As LigneDownload In lstTrans
            If tmpLD.Entete.GroupDesignator = "6PPS" Then
                If EnfantDe.Entete.GroupDesignator = tmpLD.SousEntete.RefGroupDesignator AndAlso EnfantDe.SousEntete.GroupLevel = tmpLD.SousEntete.RefGroupLevel AndAlso EnfantDe.SousEntete.Iteration = tmpLD.SousEntete.RefIteration Then
                    _lst6PPS.Add(tmpLD)
                End If
            End If
        Next
        Return _lst6PPS
    End Function
    Public Function Get_6SACs_EnfantDe(ByRef EnfantDe As LigneDownload) As List(Of ld_6SAC)
        Dim _lst6SAC As List(Of ld_6SAC) = Nothing
        If _lst6SAC Is Nothing Then _lst6SAC = New List(Of ld_6SAC)
        For Each tmpLD As LigneDownload In lstTrans
            If tmpLD.Entete.GroupDesignator = "6SAC" Then
                If EnfantDe.Entete.GroupDesignator = tmpLD.SousEntete.RefGroupDesignator AndAlso EnfantDe.SousEntete.GroupLevel = tmpLD.SousEntete.RefGroupLevel AndAlso EnfantDe.SousEntete.Iteration = tmpLD.SousEntete.RefIteration Then
                    _lst6SAC.Add(tmpLD)
                End If
            End If
        Next
        Return _lst6SAC
    End Function
    Public Function Get_6SAHs_EnfantDe(ByRef EnfantDe As LigneDownload) As List(Of ld_6SAH)
        Dim _lst6SAH As List(Of ld_6SAH) = Nothing
        If _lst6SAH Is Nothing Then _lst6SAH = New List(Of ld_6SAH)
        For Each tmpLD As LigneDownload In lstTrans
            If tmpLD.Entete.GroupDesignator = "6SAH" Then
                If EnfantDe.Entete.GroupDesignator = tmpLD.SousEntete.RefGroupDesignator AndAlso EnfantDe.SousEntete.GroupLevel = tmpLD.SousEntete.RefGroupLevel AndAlso EnfantDe.SousEntete.Iteration = tmpLD.SousEntete.RefIteration Then
                    _lst6SAH.Add(tmpLD)
                End If
            End If
        Next
        Return _lst6SAH
    End Function
    Public Function Get_6WAIs_EnfantDe(ByRef EnfantDe As LigneDownload) As List(Of ld_6WAI)
        Dim _lst6WAI As List(Of ld_6WAI) = Nothing
        If _lst6WAI Is Nothing Then _lst6WAI = New List(Of ld_6WAI)
        For Each tmpLD As LigneDownload In lstTrans
            If tmpLD.Entete.GroupDesignator = "6WAI" Then
                If EnfantDe.Entete.GroupDesignator = tmpLD.SousEntete.RefGroupDesignator AndAlso EnfantDe.SousEntete.GroupLevel = tmpLD.SousEntete.RefGroupLevel AndAlso EnfantDe.SousEntete.Iteration = tmpLD.SousEntete.RefIteration Then
                    _lst6WAI.Add(tmpLD)
                End If
            End If
        Next
        Return _lst6WAI
    End Function
    Public Function Get_6WSGs_EnfantDe(ByRef EnfantDe As LigneDownload) As List(Of ld_6WSG)
        Dim _lst6WSG As List(Of ld_6WSG) = Nothing
        If _lst6WSG Is Nothing Then _lst6WSG = New List(Of ld_6WSG)
        For Each tmpLD As LigneDownload In lstTrans
            If tmpLD.Entete.GroupDesignator = "6WSG" Then
                If EnfantDe.Entete.GroupDesignator = tmpLD.SousEntete.RefGroupDesignator AndAlso EnfantDe.SousEntete.GroupLevel = tmpLD.SousEntete.RefGroupLevel AndAlso EnfantDe.SousEntete.Iteration = tmpLD.SousEntete.RefIteration Then
                    _lst6WSG.Add(tmpLD)
                End If
            End If
        Next
        Return _lst6WSG
    End Function
    ''' <summary>
    ''' Inverse of the EnfantDe searches. It reads the Ref fields of ParentDe, which is the child
    ''' whose parent is sought, and returns the first line in lstTrans, in list order, whose
    ''' designator, level and iteration match them. It returns Nothing when no line matches, so
    ''' callers must test the result.
    ''' </summary>
    Public Function Get_ParentDe(ByRef ParentDe As LigneDownload) As LigneDownload
        For Each tmpLD As LigneDownload In lstTrans
            If tmpLD.Entete.GroupDesignator = ParentDe.SousEntete.RefGroupDesignator AndAlso tmpLD.SousEntete.GroupLevel = ParentDe.SousEntete.RefGroupLevel AndAlso tmpLD.SousEntete.Iteration = ParentDe.SousEntete.RefIteration Then
                Return tmpLD
            End If
        Next
        Return Nothing
    End Function
#End Region

    ''' <summary>
    ''' Fixed-width record header covering characters 1 to 10 of a raw line.
    ''' </summary>
    Public Structure Entete
        Dim GroupDesignator As String ' Champ(4)
        Dim GroupLength As String ' Champ(3)
        Dim FormatFlag As String ' Champ(1)
        Dim Reverver As String ' Champ(2)

        ''' <summary>
        ''' Mid is 1-based and returns a shorter or empty string when Data is too short, so a
        ''' truncated line gives short fields rather than an error.
        ''' </summary>
        Public Sub SetData(ByVal Data As String)
            GroupDesignator = Mid(Data, 1, 4)
            GroupLength = Mid(Data, 5, 3)
            FormatFlag = Mid(Data, 8, 1)
            Reverver = Mid(Data, 9, 2)
        End Sub
        ''' <summary>
        ''' Rebuilds the 10-character header by padding each field to its width. PadRight never
        ''' truncates, so a field assigned directly with a longer value lengthens the output. A
        ''' field still Nothing throws NullReferenceException, so SetData or assignments must come
        ''' first.
        ''' </summary>
        Public Function CSIOValue() As String
            Return GroupDesignator.ToString.PadRight(4, " ") + _
            GroupLength.ToString.PadRight(3, " ") + _
            FormatFlag.ToString.PadRight(1, " ") + _
            Reverver.ToString.PadRight(2, " ")
        End Function
    End Structure
    ''' <summary>
    ''' Sub-header covering characters 11 to 30. The trailing numbers on the SetData lines are
    ''' cumulative end offsets within that 20-character block.
    ''' </summary>
    Public Structure SousEntete
        Dim GroupLevel As String 'Champ (2)
        Dim Iteration As String 'Champ (4)
        Dim RefGroupDesignator As String 'Champ (4)
        Dim RefGroupLevel As String 'Champ (2)
        Dim RefIteration As String 'Champ (4)
        Dim ActionFlag As String 'Champ (3)
        Dim Reverver As String 'Champ (1)
        Private m_Data As String

        Public Sub SetData(ByVal Data As String)
            m_Data = Data
            GroupLevel = Mid(Data, 11, 2)       '2
            Iteration = Mid(Data, 13, 4)        '6
            RefGroupDesignator = Mid(Data, 17, 4)     '10
            RefGroupLevel = Mid(Data, 21, 2)    '12
            RefIteration = Mid(Data, 23, 4) '16
            ActionFlag = Mid(Data, 27, 3)   '19
            Reverver = Mid(Data, 30, 1) '20
            ' Overwrites the first assignment, so DataBloc holds only the 20-character sub-header
            ' slice, not the whole line.
            m_Data = Mid(Data, 11, 20)
        End Sub
        ''' <summary>
        ''' Same padding rule as Entete.CSIOValue, producing the 20-character sub-header from the
        ''' current field values.
        ''' </summary>
        Public Function CSIOValue() As String
            Return GroupLevel.ToString.PadRight(2, " ") + _
            Iteration.ToString.PadRight(4, " ") + _
            RefGroupDesignator.ToString.PadRight(4, " ") + _
            RefGroupLevel.ToString.PadRight(2, " ") + _
            RefIteration.ToString.PadRight(4, " ") + _
            ActionFlag.ToString.PadRight(3, " ") + _
            Reverver.ToString.PadRight(1, " ")
        End Function
        ''' <summary>
        ''' Captured when SetData runs. SetParent and direct field changes do not update it, so it
        ''' can differ from CSIOValue after them.
        ''' </summary>
        Public ReadOnly Property DataBloc As String
            Get
                Return m_Data
            End Get
        End Property
        ''' <summary>
        ''' Links this sub-header to a parent so that Get_ParentDe and the EnfantDe searches find
        ''' the pair. Only the three Ref fields change. Because SousEntete is a structure, calling
        ''' this on a copy leaves the line it came from unchanged.
        ''' </summary>
        Public Sub SetParent(ByRef parent As LigneDownload)
            RefGroupDesignator = parent.Entete.GroupDesignator
            RefGroupLevel = parent.SousEntete.GroupLevel
            RefIteration = parent.SousEntete.Iteration
        End Sub
    End Structure
    ''' <summary>
    ''' Base for one fixed-width field: m_Valeur holds the raw text and MaxSize the width used when
    ''' the field is written out.
    ''' </summary>
    Public MustInherit Class ChampDownload
        ''' <summary>
        ''' Counts reads of a date through the DT8 and DT6 Value getters. Nothing here resets it.
        ''' </summary>
        Protected Friend m_Utilisation As Integer = 0
        Public m_Valeur As String
        Private m_MaxSize As Integer
        Public ReadOnly Property Utilisation() As Integer
            Get
                Return m_Utilisation
            End Get
        End Property
        ''' <summary>
        ''' Empties the value but leaves Utilisation and the width unchanged.
        ''' </summary>
        Public Sub Reset()
            m_Valeur = String.Empty
        End Sub
        Protected Friend Property MaxSize As Integer
            Get
                Return m_MaxSize
            End Get
            Set(ByVal value As Integer)
                m_MaxSize = value
            End Set
        End Property

        ''' <summary>
        ''' Public read-only view of the same width that MaxSize sets.
        ''' </summary>
        Public ReadOnly Property Size As Integer
            Get
                Return m_MaxSize
            End Get
        End Property


        ''' <summary>
        ''' True when anything other than "?" and whitespace remains, e.g. " ?? " gives False and
        ''' "A?" gives True. Throws if m_Valeur is still Nothing.
        ''' </summary>
        Public Overridable ReadOnly Property AvecData() As Boolean
            Get
                Return m_Valeur.Replace("?", String.Empty).Trim <> String.Empty
            End Get
        End Property
        ''' <summary>
        ''' The getter forces the width: with MaxSize 5, "ABC" gives "ABC  " and "ABCDEFG" gives
        ''' "ABCDE". The setter turns Nothing into an empty string but does not trim, so the stored
        ''' value can be longer than the width.
        ''' </summary>
        Public Property CSIOValue() As String
            Get
                If m_Valeur.Length > m_MaxSize Then
                    Return m_Valeur.Substring(0, m_MaxSize)
                Else
                    Return m_Valeur.PadRight(m_MaxSize, " ")
                End If
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) Then
                    m_Valeur = String.Empty
                Else
                    m_Valeur = value
                End If
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Date-valued field. Subclasses set the width and the text layout, while the members here
    ''' check the raw text and read or write it as a date.
    ''' </summary>
    Public MustInherit Class DTX
        Inherits ChampDownload

        Public MustOverride Property Value() As Date
        ''' <summary>
        ''' Stricter than the base test. InStr gives the position of the first "?", and any non-zero
        ''' position converts to True under Option Strict Off, so any "?" means no date. A trimmed
        ''' value of one character also means no date. Two or more non-blank characters count as
        ''' data, without checking that they parse.
        ''' </summary>
        Public Overrides ReadOnly Property AvecData() As Boolean
            Get
                'on test pour avoir une date valide
                'seuls les Downloads IN
                If InStr(m_Valeur, "?") Then
                    Return False
                ElseIf m_Valeur.Trim.Length > 0 Then
                    If m_Valeur.Trim.Length > 1 Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End Get
        End Property
        ''' <summary>
        ''' Default indexed property: field(fallback) returns the parsed date when AvecData is True
        ''' and the fallback otherwise, so a blank or "?" field never reaches the parser. A read
        ''' through it counts in Utilisation.
        ''' </summary>
        Default Public ReadOnly Property ValueSinon(ByVal Val As Date) As Date
            Get
                If AvecData Then
                    Return Value
                Else
                    Return Val
                End If
            End Get
        End Property

        ''' <summary>
        ''' Accepts any object, such as a string or a Date. IsDate also accepts strings that parse
        ''' as dates in the current culture.
        ''' </summary>
        Public WriteOnly Property SetValue As Object
            Set(value As Object)
                ' Values that are not dates, and the null date, are ignored silently, and the field
                ' keeps its previous value.
                If IsDate(value) AndAlso CDate(value) <> mEvroren.g_DateNull Then
                    Me.Value = CDate(value)
                End If
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Eight-character date: a four-digit year, a two-digit month and a two-digit day.
    ''' </summary>
    <DefaultMemberAttribute("Value")> _
    Public Class DT8
        Inherits DTX
        Public Sub New()
            MaxSize = 8
        End Sub
        Public Sub New(ByVal val As String)
            MaxSize = 8
            m_Valeur = val
        End Sub
        ''' <summary>
        ''' Each read increments Utilisation. CInt throws on non-numeric text, so check AvecData or
        ''' use ValueSinon first. DateSerial rolls out-of-range months and days forward rather than
        ''' failing, e.g. month 13 becomes January of the next year.
        ''' </summary>
        Public Overrides Property Value() As Date
            Get
                m_Utilisation += 1
                'yyyyMMdd
                Return DateSerial(CInt(Mid(m_Valeur, 1, 4)), CInt(Mid(m_Valeur, 5, 2)), CInt(Mid(m_Valeur, 7, 2)))
            End Get
            Set(ByVal value As Date)
                ' Writes exactly eight digits, matching MaxSize, and does not count as a use.
                m_Valeur = value.ToString("yyyyMMdd")
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Six-character date in which the first two characters encode the year, followed by a
    ''' two-digit month and a two-digit day.
    ''' </summary>
    <DefaultMemberAttribute("Value")> _
    Public Class DT6
        Inherits DTX
        Public Sub New()
            MaxSize = 6
        End Sub
        Public Sub New(ByVal val As String)
            MaxSize = 6
            m_Valeur = val
        End Sub
        Public Overrides Property Value() As Date
            Get
                m_Utilisation += 1
                'yymmdd
                Dim AAAA As String = Mid(m_Valeur, 1, 2)
                ' A leading digit always means a 1900s year: "98" reads as 1998.
                If (IsNumeric(Mid(AAAA, 1, 1))) Then
                    AAAA = "19" + AAAA
                Else
                    ' A leading letter encodes the decade from 2000, and the second character
                    ' gives the year within it: "B5" gives 2000 + 10 × (66 − 65) + 5 = 2015. The
                    ' integer result is converted back to a string for AAAA.
                    AAAA = 2000 + 10 * (Asc(Mid(AAAA, 1, 1)) - 65) + CInt(Mid(AAAA, 2, 1))
                End If
                Return DateSerial(CInt(AAAA), CInt(Mid(m_Valeur, 3, 2)), CInt(Mid(m_Valeur, 5, 2)))
            End Get
            Set(ByVal value As Date)
                'yymmdd
                Dim AAAA As String = "00"
                Dim oDt As Date = value
                ' Inverse of the getter: 1998 becomes "98", and 2015 becomes Chr(66) "B" plus its
                ' last digit "5". Letters A to Z cover the years 2000 to 2259.
                If oDt.Year < 2000 Then
                    AAAA = oDt.Year.ToString.Substring(2)
                Else
                    ' / is floating-point division in Visual Basic and Int rounds down, so every
                    ' year from 2010 to 2019 gives 1.
                    Dim L As Short = Int((oDt.Year - 2000) / 10)
                    AAAA = Chr(L + 65) + oDt.Year.ToString.Substring(3)
                End If
                m_Valeur = AAAA + oDt.ToString("MM") + oDt.ToString("dd")
            End Set
        End Property
    End Class
    <DefaultMemberAttribute("Value")> _
    Partial Public Class DT4
        Inherits DTX
        ''' <summary>
        ''' Four-character date field. Only its width and raw text are set here.
        ''' </summary>
        Public Sub New()
            MaxSize = 4
        End Sub
        Public Sub New(ByVal val As String)
            MaxSize = 4
            m_Valeur = val
        End Sub
    End Class
#Region " IDisposable Support "

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Guard so that a second Dispose call does nothing.
        If Not Me.disposedValue Then
            If Me.lstTrans IsNot Nothing Then
                ' Blanks every field's value before dropping each line's field list, so code still
                ' holding a ChampDownload sees an empty value rather than the old data.
                For Each tmpLD As LigneDownload In Me.lstTrans
                    For Each tmpChamp As ChampDownload In tmpLD.m_lstChamp
                        tmpChamp.m_Valeur = String.Empty
                    Next
                    tmpLD.m_lstChamp.Clear()
                    tmpLD.m_lstChamp = Nothing
                Next
                ' After this, lstTrans is Nothing, so the scanning methods above must not be
                ' called on a disposed instance.
                Me.lstTrans.Clear()
                Me.lstTrans = Nothing
            End If
            If m_Warning IsNot Nothing Then
                m_Warning.Clear()
                m_Warning = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs the cleanup, then tells the runtime not to call a finalizer for this object.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
