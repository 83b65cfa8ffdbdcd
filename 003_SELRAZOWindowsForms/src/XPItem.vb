Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.ComponentModel.Design
Imports Selrazo.Windows.Forms.TypeConverters

''' <summary>
''' The designer serializes each item through XPItemConverter, which writes the text, text
''' colours and image index, then ImageString as a property.
''' </summary>
<TypeConverterAttribute(GetType(XPItemConverter)), _
ToolboxItem(False), DesignTimeVisible(False)> _
Public Class XPItem
   Implements ICloneable

#Region "Membres privés"

Private _oImageList As ImageList = Nothing
Private _oXPGroup As XPGroup = Nothing
Private _sText As String = ""
Private _iImageIndex As Integer = -1
Private mImageString As String = ""
''' <summary>
''' The ImageString setter changes this flag and Clone copies it. It is True when the symbol string opened as
''' an assembly symbol.
''' </summary>
Public IsMis As Boolean = False

Private _oTextColor As Color = SystemColors.ActiveCaption
Private _oTextHoverColor As Color = SystemColors.InactiveCaption

#End Region

#Region "Membres protected internal"

' Affecte l'imagelist à l'item
Protected Friend Sub setImageList(ByVal oIList As ImageList)
	_oImageList = oIList
End Sub

' Affecte le parent à l'item
Protected Friend Sub setXPGroup(ByVal oXPGroup As XPGroup)
	_oXPGroup = oXPGroup
End Sub

#End Region

#Region "Propriétés"

' Retourne la collection d'images à associer à l'item
<Browsable(False)> _
Public ReadOnly Property ImageList() As ImageList
	Get
		Return _oImageList
	End Get
End Property

' Retourne le groupe auquel l'item appartient
<Browsable(False)> _
Public ReadOnly Property XPGroup() As XPGroup
	Get
		Return _oXPGroup
	End Get
End Property

' Retourne l'index de l'item dans le groupe
<Browsable(False)> _
Public ReadOnly Property Index() As Integer
	Get
		' The item must already be in a group's collection, because XPGroup is Nothing until
		' insertion. If no entry matches, the loop ends and -1 is returned.
		For i As Integer = 0 To XPGroup.Items.Count - 1
			If XPGroup.Items(i) Is Me Then
				Return i
			End If
		Next
		Return -1
	End Get
End Property

#End Region

#Region "Constructeurs"

   Public Sub New()
       ' Par defaut l'objet ImageIndexConverter va etre utilise'
       ' car il a le TypeConverterAttribute(GetType(ImageIndexConverter))
   End Sub

Public Sub New(ByVal sText As String, ByVal oColor As Color, ByVal iImageString As String)
	Me.New()
	Me.Text = sText
	Me.TextColor = oColor
	Me.ImageString = iImageString
End Sub

''' <summary>
''' XPItemConverter looks up this exact (String, Color, Integer) signature. Changing its
''' parameters breaks designer-generated code.
''' </summary>
Public Sub New(ByVal sText As String, ByVal oColor As Color, ByVal iImageIndex As Integer)
	Me.New()
	Me.Text = sText
	Me.TextColor = oColor
	Me.ImageIndex = iImageIndex
End Sub

Public Sub New(ByVal sText As String, ByVal oColor As Color, ByVal oColorHover As Color, ByVal iImageIndex As Integer)
	Me.New()
	Me.Text = sText
	Me.TextColor = oColor
	Me.TextHoverColor = oColorHover
	Me.ImageIndex = iImageIndex
End Sub

#End Region

#Region "Text Property"

' Retourne ou affecte le texte pour l'item
<Category("ItemApparence"), Description("Le texte affiché")> _
Public Property Text() As String
	Get
		Return _sText
	End Get
	Set(ByVal Value As String)
		_sText = Value
	End Set
End Property

#End Region

#Region "ImageIndex Property"

#Region "ImageString Property"

' Retourne ou affecte le chemin de l'image à afficher à coter du texte de l'item
<Category("ItemApparence"), Description("Image à partir d'un Symbole")> _
Public Property ImageString() As String
	Get
		Return mImageString
	End Get
	Set(ByVal value As String)
		mImageString = value
		' An empty string clears IsMis. A non-empty string that is not an assembly symbol
		' also clears IsMis.
		If mImageString <> "" Then
               If Config.Symboles.MySymbole.IsAssemblySymbol(mImageString) Then
                   Dim bmp As Config.Symboles.MySymbole = Config.Symboles.MySymbole.Open(mImageString, True)
                   If Not bmp Is Nothing Then
                       IsMis = True
                   Else
                       IsMis = False
                   End If
               Else
                   IsMis = False
               End If
           Else
               IsMis = False
           End If
	End Set
End Property

#End Region

' Retourne ou affecte l'index de l'image dans la collection d'images à afficher à coté du texte de l'item
<Category("ItemApparence"), DefaultValue(-1), Description("L'index dans l'ImageList associé"), TypeConverter(GetType(ImageIndexConverter)), _
    Editor("System.Windows.Forms.Design.ImageIndexEditor", GetType(UITypeEditor))> _
Public Property ImageIndex() As Integer
	Get
		Return _iImageIndex
	End Get
	Set(ByVal Value As Integer)
		_iImageIndex = Value
	End Set
End Property
#End Region

#Region "Couleurs des Textes Property"

' Retourne ou affecte la couleur du texte de l'item
<Category("ItemApparence"), Description("La couleur du texte")> _
Public Property TextColor() As Color
	Get
		Return _oTextColor
	End Get
	Set(ByVal Value As Color)
		_oTextColor = Value
	End Set
End Property

' Retourne ou affecte la couleur du texte de l'item quand la souris passe dessus
<Category("ItemApparence"), Description("La couleur du texte quand la souris est au dessus"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
Public Property TextHoverColor() As Color
	Get
		Return _oTextHoverColor
	End Get
	Set(ByVal Value As Color)
		_oTextHoverColor = Value
	End Set
End Property

#End Region

#Region "Méthodes publics"

''' <summary>
''' The copy carries text, colours, image index, ImageString and IsMis.
''' The group and image list are set again when the copy is inserted.
''' </summary>
Public Function Clone() As Object Implements System.ICloneable.Clone
	Dim oClone As New XPItem(Text, TextColor, TextHoverColor, ImageIndex)
	oClone.mImageString = mImageString
	oClone.IsMis = IsMis
	Return oClone
End Function

#End Region

End Class
