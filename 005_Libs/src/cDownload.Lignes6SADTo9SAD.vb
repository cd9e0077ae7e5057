' Splits a fixed-width 240-character download line into typed field objects and exposes those
' objects by name. ld_6SAD.SetData cuts characters 31 to 240 into 46 consecutive slices, wraps
' each slice in a field object and appends it to m_lstChamp in layout order. Each field is then
' reachable through two properties, a numbered SADnn one and a mnemonic one, and both read and
' replace the same list slot. ld_9SAD's constructors set the element type and the 240-character
' length, obtain a string of that length from blank filler or from the caller, and pass it to
' Entete, SousEntete and then SetData. The layout is 30 leading characters followed by 210 body
' characters, which is why ld_6SAD's slices begin at position 31.
Imports VB = Microsoft.VisualBasic
Imports MySql.Data.MySqlClient

Imports Libs.EncodingTools
Imports Libs.cCryptage
Imports Libs.cFichier
Imports Libs.cChiffrement

Partial Public Class cDownload
    Implements IDisposable

    Partial Public Class ld_6SAD
        Inherits LigneDownload
        ''' <summary>
        ''' Builds the 46 field objects from one line string. Mid$ uses 1-based positions, so
        ''' Mid$(data, 31, 4) takes characters 31 to 34. Positions are absolute within the full
        ''' line, so data must include the 30 leading characters rather than start at the body. Each
        ''' slice starts where the previous one ended: 31+4 = 35, 35+3 = 38, 38+60 = 98, and so on
        ''' up to 230+11-1 = 240.
        ''' </summary>
        Public Sub SetData(ByVal data As String)


            ' The order of these Add calls fixes each field's list index: SAD01 lands at index 0
            ' and SAD43 at index 45, and those are the indexes the properties below read.
            ' Inserting, removing or reordering a line here moves every later property onto the
            ' wrong slot and the wrong object type. Add appends without clearing, so the indexes
            ' only hold when the list is empty on entry.
            m_lstChamp.Add(New N0(Mid$(data, 31, 4), 4))    'SAD01                   
            ' If data is shorter than a slice's end, Mid$ returns only the characters that are
            ' present. It returns an empty string once the start lies past the end, so a short
            ' line produces short or empty slices rather than an exception.
            m_lstChamp.Add(New N0(Mid$(data, 35, 3), 3))    'SAD02                   
            ' SAD03 is the widest slice, 60 characters (38 to 97). Like the YN and DT objects, it
            ' is constructed without a separate width argument.
            m_lstChamp.Add(New NM(Mid$(data, 38, 60)))    'SAD03                       
            ' Wherever a width argument is passed, it equals the Mid$ length, so each object gets
            ' the width of the slice it came from. When a field's width changes, both numbers must
            ' change together, along with every later start position.
            m_lstChamp.Add(New Svar(Mid$(data, 98, 25), 25))    'SAD04                  
            m_lstChamp.Add(New Svar(Mid$(data, 123, 2), 2))    'SAD05                   
            ' The DT6, DT4 and DT8 constructors always receive fixed slices of six, four and eight
            ' characters. SAD06 takes 125 to 130, SAD31 takes 183 to 186, and the five DT8 fields
            ' take eight characters each.
            m_lstChamp.Add(New DT6(Mid$(data, 125, 6)))    'SAD06                   
            m_lstChamp.Add(New Svar(Mid$(data, 131, 1), 1))    'SAD07                    
            m_lstChamp.Add(New YN(Mid$(data, 132, 1)))    'SAD08             
            m_lstChamp.Add(New N0(Mid$(data, 133, 2), 2))    'SAD09                   
            m_lstChamp.Add(New Svar(Mid$(data, 135, 2), 2))    'SAD10                  
            m_lstChamp.Add(New Svar(Mid$(data, 137, 1), 1))    'SAD11                  
            m_lstChamp.Add(New N0(Mid$(data, 138, 2), 2))    'SAD12                   
            m_lstChamp.Add(New Svar(Mid$(data, 140, 2), 2))    'SAD13                  
            ' Characters 142 to 151 hold ten one-character fields, SAD14 to SAD23, that mix YN and
            ' Svar objects. An off-by-one start here misaligns several adjacent fields at once.
            m_lstChamp.Add(New YN(Mid$(data, 142, 1)))    'SAD14          
            m_lstChamp.Add(New Svar(Mid$(data, 143, 1), 1))    'SAD15            
            m_lstChamp.Add(New Svar(Mid$(data, 144, 1), 1))    'SAD16           
            m_lstChamp.Add(New YN(Mid$(data, 145, 1)))    'SAD17            
            m_lstChamp.Add(New Svar(Mid$(data, 146, 1), 1))    'SAD18           
            m_lstChamp.Add(New YN(Mid$(data, 147, 1)))    'SAD19          
            m_lstChamp.Add(New Svar(Mid$(data, 148, 1), 1))    'SAD20           
            m_lstChamp.Add(New YN(Mid$(data, 149, 1)))    'SAD21         
            m_lstChamp.Add(New YN(Mid$(data, 150, 1)))    'SAD22            
            m_lstChamp.Add(New Svar(Mid$(data, 151, 1), 1))    'SAD23           
            ' SAD24 breaks the run of single characters with four (152 to 155), so SAD25 starts at
            ' 156.
            m_lstChamp.Add(New Svar(Mid$(data, 152, 4), 4))    'SAD24            
            m_lstChamp.Add(New YN(Mid$(data, 156, 1)))    'SAD25            
            m_lstChamp.Add(New YN(Mid$(data, 157, 1)))    'SAD26            
            m_lstChamp.Add(New Svar(Mid$(data, 158, 1), 1))    'SAD27           
            m_lstChamp.Add(New YN(Mid$(data, 159, 1)))    'SAD28           
            m_lstChamp.Add(New Svar(Mid$(data, 160, 3), 3))    'SAD29           
            ' SAD30A to SAD30D fill 163 to 182: 3 + 8 + 3 + 6 = 20 characters, so SAD31 begins at
            ' 183.
            m_lstChamp.Add(New S0(Mid$(data, 163, 3), 3))    'SAD30A                  
            m_lstChamp.Add(New DT8(Mid$(data, 166, 8)))    'SAD30B                 
            m_lstChamp.Add(New S0(Mid$(data, 174, 3), 3))    'SAD30C                   
            ' SAD30D is the only N2 field in this layout. Like the N0 and S0 fields, it receives
            ' its width, 6.
            m_lstChamp.Add(New N2(Mid$(data, 177, 6), 6))    'SAD30D                    
            m_lstChamp.Add(New DT4(Mid$(data, 183, 4)))    'SAD31                   
            m_lstChamp.Add(New N0(Mid$(data, 187, 2), 2))    'SAD32                   
            m_lstChamp.Add(New YN(Mid$(data, 189, 1)))    'SAD33                  
            m_lstChamp.Add(New Svar(Mid$(data, 190, 2), 2))    'SAD34             
            ' SAD35 and SAD36 are back-to-back eight-character slices, 192 to 199 and 200 to 207.
            m_lstChamp.Add(New DT8(Mid$(data, 192, 8)))    'SAD35                 
            m_lstChamp.Add(New DT8(Mid$(data, 200, 8)))    'SAD36                 
            m_lstChamp.Add(New Svar(Mid$(data, 208, 2), 2))    'SAD37            
            m_lstChamp.Add(New Svar(Mid$(data, 210, 2), 2))    'SAD38            
            m_lstChamp.Add(New DT8(Mid$(data, 212, 8)))    'SAD39                 
            m_lstChamp.Add(New YN(Mid$(data, 220, 1)))    'SAD40                
            m_lstChamp.Add(New YN(Mid$(data, 221, 1)))    'SAD41            
            m_lstChamp.Add(New DT8(Mid$(data, 222, 8)))    'SAD42                 
            ' The last slice, SAD43, covers 230 to 240. The layout therefore consumes exactly the
            ' 240 characters that ld_9SAD uses as m_Len, and characters past position 240 are
            ' never read here.
            m_lstChamp.Add(New Svar(Mid$(data, 230, 11), 11))    'SAD43              
        End Sub
        ''' <summary>
        ''' Each numbered property returns the list slot filled by the matching Add in SetData;
        ''' SAD01 is slot 0, built from characters 31 to 34. The getter relies on that slot already
        ''' holding an N0, so SetData must have run before any property is read.
        ''' </summary>
        Public Property SAD01() As N0
            Get
                Return m_lstChamp(0) 'SAD01                 
            End Get
            Set(ByVal value As N0)
                ' A setter replaces the object in the slot rather than changing it, so references
                ' obtained earlier through either name keep pointing at the old object.
                m_lstChamp(0) = value
            End Set
        End Property
        ''' <summary>
        ''' FXID4 is a second name for slot 0: it reads and writes the same object as SAD01, so
        ''' assigning through either name changes what both return. Every mnemonic property below
        ''' pairs with the numbered property just before it in this way.
        ''' </summary>
        Public Property FXID4() As N0
            Get
                Return m_lstChamp(0) 'SAD01                 
            End Get
            Set(ByVal value As N0)
                m_lstChamp(0) = value
            End Set
        End Property
        ''' <summary>
        ''' Slot 1 holds the three characters 35 to 37.
        ''' </summary>
        Public Property SAD02() As N0
            Get
                Return m_lstChamp(1) 'SAD02                 
            End Get
            Set(ByVal value As N0)
                m_lstChamp(1) = value
            End Set
        End Property
        Public Property DRVNO() As N0
            Get
                Return m_lstChamp(1) 'SAD02                 
            End Get
            Set(ByVal value As N0)
                m_lstChamp(1) = value
            End Set
        End Property
        ''' <summary>
        ''' Slot 2 holds the 60-character slice 38 to 97 and is shared with DRVNM.
        ''' </summary>
        Public Property SAD03() As NM
            Get
                Return m_lstChamp(2) 'SAD03                     
            End Get
            Set(ByVal value As NM)
                m_lstChamp(2) = value
            End Set
        End Property
        Public Property DRVNM() As NM
            Get
                Return m_lstChamp(2) 'SAD03                     
            End Get
            Set(ByVal value As NM)
                m_lstChamp(2) = value
            End Set
        End Property
        ''' <summary>
        ''' Slot 3 holds characters 98 to 122, 25 wide, and is shared with LICNO.
        ''' </summary>
        Public Property SAD04() As Svar
            Get
                Return m_lstChamp(3) 'SAD04                
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
        Public Property LICNO() As Svar
            Get
                Return m_lstChamp(3) 'SAD04                
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(3) = value
            End Set
        End Property
        ''' <summary>
        ''' Slot 4 holds the two characters 123 and 124.
        ''' </summary>
        Public Property SAD05() As Svar
            Get
                Return m_lstChamp(4) 'SAD05                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        Public Property PROV() As Svar
            Get
                Return m_lstChamp(4) 'SAD05                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        ''' <summary>
        ''' Slot 5 holds the six characters 125 to 130 and is shared with BIRDT.
        ''' </summary>
        Public Property SAD06() As DT6
            Get
                Return m_lstChamp(5) 'SAD06                 
            End Get
            Set(ByVal value As DT6)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property BIRDT() As DT6
            Get
                Return m_lstChamp(5) 'SAD06                 
            End Get
            Set(ByVal value As DT6)
                m_lstChamp(5) = value
            End Set
        End Property
        Public Property SAD07() As Svar
            Get
                Return m_lstChamp(6) 'SAD07                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
        Public Property SEXCD() As Svar
            Get
                Return m_lstChamp(6) 'SAD07                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
        ''' <summary>
        ''' Slot 7 holds the single character 132, directly after the one-character SAD07 at 131.
        ''' </summary>
        Public Property SAD08() As YN
            Get
                Return m_lstChamp(7) 'SAD08                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(7) = value
            End Set
        End Property
        Public Property NOLIC() As YN
            Get
                Return m_lstChamp(7) 'SAD08                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(7) = value
            End Set
        End Property
        Public Property SAD09() As N0
            Get
                Return m_lstChamp(8) 'SAD09                 
            End Get
            Set(ByVal value As N0)
                m_lstChamp(8) = value
            End Set
        End Property
        ''' <summary>
        ''' LICDT is slot 8 (characters 133 and 134), while LICDT_1 below is slot 11 (138 and 139).
        ''' The suffix marks a separate slot, not another alias of the same one.
        ''' </summary>
        Public Property LICDT() As N0
            Get
                Return m_lstChamp(8) 'SAD09                 
            End Get
            Set(ByVal value As N0)
                m_lstChamp(8) = value
            End Set
        End Property
        Public Property SAD10() As Svar
            Get
                Return m_lstChamp(9) 'SAD10                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property
        ''' <summary>
        ''' ZZDEL, ZZDEL_1, ZZDEL_2, ZZDEL_3 and ZZDEL_4 are five distinct slots: 9, 10, 12, 22 and
        ''' 23. Each shares its slot only with the numbered property just before it.
        ''' </summary>
        Public Property ZZDEL() As Svar
            Get
                Return m_lstChamp(9) 'SAD10                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property
        Public Property SAD11() As Svar
            Get
                Return m_lstChamp(10) 'SAD11                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(10) = value
            End Set
        End Property
        Public Property ZZDEL_1() As Svar
            Get
                Return m_lstChamp(10) 'SAD11                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(10) = value
            End Set
        End Property
        ''' <summary>
        ''' Slot 11 holds the two characters 138 and 139, after the one-character SAD11 at 137.
        ''' </summary>
        Public Property SAD12() As N0
            Get
                Return m_lstChamp(11) 'SAD12                 
            End Get
            Set(ByVal value As N0)
                m_lstChamp(11) = value
            End Set
        End Property
        Public Property LICDT_1() As N0
            Get
                Return m_lstChamp(11) 'SAD12                 
            End Get
            Set(ByVal value As N0)
                m_lstChamp(11) = value
            End Set
        End Property
        Public Property SAD13() As Svar
            Get
                Return m_lstChamp(12) 'SAD13                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(12) = value
            End Set
        End Property
        Public Property ZZDEL_2() As Svar
            Get
                Return m_lstChamp(12) 'SAD13                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(12) = value
            End Set
        End Property
        Public Property SAD14() As YN
            Get
                Return m_lstChamp(13) 'SAD14                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(13) = value
            End Set
        End Property
        Public Property REIND() As YN
            Get
                Return m_lstChamp(13) 'SAD14                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(13) = value
            End Set
        End Property
        Public Property SAD15() As Svar
            Get
                Return m_lstChamp(14) 'SAD15                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property
        Public Property MARST() As Svar
            Get
                Return m_lstChamp(14) 'SAD15                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(14) = value
            End Set
        End Property
        Public Property SAD16() As Svar
            Get
                Return m_lstChamp(15) 'SAD16                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(15) = value
            End Set
        End Property
        Public Property DRACD() As Svar
            Get
                Return m_lstChamp(15) 'SAD16                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(15) = value
            End Set
        End Property
        Public Property SAD17() As YN
            Get
                Return m_lstChamp(16) 'SAD17                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(16) = value
            End Set
        End Property
        Public Property NONDR() As YN
            Get
                Return m_lstChamp(16) 'SAD17                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(16) = value
            End Set
        End Property
        Public Property SAD18() As Svar
            Get
                Return m_lstChamp(17) 'SAD18                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(17) = value
            End Set
        End Property
        Public Property DTIND() As Svar
            Get
                Return m_lstChamp(17) 'SAD18                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(17) = value
            End Set
        End Property
        Public Property SAD19() As YN
            Get
                Return m_lstChamp(18) 'SAD19                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(18) = value
            End Set
        End Property
        Public Property GSIND() As YN
            Get
                Return m_lstChamp(18) 'SAD19                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(18) = value
            End Set
        End Property
        Public Property SAD20() As Svar
            Get
                Return m_lstChamp(19) 'SAD20                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(19) = value
            End Set
        End Property
        Public Property GSGRA() As Svar
            Get
                Return m_lstChamp(19) 'SAD20                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(19) = value
            End Set
        End Property
        Public Property SAD21() As YN
            Get
                Return m_lstChamp(20) 'SAD21                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(20) = value
            End Set
        End Property
        Public Property DSDIN() As YN
            Get
                Return m_lstChamp(20) 'SAD21                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(20) = value
            End Set
        End Property
        Public Property SAD22() As YN
            Get
                Return m_lstChamp(21) 'SAD22                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(21) = value
            End Set
        End Property
        Public Property DISIN() As YN
            Get
                Return m_lstChamp(21) 'SAD22                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(21) = value
            End Set
        End Property
        Public Property SAD23() As Svar
            Get
                Return m_lstChamp(22) 'SAD23                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(22) = value
            End Set
        End Property
        Public Property ZZDEL_3() As Svar
            Get
                Return m_lstChamp(22) 'SAD23                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(22) = value
            End Set
        End Property
        ''' <summary>
        ''' Slot 23 holds the four characters 152 to 155.
        ''' </summary>
        Public Property SAD24() As Svar
            Get
                Return m_lstChamp(23) 'SAD24                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(23) = value
            End Set
        End Property
        Public Property ZZDEL_4() As Svar
            Get
                Return m_lstChamp(23) 'SAD24                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(23) = value
            End Set
        End Property
        Public Property SAD25() As YN
            Get
                Return m_lstChamp(24) 'SAD25                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(24) = value
            End Set
        End Property
        Public Property SENCI() As YN
            Get
                Return m_lstChamp(24) 'SAD25                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(24) = value
            End Set
        End Property
        Public Property SAD26() As YN
            Get
                Return m_lstChamp(25) 'SAD26                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(25) = value
            End Set
        End Property
        Public Property LICSV() As YN
            Get
                Return m_lstChamp(25) 'SAD26                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(25) = value
            End Set
        End Property
        Public Property SAD27() As Svar
            Get
                Return m_lstChamp(26) 'SAD27                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(26) = value
            End Set
        End Property
        Public Property RSVP() As Svar
            Get
                Return m_lstChamp(26) 'SAD27                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(26) = value
            End Set
        End Property
        Public Property SAD28() As YN
            Get
                Return m_lstChamp(27) 'SAD28                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(27) = value
            End Set
        End Property
        Public Property INSCA() As YN
            Get
                Return m_lstChamp(27) 'SAD28                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(27) = value
            End Set
        End Property
        ''' <summary>
        ''' Slot 28 holds the three characters 160 to 162, the last field before the SAD30 group.
        ''' </summary>
        Public Property SAD29() As Svar
            Get
                Return m_lstChamp(28) 'SAD29                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(28) = value
            End Set
        End Property
        Public Property EMPCD() As Svar
            Get
                Return m_lstChamp(28) 'SAD29                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(28) = value
            End Set
        End Property
        ''' <summary>
        ''' SAD30A is slot 29, and SAD30B to SAD30D take slots 30 to 32. The lettered subfields
        ''' therefore shift every later slot: SAD31 is slot 33, not 30.
        ''' </summary>
        Public Property SAD30A() As S0
            Get
                Return m_lstChamp(29) 'SAD30A                 
            End Get
            Set(ByVal value As S0)
                m_lstChamp(29) = value
            End Set
        End Property
        Public Property DGLEV() As S0
            Get
                Return m_lstChamp(29) 'SAD30A                 
            End Get
            Set(ByVal value As S0)
                m_lstChamp(29) = value
            End Set
        End Property
        ''' <summary>
        ''' Slot 30 holds the eight characters 166 to 173 and is shared with GLDDT.
        ''' </summary>
        Public Property SAD30B() As DT8
            Get
                Return m_lstChamp(30) 'SAD30B                 
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(30) = value
            End Set
        End Property
        Public Property GLDDT() As DT8
            Get
                Return m_lstChamp(30) 'SAD30B                 
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(30) = value
            End Set
        End Property
        Public Property SAD30C() As S0
            Get
                Return m_lstChamp(31) 'SAD30C                 
            End Get
            Set(ByVal value As S0)
                m_lstChamp(31) = value
            End Set
        End Property
        Public Property PIGRL() As S0
            Get
                Return m_lstChamp(31) 'SAD30C                 
            End Get
            Set(ByVal value As S0)
                m_lstChamp(31) = value
            End Set
        End Property
        Public Property SAD30D() As N2
            Get
                Return m_lstChamp(32) 'SAD30D                 
            End Get
            Set(ByVal value As N2)
                m_lstChamp(32) = value
            End Set
        End Property
        Public Property COASV() As N2
            Get
                Return m_lstChamp(32) 'SAD30D                 
            End Get
            Set(ByVal value As N2)
                m_lstChamp(32) = value
            End Set
        End Property
        ''' <summary>
        ''' Slot 33 holds the four characters 183 to 186.
        ''' </summary>
        Public Property SAD31() As DT4
            Get
                Return m_lstChamp(33) 'SAD31                 
            End Get
            Set(ByVal value As DT4)
                m_lstChamp(33) = value
            End Set
        End Property
        Public Property HIRDT() As DT4
            Get
                Return m_lstChamp(33) 'SAD31                 
            End Get
            Set(ByVal value As DT4)
                m_lstChamp(33) = value
            End Set
        End Property
        ''' <summary>
        ''' Slot 34 holds the two characters 187 and 188.
        ''' </summary>
        Public Property SAD32() As N0
            Get
                Return m_lstChamp(34) 'SAD32                 
            End Get
            Set(ByVal value As N0)
                m_lstChamp(34) = value
            End Set
        End Property
        Public Property YRSKN() As N0
            Get
                Return m_lstChamp(34) 'SAD32                 
            End Get
            Set(ByVal value As N0)
                m_lstChamp(34) = value
            End Set
        End Property
        Public Property SAD33() As YN
            Get
                Return m_lstChamp(35) 'SAD33                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(35) = value
            End Set
        End Property
        Public Property FINRI() As YN
            Get
                Return m_lstChamp(35) 'SAD33                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(35) = value
            End Set
        End Property
        Public Property SAD34() As Svar
            Get
                Return m_lstChamp(36) 'SAD34                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(36) = value
            End Set
        End Property
        Public Property FILPR() As Svar
            Get
                Return m_lstChamp(36) 'SAD34                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(36) = value
            End Set
        End Property
        Public Property SAD35() As DT8
            Get
                Return m_lstChamp(37) 'SAD35                 
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(37) = value
            End Set
        End Property
        ''' <summary>
        ''' DTLIC is slot 37 (192 to 199), and DTLIC_1 below is slot 38 (200 to 207).
        ''' </summary>
        Public Property DTLIC() As DT8
            Get
                Return m_lstChamp(37) 'SAD35                 
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(37) = value
            End Set
        End Property
        Public Property SAD36() As DT8
            Get
                Return m_lstChamp(38) 'SAD36                 
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(38) = value
            End Set
        End Property
        Public Property DTLIC_1() As DT8
            Get
                Return m_lstChamp(38) 'SAD36                 
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(38) = value
            End Set
        End Property
        Public Property SAD37() As Svar
            Get
                Return m_lstChamp(39) 'SAD37                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(39) = value
            End Set
        End Property
        ''' <summary>
        ''' LICCD is slot 39 (208 and 209), and LICCD_1 below is slot 40 (210 and 211).
        ''' </summary>
        Public Property LICCD() As Svar
            Get
                Return m_lstChamp(39) 'SAD37                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(39) = value
            End Set
        End Property
        Public Property SAD38() As Svar
            Get
                Return m_lstChamp(40) 'SAD38                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(40) = value
            End Set
        End Property
        Public Property LICCD_1() As Svar
            Get
                Return m_lstChamp(40) 'SAD38                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(40) = value
            End Set
        End Property
        ''' <summary>
        ''' Slot 41 holds the eight characters 212 to 219.
        ''' </summary>
        Public Property SAD39() As DT8
            Get
                Return m_lstChamp(41) 'SAD39                 
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(41) = value
            End Set
        End Property
        Public Property MVRDT() As DT8
            Get
                Return m_lstChamp(41) 'SAD39                 
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(41) = value
            End Set
        End Property
        Public Property SAD40() As YN
            Get
                Return m_lstChamp(42) 'SAD40                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(42) = value
            End Set
        End Property
        Public Property NONSK() As YN
            Get
                Return m_lstChamp(42) 'SAD40                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(42) = value
            End Set
        End Property
        Public Property SAD41() As YN
            Get
                Return m_lstChamp(43) 'SAD41                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(43) = value
            End Set
        End Property
        Public Property PDPRF() As YN
            Get
                Return m_lstChamp(43) 'SAD41                 
            End Get
            Set(ByVal value As YN)
                m_lstChamp(43) = value
            End Set
        End Property
        ''' <summary>
        ''' Slot 44 holds the eight characters 222 to 229, immediately before the final field.
        ''' </summary>
        Public Property SAD42() As DT8
            Get
                Return m_lstChamp(44) 'SAD42                 
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(44) = value
            End Set
        End Property
        Public Property VEHD1() As DT8
            Get
                Return m_lstChamp(44) 'SAD42                 
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(44) = value
            End Set
        End Property
        ''' <summary>
        ''' SAD43 is the last slot, 45, so the list holds 46 objects: 43 numbered fields plus three
        ''' extra for the lettered SAD30 subfields.
        ''' </summary>
        Public Property SAD43() As Svar
            Get
                Return m_lstChamp(45) 'SAD43                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(45) = value
            End Set
        End Property
        ''' <summary>
        ''' EMPL shares slot 45, the eleven characters 230 to 240.
        ''' </summary>
        Public Property EMPL() As Svar
            Get
                Return m_lstChamp(45) 'SAD43                 
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(45) = value
            End Set
        End Property
    End Class
    Partial Public Class ld_9SAD
        Inherits LigneDownload


        ''' <summary>
        ''' Creates a 9SAD line. With AutoFill it also builds placeholder text, so the header,
        ''' sub-header and body objects are filled and the header describes this line. Without
        ''' AutoFill only the type and length are set, and nothing is parsed.
        ''' </summary>
        Public Sub New(Optional AutoFill As Boolean = False)
            MyBase.New
            ' The type and length are set before any parsing because m_Len decides how far the
            ' placeholder is padded below.
            m_TypeElement = "9SAD"
            m_Len = 240
            If AutoFill Then
                ' Worked trace: 10 spaces go to Entete, PadRight(30) then gives 30 spaces for
                ' SousEntete, and PadRight(240, "?") gives 30 spaces followed by 210 question
                ' marks. PadRight only extends, so each step keeps the previous text.
                Dim data As String = "          "
                Entete.SetData(data)
                data = data.PadRight(30, " "c)
                SousEntete.SetData(data)
                ' The body is filled with the same "?" filler that the other constructor uses for
                ' short input, so both paths give SetData a full 240-character string.
                data = data.PadRight(m_Len, "?"c)
                Me.SetData(data)

                ' These are assigned after Entete has parsed the blank text, so the header ends up
                ' holding this line's own type, 9SAD, and length, 240.
                Entete.GroupDesignator = Me.ElementType
                Entete.GroupLength = Me.ElementLen
            End If
        End Sub

        ''' <summary>
        ''' Parses an existing line, which is expected to be exactly m_Len characters, 240. A
        ''' mismatch is reported in a message box, and parsing then continues anyway.
        ''' </summary>
        Public Sub New(ByVal data As String)
            MyBase.New
            m_TypeElement = "9SAD"
            m_Len = 240
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 9SAD (data<>len)")
                ' Only short input is extended: a 200-character line gets 40 "?" appended to reach
                ' 240. Longer input is passed on unchanged.
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?"c)
                End If
            End If
            ' Entete and SousEntete each receive the full line rather than a prefix. SetData then
            ' gets the same string, following the 30+210 split noted below.
            Entete.SetData(data)
            SousEntete.SetData(data)
            'SAD                  '30+210 
            Me.SetData(data)
        End Sub
    End Class
End Class
