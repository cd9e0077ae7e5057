' Splits fixed-width download records into typed field objects, with one nested LigneDownload
' subclass per record type. A constructor sets the type code and the 240-character record length.
' It pads a short input with '?' and passes the same whole string to Entete, SousEntete and
' SetData, and each of those takes its own columns. SetData cuts the columns from 31 onward with
' the 1-based Mid and appends one field object per field to m_lstChamp, in record order. Each list
' slot is exposed by two properties, a numbered code and a mnemonic, so the order of the Add calls
' must match the index each property uses.
Partial Public Class cDownload
    Implements IDisposable

    Partial Public Class ld_6CIE
        Inherits LigneDownload
        ''' <summary>
        ''' Appends 26 field objects in record order, so list index n-1 holds CIEnn. Each field
        ''' starts where the previous one ends: CIE01 takes columns 31 to 90 (31 + 60 = 91), CIE02
        ''' is column 91, and CIE26 is column 171, so columns 172 onward are not read. The list must
        ''' be empty on entry, because the properties read fixed indices 0 to 25 and a second call
        ''' only appends after them.
        ''' </summary>
        Public Sub SetData(data As String)
            ' Svar gets its width as an argument; if the input is shorter than column 90, Mid
            ' returns fewer characters, or an empty string when the start lies past the end.
            m_lstChamp.Add(New Svar(Mid(data, 31, 60), 60)) 'CIE01
            m_lstChamp.Add(New YN(Mid(data, 91, 1))) 'CIE02
            ' DT8 and YN get only the slice, so the slice length fixes their width: 92 + 8 = 100,
            ' which is where CIE04 starts.
            m_lstChamp.Add(New DT8(Mid(data, 92, 8))) 'CIE03 !!!!! TC7 se termine ici!!!! CIE03 DT8 TC7
            m_lstChamp.Add(New Svar(Mid(data, 100, 1), 1)) 'CIE04 
            ' N2 gets 12 columns, 101 to 112, so the next field starts at 101 + 12 = 113.
            m_lstChamp.Add(New N2(Mid(data, 101, 12), 12)) 'CIE05 
            m_lstChamp.Add(New DT8(Mid(data, 113, 8))) 'CIE06 
            m_lstChamp.Add(New DT8(Mid(data, 121, 8))) 'CIE07 
            m_lstChamp.Add(New Svar(Mid(data, 129, 2), 2)) 'CIE08
            ' N0 here covers the two columns 131 and 132, right after the 2-column CIE08 at 129 to
            ' 130.
            m_lstChamp.Add(New N0(Mid(data, 131, 2), 2)) 'CIE09 
            m_lstChamp.Add(New Svar(Mid(data, 133, 1), 1)) 'CIE10 
            m_lstChamp.Add(New Svar(Mid(data, 134, 2), 2)) 'CIE11 
            m_lstChamp.Add(New Svar(Mid(data, 136, 3), 3)) 'CIE12 
            m_lstChamp.Add(New Svar(Mid(data, 139, 3), 3)) 'CIE13 
            ' Three 5-column fields follow back to back: 142 to 146, 147 to 151 and 152 to 156.
            m_lstChamp.Add(New Svar(Mid(data, 142, 5), 5)) 'CIE14 
            m_lstChamp.Add(New Svar(Mid(data, 147, 5), 5)) 'CIE15 
            m_lstChamp.Add(New Svar(Mid(data, 152, 5), 5)) 'CIE16 
            m_lstChamp.Add(New Svar(Mid(data, 157, 1), 1)) 'CIE17 
            m_lstChamp.Add(New Svar(Mid(data, 158, 1), 1)) 'CIE18 
            m_lstChamp.Add(New Svar(Mid(data, 159, 1), 1)) 'CIE19  
            ' CIE20 and CIE21 take the single columns 160 and 161; YN gets the one-character slice
            ' with no width argument.
            m_lstChamp.Add(New YN(Mid(data, 160, 1))) 'CIE20 
            m_lstChamp.Add(New YN(Mid(data, 161, 1))) 'CIE21 
            m_lstChamp.Add(New Svar(Mid(data, 162, 4), 4)) 'CIE22
            m_lstChamp.Add(New Svar(Mid(data, 166, 1), 1)) 'CIE23 
            m_lstChamp.Add(New Svar(Mid(data, 167, 3), 3)) 'CIE24 
            m_lstChamp.Add(New Svar(Mid(data, 170, 1), 1)) 'CIE25 
            ' Last field of this record, at column 171; it lands at index 25.
            m_lstChamp.Add(New YN(Mid(data, 171, 1))) 'CIE26 

        End Sub
        ''' <summary>
        ''' CIE01 and INJDS both read and write index 0, so a value assigned through one name is
        ''' returned at once by the other; every later pair follows the same pattern.
        ''' </summary>
        Public Property CIE01() As Svar 'CHAR
            Get
                ' CType casts the stored item back to Svar; this works as long as slot 0 still
                ' holds the Svar added by SetData or stored by one of the two setters.
                Return CType(m_lstChamp(0), Svar)
            End Get
            Set(ByVal Value As Svar)
                ' The setter puts a new object in the slot and does not change the old one, so a
                ' reference taken earlier from the getter still points to the old object.
                m_lstChamp(0) = Value
            End Set
        End Property
        Public Property INJDS() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(0), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(0) = Value
            End Set
        End Property
        Public Property CIE02() As YN 'YN
            Get
                Return CType(m_lstChamp(1), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(1) = Value
            End Set
        End Property
        ''' <summary>
        ''' FATAL is the mnemonic for index 1, the one-column field at 91.
        ''' </summary>
        Public Property FATAL() As YN 'YN
            Get
                Return CType(m_lstChamp(1), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(1) = Value
            End Set
        End Property
        Public Property CIE03() As DT8 'DT8
            Get
                Return CType(m_lstChamp(2), DT8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(2) = Value
            End Set
        End Property
        ''' <summary>
        ''' BIRDT shares index 2 with CIE03, the 8-column slice 92 to 99.
        ''' </summary>
        Public Property BIRDT() As DT8 'DT8
            Get
                Return CType(m_lstChamp(2), DT8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(2) = Value
            End Set
        End Property
        Public Property CIE04() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(3), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property
        Public Property SEXCD() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(3), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property
        Public Property CIE05() As N2 'N2
            Get
                Return CType(m_lstChamp(4), N2)
            End Get
            Set(ByVal Value As N2)
                m_lstChamp(4) = Value
            End Set
        End Property
        ''' <summary>
        ''' WKAMT shares index 4 with CIE05, the 12-column slice at 101.
        ''' </summary>
        Public Property WKAMT() As N2 'N2
            Get
                Return CType(m_lstChamp(4), N2)
            End Get
            Set(ByVal Value As N2)
                m_lstChamp(4) = Value
            End Set
        End Property
        Public Property CIE06() As DT8 'DT8
            Get
                Return CType(m_lstChamp(5), DT8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(5) = Value
            End Set
        End Property
        Public Property PYPST() As DT8 'DT8
            Get
                Return CType(m_lstChamp(5), DT8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(5) = Value
            End Set
        End Property
        Public Property CIE07() As DT8 'DT8
            Get
                Return CType(m_lstChamp(6), DT8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(6) = Value
            End Set
        End Property
        Public Property PYPED() As DT8 'DT8
            Get
                Return CType(m_lstChamp(6), DT8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(6) = Value
            End Set
        End Property
        Public Property CIE08() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(7), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(7) = Value
            End Set
        End Property
        Public Property NLSCD() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(7), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(7) = Value
            End Set
        End Property
        Public Property CIE09() As N0 'N0
            Get
                Return CType(m_lstChamp(8), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(8) = Value
            End Set
        End Property
        ''' <summary>
        ''' NBDEP maps to index 8, which SetData fills from columns 131 to 132.
        ''' </summary>
        Public Property NBDEP() As N0 'N0
            Get
                Return CType(m_lstChamp(8), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(8) = Value
            End Set
        End Property
        Public Property CIE10() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(9), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(9) = Value
            End Set
        End Property
        Public Property MARST() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(9), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(9) = Value
            End Set
        End Property
        Public Property CIE11() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(10), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(10) = Value
            End Set
        End Property
        Public Property CLMST() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(10), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(10) = Value
            End Set
        End Property
        Public Property CIE12() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(11), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(11) = Value
            End Set
        End Property
        Public Property EMPCD() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(11), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(11) = Value
            End Set
        End Property
        Public Property CIE13() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(12), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(12) = Value
            End Set
        End Property
        Public Property GRINC() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(12), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(12) = Value
            End Set
        End Property
        Public Property CIE14() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(13), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(13) = Value
            End Set
        End Property
        Public Property TPINJ() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(13), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(13) = Value
            End Set
        End Property
        Public Property CIE15() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(14), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(14) = Value
            End Set
        End Property
        ''' <summary>
        ''' TPINJ_1 is the alias of CIE15 at index 14, a different slot from TPINJ at index 13, so
        ''' the suffixed names cannot be swapped for one another.
        ''' </summary>
        Public Property TPINJ_1() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(14), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(14) = Value
            End Set
        End Property
        Public Property CIE16() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(15), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(15) = Value
            End Set
        End Property
        ''' <summary>
        ''' TPINJ_2 is the alias of CIE16 at index 15, the slice 152 to 156.
        ''' </summary>
        Public Property TPINJ_2() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(15), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(15) = Value
            End Set
        End Property
        Public Property CIE17() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(16), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(16) = Value
            End Set
        End Property
        Public Property NTINV() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(16), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(16) = Value
            End Set
        End Property
        Public Property CIE18() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(17), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(17) = Value
            End Set
        End Property
        Public Property RSTIN() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(17), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(17) = Value
            End Set
        End Property
        Public Property CIE19() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(18), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(18) = Value
            End Set
        End Property
        Public Property CLSRC() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(18), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(18) = Value
            End Set
        End Property
        Public Property CIE20() As YN 'YN
            Get
                Return CType(m_lstChamp(19), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(19) = Value
            End Set
        End Property
        Public Property WKCMP() As YN 'YN
            Get
                Return CType(m_lstChamp(19), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(19) = Value
            End Set
        End Property
        Public Property CIE21() As YN 'YN
            Get
                Return CType(m_lstChamp(20), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(20) = Value
            End Set
        End Property
        Public Property LGPRE() As YN 'YN
            Get
                Return CType(m_lstChamp(20), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(20) = Value
            End Set
        End Property
        Public Property CIE22() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(21), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(21) = Value
            End Set
        End Property
        Public Property DEASC() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(21), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(21) = Value
            End Set
        End Property
        Public Property CIE23() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(22), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(22) = Value
            End Set
        End Property
        Public Property VHINJ() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(22), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(22) = Value
            End Set
        End Property
        Public Property CIE24() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(23), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(23) = Value
            End Set
        End Property
        Public Property CCLCD() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(23), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(23) = Value
            End Set
        End Property
        Public Property CIE25() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(24), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(24) = Value
            End Set
        End Property
        Public Property LANCD() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(24), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(24) = Value
            End Set
        End Property
        Public Property CIE26() As YN 'YN
            Get
                Return CType(m_lstChamp(25), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(25) = Value
            End Set
        End Property
        ''' <summary>
        ''' IHIND reads index 25, the last slot SetData adds, taken from column 171.
        ''' </summary>
        Public Property IHIND() As YN 'YN
            Get
                Return CType(m_lstChamp(25), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(25) = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Record type 5CNR: a fixed length of 240, with seven fields parsed from columns 31 to 51 and
    ''' no columns read after that.
    ''' </summary>
    Public Class ld_5CNR
        Inherits LigneDownload
        ''' <summary>
        ''' With AutoFill set, builds a placeholder record instead of parsing input. Entete gets ten
        ''' spaces, SousEntete gets thirty spaces, and SetData gets those 30 spaces plus 210 '?'
        ''' characters. Without AutoFill, none of the three parsers runs and m_lstChamp is not
        ''' filled here.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "5CNR"
            m_Len = 240
            If AutoFill Then
                ' The same variable is widened step by step, so every parser gets a string whose
                ' leading columns match what the earlier parsers were given.
                Dim data As String = "          "
                Entete.SetData(data)
                data = data.PadRight(30, " "c)
                SousEntete.SetData(data)
                ' Columns 31 to 240 become '?', so each of the seven field objects is built from
                ' question marks: CNR07, for example, gets twelve of them.
                data = data.PadRight(m_Len, "?"c)
                SetData(data)

                ' These two are set after the blank header has been parsed, so the values parsed
                ' from spaces are replaced by ElementType and ElementLen.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen

            End If

        End Sub
        ''' <summary>
        ''' Parses an existing record and passes the whole string, header included, to Entete,
        ''' SousEntete and SetData.
        ''' </summary>
        Public Sub New(data As String)
            m_TypeElement = "5CNR"
            m_Len = 240
            ' A 200-character input shows the message and is then padded with 40 '?' characters up
            ' to 240. A 250-character input also shows the message but is kept as it is, and its
            ' extra columns are never read, since the last field ends at 51.
            If Len(data) <> m_Len Then
                ' MsgBox blocks until the user dismisses it, and construction then continues with
                ' the input as it is or padded.
                MsgBox("Erreur dans new 5CNR (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?"c)
                End If
            End If
            ' The order matters for the field list: Entete and SousEntete run first, then SetData
            ' appends the record's own fields to m_lstChamp.
            Me.Entete.SetData(data)
            Me.SousEntete.SetData(data)
            Me.SetData(data)
        End Sub
        ''' <summary>
        ''' Seven contiguous fields: CNR01 at 31, CNR02 at 32 to 33, CNR03 at 34, CNR04 at 35, CNR05
        ''' at 36, CNR06 at 37 to 39 and CNR07 at 40 to 51. They land at indices 0 to 6.
        ''' </summary>
        Public Sub SetData(data As String)
            m_lstChamp.Add(New Svar(Mid(data, 31, 1), 1)) 'CNR01 
            m_lstChamp.Add(New Svar(Mid(data, 32, 2), 2)) 'CNR02 
            m_lstChamp.Add(New Svar(Mid(data, 34, 1), 1)) 'CNR03 
            m_lstChamp.Add(New Svar(Mid(data, 35, 1), 1)) 'CNR04 
            m_lstChamp.Add(New YN(Mid(data, 36, 1))) 'CNR05 
            ' N3 gets an explicit width of 3, the columns 37 to 39.
            m_lstChamp.Add(New N3(Mid(data, 37, 3), 3)) 'CNR06 
            ' The 12-column CNR07 ends at column 51 (40 + 12 - 1).
            m_lstChamp.Add(New Svar(Mid(data, 40, 12), 12)) 'CNR07 

        End Sub
        ''' <summary>
        ''' CNR01 and REQCD share index 0; writing either one replaces the single-column field from
        ''' column 31.
        ''' </summary>
        Public Property CNR01() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(0), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(0) = Value
            End Set
        End Property
        Public Property REQCD() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(0), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(0) = Value
            End Set
        End Property
        Public Property CNR02() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(1), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property
        ''' <summary>
        ''' REACD is the mnemonic for index 1, the 2-column slice 32 to 33.
        ''' </summary>
        Public Property REACD() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(1), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property
        Public Property CNR03() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(2), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(2) = Value
            End Set
        End Property
        Public Property POREL() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(2), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(2) = Value
            End Set
        End Property
        Public Property CNR04() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(3), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property
        Public Property METCD() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(3), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property
        Public Property CNR05() As YN
            Get
                Return CType(m_lstChamp(4), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(4) = Value
            End Set
        End Property
        ''' <summary>
        ''' AUDIT and CNR05 both use index 4, the YN built from column 36.
        ''' </summary>
        Public Property AUDIT() As YN
            Get
                Return CType(m_lstChamp(4), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(4) = Value
            End Set
        End Property
        Public Property CNR06() As N3
            Get
                Return CType(m_lstChamp(5), N3)
            End Get
            Set(ByVal Value As N3)
                m_lstChamp(5) = Value
            End Set
        End Property
        ''' <summary>
        ''' UNFAC shares index 5 with CNR06, the N3 from columns 37 to 39.
        ''' </summary>
        Public Property UNFAC() As N3
            Get
                Return CType(m_lstChamp(5), N3)
            End Get
            Set(ByVal Value As N3)
                m_lstChamp(5) = Value
            End Set
        End Property
        Public Property CNR07() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(6), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(6) = Value
            End Set
        End Property
        ''' <summary>
        ''' ZZDEL is the alias of CNR07 at index 6, the last slot in this record.
        ''' </summary>
        Public Property ZZDEL() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(6), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(6) = Value
            End Set
        End Property
    End Class

    Partial Public Class ld_6COC
        Inherits LigneDownload
        ''' <summary>
        ''' Same placeholder build as 5CNR, with the type code 6COC. Columns 31 to 240 are '?', so
        ''' all 19 fields are created from question marks, and the header group values are assigned
        ''' after the blank header is parsed.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "6COC"
            m_Len = 240
            If AutoFill Then
                Dim data As String = "          "
                Entete.SetData(data)
                data = data.PadRight(30, " "c)
                SousEntete.SetData(data)
                ' Padding up to m_Len with '?' fills every column SetData reads, up to column 238.
                data = data.PadRight(m_Len, "?"c)
                SetData(data)

                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen

            End If

        End Sub
        ''' <summary>
        ''' The length check works as in 5CNR: a short input is padded with '?' up to 240 after the
        ''' message, while a longer one is kept and its columns past 238 are ignored.
        ''' </summary>
        Public Sub New(data As String)
            m_TypeElement = "6COC"
            m_Len = 240
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6COC (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?"c)
                End If
            End If
            ' The full string goes to all three parsers; SetData reads only from column 31 on, so
            ' the first 30 columns never reach the field list.
            Me.Entete.SetData(data)
            Me.SousEntete.SetData(data)
            Me.SetData(data)
        End Sub
        ''' <summary>
        ''' Appends 19 fields covering columns 31 to 238, which leaves columns 239 and 240 unread.
        ''' The properties in this class reach indices 0 to 15, while COC17 to COC19 sit at indices
        ''' 16 to 18 in m_lstChamp. As with the other records, the list must be empty on entry.
        ''' </summary>
        Public Sub SetData(data As String)
            ' N0 gets an explicit width of 4, the columns 31 to 34; COC02 therefore starts at 35.
            m_lstChamp.Add(New N0(Mid(data, 31, 4), 4)) 'COC01 
            m_lstChamp.Add(New Svar(Mid(data, 35, 15), 15)) 'COC02 
            m_lstChamp.Add(New Svar(Mid(data, 50, 15), 15)) 'COC03 
            ' The 30-column slice runs from 65 to 94, so COC05 starts at 95 (65 + 30).
            m_lstChamp.Add(New Svar(Mid(data, 65, 30), 30)) 'COC04 
            m_lstChamp.Add(New Svar(Mid(data, 95, 4), 4)) 'COC05 
            ' DT8 gets the 8-column slice 99 to 106; the next field starts at 107.
            m_lstChamp.Add(New DT8(Mid(data, 99, 8))) 'COC06 
            m_lstChamp.Add(New N0(Mid(data, 107, 4), 4)) 'COC07 
            ' S0 gets 9 columns, 111 to 119, with its width as an argument.
            m_lstChamp.Add(New S0(Mid(data, 111, 9), 9)) 'COC08 
            m_lstChamp.Add(New Svar(Mid(data, 120, 30), 30)) 'COC09 
            ' Two 14-column fields sit next to each other: 150 to 163 here and 164 to 177 for
            ' COC11.
            m_lstChamp.Add(New Svar(Mid(data, 150, 14), 14)) 'COC10 
            m_lstChamp.Add(New Svar(Mid(data, 164, 14), 14)) 'COC11  
            m_lstChamp.Add(New DT8(Mid(data, 178, 8))) 'COC12 
            m_lstChamp.Add(New N0(Mid(data, 186, 4), 4)) 'COC13 
            ' The 30-column slice 190 to 219 ends just before the one-column YN at 220.
            m_lstChamp.Add(New Svar(Mid(data, 190, 30), 30)) 'COC14 
            m_lstChamp.Add(New YN(Mid(data, 220, 1))) 'COC15 
            m_lstChamp.Add(New DT8(Mid(data, 221, 8))) 'COC16 
            ' COC17 takes columns 229 to 236 and is stored at index 16.
            m_lstChamp.Add(New DT8(Mid(data, 229, 8))) 'COC17 
            m_lstChamp.Add(New YN(Mid(data, 237, 1))) 'COC18 
            ' The last field, the single column 238, lands at index 18.
            m_lstChamp.Add(New Svar(Mid(data, 238, 1), 1)) 'COC19 
        End Sub
        ''' <summary>
        ''' COC01 and FXID4 both map to index 0, the 4-column N0 from columns 31 to 34.
        ''' </summary>
        Public Property COC01() As N0 'N0
            Get
                Return CType(m_lstChamp(0), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property
        Public Property FXID4() As N0 'N0
            Get
                Return CType(m_lstChamp(0), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property
        Public Property COC02() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(1), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property
        ''' <summary>
        ''' CLMNA shares index 1 with COC02, the 15-column slice starting at 35.
        ''' </summary>
        Public Property CLMNA() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(1), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property
        Public Property COC03() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(2), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(2) = Value
            End Set
        End Property
        Public Property CLMNI() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(2), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(2) = Value
            End Set
        End Property
        Public Property COC04() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(3), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property
        Public Property BRIEF() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(3), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property
        Public Property COC05() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(4), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(4) = Value
            End Set
        End Property
        Public Property CATCD() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(4), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(4) = Value
            End Set
        End Property
        Public Property COC06() As DT8 'DT8
            Get
                Return CType(m_lstChamp(5), DT8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(5) = Value
            End Set
        End Property
        ''' <summary>
        ''' LSSDT is the alias of COC06 at index 5, the DT8 from 99 to 106.
        ''' </summary>
        Public Property LSSDT() As DT8 'DT8
            Get
                Return CType(m_lstChamp(5), DT8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(5) = Value
            End Set
        End Property
        Public Property COC07() As N0 'N0
            Get
                Return CType(m_lstChamp(6), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(6) = Value
            End Set
        End Property
        ''' <summary>
        ''' LSSTM reads index 6, the N0 from columns 107 to 110.
        ''' </summary>
        Public Property LSSTM() As N0 'N0
            Get
                Return CType(m_lstChamp(6), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(6) = Value
            End Set
        End Property
        Public Property COC08() As S0 'S0
            Get
                Return CType(m_lstChamp(7), S0)
            End Get
            Set(ByVal Value As S0)
                m_lstChamp(7) = Value
            End Set
        End Property
        ''' <summary>
        ''' DMAMT and COC08 share index 7, the 9-column S0.
        ''' </summary>
        Public Property DMAMT() As S0 'S0
            Get
                Return CType(m_lstChamp(7), S0)
            End Get
            Set(ByVal Value As S0)
                m_lstChamp(7) = Value
            End Set
        End Property
        Public Property COC09() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(8), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(8) = Value
            End Set
        End Property
        Public Property CNTCT() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(8), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(8) = Value
            End Set
        End Property
        Public Property COC10() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(9), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(9) = Value
            End Set
        End Property
        ''' <summary>
        ''' PHONE maps to index 9, columns 150 to 163.
        ''' </summary>
        Public Property PHONE() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(9), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(9) = Value
            End Set
        End Property
        Public Property COC11() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(10), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(10) = Value
            End Set
        End Property
        ''' <summary>
        ''' PHONE_1 is the alias of COC11 at index 10, a separate slot from PHONE at index 9.
        ''' </summary>
        Public Property PHONE_1() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(10), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(10) = Value
            End Set
        End Property
        Public Property COC12() As DT8 'DT8
            Get
                Return CType(m_lstChamp(11), DT8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(11) = Value
            End Set
        End Property
        ''' <summary>
        ''' CLMDT shares index 11 with COC12, the DT8 from 178 to 185.
        ''' </summary>
        Public Property CLMDT() As DT8 'DT8
            Get
                Return CType(m_lstChamp(11), DT8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(11) = Value
            End Set
        End Property
        Public Property COC13() As N0 'N0
            Get
                Return CType(m_lstChamp(12), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(12) = Value
            End Set
        End Property
        Public Property CLMTM() As N0 'N0
            Get
                Return CType(m_lstChamp(12), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(12) = Value
            End Set
        End Property
        Public Property COC14() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(13), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(13) = Value
            End Set
        End Property
        Public Property RPTBY() As Svar 'CHAR
            Get
                Return CType(m_lstChamp(13), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(13) = Value
            End Set
        End Property
        Public Property COC15() As YN 'YN
            Get
                Return CType(m_lstChamp(14), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(14) = Value
            End Set
        End Property
        ''' <summary>
        ''' PRVRP reads index 14, the YN from column 220.
        ''' </summary>
        Public Property PRVRP() As YN 'YN
            Get
                Return CType(m_lstChamp(14), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(14) = Value
            End Set
        End Property
        Public Property COC16() As DT8 'DT8
            Get
                Return CType(m_lstChamp(15), DT8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(15) = Value
            End Set
        End Property
        ''' <summary>
        ''' RETRO shares index 15 with COC16, the DT8 from columns 221 to 228; it is the highest
        ''' index that has a typed property in this class.
        ''' </summary>
        Public Property RETRO() As DT8 'DT8
            Get
                Return CType(m_lstChamp(15), DT8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(15) = Value
            End Set
        End Property
    End Class

End Class
