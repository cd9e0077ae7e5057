' Turns fixed-width 240-character download lines into records of typed field objects, one
' LigneDownload subclass per record type code (9COC, 5COD, 6COI, 6COM, 6CPL, 6CVH, plus more
' fields for 6COC). Each class has two constructors: one builds a placeholder line from blanks and
' '?' characters, the other parses a received line. Both set the type code and length first, feed
' the header parts, then call SetData, which cuts the line with Mid and appends each field to the
' inherited m_lstChamp in order. Every field then has two properties, a numbered code and a
' mnemonic, that read and write the same list index.
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Partial Public Class cDownload
    Implements IDisposable
    #Region "EDI_LD"
#Region "EDI_LD"
#Region "Legacy_Interface_Ascii"
    Partial Public Class ld_6COC
        Inherits LigneDownload
		''' <summary>
		''' Reads and writes list index 16, so m_lstChamp must already hold at least 17 entries when
		''' it is used; nothing in this class adds them.
		''' </summary>
		Public Property COC17 As DT8							'Date négociation/
            Get
                Return m_lstChamp(16)
            End Get
            Set(value As DT8)
                m_lstChamp(16) = value
            End Set
        End Property
		''' <summary>
		''' Same slot as COC17 (index 16), so a value set through either name is seen through the
		''' other.
		''' </summary>
		Public Property CLLDT As DT8							'Réclamation (droit)/
            Get
                Return m_lstChamp(16)
            End Get
            Set(value As DT8)
                m_lstChamp(16) = value
            End Set
        End Property

		''' <summary>
		''' Index 17, shared with JRACC below; the YN cast means the entry stored there must be a YN
		''' object.
		''' </summary>
		Public Property COC18 As YN							'Booléen/
            Get
                Return m_lstChamp(17)
            End Get
            Set(value As YN)
                m_lstChamp(17) = value
            End Set
        End Property
		Public Property JRACC As YN							'Accident sportif/
            Get
                Return m_lstChamp(17)
            End Get
            Set(value As YN)
                m_lstChamp(17) = value
            End Set
        End Property

		''' <summary>
		''' Index 18, shared with DRACD; the list needs at least 19 entries for either name to work.
		''' </summary>
		Public Property COC19 As Svar							'Texte alphanum/
            Get
                Return m_lstChamp(18)
            End Get
            Set(value As Svar)
                m_lstChamp(18) = value
            End Set
        End Property
		Public Property DRACD As Svar							'Réclamation référence/
            Get
                Return m_lstChamp(18)
            End Get
            Set(value As Svar)
                m_lstChamp(18) = value
            End Set
        End Property

	End Class
#End Region
#End Region
#Region "EDI9"
#Region "Ascii9"
    ''' <summary>
    ''' 240-character record whose fields start at position 31, after the 10-character header and
    ''' the 20 characters that SousEntete is given.
    ''' </summary>
    Public Class ld_9COC
        Inherits LigneDownload
        ''' <summary>
        ''' With AutoFill False nothing is parsed and m_lstChamp stays empty, so every property
        ''' below would fail on an out-of-range index until SetData is called.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "9COC"								'Code_requête/
            ' Set before any parsing because the padding below and the length check in the other
            ' constructor both read m_Len.
            m_Len = 240											'Longueur Ligne Texte/
            If AutoFill Then
                ' The header gets ten blanks, so a built record starts with an empty header rather
                ' than parsed values.
                Dim Data As String = Space(10)
                Entete.SetData(Data)
                ' Blanks are padded to 30 so positions 11 to 30 exist when SousEntete reads them.
                Data = Data.PadRight(30, " "c)
                SousEntete.SetData(Data)
                ' Positions 31 to 240 become '?', so each field below is built from '?'
                ' characters, for example the date field gets "????????".
                Data = Data.PadRight(m_Len, "?"c)
                SetData(Data)
                ' Assigned after SetData, so the header's group designator and length come from
                ' the inherited ElementType and ElementLen, not from the blank text it was given.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub
        ''' <summary>
        ''' Parses one received line; the same string goes to Entete, SousEntete and SetData, each
        ''' reading its own positions.
        ''' </summary>
        Public Sub New(data As String)
            m_TypeElement = "9COC"								'Code_requête/
            m_Len = 240											'Longueur Ligne Texte/
            ' Len treats Nothing as length 0, so a null line also takes this branch and is padded
            ' to 240 '?' characters.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 9COC (data<>len)")
                ' Only a short line is padded: a 200-character line gains 40 '?' characters. A
                ' longer line is passed on unchanged, and positions past 240 are never read here.
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)
            Me.SetData(data)
        End Sub

        ''' <summary>
        ''' Fields are appended, so the property indices hold only if the list was empty before this
        ''' call; a second call adds entries after the first two, and the properties keep returning
        ''' the first ones.
        ''' </summary>
        Public Sub SetData(Data As String)
			' Mid is 1-based: characters 31 to 38 give the eight-character date.
			m_lstChamp.Add(New DT8(Mid(Data, 31, 8)))							'Date_crédit_facturation/
			' Characters 39 to 42, four wide, given to N0 with width 4.
			m_lstChamp.Add(New N0(Mid(Data, 39, 4), 4))							'Temps invoice date/
		End Sub
		''' <summary>
		''' Index 0, shared with COMDT; both names return the same DT8 object.
		''' </summary>
		Public Property COC51 As DT8							'Date_crédit_facturation/
            Get
                Return m_lstChamp(0)
            End Get
            Set(value As DT8)
                m_lstChamp(0) = value
            End Set
        End Property
		Public Property COMDT As DT8							'Date_commande/
            Get
                Return m_lstChamp(0)
            End Get
            Set(value As DT8)
                m_lstChamp(0) = value
            End Set
        End Property

		''' <summary>
		''' Index 1, shared with COMTI; assigning either name replaces the object at that slot for
		''' both.
		''' </summary>
		Public Property COC52 As N0								'Temps invoice date/
            Get
                Return m_lstChamp(1)
            End Get
            Set(value As N0)
                m_lstChamp(1) = value
            End Set
        End Property
		Public Property COMTI As N0								'Temps/
            Get
                Return m_lstChamp(1)
            End Get
            Set(value As N0)
                m_lstChamp(1) = value
            End Set
        End Property

	End Class
