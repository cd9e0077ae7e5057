' Maps fixed-width download text lines onto typed field objects for two record classes nested in
' cDownload. ld_5UMD.SetData cuts 49 fields out of one line by 1-based position and appends them,
' in order, to the inherited m_lstChamp list. Every public property then reads or replaces one
' list entry by index. Each index can be reached under two names: a numbered UMDnn name and a
' second name. ld_6UMP's constructors set the type code "6UMP" and the expected length 240, then
' hand one string to the header, the sub-header and SetData, in that order.
#Region "Imports"
Imports System
Imports System.Data.SqlClient
Imports System.Math
#End Region

Partial Public Class cDownload
    Implements IDisposable

    Partial Public Class ld_5UMD
        Inherits LigneDownload


        ''' <summary>
        ''' Reads ten repeated groups of three fields, then nineteen single fields. Each Mid start
        ''' is the previous start plus the previous width, so the positions run unbroken from 31 to
        ''' 188 and this method never reads the first 30 characters. The properties address these
        ''' entries as indices 0 to 48, so they match the fields only if the list was empty before
        ''' this call. Moving, widening or inserting a field means shifting every later start and
        ''' every later property index.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            ' Group 1 of 10. Each group is 13 characters wide (2 + 2 + 9), so group k starts at 31
            ' + 13*(k-1). For group 4 that gives 31 + 39 = 70, which matches the UMD10 start
            ' below.
            m_lstChamp.Add(New Svar(Mid(data, 31, 2), 2)) 'UMD01
            m_lstChamp.Add(New N0(Mid(data, 33, 2), 2)) 'UMD02
            ' Mid(data, 35, 9) covers positions 35 through 43, so the next group starts at 44.
            m_lstChamp.Add(New S0(Mid(data, 35, 9), 9)) 'UMD03
            m_lstChamp.Add(New Svar(Mid(data, 44, 2), 2)) 'UMD04
            m_lstChamp.Add(New N0(Mid(data, 46, 2), 2)) 'UMD05
            m_lstChamp.Add(New S0(Mid(data, 48, 9), 9)) 'UMD06
            m_lstChamp.Add(New Svar(Mid(data, 57, 2), 2)) 'UMD07
            m_lstChamp.Add(New N0(Mid(data, 59, 2), 2)) 'UMD08
            m_lstChamp.Add(New S0(Mid(data, 61, 9), 9)) 'UMD09
            m_lstChamp.Add(New Svar(Mid(data, 70, 2), 2)) 'UMD10
            m_lstChamp.Add(New N0(Mid(data, 72, 2), 2)) 'UMD11
            m_lstChamp.Add(New S0(Mid(data, 74, 9), 9)) 'UMD12
            m_lstChamp.Add(New Svar(Mid(data, 83, 2), 2)) 'UMD13
            ' Group 5 starts at 31 + 52 = 83, so its second field sits at 85 to 86, index 13.
            m_lstChamp.Add(New N0(Mid(data, 85, 2), 2)) 'UMD14
            m_lstChamp.Add(New S0(Mid(data, 87, 9), 9)) 'UMD15
            m_lstChamp.Add(New Svar(Mid(data, 96, 2), 2)) 'UMD16
            m_lstChamp.Add(New N0(Mid(data, 98, 2), 2)) 'UMD17
            m_lstChamp.Add(New S0(Mid(data, 100, 9), 9)) 'UMD18
            m_lstChamp.Add(New Svar(Mid(data, 109, 2), 2)) 'UMD19
            m_lstChamp.Add(New N0(Mid(data, 111, 2), 2)) 'UMD20
            m_lstChamp.Add(New S0(Mid(data, 113, 9), 9)) 'UMD21
            m_lstChamp.Add(New Svar(Mid(data, 122, 2), 2)) 'UMD22
            m_lstChamp.Add(New N0(Mid(data, 124, 2), 2)) 'UMD23
            m_lstChamp.Add(New S0(Mid(data, 126, 9), 9)) 'UMD24
            ' Group 9 starts at 31 + 104 = 135, which is index 24, the first of its three entries.
            m_lstChamp.Add(New Svar(Mid(data, 135, 2), 2)) 'UMD25
            m_lstChamp.Add(New N0(Mid(data, 137, 2), 2)) 'UMD26
            m_lstChamp.Add(New S0(Mid(data, 139, 9), 9)) 'UMD27
            m_lstChamp.Add(New Svar(Mid(data, 148, 2), 2)) 'UMD28
            m_lstChamp.Add(New N0(Mid(data, 150, 2), 2)) 'UMD29
            m_lstChamp.Add(New S0(Mid(data, 152, 9), 9)) 'UMD30
            ' The repeated groups end at 160: group 10 starts at 148 and spans 13 characters. The
            ' single fields therefore begin at 161, which is index 30 in the list.
            m_lstChamp.Add(New Svar(Mid(data, 161, 2), 2)) 'UMD31
            ' Widths change from here on, so each start must be recomputed from the one before it:
            ' 161 + 2 = 163, then 163 + 1 = 164.
            m_lstChamp.Add(New Svar(Mid(data, 163, 1), 1)) 'UMD32
            m_lstChamp.Add(New N0(Mid(data, 164, 2), 2)) 'UMD33
            m_lstChamp.Add(New Svar(Mid(data, 166, 2), 2)) 'UMD34
            ' This is the only N1 field: three characters at 168 to 170, stored at index 34.
            m_lstChamp.Add(New N1(Mid(data, 168, 3), 3)) 'UMD35
            m_lstChamp.Add(New N0(Mid(data, 171, 3), 3)) 'UMD36
            m_lstChamp.Add(New N0(Mid(data, 174, 3), 3)) 'UMD37
            m_lstChamp.Add(New Svar(Mid(data, 177, 1), 1)) 'UMD38
            m_lstChamp.Add(New Svar(Mid(data, 178, 1), 1)) 'UMD39
            ' YN is built from the text alone, with no width argument. Its one character at 179
            ' still has to be counted, which puts the next start at 180.
            m_lstChamp.Add(New YN(Mid(data, 179, 1))) 'UMD40
            ' Eight consecutive one-character fields at 180 through 187, indices 40 to 47.
            m_lstChamp.Add(New Svar(Mid(data, 180, 1), 1)) 'UMD41
            m_lstChamp.Add(New Svar(Mid(data, 181, 1), 1)) 'UMD42
            m_lstChamp.Add(New Svar(Mid(data, 182, 1), 1)) 'UMD43
            m_lstChamp.Add(New Svar(Mid(data, 183, 1), 1)) 'UMD44
            m_lstChamp.Add(New Svar(Mid(data, 184, 1), 1)) 'UMD45
            m_lstChamp.Add(New Svar(Mid(data, 185, 1), 1)) 'UMD46
            m_lstChamp.Add(New Svar(Mid(data, 186, 1), 1)) 'UMD47
            m_lstChamp.Add(New Svar(Mid(data, 187, 1), 1)) 'UMD48
            ' The last character read is 188, short of the 240 characters the 6UMP constructors
            ' pad to. For a line shorter than 188, Mid returns a shorter or empty string for the
            ' fields past its end instead of raising, so short input gives short field text rather
            ' than an error.
            m_lstChamp.Add(New YN(Mid(data, 188, 1))) 'UMD49
        End Sub

        ''' <summary>
        ''' Each field has two properties over the same list index: this numbered one and a named
        ''' one right after it. Reading either returns the same entry, and setting either replaces
        ''' the entry both then return. Index 0 holds the two characters at positions 31 to 32.
        ''' </summary>
        Public Property UMD01() As Svar
            Get
                Return m_lstChamp.Item(0)
            End Get
            Set(ByVal monobjet As Svar)
                ' Puts the given object at index 0 in place of the parsed one, so RTYPE returns it
                ' from then on as well.
                m_lstChamp.Item(0) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' Second name for index 0. The RTYPE names repeat across the ten groups as RTYPE, RTYPE_1
        ''' … RTYPE_9 on indices 0, 3, 6 … 27, so suffix n points at index 3n and position 31 + 13n.
        ''' </summary>
        Public Property RTYPE() As Svar
            Get
                Return m_lstChamp.Item(0)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(0) = monobjet
            End Set
        End Property
        Public Property UMD02() As N0
            Get
                Return m_lstChamp.Item(1)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(1) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' The NORIS names follow the same pattern at index 3n + 1, two characters starting at 33 +
        ''' 13n. Here n = 0, so positions 33 to 34.
        ''' </summary>
        Public Property NORIS() As N0
            Get
                Return m_lstChamp.Item(1)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(1) = monobjet
            End Set
        End Property
        Public Property UMD03() As S0
            Get
                Return m_lstChamp.Item(2)
            End Get
            Set(ByVal monobjet As S0)
                m_lstChamp.Item(2) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' The ADDCH names sit at index 3n + 2, nine characters starting at 35 + 13n. ADDCH itself
        ''' covers 35 to 43.
        ''' </summary>
        Public Property ADDCH() As S0
            Get
                Return m_lstChamp.Item(2)
            End Get
            Set(ByVal monobjet As S0)
                m_lstChamp.Item(2) = monobjet
            End Set
        End Property
        Public Property UMD04() As Svar
            Get
                Return m_lstChamp.Item(3)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(3) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' RTYPE_1 is index 3, positions 44 to 45, the same entry as UMD04.
        ''' </summary>
        Public Property RTYPE_1() As Svar
            Get
                Return m_lstChamp.Item(3)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(3) = monobjet
            End Set
        End Property
        Public Property UMD05() As N0
            Get
                Return m_lstChamp.Item(4)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(4) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' NORIS_1 is 3*1 + 1 = 4, the two characters at 46 to 47, the same entry as UMD05.
        ''' </summary>
        Public Property NORIS_1() As N0
            Get
                Return m_lstChamp.Item(4)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(4) = monobjet
            End Set
        End Property
        Public Property UMD06() As S0
            Get
                Return m_lstChamp.Item(5)
            End Get
            Set(ByVal monobjet As S0)
                m_lstChamp.Item(5) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' ADDCH_1 is index 5, positions 48 to 56.
        ''' </summary>
        Public Property ADDCH_1() As S0
            Get
                Return m_lstChamp.Item(5)
            End Get
            Set(ByVal monobjet As S0)
                m_lstChamp.Item(5) = monobjet
            End Set
        End Property
        Public Property UMD07() As Svar
            Get
                Return m_lstChamp.Item(6)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(6) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' RTYPE_2 is index 6, start 31 + 26 = 57, positions 57 to 58.
        ''' </summary>
        Public Property RTYPE_2() As Svar
            Get
                Return m_lstChamp.Item(6)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(6) = monobjet
            End Set
        End Property
        Public Property UMD08() As N0
            Get
                Return m_lstChamp.Item(7)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(7) = monobjet
            End Set
        End Property
        Public Property NORIS_2() As N0
            Get
                Return m_lstChamp.Item(7)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(7) = monobjet
            End Set
        End Property
        Public Property UMD09() As S0
            Get
                Return m_lstChamp.Item(8)
            End Get
            Set(ByVal monobjet As S0)
                m_lstChamp.Item(8) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' ADDCH_2 is 3*2 + 2 = 8, start 35 + 26 = 61, positions 61 to 69.
        ''' </summary>
        Public Property ADDCH_2() As S0
            Get
                Return m_lstChamp.Item(8)
            End Get
            Set(ByVal monobjet As S0)
                m_lstChamp.Item(8) = monobjet
            End Set
        End Property
        Public Property UMD10() As Svar
            Get
                Return m_lstChamp.Item(9)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(9) = monobjet
            End Set
        End Property
        Public Property RTYPE_3() As Svar
            Get
                Return m_lstChamp.Item(9)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(9) = monobjet
            End Set
        End Property
        Public Property UMD11() As N0
            Get
                Return m_lstChamp.Item(10)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(10) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' NORIS_3 is index 10, start 33 + 39 = 72, positions 72 to 73.
        ''' </summary>
        Public Property NORIS_3() As N0
            Get
                Return m_lstChamp.Item(10)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(10) = monobjet
            End Set
        End Property
        Public Property UMD12() As S0
            Get
                Return m_lstChamp.Item(11)
            End Get
            Set(ByVal monobjet As S0)
                m_lstChamp.Item(11) = monobjet
            End Set
        End Property
        Public Property ADDCH_3() As S0
            Get
                Return m_lstChamp.Item(11)
            End Get
            Set(ByVal monobjet As S0)
                m_lstChamp.Item(11) = monobjet
            End Set
        End Property
        Public Property UMD13() As Svar
            Get
                Return m_lstChamp.Item(12)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(12) = monobjet
            End Set
        End Property
        Public Property RTYPE_4() As Svar
            Get
                Return m_lstChamp.Item(12)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(12) = monobjet
            End Set
        End Property
        Public Property UMD14() As N0
            Get
                Return m_lstChamp.Item(13)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(13) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' NORIS_4 is 3*4 + 1 = 13, start 33 + 52 = 85, positions 85 to 86.
        ''' </summary>
        Public Property NORIS_4() As N0
            Get
                Return m_lstChamp.Item(13)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(13) = monobjet
            End Set
        End Property
        Public Property UMD15() As S0
            Get
                Return m_lstChamp.Item(14)
            End Get
            Set(ByVal monobjet As S0)
                m_lstChamp.Item(14) = monobjet
            End Set
        End Property
        Public Property ADDCH_4() As S0
            Get
                Return m_lstChamp.Item(14)
            End Get
            Set(ByVal monobjet As S0)
                m_lstChamp.Item(14) = monobjet
            End Set
        End Property
        Public Property UMD16() As Svar
            Get
                Return m_lstChamp.Item(15)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(15) = monobjet
            End Set
        End Property
        Public Property RTYPE_5() As Svar
            Get
                Return m_lstChamp.Item(15)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(15) = monobjet
            End Set
        End Property
        Public Property UMD17() As N0
            Get
                Return m_lstChamp.Item(16)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(16) = monobjet
            End Set
        End Property
        Public Property NORIS_5() As N0
            Get
                Return m_lstChamp.Item(16)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(16) = monobjet
            End Set
        End Property
        Public Property UMD18() As S0
            Get
                Return m_lstChamp.Item(17)
            End Get
            Set(ByVal monobjet As S0)
                m_lstChamp.Item(17) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' ADDCH_5 is index 17, start 35 + 65 = 100, positions 100 to 108.
        ''' </summary>
        Public Property ADDCH_5() As S0
            Get
                Return m_lstChamp.Item(17)
            End Get
            Set(ByVal monobjet As S0)
                m_lstChamp.Item(17) = monobjet
            End Set
        End Property
        Public Property UMD19() As Svar
            Get
                Return m_lstChamp.Item(18)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(18) = monobjet
            End Set
        End Property
        Public Property RTYPE_6() As Svar
            Get
                Return m_lstChamp.Item(18)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(18) = monobjet
            End Set
        End Property
        Public Property UMD20() As N0
            Get
                Return m_lstChamp.Item(19)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(19) = monobjet
            End Set
        End Property
        Public Property NORIS_6() As N0
            Get
                Return m_lstChamp.Item(19)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(19) = monobjet
            End Set
        End Property
        Public Property UMD21() As S0
            Get
                Return m_lstChamp.Item(20)
            End Get
            Set(ByVal monobjet As S0)
                m_lstChamp.Item(20) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' ADDCH_6 is index 20, start 35 + 78 = 113, positions 113 to 121.
        ''' </summary>
        Public Property ADDCH_6() As S0
            Get
                Return m_lstChamp.Item(20)
            End Get
            Set(ByVal monobjet As S0)
                m_lstChamp.Item(20) = monobjet
            End Set
        End Property
        Public Property UMD22() As Svar
            Get
                Return m_lstChamp.Item(21)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(21) = monobjet
            End Set
        End Property
        Public Property RTYPE_7() As Svar
            Get
                Return m_lstChamp.Item(21)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(21) = monobjet
            End Set
        End Property
        Public Property UMD23() As N0
            Get
                Return m_lstChamp.Item(22)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(22) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' NORIS_7 is index 22, start 33 + 91 = 124, positions 124 to 125.
        ''' </summary>
        Public Property NORIS_7() As N0
            Get
                Return m_lstChamp.Item(22)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(22) = monobjet
            End Set
        End Property
        Public Property UMD24() As S0
            Get
                Return m_lstChamp.Item(23)
            End Get
            Set(ByVal monobjet As S0)
                m_lstChamp.Item(23) = monobjet
            End Set
        End Property
        Public Property ADDCH_7() As S0
            Get
                Return m_lstChamp.Item(23)
            End Get
            Set(ByVal monobjet As S0)
                m_lstChamp.Item(23) = monobjet
            End Set
        End Property
        Public Property UMD25() As Svar
            Get
                Return m_lstChamp.Item(24)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(24) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' RTYPE_8 is index 24, start 31 + 104 = 135, positions 135 to 136.
        ''' </summary>
        Public Property RTYPE_8() As Svar
            Get
                Return m_lstChamp.Item(24)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(24) = monobjet
            End Set
        End Property
        Public Property UMD26() As N0
            Get
                Return m_lstChamp.Item(25)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(25) = monobjet
            End Set
        End Property
        Public Property NORIS_8() As N0
            Get
                Return m_lstChamp.Item(25)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(25) = monobjet
            End Set
        End Property
        Public Property UMD27() As S0
            Get
                Return m_lstChamp.Item(26)
            End Get
            Set(ByVal monobjet As S0)
                m_lstChamp.Item(26) = monobjet
            End Set
        End Property
        Public Property ADDCH_8() As S0
            Get
                Return m_lstChamp.Item(26)
            End Get
            Set(ByVal monobjet As S0)
                m_lstChamp.Item(26) = monobjet
            End Set
        End Property
        Public Property UMD28() As Svar
            Get
                Return m_lstChamp.Item(27)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(27) = monobjet
            End Set
        End Property
        Public Property RTYPE_9() As Svar
            Get
                Return m_lstChamp.Item(27)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(27) = monobjet
            End Set
        End Property
        Public Property UMD29() As N0
            Get
                Return m_lstChamp.Item(28)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(28) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' NORIS_9 is index 28, start 33 + 117 = 150, positions 150 to 151.
        ''' </summary>
        Public Property NORIS_9() As N0
            Get
                Return m_lstChamp.Item(28)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(28) = monobjet
            End Set
        End Property
        Public Property UMD30() As S0
            Get
                Return m_lstChamp.Item(29)
            End Get
            Set(ByVal monobjet As S0)
                m_lstChamp.Item(29) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' ADDCH_9 is index 29, start 35 + 117 = 152, positions 152 to 160. It is the last field of
        ''' the repeated groups.
        ''' </summary>
        Public Property ADDCH_9() As S0
            Get
                Return m_lstChamp.Item(29)
            End Get
            Set(ByVal monobjet As S0)
                m_lstChamp.Item(29) = monobjet
            End Set
        End Property
        Public Property UMD31() As Svar
            Get
                Return m_lstChamp.Item(30)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(30) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' The ZZDEL names cover single Svar fields after the groups. They are numbered by their
        ''' order among themselves, not by index: ZZDEL is 30, ZZDEL_1 is 31, ZZDEL_2 is 33, ZZDEL_3
        ''' is 37, ZZDEL_4 is 38, and ZZDEL_5 to ZZDEL_12 are 40 to 47.
        ''' </summary>
        Public Property ZZDEL() As Svar
            Get
                Return m_lstChamp.Item(30)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(30) = monobjet
            End Set
        End Property
        Public Property UMD32() As Svar
            Get
                Return m_lstChamp.Item(31)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(31) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' ZZDEL_1 is the single character at position 163, index 31.
        ''' </summary>
        Public Property ZZDEL_1() As Svar
            Get
                Return m_lstChamp.Item(31)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(31) = monobjet
            End Set
        End Property
        Public Property UMD33() As N0
            Get
                Return m_lstChamp.Item(32)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(32) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' NOPRO is index 32, the two characters at 164 to 165. It sits between ZZDEL_1 and
        ''' ZZDEL_2, which is why the ZZDEL suffixes skip index 32.
        ''' </summary>
        Public Property NOPRO() As N0
            Get
                Return m_lstChamp.Item(32)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(32) = monobjet
            End Set
        End Property
        Public Property UMD34() As Svar
            Get
                Return m_lstChamp.Item(33)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(33) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' ZZDEL_2 is index 33, the two characters at 166 to 167.
        ''' </summary>
        Public Property ZZDEL_2() As Svar
            Get
                Return m_lstChamp.Item(33)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(33) = monobjet
            End Set
        End Property
        Public Property UMD35() As N1
            Get
                Return m_lstChamp.Item(34)
            End Get
            Set(ByVal monobjet As N1)
                m_lstChamp.Item(34) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' LENG shares index 34 and the N1 type with UMD35: three characters at 168 to 170.
        ''' </summary>
        Public Property LENG() As N1
            Get
                Return m_lstChamp.Item(34)
            End Get
            Set(ByVal monobjet As N1)
                m_lstChamp.Item(34) = monobjet
            End Set
        End Property
        Public Property UMD36() As N0
            Get
                Return m_lstChamp.Item(35)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(35) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' HORSE is index 35, positions 171 to 173.
        ''' </summary>
        Public Property HORSE() As N0
            Get
                Return m_lstChamp.Item(35)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(35) = monobjet
            End Set
        End Property
        Public Property UMD37() As N0
            Get
                Return m_lstChamp.Item(36)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(36) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' SPEED is index 36, positions 174 to 176. It is the last three-character field before the
        ''' one-character run.
        ''' </summary>
        Public Property SPEED() As N0
            Get
                Return m_lstChamp.Item(36)
            End Get
            Set(ByVal monobjet As N0)
                m_lstChamp.Item(36) = monobjet
            End Set
        End Property
        Public Property UMD38() As Svar
            Get
                Return m_lstChamp.Item(37)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(37) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' ZZDEL_3 is index 37, the single character at 177.
        ''' </summary>
        Public Property ZZDEL_3() As Svar
            Get
                Return m_lstChamp.Item(37)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(37) = monobjet
            End Set
        End Property
        Public Property UMD39() As Svar
            Get
                Return m_lstChamp.Item(38)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(38) = monobjet
            End Set
        End Property
        Public Property ZZDEL_4() As Svar
            Get
                Return m_lstChamp.Item(38)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(38) = monobjet
            End Set
        End Property
        Public Property UMD40() As YN
            Get
                Return m_lstChamp.Item(39)
            End Get
            Set(ByVal monobjet As YN)
                m_lstChamp.Item(39) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' RVIND is index 39, the single character at 179, and it shares the YN type with UMD40.
        ''' </summary>
        Public Property RVIND() As YN
            Get
                Return m_lstChamp.Item(39)
            End Get
            Set(ByVal monobjet As YN)
                m_lstChamp.Item(39) = monobjet
            End Set
        End Property
        Public Property UMD41() As Svar
            Get
                Return m_lstChamp.Item(40)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(40) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' ZZDEL_5 is index 40, position 180, the first of the eight one-character fields that end
        ''' with ZZDEL_12 at 187.
        ''' </summary>
        Public Property ZZDEL_5() As Svar
            Get
                Return m_lstChamp.Item(40)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(40) = monobjet
            End Set
        End Property
        Public Property UMD42() As Svar
            Get
                Return m_lstChamp.Item(41)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(41) = monobjet
            End Set
        End Property
        Public Property ZZDEL_6() As Svar
            Get
                Return m_lstChamp.Item(41)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(41) = monobjet
            End Set
        End Property
        Public Property UMD43() As Svar
            Get
                Return m_lstChamp.Item(42)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(42) = monobjet
            End Set
        End Property
        Public Property ZZDEL_7() As Svar
            Get
                Return m_lstChamp.Item(42)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(42) = monobjet
            End Set
        End Property
        Public Property UMD44() As Svar
            Get
                Return m_lstChamp.Item(43)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(43) = monobjet
            End Set
        End Property
        Public Property ZZDEL_8() As Svar
            Get
                Return m_lstChamp.Item(43)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(43) = monobjet
            End Set
        End Property
        Public Property UMD45() As Svar
            Get
                Return m_lstChamp.Item(44)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(44) = monobjet
            End Set
        End Property
        Public Property ZZDEL_9() As Svar
            Get
                Return m_lstChamp.Item(44)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(44) = monobjet
            End Set
        End Property
        Public Property UMD46() As Svar
            Get
                Return m_lstChamp.Item(45)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(45) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' ZZDEL_10 is index 45, position 185.
        ''' </summary>
        Public Property ZZDEL_10() As Svar
            Get
                Return m_lstChamp.Item(45)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(45) = monobjet
            End Set
        End Property
        Public Property UMD47() As Svar
            Get
                Return m_lstChamp.Item(46)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(46) = monobjet
            End Set
        End Property
        Public Property ZZDEL_11() As Svar
            Get
                Return m_lstChamp.Item(46)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(46) = monobjet
            End Set
        End Property
        Public Property UMD48() As Svar
            Get
                Return m_lstChamp.Item(47)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(47) = monobjet
            End Set
        End Property
        Public Property ZZDEL_12() As Svar
            Get
                Return m_lstChamp.Item(47)
            End Get
            Set(ByVal monobjet As Svar)
                m_lstChamp.Item(47) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' Index 48 is the highest index any property here reads. The list must hold at least 49
        ''' entries for every property to have a field behind it.
        ''' </summary>
        Public Property UMD49() As YN
            Get
                Return m_lstChamp.Item(48)
            End Get
            Set(ByVal monobjet As YN)
                m_lstChamp.Item(48) = monobjet
            End Set
        End Property
        ''' <summary>
        ''' FPIND is the last entry, the single character at position 188.
        ''' </summary>
        Public Property FPIND() As YN
            Get
                Return m_lstChamp.Item(48)
            End Get
            Set(ByVal monobjet As YN)
                m_lstChamp.Item(48) = monobjet
            End Set
        End Property

    End Class

    Partial Public Class ld_6UMP
        Inherits LigneDownload


        ''' <summary>
        ''' With AutoFill False, only the type code and length are set. With True, the constructor
        ''' builds a placeholder line and runs the same three parse calls as the string constructor
        ''' on it.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            MyBase.New()
            ' Both constructors set these two values before anything is parsed. The AutoFill
            ' branch uses m_Len as the final padding width.
            m_TypeElement = "6UMP"
            m_Len = 240
            If AutoFill Then
                ' Ten spaces go to the header parser first.
                Dim sData As String = Space(10)
                Entete.SetData(sData)

                ' The same string is extended, not replaced, so the sub-header sees the header's
                ' 10 spaces plus 20 more: 30 spaces in all.
                sData = sData.PadRight(30, " ")
                SousEntete.SetData(sData)

                ' Padding with "?" up to 240 gives 30 spaces followed by 210 question marks for
                ' the body. Each parser therefore sees the full prefix it would find in a real
                ' line.
                sData = sData.PadRight(m_Len, "?")
                SetData(sData)

                ' These are assigned after all three SetData calls, so the header ends up holding
                ' ElementType and ElementLen rather than whatever it parsed from the spaces.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub
        ''' <summary>
        ''' Parses an existing line. A length other than 240 shows a message box, which waits for
        ''' the user before parsing continues. A short line is then padded with "?" to 240, while a
        ''' longer one is parsed as given. Example: 200 characters shows the message and appends 40
        ''' "?"; 250 characters shows the message and leaves the line unchanged.
        ''' </summary>
        Public Sub New(ByVal data As String)
            MyBase.New()
            m_TypeElement = "6UMP"
            m_Len = 240
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6UMP (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?")
                End If
            End If
            ' The same whole string goes to all three parsers, each reading its own positions from
            ' it. The body SetData is called last.
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

    End Class

End Class
