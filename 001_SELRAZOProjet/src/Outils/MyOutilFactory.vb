' Holds the state and behaviour shared by every tool in a project: key, label, icon, position,
' font, links to other tools and a background dictionary. Redraw loads the icon from an embedded
' resource into a square bitmap of TailleIcon pixels. Draw paints that bitmap with the label
' beneath it and stores the covered rectangle in Bounds, which IsOnOutil tests. Links are kept in
' the Fils and Peres lists and matched by key. Subclasses supply syntax, validation and Clone, and
' call CopieVers to copy the common fields; serialization saves and restores fields by name from
' one member list.
Imports Selrazo.Projet.Interfaces
Imports Selrazo.Carte
Imports Selrazo.Carte.Base

Namespace Outils

	''' <summary>
	''' Classe permettant de définir les propriétés et les méthodes communes
	''' à tous les outils du projet
	''' </summary>
	''' <remarks>Classe 'cousine' de MyOutil</remarks>
	<Serializable()> _
	Partial Public MustInherit Class MyOutilFactory
		Implements IOutil, System.Runtime.Serialization.ISerializable

#Region "Interface IOutil pays sprint"

		'Propriétés

		<NonSerialized()> <Config.Serialisation.NonSerialisable()> _
		Public Oc As MyOutils
		''' <summary>
		''' Identity of the tool; RemoveLienIn, RemoveLienOut and the loop queries find tools by
		''' comparing this key, not by reference.
		''' </summary>
		Private mCle As String
		''' <summary>
		''' Linked tools; entries are cast to IOutil when a link is removed, and Fils may also hold
		''' MyOutilBoucle entries, which the loop queries search for.
		''' </summary>
		Private mFils, mPeres As ArrayList
		Private mOutil As Declarations.TypeOutil
		Private mLabel, mMessage As String
		Private mDico As Dico.MyDicoFonds
		Private mPosition As PointF
		Private mBounds As Rectangle
		Private mIcon As Drawing.Bitmap
		Private mFichierIcon As String
		''' <summary>
		''' Side in pixels of the square icon, and also the vertical offset from Position to the top
		''' of the label in Draw.
		''' </summary>
		Private mSizeIcon As Integer
		''' <summary>
		''' Percentage from 0 to 100 that Draw turns into an alpha scale for both the icon and the
		''' label.
		''' </summary>
		Private mOpacite As Integer
		Private mFont As Font : Private mGroupeOutil As Declarations.GroupeOutil
		Private mIsCodeSent As Boolean

		Public Property FichierIcon() As String Implements IOutil.FichierIcon
			Get
				Return Me.mFichierIcon
			End Get
			Set(ByVal Value As String)
				Me.mFichierIcon = Value
			End Set
		End Property

		Public Property Opacite() As Integer Implements IOutil.Opacite
			Get
				Return Me.mOpacite
			End Get
			Set(ByVal Value As Integer)
				Me.mOpacite = Value
			End Set
		End Property

		Public Overridable Property DicoFond() As Dico.MyDicoFonds Implements IOutil.DicoFond
			Get
				Return mDico
			End Get
			Set(ByVal Value As Dico.MyDicoFonds)
				mDico = Value
			End Set
		End Property

		Public Property Groupe() As Declarations.GroupeOutil Implements IOutil.Groupe
			Get
				Return Me.mGroupeOutil
			End Get
			Set(ByVal Value As Declarations.GroupeOutil)
				Me.mGroupeOutil = Value
			End Set
		End Property

		Public Property IsCodeAlreadySent As Boolean Implements IOutil.IsCodeAlreadySent
			Get
				Return mIsCodeSent
			End Get
			Set(ByVal value As Boolean)
				mIsCodeSent = value
			End Set
		End Property

		''' <summary>
		''' Reads and writes the public field Oc, so the field and this property are always the same
		''' value.
		''' </summary>
		Public Property Parent() As MyOutils Implements IOutil.Parent
			Get
				Return Me.Oc
			End Get
			Set(ByVal Value As MyOutils)
				Me.Oc = Value
			End Set
		End Property

		Public Overridable Property Cle() As String Implements IOutil.Cle
			Get
				Return mCle
			End Get
			Set(ByVal Value As String)
				mCle = Value
			End Set
		End Property

		Public Property Outil() As Declarations.TypeOutil Implements IOutil.Outil
			Get
				Return Me.mOutil
			End Get
			Set(ByVal Value As Declarations.TypeOutil)
				Me.mOutil = Value
			End Set
		End Property

		Public Property Label() As String Implements IOutil.Label
			Get
				Return Me.mLabel
			End Get
			Set(ByVal Value As String)
				Me.mLabel = Value
			End Set
		End Property

		Public Property Fils() As ArrayList Implements IOutil.Fils
			Get
				Return Me.mFils
			End Get
			Set(ByVal Value As ArrayList)
				Me.mFils = Value
			End Set
		End Property

		Public Property Peres() As ArrayList Implements IOutil.Peres
			Get
				Return Me.mPeres
			End Get
			Set(ByVal Value As ArrayList)
				Me.mPeres = Value
			End Set
		End Property

		Public Property Position() As PointF Implements IOutil.Position
			Get
				Return mPosition
			End Get
			Set(ByVal Value As PointF)
				mPosition = Value
			End Set
		End Property

		Public Property Bounds() As Rectangle Implements IOutil.Bounds
			Get
				Return mBounds
			End Get
			Set(ByVal Value As Rectangle)
				mBounds = Value
			End Set
		End Property


		Public Property TailleIcon() As Integer Implements IOutil.TailleIcon
			Get
				Return Me.mSizeIcon
			End Get
			Set(ByVal Value As Integer)
				Me.mSizeIcon = Value
				' Changing the size reloads the icon, so the bitmap is always rebuilt at the new
				' pixel size rather than stretched at draw time.
				Redraw()
			End Set
		End Property

		Public Property Police() As Font Implements IOutil.Police
			Get
				Return Me.mFont
			End Get
			Set(ByVal value As Font)
				Me.mFont = value
			End Set
		End Property

		Public Property Message() As String Implements IOutil.Message
			Get
				Return Me.mMessage
			End Get
			Set(ByVal Value As String)
				Me.mMessage = Value
			End Set
		End Property

		''' <summary>
		''' A new tool: no link, no background, fully opaque, a 32 pixel icon and the default font
		''' until MyOutils.Add gives it the project's own.
		''' </summary>
		Protected Sub New()
			mFils = New ArrayList
			mPeres = New ArrayList
			' Created here so SetLienIN and RemoveLienIn can use the dictionary without a null
			' check.
			mDico = New Dico.MyDicoFonds
			mOpacite = 100
			mSizeIcon = 32
			mFont = Control.DefaultFont
			mLabel = ""
			mMessage = ""
		End Sub

		''' <summary>
		''' The icon centred on Position with the label under it, both at the tool's opacity;
		''' Bounds covers the two, as IsOnOutil and the links read it.
		''' </summary>
		Public Overridable Sub Draw(ByVal g As Graphics) Implements IOutil.Draw
			Dim TailleTexte As SizeF = g.MeasureString(mLabel, mFont)
			Dim Largeur As Single = Math.Max(mSizeIcon, TailleTexte.Width)
			' Width is the larger of icon and label, height is icon plus one text line; with
			' Position (100,100), a 32 pixel icon and a 50 by 13 label this gives X 75, Y 84,
			' width 50, height 45.
			mBounds = New Rectangle(CInt(mPosition.X - Largeur / 2), CInt(mPosition.Y - mSizeIcon / 2), CInt(Largeur), CInt(mSizeIcon + TailleTexte.Height))
			If mIcon IsNot Nothing Then
				Dim Attributs As New Imaging.ImageAttributes
				Dim Matrice As New Imaging.ColorMatrix
				' Matrix33 scales the alpha channel, so opacity 50 draws the icon at half its own
				' alpha.
				Matrice.Matrix33 = CSng(mOpacite / 100)
				Attributs.SetColorMatrix(Matrice)
				g.DrawImage(mIcon, New Rectangle(CInt(mPosition.X - mSizeIcon / 2), CInt(mPosition.Y - mSizeIcon / 2), mSizeIcon, mSizeIcon), 0, 0, mIcon.Width, mIcon.Height, GraphicsUnit.Pixel, Attributs)
				Attributs.Dispose()
			End If
			' Same opacity as the icon in 0 to 255 terms: 100 gives 255, 50 gives 128.
			Dim SB As New SolidBrush(Color.FromArgb(CInt(255 * mOpacite / 100), Color.Black))
			Dim SF As New StringFormat
			SF.Alignment = StringAlignment.Center
			g.DrawString(mLabel, mFont, SB, mPosition.X, mPosition.Y + mSizeIcon / 2, SF)
			SF.Dispose()
			SB.Dispose()
		End Sub

		Public Sub Redraw() Implements IOutil.Redraw

			' With no icon file nothing is loaded and any earlier bitmap stays as it was.
			If Me.mFichierIcon = "" Then Exit Sub

			Dim myNamespace As String = "Selrazo.Projet." & Me.FichierIcon
			Dim myAssembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
			' The resource name is the project prefix plus the icon name, so "Icons.start.mis"
			' becomes "Selrazo.Projet.Icons.start.mis".
			Dim Flux As System.IO.Stream = myAssembly.GetManifestResourceStream(myNamespace)

			'--- Dessin du fichier symbole
			If Me.IsFichierMIS = True Then

				Try
					Dim mis As New Utilities.Formats.MIS.MyMIS()
					mis.Lance(Flux)
					' A size of 1 or less would make an empty drawing rectangle, so no bitmap is
					' built.
					If mis.Symbol Is Nothing = False And Me.mSizeIcon > 1 Then
						' dessine le symbole au niveau du texte de l'objet
						If mIcon IsNot Nothing Then mIcon.Dispose()
						mIcon = New Bitmap(mSizeIcon, mSizeIcon, Imaging.PixelFormat.Format32bppArgb)
						Dim g As Graphics = Graphics.FromImage(mIcon)
						mis.Symbol.Draw(g, New RectangleF(0, 0, mSizeIcon - 1, mSizeIcon - 1), Drawing2D.SmoothingMode.HighQuality)
						g.Dispose()
						mis.Symbol.Dispose()
					End If
				Catch ex As Exception
				End Try

				' The MIS path ends here, so the bitmap decoding below is never tried on a MIS
				' resource.
				If Flux IsNot Nothing Then Flux.Dispose()
				Return

			End If

			'--- Dessin du fichier Symbole (bmp,gif,jpg...)
			Try
				' If the resource was not found or cannot be decoded, this throws and the catch
				' below leaves the previous icon in place.
				Dim imgTemp As Bitmap = New Bitmap(Flux)
				Dim imgNew As Bitmap = New Bitmap(imgTemp, mSizeIcon, mSizeIcon)
				If Me.mIcon IsNot Nothing Then Me.mIcon.Dispose()
				Me.mIcon = imgNew
				' The scaled copy above no longer needs the source image, so the
				' source is released here.
				imgTemp.Dispose()
				' White pixels of the scaled image become transparent, so a white icon background
				' does not hide the canvas.
				mIcon.MakeTransparent(Color.White)
			Catch ex As Exception
			End Try
			If Flux IsNot Nothing Then Flux.Dispose()

		End Sub

		Public Function IsOnOutil(ByVal x As Integer, ByVal y As Integer) As Boolean Implements IOutil.IsOnOutil

			' Uses the rectangle last set by Draw or by the Bounds setter, so a tool that has
			' never been drawn covers no point.
			Return mBounds.Contains(x, y)

		End Function


		'Methodes
		Friend Function IsFichierMIS() As Boolean
			' The extension check ignores case, so both ".mis" and ".MIS" select the symbol path
			' in Redraw.
			If Me.FichierIcon <> "" AndAlso Me.FichierIcon.ToUpper.EndsWith(".MIS") = True Then Return True
			Return False
		End Function

		''' <summary>
		''' Libere la ressource de l'outil
		''' </summary>
		Public Sub Dispose() Implements IDisposable.Dispose
			If Me.mIcon IsNot Nothing Then Me.mIcon.Dispose()
		End Sub

		''' <summary>
		''' Returns the first MyOutilBoucle among the children, or Nothing when there is none.
		''' </summary>
		Public Function getOutilBoucle() As MyOutilBoucle Implements IOutil.getOutilBoucle
			Dim i As Integer
			Dim o As Object

			For i = 0 To Me.mFils.Count - 1
				o = Me.mFils.Item(i)
				If TypeOf o Is MyOutilBoucle Then
					Return CType(Me.mFils.Item(i), MyOutilBoucle)
				End If
			Next
			Return Nothing
		End Function

		''' <summary>
		''' True when any loop among the children names this tool's key as its start.
		''' </summary>
		Public Function isLoopDebutOutil() As Boolean Implements IOutil.isLoopDebutOutil
			Dim i As Integer
			Dim o As Object

			For i = 0 To Me.mFils.Count - 1
				o = Me.mFils.Item(i)
				If TypeOf o Is MyOutilBoucle Then
					If CType(o, MyOutilBoucle).IODebut = Cle Then
						Return True
					End If
				End If
			Next
			Return False
		End Function

		''' <summary>
		''' True when any loop among the children names this tool's key as its end.
		''' </summary>
		Public Function isLoopFinOutil() As Boolean Implements IOutil.isLoopFinOutil
			Dim i As Integer
			Dim o As Object

			For i = 0 To Me.mFils.Count - 1
				o = Me.mFils.Item(i)
				If TypeOf o Is MyOutilBoucle Then
					If CType(o, MyOutilBoucle).IOFin = Cle Then
						Return True
					End If
				End If
			Next
			Return False
		End Function

		Friend Overridable Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean Implements IOutil.SetLienIN
			If Affecte = True Then
				' When the link is set, the source tool goes into the background dictionary, and
				' it lends its active background only if none is active yet.
				Me.mDico.Add(IO)
				If Me.mDico.Contains(IO.Cle) = True AndAlso Me.mDico.ActiveFond Is Nothing Then Me.mDico.ActiveFond = IO.DicoFond.ActiveFond
			End If
			Return True
		End Function

		Friend Overridable Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean Implements IOutil.SetLienOUT
			' The base class accepts every outgoing link without changing state; subclasses
			' override this to react.
			Return True
		End Function

		Friend Overridable Sub RemoveLienIn(ByVal IO As IOutil) Implements IOutil.RemoveLienIn

			' The active entry is cleared when it is the very background object of the removed
			' tool, or when its key matches that tool's key.
			If Me.mDico.ActiveFond Is IO.DicoFond.ActiveFond Then Me.mDico.ActiveCle = ""
			If Me.mDico.ActiveCle = IO.Cle Then Me.mDico.ActiveCle = ""

			' Only the first entry with the key is removed; Exit For is also required because
			' RemoveAt shifts later items while the loop bound stays fixed, which would index past
			' the end.
			For i As Integer = 0 To Me.mFils.Count - 1
				If CType(mFils(i), IOutil).Cle = IO.Cle Then
					Me.mFils.RemoveAt(i)
					Exit For
				End If
			Next
			For i As Integer = 0 To Me.mPeres.Count - 1
				If CType(mPeres(i), IOutil).Cle = IO.Cle Then
					Me.mPeres.RemoveAt(i)
					Exit For
				End If
			Next

			Me.mDico.Remove(IO, Me.Cle)
		End Sub

		Friend Overridable Sub RemoveLienOut(ByVal IO As IOutil) Implements IOutil.RemoveLienOut

			' Same removal as RemoveLienIn, but the active background entry is left untouched.
			For i As Integer = 0 To Me.mFils.Count - 1
				If CType(mFils(i), IOutil).Cle = IO.Cle Then
					Me.mFils.RemoveAt(i)
					Exit For
				End If
			Next
			For i As Integer = 0 To Me.mPeres.Count - 1
				If CType(mPeres(i), IOutil).Cle = IO.Cle Then
					Me.mPeres.RemoveAt(i)
					Exit For
				End If
			Next

			Me.mDico.Remove(IO, Me.Cle)
		End Sub

		Friend Overridable Function HasChild() As Boolean Implements IOutil.HasChild
			If Me.mFils.Count > 0 Then Return True
			Return False
		End Function

		Friend Overridable Sub SetTexteLiens() Implements IOutil.SetTexteLiens
		End Sub

		Public MustOverride Sub SetProprietes() Implements IOutil.SetProprietes
		Public MustOverride Function GetSyntaxe() As String Implements IOutil.GetSyntaxe
		Public MustOverride Function HasSyntaxe() As Boolean Implements IOutil.HasSyntaxe
		Public MustOverride Function IsValide() As Boolean Implements IOutil.IsValide
		Public MustOverride Sub CatchException() Implements IOutil.CatchException
		Public MustOverride Function Clone() As Object Implements ICloneable.Clone

		''' <summary>
		''' Gives the copy n of this tool what every Clone copies: the parent and key shared, copies of
		''' the links and of the background dictionary, the label, position, icon size, opacity, font,
		''' group and sent flag.
		''' </summary>
		Protected Function CopieVers(ByVal n As MyOutilFactory) As MyOutilFactory
			' Parent and key are shared with the copy, while the link lists and background
			' dictionary are copied so changes on one tool do not alter the other.
			n.Oc = Oc
			n.Cle = Cle
			n.Fils = CType(mFils.Clone, ArrayList)
			n.Peres = CType(mPeres.Clone, ArrayList)
			n.Label = mLabel
			n.DicoFond = CType(DicoFond.Clone, Dico.MyDicoFonds)
			n.Position = mPosition
			' Setting TailleIcon runs Redraw on the copy, which loads from the copy's own
			' FichierIcon because neither that file name nor the bitmap is copied here.
			n.TailleIcon = mSizeIcon
			n.Opacite = mOpacite
			n.Police = mFont
			n.Groupe = mGroupeOutil
			n.IsCodeAlreadySent = mIsCodeSent
			Return n
		End Function

