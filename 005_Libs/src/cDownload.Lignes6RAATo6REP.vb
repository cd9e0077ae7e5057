Partial Public Class cDownload
    Implements IDisposable
#Region "GROUPE 6 : en reception"

#Region "6RAA : Risque Automobile Autre v√©hicule / Caract√©ristiques du protag√©niste"
    Partial Public Class ld_6RAA : Inherits LigneDownload
        Sub SetData(data As String)
            ' Fields are appended in the order the properties index them: the nth Add here becomes
            ' m_lstChamp(n-1), read by both the numbered name and its short alias. Inserting or
            ' reordering a field therefore shifts every later property. Each call appends, so
            ' these indexes assume these are the first entries in the list. Mid is 1-based, and
            ' positions 1 to 10 are left to the header. Fields start at 11, and each start is the
            ' previous start plus the previous width: 11+3=14, then 14+2=16.
            m_lstChamp.Add(New Svar(Mid(data, 11, 3), 3))
            m_lstChamp.Add(New Svar(Mid(data, 14, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 16, 5), 5))
            m_lstChamp.Add(New Svar(Mid(data, 21, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 23, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 24, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 26, 2), 2))
            ' Mid does not throw on a line that ends early. A start past the end gives an empty
            ' string, and a slice crossing the end is cut short. Only padded input gives every
            ' field its full width, here 28 to 35.
            m_lstChamp.Add(New N0(Mid(data, 28, 8), 8))
            m_lstChamp.Add(New N0(Mid(data, 36, 5), 5))
            ' Fields 10 to 16 (positions 41 to 65) repeat the types and widths of fields 3 to 9
            ' (positions 16 to 40). Their short names take the suffix _1 because a class cannot
            ' declare two properties with the same name.
            m_lstChamp.Add(New Svar(Mid(data, 41, 5), 5))
            m_lstChamp.Add(New Svar(Mid(data, 46, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 48, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 49, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 51, 2), 2))
            m_lstChamp.Add(New N0(Mid(data, 53, 8), 8))
            m_lstChamp.Add(New N0(Mid(data, 61, 5), 5))
            ' n5 is the same type as the N5 the properties declare, since Visual Basic names are
            ' case-insensitive.
            m_lstChamp.Add(New n5(Mid(data, 66, 6), 6))
            ' The last field covers positions 72 to 79; nothing from 80 on is read into a field.
            m_lstChamp.Add(New N0(Mid(data, 72, 8), 8))
        End Sub
        ''' <summary>
        ''' Territorialit√© : (1)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.3</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAA01 As Svar
            Set(value As Svar)
                m_lstChamp(0) = value
            End Set
            Get
                ' The declared property type must match the type SetData added at this index,
                ' because the element is converted to it on return. A mismatch fails at run time.
                Return m_lstChamp(0)
            End Get
        End Property
        ''' <summary>
        ''' Territorialit√© : (1)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.3</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property TERRI As Svar
            Set(value As Svar)
                m_lstChamp(0) = value
            End Set
            Get
                ' TERRI and RAA01 read the same element, index 0. The numbered name follows the
                ' field's position, and the short name is an alias for it.
                Return m_lstChamp(0)
            End Get
        End Property
        ''' <summary>
        ''' Protection juridique : (2)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAA02 As Svar
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
            Get
                ' Index 1 is the second Add in SetData, positions 14 and 15.
                Return m_lstChamp(1)
            End Get
        End Property
        ''' <summary>
        ''' Protection juridique : (2)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAPLI As Svar
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
            Get
                Return m_lstChamp(1)
            End Get
        End Property
        ''' <summary>
        ''' Type de couverture : (3)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.5</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAA03 As Svar
            Set(value As Svar)
                m_lstChamp(2) = value
            End Set
            Get
                Return m_lstChamp(2)
            End Get
        End Property
        ''' <summary>
        ''' Type de couverture : (3)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.5</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property AUCOV As Svar
            Set(value As Svar)
                m_lstChamp(2) = value
            End Set
            Get
                Return m_lstChamp(2)
            End Get
        End Property
        ''' <summary>
        ''' Classe de risque : (4)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAA04 As Svar
            Set(value As Svar)
                m_lstChamp(3) = value
            End Set
            Get
                Return m_lstChamp(3)
            End Get
        End Property
        ''' <summary>
        ''' Classe de risque : (4)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property CLASSR As Svar
            Set(value As Svar)
                m_lstChamp(3) = value
            End Set
            Get
                Return m_lstChamp(3)
            End Get
        End Property
        ''' <summary>
        ''' Sous classe de risque : (5)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.1</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAA05 As Svar
            Set(value As Svar)
                m_lstChamp(4) = value
            End Set
            Get
                Return m_lstChamp(4)
            End Get
        End Property
        ''' <summary>
        ''' Sous classe de risque : (5)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.1</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property SUBCL As Svar
            Set(value As Svar)
                m_lstChamp(4) = value
            End Set
            Get
                Return m_lstChamp(4)
            End Get
        End Property
        ''' <summary>
        ''' Code du r√©gime de retraite complementaire : (6)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAA06 As Svar
            Set(value As Svar)
                m_lstChamp(5) = value
            End Set
            Get
                Return m_lstChamp(5)
            End Get
        End Property
        ''' <summary>
        ''' Code du r√©gime de retraite complementaire : (6)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RECOR As Svar
            Set(value As Svar)
                m_lstChamp(5) = value
            End Set
            Get
                Return m_lstChamp(5)
            End Get
        End Property
        ''' <summary>
        ''' Code cat√©gorie de tarification : (7)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAA07 As Svar
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
            Get
                Return m_lstChamp(6)
            End Get
        End Property
        ''' <summary>
        ''' Code cat√©gorie de tarification : (7)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RATEG As Svar
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
            Get
                Return m_lstChamp(6)
            End Get
        End Property
        ''' <summary>
        ''' Limite de garantie : (8)
        ''' </summary>
        ''' <value>Le champ est <c>N0.8</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.N0"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAA08 As N0
            Set(value As N0)
                m_lstChamp(7) = value
            End Set
            Get
                Return m_lstChamp(7)
            End Get
        End Property
        ''' <summary>
        ''' Limite de garantie : (8)
        ''' </summary>
        ''' <value>Le champ est <c>N0.8</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.N0"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property LIMIT As N0
            Set(value As N0)
                m_lstChamp(7) = value
            End Set
            Get
                Return m_lstChamp(7)
            End Get
        End Property
        ''' <summary>
        ''' Franchise de garantie : (9)
        ''' </summary>
        ''' <value>Le champ est <c>N0.5</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.N0"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAA09 As N0
            Set(value As N0)
                m_lstChamp(8) = value
            End Set
            Get
                Return m_lstChamp(8)
            End Get
        End Property
        ''' <summary>
        ''' Franchise de garantie : (9)
        ''' </summary>
        ''' <value>Le champ est <c>N0.5</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.N0"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property DEDUC As N0
            Set(value As N0)
                m_lstChamp(8) = value
            End Set
            Get
                Return m_lstChamp(8)
            End Get
        End Property
        ''' <summary>
        ''' Type de couverture : (10)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.5</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAA10 As Svar
            Set(value As Svar)
                m_lstChamp(9) = value
            End Set
            Get
                Return m_lstChamp(9)
            End Get
        End Property
        ''' <summary>
        ''' Type de couverture : (10)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.5</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property AUCOV_1 As Svar
            Set(value As Svar)
                m_lstChamp(9) = value
            End Set
            Get
                Return m_lstChamp(9)
            End Get
        End Property
        ''' <summary>
        ''' Classe de risque : (11)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAA11 As Svar
            Set(value As Svar)
                m_lstChamp(10) = value
            End Set
            Get
                Return m_lstChamp(10)
            End Get
        End Property
        ''' <summary>
        ''' Classe de risque : (11)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property CLASSR_1 As Svar
            Set(value As Svar)
                m_lstChamp(10) = value
            End Set
            Get
                Return m_lstChamp(10)
            End Get
        End Property
        ''' <summary>
        ''' Sous classe de risque : (12)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.1</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAA12 As Svar
            Set(value As Svar)
                m_lstChamp(11) = value
            End Set
            Get
                Return m_lstChamp(11)
            End Get
        End Property
        ''' <summary>
        ''' Sous classe de risque : (12)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.1</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property SUBCL_1 As Svar
            Set(value As Svar)
                m_lstChamp(11) = value
            End Set
            Get
                Return m_lstChamp(11)
            End Get
        End Property
        ''' <summary>
        ''' Code du r√©gime de retraite complementaire : (13)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAA13 As Svar
            Set(value As Svar)
                m_lstChamp(12) = value
            End Set
            Get
                Return m_lstChamp(12)
            End Get
        End Property
        ''' <summary>
        ''' Code du r√©gime de retraite complementaire : (13)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RECOR_1 As Svar
            Set(value As Svar)
                m_lstChamp(12) = value
            End Set
            Get
                Return m_lstChamp(12)
            End Get
        End Property
        ''' <summary>
        ''' Code cat√©gorie de tarification : (14)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAA14 As Svar
            Set(value As Svar)
                m_lstChamp(13) = value
            End Set
            Get
                Return m_lstChamp(13)
            End Get
        End Property
        ''' <summary>
        ''' Code cat√©gorie de tarification : (14)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RATEG_1 As Svar
            Set(value As Svar)
                m_lstChamp(13) = value
            End Set
            Get
                Return m_lstChamp(13)
            End Get
        End Property
        ''' <summary>
        ''' Limite de garantie : (15)
        ''' </summary>
        ''' <value>Le champ est <c>N0.8</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.N0"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAA15 As N0
            Set(value As N0)
                m_lstChamp(14) = value
            End Set
            Get
                Return m_lstChamp(14)
            End Get
        End Property
        ''' <summary>
        ''' Limite de garantie : (15)
        ''' </summary>
        ''' <value>Le champ est <c>N0.8</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.N0"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property LIMIT_1 As N0
            Set(value As N0)
                m_lstChamp(14) = value
            End Set
            Get
                Return m_lstChamp(14)
            End Get
        End Property
        ''' <summary>
        ''' Franchise de garantie : (16)
        ''' </summary>
        ''' <value>Le champ est <c>N0.5</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.N0"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAA16 As N0
            Set(value As N0)
                m_lstChamp(15) = value
            End Set
            Get
                Return m_lstChamp(15)
            End Get
        End Property
        ''' <summary>
        ''' Franchise de garantie : (16)
        ''' </summary>
        ''' <value>Le champ est <c>N0.5</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.N0"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property DEDUC_1 As N0
            Set(value As N0)
                m_lstChamp(15) = value
            End Set
            Get
                Return m_lstChamp(15)
            End Get
        End Property
        ''' <summary>
        ''' Pourcentage de participation occasionelle : (17)
        ''' </summary>
        ''' <value>Le champ est <c>N5.6</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.N5"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAA17 As N5
            Set(value As N5)
                m_lstChamp(16) = value
            End Set
            Get
                Return m_lstChamp(16)
            End Get
        End Property
        ''' <summary>
        ''' Pourcentage de participation occasionelle : (17)
        ''' </summary>
        ''' <value>Le champ est <c>N5.6</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.N5"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property MODFA As N5
            Set(value As N5)
                m_lstChamp(16) = value
            End Set
            Get
                Return m_lstChamp(16)
            End Get
        End Property
        ''' <summary>
        ''' Base de calcul de la participation occasionelle : (18)
        ''' </summary>
        ''' <value>Le champ est <c>N0.8</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.N0"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAA18 As N0
            Set(value As N0)
                m_lstChamp(17) = value
            End Set
            Get
                Return m_lstChamp(17)
            End Get
        End Property
        ''' <summary>
        ''' Base de calcul de la participation occasionelle : (18)
        ''' </summary>
        ''' <value>Le champ est <c>N0.8</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.N0"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property BSRAT As N0
            Set(value As N0)
                m_lstChamp(17) = value
            End Set
            Get
                Return m_lstChamp(17)
            End Get
        End Property
    End Class
