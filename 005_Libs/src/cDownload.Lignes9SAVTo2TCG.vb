' Defines fixed-width record lines of types 9SAV, 7SAV, 5SLC, 5SNG, 5TBL and 2TCG as LigneDownload
' subclasses nested in cDownload. A constructor sets the type code and record length: 240
' characters, or 135 for 2TCG. When it is given a line, or asked to auto-fill, it passes the text
' to the header parts and to SetData. SetData slices columns with Mid and appends one typed field
' object per slice to m_lstChamp, in column order. Properties read and write those objects by list
' position, and most slots have two names, a numbered code and a mnemonic, that share one entry.
' The order of the Add calls in SetData and the property indices must therefore always change
' together.
Partial Public Class cDownload
    Implements IDisposable

#Region "9SAV"
    Partial Public Class ld_9SAV : Inherits LigneDownload

        ''' <summary>
        ''' The accessors in this class reach slots 26 to 42 of m_lstChamp, and each needs its own
        ''' index to exist. FREQ, the highest, needs 43 entries, and a read or write past the end of
        ''' the list fails instead of giving an empty field. NODAY is the only name for slot 26 in
        ''' this class.
        ''' </summary>
        Public Property NODAY() As N0
            Get
                Return Me.m_lstChamp(26)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(26) = Value
            End Set
        End Property

        ''' <summary>
        ''' SAV88 and IBCVM are two names for slot 27, so assigning through either replaces the
        ''' object both return. Each SAVnn property here maps to slot nn minus 61: 88 maps to 27,
        ''' and 103 maps to 42.
        ''' </summary>
        Public Property SAV88() As Svar ' IBCVM
            Get
                Return Me.m_lstChamp(27)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(27) = Value
            End Set
        End Property

        ''' <summary>
        ''' Reading returns whatever object is in slot 27, converted to Svar. A slot holding a field
        ''' of another type would make this conversion fail at run time.
        ''' </summary>
        Public Property IBCVM() As Svar
            Get
                Return Me.m_lstChamp(27)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(27) = Value
            End Set
        End Property

        ''' <summary>
        ''' SAV89 and NOFID share slot 28 and are typed YN, so the stored object must convert to YN
        ''' when read.
        ''' </summary>
        Public Property SAV89() As YN 'NOFID
            Get
                Return Me.m_lstChamp(28)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(28) = Value
            End Set
        End Property

        Public Property NOFID() As YN
            Get
                Return Me.m_lstChamp(28)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(28) = Value
            End Set
        End Property

        Public Property SAV90() As Svar 'ANTD
            Get
                Return Me.m_lstChamp(29)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(29) = Value
            End Set
        End Property

        ''' <summary>
        ''' ANTD, ANTD_1 and ANTD_2 are slots 29, 31 and 33. Each one alternates with an ATCCD slot
        ''' at 30, 32 and 34, so the suffix does not give the slot directly.
        ''' </summary>
        Public Property ANTD() As Svar
            Get
                Return Me.m_lstChamp(29)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(29) = Value
            End Set
        End Property

        Public Property SAV91() As Svar 'ATCCD
            Get
                Return Me.m_lstChamp(30)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(30) = Value
            End Set
        End Property

        Public Property ATCCD() As Svar
            Get
                Return Me.m_lstChamp(30)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(30) = Value
            End Set
        End Property

        Public Property SAV92() As Svar 'ANTD_1
            Get
                Return Me.m_lstChamp(31)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(31) = Value
            End Set
        End Property

        Public Property ANTD_1() As Svar
            Get
                Return Me.m_lstChamp(31)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(31) = Value
            End Set
        End Property

        Public Property SAV93() As Svar 'ATCCD_1
            Get
                Return Me.m_lstChamp(32)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(32) = Value
            End Set
        End Property

        Public Property ATCCD_1() As Svar
            Get
                Return Me.m_lstChamp(32)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(32) = Value
            End Set
        End Property

        Public Property SAV94() As Svar 'ANTD_2
            Get
                Return Me.m_lstChamp(33)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(33) = Value
            End Set
        End Property

        Public Property ANTD_2() As Svar
            Get
                Return Me.m_lstChamp(33)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(33) = Value
            End Set
        End Property

        Public Property SAV95() As Svar 'ATCCD_2
            Get
                Return Me.m_lstChamp(34)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(34) = Value
            End Set
        End Property

        Public Property ATCCD_2() As Svar
            Get
                Return Me.m_lstChamp(34)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(34) = Value
            End Set
        End Property

        Public Property SAV96() As Svar 'VEHCO
            Get
                Return Me.m_lstChamp(35)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(35) = Value
            End Set
        End Property

        ''' <summary>
        ''' VEHCO at slot 35 is a single Svar between the ATCCD group and the four AMMCD slots, 36
        ''' to 39.
        ''' </summary>
        Public Property VEHCO() As Svar
            Get
                Return Me.m_lstChamp(35)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(35) = Value
            End Set
        End Property

        Public Property SAV97() As Svar 'AMMCD
            Get
                Return Me.m_lstChamp(36)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(36) = Value
            End Set
        End Property

        Public Property AMMCD() As Svar
            Get
                Return Me.m_lstChamp(36)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(36) = Value
            End Set
        End Property

        Public Property SAV98() As Svar 'AMMCD_1
            Get
                Return Me.m_lstChamp(37)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(37) = Value
            End Set
        End Property

        Public Property AMMCD_1() As Svar
            Get
                Return Me.m_lstChamp(37)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(37) = Value
            End Set
        End Property

        Public Property SAV99() As Svar 'AMMCD_2
            Get
                Return Me.m_lstChamp(38)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(38) = Value
            End Set
        End Property

        Public Property AMMCD_2() As Svar
            Get
                Return Me.m_lstChamp(38)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(38) = Value
            End Set
        End Property

        ''' <summary>
        ''' SAV100 and AMMCD_3 share slot 39, which follows from 100 minus 61.
        ''' </summary>
        Public Property SAV100() As Svar 'AMMCD_3
            Get
                Return Me.m_lstChamp(39)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(39) = Value
            End Set
        End Property

        Public Property AMMCD_3() As Svar
            Get
                Return Me.m_lstChamp(39)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(39) = Value
            End Set
        End Property

        Public Property SAV101() As YN 'VUOID
            Get
                Return Me.m_lstChamp(40)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(40) = Value
            End Set
        End Property

        ''' <summary>
        ''' VUOID at slot 40 is the second YN field in this class, after NOFID at 28.
        ''' </summary>
        Public Property VUOID() As YN
            Get
                Return Me.m_lstChamp(40)
            End Get
            Set(ByVal Value As YN)
                m_lstChamp(40) = Value
            End Set
        End Property

        ''' <summary>
        ''' NOUSE is typed N0 like NODAY, so any object assigned through either name must be an N0.
        ''' </summary>
        Public Property SAV102() As N0 'NOUSE
            Get
                Return Me.m_lstChamp(41)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(41) = Value
            End Set
        End Property

        Public Property NOUSE() As N0
            Get
                Return Me.m_lstChamp(41)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(41) = Value
            End Set
        End Property

        ''' <summary>
        ''' FREQ and SAV103 use the last slot exposed here, index 42.
        ''' </summary>
        Public Property SAV103() As Svar 'FREQ
            Get
                Return Me.m_lstChamp(42)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(42) = Value
            End Set
        End Property

        Public Property FREQ() As Svar
            Get
                Return Me.m_lstChamp(42)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(42) = Value
            End Set
        End Property

    End Class 'ld_9SAV
#End Region
#Region "7SAV"
    ''' <summary>
    ''' Represents a 240-character 7SAV line that has one parsed field: a three-character number at
    ''' columns 31 to 33.
    ''' </summary>
    Public Class ld_7SAV : Inherits LigneDownload
        ''' <summary>
        ''' With AutoFill left False, no text is parsed and SetData is not called, so this class
        ''' adds no fields for its properties to read. With AutoFill True, a placeholder record is
        ''' built instead.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "7SAV"
            m_Len = 240
            If AutoFill = False Then
            Else
                ' Ten spaces are the header's part, and they are passed to the header before the
                ' string is made longer.
                Dim data As String = "          "
                Me.Entete.SetData(data)
                ' Padding with spaces to 30 gives the sub-header a blank 30-character line: the
                ' ten header columns plus twenty more.
                data = data.PadRight(30, " ")
                Me.SousEntete.SetData(data)
                ' The body is filled with question marks up to m_Len. After this step data is 240
                ' characters long, and CPDIS is built from three question marks at columns 31 to
                ' 33.
                data = data.PadRight(m_Len, "?")
                Me.SetData(data)
                ' The header's designator and length are set from ElementType and ElementLen after
                ' parsing, so a placeholder line still carries its type and size.
                Me.Entete.GroupDesignator = Me.ElementType
                Me.Entete.GroupLength = Me.ElementLen
            End If
        End Sub
        ''' <summary>
        ''' Builds the line from a received record. The same full string goes to the header, the
        ''' sub-header and SetData, and SetData reads only from column 31 on.
        ''' </summary>
        Public Sub New(ByVal data As String)
            m_TypeElement = "7SAV"
            m_Len = 240
            ' A wrong length does not stop construction. Each mismatched line opens a modal
            ' message box that blocks until it is dismissed, and then parsing goes on.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 7SAV (data<>len)")
                ' Only a short line is padded with question marks to 240. A longer line is kept as
                ' it is, and characters past the parsed columns are never read.
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?")
                End If
            End If
            Me.Entete.SetData(data)
            Me.SousEntete.SetData(data)
            Me.SetData(data)
        End Sub

        ''' <summary>
        ''' SetData appends fields and does not replace them. Calling it again on the same object
        ''' adds a second set after the first, while the properties still read from index 0 on.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            ' Mid is one-based, so Mid(data, 31, 3) takes columns 31, 32 and 33.
            m_lstChamp.Add(New N0(Mid(data, 31, 3), 3))                        '   02 s 3.2   CPDIS  N-3.2
        End Sub


        '  (2) 31 0 3.2 CPDIS  N-3.1
        Public Property SAV201() As N0
            Get
                ' SAV201 and CPDIS both reach slot 0, the N0 built from columns 31 to 33.
                Return Me.m_lstChamp(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property
        '  (2) 31 0 3.2 CPDIS  N-3.1
        Public Property CPDIS() As N0
            Get
                Return Me.m_lstChamp(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property

    End Class 'ld_7SAV
#End Region
#Region "5SLC"
    ''' <summary>
    ''' Represents a 240-character 5SLC line with three fields across columns 31 to 114. Columns 115
    ''' to 240 are not parsed.
    ''' </summary>
    Public Class ld_5SLC : Inherits LigneDownload
        ''' <summary>
        ''' The auto-fill path follows ld_7SAV: a blank header, a blank 30-column sub-header, then
        ''' question marks up to 240.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "5SLC"
            m_Len = 240
            If AutoFill = False Then
            Else
                Dim data As String = "          "
                Me.Entete.SetData(data)
                data = data.PadRight(30, " ")
                Me.SousEntete.SetData(data)
                data = data.PadRight(m_Len, "?")
                Me.SetData(data)
                Me.Entete.GroupDesignator = Me.ElementType
                Me.Entete.GroupLength = Me.ElementLen
            End If
        End Sub
        Public Sub New(ByVal data As String)
            m_TypeElement = "5SLC"
            m_Len = 240
            ' A mismatched length shows a message box and goes on. Short input is padded with
            ' question marks, and longer input is parsed unchanged.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 5SLC (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?")
                End If
            End If
            Me.Entete.SetData(data)
            Me.SousEntete.SetData(data)
            Me.SetData(data)
        End Sub

        ''' <summary>
        ''' Each start is the previous start plus its width: 31 + 2 = 33, and 33 + 80 = 113.
        ''' Widening one field means shifting every start after it.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New N0(Mid(data, 31, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 33, 80), 80))
            ' The third field ends at column 114, so the rest of the 240 columns is left unread.
            m_lstChamp.Add(New N0(Mid(data, 113, 2), 2))
        End Sub


        '   02 v 2.0   SLC01  N-2.1
        Public Property SLC01() As N0
            Get
                Return Me.m_lstChamp(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property


        '   02 v 2.0   SLC01  N-2.1
        Public Property FXID2() As N0
            Get
                ' FXID2 is a second name for the slot that SLC01 uses, so writing either one
                ' changes both.
                Return Me.m_lstChamp(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property


        '   03 v 80.0  SLC02  AZ-80.5
        Public Property SLC02() As Svar
            Get
                Return Me.m_lstChamp(1)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property

        ''' <summary>
        ''' SLCDS is the mnemonic for the 80-character text in slot 1, taken from columns 33 to 112.
        ''' </summary>
        Public Property SLCDS() As Svar
            Get
                Return Me.m_lstChamp(1)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property

        '   04 v 2.0   SLC03  N-2.2
        Public Property SLC03() As N0
            Get
                Return Me.m_lstChamp(2)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(2) = Value
            End Set
        End Property

        ''' <summary>
        ''' SLCNO and SLC03 share slot 2, the two-digit N0 at columns 113 and 114.
        ''' </summary>
        Public Property SLCNO() As N0
            Get
                Return Me.m_lstChamp(2)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(2) = Value
            End Set
        End Property


    End Class 'ld_5SLC
#End Region
#Region "5SNG"
    ''' <summary>
    ''' Represents a 5SNG line whose nine fields run without gaps from column 31 to column 121 of a
    ''' 240-character record.
    ''' </summary>
    Public Class ld_5SNG : Inherits LigneDownload
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "5SNG"
            m_Len = 240
            If AutoFill = False Then
            Else
                Dim data As String = "          "
                Me.Entete.SetData(data)
                data = data.PadRight(30, " ")
                Me.SousEntete.SetData(data)
                data = data.PadRight(m_Len, "?")
                Me.SetData(data)
                Me.Entete.GroupDesignator = Me.ElementType
                Me.Entete.GroupLength = Me.ElementLen
            End If
        End Sub
        Public Sub New(ByVal data As String)
            m_TypeElement = "5SNG"
            m_Len = 240
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 5SNG (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?")
                End If
            End If
            Me.Entete.SetData(data)
            Me.SousEntete.SetData(data)
            Me.SetData(data)
        End Sub

        ''' <summary>
        ''' The starts chain: 31+2 = 33, 33+3 = 36, 36+60 = 96, 96+2 = 98, 98+1 = 99, 99+8 = 107,
        ''' 107+11 = 118, 118+3 = 121.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New N0(Mid(data, 31, 2), 2))
            ' This Svar takes three characters, columns 33 to 35, and the NM that follows starts
            ' at 36 to match.
            m_lstChamp.Add(New Svar(Mid(data, 33, 3), 3))
            ' NM and DT8 get only the slice, with no width argument, so their widths of 60 and 8
            ' are fixed only by the Mid lengths given here.
            m_lstChamp.Add(New NM(Mid(data, 36, 60)))
            m_lstChamp.Add(New Svar(Mid(data, 96, 2), 2))
            ' The one-digit N0 at column 98 is the only single-digit number in this record.
            m_lstChamp.Add(New N0(Mid(data, 98, 1), 1))
            m_lstChamp.Add(New DT8(Mid(data, 99, 8)))
            m_lstChamp.Add(New Svar(Mid(data, 107, 11), 11))
            m_lstChamp.Add(New Svar(Mid(data, 118, 3), 3))
            ' The last field is the single character at column 121. Nothing beyond it is read.
            m_lstChamp.Add(New Svar(Mid(data, 121, 1), 1))
        End Sub


        '   02 v 2.0   SNG01  N-2.1
        Public Property SNG01() As N0
            Get
                Return Me.m_lstChamp(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property

        ''' <summary>
        ''' FXID2 shares slot 0 with SNG01, as in ld_5SLC, so the two-digit value at columns 31 and
        ''' 32 is reachable under both names.
        ''' </summary>
        Public Property FXID2() As N0
            Get
                Return Me.m_lstChamp(0)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(0) = Value
            End Set
        End Property

        '   03 v 2.9   SNG02  AZ-2.5
        Public Property SNG02() As Svar
            Get
                Return Me.m_lstChamp(1)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property

        Public Property NAMTP() As Svar
            Get
                Return Me.m_lstChamp(1)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property

        '   04 v 60.0  SNG03  I-60.1
        Public Property SNG03() As NM
            Get
                ' SNG03 and INAME return the NM object in slot 2, not a Svar, so callers must hold
                ' it as NM.
                Return Me.m_lstChamp(2)
            End Get
            Set(ByVal Value As NM)
                m_lstChamp(2) = Value
            End Set
        End Property
        '   04 v 60.0  SNG03  I-60.1
        Public Property INAME() As NM
            Get
                Return Me.m_lstChamp(2)
            End Get
            Set(ByVal Value As NM)
                m_lstChamp(2) = Value
            End Set
        End Property

        '   05 v 2.1   SNG04  AZ-2.6
        Public Property SNG04() As Svar
            Get
                Return Me.m_lstChamp(3)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property


        '   05 v 2.1   SNG04  AZ-2.6
        Public Property LECD() As Svar
            Get
                Return Me.m_lstChamp(3)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property

        '   06 v 1.0   SNG05  N-1.3
        Public Property SNG05() As N0
            Get
                Return Me.m_lstChamp(4)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(4) = Value
            End Set
        End Property

        Public Property DNGSN() As N0
            Get
                Return Me.m_lstChamp(4)
            End Get
            Set(ByVal Value As N0)
                m_lstChamp(4) = Value
            End Set
        End Property

        '   07 v 8.0   SNG06  DT-8.4
        Public Property SNG06() As DT8
            Get
                Return Me.m_lstChamp(5)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(5) = Value
            End Set
        End Property

        ''' <summary>
        ''' DOB and SNG06 expose the DT8 built from the eight characters at columns 99 to 106.
        ''' </summary>
        Public Property DOB() As DT8
            Get
                Return Me.m_lstChamp(5)
            End Get
            Set(ByVal Value As DT8)
                m_lstChamp(5) = Value
            End Set
        End Property

        '   08 v 11.0  SNG07  AZ-11.7
        Public Property SNG07() As Svar
            Get
                Return Me.m_lstChamp(6)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(6) = Value
            End Set
        End Property

        Public Property EMPL() As Svar
            Get
                Return Me.m_lstChamp(6)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(6) = Value
            End Set
        End Property

        '   09 v 3.0   SNG08  AZ-3.8
        Public Property SNG08() As Svar
            Get
                Return Me.m_lstChamp(7)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(7) = Value
            End Set
        End Property

        Public Property EMPCD() As Svar
            Get
                Return Me.m_lstChamp(7)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(7) = Value
            End Set
        End Property

        '   10 v 3.0   SNG09  AZ-3.9
        Public Property SNG09() As Svar
            Get
                Return Me.m_lstChamp(8)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(8) = Value
            End Set
        End Property

        Public Property DRACD() As Svar
            Get
                Return Me.m_lstChamp(8)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(8) = Value
            End Set
        End Property

    End Class 'ld_5SNG
#End Region
#Region "5TBL"
    ''' <summary>
    ''' Represents a 5TBL line of six text fields across columns 31 to 172 of a 240-character
    ''' record.
    ''' </summary>
    Public Class ld_5TBL : Inherits LigneDownload
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "5TBL"
            m_Len = 240
            If AutoFill = False Then
            Else
                Dim data As String = "          "
                Me.Entete.SetData(data)
                data = data.PadRight(30, " ")
                Me.SousEntete.SetData(data)
                data = data.PadRight(m_Len, "?")
                Me.SetData(data)
                Me.Entete.GroupDesignator = Me.ElementType
                Me.Entete.GroupLength = Me.ElementLen
            End If
        End Sub
        Public Sub New(ByVal data As String)
            m_TypeElement = "5TBL"
            m_Len = 240
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 5TBL (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?")
                End If
            End If
            Me.Entete.SetData(data)
            Me.SousEntete.SetData(data)
            Me.SetData(data)
        End Sub

        ''' <summary>
        ''' Every field here is a Svar. The starts chain as 31+6 = 37, 37+5 = 42, 42+1 = 43, 43+10 =
        ''' 53 and 53+60 = 113.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New Svar(Mid(data, 31, 6), 6))
            m_lstChamp.Add(New Svar(Mid(data, 37, 5), 5))
            m_lstChamp.Add(New Svar(Mid(data, 42, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 43, 10), 10))
            m_lstChamp.Add(New Svar(Mid(data, 53, 60), 60))
            ' The second 60-character text ends at column 172, and columns 173 to 240 are not
            ' parsed.
            m_lstChamp.Add(New Svar(Mid(data, 113, 60), 60))
        End Sub


        '   02 v 6.0   TBL01  AZ-6.3
        Public Property TBL01() As Svar
            Get
                Return Me.m_lstChamp(0)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(0) = Value
            End Set
        End Property

        Public Property DATNO() As Svar
            Get
                Return Me.m_lstChamp(0)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(0) = Value
            End Set
        End Property

        '   03 v 5.0   TBL02  AZ-5.8
        Public Property TBL02() As Svar
            Get
                Return Me.m_lstChamp(1)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property

        Public Property TABNM() As Svar
            Get
                Return Me.m_lstChamp(1)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(1) = Value
            End Set
        End Property

        '   04 v 1.0   TBL03  AZ-1.14
        Public Property TBL03() As Svar
            Get
                Return Me.m_lstChamp(2)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(2) = Value
            End Set
        End Property

        ''' <summary>
        ''' PRSNC is the one-character field at column 42, slot 2.
        ''' </summary>
        Public Property PRSNC() As Svar
            Get
                Return Me.m_lstChamp(2)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(2) = Value
            End Set
        End Property

        '   05 v 10.0  TBL04  AZ-10.15
        Public Property TBL04() As Svar
            Get
                Return Me.m_lstChamp(3)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property

        Public Property CODE() As Svar
            Get
                Return Me.m_lstChamp(3)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(3) = Value
            End Set
        End Property

        '   06 v 60.0  TBL05  AZ-60.25
        Public Property TBL05() As Svar
            Get
                Return Me.m_lstChamp(4)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(4) = Value
            End Set
        End Property

        ''' <summary>
        ''' FRDES and ENDES are the two 60-character texts, slots 4 and 5, read from columns 53 and
        ''' 113.
        ''' </summary>
        Public Property FRDES() As Svar
            Get
                Return Me.m_lstChamp(4)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(4) = Value
            End Set
        End Property

        '   07 v 60.0  TBL06  AZ-60.26
        Public Property TBL06() As Svar
            Get
                Return Me.m_lstChamp(5)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(5) = Value
            End Set
        End Property

        Public Property ENDES() As Svar
            Get
                Return Me.m_lstChamp(5)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(5) = Value
            End Set
        End Property

    End Class 'ld_5TBL
#End Region
#Region "2TCG"
    Partial Public Class ld_2TCG : Inherits LigneDownload
        ''' <summary>
        ''' A 2TCG line is 135 characters and has no sub-header. The auto-filled record is ten
        ''' header spaces followed directly by question marks, so its fields begin at column 11
        ''' rather than 31.
        ''' </summary>
        Public Sub New(Optional ByVal AutoFill As Boolean = False)
            m_TypeElement = "2TCG"
            m_Len = 135
            If AutoFill = False Then
            Else
                Dim data As String = "          "
                Me.Entete.SetData(data)
                ' Padding goes straight to 135 here, with no 30-column sub-header step as in the
                ' 240-character types.
                data = data.PadRight(m_Len, "?")
                Me.SetData(data)
                Me.Entete.GroupDesignator = Me.ElementType
                Me.Entete.GroupLength = Me.ElementLen
            End If
        End Sub

        Public Sub New(ByVal data As String)
            m_TypeElement = "2TCG"
            m_Len = 135
            ' A mismatched length shows a message box and goes on. Short input is padded with
            ' question marks to 135, and longer input is kept.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 2TCG (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?")
                End If
            End If
            ' Only the header and SetData get the line. This class never passes data to
            ' SousEntete.
            Me.Entete.SetData(data)
            Me.SetData(data)
        End Sub
        ''' <summary>
        ''' Returns only the header's CSIO value, which fits a line whose text never reaches a
        ''' sub-header in this class.
        ''' </summary>
        Public Overrides Function GetEnteteSousEntete() As String
            Return Me.Entete.CSIOValue()
        End Function

        ''' <summary>
        ''' Builds twenty pairs, each a three-character Svar followed by a two-character DT2. For
        ''' pair k (from 0), the Svar is at column 11 + 5k with list index 2k, and the DT2 is at
        ''' column 14 + 5k with index 2k + 1. For k = 19 that gives columns 106 and 109, so parsing
        ''' ends at column 110.
        ''' </summary>
        Public Sub SetData(ByVal data As String)
            m_lstChamp.Add(New Svar(Mid(data, 11, 3), 3))
            m_lstChamp.Add(New DT2(Mid(data, 14, 2)))
            m_lstChamp.Add(New Svar(Mid(data, 16, 3), 3))
            m_lstChamp.Add(New DT2(Mid(data, 19, 2)))
            m_lstChamp.Add(New Svar(Mid(data, 21, 3), 3))
            m_lstChamp.Add(New DT2(Mid(data, 24, 2)))
            m_lstChamp.Add(New Svar(Mid(data, 26, 3), 3))
            m_lstChamp.Add(New DT2(Mid(data, 29, 2)))
            m_lstChamp.Add(New Svar(Mid(data, 31, 3), 3))
            m_lstChamp.Add(New DT2(Mid(data, 34, 2)))
            m_lstChamp.Add(New Svar(Mid(data, 36, 3), 3))
            m_lstChamp.Add(New DT2(Mid(data, 39, 2)))
            m_lstChamp.Add(New Svar(Mid(data, 41, 3), 3))
            m_lstChamp.Add(New DT2(Mid(data, 44, 2)))
            m_lstChamp.Add(New Svar(Mid(data, 46, 3), 3))
            m_lstChamp.Add(New DT2(Mid(data, 49, 2)))
            m_lstChamp.Add(New Svar(Mid(data, 51, 3), 3))
            m_lstChamp.Add(New DT2(Mid(data, 54, 2)))
            m_lstChamp.Add(New Svar(Mid(data, 56, 3), 3))
            m_lstChamp.Add(New DT2(Mid(data, 59, 2)))
            m_lstChamp.Add(New Svar(Mid(data, 61, 3), 3))
            m_lstChamp.Add(New DT2(Mid(data, 64, 2)))
            m_lstChamp.Add(New Svar(Mid(data, 66, 3), 3))
            m_lstChamp.Add(New DT2(Mid(data, 69, 2)))
            m_lstChamp.Add(New Svar(Mid(data, 71, 3), 3))
            m_lstChamp.Add(New DT2(Mid(data, 74, 2)))
            m_lstChamp.Add(New Svar(Mid(data, 76, 3), 3))
            m_lstChamp.Add(New DT2(Mid(data, 79, 2)))
            m_lstChamp.Add(New Svar(Mid(data, 81, 3), 3))
            m_lstChamp.Add(New DT2(Mid(data, 84, 2)))
            m_lstChamp.Add(New Svar(Mid(data, 86, 3), 3))
            m_lstChamp.Add(New DT2(Mid(data, 89, 2)))
            m_lstChamp.Add(New Svar(Mid(data, 91, 3), 3))
            m_lstChamp.Add(New DT2(Mid(data, 94, 2)))
            m_lstChamp.Add(New Svar(Mid(data, 96, 3), 3))
            m_lstChamp.Add(New DT2(Mid(data, 99, 2)))
            m_lstChamp.Add(New Svar(Mid(data, 101, 3), 3))
            m_lstChamp.Add(New DT2(Mid(data, 104, 2)))
            m_lstChamp.Add(New Svar(Mid(data, 106, 3), 3))
            ' This is the last pair's DT2: columns 109 and 110, list index 39. Columns 111 to 135
            ' are never read.
            m_lstChamp.Add(New DT2(Mid(data, 109, 2)))
        End Sub


        ''' <summary>
        ''' TCG01 and STVNO share slot 0, the three characters at columns 11 to 13.
        ''' </summary>
        Public Property TCG01() As Svar
            Get
                Return Me.m_lstChamp(0)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(0) = Value
            End Set
        End Property

        Public Property STVNO() As Svar
            Get
                Return Me.m_lstChamp(0)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(0) = Value
            End Set
        End Property

        ''' <summary>
        ''' TCG02 and VERNO expose the DT2 at columns 14 and 15, index 1, so the object stored there
        ''' must convert to DT2.
        ''' </summary>
        Public Property TCG02() As DT2
            Get
                Return Me.m_lstChamp(1)
            End Get
            Set(ByVal Value As DT2)
                m_lstChamp(1) = Value
            End Set
        End Property

        Public Property VERNO() As DT2
            Get
                Return Me.m_lstChamp(1)
            End Get
            Set(ByVal Value As DT2)
                m_lstChamp(1) = Value
            End Set
        End Property

        ''' <summary>
        ''' TCG03 is index 2, the Svar of the second pair at columns 16 to 18, and it has no second
        ''' name here.
        ''' </summary>
        Public Property TCG03() As Svar
            Get
                Return Me.m_lstChamp(2)
            End Get
            Set(ByVal Value As Svar)
                m_lstChamp(2) = Value
            End Set
        End Property


    End Class 'ld_2TCG
#End Region

End Class 'cDownload