#End Region

#Region "Interface ISerializable pays sprint"

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Defaults are set first, so any field missing from the stream or rejected below keeps
            ' its constructor value.
            Me.New()
            'Recherche des membres de la classe de base
            Dim MyType As Type = Me.GetType()
            Dim Membres As ArrayList = Data.Serialisation.MySerialiseur.GetMembresBaseType(MyType)
            'Parcourt des membres
            Dim myValue As Reflection.FieldInfo
            For Each myValue In Membres
                Try
                    ' Each field is read back by its own name and type; a missing or mismatched
                    ' entry is skipped silently.
                    myValue.SetValue(Me, info.GetValue(myValue.Name, myValue.FieldType))
                Catch ex As Exception
                End Try
            Next
        End Sub

        Public Overridable Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            'Recherche des membres de la classe de base
            Dim MyType As Type = Me.GetType()
            Dim Membres As ArrayList = Data.Serialisation.MySerialiseur.GetMembresBaseType(MyType)
            'Parcourt des membres
            Dim myValue As Reflection.FieldInfo
            For Each myValue In Membres
                ' Fields are written under their names from the same member list the deserializing
                ' constructor reads, so both sides stay in step as long as that list does.
                info.AddValue(myValue.Name, myValue.GetValue(Me))
            Next
        End Sub

#End Region


	End Class

End Namespace
