' Maps fixed-width 240-character download records onto lists of typed field objects, with one
' nested LigneDownload subclass per record type ("6PAH", "9PAH", "5PAS"). A constructor that takes
' a string sets the record type and length in m_TypeElement and m_Len. It pads a short string with
' '?' and then passes the same string to the header (Entete), the sub-header (SousEntete) and
' SetData. SetData slices fixed positions from 31 onward and appends one field object per slice to
' the shared m_lstChamp list. Each field can then be reached through two properties, a numbered
' PAHnn name and a mnemonic alias, which read and write the same list slot, so their indices must
' follow SetData's append order.
Partial Public Class cDownload
    Implements IDisposable

  Partial Public Class ld_6PAH : Inherits LigneDownload

	   ''' <summary>
	   ''' The ld_6PAH properties here cover list slots 42 through 74. Each slot is exposed as PAHnn
	   ''' at index nn minus 1, so PAH43 is slot 42, and again under the alias declared right after
	   ''' it.
	   ''' </summary>
	   Public Property PAH43 As N0 
		   Get
			   ' The getter returns whatever object sits in slot 42, converted to N0 on the way
			   ' out; if an object of another type was put in that slot through the list, the
			   ' conversion fails at run time here.
			   Return m_lstChamp(42)
		   End Get 
		   Set(ByVal value As N0) 
			   ' Assigning replaces the list element instead of changing the existing object, so a
			   ' reference a caller took earlier from the getter no longer reflects the record
			   ' afterwards.
			   m_lstChamp(42) = value
		   End Set
	   End Property
	   ''' <summary>
	   ''' DIS_9 is the second name for slot 42; because both names index the same element, setting
	   ''' DIS_9 changes what PAH43 returns and the reverse, and renumbering one without the other
	   ''' would split them onto different fields.
	   ''' </summary>
	   Public Property DIS_9 As N0
		   Get
			   Return m_lstChamp(42)
		   End Get 
		   Set(ByVal value As N0) 
			   m_lstChamp(42) = value
		   End Set
	   End Property
	   ''' <summary>
	   ''' PAH44 is slot 43 (44 minus 1), shared with OTSCD below.
	   ''' </summary>
	   Public Property PAH44 As Svar 
		   Get
			   Return m_lstChamp(43)
		   End Get 
		   Set(ByVal value As Svar) 
			   m_lstChamp(43) = value
		   End Set
	   End Property
	   Public Property OTSCD As Svar
		   Get
			   Return m_lstChamp(43)
		   End Get 
		   Set(ByVal value As Svar) 
			   m_lstChamp(43) = value
		   End Set
	   End Property
	   Public Property PAH45 As Svar 
		   Get
			   Return m_lstChamp(44)
		   End Get 
		   Set(ByVal value As Svar) 
			   m_lstChamp(44) = value
		   End Set
	   End Property
	   ''' <summary>
	   ''' LINCD shares slot 44 with PAH45 and declares the same Svar type, so each alias can read
	   ''' back what the other stored.
	   ''' </summary>
	   Public Property LINCD As Svar
		   Get
			   Return m_lstChamp(44)
		   End Get 
		   Set(ByVal value As Svar) 
			   m_lstChamp(44) = value
		   End Set
	   End Property
	   ''' <summary>
	   ''' PAH46 and CHIDT share slot 45 as DTCY; keeping both declarations on one type is what lets
	   ''' either alias cast the stored element.
	   ''' </summary>
	   Public Property PAH46 As DTCY 
		   Get
			   Return m_lstChamp(45)
		   End Get 
		   Set(ByVal value As DTCY) 
			   m_lstChamp(45) = value
		   End Set
	   End Property
	   Public Property CHIDT As DTCY
		   Get
			   Return m_lstChamp(45)
		   End Get 
		   Set(ByVal value As DTCY) 
			   m_lstChamp(45) = value
		   End Set
	   End Property
	   Public Property PAH47 As Svar 
		   Get
			   Return m_lstChamp(46)
		   End Get 
		   Set(ByVal value As Svar) 
			   m_lstChamp(46) = value
		   End Set
	   End Property
	   Public Property CILCD As Svar
		   Get
			   Return m_lstChamp(46)
		   End Get 
		   Set(ByVal value As Svar) 
			   m_lstChamp(46) = value
		   End Set
	   End Property
	   ''' <summary>
	   ''' Slot 47 is typed DT8, a different type from the DTCY slots 45 and 53, so a DT8 value must
	   ''' not be moved into those slots or the reverse.
	   ''' </summary>
	   Public Property PAH48 As DT8 
		   Get
			   Return m_lstChamp(47)
		   End Get 
		   Set(ByVal value As DT8) 
			   m_lstChamp(47) = value
		   End Set
	   End Property
	   Public Property CLNDT As DT8
		   Get
			   Return m_lstChamp(47)
		   End Get 
		   Set(ByVal value As DT8) 
			   m_lstChamp(47) = value
		   End Set
	   End Property
	   Public Property PAH49 As Svar 
		   Get
			   Return m_lstChamp(48)
		   End Get 
		   Set(ByVal value As Svar) 
			   m_lstChamp(48) = value
		   End Set
	   End Property
	   Public Property CLECD As Svar
		   Get
			   Return m_lstChamp(48)
		   End Get 
		   Set(ByVal value As Svar) 
			   m_lstChamp(48) = value
		   End Set
	   End Property
	   Public Property PAH50 As N0 
		   Get
			   Return m_lstChamp(49)
		   End Get 
		   Set(ByVal value As N0) 
			   m_lstChamp(49) = value
		   End Set
	   End Property
	   ''' <summary>
	   ''' HRSDA is slot 49, which is PAH50 minus 1.
	   ''' </summary>
	   Public Property HRSDA As N0
		   Get
			   Return m_lstChamp(49)
		   End Get 
		   Set(ByVal value As N0) 
			   m_lstChamp(49) = value
		   End Set
	   End Property
	   Public Property PAH51 As N0 
		   Get
			   Return m_lstChamp(50)
		   End Get 
		   Set(ByVal value As N0) 
			   m_lstChamp(50) = value
		   End Set
	   End Property
	   Public Property DAYYR As N0
		   Get
			   Return m_lstChamp(50)
		   End Get 
		   Set(ByVal value As N0) 
			   m_lstChamp(50) = value
		   End Set
	   End Property
	   Public Property PAH52 As N0 
		   Get
			   Return m_lstChamp(51)
		   End Get 
		   Set(ByVal value As N0) 
			   m_lstChamp(51) = value
		   End Set
	   End Property
	   ''' <summary>
	   ''' FUEUS and PAH52 both read slot 51.
	   ''' </summary>
	   Public Property FUEUS As N0
		   Get
			   Return m_lstChamp(51)
		   End Get 
		   Set(ByVal value As N0) 
			   m_lstChamp(51) = value
		   End Set
	   End Property
	   Public Property PAH53 As Svar 
		   Get
			   Return m_lstChamp(52)
		   End Get 
		   Set(ByVal value As Svar) 
			   m_lstChamp(52) = value
		   End Set
	   End Property
	   Public Property FULCD As Svar
		   Get
			   Return m_lstChamp(52)
		   End Get 
		   Set(ByVal value As Svar) 
			   m_lstChamp(52) = value
		   End Set
	   End Property
	   Public Property PAH54 As DTCY 
		   Get
			   Return m_lstChamp(53)
		   End Get 
		   Set(ByVal value As DTCY) 
			   m_lstChamp(53) = value
		   End Set
	   End Property
	   ''' <summary>
	   ''' YRMAN is the second DTCY slot in this range (53), besides CHIDT at 45.
	   ''' </summary>
	   Public Property YRMAN As DTCY
		   Get
			   Return m_lstChamp(53)
		   End Get 
		   Set(ByVal value As DTCY) 
			   m_lstChamp(53) = value
		   End Set
	   End Property
	   Public Property PAH55 As YN 
		   Get
			   Return m_lstChamp(54)
		   End Get 
		   Set(ByVal value As YN) 
			   m_lstChamp(54) = value
		   End Set
	   End Property
	   ''' <summary>
	   ''' RATIN shares slot 54 with PAH55 as YN.
	   ''' </summary>
	   Public Property RATIN As YN
		   Get
			   Return m_lstChamp(54)
		   End Get 
		   Set(ByVal value As YN) 
			   m_lstChamp(54) = value
		   End Set
	   End Property
	   Public Property PAH56 As N0 
		   Get
			   Return m_lstChamp(55)
		   End Get 
		   Set(ByVal value As N0) 
			   m_lstChamp(55) = value
		   End Set
	   End Property
	   Public Property SDISC As N0
		   Get
			   Return m_lstChamp(55)
		   End Get 
		   Set(ByVal value As N0) 
			   m_lstChamp(55) = value
		   End Set
	   End Property
	   Public Property PAH57 As N0 
		   Get
			   Return m_lstChamp(56)
		   End Get 
		   Set(ByVal value As N0) 
			   m_lstChamp(56) = value
		   End Set
	   End Property
	   Public Property SDISB As N0
		   Get
			   Return m_lstChamp(56)
		   End Get 
		   Set(ByVal value As N0) 
			   m_lstChamp(56) = value
		   End Set
	   End Property
	   Public Property PAH58 As Svar 
		   Get
			   Return m_lstChamp(57)
		   End Get 
		   Set(ByVal value As Svar) 
			   m_lstChamp(57) = value
		   End Set
	   End Property
	   ''' <summary>
	   ''' SPCCD is slot 57, the alias of PAH58.
	   ''' </summary>
	   Public Property SPCCD As Svar
		   Get
			   Return m_lstChamp(57)
		   End Get 
		   Set(ByVal value As Svar) 
			   m_lstChamp(57) = value
		   End Set
	   End Property
	   Public Property PAH59 As N0 
		   Get
			   Return m_lstChamp(58)
		   End Get 
		   Set(ByVal value As N0) 
			   m_lstChamp(58) = value
		   End Set
	   End Property
	   Public Property NOELB As N0
		   Get
			   Return m_lstChamp(58)
		   End Get 
		   Set(ByVal value As N0) 
			   m_lstChamp(58) = value
		   End Set
	   End Property
	   Public Property PAH60 As Svar 
		   Get
			   Return m_lstChamp(59)
		   End Get 
		   Set(ByVal value As Svar) 
			   m_lstChamp(59) = value
		   End Set
	   End Property
	   ''' <summary>
	   ''' SCSCD is the first of four numbered aliases: SCSCD at slot 59, SCSCD_1 at 60, SCSCD_2 at
	   ''' 61 and SCSCD_3 at 65, with WETID, SPCIN, NCPIN at 62 to 64 sitting between the third and
	   ''' the fourth.
	   ''' </summary>
	   Public Property SCSCD As Svar
		   Get
			   Return m_lstChamp(59)
		   End Get 
		   Set(ByVal value As Svar) 
			   m_lstChamp(59) = value
		   End Set
	   End Property
	   Public Property PAH61 As Svar 
		   Get
			   Return m_lstChamp(60)
		   End Get 
		   Set(ByVal value As Svar) 
			   m_lstChamp(60) = value
		   End Set
	   End Property
	   ''' <summary>
	   ''' The _1 suffix marks the second SCSCD alias; it reads slot 60 (PAH61 minus 1), not slot
	   ''' 59.
	   ''' </summary>
	   Public Property SCSCD_1 As Svar
		   Get
			   Return m_lstChamp(60)
		   End Get 
		   Set(ByVal value As Svar) 
			   m_lstChamp(60) = value
		   End Set
	   End Property
	   Public Property PAH62 As Svar 
		   Get
			   Return m_lstChamp(61)
		   End Get 
		   Set(ByVal value As Svar) 
			   m_lstChamp(61) = value
		   End Set
	   End Property
	   ''' <summary>
	   ''' SCSCD_2 reads slot 61, the last of the three consecutive SCSCD slots.
	   ''' </summary>
	   Public Property SCSCD_2 As Svar
		   Get
			   Return m_lstChamp(61)
		   End Get 
		   Set(ByVal value As Svar) 
			   m_lstChamp(61) = value
		   End Set
	   End Property
	   Public Property PAH63 As YN 
		   Get
			   Return m_lstChamp(62)
		   End Get 
		   Set(ByVal value As YN) 
			   m_lstChamp(62) = value
		   End Set
	   End Property
	   ''' <summary>
	   ''' WETID, SPCIN and NCPIN are the three consecutive YN slots 62, 63 and 64.
	   ''' </summary>
	   Public Property WETID As YN
		   Get
			   Return m_lstChamp(62)
		   End Get 
		   Set(ByVal value As YN) 
			   m_lstChamp(62) = value
		   End Set
	   End Property
	   Public Property PAH64 As YN 
		   Get
			   Return m_lstChamp(63)
		   End Get 
		   Set(ByVal value As YN) 
			   m_lstChamp(63) = value
		   End Set
	   End Property
	   Public Property SPCIN As YN
		   Get
			   Return m_lstChamp(63)
		   End Get 
		   Set(ByVal value As YN) 
			   m_lstChamp(63) = value
		   End Set
	   End Property
	   Public Property PAH65 As YN 
		   Get
			   Return m_lstChamp(64)
		   End Get 
		   Set(ByVal value As YN) 
			   m_lstChamp(64) = value
		   End Set
	   End Property
	   Public Property NCPIN As YN
		   Get
			   Return m_lstChamp(64)
		   End Get 
		   Set(ByVal value As YN) 
			   m_lstChamp(64) = value
		   End Set
	   End Property
	   Public Property PAH66 As Svar 
		   Get
			   Return m_lstChamp(65)
		   End Get 
		   Set(ByVal value As Svar) 
			   m_lstChamp(65) = value
		   End Set
	   End Property
	   ''' <summary>
	   ''' SCSCD_3 reads slot 65, which is separated from SCSCD_2 by the three YN slots 62 to 64.
	   ''' </summary>
	   Public Property SCSCD_3 As Svar
		   Get
			   Return m_lstChamp(65)
		   End Get 
		   Set(ByVal value As Svar) 
			   m_lstChamp(65) = value
		   End Set
	   End Property
	   Public Property PAH67 As YN 
		   Get
			   Return m_lstChamp(66)
		   End Get 
		   Set(ByVal value As YN) 
			   m_lstChamp(66) = value
		   End Set
	   End Property
	   Public Property SPEIN As YN
		   Get
			   Return m_lstChamp(66)
		   End Get 
		   Set(ByVal value As YN) 
			   m_lstChamp(66) = value
		   End Set
	   End Property
	   Public Property PAH68 As N0 
		   Get
			   Return m_lstChamp(67)
		   End Get 
		   Set(ByVal value As N0) 
			   m_lstChamp(67) = value
		   End Set
	   End Property
	   ''' <summary>
	   ''' SDTWL, SDTOS and SDTFL fill consecutive N0 slots 67, 68 and 69.
	   ''' </summary>
	   Public Property SDTWL As N0
		   Get
			   Return m_lstChamp(67)
		   End Get 
		   Set(ByVal value As N0) 
			   m_lstChamp(67) = value
		   End Set
	   End Property
	   Public Property PAH69 As N0 
		   Get
			   Return m_lstChamp(68)
		   End Get 
		   Set(ByVal value As N0) 
			   m_lstChamp(68) = value
		   End Set
	   End Property
	   Public Property SDTOS As N0
		   Get
			   Return m_lstChamp(68)
		   End Get 
		   Set(ByVal value As N0) 
			   m_lstChamp(68) = value
		   End Set
	   End Property
	   Public Property PAH70 As N0 
		   Get
			   Return m_lstChamp(69)
		   End Get 
		   Set(ByVal value As N0) 
			   m_lstChamp(69) = value
		   End Set
	   End Property
	   Public Property SDTFL As N0
		   Get
			   Return m_lstChamp(69)
		   End Get 
		   Set(ByVal value As N0) 
			   m_lstChamp(69) = value
		   End Set
	   End Property
	   Public Property PAH71 As YN 
		   Get
			   Return m_lstChamp(70)
		   End Get 
		   Set(ByVal value As YN) 
			   m_lstChamp(70) = value
		   End Set
	   End Property
	   ''' <summary>
	   ''' SNCIN starts a run of four YN aliases, SNCIN, SOIIN, AIRIN and MOIIN, at slots 70 through
	   ''' 73.
	   ''' </summary>
	   Public Property SNCIN As YN
		   Get
			   Return m_lstChamp(70)
		   End Get 
		   Set(ByVal value As YN) 
			   m_lstChamp(70) = value
		   End Set
	   End Property
	   Public Property PAH72 As YN 
		   Get
			   Return m_lstChamp(71)
		   End Get 
		   Set(ByVal value As YN) 
			   m_lstChamp(71) = value
		   End Set
	   End Property
	   Public Property SOIIN As YN
		   Get
			   Return m_lstChamp(71)
		   End Get 
		   Set(ByVal value As YN) 
			   m_lstChamp(71) = value
		   End Set
	   End Property
	   Public Property PAH73 As YN 
		   Get
			   Return m_lstChamp(72)
		   End Get 
		   Set(ByVal value As YN) 
			   m_lstChamp(72) = value
		   End Set
	   End Property
	   Public Property AIRIN As YN
		   Get
			   Return m_lstChamp(72)
		   End Get 
		   Set(ByVal value As YN) 
			   m_lstChamp(72) = value
		   End Set
	   End Property
	   Public Property PAH74 As YN 
		   Get
			   Return m_lstChamp(73)
		   End Get 
		   Set(ByVal value As YN) 
			   m_lstChamp(73) = value
		   End Set
	   End Property
	   Public Property MOIIN As YN
		   Get
			   Return m_lstChamp(73)
		   End Get 
		   Set(ByVal value As YN) 
			   m_lstChamp(73) = value
		   End Set
	   End Property
	   ''' <summary>
	   ''' PAH75 is the highest slot used in this range (74), so reading it requires m_lstChamp to
	   ''' hold at least 75 entries.
	   ''' </summary>
	   Public Property PAH75 As DT8 
		   Get
			   Return m_lstChamp(74)
		   End Get 
		   Set(ByVal value As DT8) 
			   m_lstChamp(74) = value
		   End Set
	   End Property
	   Public Property HUCDT As DT8
		   Get
			   Return m_lstChamp(74)
		   End Get 
		   Set(ByVal value As DT8) 
			   m_lstChamp(74) = value
		   End Set
	   End Property
 End Class 

   ''' <summary>
   ''' ld_9PAH holds 25 fields, PAH102 through PAH126, in slots 0 to 24, so a field's slot is its
   ''' PAH number minus 102, for example PAH117 at slot 15.
   ''' </summary>
   Public Class ld_9PAH : Inherits LigneDownload

	   ''' <summary>
	   ''' When AutoFill is False, only the type and the length are set and SetData is not called,
	   ''' so this constructor appends no fields.
	   ''' </summary>
	   Public Sub New(Optional AutoFill As Boolean = False)
			m_TypeElement = "9PAH"
			m_Len = 240
			If AutoFill Then
				Dim _Data As String 
				' Ten blanks seed the header. The same string is then padded to 30 blanks for the
				' sub-header and to 240 with '?' for SetData, so every field from position 31
				' onward is parsed from '?' characters.
				_Data = "          "
				Entete.SetData(_Data)
				_Data = _Data.PadRight(30, " ") 
				SousEntete.SetData(_Data)
				' Padding from 30 to 240 characters appends 210 '?'; PadRight never shortens a
				' string, so the 30 leading blanks are kept.
				_Data = _Data.PadRight(m_Len, "?")
				SetData(_Data)
				' These two assignments run after the parse, so the header, which was filled from
				' blanks, ends up holding the values of ElementType and ElementLen.
				Entete.GroupDesignator= ElementType
				Entete.GroupLength = ElementLen
			End If 
       End Sub

		''' <Summary> 
		''' Initialise chaque Element du groupe 
		''' à partir de la chaine de données 
		''' </Summary>
		 Public Sub New(ByVal data As String) 
			' The type and length are set before the check because the check compares against
			' m_Len.
			m_TypeElement="9PAH"
			m_Len = 240
			' A length mismatch shows a message box and construction continues. A 200-character
			' string is padded with 40 '?' to reach 240, while a 250-character string passes
			' unchanged and SetData never reads past position 189.
			If Len(data)<>m_Len Then 
				MsgBox("Erreur dans new 9PAH (data<>len)")
				If Len(data)<m_Len Then data = data.PadRight(m_Len, "?")
			End If
			' The header, sub-header and SetData all receive the same full string; SetData starts
			' at position 31, so it skips the first 30 characters.
			Entete.SetData(data)
			SousEntete.SetData(data)
			SetData(data)
       End Sub 
		''' <Summary>Initialisation rapide des sousElements du groupe</Summary>
		''' <param name=data>Chaine contenant les données (longueur dois etre egale)</param>
		 Public Sub SetData(ByVal data as String)
			' Fields are appended in PAH order, so slot 0 holds PAH102. A second SetData call on
			' the same object adds 25 more entries after these, and the properties still return
			' the first set.
			m_lstChamp.Add(New YN(Mid(data, 31, 1)))                   		'	PAH102 YN 1 N <CONTRACTUAL INCENTIVE APPLICABLE>DVAR(APIND)
			' Mid counts from 1, so each field starts where the previous one ended: PAH102 takes
			' position 31 and PAH103 takes 32. PAH104, starting at 33 for 2 characters, ends at
			' 34, so PAH105 begins at 35, and inserting a field shifts every later start.
			m_lstChamp.Add(New Svar(Mid(data, 32, 1), 1))              		'	PAH103 var 1 N <OIL WEIGHT OR CONTRACT TYPE CD>DVAR(OILC
			m_lstChamp.Add(New Svar(Mid(data, 33, 2), 2))              		'	PAH104 var 2 N <SCS CONTRACTOR NAME>DVAR(SCST)
			' The 20-character slice covers positions 35 to 54, which is why PAH106 begins at 55.
			m_lstChamp.Add(New Svar(Mid(data, 35, 20), 20))            		'	PAH105 var 20 N <MANUFACTURER MODEL TYPE IDENTIFICATION>DVAR
			m_lstChamp.Add(New YN(Mid(data, 55, 1)))                   		'	PAH106 YN 1 N <AUTO OR FIXED MONITORING>DVAR(UAFMO)
			m_lstChamp.Add(New YN(Mid(data, 56, 1)))                   		'	PAH107 YN 1 N <PHOTO OR INTERPRETED DATA?>DVAR(PHOTO)
			m_lstChamp.Add(New Svar(Mid(data, 57, 2), 2))              		'	PAH108 var 2 N <HULL TYPE>DVAR(HUTYP)
			' PAH109 is built as N0 from the two characters at 59 and 60; Svar and N0 receive the
			' slice length explicitly, while YN gets only the one-character slice.
			m_lstChamp.Add(New N0(Mid(data, 59, 2), 2))                		'	PAH109 N0 2 N <HULL CORROSION ALLOWANCE>DVAR(CORD)
			m_lstChamp.Add(New Svar(Mid(data, 61, 30), 30))            		'	PAH110 var 30 N <INSTALLED BY>DVAR(INSBY)
			m_lstChamp.Add(New YN(Mid(data, 91, 1)))                   		'	PAH111 YN 1 N <IS WELDING TECHNIQUE CONTROLLED?>DVAR(WETT
			m_lstChamp.Add(New Svar(Mid(data, 92, 8), 8))              		'	PAH112 var 8 N <WELDING TECHNIQUE NUMBER>DVAR(WETTN)
			m_lstChamp.Add(New Svar(Mid(data, 100, 1), 1))             		'	PAH113 var 1 N <CHAPERONE BUOY INDICATOR>DVAR(CHBUF)
			' The 30-character slice covers 101 to 130, so the next field starts at 131.
			m_lstChamp.Add(New Svar(Mid(data, 101, 30), 30))           		'	PAH114 var 30 N <MANUFACTURER OR YACHT NAME>DVAR(MANNM)
			m_lstChamp.Add(New Svar(Mid(data, 131, 8), 8))             		'	PAH115 var 8 N <WELDING PROCEDURE SPECIFICATION ID>DVAR(WE
			m_lstChamp.Add(New Svar(Mid(data, 139, 1), 1))             		'	PAH116 var 1 N <CERTIFICATE INDICATOR>DVAR(CERCD)
			m_lstChamp.Add(New N0(Mid(data, 140, 3), 3))               		'	PAH117 N0 3 N <SOLAR DISTILLATION STILL CAPACITY>DVAR(SDI
			m_lstChamp.Add(New Svar(Mid(data, 143, 1), 1))             		'	PAH118 var 1 N <METALLIZATION STANDARD>DVAR(METST)
			m_lstChamp.Add(New YN(Mid(data, 144, 1)))                  		'	PAH119 YN 1 N <IS WELD CONSUMABLE CONTROLLED?>DVAR(WCINS)
			m_lstChamp.Add(New Svar(Mid(data, 145, 8), 8))             		'	PAH120 var 8 N <WELDING CONSUMABLE NAME>DVAR(WETTN)
			' PAH121 is the only N1 field in this record and spans positions 153 to 155.
			m_lstChamp.Add(New N1(Mid(data, 153, 3), 3))               		'	PAH121 N1 3 N 2.1 N <DEEP FREEBOARD SAILING UNIT>DVAR(DSF
			m_lstChamp.Add(New YN(Mid(data, 156, 1)))                  		'	PAH122 YN 1 N <SAILS FREQUENCY IN ANY SEASON?>DVAR(SDSFU)
			m_lstChamp.Add(New YN(Mid(data, 157, 1)))                  		'	PAH123 YN 1 N <FREQUENT SA IL ARE PERMITTED-2?>DVAR(FESAU)
			m_lstChamp.Add(New YN(Mid(data, 158, 1)))                  		'	PAH124 YN 1 N <CARGO MONITORING DEVICE BECOES DISABLE?>DVAR
			m_lstChamp.Add(New YN(Mid(data, 159, 1)))                  		'	PAH125 YN 1 N <PRODUCT RECEPTACLE VOLUMETRIC CAPACITY INFOR
			' The last slice spans positions 160 to 189. For a string shorter than that, Mid
			' returns a shorter or empty piece rather than raising an error, but both constructors
			' pad the string to 240 first.
			m_lstChamp.Add(New Svar(Mid(data, 160, 30), 30))           		'	PAH126 var 30 N <PRODUCT RECEPTACLE VOLUMETRIC CAPACITY FACT
		End Sub

		'''Propriétés de groupement Type/Len/Contenu
		Public Property PAH102 As YN 
			Get
				' Slot 0 holds the first object SetData appended, the one parsed from position 31.
				Return m_lstChamp(0)
			End Get 
			Set(ByVal value As YN) 
				m_lstChamp(0) = value
			End Set
		End Property
		Public Property APIND As YN
			Get
				Return m_lstChamp(0)
			End Get 
			Set(ByVal value As YN) 
				m_lstChamp(0) = value
			End Set
		End Property
		Public Property PAH103 As Svar 
			Get
				Return m_lstChamp(1)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(1) = value
			End Set
		End Property
		Public Property OILCT As Svar
			Get
				Return m_lstChamp(1)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(1) = value
			End Set
		End Property
		Public Property PAH104 As Svar 
			Get
				Return m_lstChamp(2)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(2) = value
			End Set
		End Property
		Public Property SCST As Svar
			Get
				Return m_lstChamp(2)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(2) = value
			End Set
		End Property
		Public Property PAH105 As Svar 
			Get
				Return m_lstChamp(3)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(3) = value
			End Set
		End Property
		''' <summary>
		''' MODEL is slot 3, the 20-character slice from position 35.
		''' </summary>
		Public Property MODEL As Svar
			Get
				Return m_lstChamp(3)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(3) = value
			End Set
		End Property
		Public Property PAH106 As YN 
			Get
				Return m_lstChamp(4)
			End Get 
			Set(ByVal value As YN) 
				m_lstChamp(4) = value
			End Set
		End Property
		Public Property UAFMO As YN
			Get
				Return m_lstChamp(4)
			End Get 
			Set(ByVal value As YN) 
				m_lstChamp(4) = value
			End Set
		End Property
		Public Property PAH107 As YN 
			Get
				Return m_lstChamp(5)
			End Get 
			Set(ByVal value As YN) 
				m_lstChamp(5) = value
			End Set
		End Property
		Public Property PHOTO As YN
			Get
				Return m_lstChamp(5)
			End Get 
			Set(ByVal value As YN) 
				m_lstChamp(5) = value
			End Set
		End Property
		Public Property PAH108 As Svar 
			Get
				Return m_lstChamp(6)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(6) = value
			End Set
		End Property
		Public Property HUTYP As Svar
			Get
				Return m_lstChamp(6)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(6) = value
			End Set
		End Property
		Public Property PAH109 As N0 
			Get
				Return m_lstChamp(7)
			End Get 
			Set(ByVal value As N0) 
				m_lstChamp(7) = value
			End Set
		End Property
		Public Property CORD As N0
			Get
				Return m_lstChamp(7)
			End Get 
			Set(ByVal value As N0) 
				m_lstChamp(7) = value
			End Set
		End Property
		Public Property PAH110 As Svar 
			Get
				Return m_lstChamp(8)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(8) = value
			End Set
		End Property
		Public Property INSBY As Svar
			Get
				Return m_lstChamp(8)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(8) = value
			End Set
		End Property
		Public Property PAH111 As YN 
			Get
				Return m_lstChamp(9)
			End Get 
			Set(ByVal value As YN) 
				m_lstChamp(9) = value
			End Set
		End Property
		Public Property WETTC As YN
			Get
				Return m_lstChamp(9)
			End Get 
			Set(ByVal value As YN) 
				m_lstChamp(9) = value
			End Set
		End Property
		Public Property PAH112 As Svar 
			Get
				Return m_lstChamp(10)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(10) = value
			End Set
		End Property
		''' <summary>
		''' WETTN is slot 10. The numbered variants are WETTN_1 at slot 13 (PAH115) and WETTN_2 at
		''' slot 18 (PAH120), even though SetData's comment for PAH120 also names WETTN.
		''' </summary>
		Public Property WETTN As Svar
			Get
				Return m_lstChamp(10)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(10) = value
			End Set
		End Property
		Public Property PAH113 As Svar 
			Get
				Return m_lstChamp(11)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(11) = value
			End Set
		End Property
		Public Property CHBUF As Svar
			Get
				Return m_lstChamp(11)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(11) = value
			End Set
		End Property
		Public Property PAH114 As Svar 
			Get
				Return m_lstChamp(12)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(12) = value
			End Set
		End Property
		Public Property MANNM As Svar
			Get
				Return m_lstChamp(12)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(12) = value
			End Set
		End Property
		Public Property PAH115 As Svar 
			Get
				Return m_lstChamp(13)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(13) = value
			End Set
		End Property
		Public Property WETTN_1 As Svar
			Get
				Return m_lstChamp(13)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(13) = value
			End Set
		End Property
		Public Property PAH116 As Svar 
			Get
				Return m_lstChamp(14)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(14) = value
			End Set
		End Property
		Public Property CERCD As Svar
			Get
				Return m_lstChamp(14)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(14) = value
			End Set
		End Property
		Public Property PAH117 As N0 
			Get
				Return m_lstChamp(15)
			End Get 
			Set(ByVal value As N0) 
				m_lstChamp(15) = value
			End Set
		End Property
		Public Property SDISS As N0
			Get
				Return m_lstChamp(15)
			End Get 
			Set(ByVal value As N0) 
				m_lstChamp(15) = value
			End Set
		End Property
		Public Property PAH118 As Svar 
			Get
				Return m_lstChamp(16)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(16) = value
			End Set
		End Property
		Public Property METST As Svar
			Get
				Return m_lstChamp(16)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(16) = value
			End Set
		End Property
		Public Property PAH119 As YN 
			Get
				Return m_lstChamp(17)
			End Get 
			Set(ByVal value As YN) 
				m_lstChamp(17) = value
			End Set
		End Property
		Public Property WCINS As YN
			Get
				Return m_lstChamp(17)
			End Get 
			Set(ByVal value As YN) 
				m_lstChamp(17) = value
			End Set
		End Property
		Public Property PAH120 As Svar 
			Get
				Return m_lstChamp(18)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(18) = value
			End Set
		End Property
		Public Property WETTN_2 As Svar
			Get
				Return m_lstChamp(18)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(18) = value
			End Set
		End Property
		Public Property PAH121 As N1 
			Get
				Return m_lstChamp(19)
			End Get 
			Set(ByVal value As N1) 
				m_lstChamp(19) = value
			End Set
		End Property
		''' <summary>
		''' DFSFU shares slot 19 with PAH121 and is the only property declared as N1, matching the
		''' N1 object SetData builds for that position.
		''' </summary>
		Public Property DFSFU As N1
			Get
				Return m_lstChamp(19)
			End Get 
			Set(ByVal value As N1) 
				m_lstChamp(19) = value
			End Set
		End Property
		Public Property PAH122 As YN 
			Get
				Return m_lstChamp(20)
			End Get 
			Set(ByVal value As YN) 
				m_lstChamp(20) = value
			End Set
		End Property
		Public Property SDSFU As YN
			Get
				Return m_lstChamp(20)
			End Get 
			Set(ByVal value As YN) 
				m_lstChamp(20) = value
			End Set
		End Property
		Public Property PAH123 As YN 
			Get
				Return m_lstChamp(21)
			End Get 
			Set(ByVal value As YN) 
				m_lstChamp(21) = value
			End Set
		End Property
		Public Property FESAU As YN
			Get
				Return m_lstChamp(21)
			End Get 
			Set(ByVal value As YN) 
				m_lstChamp(21) = value
			End Set
		End Property
		Public Property PAH124 As YN 
			Get
				Return m_lstChamp(22)
			End Get 
			Set(ByVal value As YN) 
				m_lstChamp(22) = value
			End Set
		End Property
		Public Property CMDB As YN
			Get
				Return m_lstChamp(22)
			End Get 
			Set(ByVal value As YN) 
				m_lstChamp(22) = value
			End Set
		End Property
		Public Property PAH125 As YN 
			Get
				Return m_lstChamp(23)
			End Get 
			Set(ByVal value As YN) 
				m_lstChamp(23) = value
			End Set
		End Property
		Public Property PRVCF As YN
			Get
				Return m_lstChamp(23)
			End Get 
			Set(ByVal value As YN) 
				m_lstChamp(23) = value
			End Set
		End Property
		Public Property PAH126 As Svar 
			Get
				Return m_lstChamp(24)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(24) = value
			End Set
		End Property
		''' <summary>
		''' PRVFC and PAH126 read slot 24, the last entry SetData appends, so a record parsed
		''' without SetData has no such slot.
		''' </summary>
		Public Property PRVFC As Svar
			Get
				Return m_lstChamp(24)
			End Get 
			Set(ByVal value As Svar) 
				m_lstChamp(24) = value
			End Set
		End Property
 End Class 

   Partial Public Class ld_5PAS : Inherits LigneDownload

	   ''' <summary>
	   ''' Builds the same way as the ld_9PAH constructor, with "5PAS" as the type and a length of
	   ''' 240. With AutoFill set, SetData parses 210 '?' characters after the 30 leading blanks.
	   ''' </summary>
	   Public Sub New(Optional AutoFill As Boolean = False)
			m_TypeElement = "5PAS"
			m_Len = 240
			If AutoFill Then
				Dim _Data As String 
				_Data = "          "
				Entete.SetData(_Data)
				_Data = _Data.PadRight(30, " ") 
				SousEntete.SetData(_Data)
				_Data = _Data.PadRight(m_Len, "?")
				SetData(_Data)
				Entete.GroupDesignator= ElementType
				Entete.GroupLength = ElementLen
			End If 
       End Sub

		''' <Summary> 
		''' Initialise chaque Element du groupe 
		''' à partir de la chaine de données 
		''' </Summary>
		 Public Sub New(ByVal data As String) 
			m_TypeElement="5PAS"
			m_Len = 240
			' A wrong length only triggers a message box; a short string is padded with '?' to 240
			' and a long one is passed on as it is.
			If Len(data)<>m_Len Then 
				MsgBox("Erreur dans new 5PAS (data<>len)")
				If Len(data)<m_Len Then data = data.PadRight(m_Len, "?")
			End If
			' The same full string goes to the header, the sub-header and SetData in that order,
			' mirroring the ld_9PAH constructor.
			Entete.SetData(data)
			SousEntete.SetData(data)
			SetData(data)
       End Sub 
 End Class 

End Class
