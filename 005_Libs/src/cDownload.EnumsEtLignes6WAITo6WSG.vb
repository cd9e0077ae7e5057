' Defines fixed-width download record lines that parse a 240-character string into an ordered list
' of typed field objects and expose each field by list index. The constructors of ld_6WOI and
' ld_6WSG set the type code and length, optionally build a blank record, and then pass one string
' to Entete, SousEntete and SetData, in that order. SetData appends one field object per fixed
' slice, so a field's index is its position in the Add sequence. Every field has two properties, a
' numbered name and a mnemonic, that read and write the same slot, so a change through one name
' shows through the other. ld_6WAI adds accessors for slots 21 to 43, and CommissionAssureur pairs
' a commission type with an amount. Option Strict Off lets the getters return list items as Svar,
' N0, DT8, YN, NM or S0 without an explicit cast, and the conversion is checked at run time.
Option Strict Off
Imports BelmeRen

Partial Public Class cDownload
    Implements IDisposable

    ''' <summary>
    ''' Values are set explicitly, so code that stores or compares these cases as integers keeps
    ''' working if members are reordered.
    ''' </summary>
    Public Enum eCaseText
        Upper = 0
        Lower = 1
        Normal = 2
        InChanger = 3
    End Enum


#Region "MEMBRES"
    ''' <summary>
    ''' Values are implicit, so Inconnu is 0 and JamaisTraitee is 1, and so on up to
    ''' EnleverParUtilisateur at 5. Inconnu is the value of an unassigned variable of this type.
    ''' Inserting a member in the middle would shift every later value and change what any stored
    ''' integer means.
    ''' </summary>
    Public Enum eDownloadStatus
        Inconnu
        JamaisTraitee
        TraiteeOK
        Message
        ErronneAVerifier
        EnleverParUtilisateur
    End Enum

    Partial Public Class ld_6WAI
        Inherits LigneDownload

        'IDC
        Public Property WAI22() As Svar
            Get
                ' Each WAInn property reads slot nn minus one, so WAI22 reads index 21 and WAI44
                ' reads index 43. Each slot also has a mnemonic alias declared right after the
                ' numbered property.
                Return m_lstChamp(21)

            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(21) = Value
            End Set
        End Property
        ''' <summary>
        ''' Same slot as WAI22. Assigning either property replaces the object at index 21 for both
        ''' names.
        ''' </summary>
        Public Property WALCD() As Svar
            Get
                Return m_lstChamp(21)

            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(21) = Value
            End Set
        End Property
        'LOC
        Public Property WAI23() As Svar
            Get
                Return m_lstChamp(22)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(22) = Value
            End Set
        End Property
        Public Property WILOC() As Svar
            Get
                Return m_lstChamp(22)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(22) = Value
            End Set
        End Property
        'MOY
        Public Property WAI24() As Svar
            Get
                Return m_lstChamp(23)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(23) = Value
            End Set
        End Property
        ''' <summary>
        ''' Despite the shared prefix, WALCD_1 is index 23 and WALCD is index 21, so the two refer
        ''' to different fields.
        ''' </summary>
        Public Property WALCD_1() As Svar
            Get
                Return m_lstChamp(23)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(23) = Value
            End Set
        End Property
        'AGT
        Public Property WAI25() As Svar
            Get
                Return m_lstChamp(24)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(24) = Value
            End Set
        End Property
        Public Property MOLOC() As Svar
            Get
                Return m_lstChamp(24)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(24) = Value
            End Set
        End Property
        'NSGR
        Public Property WAI26() As N0
            Get
                ' The getter's declared type has to match the object stored at this index. With
                ' Option Strict Off, a mismatch shows up only as a cast error at run time.
                Return m_lstChamp(25)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(25) = Value
            End Set
        End Property
        ''' <summary>
        ''' FXID4_1, FXID4_2 and FXID4_3 are the aliases of indexes 25, 26 and 27 in that order.
        ''' </summary>
        Public Property FXID4_1() As N0
            Get
                Return m_lstChamp(25)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(25) = Value
            End Set
        End Property
        'LARO
        Public Property WAI27() As N0
            Get
                Return m_lstChamp(26)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(26) = Value
            End Set
        End Property
        Public Property FXID4_2() As N0
            Get
                Return m_lstChamp(26)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(26) = Value
            End Set
        End Property
        'laernumero
        Public Property WAI28() As N0
            Get
                Return m_lstChamp(27)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(27) = Value
            End Set
        End Property
        Public Property FXID4_3() As N0
            Get
                Return m_lstChamp(27)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(27) = Value
            End Set
        End Property
        'NSCL
        Public Property WAI29() As Svar
            Get
                Return m_lstChamp(28)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(28) = Value
            End Set
        End Property
        Public Property MODEL() As Svar
            Get
                Return m_lstChamp(28)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(28) = Value
            End Set
        End Property
        'DATEDMP
        Public Property WAI30() As DT8
            Get
                ' Index 29 is read as DT8, the same type that SetData uses for the 8-character
                ' date slices in the other record classes.
                Return m_lstChamp(29)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(29) = Value
            End Set
        End Property
        Public Property DATEP() As DT8
            Get
                Return m_lstChamp(29)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(29) = Value
            End Set
        End Property
        'NEWCAR
        Public Property WAI31() As YN
            Get
                ' The YN-typed slots here are indexes 30, 38, 39, 40 and 42. Each is paired with a
                ' mnemonic ending in IND or IN.
                Return m_lstChamp(30)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(30) = Value
            End Set
        End Property
        Public Property PNIND() As YN
            Get
                Return m_lstChamp(30)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(30) = Value
            End Set
        End Property
        'LAUSE
        Public Property WAI32() As N0
            Get
                Return m_lstChamp(31)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(31) = Value
            End Set
        End Property
        Public Property VACON() As N0
            Get
                Return m_lstChamp(31)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(31) = Value
            End Set
        End Property
        'NSE
        Public Property WAI33() As Svar
            Get
                Return m_lstChamp(32)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(32) = Value
            End Set
        End Property
        Public Property WSTCD() As Svar
            Get
                Return m_lstChamp(32)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(32) = Value
            End Set
        End Property
        'NSGE
        Public Property WAI34() As Svar
            Get
                Return m_lstChamp(33)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(33) = Value
            End Set
        End Property
        Public Property WSDCD() As Svar
            Get
                Return m_lstChamp(33)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(33) = Value
            End Set
        End Property
        'LAUHT
        Public Property WAI35() As N0
            Get
                Return m_lstChamp(34)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(34) = Value
            End Set
        End Property
        Public Property VAEQU() As N0
            Get
                Return m_lstChamp(34)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(34) = Value
            End Set
        End Property
        'DOLMP
        Public Property WAI36() As Svar
            Get
                Return m_lstChamp(35)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(35) = Value
            End Set
        End Property
        Public Property PLANO() As Svar
            Get
                Return m_lstChamp(35)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(35) = Value
            End Set
        End Property
        'RGNO
        Public Property WAI37() As Svar
            Get
                Return m_lstChamp(36)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(36) = Value
            End Set
        End Property
        Public Property REGNO() As Svar
            Get
                Return m_lstChamp(36)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(36) = Value
            End Set
        End Property
        'USE
        Public Property WAI38() As N0
            Get
                Return m_lstChamp(37)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(37) = Value
            End Set
        End Property
        Public Property USDAY() As N0
            Get
                Return m_lstChamp(37)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(37) = Value
            End Set
        End Property
        'NEWPPI
        Public Property WAI39() As YN
            Get
                Return m_lstChamp(38)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(38) = Value
            End Set
        End Property
        Public Property PPIND() As YN
            Get
                Return m_lstChamp(38)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(38) = Value
            End Set
        End Property
        'NEWOC
        Public Property WAI40() As YN
            Get
                Return m_lstChamp(39)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(39) = Value
            End Set
        End Property
        Public Property OCIND() As YN
            Get
                Return m_lstChamp(39)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(39) = Value
            End Set
        End Property
        'NEWTL
        Public Property WAI41() As YN
            Get
                Return m_lstChamp(40)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(40) = Value
            End Set
        End Property
        Public Property TTLIN() As YN
            Get
                Return m_lstChamp(40)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(40) = Value
            End Set
        End Property
        'PRON
        Public Property WAI42() As Svar
            Get
                Return m_lstChamp(41)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(41) = Value
            End Set
        End Property
        Public Property PROV() As Svar
            Get
                Return m_lstChamp(41)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(41) = Value
            End Set
        End Property
        'NEWCSAI
        Public Property WAI43() As YN
            Get
                Return m_lstChamp(42)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(42) = Value
            End Set
        End Property
        Public Property CSAIN() As YN
            Get
                Return m_lstChamp(42)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(42) = Value
            End Set
        End Property
        'Revalo %
        Public Property WAI44() As N0
            Get
                Return m_lstChamp(43)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(43) = Value
            End Set
        End Property
        ''' <summary>
        ''' Index 43 is the highest slot that this class exposes by name.
        ''' </summary>
        Public Property DWRTO() As N0
            Get
                Return m_lstChamp(43)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(43) = Value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' A 240-character record of type 6WOI. The first 30 positions are left to Entete and
    ''' SousEntete, and twelve fields are parsed from position 31.
    ''' </summary>
    Public Class ld_6WOI
        Inherits LigneDownload

        ''' <summary>
        ''' With AutoFill True, the constructor builds a blank record whose field slices are all
        ''' question marks and whose header describes this record type. With AutoFill False, it only
        ''' sets the type code and length.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            ' The type code and length must be set first, because the padding below uses m_Len and
            ' the header step copies ElementType and ElementLen.
            m_TypeElement = "6WOI"
            m_Len = 240
            If AutoFill = True Then
                ' Ten spaces serve as the blank input for the header.
                Dim data As String = "          "
                Me.Entete.SetData(data)
                ' The string is padded to 30 spaces so that SousEntete receives a blank header
                ' area.
                data = data.PadRight(30, " "c)
                Me.SousEntete.SetData(data)
                ' Positions 31 to 240 become question marks, so each field built by SetData starts
                ' from a string of question marks, not from spaces.
                data = data.PadRight(m_Len, "?"c)
                SetData(data)
                ' These two assignments come after the three SetData calls, so the blank header
                ' gets this record's designator and length instead of the spaces it was built
                ' from.
                Me.Entete.GroupDesignator = Me.ElementType
                Me.Entete.GroupLength = Me.ElementLen
            End If
        End Sub

        ''' <summary>
        ''' Parses a record received as text. The same full string goes to Entete, SousEntete and
        ''' SetData.
        ''' </summary>
        Public Sub New(data As String)
            m_TypeElement = "6WOI"
            m_Len = 240
            ' A length other than 240 shows a message box, and construction then goes on.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6WOI (data<>len)")
                ' Shorter input is padded with question marks up to 240, so every Mid call in
                ' SetData finds its full slice. Longer input is kept as it is, and only its
                ' leading positions are read by SetData.
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Me.Entete.SetData(data)
            Me.SousEntete.SetData(data)
            SetData(data)
        End Sub
        ''' <summary>
        ''' Mid is 1-based, and the slices are contiguous. The fields cover positions 31 to 174 in
        ''' total, and positions 175 to 240 are not parsed. The indexes used by the properties
        ''' assume that these twelve objects are the first items in m_lstChamp.
        ''' </summary>
        Public Sub SetData(data As String)
            ' Index 0 is a 4-digit N0 at positions 31 to 34.
            m_lstChamp.Add(New N0(Mid(data, 31, 4), 4))
            ' Index 1 is a 60-character NM at positions 35 to 94. Each slice starts where the one
            ' before it ends, so 35 plus 60 gives the next start, 95.
            m_lstChamp.Add(New NM(Mid(data, 35, 60)))
            ' Index 2 is a DT8 at positions 95 to 102. Index 3 follows at positions 103 to 127,
            ' index 4 at 128 and 129, and index 5 at 130 to 154.
            m_lstChamp.Add(New DT8(Mid(data, 95, 8)))
            m_lstChamp.Add(New Svar(Mid(data, 103, 25), 25))
            m_lstChamp.Add(New Svar(Mid(data, 128, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 130, 25), 25))
            ' Indexes 6 and 7 are single-character YN flags at positions 155 and 156. Index 8 is a
            ' DT8 at positions 157 to 164.
            m_lstChamp.Add(New YN(Mid(data, 155, 1)))
            m_lstChamp.Add(New YN(Mid(data, 156, 1)))
            m_lstChamp.Add(New DT8(Mid(data, 157, 8)))
            ' Index 9 is a YN flag at position 165, and index 10 is a one-character Svar at
            ' position 166.
            m_lstChamp.Add(New YN(Mid(data, 165, 1)))
            m_lstChamp.Add(New Svar(Mid(data, 166, 1), 1))
            ' Index 11 is the last field, a DT8 at positions 167 to 174.
            m_lstChamp.Add(New DT8(Mid(data, 167, 8)))
        End Sub
        'NSCL
        Public Property WOI01() As N0
            Get
                ' WOI01 through WOI12 map to indexes 0 through 11, in the same order as the Add
                ' calls in SetData.
                Return m_lstChamp(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property
        Public Property FXID4() As N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property
        'NMLCND1
        Public Property WOI02() As NM
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal Value As NM)
                m_lstChamp(1) = Value
            End Set
        End Property
        Public Property DRVNM() As NM
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal Value As NM)
                m_lstChamp(1) = Value
            End Set
        End Property
        'DATPER
        Public Property WOI03() As DT8
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(2) = Value
            End Set
        End Property
        Public Property BIRDT() As DT8
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(2) = Value
            End Set
        End Property
        'INPNO1
        Public Property WOI04() As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property
        Public Property LICNO() As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property
        'PRONO
        Public Property WOI05() As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(4) = Value
            End Set
        End Property
        ''' <summary>
        ''' This PROV belongs to ld_6WOI and reads its 2-character slot at index 4. The PROV in
        ''' ld_6WAI is a separate property at index 41.
        ''' </summary>
        Public Property PROV() As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(4) = Value
            End Set
        End Property
        'CERNO
        Public Property WOI06() As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(5) = Value
            End Set
        End Property
        Public Property CERNO() As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(5) = Value
            End Set
        End Property
        'NEWPOI
        Public Property WOI07() As YN
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(6) = Value
            End Set
        End Property
        Public Property POIND() As YN
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(6) = Value
            End Set
        End Property
        'NEWSAI
        Public Property WOI08() As YN
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(7) = Value
            End Set
        End Property
        Public Property SAIND() As YN
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(7) = Value
            End Set
        End Property
        'MOUVDAT
        Public Property WOI09() As DT8
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(8) = Value
            End Set
        End Property
        Public Property MVRDT() As DT8
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(8) = Value
            End Set
        End Property
        'NCC
        Public Property WOI10() As YN
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(9) = Value
            End Set
        End Property
        Public Property CCGIN() As YN
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(9) = Value
            End Set
        End Property
        'LICE
        Public Property WOI11() As Svar
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(10) = Value
            End Set
        End Property
        Public Property LICCD() As Svar
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(10) = Value
            End Set
        End Property
        'DATLIC
        Public Property WOI12() As DT8
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(11) = Value
            End Set
        End Property
        Public Property LICDT() As DT8
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(11) = Value
            End Set
        End Property

    End Class
    ''' <summary>
    ''' A 240-character record of type 6WSG. It follows the same construction rules as ld_6WOI but
    ''' parses only four fields.
    ''' </summary>
    Public Class ld_6WSG
        Inherits LigneDownload

        ''' <summary>
        ''' Builds the same blank record as the AutoFill path of ld_6WOI, with 6WSG as the type
        ''' code.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "6WSG"
            m_Len = 240
            If AutoFill = True Then
                Dim data As String = "          "
                Me.Entete.SetData(data)
                data = data.PadRight(30, " "c)
                Me.SousEntete.SetData(data)
                ' Everything after the 30-character header area becomes question marks before
                ' SetData parses the fields.
                data = data.PadRight(m_Len, "?"c)
                SetData(data)
                Me.Entete.GroupDesignator = Me.ElementType
                Me.Entete.GroupLength = Me.ElementLen
            End If
        End Sub

        ''' <summary>
        ''' A length mismatch shows a message box. Short input is padded with question marks, and
        ''' long input is passed through unchanged.
        ''' </summary>
        Public Sub New(data As String)
            m_TypeElement = "6WSG"
            m_Len = 240
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6WSG (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Me.Entete.SetData(data)
            Me.SousEntete.SetData(data)
            SetData(data)
        End Sub
        ''' <summary>
        ''' The fields cover positions 31 to 48, and positions 49 to 240 are not parsed. The four
        ''' objects must be the first items in m_lstChamp for WSG01 to WSG04 to find them at indexes
        ''' 0 to 3.
        ''' </summary>
        Public Sub SetData(data As String)
            ' Index 0 is positions 31 to 34 and index 1 is positions 35 and 36. The next slice
            ' starts at 37 because 35 plus 2 gives 37.
            m_lstChamp.Add(New N0(Mid(data, 31, 4), 4))
            m_lstChamp.Add(New Svar(Mid(data, 35, 2), 2))
            ' Index 2 is a 3-digit N0 at positions 37 to 39.
            m_lstChamp.Add(New N0(Mid(data, 37, 3), 3))
            ' Index 3 is the only S0 field in these records. It covers 9 characters at positions
            ' 40 to 48.
            m_lstChamp.Add(New S0(Mid(data, 40, 9), 9))
        End Sub
        'NSCL
        Public Property WSG01() As N0
            Get
                ' WSG01 and FXID4 share index 0, like WOI01 and FXID4 in ld_6WOI, so the same
                ' leading field appears in both record types.
                Return m_lstChamp(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property
        Public Property FXID4() As N0
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property
        'CTCD
        Public Property WSG02() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property
        Public Property WCCD() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property
        'INSSEQ
        Public Property WSG03() As N0
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(2) = Value
            End Set
        End Property
        Public Property TIPC() As N0
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(2) = Value
            End Set
        End Property
        'VALUE
        Public Property WSG04() As S0
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal Value As S0)
                m_lstChamp(3) = Value
            End Set
        End Property
        ''' <summary>
        ''' TVPC and WSG04 both read index 3, so they return the same S0 object.
        ''' </summary>
        Public Property TVPC() As S0
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal Value As S0)
                m_lstChamp(3) = Value
            End Set
        End Property
    End Class

#End Region

End Class

''' <summary>
''' Holds one commission as a type from BelmeRen.e_TypeCommission and a decimal amount.
''' </summary>
Public Class CommissionAssureur

    ''' <summary>
    ''' Until it is assigned, _Type holds the enum's zero value.
    ''' </summary>
    Private _Type As BelmeRen.e_TypeCommission
    ''' <summary>
    ''' A Decimal field defaults to 0, so a new instance reports a commission of 0 until Valeur is
    ''' set.
    ''' </summary>
    Private _Valeur As Decimal

    Public Property Type() As BelmeRen.e_TypeCommission
        Get
            Return _Type
        End Get
        Set(ByVal Value As BelmeRen.e_TypeCommission)
            _Type = Value
        End Set
    End Property
    ''' <summary>
    ''' The value is stored exactly as given, with no range check and no rounding.
    ''' </summary>
    Public Property Valeur() As Decimal
        Get
            Return _Valeur
        End Get
        Set(ByVal Value As Decimal)
            _Valeur = Value
        End Set
    End Property

End Class
