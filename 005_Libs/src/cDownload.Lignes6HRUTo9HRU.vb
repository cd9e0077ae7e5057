Imports System.Xml.Serialization

Partial Public Class cDownload
    Implements IDisposable


    Partial Public Class ld_6HRU
        Inherits LigneDownload


        ''' <summary>
        ''' Each field of this record is read through two properties that share one slot of
        ''' m_lstChamp. HRUnn reads slot nn+1, and so does the code-named property declared right
        ''' after it: HRU26 and CDYR both read slot 27, and HRU80 and BIRDT both read slot 81. PDVCD
        ''' reads slot 21 and has no HRU partner. Slots 21 to 81 must already hold values of the
        ''' listed types before any getter runs.
        ''' </summary>
        Public Property PDVCD() As Svar
            Get
                ' CType only casts here. If slot 21 holds another field type, the cast throws
                ' InvalidCastException, and a list with fewer than 22 items fails on the index.
                Return CType(m_lstChamp(21), Svar)
            End Get
            Set(ByVal value As Svar)
                ' The setter stores into slot 21 through the list indexer, which replaces an
                ' existing item and cannot add one, so slot 21 must already exist before a write
                ' as well as before a read.
                m_lstChamp(21) = value
            End Set
        End Property


        ''' <summary>
        ''' Because HRU21 and PDVCD_1 are the same slot, a value set through either name is what the
        ''' other name's getter returns next. The same holds for every HRU name and the code-named
        ''' property declared after it in this class.
        ''' </summary>
        Public Property HRU21() As Svar
            Get
                ' HRU21 shares slot 22 with PDVCD_1, not with PDVCD, which reads slot 21.
                Return CType(m_lstChamp(22), Svar)
            End Get
            Set(ByVal value As Svar)
                ' Both names of this pair declare Svar, so the setter's typed parameter keeps slot
                ' 22 castable by both getters. Only a direct write to m_lstChamp could put another
                ' field type there.
                m_lstChamp(22) = value
            End Set
        End Property


        ''' <summary>
        ''' The _1 suffix marks a different field, not a second name for PDVCD. PDVCD reads slot 21,
        ''' PDVCD_1 reads slot 22 and PDVCD_2 reads slot 23.
        ''' </summary>
        Public Property PDVCD_1() As Svar
            Get
                Return CType(m_lstChamp(22), Svar)
            End Get
            Set(ByVal value As Svar)
                ' This writes the same slot that HRU21 writes, so whichever of the two names was
                ' assigned last decides what both getters return.
                m_lstChamp(22) = value
            End Set
        End Property


        ''' <summary>
        ''' HRU22 pairs with PDVCD_2 on slot 23 (22 + 1 = 23), the last of three consecutive Svar
        ''' slots, 21 to 23.
        ''' </summary>
        Public Property HRU22() As Svar
            Get
                Return CType(m_lstChamp(23), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(23) = value
            End Set
        End Property


        Public Property PDVCD_2() As Svar
            Get
                Return CType(m_lstChamp(23), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(23) = value
            End Set
        End Property


        ''' <summary>
        ''' Slot 24 is the first YN slot. The YN slots in this class are 24, 32, 34, 35, 39, 66 and
        ''' 69 to 74, and each of them is cast to YN by both of its getters.
        ''' </summary>
        Public Property HRU23() As YN
            Get
                Return CType(m_lstChamp(24), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(24) = value
            End Set
        End Property


        Public Property PDKCD() As YN
            Get
                Return CType(m_lstChamp(24), YN)
            End Get
            Set(ByVal value As YN)
                ' Assigning PDKCD puts a new YN in slot 24, and HRU23 returns that value from then
                ' on.
                m_lstChamp(24) = value
            End Set
        End Property


        Public Property HRU24() As Svar
            Get
                Return CType(m_lstChamp(25), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(25) = value
            End Set
        End Property


        ''' <summary>
        ''' SPLCD reads slot 25 with HRU24, and SPLD, declared next, reads slot 26 with HRU25. Names
        ''' that look alike therefore sit on neighbouring slots with different types, Svar and N1.
        ''' </summary>
        Public Property SPLCD() As Svar
            Get
                Return CType(m_lstChamp(25), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(25) = value
            End Set
        End Property


        ''' <summary>
        ''' Slot 26 is the only slot this class casts to N1. A value of any other field type there
        ''' makes both HRU25 and SPLD throw InvalidCastException.
        ''' </summary>
        Public Property HRU25() As N1
            Get
                Return CType(m_lstChamp(26), N1)
            End Get
            Set(ByVal value As N1)
                m_lstChamp(26) = value
            End Set
        End Property


        Public Property SPLD() As N1
            Get
                Return CType(m_lstChamp(26), N1)
            End Get
            Set(ByVal value As N1)
                m_lstChamp(26) = value
            End Set
        End Property


        ''' <summary>
        ''' From here on the pairing holds for every field: HRU26 through HRU80 each read one slot
        ''' past their number, the same slot as the code-named property that follows.
        ''' </summary>
        Public Property HRU26() As CDYR
            Get
                Return CType(m_lstChamp(27), CDYR)
            End Get
            Set(ByVal value As CDYR)
                ' HRU26 writes slot 27 (26 + 1), the first slot at which the one-past-the-number
                ' pairing is stated to hold for the rest of the record.
                m_lstChamp(27) = value
            End Set
        End Property


        ''' <summary>
        ''' The property CDYR has the same name as its type. CDYR, CDYR_1, CDYR_2, CDYR_3 and CDYR_4
        ''' read five different slots, 27, 28, 29, 33 and 48, and each of those slots is cast to the
        ''' CDYR type.
        ''' </summary>
        Public Property CDYR() As CDYR
            Get
                Return CType(m_lstChamp(27), CDYR)
            End Get
            Set(ByVal value As CDYR)
                m_lstChamp(27) = value
            End Set
        End Property


        ''' <summary>
        ''' Slots 27 to 29 form a run of three CDYR fields, and HRU27 takes the middle one, slot 28.
        ''' </summary>
        Public Property HRU27() As CDYR
            Get
                Return CType(m_lstChamp(28), CDYR)
            End Get
            Set(ByVal value As CDYR)
                m_lstChamp(28) = value
            End Set
        End Property


        Public Property CDYR_1() As CDYR
            Get
                Return CType(m_lstChamp(28), CDYR)
            End Get
            Set(ByVal value As CDYR)
                m_lstChamp(28) = value
            End Set
        End Property


        Public Property HRU28() As CDYR
            Get
                Return CType(m_lstChamp(29), CDYR)
            End Get
            Set(ByVal value As CDYR)
                m_lstChamp(29) = value
            End Set
        End Property


        Public Property CDYR_2() As CDYR
            Get
                Return CType(m_lstChamp(29), CDYR)
            End Get
            Set(ByVal value As CDYR)
                ' CDYR_2 closes the CDYR run at slot 29. Slot 30, which follows, is an Svar again.
                m_lstChamp(29) = value
            End Set
        End Property


        Public Property HRU29() As Svar
            Get
                Return CType(m_lstChamp(30), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(30) = value
            End Set
        End Property


        ''' <summary>
        ''' HACD, FTCD and HAIC sit on slots 30, 31 and 32 as Svar, Svar and YN. The same three
        ''' types recur as HACD_1, FTCD_1 and HAIC_1 on slots 37 to 39, seven slots later, and
        ''' HACD_2 and FTCD_2 appear once more on slots 61 and 62.
        ''' </summary>
        Public Property HACD() As Svar
            Get
                Return CType(m_lstChamp(30), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(30) = value
            End Set
        End Property


        Public Property HRU30() As Svar
            Get
                Return CType(m_lstChamp(31), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(31) = value
            End Set
        End Property


        Public Property FTCD() As Svar
            Get
                Return CType(m_lstChamp(31), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(31) = value
            End Set
        End Property


        Public Property HRU31() As YN
            Get
                Return CType(m_lstChamp(32), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(32) = value
            End Set
        End Property


        ''' <summary>
        ''' HAIC is a YN, unlike HACD and FTCD before it, so each of its accessors casts or accepts
        ''' only YN for slot 32.
        ''' </summary>
        Public Property HAIC() As YN
            Get
                Return CType(m_lstChamp(32), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(32) = value
            End Set
        End Property


        ''' <summary>
        ''' HRU32 reads slot 33, a CDYR field (CDYR_3) placed between the YN slots 32 and 34.
        ''' </summary>
        Public Property HRU32() As CDYR
            Get
                Return CType(m_lstChamp(33), CDYR)
            End Get
            Set(ByVal value As CDYR)
                m_lstChamp(33) = value
            End Set
        End Property


        Public Property CDYR_3() As CDYR
            Get
                Return CType(m_lstChamp(33), CDYR)
            End Get
            Set(ByVal value As CDYR)
                m_lstChamp(33) = value
            End Set
        End Property


        Public Property HRU33() As YN
            Get
                Return CType(m_lstChamp(34), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(34) = value
            End Set
        End Property


        ''' <summary>
        ''' VCIND and BSIND are adjacent YN slots 34 and 35, with HRU33 and HRU34 as their other
        ''' names.
        ''' </summary>
        Public Property VCIND() As YN
            Get
                Return CType(m_lstChamp(34), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(34) = value
            End Set
        End Property


        Public Property HRU34() As YN
            Get
                Return CType(m_lstChamp(35), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(35) = value
            End Set
        End Property


        Public Property BSIND() As YN
            Get
                Return CType(m_lstChamp(35), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(35) = value
            End Set
        End Property


        ''' <summary>
        ''' RESEM and HRU35 read slot 36, the first N0 slot. The N0 slots are 36, 42, 52 to 55, 58,
        ''' 65 and 75.
        ''' </summary>
        Public Property HRU35() As N0
            Get
                Return CType(m_lstChamp(36), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(36) = value
            End Set
        End Property


        Public Property RESEM() As N0
            Get
                Return CType(m_lstChamp(36), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(36) = value
            End Set
        End Property


        Public Property HRU36() As Svar
            Get
                Return CType(m_lstChamp(37), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(37) = value
            End Set
        End Property


        ''' <summary>
        ''' HACD_1 reads slot 37, seven slots after HACD at 30. Writing one of them leaves the other
        ''' unchanged, because they are separate list items.
        ''' </summary>
        Public Property HACD_1() As Svar
            Get
                Return CType(m_lstChamp(37), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(37) = value
            End Set
        End Property


        Public Property HRU37() As Svar
            Get
                Return CType(m_lstChamp(38), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(38) = value
            End Set
        End Property


        Public Property FTCD_1() As Svar
            Get
                Return CType(m_lstChamp(38), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(38) = value
            End Set
        End Property


        Public Property HRU38() As YN
            Get
                Return CType(m_lstChamp(39), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(39) = value
            End Set
        End Property


        ''' <summary>
        ''' HAIC_1 on slot 39 is a YN, matching HAIC on slot 32 in the repeated Svar, Svar, YN
        ''' triple.
        ''' </summary>
        Public Property HAIC_1() As YN
            Get
                Return CType(m_lstChamp(39), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(39) = value
            End Set
        End Property


        Public Property HRU39() As Svar
            Get
                Return CType(m_lstChamp(40), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(40) = value
            End Set
        End Property


        ''' <summary>
        ''' CNDCD and PRSCD take the Svar slots 40 and 41, between the YN of slot 39 and the N0 of
        ''' slot 42.
        ''' </summary>
        Public Property CNDCD() As Svar
            Get
                Return CType(m_lstChamp(40), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(40) = value
            End Set
        End Property


        Public Property HRU40() As Svar
            Get
                Return CType(m_lstChamp(41), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(41) = value
            End Set
        End Property


        Public Property PRSCD() As Svar
            Get
                Return CType(m_lstChamp(41), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(41) = value
            End Set
        End Property


        Public Property HRU41() As N0
            Get
                Return CType(m_lstChamp(42), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(42) = value
            End Set
        End Property


        ''' <summary>
        ''' RMRTD shares slot 42 with HRU41. As with every N0 pair here, both setters accept only an
        ''' N0, so neither name can give slot 42 another field type.
        ''' </summary>
        Public Property RMRTD() As N0
            Get
                Return CType(m_lstChamp(42), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(42) = value
            End Set
        End Property


        Public Property HRU42() As Svar
            Get
                Return CType(m_lstChamp(43), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(43) = value
            End Set
        End Property


        Public Property CPRDC() As Svar
            Get
                Return CType(m_lstChamp(43), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(43) = value
            End Set
        End Property


        Public Property HRU43() As Svar
            Get
                Return CType(m_lstChamp(44), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(44) = value
            End Set
        End Property


        ''' <summary>
        ''' CTCD_1 to CTCD_4 fill the consecutive Svar slots 44 to 47, and CTCD_5 comes much later,
        ''' on slot 60. No property in this class is named CTCD without a suffix.
        ''' </summary>
        Public Property CTCD_1() As Svar
            Get
                Return CType(m_lstChamp(44), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(44) = value
            End Set
        End Property


        Public Property HRU44() As Svar
            Get
                Return CType(m_lstChamp(45), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(45) = value
            End Set
        End Property


        Public Property CTCD_2() As Svar
            Get
                Return CType(m_lstChamp(45), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(45) = value
            End Set
        End Property


        Public Property HRU45() As Svar
            Get
                Return CType(m_lstChamp(46), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(46) = value
            End Set
        End Property


        Public Property CTCD_3() As Svar
            Get
                Return CType(m_lstChamp(46), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(46) = value
            End Set
        End Property


        Public Property HRU46() As Svar
            Get
                Return CType(m_lstChamp(47), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(47) = value
            End Set
        End Property


        ''' <summary>
        ''' CTCD_4 ends that run at slot 47. The slot after it, 48, is the CDYR field CDYR_4.
        ''' </summary>
        Public Property CTCD_4() As Svar
            Get
                Return CType(m_lstChamp(47), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(47) = value
            End Set
        End Property


        Public Property HRU47() As CDYR
            Get
                Return CType(m_lstChamp(48), CDYR)
            End Get
            Set(ByVal value As CDYR)
                m_lstChamp(48) = value
            End Set
        End Property


        Public Property CDYR_4() As CDYR
            Get
                Return CType(m_lstChamp(48), CDYR)
            End Get
            Set(ByVal value As CDYR)
                m_lstChamp(48) = value
            End Set
        End Property


        Public Property HRU48() As Svar
            Get
                Return CType(m_lstChamp(49), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(49) = value
            End Set
        End Property


        ''' <summary>
        ''' BUSTP, ESCD and EACD occupy the Svar slots 49, 50 and 51, which are also read by HRU48,
        ''' HRU49 and HRU50.
        ''' </summary>
        Public Property BUSTP() As Svar
            Get
                Return CType(m_lstChamp(49), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(49) = value
            End Set
        End Property


        Public Property HRU49() As Svar
            Get
                Return CType(m_lstChamp(50), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(50) = value
            End Set
        End Property


        Public Property ESCD() As Svar
            Get
                Return CType(m_lstChamp(50), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(50) = value
            End Set
        End Property


        Public Property HRU50() As Svar
            Get
                Return CType(m_lstChamp(51), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(51) = value
            End Set
        End Property


        Public Property EACD() As Svar
            Get
                Return CType(m_lstChamp(51), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(51) = value
            End Set
        End Property


        Public Property HRU51() As N0
            Get
                Return CType(m_lstChamp(52), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(52) = value
            End Set
        End Property


        ''' <summary>
        ''' PUPCT, PUPCT_1 and PUPCT_2 read slots 52, 53 and 54, and ERHSZ reads slot 55, so slots
        ''' 52 to 55 are four N0 fields in a row.
        ''' </summary>
        Public Property PUPCT() As N0
            Get
                Return CType(m_lstChamp(52), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(52) = value
            End Set
        End Property


        Public Property HRU52() As N0
            Get
                Return CType(m_lstChamp(53), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(53) = value
            End Set
        End Property


        Public Property PUPCT_1() As N0
            Get
                Return CType(m_lstChamp(53), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(53) = value
            End Set
        End Property


        Public Property HRU53() As N0
            Get
                Return CType(m_lstChamp(54), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(54) = value
            End Set
        End Property


        Public Property PUPCT_2() As N0
            Get
                Return CType(m_lstChamp(54), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(54) = value
            End Set
        End Property


        Public Property HRU54() As N0
            Get
                Return CType(m_lstChamp(55), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(55) = value
            End Set
        End Property


        Public Property ERHSZ() As N0
            Get
                Return CType(m_lstChamp(55), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(55) = value
            End Set
        End Property


        Public Property HRU55() As Svar
            Get
                Return CType(m_lstChamp(56), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(56) = value
            End Set
        End Property


        ''' <summary>
        ''' ERHMK on slot 56 is an Svar between the N0 of slot 55 and the DTCY of slot 57.
        ''' </summary>
        Public Property ERHMK() As Svar
            Get
                Return CType(m_lstChamp(56), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(56) = value
            End Set
        End Property


        Public Property HRU56() As DTCY
            Get
                Return CType(m_lstChamp(57), DTCY)
            End Get
            Set(ByVal value As DTCY)
                m_lstChamp(57) = value
            End Set
        End Property


        ''' <summary>
        ''' ERHYR and HRU56 read slot 57, one of only two DTCY slots in this class. The other is
        ''' slot 78, read by SWPYR and HRU77.
        ''' </summary>
        Public Property ERHYR() As DTCY
            Get
                Return CType(m_lstChamp(57), DTCY)
            End Get
            Set(ByVal value As DTCY)
                m_lstChamp(57) = value
            End Set
        End Property


        Public Property HRU57() As N0
            Get
                Return CType(m_lstChamp(58), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(58) = value
            End Set
        End Property


        Public Property OBNR() As N0
            Get
                Return CType(m_lstChamp(58), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(58) = value
            End Set
        End Property


        Public Property HRU58() As Svar
            Get
                Return CType(m_lstChamp(59), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(59) = value
            End Set
        End Property


        ''' <summary>
        ''' OBNR reads slot 58 as N0, and OBUCD reads the following slot, 59, as Svar.
        ''' </summary>
        Public Property OBUCD() As Svar
            Get
                Return CType(m_lstChamp(59), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(59) = value
            End Set
        End Property


        Public Property HRU59() As Svar
            Get
                Return CType(m_lstChamp(60), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(60) = value
            End Set
        End Property


        ''' <summary>
        ''' CTCD_5 on slot 60 is thirteen slots past CTCD_4 on slot 47 (60 - 47 = 13), and HRU59 is
        ''' its other name.
        ''' </summary>
        Public Property CTCD_5() As Svar
            Get
                Return CType(m_lstChamp(60), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(60) = value
            End Set
        End Property


        Public Property HRU60() As Svar
            Get
                Return CType(m_lstChamp(61), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(61) = value
            End Set
        End Property


        ''' <summary>
        ''' HACD_2 and FTCD_2 on slots 61 and 62 repeat the Svar, Svar order of HACD and FTCD. The
        ''' slot after them, 63, is the S0 field OBVAL rather than a YN.
        ''' </summary>
        Public Property HACD_2() As Svar
            Get
                Return CType(m_lstChamp(61), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(61) = value
            End Set
        End Property


        Public Property HRU61() As Svar
            Get
                Return CType(m_lstChamp(62), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(62) = value
            End Set
        End Property


        Public Property FTCD_2() As Svar
            Get
                Return CType(m_lstChamp(62), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(62) = value
            End Set
        End Property


        Public Property HRU62() As S0
            Get
                Return CType(m_lstChamp(63), S0)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(63) = value
            End Set
        End Property


        ''' <summary>
        ''' Slot 63 is the only slot cast to S0, so HRU62 and OBVAL are the only getters that depend
        ''' on its type.
        ''' </summary>
        Public Property OBVAL() As S0
            Get
                Return CType(m_lstChamp(63), S0)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(63) = value
            End Set
        End Property


        Public Property HRU63() As DT8
            Get
                Return CType(m_lstChamp(64), DT8)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(64) = value
            End Set
        End Property


        ''' <summary>
        ''' SEEDT and HRU63 read slot 64, the first of the three DT8 slots, 64, 79 and 81.
        ''' </summary>
        Public Property SEEDT() As DT8
            Get
                Return CType(m_lstChamp(64), DT8)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(64) = value
            End Set
        End Property


        Public Property HRU64() As N0
            Get
                Return CType(m_lstChamp(65), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(65) = value
            End Set
        End Property


        ''' <summary>
        ''' BDRNR on slot 65 is an N0, and the next N0 slot after it is DGSNO's slot 75.
        ''' </summary>
        Public Property BDRNR() As N0
            Get
                Return CType(m_lstChamp(65), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(65) = value
            End Set
        End Property


        Public Property HRU65() As YN
            Get
                Return CType(m_lstChamp(66), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(66) = value
            End Set
        End Property


        ''' <summary>
        ''' OOIND reads the YN slot 66, which comes before the run of six YN slots from 69 to 74.
        ''' </summary>
        Public Property OOIND() As YN
            Get
                Return CType(m_lstChamp(66), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(66) = value
            End Set
        End Property


        Public Property HRU66() As Svar
            Get
                Return CType(m_lstChamp(67), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(67) = value
            End Set
        End Property


        Public Property EWTCD() As Svar
            Get
                Return CType(m_lstChamp(67), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(67) = value
            End Set
        End Property


        Public Property HRU67() As Svar
            Get
                Return CType(m_lstChamp(68), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(68) = value
            End Set
        End Property


        ''' <summary>
        ''' ZZDEL_2 is read and written like every other Svar field, through slot 68, which it
        ''' shares with HRU67.
        ''' </summary>
        Public Property ZZDEL_2() As Svar
            Get
                Return CType(m_lstChamp(68), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(68) = value
            End Set
        End Property


        Public Property HRU68() As YN
            Get
                Return CType(m_lstChamp(69), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(69) = value
            End Set
        End Property


        ''' <summary>
        ''' NWIND, CPIND, SDIND, DDIND, COIND and ORIND read slots 69 to 74, six YN fields in a row,
        ''' with HRU68 to HRU73 as their other names.
        ''' </summary>
        Public Property NWIND() As YN
            Get
                Return CType(m_lstChamp(69), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(69) = value
            End Set
        End Property


        Public Property HRU69() As YN
            Get
                Return CType(m_lstChamp(70), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(70) = value
            End Set
        End Property


        Public Property CPIND() As YN
            Get
                Return CType(m_lstChamp(70), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(70) = value
            End Set
        End Property


        Public Property HRU70() As YN
            Get
                Return CType(m_lstChamp(71), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(71) = value
            End Set
        End Property


        Public Property SDIND() As YN
            Get
                Return CType(m_lstChamp(71), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(71) = value
            End Set
        End Property


        Public Property HRU71() As YN
            Get
                Return CType(m_lstChamp(72), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(72) = value
            End Set
        End Property


        Public Property DDIND() As YN
            Get
                Return CType(m_lstChamp(72), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(72) = value
            End Set
        End Property


        Public Property HRU72() As YN
            Get
                Return CType(m_lstChamp(73), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(73) = value
            End Set
        End Property


        Public Property COIND() As YN
            Get
                Return CType(m_lstChamp(73), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(73) = value
            End Set
        End Property


        Public Property HRU73() As YN
            Get
                Return CType(m_lstChamp(74), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(74) = value
            End Set
        End Property


        Public Property ORIND() As YN
            Get
                Return CType(m_lstChamp(74), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(74) = value
            End Set
        End Property


        Public Property HRU74() As N0
            Get
                Return CType(m_lstChamp(75), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(75) = value
            End Set
        End Property


        ''' <summary>
        ''' DGSNO and HRU74 read slot 75, the last N0 slot of the record.
        ''' </summary>
        Public Property DGSNO() As N0
            Get
                Return CType(m_lstChamp(75), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(75) = value
            End Set
        End Property


        Public Property HRU75() As Svar
            Get
                Return CType(m_lstChamp(76), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(76) = value
            End Set
        End Property


        ''' <summary>
        ''' TYPOF and TYPOF_1 are separate Svar slots, 76 and 77, not two names for one slot.
        ''' </summary>
        Public Property TYPOF() As Svar
            Get
                Return CType(m_lstChamp(76), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(76) = value
            End Set
        End Property


        Public Property HRU76() As Svar
            Get
                Return CType(m_lstChamp(77), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(77) = value
            End Set
        End Property


        Public Property TYPOF_1() As Svar
            Get
                Return CType(m_lstChamp(77), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(77) = value
            End Set
        End Property


        Public Property HRU77() As DTCY
            Get
                Return CType(m_lstChamp(78), DTCY)
            End Get
            Set(ByVal value As DTCY)
                m_lstChamp(78) = value
            End Set
        End Property


        ''' <summary>
        ''' SWPYR shares the DTCY slot 78 with HRU77, so a new value set through either name is seen
        ''' by both.
        ''' </summary>
        Public Property SWPYR() As DTCY
            Get
                Return CType(m_lstChamp(78), DTCY)
            End Get
            Set(ByVal value As DTCY)
                m_lstChamp(78) = value
            End Set
        End Property


        Public Property HRU78() As DT8
            Get
                Return CType(m_lstChamp(79), DT8)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(79) = value
            End Set
        End Property


        ''' <summary>
        ''' OCCDT reads the DT8 slot 79, and BIRDT reads the other late DT8 slot, 81. DRACD's Svar
        ''' on slot 80 sits between them.
        ''' </summary>
        Public Property OCCDT() As DT8
            Get
                Return CType(m_lstChamp(79), DT8)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(79) = value
            End Set
        End Property


        Public Property HRU79() As Svar
            Get
                Return CType(m_lstChamp(80), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(80) = value
            End Set
        End Property


        Public Property DRACD() As Svar
            Get
                Return CType(m_lstChamp(80), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(80) = value
            End Set
        End Property


        ''' <summary>
        ''' HRU80 is the last HRU name of this record and follows the same rule as the rest: 80 + 1
        ''' = slot 81.
        ''' </summary>
        Public Property HRU80() As DT8
            Get
                Return CType(m_lstChamp(81), DT8)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(81) = value
            End Set
        End Property


        ''' <summary>
        ''' Slot 81 is the highest one read, so the list needs at least 82 entries before this
        ''' getter works.
        ''' </summary>
        Public Property BIRDT() As DT8
            Get
                Return CType(m_lstChamp(81), DT8)
            End Get
            Set(ByVal value As DT8)
                ' Setting BIRDT also changes what HRU80 returns, since both write slot 81 through
                ' the indexer.
                m_lstChamp(81) = value
            End Set
        End Property


    End Class


    Partial Public Class ld_9HRU
        Inherits LigneDownload


        ''' <summary>
        ''' Builds a 9HRU record. With AutoFill the line is made up from blanks and '?' instead of
        ''' being read, and the header is filled with this record's type and length. Without
        ''' AutoFill this constructor never calls SetData.
        ''' </summary>
        Sub New(Optional ByVal AutoFill As Boolean = False)
            ' m_Len must be set before the padding below, which uses it as the target width.
            m_TypeElement = "9HRU"
            ' 240 is also the width that the other constructor checks and pads to. SetData reads
            ' no further than position 102 of it.
            m_Len = 240
            ' When AutoFill is False nothing more happens, so this constructor adds no slots of
            ' its own and the getters below depend on SetData being called afterwards.
            If AutoFill Then
                ' Ten blanks go to the header first. The same blanks widened to 30 then go to the
                ' sub-header, so positions 1 to 30 of the template are all blanks.
                Dim datas As String = "          "
                ' The header receives only these ten characters, not a full 240-character line.
                Entete.SetData(datas)
                datas = datas.PadRight(30, " "c)
                SousEntete.SetData(datas)
                ' Positions 31 to 240 become '?'. That is 210 characters (240 - 30), so every
                ' field SetData slices gets '?' rather than blanks; for example, slot 0 becomes
                ' sixty '?'.
                datas = datas.PadRight(m_Len, "?"c)
                ' After the padding, datas is 30 blanks followed by 210 '?'. Slots 1 to 6
                ' therefore each get '?', and slots 7 to 9 each get '??'.
                SetData(datas)
                ' This runs after parsing, so the designator and length taken from the blank
                ' header are replaced by this record's own type and length.
                Me.Entete.GroupDesignator = Me.ElementType
                ' SetData reads only the string it was given, never the header, so changing the
                ' header here does not alter any parsed field.
                Entete.GroupLength = ElementLen
            End If
        End Sub

        ''' <summary>
        ''' Parses one downloaded 9HRU line, expected to be 240 characters. The whole line goes to
        ''' the header, the sub-header and SetData alike; SetData itself reads only from position 31
        ''' on.
        ''' </summary>
        Sub New(ByVal data As String)
            ' The type code and width are set first because the length check below compares the
            ' line against m_Len.
            m_TypeElement = "9HRU"
            m_Len = 240
            ' A wrong length only warns. MsgBox is modal, so the caller waits until it is
            ' dismissed, once per bad line, and parsing then continues with the line as it is.
            If Len(data) <> m_Len Then
                ' The warning is raised for short and long lines alike, but only the short case is
                ' changed afterwards.
                MsgBox("Erreur dans new 9HRU (data<>len)")
                ' Only short lines are padded. A longer line is kept whole, and SetData ignores
                ' everything past position 102.
                If Len(data) < m_Len Then
                    ' '?' fills the missing positions, so an empty line becomes 240 '?' and every
                    ' field parses from '?'. A Nothing line gives Len 0 and then throws
                    ' NullReferenceException at PadRight.
                    data = data.PadRight(m_Len, "?"c)
                End If
            End If
            ' The header and sub-header are parsed before the fields, in the same order as the
            ' AutoFill path.
            Entete.SetData(data)
            ' All three parsers receive the same full string, padded or not. None of them is given
            ' a slice of it.
            SousEntete.SetData(data)
            ' For example, a 100-character line is padded with 140 '?', making positions 101 to
            ' 240 '?'. Slots 0 to 8 still come from the line itself, but slot 9, which covers
            ' positions 101 and 102, becomes '??'.
            SetData(data)
        End Sub

        ''' <summary>
        ''' Appends ten fields in line order, and the getters depend on that order. Slot 0 is the
        ''' 60-character Svar, slots 1 to 6 are the one-character YN fields, and slots 7 to 9 are
        ''' the two-character Svar fields. Nothing is cleared first, so a second call adds ten more
        ''' slots after the first ten and the getters keep reading the first set.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            ' Mid is 1-based: start 31 with length 60 covers positions 31 to 90, so the next field
            ' starts at 91. Positions 1 to 30 are not read here. On a string shorter than 31
            ' characters, Mid returns an empty string rather than throwing.
            m_lstChamp.Add(New Svar(Mid(data, 31, 60), 60))
            ' Six one-character YN fields at positions 91 to 96 fill slots 1 to 6, one position
            ' per slot.
            m_lstChamp.Add(New YN(Mid(data, 91, 1)))
            ' Each Mid call with length 1 takes a single position, here 92. A 91-character string
            ' passed straight to SetData would give this and the later YN fields an empty string,
            ' because only the constructor pads.
            m_lstChamp.Add(New YN(Mid(data, 92, 1)))
            m_lstChamp.Add(New YN(Mid(data, 93, 1)))
            m_lstChamp.Add(New YN(Mid(data, 94, 1)))
            m_lstChamp.Add(New YN(Mid(data, 95, 1)))
            ' Position 96 is the last one-character field: 96 - 91 + 1 = 6 positions, one for each
            ' of slots 1 to 6.
            m_lstChamp.Add(New YN(Mid(data, 96, 1)))
            ' Three two-character fields: 97-98, 99-100 and 101-102 (97+2=99, 99+2=101). Positions
            ' 103 to 240 are not read by SetData.
            m_lstChamp.Add(New Svar(Mid(data, 97, 2), 2))
            ' Mid clips rather than throws. If the string ends at position 99, Mid(data, 99, 2)
            ' returns that single character, and the Svar gets a string shorter than its stated
            ' width of 2.
            m_lstChamp.Add(New Svar(Mid(data, 99, 2), 2))
            ' Slot 9 is the last one added. The constructor's padding to 240 ensures that
            ' positions 101 and 102 exist, but a direct call with a shorter string does not.
            m_lstChamp.Add(New Svar(Mid(data, 101, 2), 2))
        End Sub


        ''' <summary>
        ''' HRU101 and MONBY are two names for slot 0. Likewise each HRU10n shares slot n-1 with the
        ''' code-named property after it; for example, HRU104 and GCIND both read slot 3.
        ''' </summary>
        Public Property HRU101() As Svar
            Get
                ' When the list was filled only by SetData, slot 0 is always an Svar, so this cast
                ' holds. Any other type in slot 0 throws InvalidCastException.
                Return CType(m_lstChamp(0), Svar)
            End Get
            Set(ByVal value As Svar)
                ' The setter replaces slot 0 in place, so assigning through HRU101 also changes
                ' what MONBY returns.
                m_lstChamp(0) = value
            End Set
        End Property


        ''' <summary>
        ''' MONBY is the field taken from positions 31 to 90, the first one SetData appends.
        ''' </summary>
        Public Property MONBY() As Svar
            Get
                Return CType(m_lstChamp(0), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property


        ''' <summary>
        ''' Slot 1 holds the YN field parsed from position 91.
        ''' </summary>
        Public Property HRU102() As YN
            Get
                Return CType(m_lstChamp(1), YN)
            End Get
            Set(ByVal value As YN)
                ' Writes to slot 1 go through the indexer, so slot 1 must already exist, as it
                ' does once SetData has run.
                m_lstChamp(1) = value
            End Set
        End Property


        ''' <summary>
        ''' TRIND is the second name of slot 1, so it returns the same YN as HRU102.
        ''' </summary>
        Public Property TRIND() As YN
            Get
                Return CType(m_lstChamp(1), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(1) = value
            End Set
        End Property


        ''' <summary>
        ''' HRU103 and GTIND read slot 2, which was parsed from position 92.
        ''' </summary>
        Public Property HRU103() As YN
            Get
                Return CType(m_lstChamp(2), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(2) = value
            End Set
        End Property


        Public Property GTIND() As YN
            Get
                Return CType(m_lstChamp(2), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(2) = value
            End Set
        End Property


        ''' <summary>
        ''' HRU104 and GCIND read slot 3, which was parsed from position 93.
        ''' </summary>
        Public Property HRU104() As YN
            Get
                Return CType(m_lstChamp(3), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(3) = value
            End Set
        End Property


        Public Property GCIND() As YN
            Get
                Return CType(m_lstChamp(3), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(3) = value
            End Set
        End Property


        ''' <summary>
        ''' HRU105 and URIND read slot 4, which was parsed from position 94.
        ''' </summary>
        Public Property HRU105() As YN
            Get
                Return CType(m_lstChamp(4), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(4) = value
            End Set
        End Property


        Public Property URIND() As YN
            Get
                Return CType(m_lstChamp(4), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(4) = value
            End Set
        End Property


        ''' <summary>
        ''' HRU106 pairs with MWIND on slot 5, matching the rule that HRU10n reads slot n - 1 (6 - 1
        ''' = 5).
        ''' </summary>
        Public Property HRU106() As YN
            Get
                Return CType(m_lstChamp(5), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(5) = value
            End Set
        End Property


        ''' <summary>
        ''' Slot 5 holds the YN field parsed from position 95.
        ''' </summary>
        Public Property MWIND() As YN
            Get
                Return CType(m_lstChamp(5), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(5) = value
            End Set
        End Property


        ''' <summary>
        ''' HRU107 reads slot 6, the YN field parsed from position 96, the last one-character
        ''' position.
        ''' </summary>
        Public Property HRU107() As YN
            Get
                Return CType(m_lstChamp(6), YN)
            End Get
            Set(ByVal value As YN)
                ' In this class, slot 6 is read and written only through HRU107, since no
                ' code-named property follows it.
                m_lstChamp(6) = value
            End Set
        End Property


    End Class
End Class
