' Defines fixed-width record types that turn a 240-character text line into an ordered list of
' typed fields, each reachable by its position in that list. Each constructor first records the
' record's type code and length. It then passes the line to the header and sub-header parsers, and
' SetData cuts fields from character 31 onward with Mid and appends them to m_lstChamp, so a
' field's slot is the order in which it was appended. Every slot is exposed through two
' properties, a numbered one and a mnemonic one, which read and write the same list element. The
' AutoFill constructors build a blank line of spaces and question marks instead and stamp the
' header with the record's own type and length.
Partial Public Class cDownload
    Implements IDisposable

    Partial Class ld_6CVS
        Inherits LigneDownload
        ''' <summary>
        ''' Reads and writes slot 26 of m_lstChamp, so the list must already hold at least 27
        ''' entries before this or any later property in this class is used; the highest slot used
        ''' here is 34, which needs 35 entries.
        ''' </summary>
        Public Property MAXVA As N0
            Get
                Return m_lstChamp(26)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(26) = value
            End Set
        End Property

        ''' <summary>
        ''' CVS28 and MAXRA are two names for slot 27. A value assigned through one is read back
        ''' through the other, because both setters replace the same list element. In this class
        ''' CVSnn maps to slot nn − 1, for example CVS28 → 27 and CVS35 → 34.
        ''' </summary>
        Public Property CVS28 As N0
            Get
                Return m_lstChamp(27)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(27) = value
            End Set
        End Property

        Public Property MAXRA As N0
            Get
                Return m_lstChamp(27)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(27) = value
            End Set
        End Property

        Public Property CVS29 As N0
            Get
                Return m_lstChamp(28)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(28) = value
            End Set
        End Property

        ''' <summary>
        ''' NORRA shares slot 28 with CVS29, so replacing either replaces both.
        ''' </summary>
        Public Property NORRA As N0
            Get
                Return m_lstChamp(28)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(28) = value
            End Set
        End Property

        Public Property CVS30 As N0
            Get
                Return m_lstChamp(29)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(29) = value
            End Set
        End Property

        ''' <summary>
        ''' MAXRA_1 is slot 29, paired with CVS30, and is a separate field from MAXRA in slot 27.
        ''' The suffix tells two fields apart; it does not make a second name for the same one.
        ''' </summary>
        Public Property MAXRA_1 As N0
            Get
                Return m_lstChamp(29)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(29) = value
            End Set
        End Property

        ''' <summary>
        ''' Slots 30 and 31 are typed DT8, unlike their N0 and Svar neighbours. The object stored in
        ''' slot 30 must be usable as a DT8 for this getter to return it.
        ''' </summary>
        Public Property CVS31 As DT8
            Get
                Return m_lstChamp(30)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(30) = value
            End Set
        End Property

        ''' <summary>
        ''' CPLST is the mnemonic name for slot 30, the same element as CVS31.
        ''' </summary>
        Public Property CPLST As DT8
            Get
                Return m_lstChamp(30)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(30) = value
            End Set
        End Property

        Public Property CVS32 As DT8
            Get
                Return m_lstChamp(31)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(31) = value
            End Set
        End Property

        ''' <summary>
        ''' CPLEX is the mnemonic name for slot 31, the same element as CVS32.
        ''' </summary>
        Public Property CPLEX As DT8
            Get
                Return m_lstChamp(31)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(31) = value
            End Set
        End Property

        Public Property CVS33 As N0
            Get
                Return m_lstChamp(32)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(32) = value
            End Set
        End Property

        ''' <summary>
        ''' NOMON shares slot 32 with CVS33.
        ''' </summary>
        Public Property NOMON As N0
            Get
                Return m_lstChamp(32)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(32) = value
            End Set
        End Property

        ''' <summary>
        ''' Slots 33 and 34 hold Svar values under the names CVS34/CITYD and CVS35/TYHMR.
        ''' </summary>
        Public Property CVS34 As Svar
            Get
                Return m_lstChamp(33)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(33) = value
            End Set
        End Property

        Public Property CITYD As Svar
            Get
                Return m_lstChamp(33)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(33) = value
            End Set
        End Property

        Public Property CVS35 As Svar
            Get
                Return m_lstChamp(34)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(34) = value
            End Set
        End Property

        ''' <summary>
        ''' TYHMR is slot 34, the last slot this class reads.
        ''' </summary>
        Public Property TYHMR As Svar
            Get
                Return m_lstChamp(34)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(34) = value
            End Set
        End Property

    End Class

    Public Class ld_9CVS
        Inherits LigneDownload
        ''' <summary>
        ''' With AutoFill False only the type code and length are set and no fields are appended, so
        ''' the properties have nothing to read until SetData is called with a line.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "9CVS"
            m_Len = 240
            If AutoFill Then
                ' The header parser receives just ten spaces, which gives it a blank header to
                ' parse.
                Dim data = "          "
                Entete.SetData(data)
                ' PadRight keeps the existing ten spaces and extends the string to 30, so the
                ' sub-header parser sees characters 1–30 all blank.
                data = data.PadRight(30, " ")
                SousEntete.SetData(data)
                ' Characters 31–240 become "?", so every Mid in SetData gets its full width; for
                ' example, CVS52 (characters 32–56) parses as 25 question marks.
                data = data.PadRight(m_Len, "?")
                SetData(data)
                ' The designator and length are set after the blank header has been parsed, so
                ' these two assignments override whatever the header read from the spaces. Their
                ' values come from the base-class members ElementType and ElementLen.
                Me.Entete.GroupDesignator = ElementType
                Me.Entete.GroupLength = ElementLen
            End If
        End Sub
        ''' <summary>
        ''' Parses a received line: the header, the sub-header and the field list all read from the
        ''' same full string, and each picks its own character positions.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "9CVS"
            m_Len = 240
            ' A wrong length shows a message box but does not stop construction. The padding sits
            ' inside the same single-line If, so it runs only after the message, and only for
            ' short lines: a 200-character line gets 40 "?" added to reach 240. A longer line is
            ' kept whole, and SetData simply never reads past character 172.
            If Len(data) <> m_Len Then MsgBox("Erreur dans new 9CVS (data<>len)") : If Len(data) < m_Len Then data = data.PadRight(m_Len, "?")
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Appends one field per Mid slice, using 1-based positions. A field's slot is therefore
        ''' its order of appending, and CVS51 lands in slot 0 only if m_lstChamp is empty on entry;
        ''' a second call would add 38 more entries while the properties keep pointing at the first
        ''' batch. The slices run back to back from 31 to 172, and characters 173–240 are not read.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            ' Position 31 is the first character after the 30-character header area read by Entete
            ' and SousEntete.
            m_lstChamp.Add(New YN(Mid(data, 31, 1))) ' CVS51
            ' Width and start chain together: 32 + 25 = 57, which is where CVS53 begins, so no
            ' character is skipped or read twice.
            m_lstChamp.Add(New Svar(Mid(data, 32, 25), 25)) ' CVS52
            m_lstChamp.Add(New N0(Mid(data, 57, 2), 2)) ' CVS53
            m_lstChamp.Add(New YN(Mid(data, 59, 1))) ' CVS54
            m_lstChamp.Add(New Svar(Mid(data, 60, 10), 10)) ' CVS55
            m_lstChamp.Add(New Svar(Mid(data, 70, 2), 2)) ' CVS56
            ' Slots 6–8 are N0 fields of widths 3, 3 and 2, covering characters 72–79.
            m_lstChamp.Add(New N0(Mid(data, 72, 3), 3)) ' CVS57
            m_lstChamp.Add(New N0(Mid(data, 75, 3), 3)) ' CVS58
            m_lstChamp.Add(New N0(Mid(data, 78, 2), 2)) ' CVS59
            m_lstChamp.Add(New YN(Mid(data, 80, 1))) ' CVS60
            m_lstChamp.Add(New YN(Mid(data, 81, 1))) ' CVS61
            m_lstChamp.Add(New Svar(Mid(data, 82, 1), 1)) ' CVS62
            m_lstChamp.Add(New Svar(Mid(data, 83, 1), 1)) ' CVS63
            m_lstChamp.Add(New Svar(Mid(data, 84, 1), 1)) ' CVS64
            m_lstChamp.Add(New YN(Mid(data, 85, 1))) ' CVS65
            m_lstChamp.Add(New Svar(Mid(data, 86, 1), 1)) ' CVS66
            m_lstChamp.Add(New N0(Mid(data, 87, 3), 3)) ' CVS67
            m_lstChamp.Add(New N0(Mid(data, 90, 3), 3)) ' CVS68
            m_lstChamp.Add(New N0(Mid(data, 93, 3), 3)) ' CVS69
            m_lstChamp.Add(New YN(Mid(data, 96, 1))) ' CVS70
            m_lstChamp.Add(New YN(Mid(data, 97, 1))) ' CVS71
            m_lstChamp.Add(New N0(Mid(data, 98, 3), 3)) ' CVS72
            m_lstChamp.Add(New YN(Mid(data, 101, 1))) ' CVS73
            m_lstChamp.Add(New N0(Mid(data, 102, 3), 3)) ' CVS74
            m_lstChamp.Add(New Svar(Mid(data, 105, 1), 1)) ' CVS75
            ' CVS76 (characters 106–113) and CVS77 (characters 114–132) are slots 25 and 26,
            ' exposed as TXPLA and TXPLA_1.
            m_lstChamp.Add(New Svar(Mid(data, 106, 8), 8)) ' CVS76
            m_lstChamp.Add(New Svar(Mid(data, 114, 19), 19)) ' CVS77
            m_lstChamp.Add(New YN(Mid(data, 133, 1))) ' CVS78
            m_lstChamp.Add(New YN(Mid(data, 134, 1))) ' CVS79
            m_lstChamp.Add(New YN(Mid(data, 135, 1))) ' CVS80
            m_lstChamp.Add(New YN(Mid(data, 136, 1))) ' CVS81
            m_lstChamp.Add(New YN(Mid(data, 137, 1))) ' CVS82
            m_lstChamp.Add(New Svar(Mid(data, 138, 1), 1)) ' CVS83
            m_lstChamp.Add(New YN(Mid(data, 139, 1))) ' CVS84
            ' CVS85 is the only N1 field in this record and covers characters 140–142.
            m_lstChamp.Add(New N1(Mid(data, 140, 3), 3)) ' CVS85
            m_lstChamp.Add(New Svar(Mid(data, 143, 20), 20)) ' CVS86
            m_lstChamp.Add(New Svar(Mid(data, 163, 9), 9)) ' CVS87
            ' CVS88 at character 172 is slot 37, the last slot, so a fully parsed record holds 38
            ' entries.
            m_lstChamp.Add(New YN(Mid(data, 172, 1))) ' CVS88
        End Sub


        ''' <summary>
        ''' In this class CVSnn maps to slot nn − 51, for example CVS51 → 0, CVS70 → 19 and CVS88 →
        ''' 37.
        ''' </summary>
        Public Property CVS51 As YN
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(0) = value
            End Set
        End Property
        ''' <summary>
        ''' VPTTR and CVS51 both replace slot 0, so a value set through either is seen through both.
        ''' </summary>
        Public Property VPTTR As YN
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property CVS52 As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        Public Property OTHUS As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property CVS53 As N0
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(2) = value
            End Set
        End Property
        ''' <summary>
        ''' MONTH is slot 2, the two-character N0 at characters 57–58.
        ''' </summary>
        Public Property MONTH As N0
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property CVS54 As YN
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property LIANO As YN
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property CVS55 As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        Public Property LIACO As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property CVS56 As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property BODCT As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property

        Public Property CVS57 As N0
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(6) = value
            End Set
        End Property
        ''' <summary>
        ''' MAXPA shares slot 6 with CVS57.
        ''' </summary>
        Public Property MAXPA As N0
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(6) = value
            End Set
        End Property

        Public Property CVS58 As N0
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(7) = value
            End Set
        End Property
        Public Property MAXST As N0
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(7) = value
            End Set
        End Property

        Public Property CVS59 As N0
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(8) = value
            End Set
        End Property
        Public Property ANCLO As N0
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(8) = value
            End Set
        End Property

        Public Property CVS60 As YN
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(9) = value
            End Set
        End Property
        Public Property ARTPL As YN
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(9) = value
            End Set
        End Property

        Public Property CVS61 As YN
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(10) = value
            End Set
        End Property
        Public Property SADUA As YN
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(10) = value
            End Set
        End Property

        Public Property CVS62 As Svar
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(11) = value
            End Set
        End Property
        ''' <summary>
        ''' TYPDS, DSAIN and EMERG are the one-character Svar slots 11–13 at characters 82–84.
        ''' </summary>
        Public Property TYPDS As Svar
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(11) = value
            End Set
        End Property

        Public Property CVS63 As Svar
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(12) = value
            End Set
        End Property
        Public Property DSAIN As Svar
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(12) = value
            End Set
        End Property

        Public Property CVS64 As Svar
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(13) = value
            End Set
        End Property
        Public Property EMERG As Svar
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(13) = value
            End Set
        End Property

        Public Property CVS65 As YN
            Get
                Return m_lstChamp(14)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(14) = value
            End Set
        End Property
        Public Property RECCO As YN
            Get
                Return m_lstChamp(14)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(14) = value
            End Set
        End Property

        Public Property CVS66 As Svar
            Get
                Return m_lstChamp(15)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(15) = value
            End Set
        End Property
        Public Property TYBUS As Svar
            Get
                Return m_lstChamp(15)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(15) = value
            End Set
        End Property

        Public Property CVS67 As N0
            Get
                Return m_lstChamp(16)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(16) = value
            End Set
        End Property
        Public Property ROUTE As N0
            Get
                Return m_lstChamp(16)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(16) = value
            End Set
        End Property

        Public Property CVS68 As N0
            Get
                Return m_lstChamp(17)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(17) = value
            End Set
        End Property
        ''' <summary>
        ''' BETWE is slot 17, an N0, while BETWE_1 is slot 19, a YN. The suffix marks a different
        ''' field and type, not a second name for the same one.
        ''' </summary>
        Public Property BETWE As N0
            Get
                Return m_lstChamp(17)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(17) = value
            End Set
        End Property

        Public Property CVS69 As N0
            Get
                Return m_lstChamp(18)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(18) = value
            End Set
        End Property
        ''' <summary>
        ''' CHART (slot 18, N0) and CHART_1 (slot 20, YN) are likewise two separate fields.
        ''' </summary>
        Public Property CHART As N0
            Get
                Return m_lstChamp(18)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(18) = value
            End Set
        End Property

        Public Property CVS70 As YN
            Get
                Return m_lstChamp(19)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(19) = value
            End Set
        End Property
        Public Property BETWE_1 As YN
            Get
                Return m_lstChamp(19)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(19) = value
            End Set
        End Property

        Public Property CVS71 As YN
            Get
                Return m_lstChamp(20)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(20) = value
            End Set
        End Property
        Public Property CHART_1 As YN
            Get
                Return m_lstChamp(20)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(20) = value
            End Set
        End Property

        Public Property CVS72 As N0
            Get
                Return m_lstChamp(21)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(21) = value
            End Set
        End Property
        ''' <summary>
        ''' TRIPS shares slot 21 with CVS72, the three-character N0 at characters 98–100.
        ''' </summary>
        Public Property TRIPS As N0
            Get
                Return m_lstChamp(21)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(21) = value
            End Set
        End Property

        Public Property CVS73 As YN
            Get
                Return m_lstChamp(22)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(22) = value
            End Set
        End Property
        Public Property SBCHS As YN
            Get
                Return m_lstChamp(22)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(22) = value
            End Set
        End Property

        Public Property CVS74 As N0
            Get
                Return m_lstChamp(23)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(23) = value
            End Set
        End Property
        Public Property SBNTR As N0
            Get
                Return m_lstChamp(23)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(23) = value
            End Set
        End Property

        Public Property CVS75 As Svar
            Get
                Return m_lstChamp(24)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(24) = value
            End Set
        End Property
        Public Property PVBUS As Svar
            Get
                Return m_lstChamp(24)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(24) = value
            End Set
        End Property

        Public Property CVS76 As Svar
            Get
                Return m_lstChamp(25)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(25) = value
            End Set
        End Property
        ''' <summary>
        ''' TXPLA and TXPLA_1 are separate Svar fields in slots 25 and 26, of widths 8 and 19.
        ''' </summary>
        Public Property TXPLA As Svar
            Get
                Return m_lstChamp(25)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(25) = value
            End Set
        End Property

        Public Property CVS77 As Svar
            Get
                Return m_lstChamp(26)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(26) = value
            End Set
        End Property
        Public Property TXPLA_1 As Svar
            Get
                Return m_lstChamp(26)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(26) = value
            End Set
        End Property

        Public Property CVS78 As YN
            Get
                Return m_lstChamp(27)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(27) = value
            End Set
        End Property
        ''' <summary>
        ''' Slots 27–31 are consecutive single-character YN fields at characters 133–137, under the
        ''' names BROKE, DISPA, VHLEA, PLLEA and OTSER.
        ''' </summary>
        Public Property BROKE As YN
            Get
                Return m_lstChamp(27)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(27) = value
            End Set
        End Property

        Public Property CVS79 As YN
            Get
                Return m_lstChamp(28)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(28) = value
            End Set
        End Property
        Public Property DISPA As YN
            Get
                Return m_lstChamp(28)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(28) = value
            End Set
        End Property

        Public Property CVS80 As YN
            Get
                Return m_lstChamp(29)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(29) = value
            End Set
        End Property
        Public Property VHLEA As YN
            Get
                Return m_lstChamp(29)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(29) = value
            End Set
        End Property

        Public Property CVS81 As YN
            Get
                Return m_lstChamp(30)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(30) = value
            End Set
        End Property
        Public Property PLLEA As YN
            Get
                Return m_lstChamp(30)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(30) = value
            End Set
        End Property

        Public Property CVS82 As YN
            Get
                Return m_lstChamp(31)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(31) = value
            End Set
        End Property
        Public Property OTSER As YN
            Get
                Return m_lstChamp(31)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(31) = value
            End Set
        End Property

        Public Property CVS83 As Svar
            Get
                Return m_lstChamp(32)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(32) = value
            End Set
        End Property
        Public Property TYPLI As Svar
            Get
                Return m_lstChamp(32)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(32) = value
            End Set
        End Property

        Public Property CVS84 As YN
            Get
                Return m_lstChamp(33)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(33) = value
            End Set
        End Property
        Public Property OWNOP As YN
            Get
                Return m_lstChamp(33)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(33) = value
            End Set
        End Property

        Public Property CVS85 As N1
            Get
                Return m_lstChamp(34)
            End Get
            Set(ByVal value As N1)
                m_lstChamp(34) = value
            End Set
        End Property
        ''' <summary>
        ''' TONCA is the N1 field in slot 34; a value assigned here must be an N1 for the setter to
        ''' accept it.
        ''' </summary>
        Public Property TONCA As N1
            Get
                Return m_lstChamp(34)
            End Get
            Set(ByVal value As N1)
                m_lstChamp(34) = value
            End Set
        End Property

        Public Property CVS86 As Svar
            Get
                Return m_lstChamp(35)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(35) = value
            End Set
        End Property
        Public Property RINID As Svar
            Get
                Return m_lstChamp(35)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(35) = value
            End Set
        End Property

        Public Property CVS87 As Svar
            Get
                Return m_lstChamp(36)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(36) = value
            End Set
        End Property
        ''' <summary>
        ''' CVOR shares slot 36 with CVS87, the nine-character Svar at characters 163–171.
        ''' </summary>
        Public Property CVOR As Svar
            Get
                Return m_lstChamp(36)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(36) = value
            End Set
        End Property

        Public Property CVS88 As YN
            Get
                Return m_lstChamp(37)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(37) = value
            End Set
        End Property
        ''' <summary>
        ''' ORIND is slot 37, the highest slot read, so every property in this class needs the 38
        ''' entries that one SetData call appends.
        ''' </summary>
        Public Property ORIND As YN
            Get
                Return m_lstChamp(37)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(37) = value
            End Set
        End Property
    End Class

    Public Class ld_5DSP
        Inherits LigneDownload
        ''' <summary>
        ''' This constructor follows the same two-mode pattern as the 9CVS one; only the type code
        ''' differs.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "5DSP"
            m_Len = 240
            If AutoFill Then
                Dim data = "          "
                Entete.SetData(data)
                data = data.PadRight(30, " ")
                SousEntete.SetData(data)
                ' The "?" fill covers characters 31–240, so all six slices in SetData get their
                ' full width; DSP01, for example, becomes 30 question marks.
                data = data.PadRight(m_Len, "?")
                SetData(data)
                ' These assignments override whatever the header parsed from the ten blank
                ' characters.
                Me.Entete.GroupDesignator = ElementType
                Me.Entete.GroupLength = ElementLen
            End If
        End Sub
        Public Sub New(ByVal data As String)
            m_TypeElement = "5DSP"
            m_Len = 240
            ' Short lines are padded with "?" only after the message; a line longer than 240
            ' characters stays whole, and anything beyond character 140 goes unread by SetData.
            If Len(data) <> m_Len Then MsgBox("Erreur dans new 5DSP (data<>len)") : If Len(data) < m_Len Then data = data.PadRight(m_Len, "?")
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub
        ''' <summary>
        ''' Appends six Svar fields taken from characters 31–140 back to back (31 + 30 = 61, 61 + 25
        ''' = 86, and so on up to 131 + 10 = 141). Characters 141–240 are not read. The same
        ''' empty-list precondition applies here: DSP01 must land in slot 0.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New Svar(Mid(data, 31, 30), 30)) ' DSP01
            ' DSP02 covers characters 61–85.
            m_lstChamp.Add(New Svar(Mid(data, 61, 25), 25)) ' DSP02
            m_lstChamp.Add(New Svar(Mid(data, 86, 5), 5)) ' DSP03
            m_lstChamp.Add(New Svar(Mid(data, 91, 10), 10)) ' DSP04
            m_lstChamp.Add(New Svar(Mid(data, 101, 30), 30)) ' DSP05
            m_lstChamp.Add(New Svar(Mid(data, 131, 10), 10)) ' DSP06
        End Sub


        ''' <summary>
        ''' In this class DSPnn maps to slot nn − 1, for example DSP01 → 0 and DSP06 → 5.
        ''' </summary>
        Public Property DSP01 As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        ''' <summary>
        ''' IIDAG and DSP01 replace the same slot 0, so each sees the other's writes.
        ''' </summary>
        Public Property IIDAG As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property DSP02 As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        Public Property POLNO As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property DSP03 As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property LOBCD As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property DSP04 As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property CNTNO As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property DSP05 As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        ''' <summary>
        ''' IIDCO shares slot 4 with DSP05, the 30-character field at characters 101–130.
        ''' </summary>
        Public Property IIDCO As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property DSP06 As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property
        ''' <summary>
        ''' BACNO is slot 5, the ten characters 131–140, and the last slot this record reads.
        ''' </summary>
        Public Property BACNO As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property
    End Class
End Class
