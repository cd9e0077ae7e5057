' Models fixed-width 240-character download lines as typed records nested in cDownload and derived
' from LigneDownload, for element codes 5BNG, 5BPI, 9BPI and 6CAF. A received line goes to a
' constructor, which sets the type code and length, reports a length mismatch and pads short input
' with '?'. The same string then goes to the header object, the subheader object and SetData.
' SetData cuts it with Mid into typed field objects and appends them to the shared m_lstChamp
' list. Properties expose each list slot, mostly under two names bound to the same index, so
' SetData must have filled the list before any property is read.
Imports System.Xml.XPath
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports BelmeRen

Partial Public Class cDownload
    Implements IDisposable
#Region "Data members"
#Region "EDI Lines"
#Region "5"
    Partial Public Class ld_5BNG
        Inherits LigneDownload
        ''' <summary>
        ''' Slot 0 of m_lstChamp is read back as a DT6, and the getter's CType throws
        ''' InvalidCastException if that slot holds another type. The list must already contain the
        ''' slot, or the index access fails. The setter replaces the object stored in the slot
        ''' rather than changing its content.
        ''' </summary>
        Public Property EFFDT As DT6
            Get
                Return CType(m_lstChamp(0), DT6)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(0) = Value
            End Set
        End Property
        ''' <summary>
        ''' BNG02 and EFFTM are two names for slot 1, so a value set through one is what the other
        ''' returns. The same pairing holds for each later BNGnn/mnemonic pair here, slots 2 through
        ''' 9, while EFFDT alone names slot 0.
        ''' </summary>
        Public Property BNG02 As N0
            Get
                Return CType(m_lstChamp(1), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(1) = Value
            End Set
        End Property
        Public Property EFFTM As N0
            Get
                Return CType(m_lstChamp(1), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(1) = Value
            End Set
        End Property
        ''' <summary>
        ''' Slots 2 and 3 alternate DT6 and N0 exactly like slots 0 and 1, so BNG03/EXPDT pairs with
        ''' BNG04/EXPTM the way EFFDT pairs with BNG02/EFFTM.
        ''' </summary>
        Public Property BNG03 As DT6
            Get
                Return CType(m_lstChamp(2), DT6)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(2) = Value
            End Set
        End Property
        Public Property EXPDT As DT6
            Get
                Return CType(m_lstChamp(2), DT6)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(2) = Value
            End Set
        End Property
        Public Property BNG04 As N0
            Get
                Return CType(m_lstChamp(3), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(3) = Value
            End Set
        End Property
        Public Property EXPTM As N0
            Get
                Return CType(m_lstChamp(3), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(3) = Value
            End Set
        End Property
        ''' <summary>
        ''' Slots 4, 6 and 7 are Svar values, each with two names. Assigning through BDRNO, BNPCD or
        ''' FORM changes what BNG05, BNG07 or BNG08 return.
        ''' </summary>
        Public Property BNG05 As Svar
            Get
                Return CType(m_lstChamp(4), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(4) = Value
            End Set
        End Property
        Public Property BDRNO As Svar
            Get
                Return CType(m_lstChamp(4), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(4) = Value
            End Set
        End Property
        ''' <summary>
        ''' Slots 5 and 8 hold YN objects. Storing a different field type there makes these getters
        ''' throw on the cast.
        ''' </summary>
        Public Property BNG06 As YN
            Get
                Return CType(m_lstChamp(5), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(5) = Value
            End Set
        End Property
        Public Property NBIND As YN
            Get
                Return CType(m_lstChamp(5), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(5) = Value
            End Set
        End Property
        Public Property BNG07 As Svar
            Get
                Return CType(m_lstChamp(6), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(6) = Value
            End Set
        End Property
        Public Property BNPCD As Svar
            Get
                Return CType(m_lstChamp(6), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(6) = Value
            End Set
        End Property
        Public Property BNG08 As Svar
            Get
                Return CType(m_lstChamp(7), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(7) = Value
            End Set
        End Property
        Public Property FORM As Svar
            Get
                Return CType(m_lstChamp(7), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(7) = Value
            End Set
        End Property
        Public Property BNG09 As YN
            Get
                Return CType(m_lstChamp(8), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(8) = Value
            End Set
        End Property
        Public Property NSIND As YN
            Get
                Return CType(m_lstChamp(8), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(8) = Value
            End Set
        End Property
        ''' <summary>
        ''' Slot 9 is the only DT8 in this class. In ld_5BPI, DT8 values are built from 8-character
        ''' slices and DT6 values from 6-character ones.
        ''' </summary>
        Public Property BNG10 As DT8
            Get
                Return CType(m_lstChamp(9), DT8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(9) = Value
            End Set
        End Property
        Public Property QVADT As DT8
            Get
                Return CType(m_lstChamp(9), DT8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(9) = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' A 5BPI line is 240 characters long. Its leading part goes to the header and subheader
    ''' objects, and positions 31 to 231 are cut into 36 typed fields. Each field is exposed twice,
    ''' by a BPInn code and by a mnemonic, and both names are bound to the same slot of m_lstChamp.
    ''' </summary>
    Public Class ld_5BPI
        Inherits LigneDownload
        ''' <summary>
        ''' AutoFill=True builds a template record with no input data. With AutoFill=False only the
        ''' type code and length are set and this constructor adds no field, so the field properties
        ''' cannot be used until SetData has run.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            ' The type code and length are assigned first, so they already hold 5BPI and 240 when
            ' the header, subheader and field parsing run below.
            m_TypeElement = "5BPI"
            m_Len = 240
            If AutoFill Then
                ' The header is loaded from 10 blanks only, a shorter string than the full line
                ' the data constructor passes to it.
                Dim data As String = Space(10)
                Entete.SetData(data)
                ' PadRight keeps the 10 blanks and adds 20 more, giving 30. CType(" ", Char) turns
                ' the one-space string into the pad character.
                data = data.PadRight(30, CType(" ", Char))
                SousEntete.SetData(data)
                ' Positions 31 to 240 become '?', so every field is built from a run of '?'
                ' characters: POLNO from 25 of them, the DT6 at 81 from six, the YN flags from one
                ' each.
                data = data.PadRight(m_Len, CType("?", Char))
                SetData(data)
                ' The group designator and length are written last, after Entete.SetData, so these
                ' two header values come from ElementType and ElementLen rather than from the
                ' blank string.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub
        ''' <summary>
        ''' Parses one received line. The same whole string is handed to the header, the subheader
        ''' and SetData, so each part reads its own positions from one shared 240-character layout.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "5BPI"
            m_Len = 240
            ' A length mismatch shows a modal message, and parsing still continues afterwards.
            ' Longer input is kept whole, and SetData ignores everything past position 231;
            ' shorter input is padded in the next step.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 5BPI (data<>len)")
                If Len(data) < m_Len Then
                    ' A 200-character line gets 40 '?' appended. The S2 at 193–204 then holds
                    ' eight real characters and four '?', and every field from the YN at 205 to
                    ' the 13-character field at 219 is parsed from '?' only.
                    data = data.PadRight(m_Len, "?"c)
                End If
            End If
            ' Header, then subheader, then fields. SetData appends to m_lstChamp, so it has to run
            ' once on an empty list to keep POLNO at index 0.
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub
        ''' <summary>
        ''' Cuts the record into 36 fields with Mid, whose positions are 1-based, and appends them
        ''' in order, so list index n holds the (n+1)-th field, which every property below relies
        ''' on. Each start is the previous start plus its width (31+25=56, 56+10=66, 66+6=72), so
        ''' resizing or inserting a field shifts every later position and index. A second call
        ''' appends 36 more entries, while the properties keep reading the first 36.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            ' Index 0 is the 25 characters at 31–55, and index 1 the 10 characters at 56–65.
            m_lstChamp.Add(New Svar(Mid(data, 31, 25), 25))
            m_lstChamp.Add(New Svar(Mid(data, 56, 10), 10))
            m_lstChamp.Add(New Svar(Mid(data, 66, 6), 6))
            m_lstChamp.Add(New Svar(Mid(data, 72, 5), 5))
            m_lstChamp.Add(New Svar(Mid(data, 77, 4), 4))
            ' Indices 5 and 6 are DT6 values from 81–86 and 87–92. DT6 takes no width argument,
            ' unlike Svar, N0 and S2, which are given their width explicitly.
            m_lstChamp.Add(New DT6(Mid(data, 81, 6)))
            m_lstChamp.Add(New DT6(Mid(data, 87, 6)))
            m_lstChamp.Add(New Svar(Mid(data, 93, 8), 8))
            m_lstChamp.Add(New DT8(Mid(data, 101, 8)))
            ' Index 9 is a 3-character N0 at 109–111. Indices 10 and 11 are 12-character S2 values
            ' at 112–123 and 124–135.
            m_lstChamp.Add(New N0(Mid(data, 109, 3), 3))
            m_lstChamp.Add(New S2(Mid(data, 112, 12), 12))
            m_lstChamp.Add(New S2(Mid(data, 124, 12), 12))
            m_lstChamp.Add(New Svar(Mid(data, 136, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 137, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 138, 1), 1))
            ' Index 15 uses SvarBLMCD instead of Svar for the single character at 139, and BPI16
            ' and BLMCD are typed SvarBLMCD to match.
            m_lstChamp.Add(New SvarBLMCD(Mid(data, 139, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 140, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 142, 1), 1))
            ' YN fields are single characters built without a width argument. Indices 18, 23, 24,
            ' 28, 30, 31, 32 and 34 are YN.
            m_lstChamp.Add(New YN(Mid(data, 143, 1)))
            m_lstChamp.Add(New Svar(Mid(data, 144, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 145, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 146, 4), 4))
            m_lstChamp.Add(New Svar(Mid(data, 150, 6), 6))
            m_lstChamp.Add(New YN(Mid(data, 156, 1)))
            m_lstChamp.Add(New YN(Mid(data, 157, 1)))
            m_lstChamp.Add(New Svar(Mid(data, 158, 10), 10))
            m_lstChamp.Add(New Svar(Mid(data, 168, 25), 25))
            m_lstChamp.Add(New S2(Mid(data, 193, 12), 12))
            m_lstChamp.Add(New YN(Mid(data, 205, 1)))
            ' Index 29, an 8-character DT8 at 206–213, sits between the YN at 205 and the YN flags
            ' at 214–216.
            m_lstChamp.Add(New DT8(Mid(data, 206, 8)))
            m_lstChamp.Add(New YN(Mid(data, 214, 1)))
            m_lstChamp.Add(New YN(Mid(data, 215, 1)))
            m_lstChamp.Add(New YN(Mid(data, 216, 1)))
            m_lstChamp.Add(New Svar(Mid(data, 217, 1), 1))
            m_lstChamp.Add(New YN(Mid(data, 218, 1)))
            ' Last field, index 35: 13 characters at 219–231. Positions 232–240 are not read by
            ' SetData, so their content does not reach any property.
            m_lstChamp.Add(New Svar(Mid(data, 219, 13), 13))
        End Sub
        ''' <summary>
        ''' BPI01 and POLNO both use index 0, so a value set through one is what the other returns.
        ''' This pairing continues down to BPI36/MARNO at index 35.
        ''' </summary>
        Public Property BPI01 As Svar
            Get
                Return CType(m_lstChamp(0), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(0) = Value
            End Set
        End Property
        Public Property POLNO As Svar
            Get
                Return CType(m_lstChamp(0), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(0) = Value
            End Set
        End Property
        Public Property BPI02 As Svar
            Get
                Return CType(m_lstChamp(1), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property
        Public Property BACNO As Svar
            Get
                Return CType(m_lstChamp(1), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property
        Public Property BPI03 As Svar
            Get
                Return CType(m_lstChamp(2), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(2) = Value
            End Set
        End Property
        Public Property COCD As Svar
            Get
                Return CType(m_lstChamp(2), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(2) = Value
            End Set
        End Property
        Public Property BPI04 As Svar
            Get
                Return CType(m_lstChamp(3), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property
        Public Property LOBCD As Svar
            Get
                Return CType(m_lstChamp(3), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property
        Public Property BPI05 As Svar
            Get
                Return CType(m_lstChamp(4), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(4) = Value
            End Set
        End Property
        Public Property LOBSC As Svar
            Get
                Return CType(m_lstChamp(4), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(4) = Value
            End Set
        End Property
        ''' <summary>
        ''' BPI06/EFFDT and BPI07/EXPDT cast to DT6, matching the DT6 objects SetData places at
        ''' indices 5 and 6. A mismatched object there makes the getter throw.
        ''' </summary>
        Public Property BPI06 As DT6
            Get
                Return CType(m_lstChamp(5), DT6)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(5) = Value
            End Set
        End Property
        Public Property EFFDT As DT6
            Get
                Return CType(m_lstChamp(5), DT6)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(5) = Value
            End Set
        End Property
        Public Property BPI07 As DT6
            Get
                Return CType(m_lstChamp(6), DT6)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(6) = Value
            End Set
        End Property
        Public Property EXPDT As DT6
            Get
                Return CType(m_lstChamp(6), DT6)
            End Get
            Set(ByVal Value As DT6)
                m_lstChamp(6) = Value
            End Set
        End Property
        Public Property BPI08 As Svar
            Get
                Return CType(m_lstChamp(7), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(7) = Value
            End Set
        End Property
        Public Property PRDSC As Svar
            Get
                Return CType(m_lstChamp(7), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(7) = Value
            End Set
        End Property
        Public Property BPI09 As DT8
            Get
                Return CType(m_lstChamp(8), DT8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(8) = Value
            End Set
        End Property
        Public Property OPIDT As DT8
            Get
                Return CType(m_lstChamp(8), DT8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(8) = Value
            End Set
        End Property
        ''' <summary>
        ''' Slot 9 is the 3-character N0 parsed from 109–111.
        ''' </summary>
        Public Property BPI10 As N0
            Get
                Return CType(m_lstChamp(9), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(9) = Value
            End Set
        End Property
        Public Property RTERM As N0
            Get
                Return CType(m_lstChamp(9), N0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(9) = Value
            End Set
        End Property
        ''' <summary>
        ''' Indices 10 and 11 are the first two S2 fields, both 12 characters wide. The getters
        ''' assume SetData's order puts S2 objects there.
        ''' </summary>
        Public Property BPI11 As S2
            Get
                Return CType(m_lstChamp(10), S2)
            End Get
            Set(ByVal Value As S2)
                m_lstChamp(10) = Value
            End Set
        End Property
        Public Property FPREM As S2
            Get
                Return CType(m_lstChamp(10), S2)
            End Get
            Set(ByVal Value As S2)
                m_lstChamp(10) = Value
            End Set
        End Property
        Public Property BPI12 As S2
            Get
                Return CType(m_lstChamp(11), S2)
            End Get
            Set(ByVal Value As S2)
                m_lstChamp(11) = Value
            End Set
        End Property
        Public Property CPREM As S2
            Get
                Return CType(m_lstChamp(11), S2)
            End Get
            Set(ByVal Value As S2)
                m_lstChamp(11) = Value
            End Set
        End Property
        Public Property BPI13 As Svar
            Get
                Return CType(m_lstChamp(12), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(12) = Value
            End Set
        End Property
        Public Property OTINS As Svar
            Get
                Return CType(m_lstChamp(12), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(12) = Value
            End Set
        End Property
        Public Property BPI14 As Svar
            Get
                Return CType(m_lstChamp(13), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(13) = Value
            End Set
        End Property
        Public Property SGNBY As Svar
            Get
                Return CType(m_lstChamp(13), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(13) = Value
            End Set
        End Property
        Public Property BPI15 As Svar
            Get
                Return CType(m_lstChamp(14), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(14) = Value
            End Set
        End Property
        Public Property STERM As Svar
            Get
                Return CType(m_lstChamp(14), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(14) = Value
            End Set
        End Property
        ''' <summary>
        ''' The property type is SvarBLMCD, not Svar, because SetData stores a SvarBLMCD at index
        ''' 15; a plain Svar cannot be assigned through these setters.
        ''' </summary>
        Public Property BPI16 As SvarBLMCD
            Get
                Return CType(m_lstChamp(15), SvarBLMCD)
            End Get
            Set(ByVal Value As SvarBLMCD)
                m_lstChamp(15) = Value
            End Set
        End Property
        Public Property BLMCD As SvarBLMCD
            Get
                Return CType(m_lstChamp(15), SvarBLMCD)
            End Get
            Set(ByVal Value As SvarBLMCD)
                m_lstChamp(15) = Value
            End Set
        End Property
        Public Property BPI17 As Svar
            Get
                Return CType(m_lstChamp(16), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(16) = Value
            End Set
        End Property
        Public Property PAYOR As Svar
            Get
                Return CType(m_lstChamp(16), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(16) = Value
            End Set
        End Property
        Public Property BPI18 As Svar
            Get
                Return CType(m_lstChamp(17), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(17) = Value
            End Set
        End Property
        Public Property LANCD As Svar
            Get
                Return CType(m_lstChamp(17), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(17) = Value
            End Set
        End Property
        Public Property BPI19 As YN
            Get
                Return CType(m_lstChamp(18), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(18) = Value
            End Set
        End Property
        Public Property RSBND As YN
            Get
                Return CType(m_lstChamp(18), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(18) = Value
            End Set
        End Property
        Public Property BPI20 As Svar
            Get
                Return CType(m_lstChamp(19), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(19) = Value
            End Set
        End Property
        Public Property DHCD As Svar
            Get
                Return CType(m_lstChamp(19), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(19) = Value
            End Set
        End Property
        Public Property BPI21 As Svar
            Get
                Return CType(m_lstChamp(20), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(20) = Value
            End Set
        End Property
        Public Property MULIN As Svar
            Get
                Return CType(m_lstChamp(20), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(20) = Value
            End Set
        End Property
        Public Property BPI22 As Svar
            Get
                Return CType(m_lstChamp(21), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(21) = Value
            End Set
        End Property
        Public Property GRPNO As Svar
            Get
                Return CType(m_lstChamp(21), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(21) = Value
            End Set
        End Property
        Public Property BPI23 As Svar
            Get
                Return CType(m_lstChamp(22), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(22) = Value
            End Set
        End Property
        ''' <summary>
        ''' COCD_1 names index 22, the 6-character field at 150–155. This is a different slot from
        ''' COCD at index 2, which reads 66–71.
        ''' </summary>
        Public Property COCD_1 As Svar
            Get
                Return CType(m_lstChamp(22), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(22) = Value
            End Set
        End Property
        Public Property BPI24 As YN
            Get
                Return CType(m_lstChamp(23), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(23) = Value
            End Set
        End Property
        Public Property INSCA As YN
            Get
                Return CType(m_lstChamp(23), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(23) = Value
            End Set
        End Property
        Public Property BPI25 As YN
            Get
                Return CType(m_lstChamp(24), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(24) = Value
            End Set
        End Property
        Public Property PRINS As YN
            Get
                Return CType(m_lstChamp(24), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(24) = Value
            End Set
        End Property
        Public Property BPI26 As Svar
            Get
                Return CType(m_lstChamp(25), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(25) = Value
            End Set
        End Property
        Public Property BUSCL As Svar
            Get
                Return CType(m_lstChamp(25), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(25) = Value
            End Set
        End Property
        Public Property BPI27 As Svar
            Get
                Return CType(m_lstChamp(26), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(26) = Value
            End Set
        End Property
        Public Property QIDNO As Svar
            Get
                Return CType(m_lstChamp(26), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(26) = Value
            End Set
        End Property
        ''' <summary>
        ''' Index 27 is the third S2 field, 12 characters at 193–204.
        ''' </summary>
        Public Property BPI28 As S2
            Get
                Return CType(m_lstChamp(27), S2)
            End Get
            Set(ByVal Value As S2)
                m_lstChamp(27) = Value
            End Set
        End Property
        Public Property NTAMT As S2
            Get
                Return CType(m_lstChamp(27), S2)
            End Get
            Set(ByVal Value As S2)
                m_lstChamp(27) = Value
            End Set
        End Property
        Public Property BPI29 As YN
            Get
                Return CType(m_lstChamp(28), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(28) = Value
            End Set
        End Property
        Public Property COPIN As YN
            Get
                Return CType(m_lstChamp(28), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(28) = Value
            End Set
        End Property
        ''' <summary>
        ''' Index 29 is the class's second DT8, after OPIDT at index 8.
        ''' </summary>
        Public Property BPI30 As DT8
            Get
                Return CType(m_lstChamp(29), DT8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(29) = Value
            End Set
        End Property
        Public Property APPDT As DT8
            Get
                Return CType(m_lstChamp(29), DT8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(29) = Value
            End Set
        End Property
        Public Property BPI31 As YN
            Get
                Return CType(m_lstChamp(30), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(30) = Value
            End Set
        End Property
        Public Property AACIN As YN
            Get
                Return CType(m_lstChamp(30), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(30) = Value
            End Set
        End Property
        Public Property BPI32 As YN
            Get
                Return CType(m_lstChamp(31), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(31) = Value
            End Set
        End Property
        Public Property MAPIN As YN
            Get
                Return CType(m_lstChamp(31), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(31) = Value
            End Set
        End Property
        Public Property BPI33 As YN
            Get
                Return CType(m_lstChamp(32), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(32) = Value
            End Set
        End Property
        Public Property TXIND As YN
            Get
                Return CType(m_lstChamp(32), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(32) = Value
            End Set
        End Property
        Public Property BPI34 As Svar
            Get
                Return CType(m_lstChamp(33), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(33) = Value
            End Set
        End Property
        Public Property TXECD As Svar
            Get
                Return CType(m_lstChamp(33), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(33) = Value
            End Set
        End Property
        Public Property BPI35 As YN
            Get
                Return CType(m_lstChamp(34), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(34) = Value
            End Set
        End Property
        Public Property TXPIN As YN
            Get
                Return CType(m_lstChamp(34), YN)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(34) = Value
            End Set
        End Property
        Public Property BPI36 As Svar
            Get
                Return CType(m_lstChamp(35), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(35) = Value
            End Set
        End Property
        ''' <summary>
        ''' This is the last pair: index 35, the 13-character Svar that ends at position 231.
        ''' </summary>
        Public Property MARNO As Svar
            Get
                Return CType(m_lstChamp(35), Svar)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(35) = Value
            End Set
        End Property
    End Class
#End Region '5
#Region "9"
    ''' <summary>
    ''' A 9BPI line uses the same 240-character frame and the same two constructors as ld_5BPI but
    ''' maps only one field.
    ''' </summary>
    Public Class ld_9BPI
        Inherits LigneDownload
        ''' <summary>
        ''' Template path as in ld_5BPI: the header is loaded from 10 blanks, the subheader from 30
        ''' blanks, and the one field from 30 '?' characters.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "9BPI"
            m_Len = 240
            If AutoFill Then
                Dim data As String = Space(10)
                Entete.SetData(data)
                data = data.PadRight(30, CType(" ", Char))
                SousEntete.SetData(data)
                data = data.PadRight(m_Len, CType("?", Char))
                SetData(data)
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub
        ''' <summary>
        ''' A mismatch in length is reported and shorter input is padded with '?'. A 40-character
        ''' line therefore yields a field holding 10 real characters followed by 20 '?'.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "9BPI"
            m_Len = 240
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 9BPI (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?"c)
                End If
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub
        ''' <summary>
        ''' The single NM value is built from positions 31–60 with no width argument; its 30
        ''' characters come only from the Mid length. Later positions are not read here.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New NM(Mid(data, 31, 30)))
        End Sub
        ''' <summary>
        ''' BPI51 and GRPNM are two names for slot 0, the only slot SetData fills in this class.
        ''' </summary>
        Public Property BPI51 As NM
            Get
                Return CType(m_lstChamp(0), NM)
            End Get
            Set(ByVal Value As NM)
                m_lstChamp(0) = Value
            End Set
        End Property
        Public Property GRPNM As NM
            Get
                Return CType(m_lstChamp(0), NM)
            End Get
            Set(ByVal Value As NM)
                m_lstChamp(0) = Value
            End Set
        End Property
    End Class
#End Region '9
#Region "6"
    Partial Public Class ld_6CAF
        Inherits LigneDownload
        ''' <summary>
        ''' Same template rules as the other records, with type code 6CAF: blank header and
        ''' subheader, '?'-filled field area, then header designator and length.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "6CAF"
            m_Len = 240
            If AutoFill Then
                Dim data As String = Space(10)
                Entete.SetData(data)
                data = data.PadRight(30, CType(" ", Char))
                SousEntete.SetData(data)
                data = data.PadRight(m_Len, CType("?", Char))
                SetData(data)
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub
        ''' <summary>
        ''' Parses a received 6CAF line. A length mismatch is reported, shorter input is padded with
        ''' '?' to 240, and the same string is passed on to the header, the subheader and SetData.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "6CAF"
            m_Len = 240
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6CAF (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?"c)
                End If
            End If
            ' The order follows the other records: header and subheader first, then SetData, which
            ' fills m_lstChamp with this record's fields.
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub
    End Class
#End Region '6

#End Region
#End Region
End Class
#Region "Ligne EDI"
#End Region
