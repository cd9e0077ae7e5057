Partial Public Class cDownload
    Implements IDisposable

#Region "Elements"

    Partial Public Class ld_5PAD
        Inherits LigneDownload
        '5PAD	League of dependents additional identification
        '    10	1/3	N5	Identification number for each valid dependent
        'DTYCD	11	5	    |	Dependent type code
        'PAD13	12	6-13	|	Dependent date of birth (DOB)
        'POSDT	12	6-13	|	Post dated transaction
        '	...	14-N	|	Additional identification codes & social security number

#Region "Accès aux données"

        ''' <summary>
        ''' DTYCD maps to index 11 of this record's field list. That index must hold an Svar for the
        ''' getter's conversion to work.
        ''' </summary>
        Public Property DTYCD As Svar
            Get
                Return m_lstChamp(11)
            End Get
            Set(value As Svar)
                m_lstChamp(11) = value
            End Set
        End Property

        ''' <summary>
        ''' PAD13 and POSDT both use index 12, so they are one DT8 under two names. Setting POSDT
        ''' replaces what PAD13 returns.
        ''' </summary>
        Public Property PAD13 As DT8
            Get
                Return m_lstChamp(12)
            End Get
            Set(value As DT8)
                m_lstChamp(12) = value
            End Set
        End Property

        ''' <summary>
        ''' This is the same slot as PAD13, so a value read here was also set through that name.
        ''' </summary>
        Public Property POSDT As DT8
            Get
                Return m_lstChamp(12)
            End Get
            Set(value As DT8)
                m_lstChamp(12) = value
            End Set
        End Property

#End Region

    End Class

    Partial Public Class ld_6PAH
        Inherits LigneDownload

        '6PAH	Primary insured/member/subscriber details
        '	...	1-10	1/3	AN	Standard header information
        'PAH01	11-14	4	N4	Field length of 6PAH (this transaction)
        'PAH02	16	5	    |	Supplementary product type code
        'PAH03	17	6	    |	Cert. of insurance mailed to subscriber
        'CERT	17	6	    |	Cert. of insurance mailed to subscriber
        'PAH04	18	7-9	    |	Medical certification monetary | flat rate
        'MNTPC	18	7-9	    |	Medical certification monetary | flat rate
        'PAH05	19-20	10-11	|	Amount of security deposit
        'MANNM	19-20	10-11	|	Amount of security deposit
        'PAH06	21-22	12-13	|	Subscriber rate change information
        'INTPC	21-22	12-13	|	Subscriber rate change information
        'PAH07	23-24	14-15	|	Change to subscriber cont. rate
        'CMTPC	23-24	14-15	|	Change to subscriber cont. rate
        'PAH08	25	16	    |	Insured household employment
        'FRUCD	25	16	    |	Insured household employment
        'PAH09	26-28	17-19	|	Odometer disclosure statement
        'DIS	26-28	17-19	|	Odometer disclosure statement
        'PAH10	29	20	    |	Cross reference to waiver of premium
        'WALLP	29	20	    |	Cross reference to waiver of premium
        'PAH11	30	21	    |	Franchise pro ration
        'FLPR	30	21	    |	Franchise pro ration
        'PAH12	31	22	    |	Attained age indicator
        'ATTP	31	22	    |	Attained age indicator
        'PAH13	32-34	23-25	|	Disability work week hours
        'DISW	32-34	23-25	|	Disability work week hours
        'PAH14	35	26	    |	Group pipeline account number
        'PIPE	35	26	    |	Group pipeline account number
        'PAH15	36	27	    |	Cross reference contribution change
        'CHTPC	36	27	    |	Cross reference contribution change
        'PAH16	37	28	    |	Cross reference contract change
        'CHOT	37	28	    |	Cross reference contract change
        'PAH17	38-40	29-31	|	Cross reference coverage detail change
        'CHCL	38-40	29-31	|	Cross reference coverage detail change
        'PAH18	41-43	32-34	|	Cross reference pipelining change
        'PICL	41-43	32-34	|	Cross reference pipelining change
        'PAH19	44	35	    |	Non-foreign shipment of autos or pipeline
        'NFASH	44	35	    |	Non-foreign shipment of autos or pipeline
        'PAH20	45	36	    |	Increased nominal rating
        'INRCD	45	36	    |	Increased nominal rating
        'PAH21	46-48	37-39	|	Coordination of benefits
        'CORD	46-48	37-39	|	Coordination of benefits
        'PAH22	49	40	    |	Cross reference transaction – pipelining
        'PIPF	49	40	    |	Cross reference transaction – pipelining
        'PAH23	50	41	    |	Cross reference location change indicator
        'LOCCD	50	41	    |	Cross reference location change indicator
        'PAH24	51-53	42-44	|	Cross reference change of pipeline account
        'PIPCL	51-53	42-44	|	Cross reference change of pipeline account
        'PAH25	54-61	45-52	|	INSURED SSN
        'INSDT	54-61	45-52	|	INSURED SSN
        'PAH26	62	53	    |	CLAIM VULNERABILITY INDICATOR
        'VMCLR	62	53	    |	CLAIM VULNERABILITY INDICATOR
        'PAH27	63	54	    |	Correct highest rate indicator
        'CHCRT	63	54	    |	Correct highest rate indicator
        'PAH28	64-66	55-57	|	Number of days to pay fully insured claims (1st argument) (rate state)
        'DIS_1	64-66	55-57	|	Number of days to pay fully insured claims (1st argument) (rate state)
        'PAH29	67-69	58-60	|	Number of days to pay fully insured claims (2nd argument) (contract st)
        'DIS_2	67-69	58-60	|	Number of days to pay fully insured claims (2nd argument) (contract st)
        'PAH30	70-72	61-63	|	Number of days to pay fully insured claims (3rd argument) (Vol. Supp.)
        'DIS_3	70-72	61-63	|	Number of days to pay fully insured claims (3rd argument) (Vol. Supp.)
        'PAH31	73-75	64-66	|	Number of days to pay fully insured claims (4th argument) (Ins. contract)
        'DIS_4	73-75	64-66	|	Number of days to pay fully insured claims (4th argument) (Ins. contract)
        'PAH32	76	67	    |	State health law authorization
        'ASHLD	76	67	    |	State health law authorization
        'PAH33	77	68	    |	American Samoa pipeline
        'ASHPL	77	68	    |	American Samoa pipeline
        'PAH34	78	69	    |	Cross reference record account number changes.
        'OILCD	78	69	    |	Cross reference record account number changes.
        'PAH35	79-82	70-73	|	Change in the year or type of crude oil transported
        'OILYR	79-82	70-73	|	Change in the year or type of crude oil transported
        'PAH36	83	74	    |	Cross reference certificate number
        'CERCD	83	74	    |	Cross reference certificate number
        'PAH37	84	75	    |	Cross reference to hair direction change code
        'HAICD	84	75	    |	Cross reference to hair direction change code
        'PAH38	85-114	76-105	|	Cross reference insured name change
        'INSNM	85-114	76-105	|	Cross reference insured name change
        'PAH39	115-117	106-108	|	Cross reference individual product # (1st argument)
        'DIS_5	115-117	106-108	|	Cross reference individual product # (1st argument)
        'PAH40	118-120	109-111	|	Cross reference individual product # (2nd argument)
        'DIS_6	118-120	109-111	|	Cross reference individual product # (2nd argument)
        'PAH41	121-123	112-114	|	Cross reference individual product # (3rd argument)
        'DIS_7	121-123	112-114	|	Cross reference individual product # (3rd argument)
        'PAH42	124-126	115-117	|	Cross reference individual product # (4th argument)
        'DIS_8	124-126	115-117	|	Cross reference individual product # (4th argument)
        'PAH43	127	118	    |	Cross reference change of number of contributors indicator
        'NTOCC	127	118	    |	Cross reference change of number of contributors indicator
        'PAH44	128	119	    |	Termination processing of dth benefits
        'DTHCD	128	119	    |	Termination processing of dth benefits
        'PAH45	129-132	120-123	|	Date effective at future premium rates
        'CRTDT	129-132	120-123	|	Date effective at future premium rates
        'PAH46	133	124	    |	Vision care conversion
        'VICD	133	124	    |	Vision care conversion
        'PAH47	134-163	125-154	|	Insured employer’s name
        'INMP1	134-163	125-154	|	Insured employer’s name
        '	...	164-N	|	Additional provisions created by the use of special codes above

        Public Sub New(Optional AutoFill As Boolean = False)
            ' The type code and length must be set before anything else, because the padding below
            ' uses m_Len.
            m_TypeElement = "6PAH"
            m_Len = 240
            If AutoFill Then
                ' This builds ten blanks for the header, widens them to 30 blanks for the
                ' subheader, then to 240 with "?" for the fields. SetData therefore sees blanks in
                ' characters 1-30 and "?" in characters 31-240.
                Dim data As String = "          " '10
                Entete.SetData(data)
                data = data.PadRight(30, " "c) '30
                SousEntete.SetData(data)
                data = data.PadRight(m_Len, "?"c)
                Me.SetData(data)
                ' This is done after Entete.SetData, which was given only blanks, so the header's
                ' designator and length come from this record.
                Entete.GroupDesignator = Me.ElementType
                Entete.GroupLength = Me.ElementLen
            End If
        End Sub

        ''' <summary>
        ''' This parses an existing line that is expected to be 240 characters long. Characters 1-30
        ''' feed the header and subheader, and characters 31-240 feed the fields.
        ''' </summary>
        Public Sub New(data As String)
            m_TypeElement = "6PAH"
            m_Len = 240
            ' Any length other than 240 is reported, but only a short line is changed. It is
            ' padded with "?" so every Mid call in SetData gets its full width. For example, a
            ' 200-character line gets 40 "?" added, and the last field, characters 233-240, reads
            ' "????????". A longer line is kept as it is, and nothing after character 240 is ever
            ' read.
            If Len(data) <> m_Len Then
                ' MsgBox is modal, so loading stops until the user closes it. This happens once
                ' for every line of the wrong length.
                MsgBox("Erreur dans new 6PAH (data<>len)")
                ' The padding happens after the message, so the user is told about the line and
                ' parsing still goes ahead with "?" in the missing places.
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            ' The header, subheader and fields all get the same whole line, not slices of it. The
            ' fields in SetData start at character 31.
            Entete.SetData(data)
            SousEntete.SetData(data)
            Me.SetData(data)
        End Sub

        ''' <summary>
        ''' Fields are appended in record order, and their position in m_lstChamp is the only link
        ''' to the accessors below. The first Add is index 0 (PAH01/FXID4) and the fifth is index 4
        ''' (PAH05/MANNM). Inserting, removing or reordering an Add moves every later accessor onto
        ''' a different field. Reading starts at character 31, after the 30 characters that hold the
        ''' header and subheader. Each field begins where the previous one ends: 31 + 4 gives 35 for
        ''' the second field, 35 + 1 gives 36 for the third. The last field, Mid(data, 233, 8), ends
        ''' exactly at character 240. The Mid offsets and widths decide what is read, not the
        ''' positions in the tabular notes. Add only appends, so the list is expected to be empty
        ''' when this runs. If it ran again on the same object, the accessors would still read the
        ''' first set of fields at indexes 0 and up.
        ''' </summary>
        Public Sub SetData(data As String)
            'PAH01	11-14	4	    N4	Field length of 6PAH (this transaction)
            m_lstChamp.Add(New N0(Mid(data, 31, 4), 4))
            'PAH02	16	5	    |	Supplementary product type code
            m_lstChamp.Add(New Svar(Mid(data, 35, 1), 1))
            'PAH03	17	6	    |	Cert. of insurance mailed to subscriber
            m_lstChamp.Add(New YN(Mid(data, 36, 1)))
            'PAH04	18	7-9	    |	Medical certification monetary | flat rate
            m_lstChamp.Add(New Svar(Mid(data, 37, 1), 1))
            'PAH05	19-20	10-11	|	Amount of security deposit
            m_lstChamp.Add(New Svar(Mid(data, 38, 30), 30))
            'PAH06	21-22	12-13	|	Subscriber rate change information
            m_lstChamp.Add(New Svar(Mid(data, 68, 1), 1))
            'PAH07	23-24	14-15	|	Change to subscriber cont. rate
            m_lstChamp.Add(New Svar(Mid(data, 69, 1), 1))
            'PAH08	25	16	    |	Insured household employment
            m_lstChamp.Add(New Svar(Mid(data, 70, 1), 1))
            'PAH09	26-28	17-19	|	Odometer disclosure statement
            m_lstChamp.Add(New N0(Mid(data, 71, 3), 3))
            'PAH10	29	20	    |	Cross reference to waiver of premium
            m_lstChamp.Add(New YN(Mid(data, 74, 1)))
            'PAH11	30	21	    |	Franchise pro ration
            m_lstChamp.Add(New YN(Mid(data, 75, 1)))
            'PAH12	31	22	    |	Attained age indicator
            m_lstChamp.Add(New YN(Mid(data, 76, 1)))
            'PAH13	32-34	23-25	|	Disability work week hours
            m_lstChamp.Add(New N0(Mid(data, 77, 3), 3))
            'PAH14	35	26	    |	Group pipeline account number
            m_lstChamp.Add(New YN(Mid(data, 80, 1)))
            'PAH15	36	27	    |	Cross reference contribution change
            m_lstChamp.Add(New Svar(Mid(data, 81, 1), 1))
            'PAH16	37	28	    |	Cross reference contract change
            m_lstChamp.Add(New YN(Mid(data, 82, 1)))
            'PAH17	38-40	29-31	|	Cross reference coverage detail change
            m_lstChamp.Add(New N0(Mid(data, 83, 2), 2))
            'PAH18	41-43	32-34	|	Cross reference pipelining change
            m_lstChamp.Add(New N0(Mid(data, 85, 2), 2))
            'PAH19	44	35	    |	Non-foreign shipment of autos or pipeline
            m_lstChamp.Add(New YN(Mid(data, 87, 1)))
            'PAH20	45	36	    |	Increased nominal rating
            m_lstChamp.Add(New Svar(Mid(data, 88, 1), 1))
            'PAH21	46-48	37-39	|	Coordination of benefits
            m_lstChamp.Add(New N0(Mid(data, 89, 2), 2))
            'PAH22	49	40	    |	Cross reference transaction – pipelining
            m_lstChamp.Add(New YN(Mid(data, 91, 1)))
            'PAH23	50	41	    |	Cross reference location change indicator
            m_lstChamp.Add(New Svar(Mid(data, 92, 1), 1))
            'PAH24	51-53	42-44	|	Cross reference change of pipeline account
            m_lstChamp.Add(New N0(Mid(data, 93, 3), 3))
            'PAH25	54-61	45-52	|	INSURED SSN
            m_lstChamp.Add(New DT8(Mid(data, 96, 8)))
            'PAH26	62	53	    |	CLAIM VULNERABILITY INDICATOR
            m_lstChamp.Add(New YN(Mid(data, 104, 1)))
            'PAH27	63	54	    |	Correct highest rate indicator
            m_lstChamp.Add(New YN(Mid(data, 105, 1)))
            'PAH28	64-66	55-57	|	Number of days to pay fully insured claims (1st argument) (rate state)
            m_lstChamp.Add(New N0(Mid(data, 106, 3), 3))
            'PAH29	67-69	58-60	|	Number of days to pay fully insured claims (2nd argument) (contract st)
            m_lstChamp.Add(New N0(Mid(data, 109, 3), 3))
            'PAH30	70-72	61-63	|	Number of days to pay fully insured claims (3rd argument) (Vol. Supp.)
            m_lstChamp.Add(New N0(Mid(data, 112, 3), 3))
            'PAH31	73-75	64-66	|	Number of days to pay fully insured claims (4th argument) (Ins. contract)
            m_lstChamp.Add(New N0(Mid(data, 115, 3), 3))
            'PAH32	76	67	    |	State health law authorization
            m_lstChamp.Add(New YN(Mid(data, 118, 1)))
            'PAH33	77	68	    |	American Samoa pipeline
            m_lstChamp.Add(New YN(Mid(data, 119, 1)))
            'PAH34	78	69	    |	Cross reference record account number changes.
            m_lstChamp.Add(New Svar(Mid(data, 120, 1), 1))
            'PAH35	79-82	70-73	|	Change in the year or type of crude oil transported
            m_lstChamp.Add(New DTCY(Mid(data, 121, 4)))
            'PAH36	83	74	    |	Cross reference certificate number
            m_lstChamp.Add(New Svar(Mid(data, 125, 1), 1))
            'PAH37	84	75	    |	Cross reference to hair direction change code
            m_lstChamp.Add(New Svar(Mid(data, 126, 1), 1))
            'PAH38	85-114	76-105	|	Cross reference insured name change
            m_lstChamp.Add(New Svar(Mid(data, 127, 30), 30))
            'PAH39	115-117	106-108	|	Cross reference individual product # (1st argument)
            m_lstChamp.Add(New N0(Mid(data, 157, 3), 3))
            'PAH40	118-120	109-111	|	Cross reference individual product # (2nd argument)
            m_lstChamp.Add(New N0(Mid(data, 160, 3), 3))
            'PAH41	121-123	112-114	|	Cross reference individual product # (3rd argument)
            m_lstChamp.Add(New N0(Mid(data, 163, 3), 3))
            'PAH42	124-126	115-117	|	Cross reference individual product # (4th argument)
            m_lstChamp.Add(New N0(Mid(data, 166, 3), 3))
            'PAH43	127	118	    |	Cross reference change of number of contributors indicator
            m_lstChamp.Add(New N0(Mid(data, 169, 3), 3))
            'PAH44	128	119	    |	Termination processing of dth benefits
            m_lstChamp.Add(New Svar(Mid(data, 172, 1), 1))
            'PAH45	129-132	120-123	|	Date effective at future premium rates
            m_lstChamp.Add(New Svar(Mid(data, 173, 1), 1))
            'PAH46	133	124	    |	Vision care conversion
            m_lstChamp.Add(New DTCY(Mid(data, 174, 4)))
            'PAH47	134-163	125-154	|	Insured employer’s name
            m_lstChamp.Add(New Svar(Mid(data, 178, 1), 1))
            'INMP1	134-163	125-154	|	Insured employer’s name
            m_lstChamp.Add(New DT8(Mid(data, 179, 8)))
            'PAH48	164	    155	    |	Type of credit union leg.
            m_lstChamp.Add(New Svar(Mid(data, 187, 1), 1))
            'PAH49	165-166	156-157	|	Disability increment
            m_lstChamp.Add(New N0(Mid(data, 188, 2), 2))
            'PAH50	167-169	158-160	|	Waiting period for advance notification of lay-offs (fast start)
            m_lstChamp.Add(New N0(Mid(data, 190, 3), 3))
            'PAH51	170-173	161-164	|	Cross ref sch. params, cycles, min.age, benefit level
            m_lstChamp.Add(New N0(Mid(data, 193, 4), 4))
            'CHOCD	174	    165	    |	Change of coverage
            m_lstChamp.Add(New Svar(Mid(data, 197, 1), 1))
            'PAH52	175-178	166-169	|	Cross-ref | change of common effective date
            m_lstChamp.Add(New DTCY(Mid(data, 198, 4)))
            'PAH53	179	    170	    |	Valid health certificate on file, indicator
            m_lstChamp.Add(New YN(Mid(data, 202, 1)))
            'PAH54	180-182	171-173	|	Multi-coverage program (coverage # #1)
            m_lstChamp.Add(New N0(Mid(data, 203, 3), 3))
            'PAH55	183-185	174-176	|	Multi-coverage program (coverage # #2)
            m_lstChamp.Add(New N0(Mid(data, 206, 3), 3))
            'MLTCD	186	    177	    |	Multiple coverage program code
            m_lstChamp.Add(New Svar(Mid(data, 209, 1), 1))
            'PAH56	187-188	178-179	|	Primary ins. cert. of coverage (1st issue) reason
            m_lstChamp.Add(New N0(Mid(data, 210, 2), 2))
            'PAH57	189	    180	    |	Prim. ins. Coverage stop code for pipe. mbr. const
            m_lstChamp.Add(New Svar(Mid(data, 212, 1), 1))
            'PAH58	190	    181	    |	Pipeline commencement date (this transaction)
            m_lstChamp.Add(New Svar(Mid(data, 213, 1), 1))
            'GCOCH	191	    182	    |	Group | entity CNTRT. Change of coverage code
            m_lstChamp.Add(New Svar(Mid(data, 214, 1), 1))
            'PAH59	192	    183	    |	Change of coverage limitations
            m_lstChamp.Add(New YN(Mid(data, 215, 1)))
            'PAH60	193	    184	    |	ERISA vesting
            m_lstChamp.Add(New YN(Mid(data, 216, 1)))
            'PAH61	194	    185	    |	Chiropractor program participation indicator
            m_lstChamp.Add(New YN(Mid(data, 217, 1)))
            'PAH62	195	    186	    |	Payroll deduction indicator
            m_lstChamp.Add(New Svar(Mid(data, 218, 1), 1))
            'PAH63	196	    187	    |	Inclusion of peri-gap coverage
            m_lstChamp.Add(New YN(Mid(data, 219, 1)))
            'PAH64	197-199	188-190	|	New date of joining the fund
            m_lstChamp.Add(New N0(Mid(data, 220, 3), 3))
            'PAH65	200-202	191-193	|	Member’s preferred hospital identification
            m_lstChamp.Add(New N0(Mid(data, 223, 3), 3))
            'PAH66	203-205	194-196	|	Prior joining date
            m_lstChamp.Add(New N0(Mid(data, 226, 3), 3))
            'SSPTS	206	    197	    |	Coverage suspended with points paid & (premium waiver
            m_lstChamp.Add(New YN(Mid(data, 229, 1)))
            'PAH67	207	    198	    |	Point paid benefit start indicator
            m_lstChamp.Add(New YN(Mid(data, 230, 1)))
            'PAH68	208	    199	    |	ERISA audit program change indicator
            m_lstChamp.Add(New YN(Mid(data, 231, 1)))
            'PAH69	209	    200	    |	Require new enrollment on all coverage
            m_lstChamp.Add(New YN(Mid(data, 232, 1)))
            'PAH70	210-217	201-208	|	Expiration date for bereavement benefits
            m_lstChamp.Add(New DT8(Mid(data, 233, 8)))
            'MFNEB	218-240	1-23	|	Mail Form notation
            '	...	241-N	|	Additional account data created by use of special codes above
        End Sub

#Region "Accès aux données"
        ''' <summary>
        ''' PAH01 and FXID4 are two names for index 0, the four-digit N0 at characters 31-34. Each
        ''' pair of properties below shares one index in the same way, in the order SetData adds the
        ''' fields.
        ''' </summary>
        Public Property PAH01 As N0
            Get
                ' This hands back the object stored at index 0 as an N0. The type must match what
                ' SetData added at that index, or the conversion fails.
                Return m_lstChamp(0)
            End Get
            Set(value As N0)
                ' This replaces the object in the slot instead of changing the old one. FXID4 then
                ' returns the new value, while code that still holds the old object keeps the old
                ' value.
                m_lstChamp(0) = value
            End Set
        End Property

        Public Property FXID4 As N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(value As N0)
                m_lstChamp(0) = value
            End Set
        End Property

        ''' <summary>
        ''' Index 1 is a one-character Svar at character 35, shared with PATP.
        ''' </summary>
        Public Property PAH02 As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        Public Property PATP As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property

        ''' <summary>
        ''' Index 2 is the YN at character 36, shared with CERT.
        ''' </summary>
        Public Property PAH03 As YN
            Get
                Return m_lstChamp(2)
            End Get
            Set(value As YN)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property CERT As YN
            Get
                Return m_lstChamp(2)
            End Get
            Set(value As YN)
                m_lstChamp(2) = value
            End Set
        End Property

        Public Property PAH04 As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property

        Public Property MNTPC As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property

        ''' <summary>
        ''' Index 4 is 30 characters of text from characters 38-67, not a number. PAH05 and MANNM
        ''' share it.
        ''' </summary>
        Public Property PAH05 As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property

        Public Property MANNM As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property

        ''' <summary>
        ''' Index 5 is one character at 68, because the 30-character field before it ends at 67.
        ''' </summary>
        Public Property PAH06 As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property

        Public Property INTPC As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property

        Public Property PAH07 As Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property

        Public Property CMTPC As Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property

        Public Property PAH08 As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property

        Public Property FRUCD As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property

        ''' <summary>
        ''' Index 8 is a three-digit N0 at characters 71-73, shared with DIS.
        ''' </summary>
        Public Property PAH09 As N0
            Get
                Return m_lstChamp(8)
            End Get
            Set(value As N0)
                m_lstChamp(8) = value
            End Set
        End Property

        Public Property DIS As N0
            Get
                Return m_lstChamp(8)
            End Get
            Set(value As N0)
                m_lstChamp(8) = value
            End Set
        End Property

        Public Property PAH10 As YN
            Get
                Return m_lstChamp(9)
            End Get
            Set(value As YN)
                m_lstChamp(9) = value
            End Set
        End Property

        Public Property WALLP As YN
            Get
                Return m_lstChamp(9)
            End Get
            Set(value As YN)
                m_lstChamp(9) = value
            End Set
        End Property

        Public Property PAH11 As YN
            Get
                Return m_lstChamp(10)
            End Get
            Set(value As YN)
                m_lstChamp(10) = value
            End Set
        End Property

        Public Property FLPR As YN
            Get
                Return m_lstChamp(10)
            End Get
            Set(value As YN)
                m_lstChamp(10) = value
            End Set
        End Property

        Public Property PAH12 As YN
            Get
                Return m_lstChamp(11)
            End Get
            Set(value As YN)
                m_lstChamp(11) = value
            End Set
        End Property

        Public Property ATTP As YN
            Get
                Return m_lstChamp(11)
            End Get
            Set(value As YN)
                m_lstChamp(11) = value
            End Set
        End Property

        ''' <summary>
        ''' Index 12 is a three-digit N0 at characters 77-79, shared with DISW.
        ''' </summary>
        Public Property PAH13 As N0
            Get
                Return m_lstChamp(12)
            End Get
            Set(value As N0)
                m_lstChamp(12) = value
            End Set
        End Property

        Public Property DISW As N0
            Get
                Return m_lstChamp(12)
            End Get
            Set(value As N0)
                m_lstChamp(12) = value
            End Set
        End Property

        Public Property PAH14 As YN
            Get
                Return m_lstChamp(13)
            End Get
            Set(value As YN)
                m_lstChamp(13) = value
            End Set
        End Property

        Public Property PIPE As YN
            Get
                Return m_lstChamp(13)
            End Get
            Set(value As YN)
                m_lstChamp(13) = value
            End Set
        End Property

        Public Property PAH15 As Svar
            Get
                Return m_lstChamp(14)
            End Get
            Set(value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property

        Public Property CHTPC As Svar
            Get
                Return m_lstChamp(14)
            End Get
            Set(value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property

        Public Property PAH16 As YN
            Get
                Return m_lstChamp(15)
            End Get
            Set(value As YN)
                m_lstChamp(15) = value
            End Set
        End Property

        Public Property CHOT As YN
            Get
                Return m_lstChamp(15)
            End Get
            Set(value As YN)
                m_lstChamp(15) = value
            End Set
        End Property

        ''' <summary>
        ''' Index 16 is a two-digit N0 at characters 83-84, shared with CHCL.
        ''' </summary>
        Public Property PAH17 As N0
            Get
                Return m_lstChamp(16)
            End Get
            Set(value As N0)
                m_lstChamp(16) = value
            End Set
        End Property

        Public Property CHCL As N0
            Get
                Return m_lstChamp(16)
            End Get
            Set(value As N0)
                m_lstChamp(16) = value
            End Set
        End Property

        ''' <summary>
        ''' Index 17 is a two-digit N0 at characters 85-86, shared with PICL.
        ''' </summary>
        Public Property PAH18 As N0
            Get
                Return m_lstChamp(17)
            End Get
            Set(value As N0)
                m_lstChamp(17) = value
            End Set
        End Property

        Public Property PICL As N0
            Get
                Return m_lstChamp(17)
            End Get
            Set(value As N0)
                m_lstChamp(17) = value
            End Set
        End Property

        Public Property PAH19 As YN
            Get
                Return m_lstChamp(18)
            End Get
            Set(value As YN)
                m_lstChamp(18) = value
            End Set
        End Property

        Public Property NFASH As YN
            Get
                Return m_lstChamp(18)
            End Get
            Set(value As YN)
                m_lstChamp(18) = value
            End Set
        End Property

        Public Property PAH20 As Svar
            Get
                Return m_lstChamp(19)
            End Get
            Set(value As Svar)
                m_lstChamp(19) = value
            End Set
        End Property

        Public Property INRCD As Svar
            Get
                Return m_lstChamp(19)
            End Get
            Set(value As Svar)
                m_lstChamp(19) = value
            End Set
        End Property

        ''' <summary>
        ''' Index 20 is a two-digit N0 at characters 89-90, shared with CORD.
        ''' </summary>
        Public Property PAH21 As N0
            Get
                Return m_lstChamp(20)
            End Get
            Set(value As N0)
                m_lstChamp(20) = value
            End Set
        End Property

        Public Property CORD As N0
            Get
                Return m_lstChamp(20)
            End Get
            Set(value As N0)
                m_lstChamp(20) = value
            End Set
        End Property

        Public Property PAH22 As YN
            Get
                Return m_lstChamp(21)
            End Get
            Set(value As YN)
                m_lstChamp(21) = value
            End Set
        End Property

        Public Property PIPF As YN
            Get
                Return m_lstChamp(21)
            End Get
            Set(value As YN)
                m_lstChamp(21) = value
            End Set
        End Property

        Public Property PAH23 As Svar
            Get
                Return m_lstChamp(22)
            End Get
            Set(value As Svar)
                m_lstChamp(22) = value
            End Set
        End Property

        Public Property LOCCD As Svar
            Get
                Return m_lstChamp(22)
            End Get
            Set(value As Svar)
                m_lstChamp(22) = value
            End Set
        End Property

        ''' <summary>
        ''' Index 23 is a three-digit N0 at characters 93-95, shared with PIPCL.
        ''' </summary>
        Public Property PAH24 As N0
            Get
                Return m_lstChamp(23)
            End Get
            Set(value As N0)
                m_lstChamp(23) = value
            End Set
        End Property

        Public Property PIPCL As N0
            Get
                Return m_lstChamp(23)
            End Get
            Set(value As N0)
                m_lstChamp(23) = value
            End Set
        End Property

        ''' <summary>
        ''' Index 24 is a DT8 built from the eight characters 96-103, shared with INSDT.
        ''' </summary>
        Public Property PAH25 As DT8
            Get
                Return m_lstChamp(24)
            End Get
            Set(value As DT8)
                m_lstChamp(24) = value
            End Set
        End Property

        Public Property INSDT As DT8
            Get
                Return m_lstChamp(24)
            End Get
            Set(value As DT8)
                m_lstChamp(24) = value
            End Set
        End Property

        Public Property PAH26 As YN
            Get
                Return m_lstChamp(25)
            End Get
            Set(value As YN)
                m_lstChamp(25) = value
            End Set
        End Property

        Public Property VMCLR As YN
            Get
                Return m_lstChamp(25)
            End Get
            Set(value As YN)
                m_lstChamp(25) = value
            End Set
        End Property

        Public Property PAH27 As YN
            Get
                Return m_lstChamp(26)
            End Get
            Set(value As YN)
                m_lstChamp(26) = value
            End Set
        End Property

        Public Property CHCRT As YN
            Get
                Return m_lstChamp(26)
            End Get
            Set(value As YN)
                m_lstChamp(26) = value
            End Set
        End Property

        ''' <summary>
        ''' Indexes 27 to 30 are four three-digit N0 fields in a row, at 106, 109, 112 and 115. Each
        ''' one has a DIS_ alias.
        ''' </summary>
        Public Property PAH28 As N0
            Get
                Return m_lstChamp(27)
            End Get
            Set(value As N0)
                m_lstChamp(27) = value
            End Set
        End Property

        Public Property DIS_1 As N0
            Get
                Return m_lstChamp(27)
            End Get
            Set(value As N0)
                m_lstChamp(27) = value
            End Set
        End Property

        Public Property PAH29 As N0
            Get
                Return m_lstChamp(28)
            End Get
            Set(value As N0)
                m_lstChamp(28) = value
            End Set
        End Property

        Public Property DIS_2 As N0
            Get
                Return m_lstChamp(28)
            End Get
            Set(value As N0)
                m_lstChamp(28) = value
            End Set
        End Property

        Public Property PAH30 As N0
            Get
                Return m_lstChamp(29)
            End Get
            Set(value As N0)
                m_lstChamp(29) = value
            End Set
        End Property

        Public Property DIS_3 As N0
            Get
                Return m_lstChamp(29)
            End Get
            Set(value As N0)
                m_lstChamp(29) = value
            End Set
        End Property

        Public Property PAH31 As N0
            Get
                Return m_lstChamp(30)
            End Get
            Set(value As N0)
                m_lstChamp(30) = value
            End Set
        End Property

        Public Property DIS_4 As N0
            Get
                Return m_lstChamp(30)
            End Get
            Set(value As N0)
                m_lstChamp(30) = value
            End Set
        End Property

        Public Property PAH32 As YN
            Get
                Return m_lstChamp(31)
            End Get
            Set(value As YN)
                m_lstChamp(31) = value
            End Set
        End Property

        Public Property ASHLD As YN
            Get
                Return m_lstChamp(31)
            End Get
            Set(value As YN)
                m_lstChamp(31) = value
            End Set
        End Property

        Public Property PAH33 As YN
            Get
                Return m_lstChamp(32)
            End Get
            Set(value As YN)
                m_lstChamp(32) = value
            End Set
        End Property

        Public Property ASHPL As YN
            Get
                Return m_lstChamp(32)
            End Get
            Set(value As YN)
                m_lstChamp(32) = value
            End Set
        End Property

        Public Property PAH34 As Svar
            Get
                Return m_lstChamp(33)
            End Get
            Set(value As Svar)
                m_lstChamp(33) = value
            End Set
        End Property

        Public Property OILCD As Svar
            Get
                Return m_lstChamp(33)
            End Get
            Set(value As Svar)
                m_lstChamp(33) = value
            End Set
        End Property

        ''' <summary>
        ''' Index 34 is a DTCY built from the four characters 121-124, shared with OILYR.
        ''' </summary>
        Public Property PAH35 As DTCY
            Get
                Return m_lstChamp(34)
            End Get
            Set(value As DTCY)
                m_lstChamp(34) = value
            End Set
        End Property

        Public Property OILYR As DTCY
            Get
                Return m_lstChamp(34)
            End Get
            Set(value As DTCY)
                m_lstChamp(34) = value
            End Set
        End Property

        Public Property PAH36 As Svar
            Get
                Return m_lstChamp(35)
            End Get
            Set(value As Svar)
                m_lstChamp(35) = value
            End Set
        End Property

        Public Property CERCD As Svar
            Get
                Return m_lstChamp(35)
            End Get
            Set(value As Svar)
                m_lstChamp(35) = value
            End Set
        End Property

        Public Property PAH37 As Svar
            Get
                Return m_lstChamp(36)
            End Get
            Set(value As Svar)
                m_lstChamp(36) = value
            End Set
        End Property

        Public Property HAICD As Svar
            Get
                Return m_lstChamp(36)
            End Get
            Set(value As Svar)
                m_lstChamp(36) = value
            End Set
        End Property

        ''' <summary>
        ''' Index 37 is 30 characters of text at characters 127-156, shared with INSNM.
        ''' </summary>
        Public Property PAH38 As Svar
            Get
                Return m_lstChamp(37)
            End Get
            Set(value As Svar)
                m_lstChamp(37) = value
            End Set
        End Property

        Public Property INSNM As Svar
            Get
                Return m_lstChamp(37)
            End Get
            Set(value As Svar)
                m_lstChamp(37) = value
            End Set
        End Property

        ''' <summary>
        ''' Indexes 38 to 41 are four three-digit N0 fields at 157, 160, 163 and 166. Each one has a
        ''' DIS_ alias numbered 5 to 8.
        ''' </summary>
        Public Property PAH39 As N0
            Get
                Return m_lstChamp(38)
            End Get
            Set(value As N0)
                m_lstChamp(38) = value
            End Set
        End Property

        Public Property DIS_5 As N0
            Get
                Return m_lstChamp(38)
            End Get
            Set(value As N0)
                m_lstChamp(38) = value
            End Set
        End Property

        Public Property PAH40 As N0
            Get
                Return m_lstChamp(39)
            End Get
            Set(value As N0)
                m_lstChamp(39) = value
            End Set
        End Property

        Public Property DIS_6 As N0
            Get
                Return m_lstChamp(39)
            End Get
            Set(value As N0)
                m_lstChamp(39) = value
            End Set
        End Property

        Public Property PAH41 As N0
            Get
                Return m_lstChamp(40)
            End Get
            Set(value As N0)
                m_lstChamp(40) = value
            End Set
        End Property

        Public Property DIS_7 As N0
            Get
                Return m_lstChamp(40)
            End Get
            Set(value As N0)
                m_lstChamp(40) = value
            End Set
        End Property

        ''' <summary>
        ''' Index 41 reads characters 166-168. It is the highest index any accessor here reaches.
        ''' </summary>
        Public Property PAH42 As N0
            Get
                Return m_lstChamp(41)
            End Get
            Set(value As N0)
                m_lstChamp(41) = value
            End Set
        End Property

        Public Property DIS_8 As N0
            Get
                Return m_lstChamp(41)
            End Get
            Set(value As N0)
                m_lstChamp(41) = value
            End Set
        End Property

#End Region

    End Class

#End Region


End Class