#End Region
#End Region
#Region "EDI_LD"
#Region "Legacy_Interface_Ascii"
    ''' <summary>
    ''' Unlike the other records here, fields start right after the 10-character header at position
    ''' 11, and SousEntete is never given data by either constructor.
    ''' </summary>
    Public Class ld_5COD
        Inherits LigneDownload
        ''' <summary>
        ''' AutoFill skips the 30-character step: ten blanks go to the header, then positions 11 to
        ''' 240 become '?' for the fields.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "5COD"								'Code_requête/
            m_Len = 240											'Longueur Ligne Texte/
            If AutoFill Then
                Dim Data As String = Space(10)
                Entete.SetData(Data)
                Data = Data.PadRight(m_Len, "?"c)
                SetData(Data)
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub
        ''' <summary>
        ''' Same length rule as the other records: shorter lines are padded with '?' to 240, longer
        ''' ones are kept as they are.
        ''' </summary>
        Public Sub New(data As String)
            m_TypeElement = "5COD"								'Code_requête/
            m_Len = 240											'Longueur Ligne Texte/
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 5COD (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Entete.SetData(data)
            Me.SetData(data)
        End Sub
        ''' <summary>
        ''' Returns only the header's CSIO value, since this record has no sub-header part.
        ''' </summary>
        Public Overrides Function GetEnteteSousEntete() As String					'Code applicatif d'entête/
            Return Entete.CSIOValue()
        End Function

        ''' <summary>
        ''' Eleven fields cover positions 11 to 109; positions 110 to 240 are not read.
        ''' </summary>
        Public Sub SetData(Data As String)
			' Characters 11 to 16 go to a SvarPOSCD, the only non-Svar field of this record; the
			' properties at index 0 expect that type.
			m_lstChamp.Add(New SvarPOSCD(Mid(Data, 11, 6), 6))
			m_lstChamp.Add(New Svar(Mid(Data, 17, 5), 5))
			m_lstChamp.Add(New Svar(Mid(Data, 22, 5), 5))
			' Widest field: characters 27 to 76, fifty wide.
			m_lstChamp.Add(New Svar(Mid(Data, 27, 50), 50))
			m_lstChamp.Add(New Svar(Mid(Data, 77, 19), 19))
			m_lstChamp.Add(New Svar(Mid(Data, 96, 2), 2))
			m_lstChamp.Add(New Svar(Mid(Data, 98, 1), 1))
			m_lstChamp.Add(New Svar(Mid(Data, 99, 1), 1))
			' Characters 100 to 104; the fields before it end at 99, with single characters at 98
			' and 99.
			m_lstChamp.Add(New Svar(Mid(Data, 100, 5), 5))
			m_lstChamp.Add(New Svar(Mid(Data, 105, 3), 3))
			m_lstChamp.Add(New Svar(Mid(Data, 108, 2), 2))
		End Sub
		''' <summary>
		''' COD01 and POSCD share index 0; the setter accepts only a SvarPOSCD.
		''' </summary>
		Public Property COD01 As SvarPOSCD
            Get
                Return m_lstChamp(0)
            End Get
            Set(value As SvarPOSCD)
                m_lstChamp(0) = value
            End Set
        End Property
		Public Property POSCD As SvarPOSCD							'POS Code/
            Get
                Return m_lstChamp(0)
            End Get
            Set(value As SvarPOSCD)
                m_lstChamp(0) = value
            End Set
        End Property

		Public Property COD02 As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
		Public Property TWNCD As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property

		''' <summary>
		''' COD02A is shared with ZZDEL at index 2, so the numbered codes run COD02, COD02A, COD03
		''' and no longer match the index number from here on (COD03 is index 3, COD10 is index 10).
		''' </summary>
		Public Property COD02A As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
		Public Property ZZDEL As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property

		Public Property COD03 As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
		Public Property TWNDS As Svar
            Get
                Return m_lstChamp(3)
            End Get
            Set(value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property

		Public Property COD04 As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
		Public Property CNTDS As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property

		Public Property COD05 As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property
		Public Property MUNCD As Svar
            Get
                Return m_lstChamp(5)
            End Get
            Set(value As Svar)
                m_lstChamp(5) = value
            End Set
        End Property

		Public Property COD06 As Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
		Public Property HYDFT As Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property

		Public Property COD07 As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property
		Public Property FIRHD As Svar
            Get
                Return m_lstChamp(7)
            End Get
            Set(value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property

		Public Property COD08 As Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property
		Public Property TERCD As Svar
            Get
                Return m_lstChamp(8)
            End Get
            Set(value As Svar)
                m_lstChamp(8) = value
            End Set
        End Property

		Public Property COD09 As Svar
            Get
                Return m_lstChamp(9)
            End Get
            Set(value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property
		Public Property STATC As Svar
            Get
                Return m_lstChamp(9)
            End Get
            Set(value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property

		Public Property COD10 As Svar
            Get
                Return m_lstChamp(10)
            End Get
            Set(value As Svar)
                m_lstChamp(10) = value
            End Set
        End Property
		''' <summary>
		''' Same name as the PROV in ld_6CPL, but this one is a separate property of this class at
		''' index 10.
		''' </summary>
		Public Property PROV As Svar
            Get
                Return m_lstChamp(10)
            End Get
            Set(value As Svar)
                m_lstChamp(10) = value
            End Set
        End Property

	End Class
#End Region
#End Region
#Region "EDI_LD"
#Region "Legacy_Interface_Ascii"
    ''' <summary>
    ''' Seven fields in positions 31 to 112, after the 30-character header and sub-header.
    ''' </summary>
    Public Class ld_6COI
        Inherits LigneDownload
        ''' <summary>
        ''' Same placeholder build as ld_9COC: blank header, sub-header padded with blanks to 30,
        ''' then fields read from '?' characters.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "6COI"								'Code_requête/
            m_Len = 240											'Longueur Ligne Texte/
            If AutoFill Then
                Dim Data As String = Space(10)
                Entete.SetData(Data)
                Data = Data.PadRight(30, " "c)
                SousEntete.SetData(Data)
                Data = Data.PadRight(m_Len, "?"c)
                SetData(Data)
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub
        ''' <summary>
        ''' Parses a received line; a line that is too short is padded with '?' before parsing, so
        ''' the fields past its end hold '?' characters.
        ''' </summary>
        Public Sub New(data As String)
            m_TypeElement = "6COI"								'Code_requête/
            m_Len = 240											'Longueur Ligne Texte/
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6COI (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)
            Me.SetData(data)
        End Sub

        ''' <summary>
        ''' Positions: 31-36, 37-56, 57-81, 82-86, then two nine-digit numbers at 87-95 and 96-104,
        ''' and an eight-character date at 105-112.
        ''' </summary>
        Public Sub SetData(Data As String)
			m_lstChamp.Add(New Svar(Mid(Data, 31, 6), 6))							'Code_GPSO_opérateur/
			m_lstChamp.Add(New Svar(Mid(Data, 37, 20), 20))							'Nom/
			m_lstChamp.Add(New Svar(Mid(Data, 57, 25), 25))							'Ville/
			m_lstChamp.Add(New Svar(Mid(Data, 82, 5), 5))							'Code postal/
			' N0 is given the nine-character slice and its width of 9; the next field follows at
			' 96.
			m_lstChamp.Add(New N0(Mid(Data, 87, 9), 9))							'Nombre d'immeubles/
			m_lstChamp.Add(New N0(Mid(Data, 96, 9), 9))							'Nombre d'appartements/
			' DT8 takes no width argument; the slice is always eight characters, 105 to 112.
			m_lstChamp.Add(New DT8(Mid(Data, 105, 8)))							'Date de création de la fiche/
		End Sub
		Public Property COI01 As Svar							'Code_GPSO_opérateur/
            Get
                Return m_lstChamp(0)
            End Get
            Set(value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
		Public Property COCD As Svar							'Code/
            Get
                Return m_lstChamp(0)
            End Get
            Set(value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property

		Public Property COI02 As Svar							'Nom/
            Get
                Return m_lstChamp(1)
            End Get
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
		Public Property CONME As Svar							'Name/
            Get
                Return m_lstChamp(1)
            End Get
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property

		Public Property COI03 As Svar							'Ville/
            Get
                Return m_lstChamp(2)
            End Get
            Set(value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
		''' <summary>
		''' Index 2, the same slot as COI03, so both names give the 25-character field.
		''' </summary>
		Public Property POLNO As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property

		Public Property COI04 As Svar							'Code postal/
            Get
                Return m_lstChamp(3)
            End Get
            Set(value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
		Public Property COVCD As Svar							'Sous-code/
            Get
                Return m_lstChamp(3)
            End Get
            Set(value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property

		Public Property COI05 As N0							'Nombre d'immeubles/
            Get
                Return m_lstChamp(4)
            End Get
            Set(value As N0)
                m_lstChamp(4) = value
            End Set
        End Property
		''' <summary>
		''' Shares index 4 with COI05; LIMIA_1 below is bound to index 5, so the two similar names
		''' refer to different fields.
		''' </summary>
		Public Property LIMIA As N0							'Limite CreditCard/
            Get
                Return m_lstChamp(4)
            End Get
            Set(value As N0)
                m_lstChamp(4) = value
            End Set
        End Property

		Public Property COI06 As N0							'Nombre d'appartements/
            Get
                Return m_lstChamp(5)
            End Get
            Set(value As N0)
                m_lstChamp(5) = value
            End Set
        End Property
		Public Property LIMIA_1 As N0							'Limite CreditCard/
            Get
                Return m_lstChamp(5)
            End Get
            Set(value As N0)
                m_lstChamp(5) = value
            End Set
        End Property

		Public Property COI07 As DT8							'Date_de_création_de_la_fiche/
            Get
                Return m_lstChamp(6)
            End Get
            Set(value As DT8)
                m_lstChamp(6) = value
            End Set
        End Property
		''' <summary>
		''' Index 6, the same DT8 as COI07.
		''' </summary>
		Public Property EXPDT As DT8							'Credit_Card_Exp_Date/
            Get
                Return m_lstChamp(6)
            End Get
            Set(value As DT8)
                m_lstChamp(6) = value
            End Set
        End Property

	End Class
#End Region
#End Region
#Region "EDI_LD"
#Region "Legacy_Interface_Ascii"
    ''' <summary>
    ''' Five fields in positions 31 to 116: a two-digit number, then two pairs of a 40-character
    ''' text and a 2-character code.
    ''' </summary>
    Public Class ld_6COM
        Inherits LigneDownload
        ''' <summary>
        ''' AutoFill builds a blank header and sub-header and fills positions 31 to 240 with '?'.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "6COM"								'Code_requête/
            m_Len = 240											'Longueur Ligne Texte/
            If AutoFill Then
                Dim Data As String = Space(10)
                Entete.SetData(Data)
                Data = Data.PadRight(30, " "c)
                SousEntete.SetData(Data)
                Data = Data.PadRight(m_Len, "?"c)
                SetData(Data)
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub
        ''' <summary>
        ''' Same parsing path as the other records: length check, '?' padding when short, then
        ''' Entete, SousEntete and SetData on the same string.
        ''' </summary>
        Public Sub New(data As String)
            m_TypeElement = "6COM"								'Code_requête/
            m_Len = 240											'Longueur Ligne Texte/
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6COM (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)
            Me.SetData(data)
        End Sub

        ''' <summary>
        ''' The two text fields start at 33 and 75 and their codes at 73 and 115; each text is
        ''' exactly 40 wide (33+40=73, 75+40=115).
        ''' </summary>
        Public Sub SetData(Data As String)
			' Characters 31 and 32 read as a number of width 2.
			m_lstChamp.Add(New N0(Mid(Data, 31, 2), 2))							'Iteration/
			m_lstChamp.Add(New Svar(Mid(Data, 33, 40), 40))							'Ligne composant le commentaire/
			m_lstChamp.Add(New Svar(Mid(Data, 73, 2), 2))							'Code_langue/
			m_lstChamp.Add(New Svar(Mid(Data, 75, 40), 40))							'Ligne_composant_le_commentaire/
			m_lstChamp.Add(New Svar(Mid(Data, 115, 2), 2))							'Code_langue/
		End Sub
		''' <summary>
		''' COM01 and ITER both bind index 0.
		''' </summary>
		Public Property COM01 As N0							'Iteration/
            Get
                Return m_lstChamp(0)
            End Get
            Set(value As N0)
                m_lstChamp(0) = value
            End Set
        End Property
		Public Property ITER As N0							'Iteration/
            Get
                Return m_lstChamp(0)
            End Get
            Set(value As N0)
                m_lstChamp(0) = value
            End Set
        End Property

		Public Property COM02 As Svar							'Ligne composant le commentaire/
            Get
                Return m_lstChamp(1)
            End Get
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
		''' <summary>
		''' Index 1 is the first 40-character text; COMN2 at index 3 is the second.
		''' </summary>
		Public Property COMNR As Svar							'Ligne_composant_le_commentaire/
            Get
                Return m_lstChamp(1)
            End Get
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property

		Public Property COM03 As Svar							'Code_langue/
            Get
                Return m_lstChamp(2)
            End Get
            Set(value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
		''' <summary>
		''' Index 2, the code after the first text; LANCD is bound to index 4, the code after the
		''' second text.
		''' </summary>
		Public Property CHNCD As Svar							'Code_langue/
            Get
                Return m_lstChamp(2)
            End Get
            Set(value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property

		Public Property COM04 As Svar							'Ligne_composant_le_commentaire/
            Get
                Return m_lstChamp(3)
            End Get
            Set(value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
		Public Property COMN2 As Svar							'Ligne_composant_le_commentaire/
            Get
                Return m_lstChamp(3)
            End Get
            Set(value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property

		Public Property COM05 As Svar							'Code_langue/
            Get
                Return m_lstChamp(4)
            End Get
            Set(value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
		Public Property LANCD As Svar							'Code_langue/
            Get
                Return m_lstChamp(4)
            End Get
            Set(value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property

	End Class
#End Region
#End Region
#Region "EDI_LD"
#Region "Legacy_Interface_Ascii"
    ''' <summary>
    ''' Eight fields in positions 31 to 131, two of them four-digit numbers at the start (31-34) and
    ''' near the end (125-128).
    ''' </summary>
    Public Class ld_6CPL
        Inherits LigneDownload
        ''' <summary>
        ''' Placeholder build: blank header and sub-header, fields from '?' characters, then the
        ''' header group designator and length set last.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "6CPL"								'Code_requête/
            m_Len = 240											'Longueur Ligne Texte/
            If AutoFill Then
                Dim Data As String = Space(10)
                Entete.SetData(Data)
                Data = Data.PadRight(30, " "c)
                SousEntete.SetData(Data)
                Data = Data.PadRight(m_Len, "?"c)
                SetData(Data)
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub
        ''' <summary>
        ''' Parses a received line after the same length check and '?' padding as the other records.
        ''' </summary>
        Public Sub New(data As String)
            m_TypeElement = "6CPL"								'Code_requête/
            m_Len = 240											'Longueur Ligne Texte/
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6CPL (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)
            Me.SetData(data)
        End Sub

        ''' <summary>
        ''' Widths add up from 31: 4, 30, 30, 19, 2, 9, 4, 3, ending at character 131; the rest of
        ''' the line is not read.
        ''' </summary>
        Public Sub SetData(Data As String)
			m_lstChamp.Add(New N0(Mid(Data, 31, 4), 4))							'FXID4 AD=001 POS=D/
			m_lstChamp.Add(New Svar(Mid(Data, 35, 30), 30))							'Adresse_ligne/
			m_lstChamp.Add(New Svar(Mid(Data, 65, 30), 30))							'Adresse_ligne/
			m_lstChamp.Add(New Svar(Mid(Data, 95, 19), 19))							'Ville/
			m_lstChamp.Add(New Svar(Mid(Data, 114, 2), 2))							'Code_état/
			' Characters 116 to 124 go to a SvarPOSCD of width 9; the ld_5COD POS field is 6 wide.
			m_lstChamp.Add(New SvarPOSCD(Mid(Data, 116, 9), 9))							'POS_code/
			m_lstChamp.Add(New N0(Mid(Data, 125, 4), 4))							'FXID4 AD=001 POS=O/
			' Last field: three characters, 129 to 131.
			m_lstChamp.Add(New Svar(Mid(Data, 129, 3), 3))							'Code_pays/
		End Sub
		''' <summary>
		''' Index 0; FXID4_1 is bound to index 6, the other four-digit number.
		''' </summary>
		Public Property CPL01 As N0							'FXID4 AD=001 POS=D/
            Get
                Return m_lstChamp(0)
            End Get
            Set(value As N0)
                m_lstChamp(0) = value
            End Set
        End Property
		Public Property FXID4 As N0							'FXID4 AD=001 POS=D/
            Get
                Return m_lstChamp(0)
            End Get
            Set(value As N0)
                m_lstChamp(0) = value
            End Set
        End Property

		Public Property CPL02 As Svar							'Adresse_ligne/
            Get
                Return m_lstChamp(1)
            End Get
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
		Public Property ADLN1 As Svar							'Address line 1/
            Get
                Return m_lstChamp(1)
            End Get
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property

		Public Property CPL03 As Svar							'Adresse_ligne/
            Get
                Return m_lstChamp(2)
            End Get
            Set(value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
		Public Property ADLN2 As Svar							'Address line 2/
            Get
                Return m_lstChamp(2)
            End Get
            Set(value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property

		Public Property CPL04 As Svar							'Ville/
            Get
                Return m_lstChamp(3)
            End Get
            Set(value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
		Public Property CITY As Svar							'City/
            Get
                Return m_lstChamp(3)
            End Get
            Set(value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property

		Public Property CPL05 As Svar							'Code_état/
            Get
                Return m_lstChamp(4)
            End Get
            Set(value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
		''' <summary>
		''' Index 4, the two-character field at 114-115, shared with CPL05.
		''' </summary>
		Public Property PROV As Svar							'Province/
            Get
                Return m_lstChamp(4)
            End Get
            Set(value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property

		Public Property CPL06 As SvarPOSCD							'POS_code/
            Get
                Return m_lstChamp(5)
            End Get
            Set(value As SvarPOSCD)
                m_lstChamp(5) = value
            End Set
        End Property
		''' <summary>
		''' CPL06 and POSCD share index 5; the setter requires a SvarPOSCD.
		''' </summary>
		Public Property POSCD As SvarPOSCD							'POS_code/
            Get
                Return m_lstChamp(5)
            End Get
            Set(value As SvarPOSCD)
                m_lstChamp(5) = value
            End Set
        End Property

		Public Property CPL07 As N0							'FXID4 AD=001 POS=O/
            Get
                Return m_lstChamp(6)
            End Get
            Set(value As N0)
                m_lstChamp(6) = value
            End Set
        End Property
		Public Property FXID4_1 As N0							'FXID4 AD=001 POS=O/
            Get
                Return m_lstChamp(6)
            End Get
            Set(value As N0)
                m_lstChamp(6) = value
            End Set
        End Property

		Public Property CPL08 As Svar							'Code_pays/
            Get
                Return m_lstChamp(7)
            End Get
            Set(value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property
		Public Property CNTRY As Svar							'Country/
            Get
                Return m_lstChamp(7)
            End Get
            Set(value As Svar)
                m_lstChamp(7) = value
            End Set
        End Property

	End Class
#End Region
#End Region
#Region "EDI_LD"
#Region "Legacy_Interface_Ascii"
    Partial Public Class ld_6CVH
        Inherits LigneDownload
        ''' <summary>
        ''' Same placeholder build as the other records; here it calls SetData too, which fills
        ''' m_lstChamp for this type.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "6CVH"								'Code_requête/
            m_Len = 240											'Longueur Ligne Texte/
            If AutoFill Then
                Dim Data As String = Space(10)
                Entete.SetData(Data)
                Data = Data.PadRight(30, " "c)
                SousEntete.SetData(Data)
                Data = Data.PadRight(m_Len, "?"c)
                SetData(Data)
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub
        ''' <summary>
        ''' Parses a received 240-character line into header, sub-header and fields, in that order.
        ''' </summary>
        Public Sub New(data As String)
            m_TypeElement = "6CVH"								'Code_requête/
            m_Len = 240											'Longueur Ligne Texte/
            ' The message box shows for any length other than 240, but only a shorter line is
            ' changed, by padding it with '?'.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6CVH (data<>len)")
                If Len(data) < m_Len Then data = data.PadRight(m_Len, "?"c)
            End If
            Entete.SetData(data)
            SousEntete.SetData(data)
            ' Called last, after the header parts have read the same string.
            Me.SetData(data)
        End Sub

	End Class
#End Region
#End Region
    #End Region
End Class
