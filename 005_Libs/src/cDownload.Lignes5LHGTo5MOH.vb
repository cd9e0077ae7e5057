' Defines fixed-width record types nested in cDownload. Each one turns one line of text into an
' ordered list of typed field objects kept in the inherited m_lstChamp. A constructor sets the
' element code and record length, then passes the same string to Entete, to SousEntete when the
' record has one, and to SetData. SetData cuts fields with 1-based Mid calls and appends them in
' position order. Properties read and replace list entries by fixed index, with two names for each
' slot, a numbered one and a mnemonic one, so a write through either name is seen through both.
Partial Public Class cDownload
    Implements IDisposable

#Region "Element 0LHG"


    Partial Public Class ld_5LHG
        Inherits LigneDownload

        ''' <summary>
        ''' Index 8 is shared with LSPAD below. Every property pair in this class maps one slot to a
        ''' numbered name and a mnemonic name, so assigning through either one replaces the same
        ''' field object.
        ''' </summary>
        Public Property LHG09 As S0
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As S0)
                ' The setter replaces the list entry rather than changing the old object, so any
                ' other reference to the previous field object stays as it was.
                m_lstChamp(8) = value
            End Set
        End Property

        ''' <summary>
        ''' Alias of LHG09, and it reads the same slot 8. LSPAD_1 further down is a separate slot
        ''' (14), not another view of this one.
        ''' </summary>
        Public Property LSPAD As S0
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(8) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 9 is typed S0, like slot 8; the same list entry is exposed again as LSINC.
        ''' </summary>
        Public Property LHG10 As S0
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(9) = value
            End Set
        End Property

        Public Property LSINC As S0
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(9) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 10 is read as a YN field; CSIND below returns the identical object.
        ''' </summary>
        Public Property LHG11 As YN
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(10) = value
            End Set
        End Property

        Public Property CSIND As YN
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(10) = value
            End Set
        End Property

        ''' <summary>
        ''' Slots 11 to 13 are all Svar. The property types must match the type of the object
        ''' SetData stores at that index.
        ''' </summary>
        Public Property LHG12 As Svar
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(11) = value
            End Set
        End Property

        Public Property LDESC As Svar
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(11) = value
            End Set
        End Property

        Public Property LHG13 As Svar
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(12) = value
            End Set
        End Property

        ''' <summary>
        ''' NLSCD, NLSCD_1 and NLSCD_2 sit at slots 12, 13 and 15. The suffix only tells the names
        ''' apart and is not an offset.
        ''' </summary>
        Public Property NLSCD As Svar
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(12) = value
            End Set
        End Property

        Public Property LHG14 As Svar
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(13) = value
            End Set
        End Property

        ''' <summary>
        ''' Same slot as LHG14 (13), not LHG13, even though the mnemonic repeats NLSCD.
        ''' </summary>
        Public Property NLSCD_1 As Svar
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(13) = value
            End Set
        End Property

        Public Property LHG15 As S0
            Get
                Return m_lstChamp(14)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(14) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 14, separate from LSPAD at slot 8; changing one leaves the other untouched.
        ''' </summary>
        Public Property LSPAD_1 As S0
            Get
                Return m_lstChamp(14)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(14) = value
            End Set
        End Property

        Public Property LHG16 As Svar
            Get
                Return m_lstChamp(15)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(15) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 15; the next NLSCD-style name after NLSCD_1 skips slot 14, which belongs to
        ''' LSPAD_1.
        ''' </summary>
        Public Property NLSCD_2 As Svar
            Get
                Return m_lstChamp(15)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(15) = value
            End Set
        End Property

        Public Property LHG17 As S0
            Get
                Return m_lstChamp(16)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(16) = value
            End Set
        End Property

        ''' <summary>
        ''' Alias for slot 16, typed S0 like LHG17.
        ''' </summary>
        Public Property NLSAM As S0
            Get
                Return m_lstChamp(16)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(16) = value
            End Set
        End Property

        Public Property LHG18 As Svar
            Get
                Return m_lstChamp(17)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(17) = value
            End Set
        End Property

        ''' <summary>
        ''' FILNO and LHG18 both address slot 17, a Svar.
        ''' </summary>
        Public Property FILNO As Svar
            Get
                Return m_lstChamp(17)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(17) = value
            End Set
        End Property

        Public Property LHG19 As Svar
            Get
                Return m_lstChamp(18)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(18) = value
            End Set
        End Property

        ''' <summary>
        ''' COCD shares slot 18 with LHG19.
        ''' </summary>
        Public Property COCD As Svar
            Get
                Return m_lstChamp(18)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(18) = value
            End Set
        End Property

        Public Property LHG20 As N0
            Get
                Return m_lstChamp(19)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(19) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 19, an N0 field, is the last slot exposed in this part of the class; FXID3 and
        ''' LHG20 are the same entry.
        ''' </summary>
        Public Property FXID3 As N0
            Get
                Return m_lstChamp(19)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(19) = value
            End Set
        End Property

    End Class


