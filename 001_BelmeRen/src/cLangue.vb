'****************************************************************************************
''' <summary>
''' Contient plusieurs textes, selon la langue utilisée.
''' </summary>
''' <remarks></remarks>
'****************************************************************************************
<ComponentModel.Description("Choix de la langue."), ComponentModel.Category("Appearance"), ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))> _
Public Class cLangue
	''' <summary>
	''' This is used directly as the index into m_Txt, so Français must equal 0 and English 1 for
	''' TextCourant to agree with the Français and English properties.
	''' </summary>
	Private m_Langue As e_Langue
	''' <summary>
	''' Holds two slots, 0 for the French text and 1 for the English text.
	''' </summary>
	Private m_Txt(1) As String
	Private m_Code As String = ""

	' Event fired when the active text/language changes
	Public Event DisplayTextChanged()
	Public Event LangueUtiliserChanger()

	''' <summary>
	''' With no arguments, the two texts are the language names themselves, and French is active.
	''' </summary>
	Public Sub New()
		MyBase.New()
		m_Txt(0) = "Français"
		m_Txt(1) = "English"
		m_Langue = e_Langue.Français
		RaiseEvent DisplayTextChanged()
	End Sub
	Public Sub New(ByVal sFrancais As String, ByVal sAnglais As String, ByVal sLangue As e_Langue)
		MyBase.New()
		m_Txt(0) = sFrancais
		m_Txt(1) = sAnglais
		m_Langue = sLangue
		RaiseEvent DisplayTextChanged()
	End Sub

	Public Sub New(ByVal sFrancais As String, ByVal sAnglais As String)
		MyBase.New()
		m_Txt(0) = sFrancais
		m_Txt(1) = sAnglais
		m_Langue = e_Langue.Français
		RaiseEvent DisplayTextChanged()
	End Sub

	Public Sub New(ByVal sFrancais As String, ByVal sAnglais As String, ByVal sCode As String)
		MyBase.New()
		m_Txt(0) = sFrancais
		m_Txt(1) = sAnglais
		m_Langue = e_Langue.Français
		m_Code = sCode
		RaiseEvent DisplayTextChanged()
	End Sub

	''' <summary>
	''' The same string serves both languages, and French is active.
	''' </summary>
	Public Sub New(ByVal sString As String)
		MyBase.New()
		m_Txt(0) = sString
		m_Txt(1) = sString
		m_Langue = e_Langue.Français
		RaiseEvent DisplayTextChanged()
	End Sub

	''' <summary>
	''' Copies both texts and the active language, but not Code, which stays "".
	''' </summary>
	Public Sub New(ByVal oLangue As cLangue)
		MyBase.New()
		m_Txt(0) = oLangue.Français
		m_Txt(1) = oLangue.English
		m_Langue = oLangue.LangueUtiliser
		RaiseEvent DisplayTextChanged()
	End Sub


	Public ReadOnly Property TextCourant() As String
		Get
			Return m_Txt(m_Langue)
		End Get
	End Property

	Public Overrides Function ToString() As String
		Return m_Txt(m_Langue)
	End Function

	Public Property LangueUtiliser() As e_Langue
		Get
			Return m_Langue
		End Get
		Set(ByVal value As e_Langue)
			' Both events fire on every set, even when the value is unchanged.
			m_Langue = value
			RaiseEvent DisplayTextChanged()
			RaiseEvent LangueUtiliserChanger()
		End Set
	End Property

	Public ReadOnly Property LangueUtiliserStr() As String
		Get
			' Gives the enum member name, for example "Français".
			Return System.Enum.GetName(GetType(e_Langue), m_Langue)
		End Get
	End Property

	''' <summary>
	''' Toggles through the property setter so both events fire; any value other than Français
	''' switches to Français.
	''' </summary>
	Public Function CiclerLangue() As e_Langue
		If m_Langue = e_Langue.Français Then
			LangueUtiliser = e_Langue.English
		Else
			LangueUtiliser = e_Langue.Français
		End If
		Return m_Langue
	End Function

	Public Property Français() As String
		Get
			Return m_Txt(0)
		End Get
		Set(ByVal value As String)
			m_Txt(0) = value
			RaiseEvent DisplayTextChanged()
		End Set
	End Property

	Public Property English() As String
		Get
			Return m_Txt(1)
		End Get
		Set(ByVal value As String)
			m_Txt(1) = value
			RaiseEvent DisplayTextChanged()
		End Set
	End Property

	''' <summary>
	''' A free tag set by the three-string constructor; changing it raises no event.
	''' </summary>
	Public Property Code() As String
		Get
			Return m_Code
		End Get
		Set(ByVal value As String)
			m_Code = value
		End Set
	End Property


	''' <summary>
	''' Default property, so obj(e_Langue.English) reads or writes one language's text, whichever
	''' language is active.
	''' </summary>
	Default Public Property Texte(ByVal index As e_Langue) As String
		Get
			Return m_Txt(index).ToString
		End Get
		Set(ByVal Value As String)
			m_Txt(index) = Value
			RaiseEvent DisplayTextChanged()
		End Set
	End Property

	Public Function TextLng(ByVal index As e_Langue) As String
		Return m_Txt(index).ToString
	End Function

#Region "Operators"

	''' <summary>
	''' Convertir un String en cLangue et vice versa
	''' </summary>
	Public Shared Widening Operator CType(ByVal txt As String) As cLangue
		' A plain string becomes the same text in both languages, with French active.
		Return New cLangue(txt, txt)
	End Operator
	Public Shared Widening Operator CType(ByVal moi As cLangue) As String
		' Converting back yields the text of the active language, the same as TextCourant.
		Return moi.Texte(moi.LangueUtiliser)
	End Operator

#End Region

End Class
