' Gives typed, named access to the fields of two fixed-width download record types, whose parsed
' values live in the inherited list m_lstChamp. For the 9SAV record, a constructor either builds a
' blank 240-character line or takes a received one, padding a short line with "?". It then passes
' that line to the header, the sub-header and SetData, in that order. SetData cuts positions 31 to
' 240 into 43 typed field objects and appends them in record order. Each property reads or
' replaces the list element at a fixed index. Most slots have two names, a numbered SAV name and a
' mnemonic one, so writing through either name changes the same field.
Partial Public Class cDownload
    Implements IDisposable


    Partial Class ld_6SAV
        Inherits LigneDownload

        ''' <summary>
        ''' Slot 30 has only this one name. From slot 31 on, each slot gets both a SAVnn property
        ''' and a second property that reads and writes the same list element.
        ''' </summary>
        Property DRPCT_1() As N0
            Get
                Return m_lstChamp(30)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(30) = Value
            End Set
        End Property

        ''' <summary>
        ''' SAV31 and FXID4_3 share slot 31, so assigning through FXID4_3 replaces the object that
        ''' SAV31 then returns, and the reverse.
        ''' </summary>
        Property SAV31() As N0
            Get
                Return m_lstChamp(31)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(31) = Value
            End Set
        End Property
        ''' <summary>
        ''' FXID4_3, FXID4_4 and FXID4_5 sit on the odd slots 31, 33 and 35. DRPCT_2, DRPCT_3 and
        ''' DRPCT_4 sit on the even slots 32, 34 and 36 between them, so the two series alternate.
        ''' </summary>
        Property FXID4_3() As N0
            Get
                Return m_lstChamp(31)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(31) = Value
            End Set
        End Property

        Property SAV32() As N0
            Get
                Return m_lstChamp(32)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(32) = Value
            End Set
        End Property
        ''' <summary>
        ''' Same element as SAV32. The setter swaps the whole N0 object in the list, so any other
        ''' reference to the old object is no longer what this slot holds.
        ''' </summary>
        Property DRPCT_2() As N0
            Get
                Return m_lstChamp(32)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(32) = Value
            End Set
        End Property

        Property SAV33() As N0
            Get
                Return m_lstChamp(33)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(33) = Value
            End Set
        End Property
        Property FXID4_4() As N0
            Get
                Return m_lstChamp(33)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(33) = Value
            End Set
        End Property

        Property SAV34() As N0
            Get
                Return m_lstChamp(34)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(34) = Value
            End Set
        End Property
        Property DRPCT_3() As N0
            Get
                Return m_lstChamp(34)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(34) = Value
            End Set
        End Property

        Property SAV35() As N0
            Get
                Return m_lstChamp(35)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(35) = Value
            End Set
        End Property
        Property FXID4_5() As N0
            Get
                Return m_lstChamp(35)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(35) = Value
            End Set
        End Property

        Property SAV36() As N0
            Get
                Return m_lstChamp(36)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(36) = Value
            End Set
        End Property
        Property DRPCT_4() As N0
            Get
                Return m_lstChamp(36)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(36) = Value
            End Set
        End Property

        ''' <summary>
        ''' Slot 37 is the first Svar slot here, after the run of N0 slots 30 to 36. The getter and
        ''' setter are typed to match, so a caller assigning here passes a Svar, not an N0.
        ''' </summary>
        Property SAV37() As Svar
            Get
                Return m_lstChamp(37)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(37) = Value
            End Set
        End Property
        Property PLEBU() As Svar
            Get
                Return m_lstChamp(37)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(37) = Value
            End Set
        End Property

        ''' <summary>
        ''' Slots 38 and 39 go back to N0, exposed as SAV38/DISCO and SAV39/DISAN.
        ''' </summary>
        Property SAV38() As N0
            Get
                Return m_lstChamp(38)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(38) = Value
            End Set
        End Property
        Property DISCO() As N0
            Get
                Return m_lstChamp(38)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(38) = Value
            End Set
        End Property

        Property SAV39() As N0
            Get
                Return m_lstChamp(39)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(39) = Value
            End Set
        End Property
        ''' <summary>
        ''' This DISAN is slot 39 of this record. The DISAN in the 9SAV class is a different
        ''' property on that record's slot 2, and the two do not affect each other.
        ''' </summary>
        Property DISAN() As N0
            Get
                Return m_lstChamp(39)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(39) = Value
            End Set
        End Property

        ''' <summary>
        ''' Slots 40 to 44 form a run of five YN flags, each exposed under two names.
        ''' </summary>
        Property SAV40() As YN
            Get
                Return m_lstChamp(40)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(40) = Value
            End Set
        End Property
        Property GOODS() As YN
            Get
                Return m_lstChamp(40)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(40) = Value
            End Set
        End Property

        Property SAV41() As YN
            Get
                Return m_lstChamp(41)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(41) = Value
            End Set
        End Property
        Property RENT() As YN
            Get
                Return m_lstChamp(41)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(41) = Value
            End Set
        End Property

        Property SAV42() As YN
            Get
                Return m_lstChamp(42)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(42) = Value
            End Set
        End Property
        Property CARRY() As YN
            Get
                Return m_lstChamp(42)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(42) = Value
            End Set
        End Property

        Property SAV43() As YN
            Get
                Return m_lstChamp(43)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(43) = Value
            End Set
        End Property
        Property EXPLO() As YN
            Get
                Return m_lstChamp(43)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(43) = Value
            End Set
        End Property

        Property SAV44() As YN
            Get
                Return m_lstChamp(44)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(44) = Value
            End Set
        End Property
        Property CARUE() As YN
            Get
                Return m_lstChamp(44)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(44) = Value
            End Set
        End Property

        ''' <summary>
        ''' Slot 45 is an N0 reachable as SAV45 or NOPAS. It sits between the YN run and the Svar
        ''' slots 46 and 47.
        ''' </summary>
        Property SAV45() As N0
            Get
                Return m_lstChamp(45)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(45) = Value
            End Set
        End Property

        Property NOPAS() As N0
            Get
                Return m_lstChamp(45)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(45) = Value
            End Set
        End Property

        Property SAV46() As Svar
            Get
                Return m_lstChamp(46)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(46) = Value
            End Set
        End Property
        Property ZZDEL() As Svar
            Get
                Return m_lstChamp(46)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(46) = Value
            End Set
        End Property

        Property SAV47() As Svar
            Get
                Return m_lstChamp(47)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(47) = Value
            End Set
        End Property
        Property POWER() As Svar
            Get
                Return m_lstChamp(47)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(47) = Value
            End Set
        End Property

        Property SAV48() As YN
            Get
                Return m_lstChamp(48)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(48) = Value
            End Set
        End Property
        Property MODIN() As YN
            Get
                Return m_lstChamp(48)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(48) = Value
            End Set
        End Property

        ''' <summary>
        ''' Slot 49 is the only S0 slot in this class. VAMOD reads and writes the same object.
        ''' </summary>
        Property SAV49() As S0
            Get
                Return m_lstChamp(49)
            End Get
            Set(ByVal Value As S0)
                m_lstChamp(49) = Value
            End Set
        End Property
        Property VAMOD() As S0
            Get
                Return m_lstChamp(49)
            End Get
            Set(ByVal Value As S0)
                m_lstChamp(49) = Value
            End Set
        End Property

        Property SAV50() As YN
            Get
                Return m_lstChamp(50)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(50) = Value
            End Set
        End Property
        Property EXREP() As YN
            Get
                Return m_lstChamp(50)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(50) = Value
            End Set
        End Property

        Property SAV51() As YN
            Get
                Return m_lstChamp(51)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(51) = Value
            End Set
        End Property
        Property MULTI() As YN
            Get
                Return m_lstChamp(51)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(51) = Value
            End Set
        End Property

        Property SAV52() As YN
            Get
                Return m_lstChamp(52)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(52) = Value
            End Set
        End Property
        Property PREDE() As YN
            Get
                Return m_lstChamp(52)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(52) = Value
            End Set
        End Property

        ''' <summary>
        ''' Slot 53 is the only S2 slot in this class, shared by SAV53 and TX.
        ''' </summary>
        Property SAV53() As S2
            Get
                Return m_lstChamp(53)
            End Get
            Set(ByVal Value As S2)
                m_lstChamp(53) = Value
            End Set
        End Property
        Property TX() As S2
            Get
                Return m_lstChamp(53)
            End Get
            Set(ByVal Value As S2)
                m_lstChamp(53) = Value
            End Set
        End Property

        Property SAV54() As Svar
            Get
                Return m_lstChamp(54)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(54) = Value
            End Set
        End Property
        Property RAPL() As Svar
            Get
                Return m_lstChamp(54)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(54) = Value
            End Set
        End Property

        Property SAV55() As Svar
            Get
                Return m_lstChamp(55)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(55) = Value
            End Set
        End Property
        Property DRTPD() As Svar
            Get
                Return m_lstChamp(55)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(55) = Value
            End Set
        End Property

        Property SAV56() As Svar
            Get
                Return m_lstChamp(56)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(56) = Value
            End Set
        End Property
        Property DRAB() As Svar
            Get
                Return m_lstChamp(56)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(56) = Value
            End Set
        End Property

        ''' <summary>
        ''' Slot 57 is the only N1 slot in this class, shared by SAV57 and VEHLN.
        ''' </summary>
        Property SAV57() As N1
            Get
                Return m_lstChamp(57)
            End Get
            Set(ByVal Value As N1)
                m_lstChamp(57) = Value
            End Set
        End Property
        Property VEHLN() As N1
            Get
                Return m_lstChamp(57)
            End Get
            Set(ByVal Value As N1)
                m_lstChamp(57) = Value
            End Set
        End Property

        Property SAV58() As N0
            Get
                Return m_lstChamp(58)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(58) = Value
            End Set
        End Property
        ''' <summary>
        ''' Slot 58 is the highest index this class touches. With FXID4_3 to FXID4_5 on slots 31, 33
        ''' and 35, it completes the FXID4 series here.
        ''' </summary>
        Property FXID4_6() As N0
            Get
                Return m_lstChamp(58)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(58) = Value
            End Set
        End Property

    End Class 'ld_6SAV

    ''' <summary>
    ''' 9SAV
    ''' </summary>
    Partial Class ld_9SAV
        Inherits LigneDownload

        ''' <summary>
        ''' With AutoFill False, this constructor only records the type code and the length, and
        ''' adds nothing to m_lstChamp itself. SetData has to run before the indexed properties can
        ''' find their fields.
        ''' </summary>
        Sub New(Optional ByVal AutoFill As Boolean = False)

            ' The type code and length are set before anything else because m_Len drives the
            ' padding below and the length check in the other constructor.
            m_TypeElement = "9SAV"
            m_Len = 240

            If AutoFill Then
                ' The blank line is built in three widening steps. It starts as 10 spaces for the
                ' header, grows to 30 spaces for the sub-header, then grows to 240 characters for
                ' the body.
                Dim tempo As String = New String(" ", 10)

                'construit l'entête
                Me.Entete.SetData(tempo)

                'construit le reste
                tempo = tempo.PadRight(30, " ")
                ' PadRight keeps the first 10 spaces and adds 20 more, so the sub-header also
                ' receives only blanks.
                Me.SousEntete.SetData(tempo)

                ' PadRight only appends, so positions 1 to 30 stay spaces. Positions 31 to 240,
                ' the 210 characters SetData reads, all become "?". For example, the field at
                ' 31-32 becomes "??" and the DT8 at 77-84 becomes "????????".
                tempo = tempo.PadRight(m_Len, "?")
                SetData(tempo)

                ' The group designator and length are assigned after the header has been filled
                ' from blanks, so the header ends up carrying this record's type and length in
                ' place of spaces.
                Me.Entete.GroupDesignator = ElementType
                Me.Entete.GroupLength = ElementLen
            End If

        End Sub

        ''' <summary>
        ''' Parses a received line. The type code and length are set first because the check below
        ''' compares against m_Len.
        ''' </summary>
        Sub New(ByVal data As String)

            m_TypeElement = "9SAV"
            m_Len = 240

            ' Any length other than 240 triggers the message. Only a shorter line is changed; a
            ' longer one is kept as is.
            If Len(data) <> m_Len Then
                ' MsgBox shows a dialog and then returns, and construction goes on with the same
                ' data. A wrong length is reported, not refused.
                MsgBox("Erreur dans new 9SAV (data<>len)")
                If Len(data) < m_Len Then
                    ' A short line is padded with "?" up to 240. For example, a 200-character line
                    ' gets 40 "?" appended, so every field from position 201 onward is read as "?"
                    ' characters rather than an empty string.
                    data = data.PadRight(m_Len, "?")
                End If
            End If

            'divise l'entete et le contenu
            Me.Entete.SetData(data)
            ' The header, the sub-header and SetData each receive the whole line rather than a
            ' slice. This class's SetData reads only positions 31 to 240, so characters past 240
            ' in a long line are never read by it.
            Me.SousEntete.SetData(data)
            Me.SetData(data)

        End Sub

        ''' <summary>
        ''' Reads fixed positions with Mid, which counts from 1. The ranges are contiguous from 31
        ''' to 240, each starting where the previous one ended. Each field is appended with Add, so
        ''' the property indices 0 to 26 line up with this order only when the list starts empty. A
        ''' second call would append another 43 fields after the first set.
        ''' </summary>
        Sub SetData(ByVal data As String)

            ' Index 0, positions 31-32: the first byte after the 30 header characters.
            Me.m_lstChamp.Add(New Svar(Mid(data, 31, 2), 2))
            ' Index 1 is an N0 over 33-35, and index 2 is a six-character N0 over 36-41.
            Me.m_lstChamp.Add(New N0(Mid(data, 33, 3), 3))
            Me.m_lstChamp.Add(New N0(Mid(data, 36, 6), 6))
            ' Indices 3 to 10 cover 42 to 54 with one- and two-character Svar fields: 42, 43,
            ' 44-45, 46-47, 48-49, 50-51, 52-53 and 54.
            Me.m_lstChamp.Add(New Svar(Mid(data, 42, 1), 1))
            Me.m_lstChamp.Add(New Svar(Mid(data, 43, 1), 1))
            Me.m_lstChamp.Add(New Svar(Mid(data, 44, 2), 2))
            Me.m_lstChamp.Add(New Svar(Mid(data, 46, 2), 2))
            Me.m_lstChamp.Add(New Svar(Mid(data, 48, 2), 2))
            Me.m_lstChamp.Add(New Svar(Mid(data, 50, 2), 2))
            Me.m_lstChamp.Add(New Svar(Mid(data, 52, 2), 2))
            Me.m_lstChamp.Add(New Svar(Mid(data, 54, 1), 1))
            ' Index 11 is eight characters, 55-62. It is followed by two two-character fields at
            ' 63-64 and 65-66 (indices 12 and 13).
            Me.m_lstChamp.Add(New Svar(Mid(data, 55, 8), 8))
            Me.m_lstChamp.Add(New Svar(Mid(data, 63, 2), 2))
            Me.m_lstChamp.Add(New Svar(Mid(data, 65, 2), 2))
            ' Index 14 is the only N1 here, three characters at 67-69.
            Me.m_lstChamp.Add(New N1(Mid(data, 67, 3), 3))
            Me.m_lstChamp.Add(New Svar(Mid(data, 70, 1), 1))
            Me.m_lstChamp.Add(New Svar(Mid(data, 71, 6), 6))
            ' DT8 and YN take no width argument. Their widths, 8 and 1, show only through the
            ' positions: the next field starts at 85, right after 77 + 8.
            Me.m_lstChamp.Add(New DT8(Mid(data, 77, 8)))

            Me.m_lstChamp.Add(New YN(Mid(data, 85, 1)))

            ' Index 19 is ten characters, 86-95, ending just before the SAV block that starts at
            ' 96.
            Me.m_lstChamp.Add(New Svar(Mid(data, 86, 10), 10))

            '  Champs SAV 
            Me.m_lstChamp.Add(New Svar(Mid(data, 96, 2), 2))

            Me.m_lstChamp.Add(New Svar(Mid(data, 98, 2), 2))

            Me.m_lstChamp.Add(New Svar(Mid(data, 100, 2), 2))

            ' Indices 23 and 24 are four-character N0 fields at 102-105 and 106-109.
            Me.m_lstChamp.Add(New N0(Mid(data, 102, 4), 4))

            Me.m_lstChamp.Add(New N0(Mid(data, 106, 4), 4))

            '1 bool
            Me.m_lstChamp.Add(New YN(Mid(data, 110, 1)))

            '1 N0 en remplacement de ANZAHL (nb de SAV suivants)
            Me.m_lstChamp.Add(New N0(Mid(data, 111, 3), 3))

            ' Index 27 is the widest field, 100 characters from 114 to 213.
            Me.m_lstChamp.Add(New Svar(Mid(data, 114, 100), 100))

            ' Index 28 is a YN at 214. It is followed by six one-character Svar fields at 215 to
            ' 220 (indices 29 to 34), then an eight-character field at 221-228 (index 35).
            Me.m_lstChamp.Add(New YN(Mid(data, 214, 1)))
            Me.m_lstChamp.Add(New Svar(Mid(data, 215, 1), 1))
            Me.m_lstChamp.Add(New Svar(Mid(data, 216, 1), 1))
            Me.m_lstChamp.Add(New Svar(Mid(data, 217, 1), 1))
            Me.m_lstChamp.Add(New Svar(Mid(data, 218, 1), 1))
            Me.m_lstChamp.Add(New Svar(Mid(data, 219, 1), 1))
            Me.m_lstChamp.Add(New Svar(Mid(data, 220, 1), 1))
            Me.m_lstChamp.Add(New Svar(Mid(data, 221, 8), 8))

            ' Indices 36 to 39 are two-character fields at 229-230, 231-232, 233-234 and 235-236.
            Me.m_lstChamp.Add(New Svar(Mid(data, 229, 2), 2))
            Me.m_lstChamp.Add(New Svar(Mid(data, 231, 2), 2))
            Me.m_lstChamp.Add(New Svar(Mid(data, 233, 2), 2))
            Me.m_lstChamp.Add(New Svar(Mid(data, 235, 2), 2))
            Me.m_lstChamp.Add(New YN(Mid(data, 237, 1)))
            ' Index 41 is a two-character N0 at 238-239. Index 42 takes the last character, 240,
            ' so the parse ends exactly at m_Len.
            Me.m_lstChamp.Add(New N0(Mid(data, 238, 2), 2))
            Me.m_lstChamp.Add(New Svar(Mid(data, 240, 1), 1))

        End Sub

        ''' <summary>
        ''' Index 0 is the Svar built from positions 31-32. Each property type in this class matches
        ''' the object SetData adds at its index.
        ''' </summary>
        Property SAV61() As Svar
            Get
                Return Me.m_lstChamp(0)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(0) = Value
            End Set
        End Property
        Property PROV() As Svar
            Get
                Return Me.m_lstChamp(0)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(0) = Value
            End Set
        End Property


        ''' <summary>
        ''' Index 1 is the N0 parsed from the three characters at 33-35.
        ''' </summary>
        Property SAV62() As N0
            Get
                Return Me.m_lstChamp(1)
            End Get
            Set(ByVal Value As N0)
                Me.m_lstChamp(1) = Value
            End Set
        End Property
        Property POUT1() As N0
            Get
                Return Me.m_lstChamp(1)
            End Get
            Set(ByVal Value As N0)
                Me.m_lstChamp(1) = Value
            End Set
        End Property


        ''' <summary>
        ''' Index 2 is the six-character N0 at 36-41.
        ''' </summary>
        Property SAV63() As N0
            Get
                Return Me.m_lstChamp(2)
            End Get
            Set(ByVal Value As N0)
                Me.m_lstChamp(2) = Value
            End Set
        End Property
        Property DISAN() As N0
            Get
                Return Me.m_lstChamp(2)
            End Get
            Set(ByVal Value As N0)
                Me.m_lstChamp(2) = Value
            End Set
        End Property


        ''' <summary>
        ''' Indices 3 and 4 are single characters at 42 and 43, exposed as VSBCD and DECTP.
        ''' </summary>
        Property SAV64() As Svar
            Get
                Return Me.m_lstChamp(3)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(3) = Value
            End Set
        End Property
        Property VSBCD() As Svar
            Get
                Return Me.m_lstChamp(3)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(3) = Value
            End Set
        End Property


        Property SAV65() As Svar
            Get
                Return Me.m_lstChamp(4)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(4) = Value
            End Set
        End Property
        Property DECTP() As Svar
            Get
                Return Me.m_lstChamp(4)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(4) = Value
            End Set
        End Property


        ''' <summary>
        ''' ZZDEL and ZZDEL_1 are the two-character fields at 44-45 and 46-47 (indices 5 and 6).
        ''' </summary>
        Property SAV66() As Svar
            Get
                Return Me.m_lstChamp(5)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(5) = Value
            End Set
        End Property
        Property ZZDEL() As Svar
            Get
                Return Me.m_lstChamp(5)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(5) = Value
            End Set
        End Property


        Property SAV67() As Svar
            Get
                Return Me.m_lstChamp(6)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(6) = Value
            End Set
        End Property
        Property ZZDEL_1() As Svar
            Get
                Return Me.m_lstChamp(6)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(6) = Value
            End Set
        End Property


        ''' <summary>
        ''' VEHRG, VEHRG_1 and VEHRG_2 are three consecutive two-character fields at 48-49, 50-51
        ''' and 52-53 (indices 7 to 9).
        ''' </summary>
        Property SAV68() As Svar
            Get
                Return Me.m_lstChamp(7)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(7) = Value
            End Set
        End Property
        Property VEHRG() As Svar
            Get
                Return Me.m_lstChamp(7)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(7) = Value
            End Set
        End Property


        Property SAV69() As Svar
            Get
                Return Me.m_lstChamp(8)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(8) = Value
            End Set
        End Property
        Property VEHRG_1() As Svar
            Get
                Return Me.m_lstChamp(8)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(8) = Value
            End Set
        End Property


        Property SAV70() As Svar
            Get
                Return Me.m_lstChamp(9)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(9) = Value
            End Set
        End Property
        Property VEHRG_2() As Svar
            Get
                Return Me.m_lstChamp(9)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(9) = Value
            End Set
        End Property


        ''' <summary>
        ''' Index 10 is the single character at 54.
        ''' </summary>
        Property SAV71() As Svar
            Get
                Return Me.m_lstChamp(10)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(10) = Value
            End Set
        End Property
        Property VEHIN() As Svar
            Get
                Return Me.m_lstChamp(10)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(10) = Value
            End Set
        End Property


        ''' <summary>
        ''' Index 11 is the eight-character field at 55-62.
        ''' </summary>
        Property SAV72() As Svar
            Get
                Return Me.m_lstChamp(11)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(11) = Value
            End Set
        End Property
        Property TLANO() As Svar
            Get
                Return Me.m_lstChamp(11)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(11) = Value
            End Set
        End Property


        ''' <summary>
        ''' Indices 12 and 13 are the two-character fields at 63-64 and 65-66.
        ''' </summary>
        Property SAV73() As Svar
            Get
                Return Me.m_lstChamp(12)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(12) = Value
            End Set
        End Property
        Property RPINR() As Svar
            Get
                Return Me.m_lstChamp(12)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(12) = Value
            End Set
        End Property


        Property SAV74() As Svar
            Get
                Return Me.m_lstChamp(13)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(13) = Value
            End Set
        End Property
        Property DRDCP() As Svar
            Get
                Return Me.m_lstChamp(13)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(13) = Value
            End Set
        End Property


        ''' <summary>
        ''' Index 14 is the N1 at 67-69. It is the only slot here not typed Svar, N0, DT8 or YN.
        ''' </summary>
        Property SAV75() As N1
            Get
                Return Me.m_lstChamp(14)
            End Get
            Set(ByVal Value As N1)
                Me.m_lstChamp(14) = Value
            End Set
        End Property
        Property WIDTH() As N1
            Get
                Return Me.m_lstChamp(14)
            End Get
            Set(ByVal Value As N1)
                Me.m_lstChamp(14) = Value
            End Set
        End Property


        ''' <summary>
        ''' Index 15 is the single character at 70, and index 16, below, is six characters at 71-76.
        ''' </summary>
        Property SAV76() As Svar
            Get
                Return Me.m_lstChamp(15)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(15) = Value
            End Set
        End Property
        Property TIERS() As Svar
            Get
                Return Me.m_lstChamp(15)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(15) = Value
            End Set
        End Property


        Property SAV77() As Svar
            Get
                Return Me.m_lstChamp(16)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(16) = Value
            End Set
        End Property
        Property COCD() As Svar
            Get
                Return Me.m_lstChamp(16)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(16) = Value
            End Set
        End Property


        ''' <summary>
        ''' Index 17 is the DT8 built from the eight characters at 77-84.
        ''' </summary>
        Property SAV78() As DT8
            Get
                Return Me.m_lstChamp(17)
            End Get
            Set(ByVal Value As DT8)
                Me.m_lstChamp(17) = Value
            End Set
        End Property
        Property TRDTM() As DT8
            Get
                Return Me.m_lstChamp(17)
            End Get
            Set(ByVal Value As DT8)
                Me.m_lstChamp(17) = Value
            End Set
        End Property


        ''' <summary>
        ''' Index 18 is the YN from the single character at 85.
        ''' </summary>
        Property SAV79() As YN
            Get
                Return Me.m_lstChamp(18)
            End Get
            Set(ByVal Value As YN)
                Me.m_lstChamp(18) = Value
            End Set
        End Property
        Property LICIN() As YN
            Get
                Return Me.m_lstChamp(18)
            End Get
            Set(ByVal Value As YN)
                Me.m_lstChamp(18) = Value
            End Set
        End Property


        ''' <summary>
        ''' Index 19 is the ten-character field at 86-95.
        ''' </summary>
        Property SAV80() As Svar
            Get
                Return Me.m_lstChamp(19)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(19) = Value
            End Set
        End Property
        Property PLANO() As Svar
            Get
                Return Me.m_lstChamp(19)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(19) = Value
            End Set
        End Property


        ''' <summary>
        ''' ATMCD, ATMCD_1 and ATMCD_2 are the two-character fields at 96-97, 98-99 and 100-101
        ''' (indices 20 to 22).
        ''' </summary>
        Property SAV81() As Svar
            Get
                Return Me.m_lstChamp(20)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(20) = Value
            End Set
        End Property
        Property ATMCD() As Svar
            Get
                Return Me.m_lstChamp(20)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(20) = Value
            End Set
        End Property


        Property SAV82() As Svar
            Get
                Return Me.m_lstChamp(21)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(21) = Value
            End Set
        End Property
        Property ATMCD_1() As Svar
            Get
                Return Me.m_lstChamp(21)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(21) = Value
            End Set
        End Property


        Property SAV83() As Svar
            Get
                Return Me.m_lstChamp(22)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(22) = Value
            End Set
        End Property
        Property ATMCD_2() As Svar
            Get
                Return Me.m_lstChamp(22)
            End Get
            Set(ByVal Value As Svar)
                Me.m_lstChamp(22) = Value
            End Set
        End Property


        ''' <summary>
        ''' Index 23 is the four-digit N0 at 102-105. FXID4_1, below, is the next four digits at
        ''' 106-109.
        ''' </summary>
        Property SAV84() As N0
            Get
                Return Me.m_lstChamp(23)
            End Get
            Set(ByVal Value As N0)
                Me.m_lstChamp(23) = Value
            End Set
        End Property
        Property FXID4() As N0
            Get
                Return Me.m_lstChamp(23)
            End Get
            Set(ByVal Value As N0)
                Me.m_lstChamp(23) = Value
            End Set
        End Property


        Property SAV85() As N0
            Get
                Return Me.m_lstChamp(24)
            End Get
            Set(ByVal Value As N0)
                Me.m_lstChamp(24) = Value
            End Set
        End Property
        Property FXID4_1() As N0
            Get
                Return Me.m_lstChamp(24)
            End Get
            Set(ByVal Value As N0)
                Me.m_lstChamp(24) = Value
            End Set
        End Property


        ''' <summary>
        ''' Index 25 is the YN at position 110.
        ''' </summary>
        Property SAV86() As YN
            Get
                Return Me.m_lstChamp(25)
            End Get
            Set(ByVal Value As YN)
                Me.m_lstChamp(25) = Value
            End Set
        End Property
        Property GRIND() As YN
            Get
                Return Me.m_lstChamp(25)
            End Get
            Set(ByVal Value As YN)
                Me.m_lstChamp(25) = Value
            End Set
        End Property


        ''' <summary>
        ''' Index 26, the N0 at 111-113, has only this one name in this class.
        ''' </summary>
        Property SAV87() As N0
            Get
                Return Me.m_lstChamp(26)
            End Get
            Set(ByVal Value As N0)
                Me.m_lstChamp(26) = Value
            End Set
        End Property

    End Class 'ld_9SAV

End Class
