Partial Public Class cDownload
    Implements IDisposable

#Region "Line types"

    Partial Public Class ld_9ACH
        Inherits LigneDownload

        ''' <summary>
        ''' Every field of this line has two properties, the numbered ACHnn code and the descriptive
        ''' code, and both read and write the same element of m_lstChamp. A value set through one is
        ''' returned by the other, so each pair must keep the same index.
        ''' </summary>
        Public Property ZZZZZ_3 As Svar
            Get
                ' CType throws InvalidCastException if the slot holds another field type, so the
                ' index here must point at the Svar parsed into position 7.
                Return CType(m_lstChamp(7), Svar)
            End Get
            Set(value As Svar)
                ' Assigning replaces the object in slot 7 rather than changing it, so a Svar
                ' fetched earlier through ZZZZZ_3 or ACH58-style names no longer matches what the
                ' line holds.
                m_lstChamp(7) = value
            End Set
        End Property

        ''' <summary>
        ''' ACHnn maps to slot nn - 51 across this class: ACH59 is slot 8, ACH64 is 13, ACH78 is 27.
        ''' Slots 7 to 12 alternate Svar and S0, and this S0 at 8 follows the Svar at 7.
        ''' </summary>
        Public Property ACH59 As S0
            Get
                Return CType(m_lstChamp(8), S0)
            End Get
            Set(value As S0)
                ' The write lands in the one element that NLSAM_3 also reads, so a value set here
                ' is what NLSAM_3 returns next.
                m_lstChamp(8) = value
            End Set
        End Property

        ''' <summary>
        ''' ZZZZZ_n sits at slot 2n + 1 and NLSAM_n at 2n + 2. For example, n = 3 gives 7 and 8, n =
        ''' 4 gives 9 and 10, and n = 5 gives 11 and 12.
        ''' </summary>
        Public Property NLSAM_3 As S0
            Get
                ' The cast succeeds only while slot 8 holds an S0. If a Svar were stored there
                ' directly through m_lstChamp, this getter and ACH59 would both throw.
                Return CType(m_lstChamp(8), S0)
            End Get
            Set(value As S0)
                m_lstChamp(8) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 9 is the second Svar of the alternating run, matching 60 - 51 = 9.
        ''' </summary>
        Public Property ACH60 As Svar
            Get
                Return CType(m_lstChamp(9), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property

        ''' <summary>
        ''' By the 2n + 1 rule, ZZZZZ_4 is slot 9, the same element ACH60 reads.
        ''' </summary>
        Public Property ZZZZZ_4 As Svar
            Get
                Return CType(m_lstChamp(9), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 10 is an S0, and 61 - 51 = 10.
        ''' </summary>
        Public Property ACH61 As S0
            Get
                Return CType(m_lstChamp(10), S0)
            End Get
            Set(value As S0)
                m_lstChamp(10) = value
            End Set
        End Property

        ''' <summary>
        ''' NLSAM_4 is slot 2 × 4 + 2 = 10, shared with ACH61.
        ''' </summary>
        Public Property NLSAM_4 As S0
            Get
                Return CType(m_lstChamp(10), S0)
            End Get
            Set(value As S0)
                m_lstChamp(10) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 11 is the last Svar of the alternating run from 7 to 12.
        ''' </summary>
        Public Property ACH62 As Svar
            Get
                Return CType(m_lstChamp(11), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(11) = value
            End Set
        End Property

        ''' <summary>
        ''' ZZZZZ_5 is slot 2 × 5 + 1 = 11.
        ''' </summary>
        Public Property ZZZZZ_5 As Svar
            Get
                Return CType(m_lstChamp(11), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(11) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 12 is the last S0 of the run. The next slot changes type to YN.
        ''' </summary>
        Public Property ACH63 As S0
            Get
                Return CType(m_lstChamp(12), S0)
            End Get
            Set(value As S0)
                m_lstChamp(12) = value
            End Set
        End Property

        ''' <summary>
        ''' NLSAM_5 is slot 2 × 5 + 2 = 12, shared with ACH63.
        ''' </summary>
        Public Property NLSAM_5 As S0
            Get
                Return CType(m_lstChamp(12), S0)
            End Get
            Set(value As S0)
                m_lstChamp(12) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 13 is the first YN flag here. The getter throws if the element there is an S0 or a
        ''' Svar.
        ''' </summary>
        Public Property ACH64 As YN
            Get
                Return CType(m_lstChamp(13), YN)
            End Get
            Set(value As YN)
                m_lstChamp(13) = value
            End Set
        End Property

        ''' <summary>
        ''' CLSET and ACH64 share slot 13. Setting a new YN through either replaces what both
        ''' return.
        ''' </summary>
        Public Property CLSET As YN
            Get
                Return CType(m_lstChamp(13), YN)
            End Get
            Set(value As YN)
                m_lstChamp(13) = value
            End Set
        End Property

        ''' <summary>
        ''' The Svar slots at 14 and 16 sit between the YN flags at 13 and 15. Each property type
        ''' must follow the type parsed into its slot.
        ''' </summary>
        Public Property ACH65 As Svar
            Get
                ' Slot 14 is a Svar between the two flags, 65 - 51 = 14.
                Return CType(m_lstChamp(14), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property

        ''' <summary>
        ''' LCPCD is the descriptive name for slot 14, the same element as ACH65.
        ''' </summary>
        Public Property LCPCD As Svar
            Get
                Return CType(m_lstChamp(14), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 15 is the second YN flag.
        ''' </summary>
        Public Property ACH66 As YN
            Get
                Return CType(m_lstChamp(15), YN)
            End Get
            Set(value As YN)
                m_lstChamp(15) = value
            End Set
        End Property

        ''' <summary>
        ''' CFIND shares slot 15 with ACH66. Both are typed YN to match the flag parsed there.
        ''' </summary>
        Public Property CFIND As YN
            Get
                Return CType(m_lstChamp(15), YN)
            End Get
            Set(value As YN)
                m_lstChamp(15) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 16 closes the alternating Svar/YN run from 13 to 16. From 17 to 27 the slots hold
        ''' Svar values, apart from the S0 at 19.
        ''' </summary>
        Public Property ACH67 As Svar
            Get
                Return CType(m_lstChamp(16), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(16) = value
            End Set
        End Property

        ''' <summary>
        ''' CCLCD reads slot 16, the same element as ACH67.
        ''' </summary>
        Public Property CCLCD As Svar
            Get
                Return CType(m_lstChamp(16), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(16) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 17 is a Svar, 68 - 51 = 17.
        ''' </summary>
        Public Property ACH68 As Svar
            Get
                Return CType(m_lstChamp(17), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(17) = value
            End Set
        End Property

        ''' <summary>
        ''' TPCCD and ACH68 both read and replace slot 17.
        ''' </summary>
        Public Property TPCCD As Svar
            Get
                Return CType(m_lstChamp(17), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(17) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 18 is a Svar, read by both ACH69 and POLNO.
        ''' </summary>
        Public Property ACH69 As Svar
            Get
                Return CType(m_lstChamp(18), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(18) = value
            End Set
        End Property

        ''' <summary>
        ''' POLNO reads slot 18. Replacing it through this setter is seen through ACH69.
        ''' </summary>
        Public Property POLNO As Svar
            Get
                Return CType(m_lstChamp(18), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(18) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 19 is the only S0 between slots 13 and 27, so these two properties are typed S0
        ''' while their neighbours are Svar.
        ''' </summary>
        Public Property ACH70 As S0
            Get
                Return CType(m_lstChamp(19), S0)
            End Get
            Set(value As S0)
                m_lstChamp(19) = value
            End Set
        End Property

        ''' <summary>
        ''' LSINC shares slot 19 with ACH70. A Svar stored there would make both getters throw.
        ''' </summary>
        Public Property LSINC As S0
            Get
                Return CType(m_lstChamp(19), S0)
            End Get
            Set(value As S0)
                m_lstChamp(19) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 20 is a Svar, 71 - 51 = 20.
        ''' </summary>
        Public Property ACH71 As Svar
            Get
                Return CType(m_lstChamp(20), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(20) = value
            End Set
        End Property

        ''' <summary>
        ''' FILNO_1 reads slot 20, the same element as ACH71.
        ''' </summary>
        Public Property FILNO_1 As Svar
            Get
                Return CType(m_lstChamp(20), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(20) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 21 is also NLSCD, the first of the seven NLSCD slots.
        ''' </summary>
        Public Property ACH72 As Svar
            Get
                Return CType(m_lstChamp(21), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(21) = value
            End Set
        End Property

        ''' <summary>
        ''' NLSCD through NLSCD_6 occupy the seven slots 21 to 27. The suffix equals the offset from
        ''' 21, e.g. NLSCD_3 is slot 24.
        ''' </summary>
        Public Property NLSCD As Svar
            Get
                Return CType(m_lstChamp(21), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(21) = value
            End Set
        End Property

        ''' <summary>
        ''' ACH73 and NLSCD_1 share slot 22. The ACH number minus 72 gives the NLSCD suffix here.
        ''' </summary>
        Public Property ACH73 As Svar
            Get
                Return CType(m_lstChamp(22), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(22) = value
            End Set
        End Property

        ''' <summary>
        ''' NLSCD_1 is slot 21 + 1 = 22.
        ''' </summary>
        Public Property NLSCD_1 As Svar
            Get
                Return CType(m_lstChamp(22), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(22) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 23 is read both as ACH74 and as NLSCD_2.
        ''' </summary>
        Public Property ACH74 As Svar
            Get
                Return CType(m_lstChamp(23), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(23) = value
            End Set
        End Property

        ''' <summary>
        ''' NLSCD_2 is slot 21 + 2 = 23.
        ''' </summary>
        Public Property NLSCD_2 As Svar
            Get
                Return CType(m_lstChamp(23), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(23) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 24 is ACH75 and NLSCD_3, and 75 - 72 = 3.
        ''' </summary>
        Public Property ACH75 As Svar
            Get
                Return CType(m_lstChamp(24), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(24) = value
            End Set
        End Property

        Public Property NLSCD_3 As Svar
            Get
                Return CType(m_lstChamp(24), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(24) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 25 is read both as ACH76 and as NLSCD_4.
        ''' </summary>
        Public Property ACH76 As Svar
            Get
                Return CType(m_lstChamp(25), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(25) = value
            End Set
        End Property

        ''' <summary>
        ''' NLSCD_4 is slot 21 + 4 = 25.
        ''' </summary>
        Public Property NLSCD_4 As Svar
            Get
                Return CType(m_lstChamp(25), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(25) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 26 is ACH77 and NLSCD_5.
        ''' </summary>
        Public Property ACH77 As Svar
            Get
                Return CType(m_lstChamp(26), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(26) = value
            End Set
        End Property

        Public Property NLSCD_5 As Svar
            Get
                Return CType(m_lstChamp(26), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(26) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 27 is ACH78, the last ACH-numbered property here.
        ''' </summary>
        Public Property ACH78 As Svar
            Get
                Return CType(m_lstChamp(27), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(27) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 27 is the highest index any property of this class reads, so a line with fewer than
        ''' 28 parsed fields fails on NLSCD_6 and ACH78.
        ''' </summary>
        Public Property NLSCD_6 As Svar
            Get
                Return CType(m_lstChamp(27), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(27) = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Record of type "5AMI", 240 characters long. Columns 1 to 30 belong to the header and
    ''' sub-header, and the fields start at column 31.
    ''' </summary>
    Public Class ld_5AMI
        Inherits LigneDownload

        ''' <summary>
        ''' With AutoFill the line is built from blank text: 10 spaces for the header, 30 spaces for
        ''' the sub-header, then 240 characters for the fields. Without AutoFill nothing is parsed
        ''' here, so no field exists until SetData runs.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            ' Both fields are set before the AutoFill branch, because that branch pads to m_Len
            ' and then copies ElementType and ElementLen into the header.
            m_TypeElement = "5AMI"
            ' This value is also the padding target. The field columns are hardcoded in SetData,
            ' so changing it moves where padding stops but not where fields are read.
            m_Len = 240
            If AutoFill Then
                ' e starts as exactly 10 spaces, the size of the header blank, and the header is
                ' filled before it grows.
                Dim e As String = "          "
                Me.Entete.SetData(e)
                ' e grows from 10 to 30 spaces. PadRight keeps the existing characters and only
                ' appends.
                e = e.PadRight(30, " "c)
                ' The sub-header receives the 30-space string: the 10 header spaces plus 20 more.
                Me.SousEntete.SetData(e)
                ' 30 spaces plus 210 '?' gives 240 characters, so every field SetData reads gets
                ' '?' text rather than an empty string.
                e = e.PadRight(m_Len, "?"c)
                ' SetData reads columns 31 to 81 of this string, which are all '?'. The N0 gets
                ' "??", the Svars get "???", a run of 10 '?' and a run of 20 '?', and each DT8
                ' gets eight '?'.
                SetData(e)
                ' Assigned after Entete.SetData, so the header ends up holding this line's type
                ' code and length rather than values taken from the blank text.
                Me.Entete.GroupDesignator = ElementType
                Me.Entete.GroupLength = ElementLen
            End If
        End Sub

        ''' <summary>
        ''' A length other than 240 is reported with a message box, but parsing still goes on with
        ''' the data as given.
        ''' </summary>
        Public Sub New(data As String)
            m_TypeElement = "5AMI"
            m_Len = 240
            ' Len gives the character count. For example, a 238-character line shows the message
            ' and gets two '?' appended, reaching 240.
            If Len(data) <> m_Len Then
                ' MsgBox waits for the user to dismiss it, so reading many wrong-length lines
                ' stops once for each of them.
                MsgBox("Erreur dans new 5AMI (data<>len)")
                ' Short data is padded with '?' up to 240, so Mid never runs past the end. Longer
                ' data is kept as it is, and characters after the last field are simply not read.
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?"c)
                End If
            End If
            ' The header, sub-header and fields all get the full record, and each reads its own
            ' columns.
            Me.Entete.SetData(data)
            ' The sub-header is filled after the header and before the fields, from the same
            ' padded string.
            Me.SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Fields are appended, so the order of these Add calls fixes the index every property
        ''' below reads. Mid is 1-based: Mid(data, 31, 2) takes columns 31 and 32. Each start is the
        ''' previous start plus its width, e.g. 31 + 2 = 33 and 33 + 3 = 36. The last date ends at
        ''' column 81, leaving 82 to 240 unread. A second call appends a second set after the first,
        ''' and the properties keep returning the first set.
        ''' </summary>
        Public Sub SetData(data As String)
            ' Index 0, the 2-column N0 at 31 and 32, read through AMI01 and ITER.
            m_lstChamp.Add(New N0(Mid(data, 31, 2), 2))
            ' Index 1, the 3-column Svar at 33 to 35, read through AMI02 and MEMCD.
            m_lstChamp.Add(New Svar(Mid(data, 33, 3), 3))
            ' Index 2, the 10-column Svar at 36 to 45, read through AMI03 and ASSNO.
            m_lstChamp.Add(New Svar(Mid(data, 36, 10), 10))
            ' Index 3, the 20-column Svar at 46 to 65, read through AMI04 and MEMNO.
            m_lstChamp.Add(New Svar(Mid(data, 46, 20), 20))
            ' Index 4 is a DT8 at columns 66 to 73. DT8 gets only the text, with no width
            ' argument; its width appears only in the Mid call.
            m_lstChamp.Add(New DT8(Mid(data, 66, 8)))
            ' Index 5 is the DT8 at 74 to 81, the last field this record reads.
            m_lstChamp.Add(New DT8(Mid(data, 74, 8)))
        End Sub

        ''' <summary>
        ''' AMI01 and ITER are two names for index 0. The same pairing of numbered and descriptive
        ''' code holds for every property below.
        ''' </summary>
        Public Property AMI01 As N0
            Get
                ' AMInn maps to slot nn - 1 in this class: AMI01 is slot 0 and AMI06 is slot 5.
                Return CType(m_lstChamp(0), N0)
            End Get
            Set(value As N0)
                ' The setter writes an index that must already exist. Before SetData has added
                ' fields there is no slot 0, so the setter cannot create the field.
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property ITER As N0
            Get
                Return CType(m_lstChamp(0), N0)
            End Get
            Set(value As N0)
                m_lstChamp(0) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 1 holds the 3-character Svar from columns 33 to 35.
        ''' </summary>
        Public Property AMI02 As Svar
            Get
                Return CType(m_lstChamp(1), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        ''' <summary>
        ''' MEMCD and AMI02 share slot 1.
        ''' </summary>
        Public Property MEMCD As Svar
            Get
                Return CType(m_lstChamp(1), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 2 holds the 10-character Svar from columns 36 to 45.
        ''' </summary>
        Public Property AMI03 As Svar
            Get
                Return CType(m_lstChamp(2), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property

        ''' <summary>
        ''' ASSNO reads slot 2, the same element as AMI03.
        ''' </summary>
        Public Property ASSNO As Svar
            Get
                Return CType(m_lstChamp(2), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 3 holds the widest field here, 20 characters from columns 46 to 65.
        ''' </summary>
        Public Property AMI04 As Svar
            Get
                Return CType(m_lstChamp(3), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property

        ''' <summary>
        ''' MEMNO shares slot 3 with AMI04.
        ''' </summary>
        Public Property MEMNO As Svar
            Get
                Return CType(m_lstChamp(3), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property

        ''' <summary>
        ''' Slots 4 and 5 are the two DT8 dates. Both getters throw if the element there is not a
        ''' DT8.
        ''' </summary>
        Public Property AMI05 As DT8
            Get
                Return CType(m_lstChamp(4), DT8)
            End Get
            Set(value As DT8)
                m_lstChamp(4) = value
            End Set
        End Property

        ''' <summary>
        ''' EFFDT reads the DT8 from columns 66 to 73, the same element as AMI05.
        ''' </summary>
        Public Property EFFDT As DT8
            Get
                Return CType(m_lstChamp(4), DT8)
            End Get
            Set(value As DT8)
                m_lstChamp(4) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 5 holds the DT8 from columns 74 to 81.
        ''' </summary>
        Public Property AMI06 As DT8
            Get
                Return CType(m_lstChamp(5), DT8)
            End Get
            Set(value As DT8)
                m_lstChamp(5) = value
            End Set
        End Property

        ''' <summary>
        ''' EXPDT shares slot 5 with AMI06 and is the highest index this class reads.
        ''' </summary>
        Public Property EXPDT As DT8
            Get
                Return CType(m_lstChamp(5), DT8)
            End Get
            Set(value As DT8)
                m_lstChamp(5) = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Record of type "5AOI", 240 characters long, with fields from column 31 on.
    ''' </summary>
    Public Class ld_5AOI
        Inherits LigneDownload

        ''' <summary>
        ''' Built the same way as a blank ld_5AMI: columns 31 to 240 become '?'.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            ' Set first, for the same reason as in ld_5AMI: the AutoFill branch depends on m_Len
            ' and ElementType.
            m_TypeElement = "5AOI"
            m_Len = 240
            If AutoFill Then
                Dim e As String = "          "
                Me.Entete.SetData(e)
                e = e.PadRight(30, " "c)
                Me.SousEntete.SetData(e)
                e = e.PadRight(m_Len, "?"c)
                ' SetData reads columns 31 to 153 of the padded string, so every field, including
                ' the 60-column NM, is built from '?' text.
                SetData(e)
                Me.Entete.GroupDesignator = ElementType
                Me.Entete.GroupLength = ElementLen
            End If
        End Sub

        ''' <summary>
        ''' A wrong length shows a message box and parsing continues. Only shorter data is padded.
        ''' </summary>
        Public Sub New(data As String)
            ' The type code set here is the one the message below names, and AutoFill would copy
            ' it into the header.
            m_TypeElement = "5AOI"
            m_Len = 240
            If Len(data) <> m_Len Then
                ' MsgBox waits for the user. Data longer than 240 still shows it, and the extra
                ' characters are not padded or cut.
                MsgBox("Erreur dans new 5AOI (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?"c)
                End If
            End If
            ' Header, sub-header and fields are filled in this order from the same string.
            Me.Entete.SetData(data)
            Me.SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' The order of the Add calls fixes the property indexes. The fields cover columns 31 to
        ''' 153 (152 + 2 = 154). Columns 99 to 106 and 107 to 114 share one layout: a one-character
        ''' code, a second one-character code, then a DT6 date. Those two groups are read into
        ''' FQCD/RICD/RIDT and FQCD_1/RICD_1/RIDT_1, and a third one-character code follows at
        ''' column 115.
        ''' </summary>
        Public Sub SetData(data As String)
            ' Index 0 is a 3-column N0 at 31 to 33. Here AOInn maps to slot nn - 1, so AOI01 is 0
            ' and AOI19 is 18.
            m_lstChamp.Add(New N0(Mid(data, 31, 3), 3))
            ' Index 1 is a 2-column Svar at 34 and 35, read through AOI02 and INTCD.
            m_lstChamp.Add(New Svar(Mid(data, 34, 2), 2))
            ' Index 2 is a 2-column N0 at 36 and 37, read through AOI03 and INTRK.
            m_lstChamp.Add(New N0(Mid(data, 36, 2), 2))
            ' Index 3 is a single-column YN at 38. Like DT6 and NM, YN gets no width argument.
            m_lstChamp.Add(New YN(Mid(data, 38, 1)))
            ' NM takes 60 columns, 39 to 98, and gets no width argument, unlike Svar and N0.
            m_lstChamp.Add(New NM(Mid(data, 39, 60)))
            ' Index 5 is the first code of the 99 to 106 group, read through FQCD.
            m_lstChamp.Add(New Svar(Mid(data, 99, 1), 1))
            ' Index 6 is the second one-character code, read through RICD.
            m_lstChamp.Add(New Svar(Mid(data, 100, 1), 1))
            ' Index 7 is a DT6 at 101 to 106, read through RIDT.
            m_lstChamp.Add(New DT6(Mid(data, 101, 6)))
            ' Index 8 starts the repeated group at 107, read through FQCD_1.
            m_lstChamp.Add(New Svar(Mid(data, 107, 1), 1))
            ' Index 9, read through RICD_1.
            m_lstChamp.Add(New Svar(Mid(data, 108, 1), 1))
            ' Index 10 is the DT6 at 109 to 114, read through RIDT_1.
            m_lstChamp.Add(New DT6(Mid(data, 109, 6)))
            ' Index 11 is the lone code at 115, read through FQCD_2. It is followed at 116 by a YN
            ' rather than another code and date.
            m_lstChamp.Add(New Svar(Mid(data, 115, 1), 1))
            ' Index 12, the YN at column 116, read through AOI13 and IBIND.
            m_lstChamp.Add(New YN(Mid(data, 116, 1)))
            ' Index 13 is a 14-column Svar at 117 to 130, read through IHACT.
            m_lstChamp.Add(New Svar(Mid(data, 117, 14), 14))
            ' Index 14 is a DT6 at 131 to 136, read through ENDDT.
            m_lstChamp.Add(New DT6(Mid(data, 131, 6)))
            ' 7-character N0 over columns 137 to 143.
            m_lstChamp.Add(New N0(Mid(data, 137, 7), 7))
            ' Index 16 is a 3-column Svar at 144 to 146, read through INSNO.
            m_lstChamp.Add(New Svar(Mid(data, 144, 3), 3))
            ' Index 17 is a 5-column Svar at 147 to 151, read through RTNNO.
            m_lstChamp.Add(New Svar(Mid(data, 147, 5), 5))
            ' Index 18 is a 2-column Svar at 152 and 153, the last field, read through TYPOF.
            m_lstChamp.Add(New Svar(Mid(data, 152, 2), 2))
        End Sub

        ''' <summary>
        ''' AOI01 and FXID3 both read and replace the 3-character N0 at slot 0.
        ''' </summary>
        Public Property AOI01 As N0
            Get
                Return CType(m_lstChamp(0), N0)
            End Get
            Set(value As N0)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property FXID3 As N0
            Get
                Return CType(m_lstChamp(0), N0)
            End Get
            Set(value As N0)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property AOI02 As Svar
            Get
                Return CType(m_lstChamp(1), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property INTCD As Svar
            Get
                Return CType(m_lstChamp(1), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 2 is an N0 even though it sits between two Svar-or-YN neighbours, so both names are
        ''' typed N0.
        ''' </summary>
        Public Property AOI03 As N0
            Get
                Return CType(m_lstChamp(2), N0)
            End Get
            Set(value As N0)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property INTRK As N0
            Get
                Return CType(m_lstChamp(2), N0)
            End Get
            Set(value As N0)
                m_lstChamp(2) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 3 is the YN from column 38. A replacement must be a YN for these getters to keep
        ''' working.
        ''' </summary>
        Public Property AOI04 As YN
            Get
                Return CType(m_lstChamp(3), YN)
            End Get
            Set(value As YN)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property PYIND As YN
            Get
                Return CType(m_lstChamp(3), YN)
            End Get
            Set(value As YN)
                m_lstChamp(3) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 4 holds the 60-character NM from columns 39 to 98, the widest field of this record.
        ''' </summary>
        Public Property AOI05 As NM
            Get
                Return CType(m_lstChamp(4), NM)
            End Get
            Set(value As NM)
                m_lstChamp(4) = value
            End Set
        End Property

        ''' <summary>
        ''' INAME and AOI05 share slot 4.
        ''' </summary>
        Public Property INAME As NM
            Get
                Return CType(m_lstChamp(4), NM)
            End Get
            Set(value As NM)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property AOI06 As Svar
            Get
                Return CType(m_lstChamp(5), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property

        ''' <summary>
        ''' FQCD, FQCD_1 and FQCD_2 are three separate slots, 5, 8 and 11, each read from a
        ''' different column: 99, 107 and 115.
        ''' </summary>
        Public Property FQCD As Svar
            Get
                Return CType(m_lstChamp(5), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property

        Public Property AOI07 As Svar
            Get
                Return CType(m_lstChamp(6), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property

        Public Property RICD As Svar
            Get
                Return CType(m_lstChamp(6), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property

        ''' <summary>
        ''' Slots 7, 10 and 14 are the DT6 dates. Each getter here casts to DT6.
        ''' </summary>
        Public Property AOI08 As DT6
            Get
                Return CType(m_lstChamp(7), DT6)
            End Get
            Set(value As DT6)
                m_lstChamp(7) = value
            End Set
        End Property

        ''' <summary>
        ''' RIDT reads the date of the first group, columns 101 to 106.
        ''' </summary>
        Public Property RIDT As DT6
            Get
                Return CType(m_lstChamp(7), DT6)
            End Get
            Set(value As DT6)
                m_lstChamp(7) = value
            End Set
        End Property

        Public Property AOI09 As Svar
            Get
                Return CType(m_lstChamp(8), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property

        ''' <summary>
        ''' FQCD_1 is slot 8, three slots after FQCD, because each group holds three fields.
        ''' </summary>
        Public Property FQCD_1 As Svar
            Get
                Return CType(m_lstChamp(8), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property

        Public Property AOI10 As Svar
            Get
                Return CType(m_lstChamp(9), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property

        ''' <summary>
        ''' RICD_1 is slot 9, three slots after RICD.
        ''' </summary>
        Public Property RICD_1 As Svar
            Get
                Return CType(m_lstChamp(9), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property

        Public Property AOI11 As DT6
            Get
                Return CType(m_lstChamp(10), DT6)
            End Get
            Set(value As DT6)
                m_lstChamp(10) = value
            End Set
        End Property

        ''' <summary>
        ''' RIDT_1 is slot 10, the date at columns 109 to 114.
        ''' </summary>
        Public Property RIDT_1 As DT6
            Get
                Return CType(m_lstChamp(10), DT6)
            End Get
            Set(value As DT6)
                m_lstChamp(10) = value
            End Set
        End Property

        Public Property AOI12 As Svar
            Get
                Return CType(m_lstChamp(11), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(11) = value
            End Set
        End Property

        ''' <summary>
        ''' FQCD_2 at slot 11 has no matching RICD or date slot after it. Slot 12 is a YN.
        ''' </summary>
        Public Property FQCD_2 As Svar
            Get
                Return CType(m_lstChamp(11), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(11) = value
            End Set
        End Property

        Public Property AOI13 As YN
            Get
                Return CType(m_lstChamp(12), YN)
            End Get
            Set(value As YN)
                m_lstChamp(12) = value
            End Set
        End Property

        ''' <summary>
        ''' IBIND shares slot 12 with AOI13.
        ''' </summary>
        Public Property IBIND As YN
            Get
                Return CType(m_lstChamp(12), YN)
            End Get
            Set(value As YN)
                m_lstChamp(12) = value
            End Set
        End Property

        Public Property AOI14 As Svar
            Get
                Return CType(m_lstChamp(13), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(13) = value
            End Set
        End Property

        Public Property IHACT As Svar
            Get
                Return CType(m_lstChamp(13), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(13) = value
            End Set
        End Property

        Public Property AOI15 As DT6
            Get
                Return CType(m_lstChamp(14), DT6)
            End Get
            Set(value As DT6)
                m_lstChamp(14) = value
            End Set
        End Property

        ''' <summary>
        ''' ENDDT reads the DT6 at columns 131 to 136, three slots after the RIDT_1 date.
        ''' </summary>
        Public Property ENDDT As DT6
            Get
                Return CType(m_lstChamp(14), DT6)
            End Get
            Set(value As DT6)
                m_lstChamp(14) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 15 is the 7-character N0 read from columns 137 to 143.
        ''' </summary>
        Public Property AOI16 As N0
            Get
                Return CType(m_lstChamp(15), N0)
            End Get
            Set(value As N0)
                m_lstChamp(15) = value
            End Set
        End Property

        ''' <summary>
        ''' MRAMT and AOI16 share slot 15.
        ''' </summary>
        Public Property MRAMT As N0
            Get
                Return CType(m_lstChamp(15), N0)
            End Get
            Set(value As N0)
                m_lstChamp(15) = value
            End Set
        End Property

        Public Property AOI17 As Svar
            Get
                Return CType(m_lstChamp(16), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(16) = value
            End Set
        End Property

        ''' <summary>
        ''' INSNO reads slot 16, the 3 characters at 144 to 146.
        ''' </summary>
        Public Property INSNO As Svar
            Get
                Return CType(m_lstChamp(16), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(16) = value
            End Set
        End Property

        Public Property AOI18 As Svar
            Get
                Return CType(m_lstChamp(17), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(17) = value
            End Set
        End Property

        ''' <summary>
        ''' RTNNO reads slot 17, the 5 characters at 147 to 151.
        ''' </summary>
        Public Property RTNNO As Svar
            Get
                Return CType(m_lstChamp(17), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(17) = value
            End Set
        End Property

        Public Property AOI19 As Svar
            Get
                Return CType(m_lstChamp(18), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(18) = value
            End Set
        End Property

        ''' <summary>
        ''' TYPOF reads slot 18, the highest index used by this class, so a line with fewer than 19
        ''' parsed fields fails here.
        ''' </summary>
        Public Property TYPOF As Svar
            Get
                Return CType(m_lstChamp(18), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(18) = value
            End Set
        End Property
    End Class

    Partial Public Class ld_9AOI
        Inherits LigneDownload

        ''' <summary>
        ''' Record of type "9AOI", 240 characters long. Header handling and '?' padding are the same
        ''' as in the other line types.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            ' As in the other line types, these fields are set before AutoFill uses m_Len and
            ' ElementType.
            m_TypeElement = "9AOI"
            m_Len = 240
            If AutoFill Then
                Dim e As String = "          "
                Me.Entete.SetData(e)
                e = e.PadRight(30, " "c)
                Me.SousEntete.SetData(e)
                e = e.PadRight(m_Len, "?"c)
                ' SetData reads columns 31 to 156 of this string, all '?', including the SvarPOSCD
                ' at 112 to 120.
                SetData(e)
                Me.Entete.GroupDesignator = ElementType
                Me.Entete.GroupLength = ElementLen
            End If
        End Sub

        ''' <summary>
        ''' Same length check and '?' padding as the other constructors, with 9AOI in the message.
        ''' </summary>
        Public Sub New(data As String)
            m_TypeElement = "9AOI"
            m_Len = 240
            If Len(data) <> m_Len Then
                ' MsgBox waits for the user to dismiss it before parsing goes on.
                MsgBox("Erreur dans new 9AOI (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?"c)
                End If
            End If
            ' Header, sub-header and fields all read from the same, possibly padded, string.
            Me.Entete.SetData(data)
            Me.SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Columns 31 to 156 are read (154 + 3 = 157). Index 4 is a SvarPOSCD over the 9 columns
        ''' 112 to 120, while every other field here is a plain Svar.
        ''' </summary>
        Public Sub SetData(data As String)
            ' Index 0 is a 30-column Svar at 31 to 60. Here AOInn maps to slot nn - 51, so AOI51
            ' is 0 and AOI57 is 6.
            m_lstChamp.Add(New Svar(Mid(data, 31, 30), 30))
            ' Index 1 is a 30-column Svar at 61 to 90, read through ADLN2.
            m_lstChamp.Add(New Svar(Mid(data, 61, 30), 30))
            ' Index 2 is a 19-column Svar at 91 to 109, read through CITY.
            m_lstChamp.Add(New Svar(Mid(data, 91, 19), 19))
            ' Index 3 is a 2-column Svar at 110 and 111, read through PROV.
            m_lstChamp.Add(New Svar(Mid(data, 110, 2), 2))
            m_lstChamp.Add(New SvarPOSCD(Mid(data, 112, 9), 9))
            ' Index 5 is a 14-column Svar at 121 to 134, read through PHONE.
            m_lstChamp.Add(New Svar(Mid(data, 121, 14), 14))
            ' Index 6 is a 14-column Svar at 135 to 148, read through PHONE_1.
            m_lstChamp.Add(New Svar(Mid(data, 135, 14), 14))
            ' Index 7 is a 5-column Svar at 149 to 153. None of the properties in this class reads
            ' it.
            m_lstChamp.Add(New Svar(Mid(data, 149, 5), 5))
            ' Index 8 is a 3-column Svar at 154 to 156, the last field read.
            m_lstChamp.Add(New Svar(Mid(data, 154, 3), 3))
        End Sub

        ''' <summary>
        ''' AOI51 and ADLN1 share slot 0, the first 30-character field.
        ''' </summary>
        Public Property AOI51 As Svar
            Get
                Return CType(m_lstChamp(0), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property ADLN1 As Svar
            Get
                Return CType(m_lstChamp(0), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 1 holds the second 30-character field, columns 61 to 90.
        ''' </summary>
        Public Property AOI52 As Svar
            Get
                Return CType(m_lstChamp(1), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property ADLN2 As Svar
            Get
                Return CType(m_lstChamp(1), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property AOI53 As Svar
            Get
                Return CType(m_lstChamp(2), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property

        ''' <summary>
        ''' CITY reads slot 2, the 19 characters at 91 to 109.
        ''' </summary>
        Public Property CITY As Svar
            Get
                Return CType(m_lstChamp(2), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property AOI54 As Svar
            Get
                Return CType(m_lstChamp(3), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property

        ''' <summary>
        ''' PROV reads slot 3, the 2 characters at 110 and 111.
        ''' </summary>
        Public Property PROV As Svar
            Get
                Return CType(m_lstChamp(3), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property

        ''' <summary>
        ''' Typed as SvarPOSCD to match what SetData puts at index 4. The getter's CType throws if
        ''' the slot holds an object of another type.
        ''' </summary>
        Public Property AOI55 As SvarPOSCD
            Get
                Return CType(m_lstChamp(4), SvarPOSCD)
            End Get
            Set(value As SvarPOSCD)
                m_lstChamp(4) = value
            End Set
        End Property

        ''' <summary>
        ''' POSCD and AOI55 share slot 4. A new SvarPOSCD set through one is what the other returns.
        ''' </summary>
        Public Property POSCD As SvarPOSCD
            Get
                Return CType(m_lstChamp(4), SvarPOSCD)
            End Get
            Set(value As SvarPOSCD)
                m_lstChamp(4) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 5 holds the first phone field, columns 121 to 134.
        ''' </summary>
        Public Property AOI56 As Svar
            Get
                Return CType(m_lstChamp(5), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property

        ''' <summary>
        ''' PHONE and PHONE_1 are separate 14-character fields at columns 121 to 134 and 135 to 148,
        ''' not two names for one field.
        ''' </summary>
        Public Property PHONE As Svar
            Get
                Return CType(m_lstChamp(5), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property

        Public Property AOI57 As Svar
            Get
                Return CType(m_lstChamp(6), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property

        ''' <summary>
        ''' Slot 6 is the highest index read by a property of this class. Slots 7 and 8 are reached
        ''' only through m_lstChamp.
        ''' </summary>
        Public Property PHONE_1 As Svar
            Get
                Return CType(m_lstChamp(6), Svar)
            End Get
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
    End Class

#End Region

End Class
