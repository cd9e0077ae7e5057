' Maps fixed-width download lines of the 6TRL, 5UMB and 5UMD element types onto ordered lists of
' typed field objects, and adds more accessors to the 2TRG line class. Each of those three classes
' sets its type code and a length of 240, hands one raw string to Entete, SousEntete and SetData,
' and each SetData shown appends one field object per column slice to m_lstChamp. Every property
' is a get/set over a fixed index of m_lstChamp, and each index is exposed twice, under a numbered
' name and a mnemonic name, so the two always return the same object. The order of Add calls in
' SetData therefore fixes the indices the properties depend on.
Imports System.Data.SqlClient
Imports BelmeRen.ect
Partial Public Class cDownload
    Implements IDisposable

    Partial Public Class ld_2TRG
        Inherits LigneDownload

        ''' <summary>
        ''' TRG22 through TRG31 use indices 21 through 30, the name's number minus one, so a 2TRG
        ''' line's m_lstChamp must already hold at least 31 entries before any of these properties
        ''' is used.
        ''' </summary>
        Property TRG22() As Svar
            Get
                Return m_lstChamp(21)
            End Get
            Set(ByVal value As Svar)
                ' Replacing the entry at index 21 also changes what ZZDEL returns, because both
                ' names read the same slot.
                m_lstChamp(21) = value
            End Set
        End Property
        ''' <summary>
        ''' ZZDEL is a second name for index 21. In ld_6TRL the same name points at index 0, because
        ''' each class keeps its own name-to-index mapping.
        ''' </summary>
        Property ZZDEL() As Svar
            Get
                Return m_lstChamp(21)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(21) = value
            End Set
        End Property
        ''' <summary>
        ''' TRG23 and EFFDT share index 22 and are typed DT6, unlike the DT8 date-typed fields of
        ''' the other line classes.
        ''' </summary>
        Property TRG23() As DT6
            Get
                Return m_lstChamp(22)
            End Get
            Set(ByVal value As DT6)
                m_lstChamp(22) = value
            End Set
        End Property
        Property EFFDT() As DT6
            Get
                Return m_lstChamp(22)
            End Get
            Set(ByVal value As DT6)
                m_lstChamp(22) = value
            End Set
        End Property
        ''' <summary>
        ''' TRG24 and RESAL share index 23. Assigning through either name replaces the one stored
        ''' object.
        ''' </summary>
        Property TRG24() As N0
            Get
                Return m_lstChamp(23)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(23) = value
            End Set
        End Property
        Property RESAL() As N0
            Get
                Return m_lstChamp(23)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(23) = value
            End Set
        End Property
        ''' <summary>
        ''' TRG25 and CBPUR share index 24.
        ''' </summary>
        Property TRG25() As Svar
            Get
                Return m_lstChamp(24)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(24) = value
            End Set
        End Property
        Property CBPUR() As Svar
            Get
                Return m_lstChamp(24)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(24) = value
            End Set
        End Property
        ''' <summary>
        ''' TRG26 and TSYNC share index 25.
        ''' </summary>
        Property TRG26() As Svar
            Get
                Return m_lstChamp(25)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(25) = value
            End Set
        End Property
        Property TSYNC() As Svar
            Get
                Return m_lstChamp(25)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(25) = value
            End Set
        End Property
        ''' <summary>
        ''' TRG27 and FTADS share index 26.
        ''' </summary>
        Property TRG27() As Svar
            Get
                Return m_lstChamp(26)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(26) = value
            End Set
        End Property
        Property FTADS() As Svar
            Get
                Return m_lstChamp(26)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(26) = value
            End Set
        End Property
        Property TRG28() As Svar
            Get
                Return m_lstChamp(27)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(27) = value
            End Set
        End Property
        ''' <summary>
        ''' FTADS_1 reads index 27, not 26, so it is a separate field from FTADS. The suffix only
        ''' keeps the two mnemonics distinct.
        ''' </summary>
        Property FTADS_1() As Svar
            Get
                Return m_lstChamp(27)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(27) = value
            End Set
        End Property
        Property TRG29() As Svar
            Get
                Return m_lstChamp(28)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(28) = value
            End Set
        End Property
        ''' <summary>
        ''' PROV here is index 28 of a 2TRG line. ld_6TRL has its own PROV at index 12.
        ''' </summary>
        Property PROV() As Svar
            Get
                Return m_lstChamp(28)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(28) = value
            End Set
        End Property
        Property TRG30() As Svar
            Get
                Return m_lstChamp(29)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(29) = value
            End Set
        End Property
        Property RAMCD() As Svar
            Get
                Return m_lstChamp(29)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(29) = value
            End Set
        End Property
        ''' <summary>
        ''' TRG31 and IBFLG use index 30, the highest index these 2TRG accessors reach.
        ''' </summary>
        Property TRG31() As YN
            Get
                Return m_lstChamp(30)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(30) = value
            End Set
        End Property
        Property IBFLG() As YN
            Get
                Return m_lstChamp(30)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(30) = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Represents a 240-character 6TRL line whose 21 fields TRL01 to TRL21 come from columns 31 to
    ''' 204. Columns 205 to 240 are not turned into fields.
    ''' </summary>
    Public Class ld_6TRL
        Inherits LigneDownload

        ''' <summary>
        ''' Builds an empty line when AutoFill is true. Without AutoFill, m_lstChamp gets no entries
        ''' from this constructor, so the properties below have nothing to index into.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "6TRL"
            ' m_Len has to be set here because the padding below reads it to size the line.
            m_Len = 240

            If AutoFill Then
                ' The header gets ten blanks only. The wider string built next is what the
                ' sub-header receives.
                Dim data As String = "          "
                Entete.SetData(data)
                ' PadRight widens the ten blanks to 30, so the sub-header is parsed from a
                ' 30-blank string covering the columns before the first field.
                data = data.PadRight(30, " ")
                SousEntete.SetData(data)

                ' Columns 31 to 240 become '?' characters, so every field SetData builds starts as
                ' a run of '?' as wide as its slice. For example, TRL02 gets 20 of them and TRL15
                ' gets 60.
                data = data.PadRight(m_Len, "?")
                SetData(data)

                ' The blank header carries no designator or length, so both are written after
                ' parsing from ElementType and ElementLen.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        ''' <summary>
        ''' Parses an existing line. The same string feeds the header, the sub-header and the
        ''' fields.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "6TRL"
            m_Len = 240
            ' On a length mismatch, a modal message box blocks until it is dismissed, and the
            ' constructor then continues rather than throwing. Only a short line is padded. A
            ' longer one is kept whole, and its characters past column 204 are simply not read.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6TRL (data<>len)")
                If Len(data) < m_Len Then
                    ' Padding with '?' keeps Mid from starting past the end of the string. For a
                    ' 200-character line, TRL18 at column 200 still reads real data, while TRL19
                    ' (201–202), TRL20 (203) and TRL21 (204) read only '?'.
                    data = data.PadRight(m_Len, "?")
                End If
            End If
            ' The header, the sub-header and the field parser each receive the whole line rather
            ' than a slice of it.
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' Mid is 1-based, and each field starts where the previous one ends: start plus width
        ''' gives the next start, for example 52 + 20 = 72 for TRL04. The calls append, so a second
        ''' call would add 21 more entries while the properties keep reading indices 0 to 20.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            ' The first Add becomes index 0, which TRL01 and ZZDEL read. Columns 1 to 30 are left
            ' to the header and sub-header.
            m_lstChamp.Add(New Svar(Mid(data, 31, 1), 1)) '' TRL01 	1
            m_lstChamp.Add(New Svar(Mid(data, 32, 20), 20)) '' TRL02 	20
            m_lstChamp.Add(New Svar(Mid(data, 52, 20), 20)) '' TRL03 	20
            m_lstChamp.Add(New N2(Mid(data, 72, 4), 4)) '' TRL04 	4
            m_lstChamp.Add(New Svar(Mid(data, 76, 25), 25)) '' TRL05 	25
            ' DT8 and YN are built from the slice alone, with no width argument, unlike Svar and
            ' N0 here.
            m_lstChamp.Add(New DT8(Mid(data, 101, 8))) '' TRL06 	8
            m_lstChamp.Add(New YN(Mid(data, 109, 1))) '' TRL07 	1
            m_lstChamp.Add(New N0(Mid(data, 110, 7), 7)) '' TRL08 	7
            m_lstChamp.Add(New YN(Mid(data, 117, 1))) '' TRL09 	1
            m_lstChamp.Add(New Svar(Mid(data, 118, 1), 1)) '' TRL10 	1
            m_lstChamp.Add(New YN(Mid(data, 119, 1))) '' TRL11 	1
            m_lstChamp.Add(New Svar(Mid(data, 120, 10), 10)) '' TRL12 	10
            m_lstChamp.Add(New Svar(Mid(data, 130, 2), 2)) '' TRL13 	2
            m_lstChamp.Add(New N0(Mid(data, 132, 4), 4)) '' TRL14 	4
            ' TRL15 is the widest slice, 60 columns from 136 to 195, so TRL16 starts at 136 + 60 =
            ' 196.
            m_lstChamp.Add(New NM(Mid(data, 136, 60))) '' TRL15 	60
            m_lstChamp.Add(New N0(Mid(data, 196, 3), 3)) '' TRL16 	3
            m_lstChamp.Add(New YN(Mid(data, 199, 1))) '' TRL17 	1
            m_lstChamp.Add(New YN(Mid(data, 200, 1))) '' TRL18 	1
            m_lstChamp.Add(New Svar(Mid(data, 201, 2), 2)) '' TRL19 	2
            m_lstChamp.Add(New Svar(Mid(data, 203, 1), 1)) '' TRL20 	1
            ' TRL21 at column 204 is the last field read. Its index, 20, is the highest the
            ' properties use.
            m_lstChamp.Add(New YN(Mid(data, 204, 1))) '' TRL21 	1
        End Sub
        ''' <summary>
        ''' Get/Set Svar
        ''' </summary>
        Property TRL01() As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        ''' <summary>
        ''' ZZDEL is a second name for index 0, so it and TRL01 always hold the same object.
        ''' </summary>
        Property ZZDEL() As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set Svar
        ''' </summary>
        Property TRL02() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        ''' <summary>
        ''' MAKE shares index 1 (columns 32–51) with TRL02.
        ''' </summary>
        Property MAKE() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set Svar
        ''' </summary>
        Property TRL03() As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
        ''' <summary>
        ''' MODEL shares index 2 (columns 52–71) with TRL03.
        ''' </summary>
        Property MODEL() As Svar
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(2) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set N2
        ''' </summary>
        Property TRL04() As N2
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As N2)
                m_lstChamp(3) = value
            End Set
        End Property
        ''' <summary>
        ''' LENGT shares index 3, the four-column N2 slice at 72–75, with TRL04.
        ''' </summary>
        Property LENGT() As N2
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As N2)
                m_lstChamp(3) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set Svar
        ''' </summary>
        Property TRL05() As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        ''' <summary>
        ''' TTID shares index 4 (columns 76–100) with TRL05.
        ''' </summary>
        Property TTID() As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set DT8
        ''' </summary>
        Property TRL06() As DT8
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(5) = value
            End Set
        End Property
        ''' <summary>
        ''' DATEP shares index 5, the DT8 slice at 101–108, with TRL06.
        ''' </summary>
        Property DATEP() As DT8
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(5) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set YN
        ''' </summary>
        Property TRL07() As YN
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(6) = value
            End Set
        End Property
        Property PNIND() As YN
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(6) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set N0
        ''' </summary>
        Property TRL08() As N0
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(7) = value
            End Set
        End Property
        ''' <summary>
        ''' PURPR shares index 7, the seven-column N0 slice at 110–116, with TRL08.
        ''' </summary>
        Property PURPR() As N0
            Get
                Return m_lstChamp(7)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(7) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set YN
        ''' </summary>
        Property TRL09() As YN
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(8) = value
            End Set
        End Property
        Property CSAIN() As YN
            Get
                Return m_lstChamp(8)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(8) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set Svar
        ''' </summary>
        Property TRL10() As Svar
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property
        Property TTLCD() As Svar
            Get
                Return m_lstChamp(9)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(9) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set YN
        ''' </summary>
        Property TRL11() As YN
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(10) = value
            End Set
        End Property
        Property TTLIN() As YN
            Get
                Return m_lstChamp(10)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(10) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set Svar
        ''' </summary>
        Property TRL12() As Svar
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(11) = value
            End Set
        End Property
        ''' <summary>
        ''' PLANO shares index 11 (columns 120–129) with TRL12.
        ''' </summary>
        Property PLANO() As Svar
            Get
                Return m_lstChamp(11)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(11) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set Svar
        ''' </summary>
        Property TRL13() As Svar
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(12) = value
            End Set
        End Property
        ''' <summary>
        ''' PROV is index 12 of a 6TRL line (columns 130–131), not the PROV slot of ld_2TRG.
        ''' </summary>
        Property PROV() As Svar
            Get
                Return m_lstChamp(12)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(12) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set N0
        ''' </summary>
        Property TRL14() As N0
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(13) = value
            End Set
        End Property
        Property FXID4() As N0
            Get
                Return m_lstChamp(13)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(13) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set NM
        ''' </summary>
        Property TRL15() As NM
            Get
                Return m_lstChamp(14)
            End Get
            Set(ByVal value As NM)
                m_lstChamp(14) = value
            End Set
        End Property
        ''' <summary>
        ''' PNAME shares index 14, the 60-column NM slice, with TRL15.
        ''' </summary>
        Property PNAME() As NM
            Get
                Return m_lstChamp(14)
            End Get
            Set(ByVal value As NM)
                m_lstChamp(14) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set N0
        ''' </summary>
        Property TRL16() As N0
            Get
                Return m_lstChamp(15)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(15) = value
            End Set
        End Property
        ''' <summary>
        ''' USDAY shares index 15 (columns 196–198) with TRL16.
        ''' </summary>
        Property USDAY() As N0
            Get
                Return m_lstChamp(15)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(15) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set YN
        ''' </summary>
        Property TRL17() As YN
            Get
                Return m_lstChamp(16)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(16) = value
            End Set
        End Property
        Property PPIND() As YN
            Get
                Return m_lstChamp(16)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(16) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set YN
        ''' </summary>
        Property TRL18() As YN
            Get
                Return m_lstChamp(17)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(17) = value
            End Set
        End Property
        Property OCIND() As YN
            Get
                Return m_lstChamp(17)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(17) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set Svar
        ''' </summary>
        Property TRL19() As Svar
            Get
                Return m_lstChamp(18)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(18) = value
            End Set
        End Property
        Property WSTCD() As Svar
            Get
                Return m_lstChamp(18)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(18) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set Svar
        ''' </summary>
        Property TRL20() As Svar
            Get
                Return m_lstChamp(19)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(19) = value
            End Set
        End Property
        Property SKRTC() As Svar
            Get
                Return m_lstChamp(19)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(19) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set YN
        ''' </summary>
        Property TRL21() As YN
            Get
                Return m_lstChamp(20)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(20) = value
            End Set
        End Property
        ''' <summary>
        ''' PHOTO shares index 20, the last field, with TRL21.
        ''' </summary>
        Property PHOTO() As YN
            Get
                Return m_lstChamp(20)
            End Get
            Set(ByVal value As YN)
                m_lstChamp(20) = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Represents a 240-character 5UMB line with seven fields, UMB01 to UMB07, taken from columns
    ''' 31 to 91. Columns 92 to 240 are not read.
    ''' </summary>
    Public Class ld_5UMB
        Inherits LigneDownload

        ''' <summary>
        ''' This follows the same empty-line pattern as ld_6TRL, differing only in the type code and
        ''' in the fields SetData builds.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "5UMB"
            m_Len = 240

            If AutoFill Then
                Dim data As String = "          "
                Entete.SetData(data)
                data = data.PadRight(30, " ")
                SousEntete.SetData(data)

                ' After this padding, UMB01 starts as 25 '?' characters and UMB07 as a single '?'.
                data = data.PadRight(m_Len, "?")
                SetData(data)

                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        ''' <summary>
        ''' This parses an existing 5UMB line the same way ld_6TRL does.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "5UMB"
            m_Len = 240
            ' A mismatch shows the message and goes on. Only a shorter line is padded with '?',
            ' and extra characters in a longer one are ignored.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 5UMB (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?")
                End If
            End If
            ' All three parsers receive the same full string.
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

        ''' <summary>
        ''' The starts chain by width: 31 + 25 = 56, 56 + 6 = 62, 62 + 8 = 70, 70 + 8 = 78, 78 + 5 =
        ''' 83, 83 + 8 = 91. The Add order sets indices 0 to 6.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New Svar(Mid(data, 31, 25), 25)) '' UMB01	25
            m_lstChamp.Add(New Svar(Mid(data, 56, 6), 6)) '' UMB02 	6
            ' UMB03 and UMB04 are two adjacent eight-column DT8 slices, at 62–69 and 70–77.
            m_lstChamp.Add(New DT8(Mid(data, 62, 8))) '' UMB03 	8
            m_lstChamp.Add(New DT8(Mid(data, 70, 8))) '' UMB04 	8
            m_lstChamp.Add(New Svar(Mid(data, 78, 5), 5)) '' UMB05 	5
            m_lstChamp.Add(New N0(Mid(data, 83, 8), 8)) '' UMB06 	8
            ' UMB07 reads the single column 91 and becomes index 6, the highest index the 5UMB
            ' properties use.
            m_lstChamp.Add(New Svar(Mid(data, 91, 1), 1)) '' UMB07 	1
        End Sub
        ''' <summary>
        ''' Get/Set Svar
        ''' </summary>
        Property UMB01() As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        ''' <summary>
        ''' POLNO shares index 0 (columns 31–55) with UMB01.
        ''' </summary>
        Property POLNO() As Svar
            Get
                Return m_lstChamp(0)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(0) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set Svar
        ''' </summary>
        Property UMB02() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        ''' <summary>
        ''' COCD shares index 1 (columns 56–61) with UMB02.
        ''' </summary>
        Property COCD() As Svar
            Get
                Return m_lstChamp(1)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(1) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set DT8
        ''' </summary>
        Property UMB03() As DT8
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(2) = value
            End Set
        End Property
        ''' <summary>
        ''' UEFDT shares index 2 with UMB03, the DT8 slice starting at column 62.
        ''' </summary>
        Property UEFDT() As DT8
            Get
                Return m_lstChamp(2)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(2) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set DT8
        ''' </summary>
        Property UMB04() As DT8
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(3) = value
            End Set
        End Property
        ''' <summary>
        ''' UEXDT shares index 3 with UMB04, the DT8 slice starting at column 70.
        ''' </summary>
        Property UEXDT() As DT8
            Get
                Return m_lstChamp(3)
            End Get
            Set(ByVal value As DT8)
                m_lstChamp(3) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set Svar
        ''' </summary>
        Property UMB05() As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        ''' <summary>
        ''' UPLOB shares index 4 (columns 78–82) with UMB05.
        ''' </summary>
        Property UPLOB() As Svar
            Get
                Return m_lstChamp(4)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(4) = value
            End Set
        End Property
        ''' <summary>
        ''' Get/Set N0
        ''' </summary>
        Property UMB06() As N0
            Get
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(5) = value
            End Set
        End Property

        ''' <summary>
        ''' Get/Set N0
        ''' </summary>
        Property LIALM() As N0
            Get
                ' LIALM shares index 5 with UMB06, the eight-column N0 slice at 83–90. Assigning
                ' either one replaces the object both return.
                Return m_lstChamp(5)
            End Get
            Set(ByVal value As N0)
                m_lstChamp(5) = value
            End Set
        End Property

        ''' <summary>
        ''' Get/Set Svar
        ''' </summary>
        Property UMB07() As Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property
        ''' <summary>
        ''' STDOC shares index 6, the single column 91, with UMB07.
        ''' </summary>
        Property STDOC() As Svar
            Get
                Return m_lstChamp(6)
            End Get
            Set(ByVal value As Svar)
                m_lstChamp(6) = value
            End Set
        End Property

    End Class

    Partial Public Class ld_5UMD
        Inherits LigneDownload

        ''' <summary>
        ''' This builds an empty 5UMD line in the same way as the other two classes, with the type
        ''' code set to "5UMD".
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "5UMD"
            m_Len = 240

            If AutoFill Then
                Dim data As String = "          "
                Entete.SetData(data)
                data = data.PadRight(30, " ")
                SousEntete.SetData(data)

                ' The fields are built from '?' characters in columns 31 to 240, as in the other
                ' empty-line constructors.
                data = data.PadRight(m_Len, "?")
                SetData(data)

                ' The header designator and length are written after parsing, because the blank
                ' header string carried neither.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub

        ''' <summary>
        ''' This parses an existing 5UMD line the same way as the other two classes.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "5UMD"
            m_Len = 240
            ' As in the other classes, a mismatch shows a modal message and only a short line is
            ' padded, so Mid never starts past the end.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 5UMD (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?")
                End If
            End If
            ' The header, the sub-header and SetData each receive the whole line.
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub

    End Class
End Class
