' Two fixed-width record layouts are nested in cDownload, both built on LigneDownload, and each
' keeps its fields in the inherited list m_lstChamp, read and written by position. ld_6SAV handles
' a 240-character line. Its constructors set the type and length, then pass the same string to
' Entete, SousEntete and SetData. SetData cuts columns 31 to 240 into 59 field objects and appends
' them in record order. The properties on both classes are thin wrappers that return or replace
' one list element by a fixed index, and most indices are reachable under two names. This works
' only if the list holds its fields in exactly the order SetData adds them.
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Collections.Generic
Imports MySql.Data.MySqlClient

Partial Public Class cDownload
    Implements IDisposable


    Partial Public Class ld_6SAP
        Inherits LigneDownload

        ''' <summary>
        ''' ZZDEL_2 has no companion name and is the lowest index ld_6SAP exposes here. Index 2 must
        ''' already exist in m_lstChamp, or the list throws an out-of-range exception.
        ''' </summary>
        Public Property ZZDEL_2 As Svar
            Get
                ' The list element is converted to Svar on return. If the object stored at index 2
                ' is a different field type, this fails at run time, not at compile time.
                Return m_lstChamp.Item(2)
            End Get
            Set(value As Svar)
                ' The setter swaps the whole list element instead of changing it. A field object
                ' taken earlier from the getter still points to the old object and is no longer
                ' part of the record.
                m_lstChamp.Item(2) = value
            End Set
        End Property
        ''' <summary>
        ''' SAP04 and ZZDEL_3 both use index 3, so they are two names for one field. Assigning
        ''' through either one replaces the shared entry that both return.
        ''' </summary>
        Public Property SAP04 As Svar
            Get
                Return m_lstChamp.Item(3)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(3) = value
            End Set
        End Property
        ''' <summary>
        ''' Same element as SAP04. The numbered name and the descriptive name can be used
        ''' interchangeably.
        ''' </summary>
        Public Property ZZDEL_3 As Svar
            Get
                Return m_lstChamp.Item(3)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(3) = value
            End Set
        End Property
        ''' <summary>
        ''' SAP05 and ZZDEL_4 share index 4, following the same pairing as the properties above.
        ''' </summary>
        Public Property SAP05 As Svar
            Get
                Return m_lstChamp.Item(4)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(4) = value
            End Set
        End Property
        Public Property ZZDEL_4 As Svar
            Get
                Return m_lstChamp.Item(4)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(4) = value
            End Set
        End Property
        ''' <summary>
        ''' From index 5 on, the pairs use N0 instead of Svar. The declared type has to match the
        ''' object actually stored at that index, or the getter's conversion throws.
        ''' </summary>
        Public Property SAP06 As N0
            Get
                Return m_lstChamp.Item(5)
            End Get
            Set(value As N0)
                m_lstChamp.Item(5) = value
            End Set
        End Property
        ''' <summary>
        ''' TNLDR is the second name for index 5, shared with SAP06.
        ''' </summary>
        Public Property TNLDR As N0
            Get
                Return m_lstChamp.Item(5)
            End Get
            Set(value As N0)
                m_lstChamp.Item(5) = value
            End Set
        End Property
        Public Property SAP07 As N0
            Get
                Return m_lstChamp.Item(6)
            End Get
            Set(value As N0)
                m_lstChamp.Item(6) = value
            End Set
        End Property
        Public Property INVHD As N0
            Get
                Return m_lstChamp.Item(6)
            End Get
            Set(value As N0)
                m_lstChamp.Item(6) = value
            End Set
        End Property
        Public Property SAP08 As N0
            Get
                Return m_lstChamp.Item(7)
            End Get
            Set(value As N0)
                m_lstChamp.Item(7) = value
            End Set
        End Property
        Public Property NRRES As N0
            Get
                Return m_lstChamp.Item(7)
            End Get
            Set(value As N0)
                m_lstChamp.Item(7) = value
            End Set
        End Property
        ''' <summary>
        ''' Indices 8 and 9 go back to Svar. Each pair's type follows the stored element, not a
        ''' pattern across neighbouring indices.
        ''' </summary>
        Public Property SAP09 As Svar
            Get
                Return m_lstChamp.Item(8)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(8) = value
            End Set
        End Property
        Public Property ZZDEL_5 As Svar
            Get
                Return m_lstChamp.Item(8)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(8) = value
            End Set
        End Property
        Public Property SAP10 As Svar
            Get
                Return m_lstChamp.Item(9)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(9) = value
            End Set
        End Property
        Public Property ZZDEL_6 As Svar
            Get
                Return m_lstChamp.Item(9)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(9) = value
            End Set
        End Property
        ''' <summary>
        ''' Indices 10 to 14 form a run of YN pairs (SAP11/ROIND through SAP15/FRIND). The same
        ''' mnemonics ROIND to FRIND also appear on ld_6SAV at indices 40 to 44 of its own list.
        ''' </summary>
        Public Property SAP11 As YN
            Get
                Return m_lstChamp.Item(10)
            End Get
            Set(value As YN)
                m_lstChamp.Item(10) = value
            End Set
        End Property
        ''' <summary>
        ''' Same element as SAP11; writing ROIND replaces what SAP11 returns.
        ''' </summary>
        Public Property ROIND As YN
            Get
                Return m_lstChamp.Item(10)
            End Get
            Set(value As YN)
                m_lstChamp.Item(10) = value
            End Set
        End Property
        Public Property SAP12 As YN
            Get
                Return m_lstChamp.Item(11)
            End Get
            Set(value As YN)
                m_lstChamp.Item(11) = value
            End Set
        End Property
        Public Property ODIND As YN
            Get
                Return m_lstChamp.Item(11)
            End Get
            Set(value As YN)
                m_lstChamp.Item(11) = value
            End Set
        End Property
        Public Property SAP13 As YN
            Get
                Return m_lstChamp.Item(12)
            End Get
            Set(value As YN)
                m_lstChamp.Item(12) = value
            End Set
        End Property
        Public Property DQIND As YN
            Get
                Return m_lstChamp.Item(12)
            End Get
            Set(value As YN)
                m_lstChamp.Item(12) = value
            End Set
        End Property
        Public Property SAP14 As YN
            Get
                Return m_lstChamp.Item(13)
            End Get
            Set(value As YN)
                m_lstChamp.Item(13) = value
            End Set
        End Property
        Public Property MMIND As YN
            Get
                Return m_lstChamp.Item(13)
            End Get
            Set(value As YN)
                m_lstChamp.Item(13) = value
            End Set
        End Property
        Public Property SAP15 As YN
            Get
                Return m_lstChamp.Item(14)
            End Get
            Set(value As YN)
                m_lstChamp.Item(14) = value
            End Set
        End Property
        Public Property FRIND As YN
            Get
                Return m_lstChamp.Item(14)
            End Get
            Set(value As YN)
                m_lstChamp.Item(14) = value
            End Set
        End Property
        ''' <summary>
        ''' Indices 15 to 20 alternate between N0 and S0: 15 is N0, 16 is S0, 17 is N0, 18 and 19
        ''' are S0, and 20 is N0.
        ''' </summary>
        Public Property SAP16 As N0
            Get
                Return m_lstChamp.Item(15)
            End Get
            Set(value As N0)
                m_lstChamp.Item(15) = value
            End Set
        End Property
        Public Property AVGNO As N0
            Get
                Return m_lstChamp.Item(15)
            End Get
            Set(value As N0)
                m_lstChamp.Item(15) = value
            End Set
        End Property
        ''' <summary>
        ''' SAP17 and AVGVA share index 16 and are typed S0, unlike the N0 pair at index 15 before
        ''' them.
        ''' </summary>
        Public Property SAP17 As S0
            Get
                Return m_lstChamp.Item(16)
            End Get
            Set(value As S0)
                m_lstChamp.Item(16) = value
            End Set
        End Property
        Public Property AVGVA As S0
            Get
                Return m_lstChamp.Item(16)
            End Get
            Set(value As S0)
                m_lstChamp.Item(16) = value
            End Set
        End Property
        Public Property SAP18 As N0
            Get
                Return m_lstChamp.Item(17)
            End Get
            Set(value As N0)
                m_lstChamp.Item(17) = value
            End Set
        End Property
        Public Property MAXNO As N0
            Get
                Return m_lstChamp.Item(17)
            End Get
            Set(value As N0)
                m_lstChamp.Item(17) = value
            End Set
        End Property
        Public Property SAP19 As S0
            Get
                Return m_lstChamp.Item(18)
            End Get
            Set(value As S0)
                m_lstChamp.Item(18) = value
            End Set
        End Property
        Public Property MAXVA As S0
            Get
                Return m_lstChamp.Item(18)
            End Get
            Set(value As S0)
                m_lstChamp.Item(18) = value
            End Set
        End Property
        Public Property SAP20 As S0
            Get
                Return m_lstChamp.Item(19)
            End Get
            Set(value As S0)
                m_lstChamp.Item(19) = value
            End Set
        End Property
        Public Property VAMEX As S0
            Get
                Return m_lstChamp.Item(19)
            End Get
            Set(value As S0)
                m_lstChamp.Item(19) = value
            End Set
        End Property
        ''' <summary>
        ''' SAP21 and MAXCS at index 20 are the highest index ld_6SAP exposes here. A list shorter
        ''' than 21 entries makes both throw.
        ''' </summary>
        Public Property SAP21 As N0
            Get
                Return m_lstChamp.Item(20)
            End Get
            Set(value As N0)
                m_lstChamp.Item(20) = value
            End Set
        End Property
        Public Property MAXCS As N0
            Get
                Return m_lstChamp.Item(20)
            End Get
            Set(value As N0)
                m_lstChamp.Item(20) = value
            End Set
        End Property

    End Class
    
    Partial Public Class ld_6SAV
        Inherits LigneDownload

        ''' <summary>
        ''' Without AutoFill, only the type code and length are set and no field is added. The
        ''' index-based properties then need a later SetData call before use.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            ' The type code is set before any parsing, so it is in place for the ElementType
            ' assignment further down.
            m_TypeElement = "6SAV"
            ' 240 is the full record width. SetData's last field starts at column 237 and is 4
            ' wide, so it ends exactly at 237 + 4 - 1 = 240.
            m_Len = 240
            If AutoFill Then
                ' Starts a blank template of ten spaces for Entete. The same string is then
                ' widened step by step for the sub-header and the fields.
                Dim N6SAV As String = StrDup(10, " ")
                Entete.SetData(N6SAV)
                ' The string grows from 10 to 30 spaces, so the sub-header sees the header's ten
                ' spaces followed by twenty more.
                N6SAV = N6SAV.PadRight(30, " "c)
                SousEntete.SetData(N6SAV)

                ' Columns 31 to 240 become 210 question marks. Every Mid slice in SetData
                ' therefore returns its full width, and each field starts as '?' characters
                ' instead of an empty string.
                N6SAV = N6SAV.PadRight(m_Len, "?"c)
                SetData(N6SAV)

                ' These are assigned after both SetData calls. The header ends up holding this
                ' record's type and length, whatever Entete.SetData took from the blank prefix.
                Entete.GroupDesignator = Me.ElementType
                Entete.GroupLength = Me.ElementLen
            End If
        End Sub

        ''' <summary>
        ''' Parses an existing line. The full string goes unchanged to Entete, SousEntete and
        ''' SetData, and SetData reads only columns 31 to 240.
        ''' </summary>
        Public Sub New(data As String)
            m_TypeElement = "6SAV"
            m_Len = 240
            ' A wrong length is reported but does not stop construction. A short line is padded
            ' with '?' up to 240. A longer line is kept as it is, and SetData ignores everything
            ' after column 240.
            If Len(data) <> m_Len Then
                ' MsgBox is modal, so construction waits until the message is dismissed. A batch
                ' of lines with the wrong length shows one dialog per line.
                MsgBox("Erreur dans new 6SAV (data<>len)")
                If Len(data) < m_Len Then
                    ' Example: a 235-character line gets five '?' added as columns 236 to 240.
                    ' SAV58 (237 to 240) is then all '?', and SAV57 (234 to 236) ends in one '?'.
                    data = data.PadRight(m_Len, "?"c)
                End If
            End If
            ' The same string is handed to the header, the sub-header and the field parser in this
            ' order. Each receives the whole line, not a substring.
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)

        End Sub

        ''' <summary>
        ''' Appends one field object per column range, so list index equals position in this
        ''' sequence. Because it uses Add, calling it on a list that already holds fields puts the
        ''' new ones after the old. The properties would then still return the earlier set.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            ' Mid is 1-based, so column 31 is the first character after the 30-character header
            ' area. Each start equals the previous start plus its width: 31 + 3 = 34 for SAV02,
            ' and 34 + 4 = 38 for SAV03.
            m_lstChamp.Add(New N0(Mid(data, 31, 3), 3)) 'SAV01   i 3   0   N       VEHNO
            m_lstChamp.Add(New N0(Mid(data, 34, 4), 4)) 'SAV02   i 4   0   N       FXID4
            m_lstChamp.Add(New Svar(Mid(data, 38, 4), 4)) 'SAV03   i 4   0 C/N   i VEHCO
            ' Unlike its neighbours, DTCY takes no separate width argument. Its 4 characters come
            ' only from the Mid slice of columns 42 to 45.
            m_lstChamp.Add(New DTCY(Mid(data, 42, 4))) 'SAV04   i 4   0 C/N   i VEHYR
            ' SAV5A and SAV5B take two list slots, indices 4 and 5. Every later SAVnn therefore
            ' sits at index nn: SAV06 at 6, SAV30 at 30 and SAV58 at 58.
            m_lstChamp.Add(New Svar(Mid(data, 46, 10), 10)) 'SAV5A   i 10     C/N   i VEHMK
            m_lstChamp.Add(New Svar(Mid(data, 56, 20), 20)) 'SAV5B   i 20     C/N   i VEHMD
            m_lstChamp.Add(New Svar(Mid(data, 76, 2), 2)) 'SAV06   i 2     C/N   i BODCT
            ' The 20-character slice covers columns 78 to 97, so the next field starts at 98.
            m_lstChamp.Add(New Svar(Mid(data, 78, 20), 20)) 'SAV07   i 20       C     VIN
            m_lstChamp.Add(New N0(Mid(data, 98, 2), 2)) 'SAV08   i 2   0 C/N   i NOCYL
            m_lstChamp.Add(New N0(Mid(data, 100, 4), 4)) 'SAV09   i 4   0 C/N   i DISPL
            ' DT4, like DTCY, is built from the slice alone, here columns 104 to 107.
            m_lstChamp.Add(New DT4(Mid(data, 104, 4))) 'SAV10   i 4     C/N   i DTPUR
            m_lstChamp.Add(New Svar(Mid(data, 108, 1), 1)) 'SAV11     1     C/N   i NEWUS
            ' The two S0 fields cover columns 109 to 115 and 116 to 122. Their column comments
            ' mark them CS/N, while the N0 field right after is marked the same but stored as N0.
            m_lstChamp.Add(New S0(Mid(data, 109, 7), 7)) 'SAV12   i 7   0 CS/N   i PURPR
            m_lstChamp.Add(New S0(Mid(data, 116, 7), 7)) 'SAV13   i 7   0 CS/N   i LIST
            m_lstChamp.Add(New N0(Mid(data, 123, 7), 7)) 'SAV14   i 7   0 CS/N   i TRUCK
            m_lstChamp.Add(New Svar(Mid(data, 130, 2), 2)) 'SAV15     2     C/N   i PROV
            m_lstChamp.Add(New Svar(Mid(data, 132, 1), 1)) 'SAV16     1     C/N   i GARCD
            m_lstChamp.Add(New Svar(Mid(data, 133, 3), 3)) 'SAV17     3     C/N   i RATER
            m_lstChamp.Add(New Svar(Mid(data, 136, 5), 5)) 'SAV18     5     C/N   i TWNCD
            m_lstChamp.Add(New Svar(Mid(data, 141, 3), 3)) 'SAV19     3     C/N   i LOCAT
            m_lstChamp.Add(New Svar(Mid(data, 144, 2), 2)) 'SAV20     2     C/N   i DRICL
            m_lstChamp.Add(New Svar(Mid(data, 146, 1), 1)) 'SAV21     1     C/N     SUBCL
            m_lstChamp.Add(New Svar(Mid(data, 147, 2), 2)) 'SAV22     2     C/N     DRTPL
            m_lstChamp.Add(New Svar(Mid(data, 149, 2), 2)) 'SAV23     2     C/N     DRCOL
            m_lstChamp.Add(New Svar(Mid(data, 151, 2), 2)) 'SAV24     2     C/N   i VEHRG
            m_lstChamp.Add(New N0(Mid(data, 153, 3), 3)) 'SAV25     3   0 C/N   i COASV
            ' The first YN field appears at index 26, a single character at column 156.
            m_lstChamp.Add(New YN(Mid(data, 156, 1))) 'SAV26     1     C/N   i FACIN
            ' The label FXID4 recurs at indices 1, 27, 29, 31, 33 and 35. The properties below
            ' name them FXID4, FXID4_1 and FXID4_2 so each name stays unique.
            m_lstChamp.Add(New N0(Mid(data, 157, 4), 4)) 'SAV27   i 4   0 C/N   i FXID4
            m_lstChamp.Add(New N0(Mid(data, 161, 3), 3)) 'SAV28   i 3   0 C/N   i DRPCT
            m_lstChamp.Add(New N0(Mid(data, 164, 4), 4)) 'SAV29   i 4   0 C/N   i FXID4
            ' RSVSP labels both this field (index 30, columns 168 to 170) and SAV58 (index 58,
            ' columns 237 to 240).
            m_lstChamp.Add(New N0(Mid(data, 168, 3), 3)) 'SAV30   i 3   0 C/N     RSVSP
            m_lstChamp.Add(New N0(Mid(data, 171, 4), 4)) 'SAV31   i 4   0 C/N   i FXID4
            m_lstChamp.Add(New N0(Mid(data, 175, 3), 3)) 'SAV32   i 3   0 C/N     COMCT
            m_lstChamp.Add(New N0(Mid(data, 178, 4), 4)) 'SAV33   i 4   0 C/N   i FXID4
            m_lstChamp.Add(New N0(Mid(data, 182, 3), 3)) 'SAV34   i 3   0 C/N     SAPCT
            m_lstChamp.Add(New N0(Mid(data, 185, 4), 4)) 'SAV35   i 4   0 C/N   i FXID4
            m_lstChamp.Add(New N0(Mid(data, 189, 3), 3)) 'SAV36   i 3   0 C/N     EXPCT
            m_lstChamp.Add(New Svar(Mid(data, 192, 1), 1)) 'SAV37     1     C/N   i LUCDE
            m_lstChamp.Add(New N0(Mid(data, 193, 3), 3)) 'SAV38     3   0 C/N   i INVSO
            m_lstChamp.Add(New N0(Mid(data, 196, 6), 6)) 'SAV39   i 6   0 C/N   i ODOM1
            ' Indices 40 to 44 are five single-column YN fields at columns 202 to 206.
            m_lstChamp.Add(New YN(Mid(data, 202, 1))) 'SAV40     1     C/N   i ROIND
            m_lstChamp.Add(New YN(Mid(data, 203, 1))) 'SAV41     1     C/N   i ODIND
            m_lstChamp.Add(New YN(Mid(data, 204, 1))) 'SAV42     1     C/N   i DQIND
            m_lstChamp.Add(New YN(Mid(data, 205, 1))) 'SAV43     1     C/N   i MMIND
            m_lstChamp.Add(New YN(Mid(data, 206, 1))) 'SAV44     1     C/N   i FRIND
            m_lstChamp.Add(New N0(Mid(data, 207, 2), 2)) 'SAV45     2   0 C/N   i ODOMY
            m_lstChamp.Add(New Svar(Mid(data, 209, 1), 1)) 'SAV46     1     C/N   i M/KIND
            m_lstChamp.Add(New Svar(Mid(data, 210, 1), 1)) 'SAV47     1     C/N   i FORCD
            m_lstChamp.Add(New YN(Mid(data, 211, 1))) 'SAV48     1     C/N   i DOCDF
            ' Columns 212 to 217 are six wide. The next field starts at 218, keeping the slices
            ' continuous.
            m_lstChamp.Add(New S0(Mid(data, 212, 6), 6)) 'SAV49   i 6   0 CS/N   i PCMSP
            m_lstChamp.Add(New YN(Mid(data, 218, 1))) 'SAV50     1     C/N   i MFTDL
            m_lstChamp.Add(New YN(Mid(data, 219, 1))) 'SAV51     1     C/N   i BUYBK
            m_lstChamp.Add(New YN(Mid(data, 220, 1))) 'SAV52     1     C/N   i FRTIN
            ' S2 takes columns 221 to 227. Its column comment lists 2 in the decimals position,
            ' unlike the 0 on the S0 and N0 fields.
            m_lstChamp.Add(New S2(Mid(data, 221, 7), 7)) 'SAV53   i 7   2C/N   i FRTAC
            m_lstChamp.Add(New Svar(Mid(data, 228, 2), 2)) 'SAV54     2     C/N   i DPKLT
            m_lstChamp.Add(New Svar(Mid(data, 230, 2), 2)) 'SAV55     2     C/N   i DPKWD
            m_lstChamp.Add(New Svar(Mid(data, 232, 2), 2)) 'SAV56     2     C/N   i DPKHT
            ' N1 covers columns 234 to 236. Its column comment lists 1 where the others list a
            ' single digit or none.
            m_lstChamp.Add(New N1(Mid(data, 234, 3), 3)) 'SAV57     3 1 0C/N   i UDS3A
            ' The last slice, columns 237 to 240, ends exactly at m_Len. Appending a field beyond
            ' it would need m_Len and the padding widths to grow with it.
            m_lstChamp.Add(New N0(Mid(data, 237, 4), 4)) 'SAV58     4   0 C/N     RSVSP

        End Sub

        ''' <summary>
        ''' SAV01 and VEHNO both read and replace index 0. The numbered name matches the SAV01
        ''' comment on the first SetData line.
        ''' </summary>
        Public Property SAV01 As N0
            Get
                Return m_lstChamp.Item(0)
            End Get
            Set(value As N0)
                m_lstChamp.Item(0) = value
            End Set
        End Property
        ''' <summary>
        ''' Same element as SAV01, so a value assigned here is what SAV01 returns.
        ''' </summary>
        Public Property VEHNO As N0
            Get
                Return m_lstChamp.Item(0)
            End Get
            Set(value As N0)
                m_lstChamp.Item(0) = value
            End Set
        End Property
        Public Property SAV02 As N0
            Get
                Return m_lstChamp.Item(1)
            End Get
            Set(value As N0)
                m_lstChamp.Item(1) = value
            End Set
        End Property
        ''' <summary>
        ''' FXID4 without a suffix refers only to index 1 (columns 34 to 37). The later FXID4
        ''' columns use the suffixed names.
        ''' </summary>
        Public Property FXID4 As N0
            Get
                Return m_lstChamp.Item(1)
            End Get
            Set(value As N0)
                m_lstChamp.Item(1) = value
            End Set
        End Property
        ''' <summary>
        ''' SAV03 and VEHCO at index 2 return the Svar built from columns 38 to 41.
        ''' </summary>
        Public Property SAV03 As Svar
            Get
                Return m_lstChamp.Item(2)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(2) = value
            End Set
        End Property
        Public Property VEHCO As Svar
            Get
                Return m_lstChamp.Item(2)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(2) = value
            End Set
        End Property
        ''' <summary>
        ''' SAV04 and VEHYR are typed DTCY to match the object SetData stores at index 3. Assigning
        ''' any other field type to it is refused by the property type.
        ''' </summary>
        Public Property SAV04 As DTCY
            Get
                Return m_lstChamp.Item(3)
            End Get
            Set(value As DTCY)
                m_lstChamp.Item(3) = value
            End Set
        End Property
        Public Property VEHYR As DTCY
            Get
                Return m_lstChamp.Item(3)
            End Get
            Set(value As DTCY)
                m_lstChamp.Item(3) = value
            End Set
        End Property
        ''' <summary>
        ''' SAV5A at index 4 and SAV5B at index 5 are the two slots that shift later numbering, so
        ''' SAV06 comes right after at index 6.
        ''' </summary>
        Public Property SAV5A As Svar
            Get
                Return m_lstChamp.Item(4)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(4) = value
            End Set
        End Property
        Public Property VEHMK As Svar
            Get
                Return m_lstChamp.Item(4)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(4) = value
            End Set
        End Property
        Public Property SAV5B As Svar
            Get
                Return m_lstChamp.Item(5)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(5) = value
            End Set
        End Property
        Public Property VEHMD As Svar
            Get
                Return m_lstChamp.Item(5)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(5) = value
            End Set
        End Property
        Public Property SAV06 As Svar
            Get
                Return m_lstChamp.Item(6)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(6) = value
            End Set
        End Property
        Public Property BODCT As Svar
            Get
                Return m_lstChamp.Item(6)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(6) = value
            End Set
        End Property
        Public Property SAV07 As Svar
            Get
                Return m_lstChamp.Item(7)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(7) = value
            End Set
        End Property
        ''' <summary>
        ''' VIN is the mnemonic for index 7, the 20-character Svar from columns 78 to 97.
        ''' </summary>
        Public Property VIN As Svar
            Get
                Return m_lstChamp.Item(7)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(7) = value
            End Set
        End Property
        Public Property SAV08 As N0
            Get
                Return m_lstChamp.Item(8)
            End Get
            Set(value As N0)
                m_lstChamp.Item(8) = value
            End Set
        End Property
        Public Property NOCYL As N0
            Get
                Return m_lstChamp.Item(8)
            End Get
            Set(value As N0)
                m_lstChamp.Item(8) = value
            End Set
        End Property
        Public Property SAV09 As N0
            Get
                Return m_lstChamp.Item(9)
            End Get
            Set(value As N0)
                m_lstChamp.Item(9) = value
            End Set
        End Property
        Public Property DISPL As N0
            Get
                Return m_lstChamp.Item(9)
            End Get
            Set(value As N0)
                m_lstChamp.Item(9) = value
            End Set
        End Property
        ''' <summary>
        ''' SAV10 and DTPUR are typed DT4 to match index 10, columns 104 to 107.
        ''' </summary>
        Public Property SAV10 As DT4
            Get
                Return m_lstChamp.Item(10)
            End Get
            Set(value As DT4)
                m_lstChamp.Item(10) = value
            End Set
        End Property
        Public Property DTPUR As DT4
            Get
                Return m_lstChamp.Item(10)
            End Get
            Set(value As DT4)
                m_lstChamp.Item(10) = value
            End Set
        End Property
        Public Property SAV11 As Svar
            Get
                Return m_lstChamp.Item(11)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(11) = value
            End Set
        End Property
        Public Property NEWUS As Svar
            Get
                Return m_lstChamp.Item(11)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(11) = value
            End Set
        End Property
        ''' <summary>
        ''' SAV12 and PURPR return the S0 from columns 109 to 115. SAV13 and LIST at index 13 cover
        ''' columns 116 to 122.
        ''' </summary>
        Public Property SAV12 As S0
            Get
                Return m_lstChamp.Item(12)
            End Get
            Set(value As S0)
                m_lstChamp.Item(12) = value
            End Set
        End Property
        Public Property PURPR As S0
            Get
                Return m_lstChamp.Item(12)
            End Get
            Set(value As S0)
                m_lstChamp.Item(12) = value
            End Set
        End Property
        Public Property SAV13 As S0
            Get
                Return m_lstChamp.Item(13)
            End Get
            Set(value As S0)
                m_lstChamp.Item(13) = value
            End Set
        End Property
        ''' <summary>
        ''' LIST is the mnemonic for index 13, shared with SAV13.
        ''' </summary>
        Public Property LIST As S0
            Get
                Return m_lstChamp.Item(13)
            End Get
            Set(value As S0)
                m_lstChamp.Item(13) = value
            End Set
        End Property
        ''' <summary>
        ''' SAV14 and TRUCK are typed N0 to match index 14, even though its column comment reads
        ''' CS/N like the two S0 fields before it.
        ''' </summary>
        Public Property SAV14 As N0
            Get
                Return m_lstChamp.Item(14)
            End Get
            Set(value As N0)
                m_lstChamp.Item(14) = value
            End Set
        End Property
        Public Property TRUCK As N0
            Get
                Return m_lstChamp.Item(14)
            End Get
            Set(value As N0)
                m_lstChamp.Item(14) = value
            End Set
        End Property
        Public Property SAV15 As Svar
            Get
                Return m_lstChamp.Item(15)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(15) = value
            End Set
        End Property
        Public Property PROV As Svar
            Get
                Return m_lstChamp.Item(15)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(15) = value
            End Set
        End Property
        Public Property SAV16 As Svar
            Get
                Return m_lstChamp.Item(16)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(16) = value
            End Set
        End Property
        Public Property GARCD As Svar
            Get
                Return m_lstChamp.Item(16)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(16) = value
            End Set
        End Property
        Public Property SAV17 As Svar
            Get
                Return m_lstChamp.Item(17)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(17) = value
            End Set
        End Property
        Public Property RATER As Svar
            Get
                Return m_lstChamp.Item(17)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(17) = value
            End Set
        End Property
        Public Property SAV18 As Svar
            Get
                Return m_lstChamp.Item(18)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(18) = value
            End Set
        End Property
        Public Property TWNCD As Svar
            Get
                Return m_lstChamp.Item(18)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(18) = value
            End Set
        End Property
        Public Property SAV19 As Svar
            Get
                Return m_lstChamp.Item(19)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(19) = value
            End Set
        End Property
        Public Property LOCAT As Svar
            Get
                Return m_lstChamp.Item(19)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(19) = value
            End Set
        End Property
        Public Property SAV20 As Svar
            Get
                Return m_lstChamp.Item(20)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(20) = value
            End Set
        End Property
        Public Property DRICL As Svar
            Get
                Return m_lstChamp.Item(20)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(20) = value
            End Set
        End Property
        Public Property SAV21 As Svar
            Get
                Return m_lstChamp.Item(21)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(21) = value
            End Set
        End Property
        Public Property SUBCL As Svar
            Get
                Return m_lstChamp.Item(21)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(21) = value
            End Set
        End Property
        Public Property SAV22 As Svar
            Get
                Return m_lstChamp.Item(22)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(22) = value
            End Set
        End Property
        Public Property DRTPL As Svar
            Get
                Return m_lstChamp.Item(22)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(22) = value
            End Set
        End Property
        Public Property SAV23 As Svar
            Get
                Return m_lstChamp.Item(23)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(23) = value
            End Set
        End Property
        Public Property DRCOL As Svar
            Get
                Return m_lstChamp.Item(23)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(23) = value
            End Set
        End Property
        Public Property SAV24 As Svar
            Get
                Return m_lstChamp.Item(24)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(24) = value
            End Set
        End Property
        Public Property VEHRG As Svar
            Get
                Return m_lstChamp.Item(24)
            End Get
            Set(value As Svar)
                m_lstChamp.Item(24) = value
            End Set
        End Property
        Public Property SAV25 As N0
            Get
                Return m_lstChamp.Item(25)
            End Get
            Set(value As N0)
                m_lstChamp.Item(25) = value
            End Set
        End Property
        Public Property COASV As N0
            Get
                Return m_lstChamp.Item(25)
            End Get
            Set(value As N0)
                m_lstChamp.Item(25) = value
            End Set
        End Property
        ''' <summary>
        ''' SAV26 and FACIN are the first YN-typed pair on this class and map to the single
        ''' character at column 156.
        ''' </summary>
        Public Property SAV26 As YN
            Get
                Return m_lstChamp.Item(26)
            End Get
            Set(value As YN)
                m_lstChamp.Item(26) = value
            End Set
        End Property
        Public Property FACIN As YN
            Get
                Return m_lstChamp.Item(26)
            End Get
            Set(value As YN)
                m_lstChamp.Item(26) = value
            End Set
        End Property
        Public Property SAV27 As N0
            Get
                Return m_lstChamp.Item(27)
            End Get
            Set(value As N0)
                m_lstChamp.Item(27) = value
            End Set
        End Property
        ''' <summary>
        ''' FXID4_1 maps to index 27 (columns 157 to 160), the same element as SAV27. The suffix
        ''' only keeps the name distinct from FXID4 at index 1.
        ''' </summary>
        Public Property FXID4_1 As N0
            Get
                Return m_lstChamp.Item(27)
            End Get
            Set(value As N0)
                m_lstChamp.Item(27) = value
            End Set
        End Property
        Public Property SAV28 As N0
            Get
                Return m_lstChamp.Item(28)
            End Get
            Set(value As N0)
                m_lstChamp.Item(28) = value
            End Set
        End Property
        Public Property DRPCT As N0
            Get
                Return m_lstChamp.Item(28)
            End Get
            Set(value As N0)
                m_lstChamp.Item(28) = value
            End Set
        End Property
        Public Property SAV29 As N0
            Get
                Return m_lstChamp.Item(29)
            End Get
            Set(value As N0)
                m_lstChamp.Item(29) = value
            End Set
        End Property
        ''' <summary>
        ''' FXID4_2 maps to index 29 (columns 164 to 167), shared with SAV29.
        ''' </summary>
        Public Property FXID4_2 As N0
            Get
                Return m_lstChamp.Item(29)
            End Get
            Set(value As N0)
                m_lstChamp.Item(29) = value
            End Set
        End Property
        ''' <summary>
        ''' SAV30 returns index 30, the N0 from columns 168 to 170, and no second name is paired
        ''' with it.
        ''' </summary>
        Public Property SAV30 As N0
            Get
                Return m_lstChamp.Item(30)
            End Get
            Set(value As N0)
                m_lstChamp.Item(30) = value
            End Set
        End Property
    End Class
End Class
