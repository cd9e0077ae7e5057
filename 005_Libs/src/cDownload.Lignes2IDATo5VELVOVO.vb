' Maps fixed-width 240-character download lines onto typed field objects held in an ordered field
' list, one nested class per element type. A constructor sets the type code and length, then
' passes one raw line to the header, the sub-header and its own SetData. SetData cuts 1-based
' character ranges from position 31 onward and appends one field object per range in a fixed
' order. Properties read and replace entries by list index, usually in pairs: a numbered name and
' a mnemonic name share one index, so a value written through either name is seen through both.
Partial Public Class cDownload
    Implements IDisposable


    Partial Public Class ld_2IDA
        Inherits LigneDownload


        ''' <summary>
        ''' GSIND names sit two above their suffix: GSIND_30 reads index 32, and GSIND_53 reads
        ''' index 55.
        ''' </summary>
        Public Property GSIND_30() As YN
            Get
                ' CType throws InvalidCastException if the entry at this index is not a YN, so the
                ' slot must already hold a YN object.
                Return CType(m_lstChamp(32), YN)
            End Get
            Set(ByVal Value As YN)
                ' The setter replaces the list entry instead of changing the old object, so a
                ' reference taken earlier from the getter still points to the object that was
                ' removed from the list.
                m_lstChamp(32) = Value
            End Set
        End Property
        ''' <summary>
        ''' IDA names sit one below their suffix: IDA34 reads index 33, and IDA56 reads index 55. As
        ''' a result, IDA34 and GSIND_31 below share slot 33.
        ''' </summary>
        Public Property IDA34() As YN
            Get
                Return CType(m_lstChamp(33), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(33) = Value
            End Set
        End Property

        ''' <summary>
        ''' This is the same entry as IDA34 above: 31 + 2 = 33 = 34 − 1. From here on, each GSIND_k
        ''' shares its slot with IDA(k+3).
        ''' </summary>
        Public Property GSIND_31() As YN
            Get
                Return CType(m_lstChamp(33), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(33) = Value
            End Set
        End Property
        ''' <summary>
        ''' Index 34 is shared with GSIND_32, so assigning either property replaces the object that
        ''' both return.
        ''' </summary>
        Public Property IDA35() As YN
            Get
                Return CType(m_lstChamp(34), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(34) = Value
            End Set
        End Property

        Public Property GSIND_32() As YN
            Get
                Return CType(m_lstChamp(34), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(34) = Value
            End Set
        End Property
        ''' <summary>
        ''' Index 35 is shared with GSIND_33 below. Both getters cast to YN, so the shared slot must
        ''' always hold a YN.
        ''' </summary>
        Public Property IDA36() As YN
            Get
                Return CType(m_lstChamp(35), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(35) = Value
            End Set
        End Property

        Public Property GSIND_33() As YN
            Get
                Return CType(m_lstChamp(35), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(35) = Value
            End Set
        End Property
        Public Property IDA37() As YN
            Get
                Return CType(m_lstChamp(36), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(36) = Value
            End Set
        End Property

        Public Property GSIND_34() As YN
            Get
                Return CType(m_lstChamp(36), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(36) = Value
            End Set
        End Property
        ''' <summary>
        ''' Index 37 is the slot of GSIND_35. The pattern holds: 35 + 2 = 38 − 1 = 37.
        ''' </summary>
        Public Property IDA38() As YN
            Get
                Return CType(m_lstChamp(37), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(37) = Value
            End Set
        End Property

        Public Property GSIND_35() As YN
            Get
                Return CType(m_lstChamp(37), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(37) = Value
            End Set
        End Property
        Public Property IDA39() As YN
            Get
                Return CType(m_lstChamp(38), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(38) = Value
            End Set
        End Property

        Public Property GSIND_36() As YN
            Get
                Return CType(m_lstChamp(38), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(38) = Value
            End Set
        End Property
        Public Property IDA40() As YN
            Get
                Return CType(m_lstChamp(39), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(39) = Value
            End Set
        End Property

        Public Property GSIND_37() As YN
            Get
                Return CType(m_lstChamp(39), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(39) = Value
            End Set
        End Property
        ''' <summary>
        ''' Index 40 is shared with GSIND_38 below.
        ''' </summary>
        Public Property IDA41() As YN
            Get
                Return CType(m_lstChamp(40), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(40) = Value
            End Set
        End Property

        Public Property GSIND_38() As YN
            Get
                Return CType(m_lstChamp(40), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(40) = Value
            End Set
        End Property
        Public Property IDA42() As YN
            Get
                Return CType(m_lstChamp(41), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(41) = Value
            End Set
        End Property

        Public Property GSIND_39() As YN
            Get
                Return CType(m_lstChamp(41), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(41) = Value
            End Set
        End Property
        Public Property IDA43() As YN
            Get
                Return CType(m_lstChamp(42), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(42) = Value
            End Set
        End Property

        Public Property GSIND_40() As YN
            Get
                Return CType(m_lstChamp(42), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(42) = Value
            End Set
        End Property
        ''' <summary>
        ''' Index 43 is shared with GSIND_41 below.
        ''' </summary>
        Public Property IDA44() As YN
            Get
                Return CType(m_lstChamp(43), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(43) = Value
            End Set
        End Property

        Public Property GSIND_41() As YN
            Get
                Return CType(m_lstChamp(43), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(43) = Value
            End Set
        End Property
        Public Property IDA45() As YN
            Get
                Return CType(m_lstChamp(44), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(44) = Value
            End Set
        End Property

        Public Property GSIND_42() As YN
            Get
                Return CType(m_lstChamp(44), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(44) = Value
            End Set
        End Property
        Public Property IDA46() As YN
            Get
                Return CType(m_lstChamp(45), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(45) = Value
            End Set
        End Property

        Public Property GSIND_43() As YN
            Get
                Return CType(m_lstChamp(45), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(45) = Value
            End Set
        End Property
        ''' <summary>
        ''' Index 46 is shared with GSIND_44 below.
        ''' </summary>
        Public Property IDA47() As YN
            Get
                Return CType(m_lstChamp(46), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(46) = Value
            End Set
        End Property

        Public Property GSIND_44() As YN
            Get
                Return CType(m_lstChamp(46), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(46) = Value
            End Set
        End Property
        Public Property IDA48() As YN
            Get
                Return CType(m_lstChamp(47), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(47) = Value
            End Set
        End Property

        Public Property GSIND_45() As YN
            Get
                Return CType(m_lstChamp(47), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(47) = Value
            End Set
        End Property
        Public Property IDA49() As YN
            Get
                Return CType(m_lstChamp(48), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(48) = Value
            End Set
        End Property

        Public Property GSIND_46() As YN
            Get
                Return CType(m_lstChamp(48), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(48) = Value
            End Set
        End Property
        ''' <summary>
        ''' Index 49 is shared with GSIND_47 below.
        ''' </summary>
        Public Property IDA50() As YN
            Get
                Return CType(m_lstChamp(49), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(49) = Value
            End Set
        End Property

        Public Property GSIND_47() As YN
            Get
                Return CType(m_lstChamp(49), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(49) = Value
            End Set
        End Property
        Public Property IDA51() As YN
            Get
                Return CType(m_lstChamp(50), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(50) = Value
            End Set
        End Property

        Public Property GSIND_48() As YN
            Get
                Return CType(m_lstChamp(50), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(50) = Value
            End Set
        End Property
        Public Property IDA52() As YN
            Get
                Return CType(m_lstChamp(51), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(51) = Value
            End Set
        End Property

        Public Property GSIND_49() As YN
            Get
                Return CType(m_lstChamp(51), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(51) = Value
            End Set
        End Property
        ''' <summary>
        ''' Index 52 is shared with GSIND_50 below.
        ''' </summary>
        Public Property IDA53() As YN
            Get
                Return CType(m_lstChamp(52), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(52) = Value
            End Set
        End Property

        Public Property GSIND_50() As YN
            Get
                Return CType(m_lstChamp(52), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(52) = Value
            End Set
        End Property
        Public Property IDA54() As YN
            Get
                Return CType(m_lstChamp(53), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(53) = Value
            End Set
        End Property

        Public Property GSIND_51() As YN
            Get
                Return CType(m_lstChamp(53), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(53) = Value
            End Set
        End Property
        Public Property IDA55() As YN
            Get
                Return CType(m_lstChamp(54), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(54) = Value
            End Set
        End Property

        Public Property GSIND_52() As YN
            Get
                Return CType(m_lstChamp(54), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(54) = Value
            End Set
        End Property
        ''' <summary>
        ''' Index 55 is shared with GSIND_53 below.
        ''' </summary>
        Public Property IDA56() As YN
            Get
                Return CType(m_lstChamp(55), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(55) = Value
            End Set
        End Property

        ''' <summary>
        ''' Index 55 is the highest index used in this class. The list needs at least 56 entries
        ''' before any of these properties is read, because indexing past the end throws.
        ''' </summary>
        Public Property GSIND_53() As YN
            Get
                Return CType(m_lstChamp(55), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(55) = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' SetData fills 14 contiguous fields covering positions 31 to 124. Positions 125 to 240 are
    ''' not parsed into fields.
    ''' </summary>
    Public Class ld_6IIG
        Inherits LigneDownload
        Public Sub New(Optional AutoFill As Boolean = False)
            ' The type code and length must be set before the AutoFill branch runs, because that
            ' branch pads the line to m_Len.
            m_TypeElement = "6IIG"
            m_Len = 240
            If AutoFill Then
                Dim s As String
                ' Ten blanks go to the header.
                s = "          "
                Entete.SetData(s)
                ' The line grows to 30 blanks, which fill the sub-header. Positions 1 to 30 are
                ' kept for the header and sub-header, which is why every field offset starts at 31
                ' or later.
                s = s.PadRight(30, " "c)
                SousEntete.SetData(s)
                ' Padding from 30 to 240 characters with "?" means each field is built from a run
                ' of "?". For example, the DT6 at positions 31 to 36 receives "??????".
                s = s.PadRight(m_Len, "?"c)
                SetData(s)
                ' The header designator and length are assigned only after the fields exist, and
                ' they overwrite whatever the blank header held.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        ''' <summary>
        ''' Builds the element from an existing line.
        ''' </summary>
        Public Sub New(data As String)
            m_TypeElement = "6IIG"
            m_Len = 240
            ' Lines longer than 240 are kept unchanged and only produce the message. Len of
            ' Nothing is 0, so a Nothing line goes on to PadRight, which throws.
            If Len(data) <> m_Len Then
                ' MsgBox is modal, so parsing waits until the user dismisses the message.
                MsgBox("Erreur dans new 6IIG (data<>len)")
                ' A 200-character line gets 40 "?" appended, so any field starting past position
                ' 200 reads "?" characters.
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            ' The same full line is passed to the header, the sub-header and SetData, and each one
            ' reads its own ranges from it.
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Each Add appends, so the order of these calls sets the list indexes the properties use.
        ''' Reordering them changes which range a property returns.
        ''' </summary>
        Public Sub SetData(data As String)
            ' Mid is 1-based: Mid(data, 31, 6) takes characters 31 to 36.
            m_lstChamp.Add(New DT6(Mid(data, 31, 6)))
            m_lstChamp.Add(New N0(Mid(data, 37, 5), 5))
            m_lstChamp.Add(New Svar(Mid(data, 42, 1), 1))
            m_lstChamp.Add(New YN(Mid(data, 43, 1)))
            ' The S0 fields are given an explicit width of 9, spanning positions 44 to 52, 59 to
            ' 67 and 74 to 82.
            m_lstChamp.Add(New S0(Mid(data, 44, 9), 9))
            m_lstChamp.Add(New DT6(Mid(data, 53, 6)))
            m_lstChamp.Add(New S0(Mid(data, 59, 9), 9))
            m_lstChamp.Add(New DT6(Mid(data, 68, 6)))
            m_lstChamp.Add(New S0(Mid(data, 74, 9), 9))
            m_lstChamp.Add(New DT6(Mid(data, 83, 6)))
            m_lstChamp.Add(New Svar(Mid(data, 89, 1), 1))
            ' This 25-character field covers positions 90 to 114.
            m_lstChamp.Add(New Svar(Mid(data, 90, 25), 25))
            m_lstChamp.Add(New Svar(Mid(data, 115, 2), 2))
            ' This is the last field, at positions 117 to 124 and list index 13.
            m_lstChamp.Add(New Svar(Mid(data, 117, 8), 8))
        End Sub

        ''' <summary>
        ''' IIG01 and INSDT below both return index 0, the DT6 parsed from positions 31 to 36.
        ''' </summary>
        Public Property IIG01() As DT6
            Get
                Return CType(m_lstChamp(0), DT6)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(0) = Value
            End Set
        End Property
        Public Property INSDT() As DT6
            Get
                Return CType(m_lstChamp(0), DT6)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(0) = Value
            End Set
        End Property

        ''' <summary>
        ''' IIG02 and AREA below share index 1, the 5-digit N0 from positions 37 to 41.
        ''' </summary>
        Public Property IIG02() As N0
            Get
                Return CType(m_lstChamp(1), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(1) = Value
            End Set
        End Property
        Public Property AREA() As N0
            Get
                Return CType(m_lstChamp(1), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(1) = Value
            End Set
        End Property

        ''' <summary>
        ''' IIG03 and INRCD below share index 2, the single character at position 42.
        ''' </summary>
        Public Property IIG03() As Svar
            Get
                Return CType(m_lstChamp(2), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(2) = Value
            End Set
        End Property
        Public Property INRCD() As Svar
            Get
                Return CType(m_lstChamp(2), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(2) = Value
            End Set
        End Property

        ''' <summary>
        ''' IIG04 and PHIND below share index 3, the YN at position 43.
        ''' </summary>
        Public Property IIG04() As YN
            Get
                Return CType(m_lstChamp(3), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(3) = Value
            End Set
        End Property
        Public Property PHIND() As YN
            Get
                Return CType(m_lstChamp(3), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(3) = Value
            End Set
        End Property

        ''' <summary>
        ''' IIG05 and MKTVL below share index 4, the S0 from positions 44 to 52.
        ''' </summary>
        Public Property IIG05() As S0
            Get
                Return CType(m_lstChamp(4), S0)
            End Get
            Set(ByVal Value As S0)
                m_lstChamp(4) = Value
            End Set
        End Property
        Public Property MKTVL() As S0
            Get
                Return CType(m_lstChamp(4), S0)
            End Get
            Set(ByVal Value As S0)
                m_lstChamp(4) = Value
            End Set
        End Property

        ''' <summary>
        ''' IIG06 and MKVDT below share index 5, the DT6 from positions 53 to 58.
        ''' </summary>
        Public Property IIG06() As DT6
            Get
                Return CType(m_lstChamp(5), DT6)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(5) = Value
            End Set
        End Property
        Public Property MKVDT() As DT6
            Get
                Return CType(m_lstChamp(5), DT6)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(5) = Value
            End Set
        End Property

        ''' <summary>
        ''' IIG07 and HPURP below share index 6, the S0 from positions 59 to 67.
        ''' </summary>
        Public Property IIG07() As S0
            Get
                Return CType(m_lstChamp(6), S0)
            End Get
            Set(ByVal Value As S0)
                m_lstChamp(6) = Value
            End Set
        End Property
        Public Property HPURP() As S0
            Get
                Return CType(m_lstChamp(6), S0)
            End Get
            Set(ByVal Value As S0)
                m_lstChamp(6) = Value
            End Set
        End Property

        ''' <summary>
        ''' IIG08 and PURDT below share index 7, the DT6 from positions 68 to 73.
        ''' </summary>
        Public Property IIG08() As DT6
            Get
                Return CType(m_lstChamp(7), DT6)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(7) = Value
            End Set
        End Property
        Public Property PURDT() As DT6
            Get
                Return CType(m_lstChamp(7), DT6)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(7) = Value
            End Set
        End Property

        ''' <summary>
        ''' IIG09 and RCOST below share index 8, the S0 from positions 74 to 82.
        ''' </summary>
        Public Property IIG09() As S0
            Get
                Return CType(m_lstChamp(8), S0)
            End Get
            Set(ByVal Value As S0)
                m_lstChamp(8) = Value
            End Set
        End Property
        Public Property RCOST() As S0
            Get
                Return CType(m_lstChamp(8), S0)
            End Get
            Set(ByVal Value As S0)
                m_lstChamp(8) = Value
            End Set
        End Property

        ''' <summary>
        ''' IIG10 and RCDT below share index 9, the DT6 from positions 83 to 88.
        ''' </summary>
        Public Property IIG10() As DT6
            Get
                Return CType(m_lstChamp(9), DT6)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(9) = Value
            End Set
        End Property
        Public Property RCDT() As DT6
            Get
                Return CType(m_lstChamp(9), DT6)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(9) = Value
            End Set
        End Property

        ''' <summary>
        ''' IIG11 and CCONC below share index 10, position 89.
        ''' </summary>
        Public Property IIG11() As Svar
            Get
                Return CType(m_lstChamp(10), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(10) = Value
            End Set
        End Property
        Public Property CCONC() As Svar
            Get
                Return CType(m_lstChamp(10), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(10) = Value
            End Set
        End Property

        ''' <summary>
        ''' IIG12 and INSOR below share index 11, positions 90 to 114.
        ''' </summary>
        Public Property IIG12() As Svar
            Get
                Return CType(m_lstChamp(11), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(11) = Value
            End Set
        End Property
        Public Property INSOR() As Svar
            Get
                Return CType(m_lstChamp(11), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(11) = Value
            End Set
        End Property

        ''' <summary>
        ''' IIG13 and ECPCD below share index 12, positions 115 to 116.
        ''' </summary>
        Public Property IIG13() As Svar
            Get
                Return CType(m_lstChamp(12), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(12) = Value
            End Set
        End Property
        Public Property ECPCD() As Svar
            Get
                Return CType(m_lstChamp(12), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(12) = Value
            End Set
        End Property

        ''' <summary>
        ''' IIG14 and EVAVR below share index 13, positions 117 to 124.
        ''' </summary>
        Public Property IIG14() As Svar
            Get
                Return CType(m_lstChamp(13), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(13) = Value
            End Set
        End Property
        Public Property EVAVR() As Svar
            Get
                Return CType(m_lstChamp(13), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(13) = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' SetData fills 16 contiguous fields covering positions 31 to 229. Positions 230 to 240 are
    ''' not parsed into fields.
    ''' </summary>
    Public Class ld_6IPI
        Inherits LigneDownload
        Public Sub New(Optional AutoFill As Boolean = False)
            ' As in ld_6IIG, the type code and length must be set before the AutoFill padding and
            ' the length check use them.
            m_TypeElement = "6IPI"
            m_Len = 240
            If AutoFill Then
                Dim s As String
                s = "          "
                Entete.SetData(s)
                s = s.PadRight(30, " "c)
                SousEntete.SetData(s)
                ' After the 30 blanks, 210 "?" characters make up the 240-character line that
                ' SetData reads.
                s = s.PadRight(m_Len, "?"c)
                SetData(s)
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        Public Sub New(data As String)
            m_TypeElement = "6IPI"
            m_Len = 240
            ' Longer lines only produce the message, while shorter ones are padded with "?" to 240
            ' characters so that each Mid range still exists.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6IPI (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            ' The same full line is passed to the header, the sub-header and SetData.
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' The order of the Add calls sets indexes 0 to 15, which the properties below read.
        ''' </summary>
        Public Sub SetData(data As String)
            m_lstChamp.Add(New N0(Mid(data, 31, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 33, 3), 3))
            m_lstChamp.Add(New YN(Mid(data, 36, 1)))
            m_lstChamp.Add(New Svar(Mid(data, 37, 6), 6))
            ' NM gets only its 60-character slice, positions 43 to 102, with no width argument.
            m_lstChamp.Add(New NM(Mid(data, 43, 60)))
            m_lstChamp.Add(New Svar(Mid(data, 103, 30), 30))
            m_lstChamp.Add(New Svar(Mid(data, 133, 30), 30))
            m_lstChamp.Add(New Svar(Mid(data, 163, 19), 19))
            m_lstChamp.Add(New Svar(Mid(data, 182, 2), 2))
            ' This 9-character field uses SvarPOSCD instead of Svar and covers positions 184 to
            ' 192.
            m_lstChamp.Add(New SvarPOSCD(Mid(data, 184, 9), 9))
            m_lstChamp.Add(New Svar(Mid(data, 193, 14), 14))
            m_lstChamp.Add(New Svar(Mid(data, 207, 14), 14))
            m_lstChamp.Add(New Svar(Mid(data, 221, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 222, 4), 4))
            m_lstChamp.Add(New Svar(Mid(data, 226, 3), 3))
            ' This is the last field, the YN at position 229 and list index 15.
            m_lstChamp.Add(New YN(Mid(data, 229, 1)))
        End Sub

        ''' <summary>
        ''' IPI01 and ITRNO below share index 0, the 2-digit N0 from positions 31 to 32.
        ''' </summary>
        Public Property IPI01() As N0
            Get
                Return CType(m_lstChamp(0), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property
        Public Property ITRNO() As N0
            Get
                Return CType(m_lstChamp(0), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property

        ''' <summary>
        ''' IPI02 and INVOL below share index 1, positions 33 to 35.
        ''' </summary>
        Public Property IPI02() As Svar
            Get
                Return CType(m_lstChamp(1), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property
        Public Property INVOL() As Svar
            Get
                Return CType(m_lstChamp(1), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property

        ''' <summary>
        ''' IPI03 and CLAID below share index 2, the YN at position 36.
        ''' </summary>
        Public Property IPI03() As YN
            Get
                Return CType(m_lstChamp(2), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(2) = Value
            End Set
        End Property
        Public Property CLAID() As YN
            Get
                Return CType(m_lstChamp(2), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(2) = Value
            End Set
        End Property

        ''' <summary>
        ''' IPI04 and CLANO below share index 3, positions 37 to 42.
        ''' </summary>
        Public Property IPI04() As Svar
            Get
                Return CType(m_lstChamp(3), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property
        Public Property CLANO() As Svar
            Get
                Return CType(m_lstChamp(3), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property

        ''' <summary>
        ''' IPI05 and NAME below share index 4, the NM from positions 43 to 102.
        ''' </summary>
        Public Property IPI05() As NM
            Get
                Return CType(m_lstChamp(4), NM)
            End Get
            Set(ByVal Value As NM)
                m_lstChamp(4) = Value
            End Set
        End Property
        Public Property NAME() As NM
            Get
                Return CType(m_lstChamp(4), NM)
            End Get
            Set(ByVal Value As NM)
                m_lstChamp(4) = Value
            End Set
        End Property

        ''' <summary>
        ''' IPI06 and ADLN1 below share index 5, positions 103 to 132.
        ''' </summary>
        Public Property IPI06() As Svar
            Get
                Return CType(m_lstChamp(5), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(5) = Value
            End Set
        End Property
        Public Property ADLN1() As Svar
            Get
                Return CType(m_lstChamp(5), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(5) = Value
            End Set
        End Property

        ''' <summary>
        ''' IPI07 and ADLN2 below share index 6, positions 133 to 162.
        ''' </summary>
        Public Property IPI07() As Svar
            Get
                Return CType(m_lstChamp(6), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(6) = Value
            End Set
        End Property
        Public Property ADLN2() As Svar
            Get
                Return CType(m_lstChamp(6), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(6) = Value
            End Set
        End Property

        ''' <summary>
        ''' IPI08 and CITY below share index 7, positions 163 to 181.
        ''' </summary>
        Public Property IPI08() As Svar
            Get
                Return CType(m_lstChamp(7), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(7) = Value
            End Set
        End Property
        Public Property CITY() As Svar
            Get
                Return CType(m_lstChamp(7), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(7) = Value
            End Set
        End Property

        ''' <summary>
        ''' IPI09 and PROV below share index 8, positions 182 to 183.
        ''' </summary>
        Public Property IPI09() As Svar
            Get
                Return CType(m_lstChamp(8), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(8) = Value
            End Set
        End Property
        Public Property PROV() As Svar
            Get
                Return CType(m_lstChamp(8), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(8) = Value
            End Set
        End Property

        ''' <summary>
        ''' IPI10 and POSCD below share index 9, which must hold a SvarPOSCD for either cast to
        ''' succeed.
        ''' </summary>
        Public Property IPI10() As SvarPOSCD
            Get
                Return CType(m_lstChamp(9), SvarPOSCD)
            End Get
            Set(ByVal Value As SvarPOSCD)
                m_lstChamp(9) = Value
            End Set
        End Property
        Public Property POSCD() As SvarPOSCD
            Get
                Return CType(m_lstChamp(9), SvarPOSCD)
            End Get
            Set(ByVal Value As SvarPOSCD)
                m_lstChamp(9) = Value
            End Set
        End Property

        ''' <summary>
        ''' IPI11 and PHONE below share index 10, positions 193 to 206.
        ''' </summary>
        Public Property IPI11() As Svar
            Get
                Return CType(m_lstChamp(10), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(10) = Value
            End Set
        End Property
        Public Property PHONE() As Svar
            Get
                Return CType(m_lstChamp(10), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(10) = Value
            End Set
        End Property

        ''' <summary>
        ''' IPI12 and PHONE_1 below share index 11, positions 207 to 220.
        ''' </summary>
        Public Property IPI12() As Svar
            Get
                Return CType(m_lstChamp(11), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(11) = Value
            End Set
        End Property
        Public Property PHONE_1() As Svar
            Get
                Return CType(m_lstChamp(11), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(11) = Value
            End Set
        End Property

        ''' <summary>
        ''' IPI13 and WHRCN below share index 12, position 221.
        ''' </summary>
        Public Property IPI13() As Svar
            Get
                Return CType(m_lstChamp(12), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(12) = Value
            End Set
        End Property
        Public Property WHRCN() As Svar
            Get
                Return CType(m_lstChamp(12), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(12) = Value
            End Set
        End Property

        ''' <summary>
        ''' IPI14 and WHNCN below share index 13, positions 222 to 225.
        ''' </summary>
        Public Property IPI14() As Svar
            Get
                Return CType(m_lstChamp(13), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(13) = Value
            End Set
        End Property
        Public Property WHNCN() As Svar
            Get
                Return CType(m_lstChamp(13), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(13) = Value
            End Set
        End Property

        ''' <summary>
        ''' IPI15 and CNTRY below share index 14, positions 226 to 228.
        ''' </summary>
        Public Property IPI15() As Svar
            Get
                Return CType(m_lstChamp(14), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(14) = Value
            End Set
        End Property
        Public Property CNTRY() As Svar
            Get
                Return CType(m_lstChamp(14), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(14) = Value
            End Set
        End Property

        ''' <summary>
        ''' IPI16 and CHIND below share index 15, the YN at position 229.
        ''' </summary>
        Public Property IPI16() As YN
            Get
                Return CType(m_lstChamp(15), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(15) = Value
            End Set
        End Property
        Public Property CHIND() As YN
            Get
                Return CType(m_lstChamp(15), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(15) = Value
            End Set
        End Property
    End Class

    Partial Public Class ld_5VELVOVO
        Inherits LigneDownload
        ''' <summary>
        ''' With AutoFill, header and sub-header are filled with blanks and the field area with "?",
        ''' as in the other element types. The group designator and length are then set from 5VELVOVO
        ''' and 240.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            ' The type code and length are set before the AutoFill branch, which pads the line to
            ' m_Len.
            m_TypeElement = "5VELVOVO"
            m_Len = 240
            If AutoFill Then
                Dim s As String
                s = "          "
                Entete.SetData(s)
                s = s.PadRight(30, " "c)
                SousEntete.SetData(s)
                s = s.PadRight(m_Len, "?"c)
                ' SetData receives 30 blanks followed by 210 "?" characters.
                SetData(s)
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        ''' <summary>
        ''' Parses an existing 5VELVOVO line. Lengths other than 240 show a message box, and only short
        ''' lines are padded with "?" before the header, sub-header and fields read their ranges.
        ''' </summary>
        Public Sub New(data As String)
            m_TypeElement = "5VELVOVO"
            m_Len = 240
            ' The check compares against 240, which is set just above, so the order of these two
            ' statements matters.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 5VELVOVO (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            ' The same full line is passed to the header, the sub-header and SetData, and each
            ' reads its own ranges.
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub
    End Class
End Class