#End Region

#Region "Element 9LHG"
    ''' <summary>
    ''' Record of element code "9LHG", 240 characters long. Five fields follow a 30-character header
    ''' area.
    ''' </summary>
    Public Class ld_9LHG
        Inherits LigneDownload

        ''' <summary>
        ''' With AutoFill, builds a blank record. Entete parses 10 spaces and SousEntete parses 30
        ''' spaces. SetData then parses a 240-character string whose positions 31 to 240 are all
        ''' "?", so every field starts filled with "?". Without AutoFill, this constructor parses
        ''' nothing.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "9LHG"
            m_Len = 240
            If AutoFill Then
                ' The 10-character start and the later pad to 30 give the header and the
                ' sub-header all-blank input before any field is read.
                Dim data As String = Space(10)
                Entete.SetData(data)
                data = data.PadRight(30)
                SousEntete.SetData(data)
                ' Padding with "?" instead of spaces gives every field in SetData the full width
                ' it cuts.
                data = data.PadRight(m_Len, "?"c)
                SetData(data)
                ' Set after all parsing, so that the parsed blank header cannot overwrite the
                ' group code and length.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If

        End Sub

        ''' <summary>
        ''' Parses an existing 240-character line. A 230-character line shows a message and is
        ''' padded with 10 "?" to 240. A 250-character line also shows the message but is kept
        ''' whole, and SetData ignores its extra characters.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "9LHG"
            m_Len = 240
            If Len(data) <> m_Len Then
                ' MsgBox is modal, so the caller waits until the message is dismissed.
                ' Construction then goes on with the adjusted string.
                MsgBox("Erreur dans new 9LHG (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            ' All three parsers receive the same whole string, and each reads its own positions
            ' from it.
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Appends five fields in position order: 31 (1 char), 32–34, 35–59, 60–68 and 69–72. The
        ''' properties rely on this order for indices 0 to 4, so inserting a field here shifts every
        ''' later index. Characters 73 to 240 are not read.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            ' Position 31 is the first character after the 30-character header and sub-header
            ' area.
            m_lstChamp.Add(New YN(Mid(data, 31, 1)))
            m_lstChamp.Add(New Svar(Mid(data, 32, 3), 3))
            m_lstChamp.Add(New Svar(Mid(data, 35, 25), 25))
            ' S0 takes text and a width, like Svar and N0. Here it is 9 characters, positions 60
            ' to 68.
            m_lstChamp.Add(New S0(Mid(data, 60, 9), 9))
            ' The last parsed field, 4 characters at 69–72, ends the used part of the record.
            m_lstChamp.Add(New N0(Mid(data, 69, 4), 4))
        End Sub

        ''' <summary>
        ''' Numbered names run 51 to 55 while indices run 0 to 4, so the number in the name is not
        ''' the list index.
        ''' </summary>
        Public Property LHG51 As YN
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property CFIND As YN
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property LHG52 As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property CCLCD As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property LHG53 As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property

        ''' <summary>
        ''' POLNO here is slot 2, the 25-character field at positions 35–59.
        ''' </summary>
        Public Property POLNO As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property LHG54 As S0
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(3) = value
            End Set
        End Property

        ''' <summary>
        ''' TOTAP is the S0 field at positions 60–68, slot 3.
        ''' </summary>
        Public Property TOTAP As S0
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As S0)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property LHG55 As N0
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(4) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 4, the 4-digit N0 field at positions 69–72; shares the object with LHG55.
        ''' </summary>
        Public Property FXID4 As N0
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(4) = value
            End Set
        End Property

    End Class
