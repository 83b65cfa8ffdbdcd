Imports Selrazo.Config
Imports System.IO
Imports System.Xml
Imports System.xml.xpath
Imports System.ComponentModel
<Serializable()> Partial Public Class MyLabelTitre
	Inherits MyGraphItemFactory
	Implements ILabel

	Public mTexte As New Utilities.Dessin.MyTexte("Titre")

	''' <summary>Constructeur</summary>
	''' <param name="HasInit">True = charge le titre défini ds la config</param>
	''' <remarks>Si un titre est défini ds la config, renvoie ce titre</remarks>
	Public Sub New(ByVal HasInit As Boolean)
		MyBase.New()
		mTexte = New Utilities.Dessin.MyTexte("titre")
		Texte.MacroTexte = "Titre"
		If HasInit Then
			' Lookup order: the style named in the config, then the built-in "Defaut" resource,
			' and otherwise the current fresh settings are written out as "Defaut".
			If NomExist(Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.LabelTitre) Then
				Dim l As MyLabelTitre = Open(Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.LabelTitre)
				If Not l Is Nothing Then
					Me.Nom = l.Nom
					GetProprietesFromOpen(l)
				End If
			ElseIf IsAssembly("Defaut") Then
				Dim d As MyLabelTitre = Open("Defaut")
				If Not d Is Nothing Then
					Me.Nom = d.Nom
					GetProprietesFromOpen(d)
				End If
			Else
				SaveXML("Defaut")
			End If
		End If
	End Sub

	''' <summary>Constructeur</summary>
	''' <remarks>Si un titre est défini ds la config, renvoie ce titre</remarks>
	Public Sub New()
		Me.New(True)
	End Sub

	''' <summary>Constructeur</summary>
	''' <remarks>Si un titre est défini ds la config, renvoie ce titre</remarks>
	Public Sub New(ByVal Nom As String)
		If NomExist(Nom) Then
			Dim l As MyLabelTitre = Open(Nom)
			If Not l Is Nothing Then
				Me.Nom = l.Nom
				GetProprietesFromOpen(l)
			End If
		End If
	End Sub

	''' <summary>Création d'un label à partir d'un array de byte</summary>
	''' <param name="B"></param>
	''' <param name="Index"></param>
	''' <remarks></remarks>
	Public Sub New(ByVal B() As Byte, ByVal Index As Integer)
		' Unlike GetProprietesFromOpen, this copies Nom and the whole text, including MacroTexte.
		Dim l As MyLabelTitre = Open(B, Index)
		If Not l Is Nothing Then
			GetProprietesFrom(l)
		End If
	End Sub

	''' <summary>Renvoi le Namespace des titres ds le fichier de config</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Shared Function GetNameSpace() As String
		Return "Graph.Titre."
	End Function

	''' <summary>
	''' propriétés : pour ne pas écraser la macro
	''' </summary>
	''' <param name="C"></param>
	''' <remarks></remarks>
	Public Sub GetProprietesFromOpen(ByVal C As MyLabelTitre)
		' Keeps this title's own MacroTexte while taking every other text setting from C, so
		' applying a saved style changes the look but not the title's text.
		Dim mc As String = mTexte.MacroTexte
		mTexte = C.mTexte.Clone
		mTexte.MacroTexte = mc
	End Sub

	''' <summary>True= L'objet est nommé et identique au sauvegardé</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides Function IsNamed() As Boolean
		Dim ret As Boolean = False
		If Nom <> "" Then
			If NomExist(Nom) Then
				Dim o As MyLabelTitre = Open(Nom)
				' True only when the saved version equals the current text settings, so any edit
				' made after loading makes the title unnamed.
				If o.Egale(Me) Then
					ret = True
				End If
			End If
		End If
		Return ret
	End Function


	''' <summary>True= L'objet est identique à celui passé en argument</summary>
	''' <param name="B"></param>
	''' <returns></returns>
	''' <remarks>Compare toutes les propriétés de l'objet</remarks>
	Public Overloads Function Egale(ByVal B As MyLabelTitre) As Boolean
		If Not mTexte.Egale(B.mTexte, True) Then
			Return False
		End If
		Return True
	End Function

	''' <summary>Charge les propriétés d'un noeud xml</summary>
	''' <param name="It"></param>
	''' <remarks></remarks>
	Public Overrides Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator, ByVal WithData As Boolean)
		' A Nom attribute marks the short reference form written by GetXMLNamed without data. The
		' style is then loaded by name instead of read from child nodes.
		Dim NomObj As String = It.Current.GetAttribute("Nom", "")
		If NomObj <> "" Then
			Nom = NomObj
			Dim l As MyLabelTitre = Open(Nom)
			If Not l Is Nothing Then
				GetProprietesFromOpen(l)
			End If
		Else
			Dim Its As XPathNodeIterator = It.Current.Select("Position")
			Its.MoveNext()
			Coord1 = MyXML.GetPointFromXML(Its.Current.Value)

			Its = It.Current.Select("Texte")
			' Texte is optional here. Position and MacroTexte are read without checking that they
			' exist.
			If Its.MoveNext Then
				mTexte.SetXMLAll(Its)
			End If

			' MacroTexte is read after SetXMLAll, so the value stored in its own node takes
			' precedence over any macro set by the Texte node.
			Its = It.Current.Select("MacroTexte")
			Its.MoveNext()
			mTexte.MacroTexte = Its.Current.Value
		End If
	End Sub

	''' <summary>Charge les propriétés depuis un xml</summary>
	''' <param name="xPathDoc">Objet XPathDocument</param>
	''' <param name="Root">Noeud à partir duquel sont recherchés les objets</param>
	''' <param name="Nom">Nom de l'objet à renvoyer</param>
	''' <remarks></remarks>	
	Public Overrides Sub SetXML(ByVal xPathDoc As System.Xml.XPath.XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)
		Me.Nom = Nom
		'Lecture du noeud dans le doc xml
		Dim oXPathNodeIterator As XPathNodeIterator
		Dim xNav As XPathNavigator = xPathDoc.CreateNavigator()
		' With Root = "" this selects the document element "/Titre". If several nodes match, each
		' one overwrites the properties set by the one before.
		oXPathNodeIterator = xNav.Select(Root & "/Titre")
		While (oXPathNodeIterator.MoveNext())
			SetXML(oXPathNodeIterator, WithData)
		End While
	End Sub

	''' <summary>Renvoie le contenu de la ressource xml sous forme d'un tableau de texte</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
		Dim s As New System.Text.StringBuilder
		If IsHeader Then
			s.Append("<?xml version='1.0' encoding='UTF-8'?>")
			s.Append(vbCrLf)
			s.Append(vbCrLf)
		End If

		MyXML.SetBaliseOuvre(s, niveau, "Titre")

		' The position is saved as whole numbers. The Single-to-Integer conversion rounds half to
		' even, so 10.5 becomes 10 and 11.5 becomes 12.
		MyXML.SetBalise(s, niveau + 1, "Position", MyXML.GetXMLPoint(New Point(CType(Coord1.X, Integer), CType(Coord1.Y, Integer))))

		MyXML.SetBalise(s, niveau + 1, "MacroTexte", MyXML.GetXMLString(mTexte.MacroTexte))
		s.Append(mTexte.GetXML(False, niveau + 1, True))

		MyXML.SetBaliseFerme(s, niveau, "Titre")
		Return s.ToString
	End Function

	''' <summary>Renvoie un xml de l'objet</summary>
	''' <param name="niveau"></param>
	''' <param name="WithData"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
		Dim s As String = ""
		Dim tab As String = ""
		For i = 1 To niveau
			tab += ControlChars.Tab
		Next
		If Not WithData Then
			' Writes only the reference form; SetXML rebuilds the full style from the saved file
			' with this name.
			s += tab & "<Titre Nom=" & Chr(34) & System.Security.SecurityElement.Escape(Me.Nom) & Chr(34) & "/>" & ControlChars.NewLine
		Else
			s += GetXML(False, niveau, WithData)
		End If

		Return s
	End Function

	''' <summary>Sauvegarde les proprietes dans le fichier de configuration</summary>
	''' <param name="Nom"></param>
	''' <remarks></remarks>
	Public Sub SaveXML(ByVal Nom As String)
		Dim MyFileStream As FileStream
		Dim MyStreamWriter As StreamWriter
		' GetListe and IsUserFile only recognise files whose names start with GetNameSpace, so
		' "Graph.Titre.Bleu.xml" is listed as "Bleu".
		Dim NomFic As String = Fonctions.RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
		NomFic += ".xml"
		' FileMode.Create replaces any existing file with the same name.
		MyFileStream = New FileStream(NomFic, FileMode.Create)
		MyStreamWriter = New StreamWriter(MyFileStream)

		MyStreamWriter.Write(GetXML(True, 0, False))

		MyStreamWriter.Close()
		MyFileStream.Close()
		Me.Nom = Nom
		' Saving "Defaut" (in any letter case) does not rebuild the cached list.
		If Nom.ToLower = "defaut" Then Exit Sub
		GetListe(True)
	End Sub

	''' <summary>Renvoie un objet à partir d'un path</summary>
	''' <param name="Path"></param>
	''' <param name="Nom"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyLabelTitre
		' HasInit is False so that building the result does not look up the config again and call
		' Open again.
		Dim l As New MyLabelTitre(False)
		If IO.File.Exists(Path) Then

			'Déclaration des variables
			Dim MyFileStream As FileStream = New FileStream(Path, FileMode.Open)
			Try
				' XmlResolver = Nothing stops external resources named in the file from being fetched.
				Dim xPathDoc As XPathDocument = New XPathDocument(XmlReader.Create(MyFileStream, New XmlReaderSettings With {.XmlResolver = Nothing}))
				l.SetXML(xPathDoc, "", Nom, False)
			Catch ex As Exception
				MyFileStream.Close()
				Return Nothing
			End Try
			MyFileStream.Close()

			Return l
		Else
			Return Nothing
		End If
	End Function

	''' <summary>Renvoie un titre à partir d'un flux de bytes</summary>
	''' <param name="B"></param>
	''' <param name="Index"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function Open(ByVal B() As Byte, ByVal Index As Integer) As MyLabelTitre
		' This constructor runs the full config lookup first. GetFromBytes then fills in the
		' object.
		Dim l As New MyLabelTitre()
		Try
			l.GetFromBytes(B, Index)
		Catch ex As Exception
			Return Nothing
		End Try
		Return l
	End Function

	''' <summary>Renvoie un objet à partir d'un nom de config</summary>
	''' <param name="Nom">Nom de l'objet</param>
	''' <returns></returns>
	''' <remarks>Renvoie la config depuis le fichier de config</remarks>
	Public Shared Function Open(ByVal Nom As String) As MyLabelTitre
		' Built-in resources take priority over a user file with the same name.
		If IsAssembly(Nom) Then
			Dim Q As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
			Dim t As MyLabelTitre
			Using rs As Stream = Q.GetManifestResourceStream(GetAssemblyName(Nom))
				t = Open(rs, Nom)
			End Using
			t.Nom = Nom
			Return t
		End If
		Dim NomFic As String = Fonctions.RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
		NomFic += ".xml"
		Dim l As MyLabelTitre = OpenPath(NomFic, Nom)
		If Not l Is Nothing Then
			l.Nom = Nom
			Return l
		End If
		Return Nothing
	End Function

	''' <summary>Charge une config à partir d'un stream</summary>
	''' <param name="IOStream">Flux de lecture</param>
	''' <param name="Nom">Nom de la config dans le flux</param>
	''' <remarks></remarks>
	Public Shared Function Open(ByVal IOStream As Stream, ByVal Nom As String) As MyLabelTitre
		Dim xPathDoc As XPathDocument = New XPathDocument(XmlReader.Create(IOStream, New XmlReaderSettings With {.XmlResolver = Nothing}))
		' HasInit is False for the same reason as in OpenPath: loading must not start another
		' config lookup.
		Dim l As New MyLabelTitre(False)
		Try
			l.SetXML(xPathDoc, "", Nom, False)
		Catch ex As Exception
			Return Nothing
		End Try
		Return l
	End Function

	''' <summary>Vérifie si le nom existe parmi les ressources</summary>
	''' <param name="Nom"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Overloads Function NomExist(ByVal Nom As String) As Boolean
		If IsAssembly(Nom) Then
			Return True
		End If
		' A user file counts only if it opens and parses, because IsUserFile loads it through
		' OpenPath.
		If IsUserFile(Nom) Then
			Return True
		End If
		Return False
	End Function

	''' <summary>Vérifie si le nom existe parmi les fichiers des lib utilisateur</summary>
	''' <param name="Nom"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
		If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
			If IO.Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
				Dim d As New System.IO.DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
				Dim res() As System.IO.FileInfo
				' Récupération de tous les fichier .xml
				res = d.GetFiles("*.xml")
				If res.Length > 0 Then
					For Each f1 As System.IO.FileInfo In res
						' Compares the file name without its extension against the namespace
						' prefix and then against Nom, ignoring letter case.
						Dim n As String = f1.Name.Substring(0, f1.Name.LastIndexOf("."))
						If n.ToUpper.StartsWith(GetNameSpace().ToUpper) Then
							n = n.Substring(GetNameSpace.Length, n.Length - GetNameSpace.Length)
							If n.ToUpper = Nom.ToUpper Then
								Dim NomFic As String = Fonctions.RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
								NomFic += ".xml"
								Dim l As MyLabelTitre = OpenPath(NomFic, Nom)
								If l IsNot Nothing Then
									Return True
								End If
							End If
						End If
					Next
				End If
			End If
		End If
		Return False
	End Function

	''' <summary>Vérifie si le nom existe parmi les ressources</summary>
	''' <param name="Nom"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
		Dim q As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
		Dim sc() As String = q.GetManifestResourceNames()
		For Each n As String In sc
			' Drops the last 4 characters (".xml") and compares the rest, ignoring letter case,
			' with "<assembly name>.Graph.Titre.<Nom>".
			Dim ne As String = n.Remove(n.Length - 4, 4)
			If ne.ToUpper() = q.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper & Nom.ToUpper And n.ToUpper.EndsWith(".XML") Then
				Return True
			End If
		Next
		Return False
	End Function

	''' <summary>Renvoi le nom complet de la ressource</summary>
	''' <param name="Nom"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function GetAssemblyName(ByVal Nom As String) As String
		Dim q As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
		Dim sc() As String = q.GetManifestResourceNames()
		For Each n As String In sc
			Dim ne As String = n.Remove(n.Length - 4, 4)
			If ne.ToUpper() = q.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper & Nom.ToUpper And n.ToUpper.EndsWith(".XML") Then
				Return n
			End If
		Next
		Return ""
	End Function
	Private Shared Liste As List(Of String)
	Private Shared ImageListeImages As List(Of Bitmap)
	''' <summary>Renvoie les noms des configs enregistrées dans le dossier Couleur de SelrazoData</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function GetListe(ByVal Reinit As Boolean) As List(Of String)
		' The list is cached and is only rebuilt when Reinit is True or on the first call.
		If Reinit Or Liste Is Nothing Then
			Liste = New List(Of String)
			'Parcourt des ressources
			Dim q As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
			Dim sc() As String = q.GetManifestResourceNames()
			For Each n As String In sc
				If n.ToUpper.StartsWith(q.GetName.Name.ToUpper & "." & GetNameSpace.ToUpper) And n.ToUpper().EndsWith(".XML") Then
					Dim ne As String = n.Remove(n.Length - 4, 4)
					ne = ne.Remove(0, q.GetName.Name.Length + 1 + GetNameSpace.Length)
					Liste.Add(ne)
				End If
			Next
			'Lecture des fichiers du dossier init
			If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
				If IO.Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
					Dim d As New System.IO.DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
					Dim res() As System.IO.FileInfo
					' Récupération de tous les fichier .xml
					res = d.GetFiles("*.xml")
					If res.Length > 0 Then
						For Each f2 As System.IO.FileInfo In res
							Dim ext As String = f2.Extension.ToUpper
							If ext = ".XML" Then
								If f2.Name.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
									' A user file whose name matches a name already in the list is
									' added only once.
									If Not Liste.Contains(f2.Name.Substring(GetNameSpace.Length, f2.Name.LastIndexOf(".") - GetNameSpace.Length)) Then
										Liste.Add(f2.Name.Substring(GetNameSpace.Length, f2.Name.LastIndexOf(".") - GetNameSpace.Length))
									End If
								End If
							End If
						Next
					End If
				End If
			End If
			Liste.Sort()
			DrawListe()
		End If
		' Returns a copy so callers cannot change the cached list.
		Dim NewList As New List(Of String)
		For i As Integer = 0 To Liste.Count - 1
			NewList.Add(Liste(i))
		Next
		Return NewList
	End Function

	''' <summary>
	''' One 100 by 100 preview per style of Liste, in the same order.
	''' </summary>
	Private Shared Sub DrawListe()
	    ImageListeImages = New List(Of Bitmap)
	    For Each N As String In Liste
	        ImageListeImages.Add(New MyLabelTitre(N).GetApercu(100, 100))
	    Next
	End Sub

	Public Shared Function GetListeImages() As List(Of Drawing.Bitmap)
		Dim l As New List(Of Drawing.Bitmap)
		For i As Integer = 0 To ImageListeImages.Count - 1
			' Each bitmap is cloned, so callers can dispose what they receive without affecting
			' the cached images.
			l.Add(CType(ImageListeImages(i).Clone, Drawing.Bitmap))
		Next
		Return l
	End Function

	''' <summary>Type de l'élément graphique</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides ReadOnly Property Type() As IGraphItem.TypeItem
		Get
			Return IGraphItem.TypeItem.Titre
		End Get
	End Property
	Const StrLabelTitre As String = "Style du titre"
	''' <summary>Nom de la config utilisée</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<TypeConverter(GetType(Graph.TypeConverters.MyLabelTitreConverter)), Category("Apparence"), _
	Description(StrLabelTitre), Editor(GetType(TypeConverters.MyLabelTitreConverterEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Property Style() As MyLabelTitre
		Get
			' The style is the object itself. Assigning a style copies its text settings, keeps
			' the current macro, and takes its name.
			Return Me
		End Get
		Set(ByVal value As MyLabelTitre)
			If Not value Is Nothing Then
				GetProprietesFromOpen(value)
				Nom = value.Nom
			End If
		End Set
	End Property

	Const StrLabelstrTexte As String = "Texte du label"
	''' <summary>Texte du titre</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<Category("Texte"), Description(StrLabelstrTexte), Editor(GetType(Utilities.Dessin.TypeConverters.MyTexteUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), _
	TypeConverter(GetType(Utilities.Dessin.TypeConverters.MyTexteConverter))> Public Property Texte() As Utilities.Dessin.MyTexte Implements ILabel.Texte
		Get
			Return mTexte
		End Get
		Set(ByVal value As Utilities.Dessin.MyTexte)
			mTexte = value
		End Set
	End Property

	Const StrLabelPositionTitre As String = "Position du titre en coordonnées écran"
	''' <summary>Position du titre</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<Category("Coordonnées"), Browsable(False), Description(StrLabelPositionTitre)> Private Property ILabel_Position() As PointF
		Get
			Return Coord1
		End Get
		Set(ByVal value As PointF)
			Coord1 = value
		End Set
	End Property

	Const StrLabelPosition As String = "Position du titre en coordonnées écran"
	''' <summary>Position du titre</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<Category("Coordonnées"), Description(StrLabelPosition)> Public Property Position() As Point
		Get
			' CInt rounds half to even, the same as in GetXML.
			Return New Point(CInt(Coord1.X), CInt(Coord1.Y))  'retourne en coord écran!
		End Get
		Set(ByVal value As Point)
			' Point converts to PointF without loss.
			Coord1 = value 'réaffecte en coord réelles
		End Set
	End Property

	Const StrLabelTitreOffset As String = "Décalage du titre en coordonnées écran"
	''' <summary>Décalage du titre par rapport à sa position réelle</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<Description(StrLabelTitreOffset), Category("Coordonnées")> Public Property Offset() As Point Implements ILabel.Offset
		Get
			Return mTexte.mOffset
		End Get
		Set(ByVal value As Point)
			mTexte.mOffset = value
		End Set
	End Property

	Const StrLabelTextMarge As String = "Marge du cadre du titre en coordonnées écran"
	''' <summary>Marge du cadre du titre</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<Category("Coordonnées"), Description(StrLabelTextMarge)> Public Property Marge() As Size Implements ILabel.Marge
		Get
			Return mTexte.mMarge
		End Get
		Set(ByVal value As Size)
			mTexte.mMarge = value
		End Set
	End Property

	''' <summary>Non modifiable => Utiliser la propriété Position</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<Browsable(False)> Public Overrides Property X() As Single
		Get
			Return Coord1.X
		End Get
		Set(ByVal value As Single)
		End Set
	End Property

	''' <summary>Non modifiable => Utiliser la propriété Position</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<Browsable(False)> Public Overrides Property Y() As Single
		Get
			Return Coord1.Y
		End Get
		Set(ByVal value As Single)
		End Set
	End Property

	''' <summary>Non modifiable => Utiliser la propriété Position</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<Browsable(False)> Public Overrides Property Width() As Single
		Get
			Return Coord1.X
		End Get
		Set(ByVal value As Single)
		End Set
	End Property

	''' <summary>Non modifiable => Utiliser la propriété Position</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<Browsable(False)> Public Overrides Property Height() As Single
		Get
			Return Coord1.Y
		End Get
		Set(ByVal value As Single)
		End Set
	End Property


	''' <summary>Intérieur du cadre du texte</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<Description("Intérieur"), Category("Apparence"), TypeConverter(GetType(Utilities.Dessin.TypeConverters.MyBackConverter)), _
	Editor(GetType(Utilities.Dessin.TypeConverters.MyBackUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Overrides Property Back() As Utilities.Dessin.MyInterieur
		Get
			Return mTexte.Back.Interieur
		End Get
		Set(ByVal value As Utilities.Dessin.MyInterieur)
			mTexte.Back.Interieur = value
		End Set
	End Property

	''' <summary>Bordure du cadre du texte</summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<Description("Bordure"), Category("Apparence"), TypeConverter(GetType(Utilities.Dessin.TypeConverters.MyBordReseauConverter)), _
	Editor(GetType(Utilities.Dessin.TypeConverters.MyBordReseauUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> Public Overrides Property Bord() As Utilities.Dessin.MyBord
		Get
			Return mTexte.Back.Bord
		End Get
		Set(ByVal value As Utilities.Dessin.MyBord)
			mTexte.Back.Bord = value
		End Set
	End Property

	''' <summary>
	''' Dessine le label fixe
	''' </summary>
	''' <param name="g"></param>
	''' <remarks></remarks>
	Public Overrides Sub Draw(ByVal g As Drawing.Graphics)
		OnDrawItem(Me)
		DrawNormal(g)
	End Sub

	''' <summary>
	''' Dessine le label fixe
	''' </summary>
	''' <param name="g"></param>
	''' <remarks></remarks>
	Sub DrawNormal(ByVal g As Drawing.Graphics)
		' Saving and restoring the Graphics state keeps any changes DrawTitre makes from affecting
		' later drawing on g.
		Dim gs As Drawing2D.GraphicsState = g.Save()
		mTexte.DrawTitre(g, CInt(Coord1.X), CInt(Coord1.Y))
		Dim sz As SizeF = Texte.GetSize
		' When an automatic position is set, Coord1 is recomputed from the visible clip after
		' drawing. Rect and later hit tests therefore use the recomputed position.
		If mTexte.mPosText <> Utilities.Dessin.MyTexte.TypePositionTexte.Libre Then
			Coord1 = mTexte.GetPositionTitre(Rectangle.Round(g.VisibleClipBounds))
		End If
		' The box is centred on Coord1 plus the offset. For example, Coord1 (200,30), offset (0,5)
		' and size 100x20 give Rect (150,25,100,20).
		Rect = New Rectangle(CInt(Coord1.X + mTexte.mOffset.X - sz.Width / 2), CInt(Coord1.Y + mTexte.mOffset.Y - sz.Height / 2), CInt(sz.Width), CInt(sz.Height))
		g.Restore(gs)
	End Sub

	''' <summary>Renvoie true si le point est au dessus du composant</summary>
	''' <param name="x">coordonnées unitaires x du point</param>
	''' <param name="y">coordonnées unitaires y du point</param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
		If IsNothing(Rect) Then Return False
		' The point is scaled by Rapport and then tested against the text box shifted by the
		' RectGraph origin. The comparisons are strict, so points exactly on the edge do not
		' count.
		x *= Rapport.X
		y *= Rapport.Y
		Dim sz As SizeF = Texte.GetSize
		If x > RectGraph.X + Coord1.X + mTexte.mOffset.X - sz.Width / 2 And _
				 x < RectGraph.X + Coord1.X + mTexte.mOffset.X + sz.Width / 2 And _
				 y > RectGraph.Y + Coord1.Y + mTexte.mOffset.Y - sz.Height / 2 And _
				 y < RectGraph.Y + Coord1.Y + mTexte.mOffset.Y + sz.Height / 2 Then
			Return True
		End If
		Return False
	End Function

	''' <summary>Récupère les propriétés de l'objet passé en paramètre</summary>
	''' <param name="It">Objet à copier</param>
	''' <remarks></remarks>
	Public Overrides Sub GetProprietesFrom(ByVal It As IGraphItem)
		' Throws InvalidCastException if It is not a MyLabelTitre.
		Dim t As MyLabelTitre = CType(It, MyLabelTitre)
		Nom = t.Nom
		mTexte = t.mTexte.Clone()
	End Sub

	''' <summary>Renvoie les instructions de dessin pour le Graph sous forme de texte</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides Function GetSyntaxe() As String
		Dim s As String = ""
		s += Me.GetSyntaxeTexte & vbCrLf
		s += GetSyntaxeBackground()
		Return s
	End Function

	''' <summary>Renvoie les instructions de dessin pour le Graph sous forme de texte</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides Function GetSyntaxeBackground() As String
		Return Texte.GetSyntaxeGRAPHTEXTEBACK("")
	End Function

	''' <summary>Renvoie les instructions de dessin pour le Graph sous forme de texte</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Function GetSyntaxeTexte() As String Implements ILabel.GetSyntaxeTexte
		Dim s As String = ""
		' ToString uses the current culture, so a value of 12.5 is written as "12,5" under a
		' French culture.
		s += "Titre X = " & Coord1.X.ToString & " Y = " & Coord1.Y.ToString & " " & Me.Texte.GetSyntaxeGRAPHTEXTE("", True) & " ;"
		Return s
	End Function

	''' <summary>Renvoie un clone de l'objet</summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides Function Clone() As Object
		' HasInit is False so the clone skips the config lookup; every field is then copied from
		' this object.
		Dim n As New MyLabelTitre(False)
		n.Nom = Me.Nom
		n.Groupe = Me.Groupe
		n.mTexte = mTexte.Clone

		n.RectCentre = RectCentre
		n.RectBas = RectBas
		n.RectGauche = RectGauche
		n.RectTitre = RectTitre

		n.Unite = Unite
		n.Coord1 = Coord1
		n.Coord2 = Coord2
		n.Min = Min
		n.Max = Max
		n.Rapport = Rapport
		n.RapportImpression = RapportImpression
		Return n
	End Function

End Class
