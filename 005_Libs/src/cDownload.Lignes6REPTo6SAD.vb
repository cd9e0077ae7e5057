' Parses fixed-width download lines into typed field objects, one nested class per element type,
' each deriving from LigneDownload. A class sets its element code and total length, then takes one
' string and cuts it at fixed 1-based positions with Mid, appending one field object per slice to
' m_lstChamp. The string constructors hand that same string to Entete, SousEntete and SetData in
' turn. Each field is exposed twice, by a numbered property and a mnemonic one, and both read and
' write the same list slot. Getters return list items as specific field types, which relies on the
' implicit narrowing that Option Strict Off allows.
Option Strict Off
Option Explicit On

Imports MySql.Data.MySqlClient

Partial Public Class cDownload
    Implements IDisposable

#Region "Classes LigneDownload"

    Partial Public Class ld_6REP
        Inherits LigneDownload

        ''' <summary>
        ''' Appends 22 fields to m_lstChamp in order, so list index n is the nth Add below; the
        ''' property getters depend on this order. Positions 1 to 30 are skipped here and slicing
        ''' starts at 31, reading contiguously through position 68 with no gaps. Mid does not throw
        ''' on a short string, so a line shorter than 68 characters yields short or empty text for
        ''' the trailing fields. Each call appends again, so a second call would add 22 more items
        ''' while the properties keep pointing at the first 22.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            ' Slot 0 covers positions 31 to 34; slot 1 starts right after at 35, and so on, each
            ' start being the previous start plus its width.
            m_lstChamp.Add(New N0(Mid(data, 31, 4), 4))
            m_lstChamp.Add(New N0(Mid(data, 35, 4), 4))
            m_lstChamp.Add(New Svar(Mid(data, 39, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 40, 1), 1))
            ' From here slots 4 to 17 are one- or two-character fields; for example slot 6 reads
            ' positions 43 to 44 and slot 10 reads position 51.
            m_lstChamp.Add(New N0(Mid(data, 41, 1), 1))
            m_lstChamp.Add(New N0(Mid(data, 42, 1), 1))
            m_lstChamp.Add(New N0(Mid(data, 43, 2), 2))
            m_lstChamp.Add(New N0(Mid(data, 45, 2), 2))
            m_lstChamp.Add(New N0(Mid(data, 47, 2), 2))
            m_lstChamp.Add(New N0(Mid(data, 49, 2), 2))
            m_lstChamp.Add(New N0(Mid(data, 51, 1), 1))
            m_lstChamp.Add(New N0(Mid(data, 52, 1), 1))
            m_lstChamp.Add(New N0(Mid(data, 53, 1), 1))
            m_lstChamp.Add(New N0(Mid(data, 54, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 55, 1), 1))
            m_lstChamp.Add(New N0(Mid(data, 56, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 57, 1), 1))
            m_lstChamp.Add(New N0(Mid(data, 58, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 59, 1), 1))
            ' The last three slots, 19 to 21, are three characters each, at 60 to 62, 63 to 65 and
            ' 66 to 68.
            m_lstChamp.Add(New Svar(Mid(data, 60, 3), 3))
            m_lstChamp.Add(New Svar(Mid(data, 63, 3), 3))
            m_lstChamp.Add(New Svar(Mid(data, 66, 3), 3))
        End Sub

        ''' <summary>
        ''' REP01 and FXID4 both map to slot 0. Assigning through either one replaces the object
        ''' that both return, so the two names can never disagree.
        ''' </summary>
        Public Property REP01() As N0
            Get
                Return m_lstChamp.Item(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(0) = Value
            End Set
        End Property

        Public Property FXID4() As N0
            Get
                Return m_lstChamp.Item(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(0) = Value
            End Set
        End Property

        Public Property REP02() As N0
            Get
                Return m_lstChamp.Item(1)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(1) = Value
            End Set
        End Property

        Public Property FXID4_1() As N0
            Get
                Return m_lstChamp.Item(1)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(1) = Value
            End Set
        End Property

        ''' <summary>
        ''' The declared type must match the object SetData put in this slot; slot 2 was built as
        ''' Svar from position 39, so the getter's conversion succeeds.
        ''' </summary>
        Public Property REP03() As Svar
            Get
                Return m_lstChamp.Item(2)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp.Item(2) = Value
            End Set
        End Property

        Public Property OOC() As Svar
            Get
                Return m_lstChamp.Item(2)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp.Item(2) = Value
            End Set
        End Property

        Public Property REP04() As Svar
            Get
                Return m_lstChamp.Item(3)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp.Item(3) = Value
            End Set
        End Property

        Public Property OOLY() As Svar
            Get
                Return m_lstChamp.Item(3)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp.Item(3) = Value
            End Set
        End Property

        Public Property REP05() As N0
            Get
                Return m_lstChamp.Item(4)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(4) = Value
            End Set
        End Property

        Public Property CLMH() As N0
            Get
                Return m_lstChamp.Item(4)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(4) = Value
            End Set
        End Property

        Public Property REP06() As N0
            Get
                Return m_lstChamp.Item(5)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(5) = Value
            End Set
        End Property

        Public Property CLMH_1() As N0
            Get
                Return m_lstChamp.Item(5)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(5) = Value
            End Set
        End Property

        Public Property REP07() As N0
            Get
                Return m_lstChamp.Item(6)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(6) = Value
            End Set
        End Property

        Public Property NBCA() As N0
            Get
                Return m_lstChamp.Item(6)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(6) = Value
            End Set
        End Property

        Public Property REP08() As N0
            Get
                Return m_lstChamp.Item(7)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(7) = Value
            End Set
        End Property

        Public Property NBMAC() As N0
            Get
                Return m_lstChamp.Item(7)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(7) = Value
            End Set
        End Property

        Public Property REP09() As N0
            Get
                Return m_lstChamp.Item(8)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(8) = Value
            End Set
        End Property

        Public Property NBMAC_1() As N0
            Get
                Return m_lstChamp.Item(8)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(8) = Value
            End Set
        End Property

        Public Property REP10() As N0
            Get
                Return m_lstChamp.Item(9)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(9) = Value
            End Set
        End Property

        Public Property NBCC() As N0
            Get
                Return m_lstChamp.Item(9)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(9) = Value
            End Set
        End Property

        ''' <summary>
        ''' Slot 10 holds the single character at position 51, the first of the one-character run
        ''' that ends at slot 18.
        ''' </summary>
        Public Property REP11() As N0
            Get
                Return m_lstChamp.Item(10)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(10) = Value
            End Set
        End Property

        Public Property NCVTP() As N0
            Get
                Return m_lstChamp.Item(10)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(10) = Value
            End Set
        End Property

        Public Property REP12() As N0
            Get
                Return m_lstChamp.Item(11)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(11) = Value
            End Set
        End Property

        Public Property NCVTP_1() As N0
            Get
                Return m_lstChamp.Item(11)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(11) = Value
            End Set
        End Property

        Public Property REP13() As N0
            Get
                Return m_lstChamp.Item(12)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(12) = Value
            End Set
        End Property

        Public Property NCVTP_2() As N0
            Get
                Return m_lstChamp.Item(12)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(12) = Value
            End Set
        End Property

        Public Property REP14() As N0
            Get
                Return m_lstChamp.Item(13)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(13) = Value
            End Set
        End Property

        Public Property CLRN() As N0
            Get
                Return m_lstChamp.Item(13)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(13) = Value
            End Set
        End Property

        ''' <summary>
        ''' Slot 14, position 55, is a Svar between N0 slots, matching the alternation of Add types
        ''' in SetData at positions 55 to 59.
        ''' </summary>
        Public Property REP15() As Svar
            Get
                Return m_lstChamp.Item(14)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp.Item(14) = Value
            End Set
        End Property

        Public Property CLYC() As Svar
            Get
                Return m_lstChamp.Item(14)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp.Item(14) = Value
            End Set
        End Property

        Public Property REP16() As N0
            Get
                Return m_lstChamp.Item(15)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(15) = Value
            End Set
        End Property

        Public Property CLNRN() As N0
            Get
                Return m_lstChamp.Item(15)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(15) = Value
            End Set
        End Property

        Public Property REP17() As Svar
            Get
                Return m_lstChamp.Item(16)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp.Item(16) = Value
            End Set
        End Property

        Public Property CLYC_1() As Svar
            Get
                Return m_lstChamp.Item(16)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp.Item(16) = Value
            End Set
        End Property

        Public Property REP18() As N0
            Get
                Return m_lstChamp.Item(17)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(17) = Value
            End Set
        End Property

        Public Property CLON() As N0
            Get
                Return m_lstChamp.Item(17)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp.Item(17) = Value
            End Set
        End Property

        Public Property REP19() As Svar
            Get
                Return m_lstChamp.Item(18)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp.Item(18) = Value
            End Set
        End Property

        Public Property CLYC_2() As Svar
            Get
                Return m_lstChamp.Item(18)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp.Item(18) = Value
            End Set
        End Property

        ''' <summary>
        ''' Slot 19 is the first three-character field, built from positions 60 to 62.
        ''' </summary>
        Public Property REP20() As Svar
            Get
                Return m_lstChamp.Item(19)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp.Item(19) = Value
            End Set
        End Property

        Public Property SPDIS() As Svar
            Get
                Return m_lstChamp.Item(19)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp.Item(19) = Value
            End Set
        End Property

        Public Property REP21() As Svar
            Get
                Return m_lstChamp.Item(20)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp.Item(20) = Value
            End Set
        End Property

        Public Property SPDIS_1() As Svar
            Get
                Return m_lstChamp.Item(20)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp.Item(20) = Value
            End Set
        End Property

        ''' <summary>
        ''' Final slot 21, holding positions 66 to 68; any index past 21 would fail because SetData
        ''' adds only 22 items.
        ''' </summary>
        Public Property REP22() As Svar
            Get
                Return m_lstChamp.Item(21)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp.Item(21) = Value
            End Set
        End Property

        Public Property SPDIS_2() As Svar
            Get
                Return m_lstChamp.Item(21)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp.Item(21) = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The Serializable attribute lets instances go through .NET serialization, which also requires
    ''' every object reachable from the instance to be serializable.
    ''' </summary>
    <Serializable()> _
    Public Class ld_5RMK
        Inherits LigneDownload

        ''' <summary>
        ''' Builds a placeholder record when AutoFill is True; with the default False only the type
        ''' code and length are set, and m_lstChamp is left without the fields SetData would add.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            MyBase.New()

            m_TypeElement = "5RMK"
            ' 30 prefix characters plus 200 plus 10 gives 240, the length the string constructor
            ' checks for and pads to.
            m_Len = (31 - 1) + 200 + 10

            If AutoFill Then
                Dim sNew As String
                ' Worked trace: 10 spaces go to Entete, then the same text padded to 30 spaces
                ' goes to SousEntete, then it is padded to 240 with '?' for SetData. Every field
                ' slice therefore starts at 31 or later and is made only of '?', e.g. DEREF gets
                ' "??" and RMKTX gets 160 '?'.
                sNew = StrDup(10, " ")
                Entete.SetData(sNew)
                sNew = sNew.PadRight(31 - 1, " "c)
                SousEntete.SetData(sNew)
                sNew = sNew.PadRight(m_Len, "?"c)
                SetData(sNew)
                ' These assignments come after Entete.SetData has loaded the blank prefix, so the
                ' header's designator and length are the last values written.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        ''' <summary>
        ''' Parses a line that is expected to be exactly m_Len (240) characters.
        ''' </summary>
        Public Sub New(ByVal data As String)
            MyBase.New()
            m_TypeElement = "5RMK"
            m_Len = (31 - 1) + 200 + 10

            ' On a length mismatch a message box is shown, which blocks until the user dismisses
            ' it, and processing then continues. Only a short string is repaired; a longer one is
            ' parsed as is, and SetData never reads past position 197.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 5RMK (data<>len)")
                If Len(data) < m_Len Then
                    ' Padding with '?' to 240 ensures every Mid slice in SetData gets its full
                    ' width; e.g. a 100-character line leaves RMKTX with 65 real characters
                    ' followed by 95 '?'.
                    data = data.PadRight(m_Len, "?"c)
                End If
            End If
            ' The full string goes to all three parsers; the header objects and SetData each pick
            ' their own positions from it.
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Appends five fields: slots 0 and 1 are two-digit N0 values at 31 to 32 and 33 to 34,
        ''' slot 2 is one character at 35, slot 3 is 160 characters, and slot 4 is two characters.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New N0(Mid(data, 31, 2), 2))     'DEREF
            m_lstChamp.Add(New N0(Mid(data, 33, 2), 2))     'RMKNO
            ' YN is built from the text alone with no width argument; Mid still limits it to the
            ' single character at 35.
            m_lstChamp.Add(New YN(Mid(data, 35, 1)))        'RMIND
            ' 160 characters starting at 36 end at 195.
            m_lstChamp.Add(New Svar(Mid(data, 36, 160), 160))    'RMKTX
            ' Positions 196 to 197; the rest of the 240-character line, 198 to 240, goes into no
            ' field here.
            m_lstChamp.Add(New Svar(Mid(data, 196, 2), 2))    'RMKCD
        End Sub

        ''' <summary>
        ''' Each numbered property RMK0n shares a slot with the mnemonic that follows it, so setting
        ''' RMK01 also changes DEREF.
        ''' </summary>
        Public Property RMK01() As N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property

        Public Property DEREF() As N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property

        Public Property RMK02() As N0
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(1) = Value
            End Set
        End Property

        Public Property RMKNO() As N0
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(1) = Value
            End Set
        End Property

        ''' <summary>
        ''' Slot 2 is typed YN because SetData built it with New YN.
        ''' </summary>
        Public Property RMK03() As YN
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(2) = Value
            End Set
        End Property

        Public Property RMIND() As YN
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(2) = Value
            End Set
        End Property

        ''' <summary>
        ''' RMKTX's 160-character Svar lives in slot 3; a replacement assigned through either name
        ''' should keep that width so the line layout stays intact.
        ''' </summary>
        Public Property RMK04() As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property

        Public Property RMKTX() As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property

        Public Property RMK05() As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(4) = Value
            End Set
        End Property

        Public Property RMKCD() As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(4) = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Same serialization rule as ld_5RMK applies to this class.
    ''' </summary>
    <Serializable()> _
    Public Class ld_6SAC
        Inherits LigneDownload
        ''' <summary>
        ''' Same AutoFill sequence as ld_5RMK with code "6SAC" and the same 240-character length.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            MyBase.New()
            m_TypeElement = "6SAC"
            m_Len = (31 - 1) + 200 + 10

            If AutoFill Then
                Dim sNew As String
                sNew = StrDup(10, " ")
                Entete.SetData(sNew)
                sNew = sNew.PadRight(31 - 1, " "c)
                SousEntete.SetData(sNew)
                ' After padding, positions 31 to 240 are all '?', so the DT6 date slots start as
                ' "??????" and the YN slot as "?".
                sNew = sNew.PadRight(m_Len, "?"c)
                SetData(sNew)
                ' Set last so the group designator and length overwrite whatever the blank header
                ' text produced.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If

        End Sub

        ''' <summary>
        ''' Same length check and padding as ld_5RMK; a short line is filled with '?' so the later
        ''' fields, such as DESC at 134 to 193, are not cut short.
        ''' </summary>
        Public Sub New(ByVal data As String)
            MyBase.New()
            m_TypeElement = "6SAC"
            m_Len = (31 - 1) + 200 + 10

            If Len(data) <> m_Len Then
                ' The message box appears for both short and long input, but only short input is
                ' changed.
                MsgBox("Erreur dans new 6SAC (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?"c)
                End If
            End If
            ' Entete, SousEntete and SetData each parse the same full string.
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)


        End Sub

        ''' <summary>
        ''' Appends 17 fields read contiguously from position 31 through 194; the list order defines
        ''' the indexes SAC01 to SAC17 use, so inserting an Add here shifts every later property.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New Svar(Mid(data, 31, 5), 5))     'AUCOV
            ' DT6 takes no width; the 6 characters come only from the Mid length, 36 to 41 here
            ' and 42 to 47 for EXPDT.
            m_lstChamp.Add(New DT6(Mid(data, 36, 6)))    'EFFDT
            m_lstChamp.Add(New DT6(Mid(data, 42, 6)))    'EXPDT
            m_lstChamp.Add(New N0(Mid(data, 48, 3), 3))     'COINS
            ' Ten characters at 51 to 60; the two S2 fields that follow take 12 each, 61 to 72 and
            ' 73 to 84.
            m_lstChamp.Add(New S5(Mid(data, 51, 10), 10))   'RATE
            m_lstChamp.Add(New S2(Mid(data, 61, 12), 12))   'FPREM
            m_lstChamp.Add(New S2(Mid(data, 73, 12), 12))   'CPREM
            m_lstChamp.Add(New N0(Mid(data, 85, 2), 2))     'OCCUR
            m_lstChamp.Add(New Svar(Mid(data, 87, 10), 10))   'FRMNO
            m_lstChamp.Add(New DT6(Mid(data, 97, 6)))    'FEDDT
            ' LMT1 and LMT2 are eight-digit N0 fields at 103 to 110 and 111 to 118, directly
            ' followed by the six-digit DEAMT at 119 to 124.
            m_lstChamp.Add(New N0(Mid(data, 103, 8), 8))    'LMT1
            m_lstChamp.Add(New N0(Mid(data, 111, 8), 8))    'LMT2
            m_lstChamp.Add(New N0(Mid(data, 119, 6), 6))    'DEAMT
            m_lstChamp.Add(New Svar(Mid(data, 125, 6), 6))    'NUMV
            m_lstChamp.Add(New Svar(Mid(data, 131, 3), 3))    'AUOPT
            ' 60 characters at 134 to 193, which leaves one position for the indicator.
            m_lstChamp.Add(New Svar(Mid(data, 134, 60), 60))    'DESC
            ' Position 194 is the last one read; 195 to 240 go into no field here.
            m_lstChamp.Add(New YN(Mid(data, 194, 1)))    'YNIND
        End Sub

        ''' <summary>
        ''' Numbered and mnemonic properties come in pairs over one slot, SAC01 with AUCOV through
        ''' SAC17 with YNIND.
        ''' </summary>
        Public Property SAC01() As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(0) = Value
            End Set
        End Property

        Public Property AUCOV() As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(0) = Value
            End Set
        End Property

        Public Property SAC02() As DT6
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(1) = Value
            End Set
        End Property

        Public Property EFFDT() As DT6
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(1) = Value
            End Set
        End Property

        Public Property SAC03() As DT6
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(2) = Value
            End Set
        End Property

        Public Property EXPDT() As DT6
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(2) = Value
            End Set
        End Property

        Public Property SAC04() As N0
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(3) = Value
            End Set
        End Property

        Public Property COINS() As N0
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(3) = Value
            End Set
        End Property

        ''' <summary>
        ''' Slot 4 was built as S5; assigning an object of another type through RATE is rejected at
        ''' compile time by the S5 parameter.
        ''' </summary>
        Public Property SAC05() As S5
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal Value As S5)
                m_lstChamp(4) = Value
            End Set
        End Property

        Public Property RATE() As S5
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal Value As S5)
                m_lstChamp(4) = Value
            End Set
        End Property

        Public Property SAC06() As S2
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal Value As S2)
                m_lstChamp(5) = Value
            End Set
        End Property

        Public Property FPREM() As S2
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal Value As S2)
                m_lstChamp(5) = Value
            End Set
        End Property

        Public Property SAC07() As S2
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal Value As S2)
                m_lstChamp(6) = Value
            End Set
        End Property

        Public Property CPREM() As S2
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal Value As S2)
                m_lstChamp(6) = Value
            End Set
        End Property

        Public Property SAC08() As N0
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(7) = Value
            End Set
        End Property

        Public Property OCCUR() As N0
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(7) = Value
            End Set
        End Property

        Public Property SAC09() As Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(8) = Value
            End Set
        End Property

        Public Property FRMNO() As Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(8) = Value
            End Set
        End Property

        ''' <summary>
        ''' Slot 9 holds the third DT6, taken from positions 97 to 102.
        ''' </summary>
        Public Property SAC10() As DT6
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(9) = Value
            End Set
        End Property

        Public Property FEDDT() As DT6
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(9) = Value
            End Set
        End Property

        Public Property SAC11() As N0
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(10) = Value
            End Set
        End Property

        Public Property LMT1() As N0
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(10) = Value
            End Set
        End Property

        Public Property SAC12() As N0
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(11) = Value
            End Set
        End Property

        Public Property LMT2() As N0
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(11) = Value
            End Set
        End Property

        Public Property SAC13() As N0
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(12) = Value
            End Set
        End Property

        Public Property DEAMT() As N0
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(12) = Value
            End Set
        End Property

        Public Property SAC14() As Svar
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(13) = Value
            End Set
        End Property

        Public Property NUMV() As Svar
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(13) = Value
            End Set
        End Property

        Public Property SAC15() As Svar
            Get
                Return m_lstChamp(14)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(14) = Value
            End Set
        End Property

        Public Property AUOPT() As Svar
            Get
                Return m_lstChamp(14)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(14) = Value
            End Set
        End Property

        Public Property SAC16() As Svar
            Get
                Return m_lstChamp(15)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(15) = Value
            End Set
        End Property

        Public Property DESC() As Svar
            Get
                Return m_lstChamp(15)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(15) = Value
            End Set
        End Property

        ''' <summary>
        ''' Slot 16, the last index, is a YN from position 194.
        ''' </summary>
        Public Property SAC17() As YN
            Get
                Return m_lstChamp(16)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(16) = Value
            End Set
        End Property

        Public Property YNIND() As YN
            Get
                Return m_lstChamp(16)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(16) = Value
            End Set
        End Property

    End Class

    Partial Public Class ld_6SAD
        Inherits LigneDownload

        ''' <summary>
        ''' Same AutoFill pattern with type "6SAD" and length 240; SetData here is the ld_6SAD
        ''' member, so its field layout decides what the '?' padding fills.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            MyBase.New()

            m_TypeElement = "6SAD"
            m_Len = (31 - 1) + 200 + 10

            If AutoFill Then
                Dim sNew As String
                sNew = StrDup(10, " ")
                Entete.SetData(sNew)
                sNew = sNew.PadRight(31 - 1, " "c)
                SousEntete.SetData(sNew)
                ' The text reaching SetData is 30 spaces followed by 210 '?', so any field
                ' starting at 31 or later holds only '?'.
                sNew = sNew.PadRight(m_Len, "?"c)
                SetData(sNew)
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If

        End Sub

        ''' <summary>
        ''' Parses a real 6SAD line; the length check, message box and '?' padding work as in
        ''' ld_5RMK.
        ''' </summary>
        Public Sub New(ByVal data As String)
            MyBase.New()

            m_TypeElement = "6SAD"
            m_Len = (31 - 1) + 200 + 10

            ' A mismatch does not stop construction; the line is still parsed after the message is
            ' dismissed.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6SAD (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?"c)
                End If
            End If
            ' Header, sub-header and body are loaded in this order from the same padded string.
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)

        End Sub

    End Class
#End Region

End Class
