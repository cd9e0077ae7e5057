Partial Public Class cDownload
    Implements IDisposable

#Region "Declaration ligne spécifique"
    Partial Public Class ld_5VELVOVO
        Inherits LigneDownload

        ''' <summary>
        ''' Fields run contiguously from column 31 to 207, each start being the previous start plus
        ''' its width, e.g. 54 + 30 = 84 and 84 + 30 = 114. As in ld_6IVC, the order of the Add
        ''' calls fixes the list index each property reads, and the indices assume m_lstChamp is
        ''' empty on entry; a second call appends another set behind the first.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            ' For Svar, N0 and SvarPOSCD the second argument repeats the Mid length, so keep the
            ' two equal when a width changes. DT6, DT8, DTCY and YN take only the substring, so
            ' their width comes from the Mid length alone: 6, 8, 4 and 1.
            m_lstChamp.Add(New DT6(Mid(data, 31, 6)))
            ' Index 1 starts at 37 because the 6-wide date at index 0 takes columns 31 to 36.
            ' Changing that width moves this start and every later one.
            m_lstChamp.Add(New Svar(Mid(data, 37, 2), 2))
            ' Index 2 is the single column 39, so its Svar width is 1, and the N0 at index 3 then
            ' begins at 40.
            m_lstChamp.Add(New Svar(Mid(data, 39, 1), 1))
            ' Index 3 covers columns 40 and 41. The second DT6 therefore begins at 42, directly
            ' after it.
            m_lstChamp.Add(New N0(Mid(data, 40, 2), 2))
            ' Indices 4, 5 and 6 are exposed as BIRDT_1, OCCCL_1 and YREMP_1. These are slots of
            ' their own, not aliases of BIRDT (index 0), OCCCL (index 1) and YREMP (index 3).
            m_lstChamp.Add(New DT6(Mid(data, 42, 6)))
            ' Index 5 covers columns 48 and 49, right after the 6-wide date that runs from 42 to
            ' 47.
            m_lstChamp.Add(New Svar(Mid(data, 48, 2), 2))
            ' Index 6 is a 2-wide N0 at columns 50 and 51. It is read through VELVOVO07 and
            ' YREMP_1.
            m_lstChamp.Add(New N0(Mid(data, 50, 2), 2))
            ' Index 7 takes columns 52 and 53 and ends just before the first 30-wide text field.
            ' It is read through VELVOVO08 and YRSKN.
            m_lstChamp.Add(New N0(Mid(data, 52, 2), 2))
            ' Indices 8 and 9 are the two 30-character fields, at columns 54 to 83 and 84 to 113.
            ' Together they are the widest span in this record.
            m_lstChamp.Add(New Svar(Mid(data, 54, 30), 30))
            m_lstChamp.Add(New Svar(Mid(data, 84, 30), 30))
            ' Index 10 is 19 wide, so it ends at column 132 and index 11 starts at 133.
            m_lstChamp.Add(New Svar(Mid(data, 114, 19), 19))
            m_lstChamp.Add(New Svar(Mid(data, 133, 2), 2))
            ' Indices 12 and 13 are single-column YN fields at 135 and 136.
            m_lstChamp.Add(New YN(Mid(data, 135, 1)))
            m_lstChamp.Add(New YN(Mid(data, 136, 1)))
            ' Indices 14 and 15 are 11-wide text fields, at columns 137 to 147 and 148 to 158.
            m_lstChamp.Add(New Svar(Mid(data, 137, 11), 11))
            m_lstChamp.Add(New Svar(Mid(data, 148, 11), 11))
            ' Indices 16 and 17 are 3-wide, at columns 159 to 161 and 162 to 164.
            m_lstChamp.Add(New Svar(Mid(data, 159, 3), 3))
            m_lstChamp.Add(New Svar(Mid(data, 162, 3), 3))
            ' Index 18 is the widest N0 of this record: 9 columns, from 165 to 173.
            m_lstChamp.Add(New N0(Mid(data, 165, 9), 9))
            m_lstChamp.Add(New YN(Mid(data, 174, 1)))
            ' Index 20 is the only SvarPOSCD field, covering the 9 columns from 175 to 183. That
            ' is why its property pair is typed SvarPOSCD rather than Svar.
            m_lstChamp.Add(New SvarPOSCD(Mid(data, 175, 9), 9))
            m_lstChamp.Add(New Svar(Mid(data, 184, 3), 3))
            ' Index 22 is an 8-wide date at 187 to 194. It is followed by the 4-wide DTCY at 195
            ' to 198.
            m_lstChamp.Add(New DT8(Mid(data, 187, 8)))
            m_lstChamp.Add(New DTCY(Mid(data, 195, 4)))
            ' Index 24 at column 199 is the last YN. The final DT8 then fills 200 to 207, so the
            ' line must be at least 207 long for every field to get its full width.
            m_lstChamp.Add(New YN(Mid(data, 199, 1)))
            ' No length check is made here. Mid returns a shorter string for a field that runs
            ' past the end of data and an empty one for a field that starts past it. On a
            ' 150-character line, index 15 gets only columns 148 to 150, and every field from
            ' index 16 on gets an empty string.
            m_lstChamp.Add(New DT8(Mid(data, 200, 8)))
        End Sub


        ''' <summary>
        ''' Each list index has two properties, a numbered one and a mnemonic one, both reading and
        ''' writing the same slot. VELVOVO01 and BIRDT both use index 0, and the number is always one
        ''' more than the index. Setting either replaces the object seen through both. DirectCast
        ''' throws InvalidCastException if the slot holds another type, so each property's type must
        ''' match the type added at that index in SetData.
        ''' </summary>
        Public Property VELVOVO01() As DT6
            Get
                ' Index 0 holds the DT6 read from columns 31 to 36.
                Return DirectCast(m_lstChamp(0), DT6)
            End Get
            Set(ByVal value As DT6)
                ' Only the slot is replaced: the list keeps its length, so no other index shifts.
                ' The slot must already exist, which means SetData has to have run first.
                m_lstChamp(0) = value
            End Set
        End Property
        ''' <summary>
        ''' BIRDT and VELVOVO01 are interchangeable. Callers may use either name, and a value set
        ''' through one is read back through the other.
        ''' </summary>
        Public Property BIRDT() As DT6
            Get
                Return DirectCast(m_lstChamp(0), DT6)
            End Get
            Set(ByVal value As DT6)
                ' The setter accepts Nothing. A later get then returns Nothing rather than
                ' failing, because DirectCast passes Nothing through without an exception.
                m_lstChamp(0) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 1, the 2-character Svar from columns 37 and 38.
        ''' </summary>
        Public Property VELVOVO02() As Svar
            Get
                Return DirectCast(m_lstChamp(1), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        ''' <summary>
        ''' OCCCL reads index 1 only. The 2-character Svar at columns 48 and 49 is reached through
        ''' OCCCL_1 instead.
        ''' </summary>
        Public Property OCCCL() As Svar
            Get
                Return DirectCast(m_lstChamp(1), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 2, the single column 39.
        ''' </summary>
        Public Property VELVOVO03() As Svar
            Get
                Return DirectCast(m_lstChamp(2), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
        ''' <summary>
        ''' MARST shares index 2 with VELVOVO03.
        ''' </summary>
        Public Property MARST() As Svar
            Get
                Return DirectCast(m_lstChamp(2), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 3, the 2-wide N0 from columns 40 and 41.
        ''' </summary>
        Public Property VELVOVO04() As N0
            Get
                Return DirectCast(m_lstChamp(3), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(3) = value
            End Set
        End Property
        ''' <summary>
        ''' YREMP reads columns 40 and 41. The 2-wide N0 at 50 and 51 is reached through YREMP_1.
        ''' </summary>
        Public Property YREMP() As N0
            Get
                Return DirectCast(m_lstChamp(3), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(3) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 4, the second DT6, from columns 42 to 47.
        ''' </summary>
        Public Property VELVOVO05() As DT6
            Get
                Return DirectCast(m_lstChamp(4), DT6)
            End Get
            Set(ByVal value As DT6)
                m_lstChamp(4) = value
            End Set
        End Property
        ''' <summary>
        ''' BIRDT_1 is paired with VELVOVO05, and both use index 4.
        ''' </summary>
        Public Property BIRDT_1() As DT6
            Get
                Return DirectCast(m_lstChamp(4), DT6)
            End Get
            Set(ByVal value As DT6)
                m_lstChamp(4) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 5, columns 48 and 49.
        ''' </summary>
        Public Property VELVOVO06() As Svar
            Get
                Return DirectCast(m_lstChamp(5), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property OCCCL_1() As Svar
            Get
                Return DirectCast(m_lstChamp(5), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 6, columns 50 and 51.
        ''' </summary>
        Public Property VELVOVO07() As N0
            Get
                Return DirectCast(m_lstChamp(6), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(6) = value
            End Set
        End Property
        Public Property YREMP_1() As N0
            Get
                Return DirectCast(m_lstChamp(6), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(6) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 7, columns 52 and 53.
        ''' </summary>
        Public Property VELVOVO08() As N0
            Get
                Return DirectCast(m_lstChamp(7), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(7) = value
            End Set
        End Property
        ''' <summary>
        ''' YRSKN reads the 2-wide N0 at columns 52 and 53, the last field before the long text
        ''' fields.
        ''' </summary>
        Public Property YRSKN() As N0
            Get
                Return DirectCast(m_lstChamp(7), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(7) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 8, the 30-character Svar from columns 54 to 83.
        ''' </summary>
        Public Property VELVOVO09() As Svar
            Get
                Return DirectCast(m_lstChamp(8), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property
        ''' <summary>
        ''' ADLN and ADLN_1 are the two 30-wide text fields at indices 8 and 9, read from columns 54
        ''' to 83 and 84 to 113.
        ''' </summary>
        Public Property ADLN() As Svar
            Get
                Return DirectCast(m_lstChamp(8), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 9, columns 84 to 113.
        ''' </summary>
        Public Property VELVOVO10() As Svar
            Get
                Return DirectCast(m_lstChamp(9), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property
        Public Property ADLN_1() As Svar
            Get
                Return DirectCast(m_lstChamp(9), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 10, the 19-wide Svar from columns 114 to 132.
        ''' </summary>
        Public Property VELVOVO11() As Svar
            Get
                Return DirectCast(m_lstChamp(10), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(10) = value
            End Set
        End Property
        Public Property CITY() As Svar
            Get
                Return DirectCast(m_lstChamp(10), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(10) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 11, columns 133 and 134.
        ''' </summary>
        Public Property VELVOVO12() As Svar
            Get
                Return DirectCast(m_lstChamp(11), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(11) = value
            End Set
        End Property
        Public Property PROV() As Svar
            Get
                Return DirectCast(m_lstChamp(11), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(11) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 12, the YN at column 135.
        ''' </summary>
        Public Property VELVOVO13() As YN
            Get
                Return DirectCast(m_lstChamp(12), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(12) = value
            End Set
        End Property
        Public Property BUSNE() As YN
            Get
                Return DirectCast(m_lstChamp(12), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(12) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 13, the YN at column 136.
        ''' </summary>
        Public Property VELVOVO14() As YN
            Get
                Return DirectCast(m_lstChamp(13), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(13) = value
            End Set
        End Property
        Public Property SPCIR() As YN
            Get
                Return DirectCast(m_lstChamp(13), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(13) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 14, the 11-wide Svar from columns 137 to 147.
        ''' </summary>
        Public Property VELVOVO15() As Svar
            Get
                Return DirectCast(m_lstChamp(14), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property
        Public Property EMPL() As Svar
            Get
                Return DirectCast(m_lstChamp(14), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 15, columns 148 to 158.
        ''' </summary>
        Public Property VELVOVO16() As Svar
            Get
                Return DirectCast(m_lstChamp(15), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(15) = value
            End Set
        End Property
        Public Property EMPL_1() As Svar
            Get
                Return DirectCast(m_lstChamp(15), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(15) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 16, the 3-wide Svar from columns 159 to 161.
        ''' </summary>
        Public Property VELVOVO17() As Svar
            Get
                Return DirectCast(m_lstChamp(16), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(16) = value
            End Set
        End Property
        Public Property EMPCD() As Svar
            Get
                Return DirectCast(m_lstChamp(16), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(16) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 17, columns 162 to 164.
        ''' </summary>
        Public Property VELVOVO18() As Svar
            Get
                Return DirectCast(m_lstChamp(17), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(17) = value
            End Set
        End Property
        Public Property EMPCD_1() As Svar
            Get
                Return DirectCast(m_lstChamp(17), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(17) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 18, the 9-wide N0 from columns 165 to 173.
        ''' </summary>
        Public Property VELVOVO19() As N0
            Get
                Return DirectCast(m_lstChamp(18), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(18) = value
            End Set
        End Property
        Public Property CVOR() As N0
            Get
                Return DirectCast(m_lstChamp(18), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(18) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 19, the YN at column 174.
        ''' </summary>
        Public Property VELVOVO20() As YN
            Get
                Return DirectCast(m_lstChamp(19), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(19) = value
            End Set
        End Property
        Public Property HOME() As YN
            Get
                Return DirectCast(m_lstChamp(19), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(19) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 20, the 9-wide SvarPOSCD from columns 175 to 183. This pair is the only one typed
        ''' SvarPOSCD.
        ''' </summary>
        Public Property VELVOVO21() As SvarPOSCD
            Get
                Return DirectCast(m_lstChamp(20), SvarPOSCD)
            End Get
            Set(ByVal value As SvarPOSCD)
                m_lstChamp(20) = value
            End Set
        End Property
        Public Property POSCD() As SvarPOSCD
            Get
                Return DirectCast(m_lstChamp(20), SvarPOSCD)
            End Get
            Set(ByVal value As SvarPOSCD)
                m_lstChamp(20) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 21, columns 184 to 186.
        ''' </summary>
        Public Property VELVOVO22() As Svar
            Get
                Return DirectCast(m_lstChamp(21), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(21) = value
            End Set
        End Property
        Public Property CNTRY() As Svar
            Get
                Return DirectCast(m_lstChamp(21), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(21) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 22, the 8-wide DT8 from columns 187 to 194.
        ''' </summary>
        Public Property VELVOVO23() As DT8
            Get
                Return DirectCast(m_lstChamp(22), DT8)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(22) = value
            End Set
        End Property
        Public Property BRKDT() As DT8
            Get
                Return DirectCast(m_lstChamp(22), DT8)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(22) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 23, the 4-wide DTCY from columns 195 to 198.
        ''' </summary>
        Public Property VELVOVO24() As DTCY
            Get
                Return DirectCast(m_lstChamp(23), DTCY)
            End Get
            Set(ByVal value As DTCY)
                m_lstChamp(23) = value
            End Set
        End Property
        Public Property YRFSI() As DTCY
            Get
                Return DirectCast(m_lstChamp(23), DTCY)
            End Get
            Set(ByVal value As DTCY)
                m_lstChamp(23) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 24, the YN at column 199.
        ''' </summary>
        Public Property VELVOVO25() As YN
            Get
                Return DirectCast(m_lstChamp(24), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(24) = value
            End Set
        End Property
        Public Property MOIND() As YN
            Get
                Return DirectCast(m_lstChamp(24), YN)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(24) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 25, the last entry: the DT8 from columns 200 to 207. The record has 26 entries in
        ''' all, indices 0 to 25, and each has one numbered and one mnemonic property.
        ''' </summary>
        Public Property VELVOVO26() As DT8
            Get
                Return DirectCast(m_lstChamp(25), DT8)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(25) = value
            End Set
        End Property
        Public Property MOVDT() As DT8
            Get
                Return DirectCast(m_lstChamp(25), DT8)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(25) = value
            End Set
        End Property

    End Class

    Partial Public Class ld_6IVC
        Inherits LigneDownload

        ''' <summary>
        ''' With AutoFill, a blank record is built: the header parts from spaces and every field
        ''' from "?". Without it, only the type and length are set and SetData is not called.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            ' m_Len must be set before the AutoFill branch, which pads the blank line out to it.
            ' Both constructors set the same code and 240, so a record built blank and one parsed
            ' from text report the same type and size.
            m_TypeElement = "6IVC"
            m_Len = 240
            If AutoFill Then
                ' Entete gets 10 blanks and SousEntete 30. This record's own fields begin at
                ' column 31, which is why the blank prefix is 30 long before being padded out to
                ' m_Len.
                Dim s As String = "          "
                ' Entete is loaded from the 10-blank string before that string is widened, so it
                ' receives exactly 10 characters.
                Entete.SetData(s)
                ' PadRight returns a new string. s now holds 30 blanks, the first 10 being the
                ' ones Entete already received.
                s = s.PadRight(30, " ")
                SousEntete.SetData(s)
                ' After the 30 blanks, columns 31 to 240 become "?", so every field SetData reads
                ' is made of "?" only; the 4-wide field at column 33, for example, gets "????".
                s = s.PadRight(m_Len, "?")
                ' Me.SetData runs after both header parts are loaded, in the same order as the
                ' parsing constructor: Entete, then SousEntete, then the fields.
                Me.SetData(s)
                ' These are set after Entete.SetData has loaded the header from blanks, so the
                ' header ends up holding ElementType and ElementLen.
                Entete.GroupDesignator = ElementType
                ' These two assignments are the only header values that do not come from the blank
                ' string.
                Entete.GroupLength = ElementLen
            End If
        End Sub


        ''' <summary>
        ''' Expects a full 240-character line, including the 30 header columns.
        ''' </summary>
        Public Sub New(ByVal data As String)
            ' The same type code as in the AutoFill constructor is set before any parsing takes
            ' place.
            m_TypeElement = "6IVC"
            ' Must be set before the check below, which both compares and pads against it.
            m_Len = 240
            ' Any length other than 240 shows a modal message box, once per such record, and
            ' parsing waits until it is dismissed. Longer input is kept whole, but this record's
            ' SetData reads nothing past column 121, so the extra characters are never read.
            If Len(data) <> m_Len Then
                ' The message appears before any padding. The constructor then goes on with the
                ' padded or oversized line and still completes.
                MsgBox("Erreur dans new 6IVC (data<>len)")
                ' Padding with "?" keeps every Mid call at full width. For a 100-character line,
                ' 140 "?" are appended, so the 7-wide field at column 97 gets 4 real characters
                ' followed by "???", and every field from column 104 on is all "?". Without
                ' padding, Mid would return a shorter or empty string for those fields.
                If Len(data) < m_Len Then
                    ' Only shorter input reaches this line. PadRight would leave a longer string
                    ' unchanged in any case.
                    data = data.PadRight(m_Len, "?")
                End If
            End If
            ' All three receive the whole line. This record's fields start at column 31, leaving
            ' columns 1 to 30 to the two header parts.
            Entete.SetData(data)
            ' SousEntete is given the same full string as Entete, not what is left after it.
            SousEntete.SetData(data)
            ' Fields are parsed last, after both header parts, which matches the order used by the
            ' AutoFill constructor.
            Me.SetData(data)
        End Sub


        ''' <summary>
        ''' Positions are 1-based, as Mid requires. Fields run contiguously from column 31 to 75.
        ''' Columns 76 to 96 are skipped, and the last field ends at column 121, so columns 122 to
        ''' 240 are not read here. The order of the Add calls fixes each field's list index used by
        ''' the properties below, so inserting or reordering a field shifts every later property.
        ''' The indices also assume m_lstChamp is empty when SetData starts; a second call appends
        ''' another set, and the properties keep returning the first one.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            ' Index 0 is the 2-wide Svar at columns 31 and 32.
            m_lstChamp.Add(New Svar(Mid(data, 31, 2), 2))
            ' Index 1 is 4 wide, columns 33 to 36, so index 2 starts at 37.
            m_lstChamp.Add(New N0(Mid(data, 33, 4), 4))
            ' Indices 2, 3 and 4 are single-column N0 fields at 37, 38 and 39.
            m_lstChamp.Add(New N0(Mid(data, 37, 1), 1))
            m_lstChamp.Add(New N0(Mid(data, 38, 1), 1))
            m_lstChamp.Add(New N0(Mid(data, 39, 1), 1))
            ' Indices 5 and 6 are 4-wide, at columns 40 to 43 and 44 to 47.
            m_lstChamp.Add(New N0(Mid(data, 40, 4), 4))
            m_lstChamp.Add(New N0(Mid(data, 44, 4), 4))
            ' Index 7 is a 1-wide Svar at column 48, placed between numeric fields, so its
            ' property pair is typed Svar.
            m_lstChamp.Add(New Svar(Mid(data, 48, 1), 1))
            ' Index 8, columns 49 to 52.
            m_lstChamp.Add(New N0(Mid(data, 49, 4), 4))
            ' Indices 9 to 13 are five single-column N0 fields at columns 53 to 57.
            m_lstChamp.Add(New N0(Mid(data, 53, 1), 1))
            m_lstChamp.Add(New N0(Mid(data, 54, 1), 1))
            m_lstChamp.Add(New N0(Mid(data, 55, 1), 1))
            m_lstChamp.Add(New N0(Mid(data, 56, 1), 1))
            m_lstChamp.Add(New N0(Mid(data, 57, 1), 1))
            ' Index 14 at column 58 is a Svar, index 15 at 59 is an N0, and indices 16 and 17 at
            ' 60 and 61 are Svar again. The property types follow this same mix.
            m_lstChamp.Add(New Svar(Mid(data, 58, 1), 1))
            m_lstChamp.Add(New N0(Mid(data, 59, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 60, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 61, 1), 1))
            ' Index 18 is the last 4-wide N0 of the first block, at columns 62 to 65.
            m_lstChamp.Add(New N0(Mid(data, 62, 4), 4))
            ' Indices 19 and 20 are 1-wide Svar fields at columns 66 and 67.
            m_lstChamp.Add(New Svar(Mid(data, 66, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 67, 1), 1))
            ' Index 21 at column 68 is the last entry that has a named property pair.
            m_lstChamp.Add(New N0(Mid(data, 68, 1), 1))
            ' From here on, indices 22 to 34 are read only by position. Their types are N0, YN
            ' and, once, S0.
            m_lstChamp.Add(New N0(Mid(data, 69, 1), 1))
            ' Indices 23 to 25 are YN fields at columns 70, 71 and 72. Index 27 at column 74 is
            ' the fourth and last YN.
            m_lstChamp.Add(New YN(Mid(data, 70, 1)))
            m_lstChamp.Add(New YN(Mid(data, 71, 1)))
            m_lstChamp.Add(New YN(Mid(data, 72, 1)))
            ' Index 26 at column 73 sits between YN fields.
            m_lstChamp.Add(New N0(Mid(data, 73, 1), 1))
            m_lstChamp.Add(New YN(Mid(data, 74, 1)))
            ' Index 28 at column 75 ends the contiguous block that began at 31: 45 columns held in
            ' 29 entries, indices 0 to 28.
            m_lstChamp.Add(New N0(Mid(data, 75, 1), 1))
            ' This is the only S0 field and the first one read after the unread columns 76 to 96.
            m_lstChamp.Add(New S0(Mid(data, 97, 7), 7))
            ' Index 30, the 4-wide Svar at columns 104 to 107, starts where the 7-wide S0 ends: 97
            ' + 7 = 104.
            m_lstChamp.Add(New Svar(Mid(data, 104, 4), 4))
            ' Indices 31, 32 and 33 are 3-wide N0 fields at columns 108 to 110, 111 to 113 and 114
            ' to 116.
            m_lstChamp.Add(New N0(Mid(data, 108, 3), 3))
            m_lstChamp.Add(New N0(Mid(data, 111, 3), 3))
            m_lstChamp.Add(New N0(Mid(data, 114, 3), 3))
            ' Index 34, the last entry, is 5 wide, at columns 117 to 121. That gives 35 entries in
            ' all, indices 0 to 34.
            m_lstChamp.Add(New N0(Mid(data, 117, 5), 5))
        End Sub

        '* Propriétés
        Public Property IVC01() As Svar
            Get
                ' Same pairing as in ld_5VELVOVO: IVCnn and its mnemonic share index nn - 1. Only
                ' indices 0 to 21 have named properties here; entries 22 to 34, from column 69
                ' onward, are reached through m_lstChamp by position only.
                Return DirectCast(m_lstChamp(0), Svar)
            End Get
            Set(ByVal value As Svar)
                ' Replacing index 0 through either IVC01 or NOSTY changes what both return. The
                ' list length and every other index stay as SetData left them.
                m_lstChamp(0) = value
            End Set
        End Property
        ''' <summary>
        ''' NOSTY reads the 2-wide Svar at columns 31 and 32.
        ''' </summary>
        Public Property NOSTY() As Svar
            Get
                Return DirectCast(m_lstChamp(0), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 1, the 4-wide N0 from columns 33 to 36.
        ''' </summary>
        Public Property IVC02() As N0
            Get
                Return DirectCast(m_lstChamp(1), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(1) = value
            End Set
        End Property
        ''' <summary>
        ''' GFSQF shares index 1 with IVC02.
        ''' </summary>
        Public Property GFSQF() As N0
            Get
                Return DirectCast(m_lstChamp(1), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(1) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 2, the N0 at column 37.
        ''' </summary>
        Public Property IVC03() As N0
            Get
                Return DirectCast(m_lstChamp(2), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property EXFUB() As N0
            Get
                Return DirectCast(m_lstChamp(2), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(2) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 3, column 38.
        ''' </summary>
        Public Property IVC04() As N0
            Get
                Return DirectCast(m_lstChamp(3), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property EXHFB() As N0
            Get
                Return DirectCast(m_lstChamp(3), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(3) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 4, column 39.
        ''' </summary>
        Public Property IVC05() As N0
            Get
                Return DirectCast(m_lstChamp(4), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(4) = value
            End Set
        End Property
        Public Property EXFIX() As N0
            Get
                Return DirectCast(m_lstChamp(4), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(4) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 5, the 4-wide N0 at columns 40 to 43.
        ''' </summary>
        Public Property IVC06() As N0
            Get
                Return DirectCast(m_lstChamp(5), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property ATTIC() As N0
            Get
                Return DirectCast(m_lstChamp(5), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(5) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 6, columns 44 to 47.
        ''' </summary>
        Public Property IVC07() As N0
            Get
                Return DirectCast(m_lstChamp(6), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(6) = value
            End Set
        End Property
        Public Property BASCD() As N0
            Get
                Return DirectCast(m_lstChamp(6), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(6) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 7 holds a Svar at column 48, so this property must stay typed Svar to match what
        ''' SetData adds.
        ''' </summary>
        Public Property IVC08() As Svar
            Get
                Return DirectCast(m_lstChamp(7), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property
        Public Property PORTC() As Svar
            Get
                Return DirectCast(m_lstChamp(7), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 8, columns 49 to 52.
        ''' </summary>
        Public Property IVC09() As N0
            Get
                Return DirectCast(m_lstChamp(8), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(8) = value
            End Set
        End Property
        Public Property PORCA() As N0
            Get
                Return DirectCast(m_lstChamp(8), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(8) = value
            End Set
        End Property
        ''' <summary>
        ''' Indices 9 to 13, read through IVC10 to IVC14, are the single columns 53 to 57.
        ''' </summary>
        Public Property IVC10() As N0
            Get
                Return DirectCast(m_lstChamp(9), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(9) = value
            End Set
        End Property
        Public Property FPLIN() As N0
            Get
                Return DirectCast(m_lstChamp(9), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(9) = value
            End Set
        End Property
        Public Property IVC11() As N0
            Get
                Return DirectCast(m_lstChamp(10), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(10) = value
            End Set
        End Property
        Public Property FPLOV() As N0
            Get
                Return DirectCast(m_lstChamp(10), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(10) = value
            End Set
        End Property
        Public Property IVC12() As N0
            Get
                Return DirectCast(m_lstChamp(11), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(11) = value
            End Set
        End Property
        Public Property FPLEX() As N0
            Get
                Return DirectCast(m_lstChamp(11), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(11) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 12, column 56.
        ''' </summary>
        Public Property IVC13() As N0
            Get
                Return DirectCast(m_lstChamp(12), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(12) = value
            End Set
        End Property
        Public Property FPMTL() As N0
            Get
                Return DirectCast(m_lstChamp(12), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(12) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 13, column 57.
        ''' </summary>
        Public Property IVC14() As N0
            Get
                Return DirectCast(m_lstChamp(13), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(13) = value
            End Set
        End Property
        Public Property FPINT() As N0
            Get
                Return DirectCast(m_lstChamp(13), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(13) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 14, the Svar at column 58.
        ''' </summary>
        Public Property IVC15() As Svar
            Get
                Return DirectCast(m_lstChamp(14), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property
        Public Property AIRCD() As Svar
            Get
                Return DirectCast(m_lstChamp(14), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 15, the N0 at column 59.
        ''' </summary>
        Public Property IVC16() As N0
            Get
                Return DirectCast(m_lstChamp(15), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(15) = value
            End Set
        End Property
        Public Property GARAA() As N0
            Get
                Return DirectCast(m_lstChamp(15), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(15) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 16, the Svar at column 60.
        ''' </summary>
        Public Property IVC17() As Svar
            Get
                Return DirectCast(m_lstChamp(16), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(16) = value
            End Set
        End Property
        Public Property GATCD() As Svar
            Get
                Return DirectCast(m_lstChamp(16), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(16) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 17, the Svar at column 61.
        ''' </summary>
        Public Property IVC18() As Svar
            Get
                Return DirectCast(m_lstChamp(17), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(17) = value
            End Set
        End Property
        Public Property ROOFC() As Svar
            Get
                Return DirectCast(m_lstChamp(17), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(17) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 18, the 4-wide N0 at columns 62 to 65.
        ''' </summary>
        Public Property IVC19() As N0
            Get
                Return DirectCast(m_lstChamp(18), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(18) = value
            End Set
        End Property
        Public Property SOLAR() As N0
            Get
                Return DirectCast(m_lstChamp(18), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(18) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 19, the Svar at column 66.
        ''' </summary>
        Public Property IVC20() As Svar
            Get
                Return DirectCast(m_lstChamp(19), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(19) = value
            End Set
        End Property
        Public Property SWIMS() As Svar
            Get
                Return DirectCast(m_lstChamp(19), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(19) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 20, the Svar at column 67.
        ''' </summary>
        Public Property IVC21() As Svar
            Get
                Return DirectCast(m_lstChamp(20), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(20) = value
            End Set
        End Property
        Public Property SWIMC() As Svar
            Get
                Return DirectCast(m_lstChamp(20), Svar)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(20) = value
            End Set
        End Property
        ''' <summary>
        ''' Index 21, the N0 at column 68. IVC22 is the last numbered property.
        ''' </summary>
        Public Property IVC22() As N0
            Get
                Return DirectCast(m_lstChamp(21), N0)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(21) = value
            End Set
        End Property
        Public Property SAUNA() As N0
            Get
                Return DirectCast(m_lstChamp(21), N0)
            End Get
            Set(ByVal value As N0)
                ' Index 21 is the highest slot any property of this class writes. Entries from
                ' index 22 onward can be changed only through m_lstChamp directly.
                m_lstChamp(21) = value
            End Set
        End Property


    End Class

#End Region

End Class
