' Parses two 240-column fixed-width download records, 6CVP and 6CVS, into ordered lists of typed
' field objects kept in the inherited m_lstChamp list. Each SetData slices columns 31 onward with
' Mid, whose positions are 1-based, and appends one field object per slice in a fixed order. The
' first 30 columns are left to the Entete and SousEntete objects. The properties then reach those
' fields only by list index. Each index is exposed under a numbered name and a mnemonic alias, so
' both names read and replace the same entry. The indices are positional, so SetData must have run
' once, in this order, before any property is used.
Option Compare Binary
Option Explicit On
Option Strict On


Partial Public Class cDownload
  Implements IDisposable

#Region "6CVP"
  Partial Public Class ld_6CVP
    Inherits LigneDownload

    ''' <summary>
    ''' Appends 23 fields covering columns 31 through 239. Each slice starts where the previous one
    ''' ended: Mid(data, 33, 5) reads columns 33 to 37, so the next slice begins at 38. The list is
    ''' only appended to and never cleared. A second call would add another 23 entries after index
    ''' 22, while the properties would keep reading the first set. If data ends early, Mid returns
    ''' the shorter remainder, or an empty string once the start is past the end, rather than
    ''' raising an error.
    ''' </summary>
    Public Sub SetData(ByVal data As String) 
            ' Index 0, columns 31 to 32, read through both CVP01 and NLSCD.
            Me.m_lstChamp.Add(New Svar(Mid(data, 31, 2), 2)) 'Cvp01
            Me.m_lstChamp.Add(New Svar(Mid(data, 33, 5), 5)) 'Cvp02
            Me.m_lstChamp.Add(New Svar(Mid(data, 38, 5), 5)) 'Cvp03
            Me.m_lstChamp.Add(New Svar(Mid(data, 43, 5), 5)) 'Cvp04
            Me.m_lstChamp.Add(New Svar(Mid(data, 48, 5), 5)) 'Cvp05
            Me.m_lstChamp.Add(New Svar(Mid(data, 53, 5), 5)) 'Cvp06
            Me.m_lstChamp.Add(New Svar(Mid(data, 58, 5), 5)) 'Cvp07
            ' YN receives only the one-character slice for column 63 with no width argument,
            ' unlike Svar, which is given its width explicitly.
            Me.m_lstChamp.Add(New YN(Mid(data, 63, 1))) 'Cvp08
            Me.m_lstChamp.Add(New Svar(Mid(data, 64, 1), 1)) 'Cvp09
            ' Six columns, 65 to 70, stored at index 9 for CVP10 and FCSAN.
            Me.m_lstChamp.Add(New N0(Mid(data, 65, 6), 6)) 'Cvp10
            Me.m_lstChamp.Add(New S0(Mid(data, 71, 10), 10)) 'Cvp11
            ' Two 12-column S2 slices sit back to back, at 81 to 92 and 93 to 104. They have the
            ' same type, so swapping these lines would raise no cast error but would silently
            ' exchange the values seen through PAYAM and EXPAM.
            Me.m_lstChamp.Add(New S2(Mid(data, 81, 12), 12)) 'Cvp12
            Me.m_lstChamp.Add(New S2(Mid(data, 93, 12), 12)) 'Cvp13
            Me.m_lstChamp.Add(New N0(Mid(data, 105, 6), 6)) 'Cvp14
            ' Dt8 takes the eight columns 111 to 118 with no width argument, at index 14.
            Me.m_lstChamp.Add(New Dt8(Mid(data, 111, 8))) 'Cvp15
            Me.m_lstChamp.Add(New Svar(Mid(data, 119, 1), 1)) 'Cvp16
            ' Five columns, 120 to 124, at index 16, read through CVP17 and PCTFT.
            Me.m_lstChamp.Add(New N2(Mid(data, 120, 5), 5)) 'Cvp17
            Me.m_lstChamp.Add(New Svar(Mid(data, 125, 16), 16)) 'Cvp18
            Me.m_lstChamp.Add(New Svar(Mid(data, 141, 10), 10)) 'Cvp19
            Me.m_lstChamp.Add(New Svar(Mid(data, 151, 30), 30)) 'Cvp20
            Me.m_lstChamp.Add(New Svar(Mid(data, 181, 15), 15)) 'Cvp21
            Me.m_lstChamp.Add(New Svar(Mid(data, 196, 30), 30)) 'Cvp22
            ' Last slice, columns 226 to 239, at index 22 for CVP23 and PHONE.
            Me.m_lstChamp.Add(New Svar(Mid(data, 226, 14), 14)) 'Cvp23
    End Sub

    ''' <summary>
    ''' Under Option Strict the stored entry must be cast explicitly. CType throws
    ''' InvalidCastException if the object at index 0 is not a Svar, for instance if the list was
    ''' filled in a different order.
    ''' </summary>
    Public Property CVP01() As Svar
      Get
        Return CType(m_lstChamp(0), Svar)
      End Get
      Set(ByVal Value As Svar)
        ' Replaces the list entry with the given object instead of copying into the existing one,
        ' so NLSCD at once returns this same object. Passing Nothing stores Nothing at index 0.
        m_lstChamp(0) = Value
      End Set
    End Property
    ''' <summary>
    ''' Alias of CVP01; both names share index 0.
    ''' </summary>
    Public Property NLSCD() As Svar
      Get
        Return CType(m_lstChamp(0), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(0) = Value
      End Set
    End Property

    Public Property CVP02() As Svar
      Get
        Return CType(m_lstChamp(1), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(1) = Value
      End Set
    End Property
    ''' <summary>
    ''' COVCD and COVCD_1 through COVCD_5 are six consecutive five-column slices at indices 1 to 6,
    ''' spanning columns 33 to 62. The suffix n maps to index n + 1.
    ''' </summary>
    Public Property COVCD() As Svar
      Get
        Return CType(m_lstChamp(1), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(1) = Value
      End Set
    End Property

    Public Property CVP03() As Svar
      Get
        Return CType(m_lstChamp(2), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(2) = Value
      End Set
    End Property
    ''' <summary>
    ''' Index 2, columns 38 to 42.
    ''' </summary>
    Public Property COVCD_1() As Svar
      Get
        Return CType(m_lstChamp(2), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(2) = Value
      End Set
    End Property

    Public Property CVP04() As Svar
      Get
        Return CType(m_lstChamp(3), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(3) = Value
      End Set
    End Property
    Public Property COVCD_2() As Svar
      Get
        Return CType(m_lstChamp(3), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(3) = Value
      End Set
    End Property

    Public Property CVP05() As Svar
      Get
        Return CType(m_lstChamp(4), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(4) = Value
      End Set
    End Property
    ''' <summary>
    ''' Index 4, columns 48 to 52; same type and width as its neighbours, so only the index
    ''' separates them.
    ''' </summary>
    Public Property COVCD_3() As Svar
      Get
        Return CType(m_lstChamp(4), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(4) = Value
      End Set
    End Property

    Public Property CVP06() As Svar
      Get
        Return CType(m_lstChamp(5), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(5) = Value
      End Set
    End Property
    Public Property COVCD_4() As Svar
      Get
        Return CType(m_lstChamp(5), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(5) = Value
      End Set
    End Property

    Public Property CVP07() As Svar
      Get
        Return CType(m_lstChamp(6), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(6) = Value
      End Set
    End Property
    Public Property COVCD_5() As Svar
      Get
        Return CType(m_lstChamp(6), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(6) = Value
      End Set
    End Property

    ''' <summary>
    ''' Index 7, the one-column YN at column 63. Assignments must pass a YN object, matching what
    ''' SetData stored there.
    ''' </summary>
    Public Property CVP08() As YN
      Get
        Return CType(m_lstChamp(7), YN)
      End Get
      Set(ByVal Value As YN)
        m_lstChamp(7) = Value
      End Set
    End Property
    Public Property RECIN() As YN
      Get
        Return CType(m_lstChamp(7), YN)
      End Get
      Set(ByVal Value As YN)
        m_lstChamp(7) = Value
      End Set
    End Property

    Public Property CVP09() As Svar
      Get
        Return CType(m_lstChamp(8), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(8) = Value
      End Set
    End Property
    Public Property LPACD() As Svar
      Get
        Return CType(m_lstChamp(8), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(8) = Value
      End Set
    End Property

    ''' <summary>
    ''' Index 9, the six-column N0 at columns 65 to 70.
    ''' </summary>
    Public Property CVP10() As N0
      Get
        Return CType(m_lstChamp(9), N0)
      End Get
      Set(ByVal Value As N0)
        m_lstChamp(9) = Value
      End Set
    End Property
    Public Property FCSAN() As N0
      Get
        Return CType(m_lstChamp(9), N0)
      End Get
      Set(ByVal Value As N0)
        m_lstChamp(9) = Value
      End Set
    End Property

    Public Property CVP11() As S0
      Get
        Return CType(m_lstChamp(10), S0)
      End Get
      Set(ByVal Value As S0)
        m_lstChamp(10) = Value
      End Set
    End Property
    Public Property RESAM() As S0
      Get
        Return CType(m_lstChamp(10), S0)
      End Get
      Set(ByVal Value As S0)
        m_lstChamp(10) = Value
      End Set
    End Property

    ''' <summary>
    ''' Index 11, the first of the two adjacent S2 fields, columns 81 to 92.
    ''' </summary>
    Public Property CVP12() As S2
      Get
        Return CType(m_lstChamp(11), S2)
      End Get
      Set(ByVal Value As S2)
        m_lstChamp(11) = Value
      End Set
    End Property
    Public Property PAYAM() As S2
      Get
        Return CType(m_lstChamp(11), S2)
      End Get
      Set(ByVal Value As S2)
        m_lstChamp(11) = Value
      End Set
    End Property

    Public Property CVP13() As S2
      Get
        Return CType(m_lstChamp(12), S2)
      End Get
      Set(ByVal Value As S2)
        m_lstChamp(12) = Value
      End Set
    End Property
    ''' <summary>
    ''' Index 12, the second S2 field, columns 93 to 104.
    ''' </summary>
    Public Property EXPAM() As S2
      Get
        Return CType(m_lstChamp(12), S2)
      End Get
      Set(ByVal Value As S2)
        m_lstChamp(12) = Value
      End Set
    End Property

    Public Property CVP14() As N0
      Get
        Return CType(m_lstChamp(13), N0)
      End Get
      Set(ByVal Value As N0)
        m_lstChamp(13) = Value
      End Set
    End Property
    Public Property CHKNB() As N0
      Get
        Return CType(m_lstChamp(13), N0)
      End Get
      Set(ByVal Value As N0)
        m_lstChamp(13) = Value
      End Set
    End Property

    ''' <summary>
    ''' Index 14, the Dt8 read from columns 111 to 118.
    ''' </summary>
    Public Property CVP15() As Dt8
      Get
        Return CType(m_lstChamp(14), Dt8)
      End Get
      Set(ByVal Value As Dt8)
        m_lstChamp(14) = Value
      End Set
    End Property
    Public Property CHKDT() As Dt8
      Get
        Return CType(m_lstChamp(14), Dt8)
      End Get
      Set(ByVal Value As Dt8)
        m_lstChamp(14) = Value
      End Set
    End Property

    Public Property CVP16() As Svar
      Get
        Return CType(m_lstChamp(15), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(15) = Value
      End Set
    End Property
    Public Property ZZDEL() As Svar
      Get
        Return CType(m_lstChamp(15), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(15) = Value
      End Set
    End Property

    ''' <summary>
    ''' Index 16, the N2 slice at columns 120 to 124.
    ''' </summary>
    Public Property CVP17() As N2
      Get
        Return CType(m_lstChamp(16), N2)
      End Get
      Set(ByVal Value As N2)
        m_lstChamp(16) = Value
      End Set
    End Property
    Public Property PCTFT() As N2
      Get
        Return CType(m_lstChamp(16), N2)
      End Get
      Set(ByVal Value As N2)
        m_lstChamp(16) = Value
      End Set
    End Property

    Public Property CVP18() As Svar
      Get
        Return CType(m_lstChamp(17), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(17) = Value
      End Set
    End Property
    ''' <summary>
    ''' ADREN through PHONE are the Svar slices at indices 17 to 22, running contiguously from
    ''' column 125 to column 239.
    ''' </summary>
    Public Property ADREN() As Svar
      Get
        Return CType(m_lstChamp(17), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(17) = Value
      End Set
    End Property

    Public Property CVP19() As Svar
      Get
        Return CType(m_lstChamp(18), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(18) = Value
      End Set
    End Property
    Public Property ADACD() As Svar
      Get
        Return CType(m_lstChamp(18), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(18) = Value
      End Set
    End Property

    Public Property CVP20() As Svar
      Get
        Return CType(m_lstChamp(19), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(19) = Value
      End Set
    End Property
    ''' <summary>
    ''' Index 19, the 30-column slice at columns 151 to 180.
    ''' </summary>
    Public Property ADANM() As Svar
      Get
        Return CType(m_lstChamp(19), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(19) = Value
      End Set
    End Property

    Public Property CVP21() As Svar
      Get
        Return CType(m_lstChamp(20), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(20) = Value
      End Set
    End Property
    Public Property ADRPN() As Svar
      Get
        Return CType(m_lstChamp(20), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(20) = Value
      End Set
    End Property

    Public Property CVP22() As Svar
      Get
        Return CType(m_lstChamp(21), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(21) = Value
      End Set
    End Property
    Public Property ADFNM() As Svar
      Get
        Return CType(m_lstChamp(21), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(21) = Value
      End Set
    End Property

    Public Property CVP23() As Svar
      Get
        Return CType(m_lstChamp(22), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(22) = Value
      End Set
    End Property
    ''' <summary>
    ''' Index 22 is the last entry SetData adds. If the list holds fewer than 23 entries, indexing
    ''' here fails with an out-of-range error.
    ''' </summary>
    Public Property PHONE() As Svar
      Get
        Return CType(m_lstChamp(22), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(22) = Value
      End Set
    End Property

  End Class

#End Region

#Region "6CVS"
  Partial Public Class ld_6CVS
    Inherits LigneDownload

    ''' <summary>
    ''' Without AutoFill, only the element type and length are set, and the properties can't be used
    ''' until SetData has filled the field list. With AutoFill, a placeholder record is built from
    ''' blanks and question marks and parsed exactly like real data.
    ''' </summary>
    Public Sub New(Optional ByVal AutoFill As Boolean = False)
      MyBase.New()
      ' Type and length are set first because the padding below reads m_Len to size the
      ' placeholder.
      Me.m_TypeElement = "6CVS"
      Me.m_Len = 240
      If AutoFill = True Then
        ' Ten blanks are handed to the header before any padding.
        Dim data As String = Space(10)
        Me.Entete.SetData(data)
        ' Extended with spaces to 30 characters, so the sub-header receives a blank 30-column
        ' string that still begins with the header's ten blanks.
        data = data.PadRight(30, " "c)
        Me.SousEntete.SetData(data)
        ' Columns 31 to 240 become '?' characters, so each field starts as question marks. For
        ' example, CVS01 receives "??" and CVS03 receives forty of them.
        data = data.PadRight(Me.m_Len, "?"c)
        Me.SetData(data)
        ' Runs after the header has been loaded from blanks, so the designator and length it ends
        ' up holding are the element's own type and length rather than blanks.
        Me.Entete.GroupDesignator = Me.ElementType
        Me.Entete.GroupLength = Me.ElementLen
      End If
    End Sub

    ''' <summary>
    ''' Parses an existing 240-column line. Header, sub-header and fields are all loaded from the
    ''' same string, in that order.
    ''' </summary>
    Public Sub New(ByVal data As String)
      MyBase.New()
      Me.m_TypeElement = "6CVS"
      Me.m_Len = 240
      ' Any length other than 240 is reported, whether too short or too long, but construction
      ' continues either way.
      If Len(data) <> Me.m_Len Then
        ' MsgBox blocks until the user dismisses it, so a batch of bad lines stops at each one.
        MsgBox("Erreur dans new 6CVS (data<>len)")
        ' Only short input is padded. A 200-character line gains 40 '?' to reach 240. A
        ' 250-character line is kept whole, and its extra columns lie beyond column 229, the last
        ' one this class's SetData reads.
        If Len(data) < Me.m_Len Then data = data.PadRight(Me.m_Len, "?"c)
      End If
      ' The full string goes to the header, the sub-header and SetData alike, each working from
      ' the same unmodified text.
      Me.Entete.SetData(data)
      Me.SousEntete.SetData(data)
      Me.SetData(data)
    End Sub

    ''' <summary>
    ''' Appends 35 fields covering columns 31 through 229, with each slice starting where the
    ''' previous one ended. The same append-only rule applies as for 6CVP: calling it twice leaves
    ''' the properties reading the first set.
    ''' </summary>
    Public Sub SetData(ByVal data As String) 
            ' Unlike 6CVP, the first field here is an N0, so CVS01 and YROWN are typed N0.
            Me.m_lstChamp.Add(New N0(Mid(data, 31, 2), 2)) 'Cvs01
            Me.m_lstChamp.Add(New Svar(Mid(data, 33, 1), 1)) 'Cvs02
            ' Forty columns, 34 to 73, at index 2 for CVS03 and MERDE.
            Me.m_lstChamp.Add(New Svar(Mid(data, 34, 40), 40)) 'Cvs03
            Me.m_lstChamp.Add(New YN(Mid(data, 74, 1))) 'Cvs04
            Me.m_lstChamp.Add(New Svar(Mid(data, 75, 1), 1)) 'Cvs05
            Me.m_lstChamp.Add(New YN(Mid(data, 76, 1))) 'Cvs06
            Me.m_lstChamp.Add(New N0(Mid(data, 77, 4), 4)) 'Cvs07
            Me.m_lstChamp.Add(New N0(Mid(data, 81, 2), 2)) 'Cvs08
            Me.m_lstChamp.Add(New Svar(Mid(data, 83, 1), 1)) 'Cvs09
            ' Two separate 25-column Svar slices exist: this one at 84 to 108 (index 9) and
            ' another at 118 to 142 (index 16).
            Me.m_lstChamp.Add(New Svar(Mid(data, 84, 25), 25)) 'Cvs10
            Me.m_lstChamp.Add(New Svar(Mid(data, 109, 1), 1)) 'Cvs11
            ' Three two-column slices, 110 to 115, at indices 11 to 13, aliased PROV, PROV_1 and
            ' PROV_2.
            Me.m_lstChamp.Add(New Svar(Mid(data, 110, 2), 2)) 'Cvs12
            Me.m_lstChamp.Add(New Svar(Mid(data, 112, 2), 2)) 'Cvs13
            Me.m_lstChamp.Add(New Svar(Mid(data, 114, 2), 2)) 'Cvs14
            Me.m_lstChamp.Add(New YN(Mid(data, 116, 1))) 'Cvs15
            Me.m_lstChamp.Add(New YN(Mid(data, 117, 1))) 'Cvs16
            Me.m_lstChamp.Add(New Svar(Mid(data, 118, 25), 25)) 'Cvs17
            Me.m_lstChamp.Add(New YN(Mid(data, 143, 1))) 'Cvs18
            Me.m_lstChamp.Add(New N0(Mid(data, 144, 3), 3)) 'Cvs19
            ' Seven columns, 147 to 153, at index 19 for CVS20 and NETWT.
            Me.m_lstChamp.Add(New N0(Mid(data, 147, 7), 7)) 'Cvs20
            Me.m_lstChamp.Add(New Svar(Mid(data, 154, 2), 2)) 'Cvs21
            Me.m_lstChamp.Add(New Svar(Mid(data, 156, 2), 2)) 'Cvs22
            Me.m_lstChamp.Add(New N0(Mid(data, 158, 8), 8)) 'Cvs23
            Me.m_lstChamp.Add(New YN(Mid(data, 166, 1))) 'Cvs24
            ' Dtcy takes four columns, 167 to 170, with no width argument, at index 24.
            Me.m_lstChamp.Add(New Dtcy(Mid(data, 167, 4))) 'Cvs25
            Me.m_lstChamp.Add(New YN(Mid(data, 171, 1))) 'Cvs26
            Me.m_lstChamp.Add(New N0(Mid(data, 172, 8), 8)) 'Cvs27
            Me.m_lstChamp.Add(New N0(Mid(data, 180, 4), 4)) 'Cvs28
            Me.m_lstChamp.Add(New N0(Mid(data, 184, 3), 3)) 'Cvs29
            Me.m_lstChamp.Add(New N0(Mid(data, 187, 3), 3)) 'Cvs30
            ' Two eight-column Dt8 slices in a row, 190 to 197 and 198 to 205, at indices 30 and
            ' 31.
            Me.m_lstChamp.Add(New Dt8(Mid(data, 190, 8))) 'Cvs31
            Me.m_lstChamp.Add(New Dt8(Mid(data, 198, 8))) 'Cvs32
            Me.m_lstChamp.Add(New N0(Mid(data, 206, 3), 3)) 'Cvs33
            ' Nineteen columns, 209 to 227, followed by the final two-column slice at 228 to 229.
            Me.m_lstChamp.Add(New Svar(Mid(data, 209, 19), 19)) 'Cvs34
            Me.m_lstChamp.Add(New Svar(Mid(data, 228, 2), 2)) 'Cvs35
    End Sub

    ''' <summary>
    ''' CType is needed under Option Strict. It throws if index 0 holds anything other than an N0.
    ''' </summary>
    Public Property CVS01() As N0
      Get
        Return CType(m_lstChamp(0), N0)
      End Get
      Set(ByVal Value As N0)
        m_lstChamp(0) = Value
      End Set
    End Property
    Public Property YROWN() As N0
      Get
        Return CType(m_lstChamp(0), N0)
      End Get
      Set(ByVal Value As N0)
        m_lstChamp(0) = Value
      End Set
    End Property

    Public Property CVS02() As Svar
      Get
        Return CType(m_lstChamp(1), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(1) = Value
      End Set
    End Property
    Public Property HAUL() As Svar
      Get
        Return CType(m_lstChamp(1), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(1) = Value
      End Set
    End Property

    Public Property CVS03() As Svar
      Get
        Return CType(m_lstChamp(2), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(2) = Value
      End Set
    End Property
    ''' <summary>
    ''' Alias for index 2, the 40-column slice at columns 34 to 73.
    ''' </summary>
    Public Property MERDE() As Svar
      Get
        Return CType(m_lstChamp(2), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(2) = Value
      End Set
    End Property

    Public Property CVS04() As YN
      Get
        Return CType(m_lstChamp(3), YN)
      End Get
      Set(ByVal Value As YN)
        m_lstChamp(3) = Value
      End Set
    End Property
    Public Property MATIN() As YN
      Get
        Return CType(m_lstChamp(3), YN)
      End Get
      Set(ByVal Value As YN)
        m_lstChamp(3) = Value
      End Set
    End Property

    Public Property CVS05() As Svar
      Get
        Return CType(m_lstChamp(4), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(4) = Value
      End Set
    End Property
    Public Property DELIV() As Svar
      Get
        Return CType(m_lstChamp(4), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(4) = Value
      End Set
    End Property

    Public Property CVS06() As YN
      Get
        Return CType(m_lstChamp(5), YN)
      End Get
      Set(ByVal Value As YN)
        m_lstChamp(5) = Value
      End Set
    End Property
    Public Property EXCON() As YN
      Get
        Return CType(m_lstChamp(5), YN)
      End Get
      Set(ByVal Value As YN)
        m_lstChamp(5) = Value
      End Set
    End Property

    Public Property CVS07() As N0
      Get
        Return CType(m_lstChamp(6), N0)
      End Get
      Set(ByVal Value As N0)
        m_lstChamp(6) = Value
      End Set
    End Property
    ''' <summary>
    ''' Index 6, the four-column N0 at columns 77 to 80.
    ''' </summary>
    Public Property DISTT() As N0
      Get
        Return CType(m_lstChamp(6), N0)
      End Get
      Set(ByVal Value As N0)
        m_lstChamp(6) = Value
      End Set
    End Property

    Public Property CVS08() As N0
      Get
        Return CType(m_lstChamp(7), N0)
      End Get
      Set(ByVal Value As N0)
        m_lstChamp(7) = Value
      End Set
    End Property
    Public Property NOTRI() As N0
      Get
        Return CType(m_lstChamp(7), N0)
      End Get
      Set(ByVal Value As N0)
        m_lstChamp(7) = Value
      End Set
    End Property

    Public Property CVS09() As Svar
      Get
        Return CType(m_lstChamp(8), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(8) = Value
      End Set
    End Property
    ''' <summary>
    ''' FREQ is index 8 at column 83, while FREQ_1 is index 10 at column 109. The suffix does not
    ''' mean the fields are adjacent; FURDE lies between them.
    ''' </summary>
    Public Property FREQ() As Svar
      Get
        Return CType(m_lstChamp(8), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(8) = Value
      End Set
    End Property

    Public Property CVS10() As Svar
      Get
        Return CType(m_lstChamp(9), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(9) = Value
      End Set
    End Property
    Public Property FURDE() As Svar
      Get
        Return CType(m_lstChamp(9), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(9) = Value
      End Set
    End Property

    Public Property CVS11() As Svar
      Get
        Return CType(m_lstChamp(10), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(10) = Value
      End Set
    End Property
    Public Property FREQ_1() As Svar
      Get
        Return CType(m_lstChamp(10), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(10) = Value
      End Set
    End Property

    Public Property CVS12() As Svar
      Get
        Return CType(m_lstChamp(11), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(11) = Value
      End Set
    End Property
    ''' <summary>
    ''' PROV, PROV_1 and PROV_2 map to indices 11, 12 and 13, the consecutive two-column slices
    ''' starting at columns 110, 112 and 114.
    ''' </summary>
    Public Property PROV() As Svar
      Get
        Return CType(m_lstChamp(11), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(11) = Value
      End Set
    End Property

    Public Property CVS13() As Svar
      Get
        Return CType(m_lstChamp(12), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(12) = Value
      End Set
    End Property
    Public Property PROV_1() As Svar
      Get
        Return CType(m_lstChamp(12), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(12) = Value
      End Set
    End Property

    Public Property CVS14() As Svar
      Get
        Return CType(m_lstChamp(13), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(13) = Value
      End Set
    End Property
    Public Property PROV_2() As Svar
      Get
        Return CType(m_lstChamp(13), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(13) = Value
      End Set
    End Property

    Public Property CVS15() As YN
      Get
        Return CType(m_lstChamp(14), YN)
      End Get
      Set(ByVal Value As YN)
        m_lstChamp(14) = Value
      End Set
    End Property
    ''' <summary>
    ''' Index 14, the YN at column 116; FILRE is the YN right after it at column 117.
    ''' </summary>
    Public Property VEHUS() As YN
      Get
        Return CType(m_lstChamp(14), YN)
      End Get
      Set(ByVal Value As YN)
        m_lstChamp(14) = Value
      End Set
    End Property

    Public Property CVS16() As YN
      Get
        Return CType(m_lstChamp(15), YN)
      End Get
      Set(ByVal Value As YN)
        m_lstChamp(15) = Value
      End Set
    End Property
    Public Property FILRE() As YN
      Get
        Return CType(m_lstChamp(15), YN)
      End Get
      Set(ByVal Value As YN)
        m_lstChamp(15) = Value
      End Set
    End Property

    Public Property CVS17() As Svar
      Get
        Return CType(m_lstChamp(16), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(16) = Value
      End Set
    End Property
    Public Property MOCDE() As Svar
      Get
        Return CType(m_lstChamp(16), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(16) = Value
      End Set
    End Property

    Public Property CVS18() As YN
      Get
        Return CType(m_lstChamp(17), YN)
      End Get
      Set(ByVal Value As YN)
        m_lstChamp(17) = Value
      End Set
    End Property
    Public Property HANON() As YN
      Get
        Return CType(m_lstChamp(17), YN)
      End Get
      Set(ByVal Value As YN)
        m_lstChamp(17) = Value
      End Set
    End Property

    Public Property CVS19() As N0
      Get
        Return CType(m_lstChamp(18), N0)
      End Get
      Set(ByVal Value As N0)
        m_lstChamp(18) = Value
      End Set
    End Property
    Public Property PEPLE() As N0
      Get
        Return CType(m_lstChamp(18), N0)
      End Get
      Set(ByVal Value As N0)
        m_lstChamp(18) = Value
      End Set
    End Property

    Public Property CVS20() As N0
      Get
        Return CType(m_lstChamp(19), N0)
      End Get
      Set(ByVal Value As N0)
        m_lstChamp(19) = Value
      End Set
    End Property
    ''' <summary>
    ''' Index 19, the seven-column N0 at columns 147 to 153.
    ''' </summary>
    Public Property NETWT() As N0
      Get
        Return CType(m_lstChamp(19), N0)
      End Get
      Set(ByVal Value As N0)
        m_lstChamp(19) = Value
      End Set
    End Property

    Public Property CVS21() As Svar
      Get
        Return CType(m_lstChamp(20), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(20) = Value
      End Set
    End Property
    Public Property MERCD() As Svar
      Get
        Return CType(m_lstChamp(20), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(20) = Value
      End Set
    End Property

    Public Property CVS22() As Svar
      Get
        Return CType(m_lstChamp(21), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(21) = Value
      End Set
    End Property
    Public Property MEQTP() As Svar
      Get
        Return CType(m_lstChamp(21), Svar)
      End Get
      Set(ByVal Value As Svar)
        m_lstChamp(21) = Value
      End Set
    End Property

    Public Property CVS23() As N0
      Get
        Return CType(m_lstChamp(22), N0)
      End Get
      Set(ByVal Value As N0)
        m_lstChamp(22) = Value
      End Set
    End Property
    Public Property MEQVL() As N0
      Get
        Return CType(m_lstChamp(22), N0)
      End Get
      Set(ByVal Value As N0)
        m_lstChamp(22) = Value
      End Set
    End Property

    Public Property CVS24() As YN
      Get
        Return CType(m_lstChamp(23), YN)
      End Get
      Set(ByVal Value As YN)
        m_lstChamp(23) = Value
      End Set
    End Property
    Public Property MANEW() As YN
      Get
        Return CType(m_lstChamp(23), YN)
      End Get
      Set(ByVal Value As YN)
        m_lstChamp(23) = Value
      End Set
    End Property

    ''' <summary>
    ''' Index 24, the Dtcy read from columns 167 to 170; YEARM shares the same entry.
    ''' </summary>
    Public Property CVS25() As Dtcy
      Get
        Return CType(m_lstChamp(24), Dtcy)
      End Get
      Set(ByVal Value As Dtcy)
        m_lstChamp(24) = Value
      End Set
    End Property
    Public Property YEARM() As Dtcy
      Get
        Return CType(m_lstChamp(24), Dtcy)
      End Get
      Set(ByVal Value As Dtcy)
        m_lstChamp(24) = Value
      End Set
    End Property

    Public Property CVS26() As YN
      Get
        Return CType(m_lstChamp(25), YN)
      End Get
      Set(ByVal Value As YN)
        m_lstChamp(25) = Value
      End Set
    End Property
    Public Property MACLE() As YN
      Get
        Return CType(m_lstChamp(25), YN)
      End Get
      Set(ByVal Value As YN)
        m_lstChamp(25) = Value
      End Set
    End Property

    ''' <summary>
    ''' Numbered accessor for index 26, the eight-column N0 at columns 172 to 179. Setting it
    ''' replaces the entry that SetData created from those columns.
    ''' </summary>
    Public Property CVS27() As N0
      Get
        Return CType(m_lstChamp(26), N0)
      End Get
      Set(ByVal Value As N0)
        m_lstChamp(26) = Value
      End Set
    End Property

  End Class


#End Region

End Class