#End Region
#Region "6RAG : Risque Automobile Garage / Caract√©ristiques du protag√©niste"
    Public Class ld_6RAG : Inherits LigneDownload
        ''' <summary>
        ''' With AutoFill the record is built from placeholders instead of a received line: blank
        ''' header, '?' in every field.
        ''' </summary>
        Sub New(Optional AutoFill As Boolean = False)
            ' The type and length are assigned first because the AutoFill branch and the length
            ' check below both use m_Len.
            m_TypeElement = "6RAG"

            m_Len = 240

            If AutoFill Then
                Dim data As String
                ' Exactly 10 spaces: the header spans positions 1 to 10, the same span SetData
                ' skips.
                data = "          "
                Entete.SetData(data)
                ' The '?' fill covers positions 11 to 240, so every Mid in SetData returns a
                ' full-width placeholder instead of an empty or short slice.
                data = data.PadRight(m_Len, "?"c)
                SetData(data)

                ' These are set after Entete.SetData, so the blank values read from the spaces are
                ' overwritten with this record's type and length.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen

            End If
        End Sub
        ''' <summary>
        ''' Parses one received line; the header and the fields both read the same padded string.
        ''' </summary>
        Sub New(data As String)
            m_TypeElement = "6RAG"

            m_Len = 240
            ' A wrong length only raises a warning; the line is still parsed. A short line is
            ' padded with '?' up to 240, so a 200-character line gains 40 '?' and every Mid below
            ' gets a full slice. A longer line is kept whole, and characters past those SetData
            ' reads are ignored.
            If Len(data) <> m_Len Then
                ' MsgBox is modal, so parsing of this line waits until the user closes the box.
                MsgBox("Erreur dans new 6RAG (data<>len)")
                If Len(data) < m_Len Then
                    ' Only short lines are padded; a long line is passed on unchanged.
                    data = data.PadRight(m_Len, "?"c)
                End If
            End If
            ' The header is read from the padded string, so a line shorter than 10 characters
            ' still gives it a full slice.
            Entete.SetData(data)
            SetData(data)
        End Sub
        Public Overrides Function GetEnteteSousEntete() As String
            ' Only Entete is filled by this class's constructors, so only its value is returned.
            Return Entete.CSIOValue()
        End Function
        Sub SetData(data As String)
            ' The layout covers positions 11 to 35 of the 240; 4+1+2+4+6+2+2+2+2 = 25 characters.
            m_lstChamp.Add(New Svar(Mid(data, 11, 4), 4))
            m_lstChamp.Add(New Svar(Mid(data, 15, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 16, 2), 2))
            ' No width is passed here; the 4-character slice, positions 18 to 21, is all it
            ' receives, and the next field starts at 22.
            m_lstChamp.Add(New DTCY(Mid(data, 18, 4)))
            m_lstChamp.Add(New n5(Mid(data, 22, 6), 6))
            m_lstChamp.Add(New Svar(Mid(data, 28, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 30, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 32, 2), 2))
            ' The last field is positions 34 and 35. Positions 36 to 240 are not read into any
            ' field.
            m_lstChamp.Add(New Svar(Mid(data, 34, 2), 2))

        End Sub
        ''' <summary>
        ''' Marque : (1)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.4</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAG01 As Svar
            Set(value As Svar)
                m_lstChamp(0) = value
            End Set
            Get
                Return m_lstChamp(0)
            End Get
        End Property
        ''' <summary>
        ''' Marque : (1)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.4</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property VICC As Svar
            Set(value As Svar)
                m_lstChamp(0) = value
            End Set
            Get
                Return m_lstChamp(0)
            End Get
        End Property
        ''' <summary>
        ''' Type : (2)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.1</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAG02 As Svar
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
            Get
                Return m_lstChamp(1)
            End Get
        End Property
        ''' <summary>
        ''' Type : (2)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.1</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property SUBCO As Svar
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
            Get
                Return m_lstChamp(1)
            End Get
        End Property
        ''' <summary>
        ''' R√©gime fiscal : (3)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAG03 As Svar
            Set(value As Svar)
                m_lstChamp(2) = value
            End Set
            Get
                Return m_lstChamp(2)
            End Get
        End Property
        ''' <summary>
        ''' R√©gime fiscal : (3)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RFLAG As Svar
            Set(value As Svar)
                m_lstChamp(2) = value
            End Set
            Get
                Return m_lstChamp(2)
            End Get
        End Property
        ''' <summary>
        '''  : (4)
        ''' </summary>
        ''' <value>Le champ est <c>DTCY</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.DTCY"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAG04 As DTCY
            Set(value As DTCY)
                m_lstChamp(3) = value
            End Set
            Get
                ' RAG04 and YEAR read index 3, declared as DTCY to match the fourth Add in
                ' SetData.
                Return m_lstChamp(3)
            End Get
        End Property
        ''' <summary>
        '''  : (4)
        ''' </summary>
        ''' <value>Le champ est <c>DTCY</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.DTCY"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property YEAR As DTCY
            Set(value As DTCY)
                m_lstChamp(3) = value
            End Set
            Get
                Return m_lstChamp(3)
            End Get
        End Property
        ''' <summary>
        ''' Modalit√© fixe de calcul de la cotisation provisionnelle : (5)
        ''' </summary>
        ''' <value>Le champ est <c>N5.6</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.N5"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAG05 As N5
            Set(value As N5)
                m_lstChamp(4) = value
            End Set
            Get
                ' This MODFA is index 4 of this record, not the MODFA at index 16 of ld_6RAA. The
                ' same short name stands for a different position in each record type.
                Return m_lstChamp(4)
            End Get
        End Property
        ''' <summary>
        ''' Modalit√© fixe de calcul de la cotisation provisionnelle : (5)
        ''' </summary>
        ''' <value>Le champ est <c>N5.6</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.N5"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property MODFA As N5
            Set(value As N5)
                m_lstChamp(4) = value
            End Set
            Get
                Return m_lstChamp(4)
            End Get
        End Property
        ''' <summary>
        ''' Accessoires obligatoires : (6)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAG06 As Svar
            Set(value As Svar)
                m_lstChamp(5) = value
            End Set
            Get
                Return m_lstChamp(5)
            End Get
        End Property
        ''' <summary>
        ''' Accessoires obligatoires : (6)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property ACCBN As Svar
            Set(value As Svar)
                m_lstChamp(5) = value
            End Set
            Get
                Return m_lstChamp(5)
            End Get
        End Property
        ''' <summary>
        ''' Accessoires optionnels : (7)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAG07 As Svar
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
            Get
                Return m_lstChamp(6)
            End Get
        End Property
        ''' <summary>
        ''' Accessoires optionnels : (7)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property COLLI As Svar
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
            Get
                Return m_lstChamp(6)
            End Get
        End Property
        ''' <summary>
        ''' Compromis : (8)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAG08 As Svar
            Set(value As Svar)
                m_lstChamp(7) = value
            End Set
            Get
                Return m_lstChamp(7)
            End Get
        End Property
        ''' <summary>
        ''' Compromis : (8)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property COMPR As Svar
            Set(value As Svar)
                m_lstChamp(7) = value
            End Set
            Get
                Return m_lstChamp(7)
            End Get
        End Property
        ''' <summary>
        ''' Code sp√©cifique aux Garages relatif √† l'utilisation d'un r√©f√©rentiel sp√©cifique de cotations pour poids et mesures de remorques (9)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAG09 As Svar
            Set(value As Svar)
                m_lstChamp(8) = value
            End Set
            Get
                Return m_lstChamp(8)
            End Get
        End Property
        ''' <summary>
        ''' Code sp√©cifique aux Garages relatif √† l'utilisation d'un r√©f√©rentiel sp√©cifique de cotations pour poids et mesures de remorques (9)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property CDRAT As Svar
            Set(value As Svar)
                m_lstChamp(8) = value
            End Set
            Get
                Return m_lstChamp(8)
            End Get
        End Property
    End Class
#End Region
#Region "4RAH : Risque Automobile Historique Propre"
    Public Class ld_4RAH : Inherits LigneDownload
        Sub New(Optional AutoFill As Boolean = False)
            ' The same construction pattern as ld_6RAG, with an 80-character record.
            m_TypeElement = "4RAH"
            ' An 80-character record, a third of the 240 used by the other record types here.
            m_Len = 80

            If AutoFill Then
                Dim data As String
                ' The 10 spaces fill the header span, so padding to 80 gives '?' in positions 11
                ' to 80.
                data = "          "
                Entete.SetData(data)
                data = data.PadRight(m_Len, "?"c)
                SetData(data)

                Entete.GroupDesignator = ElementType
                ' This is set after the header has read the spaces, so the record's own type and
                ' length replace the blanks.
                Entete.GroupLength = ElementLen

            End If
        End Sub
        Sub New(data As String)
            m_TypeElement = "4RAH"
            m_Len = 80
            ' The same rule as the longer records: only a warning is shown, and a short line is
            ' padded with '?' up to 80.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 4RAH (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?"c)
                End If
            End If
            Entete.SetData(data)
            SetData(data)
        End Sub
        Public Overrides Function GetEnteteSousEntete() As String
            ' Only Entete is filled by this class's constructors, so only its value is returned.
            Return Entete.CSIOValue()
        End Function
        Sub SetData(data As String)
            ' The layout covers positions 11 to 52: 8+2+6+8+8+8+2 = 42 characters, 11+42 = 53.
            ' Positions 53 to 80 are not read into any field.
            m_lstChamp.Add(New Svar(Mid(data, 11, 8), 8))
            ' No width is passed; the slice at positions 19 and 20 is all it receives.
            m_lstChamp.Add(New DT2(Mid(data, 19, 2)))
            m_lstChamp.Add(New Svar(Mid(data, 21, 6), 6))
            ' Three 8-character slices in a row, starting at 27, 35 and 43.
            m_lstChamp.Add(New DT8(Mid(data, 27, 8)))
            m_lstChamp.Add(New DT8(Mid(data, 35, 8)))
            m_lstChamp.Add(New DT8(Mid(data, 43, 8)))
            m_lstChamp.Add(New Svar(Mid(data, 51, 2), 2))
        End Sub
        ''' <summary>
        ''' Identifiant de fichier : (1)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.8</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAH01 As Svar
            Set(value As Svar)
                m_lstChamp(0) = value
            End Set
            Get
                Return m_lstChamp(0)
            End Get
        End Property
        ''' <summary>
        ''' Identifiant de fichier : (1)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.8</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property FILID As Svar
            Set(value As Svar)
                m_lstChamp(0) = value
            End Set
            Get
                Return m_lstChamp(0)
            End Get
        End Property
        ''' <summary>
        ''' Version de structure de communication : (2)
        ''' </summary>
        ''' <value>Le champ est <c>DT2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.DT2"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAH02 As DT2
            Set(value As DT2)
                m_lstChamp(1) = value
            End Set
            Get
                ' RAH02 and STVER are declared as DT2 to match the second Add in SetData.
                Return m_lstChamp(1)
            End Get
        End Property
        ''' <summary>
        ''' Version de structure de communication : (2)
        ''' </summary>
        ''' <value>Le champ est <c>DT2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.DT2"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property STVER As DT2
            Set(value As DT2)
                m_lstChamp(1) = value
            End Set
            Get
                Return m_lstChamp(1)
            End Get
        End Property
        ''' <summary>
        ''' Centre local de g√©stion : (3)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.6</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAH03 As Svar
            Set(value As Svar)
                m_lstChamp(2) = value
            End Set
            Get
                Return m_lstChamp(2)
            End Get
        End Property
        ''' <summary>
        ''' Centre local de g√©stion : (3)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.6</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property COCD As Svar
            Set(value As Svar)
                m_lstChamp(2) = value
            End Set
            Get
                Return m_lstChamp(2)
            End Get
        End Property
        ''' <summary>
        ''' Premiere cr√©ation du fichier : (4)
        ''' </summary>
        ''' <value>Le champ est <c>DT8</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.DT8"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAH04 As DT8
            Set(value As DT8)
                m_lstChamp(3) = value
            End Set
            Get
                Return m_lstChamp(3)
            End Get
        End Property
        ''' <summary>
        ''' Premiere cr√©ation du fichier : (4)
        ''' </summary>
        ''' <value>Le champ est <c>DT8</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.DT8"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property NWRDT As DT8
            Set(value As DT8)
                m_lstChamp(3) = value
            End Set
            Get
                Return m_lstChamp(3)
            End Get
        End Property
        ''' <summary>
        ''' Date de derni√®re mise √† jour : (5)
        ''' </summary>
        ''' <value>Le champ est <c>DT8</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.DT8"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAH05 As DT8
            Set(value As DT8)
                m_lstChamp(4) = value
            End Set
            Get
                Return m_lstChamp(4)
            End Get
        End Property
        ''' <summary>
        ''' Date de derni√®re mise √† jour : (5)
        ''' </summary>
        ''' <value>Le champ est <c>DT8</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.DT8"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RNRDT As DT8
            Set(value As DT8)
                m_lstChamp(4) = value
            End Set
            Get
                Return m_lstChamp(4)
            End Get
        End Property
        ''' <summary>
        ''' Date de cr√©ation de fichier : (6)
        ''' </summary>
        ''' <value>Le champ est <c>DT8</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.DT8"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAH06 As DT8
            Set(value As DT8)
                m_lstChamp(5) = value
            End Set
            Get
                Return m_lstChamp(5)
            End Get
        End Property
        ''' <summary>
        ''' Date de cr√©ation de fichier : (6)
        ''' </summary>
        ''' <value>Le champ est <c>DT8</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.DT8"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property FILCR As DT8
            Set(value As DT8)
                m_lstChamp(5) = value
            End Set
            Get
                Return m_lstChamp(5)
            End Get
        End Property
        ''' <summary>
        ''' Indicateur de provision : (7)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAH07 As Svar
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
            Get
                Return m_lstChamp(6)
            End Get
        End Property
        ''' <summary>
        ''' Indicateur de provision : (7)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property PROV As Svar
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
            Get
                Return m_lstChamp(6)
            End Get
        End Property
    End Class
#End Region
#Region "6RAP : Risque Automobile Autre v√©hicule / Garanties vol et prime"
    Public Class ld_6RAP : Inherits LigneDownload
        Sub New(Optional AutoFill As Boolean = False)
            ' The same construction pattern as ld_6RAG, with the field layout shared with ld_6RAA.
            m_TypeElement = "6RAP"

            m_Len = 240

            If AutoFill Then
                Dim data As String
                ' The 10 spaces fill the header span, so padding to 240 gives '?' in positions 11
                ' to 240.
                data = "          "
                Entete.SetData(data)
                data = data.PadRight(m_Len, "?"c)
                SetData(data)

                Entete.GroupDesignator = ElementType
                ' This is set after the header has read the spaces, so the record's own type and
                ' length replace the blanks.
                Entete.GroupLength = ElementLen

            End If
        End Sub
        Sub New(data As String)
            m_TypeElement = "6RAP"

            m_Len = 240
            ' Only a warning is shown; a short line is padded with '?' to 240, and a long one is
            ' kept as is.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6RAP (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?"c)
                End If
            End If
            Entete.SetData(data)
            SetData(data)
        End Sub
        Public Overrides Function GetEnteteSousEntete() As String
            ' Only Entete is filled by this class's constructors, so only its value is returned.
            Return Entete.CSIOValue()
        End Function
        Sub SetData(data As String)
            ' The first nine fields use the same positions, widths and types as the first nine of
            ' ld_6RAA (positions 11 to 40). Both records therefore expose TERRI through DEDUC at
            ' indexes 0 to 8.
            m_lstChamp.Add(New Svar(Mid(data, 11, 3), 3))
            m_lstChamp.Add(New Svar(Mid(data, 14, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 16, 5), 5))
            m_lstChamp.Add(New Svar(Mid(data, 21, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 23, 1), 1))
            m_lstChamp.Add(New Svar(Mid(data, 24, 2), 2))
            m_lstChamp.Add(New Svar(Mid(data, 26, 2), 2))
            m_lstChamp.Add(New N0(Mid(data, 28, 8), 8))
            m_lstChamp.Add(New N0(Mid(data, 36, 5), 5))
            ' 12 characters, positions 41 to 52. Positions 53 to 240 are not read into any field.
            m_lstChamp.Add(New S2(Mid(data, 41, 12), 12))

        End Sub
        ''' <summary>
        ''' Territorialit√© : (1)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.3</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAP01 As Svar
            Set(value As Svar)
                m_lstChamp(0) = value
            End Set
            Get
                Return m_lstChamp(0)
            End Get
        End Property
        ''' <summary>
        ''' Territorialit√© : (1)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.3</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property TERRI As Svar
            Set(value As Svar)
                m_lstChamp(0) = value
            End Set
            Get
                Return m_lstChamp(0)
            End Get
        End Property
        ''' <summary>
        ''' Protection juridique : (2)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAP02 As Svar
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
            Get
                Return m_lstChamp(1)
            End Get
        End Property
        ''' <summary>
        ''' Protection juridique : (2)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAPLI As Svar
            Set(value As Svar)
                m_lstChamp(1) = value
            End Set
            Get
                Return m_lstChamp(1)
            End Get
        End Property
        ''' <summary>
        ''' Type de couverture : (3)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.5</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAP03 As Svar
            Set(value As Svar)
                m_lstChamp(2) = value
            End Set
            Get
                Return m_lstChamp(2)
            End Get
        End Property
        ''' <summary>
        ''' Type de couverture : (3)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.5</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property AUCOV As Svar
            Set(value As Svar)
                m_lstChamp(2) = value
            End Set
            Get
                Return m_lstChamp(2)
            End Get
        End Property
        ''' <summary>
        ''' Classe de risque : (4)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAP04 As Svar
            Set(value As Svar)
                m_lstChamp(3) = value
            End Set
            Get
                Return m_lstChamp(3)
            End Get
        End Property
        ''' <summary>
        ''' Classe de risque : (4)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property CLASSR As Svar
            Set(value As Svar)
                m_lstChamp(3) = value
            End Set
            Get
                Return m_lstChamp(3)
            End Get
        End Property
        ''' <summary>
        ''' Sous classe de risque : (5)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.1</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAP05 As Svar
            Set(value As Svar)
                m_lstChamp(4) = value
            End Set
            Get
                Return m_lstChamp(4)
            End Get
        End Property
        ''' <summary>
        ''' Sous classe de risque : (5)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.1</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property SUBCL As Svar
            Set(value As Svar)
                m_lstChamp(4) = value
            End Set
            Get
                Return m_lstChamp(4)
            End Get
        End Property
        ''' <summary>
        ''' Code du r√©gime de retraite complementaire : (6)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAP06 As Svar
            Set(value As Svar)
                m_lstChamp(5) = value
            End Set
            Get
                Return m_lstChamp(5)
            End Get
        End Property
        ''' <summary>
        ''' Code du r√©gime de retraite complementaire : (6)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RECOR As Svar
            Set(value As Svar)
                m_lstChamp(5) = value
            End Set
            Get
                Return m_lstChamp(5)
            End Get
        End Property
        ''' <summary>
        ''' Code cat√©gorie de tarification : (7)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAP07 As Svar
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
            Get
                Return m_lstChamp(6)
            End Get
        End Property
        ''' <summary>
        ''' Code cat√©gorie de tarification : (7)
        ''' </summary>
        ''' <value>Le champ est <c>Svar.2</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.Svar"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RATEG As Svar
            Set(value As Svar)
                m_lstChamp(6) = value
            End Set
            Get
                Return m_lstChamp(6)
            End Get
        End Property
        ''' <summary>
        ''' Limite de garantie :
        ''' Vol et ses accessoires (8)
        ''' </summary>
        ''' <value>Le champ est <c>N0.8</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.N0"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAP08 As N0
            Set(value As N0)
                m_lstChamp(7) = value
            End Set
            Get
                Return m_lstChamp(7)
            End Get
        End Property
        ''' <summary>
        ''' Limite de garantie :
        ''' Vol et ses accessoires (8)
        ''' </summary>
        ''' <value>Le champ est <c>N0.8</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.N0"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property LIMIT As N0
            Set(value As N0)
                m_lstChamp(7) = value
            End Set
            Get
                Return m_lstChamp(7)
            End Get
        End Property
        ''' <summary>
        ''' Franchise de garantie : (9)
        ''' </summary>
        ''' <value>Le champ est <c>N0.5</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.N0"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAP09 As N0
            Set(value As N0)
                m_lstChamp(8) = value
            End Set
            Get
                Return m_lstChamp(8)
            End Get
        End Property
        ''' <summary>
        ''' Franchise de garantie : (9)
        ''' </summary>
        ''' <value>Le champ est <c>N0.5</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.N0"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property DEDUC As N0
            Set(value As N0)
                m_lstChamp(8) = value
            End Set
            Get
                Return m_lstChamp(8)
            End Get
        End Property
        ''' <summary>
        ''' Montant du compl√©ment de prime en francs (10)
        ''' </summary>
        ''' <value>Le champ est <c>S2.12</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.S2"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property RAP10 As S2
            Set(value As S2)
                m_lstChamp(9) = value
            End Set
            Get
                ' PREMI and RAP10 read index 9, the S2 added last in SetData.
                Return m_lstChamp(9)
            End Get
        End Property
        ''' <summary>
        ''' Montant du compl√©ment de prime en francs (10)
        ''' </summary>
        ''' <value>Le champ est <c>S2.12</c>.</value>
        ''' <returns>La valeur du champ <see cref="Libs.cDownload.S2"/>.</returns>
        ''' <remarks>Appel√© en get/set.</remarks>
        Public Property PREMI As S2
            Set(value As S2)
                m_lstChamp(9) = value
            End Set
            Get
                Return m_lstChamp(9)
            End Get
        End Property
    End Class
#End Region
#Region "6REP : Risque Automobile Garage / Garanties vol et prime"
    Partial Public Class ld_6REP : Inherits LigneDownload
        ''' <summary>
        ''' Unlike the other record types here, this one also fills SousEntete, both when built
        ''' blank and when parsed.
        ''' </summary>
        Sub New(Optional AutoFill As Boolean = False)
            m_TypeElement = "6REP"
            m_Len = 240
            If AutoFill Then
                Dim data As String
                data = "          "
                Entete.SetData(data)
                ' The 10 header spaces are padded to 30 with spaces before the sub-header reads
                ' the line. Positions 11 to 30 stay blank, and only positions 31 to 240 get '?'
                ' from the next pad.
                data = data.PadRight(30, " "c)
                SousEntete.SetData(data)
                ' This pad starts from the 30-character string, so '?' fills positions 31 to 240
                ' only.
                data = data.PadRight(m_Len, "?"c)
                SetData(data)
                ' This is set after the header has read the spaces, so the record's own type and
                ' length replace the blanks.
                Entete.GroupDesignator = ElementType
                Entete.GroupLength = ElementLen
            End If
        End Sub
        Sub New(data As String)
            m_TypeElement = "6REP"
            m_Len = 240
            ' Only a warning is shown; a short line is padded with '?' to 240.
            If Len(data) <> m_Len Then
                MsgBox("Erreur dans new 6REP (data<>len)")
                If Len(data) < m_Len Then
                    data = data.PadRight(m_Len, "?"c)
                End If
            End If
            ' Header, sub-header and fields all read the same padded string, in that order.
            Entete.SetData(data)
            SousEntete.SetData(data)
            SetData(data)
        End Sub
    End Class
#End Region

#End Region

End Class
