' Parses fixed-width download record strings into ordered lists of typed field objects held in
' m_lstChamp, one list entry per column range. A record string goes to Entete, then SousEntete,
' then the record's own SetData, and each one reads its own columns from the same text. SetData
' slices from column 31 onward with the 1-based Mid$, so the first 30 characters are left to the
' two headers. Each field is then exposed through two properties, a numbered one and a named one,
' that read and write the same list slot, so an assignment through either one shows through the
' other. The constructors set m_TypeElement and m_Len before any padding or slicing, because the
' padding is computed from m_Len.
Partial Public Class cDownload
	Partial Public Class ld_6CVH
		Inherits LigneDownload

		''' <summary>
		''' Appends 25 fields in record order, so list index n-1 holds field 6_CVH_nn, and every
		''' property below depends on that order. A second call appends 25 more fields rather than
		''' replacing the first ones, so the property indexes keep pointing at the first call's
		''' fields. The slices are contiguous: each start is the previous start plus its width, e.g.
		''' 31+5 gives 36 and 36+6 gives 42. The last slice starts at 222 with width 3, so
		''' characters 31 through 224 are read.
		''' </summary>
		Public Sub SetData(data As String)

			' Start 31 leaves columns 1-30 unread here; that is the span the AutoFill constructors
			' fill with spaces for the headers. For types that take a width argument, that width
			' equals the Mid$ length.
			m_lstChamp.Add(New Svar(Mid$(data, 31, 5), 5)) '6_CVH_01
			m_lstChamp.Add(New DT6(Mid$(data, 36, 6))) '6_CVH_02
			m_lstChamp.Add(New DT6(Mid$(data, 42, 6))) '6_CVH_03
			m_lstChamp.Add(New N0(Mid$(data, 48, 3), 3)) '6_CVH_04
			m_lstChamp.Add(New S5(Mid$(data, 51, 10), 10)) '6_CVH_05
			m_lstChamp.Add(New S2(Mid$(data, 61, 12), 12)) '6_CVH_06
			m_lstChamp.Add(New S2(Mid$(data, 73, 12), 12)) '6_CVH_07
			m_lstChamp.Add(New N0(Mid$(data, 85, 2), 2)) '6_CVH_08
			m_lstChamp.Add(New Svar(Mid$(data, 87, 10), 10)) '6_CVH_09
			m_lstChamp.Add(New DT6(Mid$(data, 97, 6))) '6_CVH_10
			m_lstChamp.Add(New N0(Mid$(data, 103, 8), 8)) '6_CVH_11
			m_lstChamp.Add(New Svar(Mid$(data, 111, 5), 5)) '6_CVH_12
			m_lstChamp.Add(New Svar(Mid$(data, 116, 5), 5)) '6_CVH_13
			m_lstChamp.Add(New Svar(Mid$(data, 121, 2), 2)) '6_CVH_14
			m_lstChamp.Add(New Svar(Mid$(data, 123, 2), 2)) '6_CVH_15
			m_lstChamp.Add(New N0(Mid$(data, 125, 3), 3)) '6_CVH_16
			m_lstChamp.Add(New Svar(Mid$(data, 128, 2), 2)) '6_CVH_17
			m_lstChamp.Add(New Svar(Mid$(data, 130, 2), 2)) '6_CVH_18
			m_lstChamp.Add(New Svar(Mid$(data, 132, 2), 2)) '6_CVH_19
			m_lstChamp.Add(New Svar(Mid$(data, 134, 2), 2)) '6_CVH_20
			m_lstChamp.Add(New Svar(Mid$(data, 136, 3), 3)) '6_CVH_21
			m_lstChamp.Add(New YN(Mid$(data, 139, 1))) '6_CVH_22
			m_lstChamp.Add(New Svar(Mid$(data, 140, 10), 10)) '6_CVH_23
			' This 72-character slice, columns 150-221, is the widest field. If data is shorter
			' than its end, Mid$ returns a truncated or empty string for the trailing fields
			' instead of raising an error.
			m_lstChamp.Add(New Svar(Mid$(data, 150, 72), 72)) '6_CVH_24
			m_lstChamp.Add(New N0(Mid$(data, 222, 3), 3)) '6_CVH_25

		End Sub

		''' <summary>
		''' CVH01 and HACOV share slot 0. Every field below has the same kind of numbered/named pair
		''' on one index, so if the order in SetData changes, both properties of each pair must be
		''' moved together.
		''' </summary>
		Public Property CVH01() As Svar
			Get
				Return m_lstChamp(0)
			End Get
			Set(value As Svar)
				m_lstChamp(0) = value
			End Set
		End Property
		Public Property HACOV() As Svar
			Get
				Return m_lstChamp(0)
			End Get
			Set(value As Svar)
				m_lstChamp(0) = value
			End Set
		End Property
		Public Property CVH02() As DT6
			Get
				Return m_lstChamp(1)
			End Get
			Set(value As DT6)
				m_lstChamp(1) = value
			End Set
		End Property
		Public Property EFFDT() As DT6
			Get
				Return m_lstChamp(1)
			End Get
			Set(value As DT6)
				m_lstChamp(1) = value
			End Set
		End Property
		Public Property CVH03() As DT6
			Get
				Return m_lstChamp(2)
			End Get
			Set(value As DT6)
				m_lstChamp(2) = value
			End Set
		End Property
		Public Property EXPDT() As DT6
			Get
				Return m_lstChamp(2)
			End Get
			Set(value As DT6)
				m_lstChamp(2) = value
			End Set
		End Property
		Public Property CVH04() As N0
			Get
				Return m_lstChamp(3)
			End Get
			Set(value As N0)
				m_lstChamp(3) = value
			End Set
		End Property
		Public Property COINS() As N0
			Get
				Return m_lstChamp(3)
			End Get
			Set(value As N0)
				m_lstChamp(3) = value
			End Set
		End Property
		Public Property CVH05() As S5
			Get
				Return m_lstChamp(4)
			End Get
			Set(value As S5)
				m_lstChamp(4) = value
			End Set
		End Property
		Public Property RATE() As S5
			Get
				Return m_lstChamp(4)
			End Get
			Set(value As S5)
				m_lstChamp(4) = value
			End Set
		End Property
		Public Property CVH06() As S2
			Get
				Return m_lstChamp(5)
			End Get
			Set(value As S2)
				m_lstChamp(5) = value
			End Set
		End Property
		Public Property FPREM() As S2
			Get
				Return m_lstChamp(5)
			End Get
			Set(value As S2)
				m_lstChamp(5) = value
			End Set
		End Property
		Public Property CVH07() As S2
			Get
				Return m_lstChamp(6)
			End Get
			Set(value As S2)
				m_lstChamp(6) = value
			End Set
		End Property
		Public Property CPREM() As S2
			Get
				Return m_lstChamp(6)
			End Get
			Set(value As S2)
				m_lstChamp(6) = value
			End Set
		End Property
		Public Property CVH08() As N0
			Get
				Return m_lstChamp(7)
			End Get
			Set(value As N0)
				m_lstChamp(7) = value
			End Set
		End Property
		Public Property OCCUR() As N0
			Get
				Return m_lstChamp(7)
			End Get
			Set(value As N0)
				m_lstChamp(7) = value
			End Set
		End Property
		Public Property CVH09() As Svar
			Get
				Return m_lstChamp(8)
			End Get
			Set(value As Svar)
				m_lstChamp(8) = value
			End Set
		End Property
		Public Property FRMNO() As Svar
			Get
				Return m_lstChamp(8)
			End Get
			Set(value As Svar)
				m_lstChamp(8) = value
			End Set
		End Property
		Public Property CVH10() As DT6
			Get
				Return m_lstChamp(9)
			End Get
			Set(value As DT6)
				m_lstChamp(9) = value
			End Set
		End Property
		Public Property FEDDT() As DT6
			Get
				Return m_lstChamp(9)
			End Get
			Set(value As DT6)
				m_lstChamp(9) = value
			End Set
		End Property
		Public Property CVH11() As N0
			Get
				Return m_lstChamp(10)
			End Get
			Set(value As N0)
				m_lstChamp(10) = value
			End Set
		End Property
		Public Property HALMT() As N0
			Get
				Return m_lstChamp(10)
			End Get
			Set(value As N0)
				m_lstChamp(10) = value
			End Set
		End Property
		Public Property CVH12() As Svar
			Get
				Return m_lstChamp(11)
			End Get
			Set(value As Svar)
				m_lstChamp(11) = value
			End Set
		End Property
		Public Property HADED() As Svar
			Get
				Return m_lstChamp(11)
			End Get
			Set(value As Svar)
				m_lstChamp(11) = value
			End Set
		End Property
		Public Property CVH13() As Svar
			Get
				Return m_lstChamp(12)
			End Get
			Set(value As Svar)
				m_lstChamp(12) = value
			End Set
		End Property
		''' <summary>
		''' HADED_1 maps to slot 12, the field right after HADED's slot 11. DTYPE_1 and TYPOF_1 to
		''' TYPOF_3 follow the same rule of consecutive slots.
		''' </summary>
		Public Property HADED_1() As Svar
			Get
				Return m_lstChamp(12)
			End Get
			Set(value As Svar)
				m_lstChamp(12) = value
			End Set
		End Property
		Public Property CVH14() As Svar
			Get
				Return m_lstChamp(13)
			End Get
			Set(value As Svar)
				m_lstChamp(13) = value
			End Set
		End Property
		Public Property DTYPE() As Svar
			Get
				Return m_lstChamp(13)
			End Get
			Set(value As Svar)
				m_lstChamp(13) = value
			End Set
		End Property
		Public Property CVH15() As Svar
			Get
				Return m_lstChamp(14)
			End Get
			Set(value As Svar)
				m_lstChamp(14) = value
			End Set
		End Property
		Public Property DTYPE_1() As Svar
			Get
				Return m_lstChamp(14)
			End Get
			Set(value As Svar)
				m_lstChamp(14) = value
			End Set
		End Property
		Public Property CVH16() As N0
			Get
				Return m_lstChamp(15)
			End Get
			Set(value As N0)
				m_lstChamp(15) = value
			End Set
		End Property
		Public Property NOMOF() As N0
			Get
				Return m_lstChamp(15)
			End Get
			Set(value As N0)
				m_lstChamp(15) = value
			End Set
		End Property
		Public Property CVH17() As Svar
			Get
				Return m_lstChamp(16)
			End Get
			Set(value As Svar)
				m_lstChamp(16) = value
			End Set
		End Property
		Public Property TYPOF() As Svar
			Get
				Return m_lstChamp(16)
			End Get
			Set(value As Svar)
				m_lstChamp(16) = value
			End Set
		End Property
		Public Property CVH18() As Svar
			Get
				Return m_lstChamp(17)
			End Get
			Set(value As Svar)
				m_lstChamp(17) = value
			End Set
		End Property
		Public Property TYPOF_1() As Svar
			Get
				Return m_lstChamp(17)
			End Get
			Set(value As Svar)
				m_lstChamp(17) = value
			End Set
		End Property
		Public Property CVH19() As Svar
			Get
				Return m_lstChamp(18)
			End Get
			Set(value As Svar)
				m_lstChamp(18) = value
			End Set
		End Property
		Public Property TYPOF_2() As Svar
			Get
				Return m_lstChamp(18)
			End Get
			Set(value As Svar)
				m_lstChamp(18) = value
			End Set
		End Property
		Public Property CVH20() As Svar
			Get
				Return m_lstChamp(19)
			End Get
			Set(value As Svar)
				m_lstChamp(19) = value
			End Set
		End Property
		Public Property TYPOF_3() As Svar
			Get
				Return m_lstChamp(19)
			End Get
			Set(value As Svar)
				m_lstChamp(19) = value
			End Set
		End Property
		Public Property CVH21() As Svar
			Get
				Return m_lstChamp(20)
			End Get
			Set(value As Svar)
				m_lstChamp(20) = value
			End Set
		End Property
		Public Property TERZO() As Svar
			Get
				Return m_lstChamp(20)
			End Get
			Set(value As Svar)
				m_lstChamp(20) = value
			End Set
		End Property
		''' <summary>
		''' Slot 21 is the single character at column 139, the only YN field in this record.
		''' </summary>
		Public Property CVH22() As YN
			Get
				Return m_lstChamp(21)
			End Get
			Set(value As YN)
				m_lstChamp(21) = value
			End Set
		End Property
		Public Property YNIND() As YN
			Get
				Return m_lstChamp(21)
			End Get
			Set(value As YN)
				m_lstChamp(21) = value
			End Set
		End Property
		Public Property CVH23() As Svar
			Get
				Return m_lstChamp(22)
			End Get
			Set(value As Svar)
				m_lstChamp(22) = value
			End Set
		End Property
		Public Property NOVAL() As Svar
			Get
				Return m_lstChamp(22)
			End Get
			Set(value As Svar)
				m_lstChamp(22) = value
			End Set
		End Property
		Public Property CVH24() As Svar
			Get
				Return m_lstChamp(23)
			End Get
			Set(value As Svar)
				m_lstChamp(23) = value
			End Set
		End Property
		Public Property DESCR() As Svar
			Get
				Return m_lstChamp(23)
			End Get
			Set(value As Svar)
				m_lstChamp(23) = value
			End Set
		End Property
		''' <summary>
		''' Slot 24 is the last field. Like every getter here, it only finds an entry once SetData
		''' has added at least 25 fields.
		''' </summary>
		Public Property CVH25() As N0
			Get
				Return m_lstChamp(24)
			End Get
			Set(value As N0)
				m_lstChamp(24) = value
			End Set
		End Property
		Public Property SUBSC() As N0
			Get
				Return m_lstChamp(24)
			End Get
			Set(value As N0)
				m_lstChamp(24) = value
			End Set
		End Property
	End Class
	''' <summary>
	''' Parses a 240-character 6CVL record into 19 typed fields, either from given text or from a
	''' '?'-filled placeholder.
	''' </summary>
	Public Class ld_6CVL
		Inherits LigneDownload
		''' <summary>
		''' With AutoFill False, only the type and length are set and no field list is built.
		''' </summary>
		Public Sub New(Optional AutoFill As Boolean = False)
			' Both values must be set before the AutoFill branch runs, because that branch pads to
			' m_Len.
			m_TypeElement = "6CVL"
			m_Len = 240
			If AutoFill Then
				' Ten spaces go to Entete. The same string, padded to 30 spaces, then goes to
				' SousEntete, so the whole header area is blank.
				Dim data As String = "          "
				Entete.SetData(data)
				data = data.PadRight(30)
				SousEntete.SetData(data)
				' Columns 31-240 are filled with '?', so every Mid$ slice in SetData gets its full
				' width. For example, the 20-character slice at column 40 yields twenty '?'
				' characters.
				data = data.PadRight(m_Len, "?"c)
				SetData(data)
				' This runs after the headers were parsed from blanks and overwrites them, so a
				' placeholder record carries this element's own type and length in its header.
				Entete.GroupDesignator = Me.ElementType
				Entete.GroupLength = Me.ElementLen
			End If
		End Sub
		Public Sub New(data As String)
			m_TypeElement = "6CVL"
			m_Len = 240
			' A wrong length is reported through the modal MsgBox, which waits for the user, but
			' construction still continues.
			If Len(data) <> m_Len Then
				MsgBox("Erreur dans new 6CVL (data<>len)")
				' Only short input is padded with '?'; for example, 200 characters gains 40.
				' Longer input is passed on unchanged, and SetData never reads past column 198.
				If Len(data) < m_Len Then
					data = data.PadRight(m_Len, "?"c)
				End If
			End If
			' All three parsers receive the full string, headers included, in this order. Unlike
			' the AutoFill path, the header's designator and length here come from the text
			' itself.
			Entete.SetData(data)
			SousEntete.SetData(data)
			Me.SetData(data)
		End Sub
		''' <summary>
		''' Appends 19 fields over columns 31-198, laid out contiguously (the last one starts at 191
		''' with width 8). Columns 199-240 are not read. Index n-1 holds field 6_CVL_nn, and a
		''' repeated call appends rather than replaces.
		''' </summary>
		Public Sub SetData(data As String)

			m_lstChamp.Add(New Svar(Mid$(data, 31, 1), 1)) '6_CVL_01
			m_lstChamp.Add(New N0(Mid$(data, 32, 4), 4)) '6_CVL_02
			' DTCY, like DT6 and DT8, gets only the slice and no width argument; here that is 4
			' characters, columns 36-39.
			m_lstChamp.Add(New DTCY(Mid$(data, 36, 4))) '6_CVL_03
			m_lstChamp.Add(New Svar(Mid$(data, 40, 20), 20)) '6_CVL_04
			m_lstChamp.Add(New Svar(Mid$(data, 60, 20), 20)) '6_CVL_05
			m_lstChamp.Add(New Svar(Mid$(data, 80, 20), 20)) '6_CVL_06
			m_lstChamp.Add(New Svar(Mid$(data, 100, 2), 2)) '6_CVL_07
			m_lstChamp.Add(New Svar(Mid$(data, 102, 10), 10)) '6_CVL_08
			m_lstChamp.Add(New Svar(Mid$(data, 112, 1), 1)) '6_CVL_09
			m_lstChamp.Add(New Svar(Mid$(data, 113, 25), 25)) '6_CVL_10
			m_lstChamp.Add(New N0(Mid$(data, 138, 4), 4)) '6_CVL_11
			m_lstChamp.Add(New YN(Mid$(data, 142, 1))) '6_CVL_12
			m_lstChamp.Add(New Svar(Mid$(data, 143, 1), 1)) '6_CVL_13
			' S0 covers columns 144-152 (144+9 = 153), which is exactly where the next field
			' starts.
			m_lstChamp.Add(New S0(Mid$(data, 144, 9), 9)) '6_CVL_14
			m_lstChamp.Add(New Svar(Mid$(data, 153, 2), 2)) '6_CVL_15
			m_lstChamp.Add(New N0(Mid$(data, 155, 3), 3)) '6_CVL_16
			m_lstChamp.Add(New Svar(Mid$(data, 158, 3), 3)) '6_CVL_17
			m_lstChamp.Add(New Svar(Mid$(data, 161, 30), 30)) '6_CVL_18
			m_lstChamp.Add(New DT8(Mid$(data, 191, 8))) '6_CVL_19

		End Sub

		''' <summary>
		''' CVL01 and INDRV share slot 0. As in ld_6CVH, each numbered property and its named twin
		''' must stay on the same index as the order in SetData.
		''' </summary>
		Public Property CVL01() As Svar
			Get
				Return m_lstChamp(0)
			End Get
			Set(value As Svar)
				m_lstChamp(0) = value
			End Set
		End Property
		Public Property INDRV() As Svar
			Get
				Return m_lstChamp(0)
			End Get
			Set(value As Svar)
				m_lstChamp(0) = value
			End Set
		End Property
		Public Property CVL02() As N0
			Get
				Return m_lstChamp(1)
			End Get
			Set(value As N0)
				m_lstChamp(1) = value
			End Set
		End Property
		Public Property FXID4() As N0
			Get
				Return m_lstChamp(1)
			End Get
			Set(value As N0)
				m_lstChamp(1) = value
			End Set
		End Property
		Public Property CVL03() As DTCY
			Get
				Return m_lstChamp(2)
			End Get
			Set(value As DTCY)
				m_lstChamp(2) = value
			End Set
		End Property
		Public Property VEHYR() As DTCY
			Get
				Return m_lstChamp(2)
			End Get
			Set(value As DTCY)
				m_lstChamp(2) = value
			End Set
		End Property
		Public Property CVL04() As Svar
			Get
				Return m_lstChamp(3)
			End Get
			Set(value As Svar)
				m_lstChamp(3) = value
			End Set
		End Property
		Public Property VEHMK() As Svar
			Get
				Return m_lstChamp(3)
			End Get
			Set(value As Svar)
				m_lstChamp(3) = value
			End Set
		End Property
		Public Property CVL05() As Svar
			Get
				Return m_lstChamp(4)
			End Get
			Set(value As Svar)
				m_lstChamp(4) = value
			End Set
		End Property
		Public Property VEHMD() As Svar
			Get
				Return m_lstChamp(4)
			End Get
			Set(value As Svar)
				m_lstChamp(4) = value
			End Set
		End Property
		Public Property CVL06() As Svar
			Get
				Return m_lstChamp(5)
			End Get
			Set(value As Svar)
				m_lstChamp(5) = value
			End Set
		End Property
		Public Property VIN() As Svar
			Get
				Return m_lstChamp(5)
			End Get
			Set(value As Svar)
				m_lstChamp(5) = value
			End Set
		End Property
		Public Property CVL07() As Svar
			Get
				Return m_lstChamp(6)
			End Get
			Set(value As Svar)
				m_lstChamp(6) = value
			End Set
		End Property
		Public Property PROV() As Svar
			Get
				Return m_lstChamp(6)
			End Get
			Set(value As Svar)
				m_lstChamp(6) = value
			End Set
		End Property
		Public Property CVL08() As Svar
			Get
				Return m_lstChamp(7)
			End Get
			Set(value As Svar)
				m_lstChamp(7) = value
			End Set
		End Property
		Public Property REGNO() As Svar
			Get
				Return m_lstChamp(7)
			End Get
			Set(value As Svar)
				m_lstChamp(7) = value
			End Set
		End Property
		Public Property CVL09() As Svar
			Get
				Return m_lstChamp(8)
			End Get
			Set(value As Svar)
				m_lstChamp(8) = value
			End Set
		End Property
		Public Property USECD() As Svar
			Get
				Return m_lstChamp(8)
			End Get
			Set(value As Svar)
				m_lstChamp(8) = value
			End Set
		End Property
		Public Property CVL10() As Svar
			Get
				Return m_lstChamp(9)
			End Get
			Set(value As Svar)
				m_lstChamp(9) = value
			End Set
		End Property
		Public Property WRSEE() As Svar
			Get
				Return m_lstChamp(9)
			End Get
			Set(value As Svar)
				m_lstChamp(9) = value
			End Set
		End Property
		Public Property CVL11() As N0
			Get
				Return m_lstChamp(10)
			End Get
			Set(value As N0)
				m_lstChamp(10) = value
			End Set
		End Property
		Public Property WNSEE() As N0
			Get
				Return m_lstChamp(10)
			End Get
			Set(value As N0)
				m_lstChamp(10) = value
			End Set
		End Property
		''' <summary>
		''' Slot 11 is the one-character YN field at column 142.
		''' </summary>
		Public Property CVL12() As YN
			Get
				Return m_lstChamp(11)
			End Get
			Set(value As YN)
				m_lstChamp(11) = value
			End Set
		End Property
		Public Property VDVBL() As YN
			Get
				Return m_lstChamp(11)
			End Get
			Set(value As YN)
				m_lstChamp(11) = value
			End Set
		End Property
		Public Property CVL13() As Svar
			Get
				Return m_lstChamp(12)
			End Get
			Set(value As Svar)
				m_lstChamp(12) = value
			End Set
		End Property
		Public Property WOPER() As Svar
			Get
				Return m_lstChamp(12)
			End Get
			Set(value As Svar)
				m_lstChamp(12) = value
			End Set
		End Property
		Public Property CVL14() As S0
			Get
				Return m_lstChamp(13)
			End Get
			Set(value As S0)
				m_lstChamp(13) = value
			End Set
		End Property
		''' <summary>
		''' DMAMT reads slot 13, the S0 field built from columns 144-152.
		''' </summary>
		Public Property DMAMT() As S0
			Get
				Return m_lstChamp(13)
			End Get
			Set(value As S0)
				m_lstChamp(13) = value
			End Set
		End Property
		Public Property CVL15() As Svar
			Get
				Return m_lstChamp(14)
			End Get
			Set(value As Svar)
				m_lstChamp(14) = value
			End Set
		End Property
		Public Property TRDVH() As Svar
			Get
				Return m_lstChamp(14)
			End Get
			Set(value As Svar)
				m_lstChamp(14) = value
			End Set
		End Property
		Public Property CVL16() As N0
			Get
				Return m_lstChamp(15)
			End Get
			Set(value As N0)
				m_lstChamp(15) = value
			End Set
		End Property
		Public Property VEHNO() As N0
			Get
				Return m_lstChamp(15)
			End Get
			Set(value As N0)
				m_lstChamp(15) = value
			End Set
		End Property
		Public Property CVL17() As Svar
			Get
				Return m_lstChamp(16)
			End Get
			Set(value As Svar)
				m_lstChamp(16) = value
			End Set
		End Property
		Public Property ZZDEL() As Svar
			Get
				Return m_lstChamp(16)
			End Get
			Set(value As Svar)
				m_lstChamp(16) = value
			End Set
		End Property
		Public Property CVL18() As Svar
			Get
				Return m_lstChamp(17)
			End Get
			Set(value As Svar)
				m_lstChamp(17) = value
			End Set
		End Property
		Public Property VEHDA() As Svar
			Get
				Return m_lstChamp(17)
			End Get
			Set(value As Svar)
				m_lstChamp(17) = value
			End Set
		End Property
		Public Property CVL19() As DT8
			Get
				Return m_lstChamp(18)
			End Get
			Set(value As DT8)
				m_lstChamp(18) = value
			End Set
		End Property
		''' <summary>
		''' Slot 18 is the last field, the DT8 built from columns 191-198.
		''' </summary>
		Public Property WVSDT() As DT8
			Get
				Return m_lstChamp(18)
			End Get
			Set(value As DT8)
				m_lstChamp(18) = value
			End Set
		End Property
	End Class
	Partial Public Class ld_6CVP
		Inherits LigneDownload
		''' <summary>
		''' This follows the same AutoFill sequence as ld_6CVL, but with type 6CVP and length 240:
		''' the headers are written from blanks before SetData, and the group fields are written
		''' after it.
		''' </summary>
		Public Sub New(Optional AutoFill As Boolean = False)
			m_TypeElement = "6CVP"
			m_Len = 240
			' Without AutoFill, the object holds only its type and length, and no fields are
			' added.
			If AutoFill Then
				Dim data As String = "          "
				Entete.SetData(data)
				data = data.PadRight(30)
				SousEntete.SetData(data)
				' This pads to 240 with '?', so every slice SetData takes has content.
				data = data.PadRight(m_Len, "?"c)
				SetData(data)
				' This replaces the designator and length that Entete parsed from blanks with this
				' element's values.
				Entete.GroupDesignator = Me.ElementType
				Entete.GroupLength = Me.ElementLen
			End If
		End Sub
		Public Sub New(data As String)
			m_TypeElement = "6CVP"
			m_Len = 240
			' The length check and the '?' padding match ld_6CVL. The message names 6CVP, so the
			' failing record type can be told apart from 6CVL.
			If Len(data) <> m_Len Then
				MsgBox("Erreur dans new 6CVP (data<>len)")
				If Len(data) < m_Len Then
					data = data.PadRight(m_Len, "?"c)
				End If
			End If
			' The full string, header columns included, goes to each of the three parsers in this
			' order.
			Entete.SetData(data)
			SousEntete.SetData(data)
			Me.SetData(data)
		End Sub
	End Class
End Class