#End Region

#Region "Element 6MEM"
    ''' <summary>
    ''' Record of element code "6MEM", 240 characters, with six fields after a 30-character header
    ''' area.
    ''' </summary>
    Public Class ld_6MEM
        Inherits LigneDownload

        ''' <summary>
        ''' Same blank-record build as the other 240-character types: spaces for the header parts,
        ''' "?" from position 31 to 240, and group code and length set last.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "6MEM"
            m_Len = 240
            If AutoFill Then
                Dim data As String = Space(10)
                Entete.SetData(data)
                data = data.PadRight(30)
                SousEntete.SetData(data)
                data = data.PadRight(m_Len, "?"c)
                SetData(data)
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If

        End Sub

        ''' <summary>
        ''' Pads a short line with "?" to 240 after the message; a longer line is kept as is.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "6MEM"
            m_Len = 240
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6MEM (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Fields are contiguous from 31 to 165: a 3-digit and a 2-digit N0, then Svar widths 35,
        ''' 35, 35 and 25. Characters 166 to 240 are not read. The order of these calls defines
        ''' indices 0 to 5.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New N0(Mid(data, 31, 3), 3))
            m_lstChamp.Add(New N0(Mid(data, 34, 2), 2))
            ' The three 35-character fields occupy 36–70, 71–105 and 106–140. Each start is the
            ' previous start plus 35.
            m_lstChamp.Add(New Svar(Mid(data, 36, 35), 35))
            m_lstChamp.Add(New Svar(Mid(data, 71, 35), 35))
            m_lstChamp.Add(New Svar(Mid(data, 106, 35), 35))
            ' The 25-character field at 141–165 is slot 5, exposed as MEM06 and POLNO.
            m_lstChamp.Add(New Svar(Mid(data, 141, 25), 25))
        End Sub

        Public Property MEM01 As N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(0) = value
            End Set
        End Property

        ''' <summary>
        ''' MAXLN is the 3-digit N0 field at positions 31–33.
        ''' </summary>
        Public Property MAXLN As N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property MEM02 As N0
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(1) = value
            End Set
        End Property

        ''' <summary>
        ''' MAXCH is the 2-digit field at 34–35, slot 1.
        ''' </summary>
        Public Property MAXCH As N0
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property MEM03 As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property SRINF As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property MEM04 As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property SUBJ As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property MEM05 As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property INRPY As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property MEM06 As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property

        ''' <summary>
        ''' ld_9LHG also has a POLNO, but at index 2. Indices belong to each class, so the same name
        ''' does not mean the same slot.
        ''' </summary>
        Public Property POLNO As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property


    End Class
#End Region

#Region "Element 1MHG"
    ''' <summary>
    ''' Record of element code "1MHG", 161 characters, with only a 10-character header and no
    ''' sub-header. The fields therefore begin at position 11.
    ''' </summary>
    Public Class ld_1MHG
        Inherits LigneDownload

        ''' <summary>
        ''' AutoFill parses 10 spaces as the header and then pads straight to 161 with "?".
        ''' SousEntete is never filled here, unlike the 240-character records.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "1MHG"
            m_Len = 161
            If AutoFill Then
                Dim data As String = Space(10)
                Entete.SetData(data)
                data = data.PadRight(m_Len, "?"c)

                SetData(data)
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If

        End Sub

        ''' <summary>
        ''' A line shorter than 161 is padded with "?" after the message; a longer one is passed on
        ''' whole.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "1MHG"
            m_Len = 161
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 1MHG (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            ' Only Entete parses the line, because this record has no sub-header positions.
            Entete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Returns just the header's value, since this record never fills SousEntete.
        ''' </summary>
        Public Overrides Function GetEnteteSousEntete() As String
            Return Entete.CSIOValue()
        End Function

        ''' <summary>
        ''' Sixteen contiguous fields from 11 to 161. The last one, 20 characters at 142, ends at
        ''' 142 + 20 − 1 = 161, the exact record length, so the whole line is consumed.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            ' The first two 18-character fields cover 11–28 and 29–46; they are exposed as MSADD
            ' and MSADD_1.
            m_lstChamp.Add(New Svar(Mid(data, 11, 18), 18))
            m_lstChamp.Add(New Svar(Mid(data, 29, 18), 18))
            m_lstChamp.Add(New Svar(Mid(data, 47, 10), 10))
            m_lstChamp.Add(New Svar(Mid(data, 57, 12), 12))
            m_lstChamp.Add(New Svar(Mid(data, 69, 6), 6))
            m_lstChamp.Add(New N0(Mid(data, 75, 4), 4))
            m_lstChamp.Add(New N0(Mid(data, 79, 6), 6))
            m_lstChamp.Add(New Svar(Mid(data, 85, 13), 13))
            ' A 1-digit N0 at position 98, between the 13-character field at 85–97 and the
            ' 10-character field at 99–108.
            m_lstChamp.Add(New N0(Mid(data, 98, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 99, 10), 10))
            m_lstChamp.Add(New N0(Mid(data, 109, 2), 2))
            ' Another 1-digit field at 111, following the 2-digit field at 109–110.
            m_lstChamp.Add(New N0(Mid(data, 111, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 112, 4), 4))
            m_lstChamp.Add(New Svar(Mid(data, 116, 6), 6))
            m_lstChamp.Add(New Svar(Mid(data, 122, 20), 20))
            m_lstChamp.Add(New Svar(Mid(data, 142, 20), 20))
        End Sub

        Public Property MHG01 As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property

        ''' <summary>
        ''' MSADD is slot 0 and MSADD_1 is slot 1, two distinct 18-character fields.
        ''' </summary>
        Public Property MSADD As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property MHG02 As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property MSADD_1 As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property MHG03 As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property CNTNO As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property MHG04 As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 3, the 12-character Svar at positions 57–68.
        ''' </summary>
        Public Property PSSWD As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property MHG05 As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property SYSCD As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property MHG06 As N0
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(5) = value
            End Set
        End Property

        Public Property MSRLV As N0
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(5) = value
            End Set
        End Property

        Public Property MHG07 As N0
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(6) = value
            End Set
        End Property

        ''' <summary>
        ''' MSQNO is the 6-digit N0 at positions 79–84.
        ''' </summary>
        Public Property MSQNO As N0
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(6) = value
            End Set
        End Property

        Public Property MHG08 As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 7, a 13-character Svar at 85–97, held as text rather than as a date type.
        ''' </summary>
        Public Property MTDTM As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property

        Public Property MHG09 As N0
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(8) = value
            End Set
        End Property

        Public Property CNTUN As N0
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(8) = value
            End Set
        End Property

        Public Property MHG10 As Svar
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property

        Public Property SPCHD As Svar
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property

        Public Property MHG11 As N0
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(10) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 10, the 2-digit field at 109–110.
        ''' </summary>
        Public Property MTRVL As N0
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(10) = value
            End Set
        End Property

        Public Property MHG12 As N0
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(11) = value
            End Set
        End Property

        Public Property TRXSF As N0
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(11) = value
            End Set
        End Property

        Public Property MHG13 As Svar
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(12) = value
            End Set
        End Property

        Public Property MSGRC As Svar
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(12) = value
            End Set
        End Property

        Public Property MHG14 As Svar
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(13) = value
            End Set
        End Property

        Public Property ERRCD As Svar
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(13) = value
            End Set
        End Property

        Public Property MHG15 As Svar
            Get
                Return m_lstChamp(14)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 14 and slot 15 (NRSVD) are the two final 20-character fields, at 122–141 and
        ''' 142–161.
        ''' </summary>
        Public Property NRFNO As Svar
            Get
                Return m_lstChamp(14)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property

        Public Property MHG16 As Svar
            Get
                Return m_lstChamp(15)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(15) = value
            End Set
        End Property

        Public Property NRSVD As Svar
            Get
                Return m_lstChamp(15)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(15) = value
            End Set
        End Property

    End Class
#End Region

#Region "Element 5MOH"
    Partial Public Class ld_5MOH
        Inherits LigneDownload

        ''' <summary>
        ''' Record of element code "5MOH", 240 characters; the blank build fills positions 31 to 240
        ''' with "?".
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "5MOH"
            m_Len = 240
            If AutoFill Then
                Dim data As String = Space(10)
                Entete.SetData(data)
                data = data.PadRight(30)
                SousEntete.SetData(data)
                data = data.PadRight(m_Len, "?"c)
                SetData(data)
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If

        End Sub

        ''' <summary>
        ''' Same length check as the other types: the message, then "?" padding only when the line
        ''' is short.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "5MOH"
            m_Len = 240
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 5MOH (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Appends 36 fields contiguously from 31 to 221, so indices run 0 to 35 in this order.
        ''' Characters 222 to 240 are not read. Each start equals the previous start plus its width,
        ''' for example 127 + 25 = 152 for the one-character field after the 25-character one.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New Svar(Mid(data, 31, 4), 4))
            m_lstChamp.Add(New Svar(Mid(data, 35, 20), 20))
            m_lstChamp.Add(New Svar(Mid(data, 55, 20), 20))
            m_lstChamp.Add(New Svar(Mid(data, 75, 25), 25))
            ' DT8 takes only the 8-character text at 100–107, with no width argument, unlike Svar,
            ' N0 and N2.
            m_lstChamp.Add(New DT8(Mid(data, 100, 8)))
            m_lstChamp.Add(New YN(Mid(data, 108, 1)))
            m_lstChamp.Add(New N0(Mid(data, 109, 7), 7))
            m_lstChamp.Add(New YN(Mid(data, 116, 1)))
            m_lstChamp.Add(New YN(Mid(data, 117, 1)))
            ' The two N2 fields take 4 characters each, at 118–121 and 122–125.
            m_lstChamp.Add(New N2(Mid(data, 118, 4), 4))
            m_lstChamp.Add(New N2(Mid(data, 122, 4), 4))
            m_lstChamp.Add(New Svar(Mid(data, 126, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 127, 25), 25))
            m_lstChamp.Add(New Svar(Mid(data, 152, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 153, 1), 1))
            ' The N2 field here is 5 characters wide, at 154–158, followed by a 5-character Svar
            ' at 159–163.
            m_lstChamp.Add(New N2(Mid(data, 154, 5), 5))
            m_lstChamp.Add(New Svar(Mid(data, 159, 5), 5))
            m_lstChamp.Add(New N0(Mid(data, 164, 7), 7))
            m_lstChamp.Add(New YN(Mid(data, 171, 1)))
            m_lstChamp.Add(New Svar(Mid(data, 172, 1), 1))
            m_lstChamp.Add(New YN(Mid(data, 173, 1)))
            m_lstChamp.Add(New YN(Mid(data, 174, 1)))
            m_lstChamp.Add(New N0(Mid(data, 175, 3), 3))
            m_lstChamp.Add(New YN(Mid(data, 178, 1)))
            m_lstChamp.Add(New Svar(Mid(data, 179, 1), 1))
            m_lstChamp.Add(New N0(Mid(data, 180, 4), 4))
            m_lstChamp.Add(New Svar(Mid(data, 184, 1), 1))
            m_lstChamp.Add(New N2(Mid(data, 185, 5), 5))
            m_lstChamp.Add(New N0(Mid(data, 190, 7), 7))
            m_lstChamp.Add(New N2(Mid(data, 197, 5), 5))
            m_lstChamp.Add(New N0(Mid(data, 202, 7), 7))
            m_lstChamp.Add(New N0(Mid(data, 209, 7), 7))
            ' The 3-digit N0 at 216–218 is followed by three one-character fields ending at 221.
            m_lstChamp.Add(New N0(Mid(data, 216, 3), 3))
            m_lstChamp.Add(New Svar(Mid(data, 219, 1), 1))
            m_lstChamp.Add(New YN(Mid(data, 220, 1)))
            m_lstChamp.Add(New YN(Mid(data, 221, 1)))
        End Sub

        ''' <summary>
        ''' Slot 0, the 4-character Svar at positions 31–34.
        ''' </summary>
        Public Property MOH01 As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property

    End Class
#End Region

End Class
