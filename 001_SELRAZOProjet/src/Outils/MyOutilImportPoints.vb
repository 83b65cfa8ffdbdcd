' Imports a table of points into a .msh background file. The user picks the X and Y variables of a
' linked data source, an optional projection and the output file, and the tool turns these into
' script text. Its single data source (IODonnees, a Jointurable tool) supplies the variables and
' its own script, which GenereSyntaxe writes first. IMPORTPOINTS follows, then an optional
' COUCHEMSH block for the selectable tools linked downstream and the legend, then the scripts of
' linked map items. The resulting point layer is exposed through IDiscretisable, with TP fixed to
' Point and a layer name taken from the output file.
Imports System.Windows.Forms
Imports Selrazo.Projet.Outils
Imports Selrazo.Config

Namespace Outils

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Objet propre à MyOutilImportPoints, gestion de ses sorties cartographiques
	''' </summary>
	''' <remarks>
	''' </remarks>
	''' -----------------------------------------------------------------------------
	<Serializable()> Public Class MyOutilImportPoints
		Inherits MyOutilFactory
		Implements Projet.Interfaces.IDiscretisable

#Region " Membres "
		''' <summary>
		''' Holds either a file name inside the library mLibrOutMSH or, when no registered library
		''' matched the chosen folder, the full path of the .msh file.
		''' </summary>
		Private mFicOutMSH As String
		Private mLibrOutMSH As String
		'Variables ...
		'---------------------
		Private IODonnees As String = ""
		''' <summary>
		''' Key of the linked legend tool, whose script is written inside the COUCHEMSH block.
		''' </summary>
		Private IOLegende As String = ""
		'---------------------
		Private mArrayCarteItems As New ArrayList
		'---------------------
		Private mArraySelectionnable As New ArrayList
		'---------------------
		Private mVarX As String
		''' <summary>
		''' Names of the X and Y variables in the data source; IsValide requires both to exist
		''' there.
		''' </summary>
		Private mVarY As String
		''' <summary>
		''' Projection written as a SetProjection line; Nothing means the IMPORTPOINTS block omits
		''' it.
		''' </summary>
		Public mPr As Parseur.GeoProjections.IProjection


#End Region

#Region " Propriétés "
		Public Sub New()
			MyBase.New()

			MyClass.Outil = Declarations.TypeOutil.ImportPoints
			MyClass.Label = "Import Points"
			MyClass.FichierIcon = "NuagePoints.mis"
			MyClass.Groupe = Declarations.GroupeOutil.Discretisable
		End Sub

		Public Overrides Property Cle() As String
			Get
				Return MyBase.Cle
			End Get
			Set(ByVal value As String)
				MyBase.Cle = value
			End Set
		End Property

		Public Property TableauCarteItems() As ArrayList Implements Interfaces.IDiscretisable.TableauCarteItems
			Get
				Return mArrayCarteItems
			End Get
			Set(ByVal Value As ArrayList)
				mArrayCarteItems = Value
			End Set
		End Property
#End Region


#Region " Méthodes privées "
		''' <summary>
		''' The GetIO helpers cast whatever Parent returns for a key to the interface expected of
		''' that link.
		''' </summary>
		Private Function GetIODonnees() As Projet.Interfaces.IJointurable
			Return CType(Me.Parent(IODonnees), Projet.Interfaces.IJointurable)
		End Function

		Private Function GetIOout(ByVal Cle As String) As Projet.Interfaces.ISelectionnable
			Return CType(Me.Parent(Cle), Projet.Interfaces.ISelectionnable)
		End Function

		Private Function GetIOLegende() As Projet.Interfaces.ILegende
			Return CType(Me.Parent(IOLegende), Projet.Interfaces.ILegende)
		End Function

		Private Function GetIOCarteItem(ByVal Cle As String) As Projet.Interfaces.ICarteItem
			Return CType(Me.Parent(Cle), Projet.Interfaces.ICarteItem)
		End Function

	
		''' <summary>
		''' Requires a data source with variables and returns silently without one. The variable and
		''' projection choice is kept as soon as its dialog is confirmed, even if the save dialog
		''' that follows is cancelled.
		''' </summary>
		Public Overrides Sub SetProprietes()
			'Affiche une interface afin de modifier les propriétés de l'objet.
			Dim SF As Windows.Forms.Librairies.SaveFile
			If Not Me.Parent.CleExiste(IODonnees) Then
				'Vous devez lier une source de données à l'objet avant de
				'Modifier ses propriétés.
				Exit Sub
			End If

			Dim v As Parseur.MyVariables

			v = GetIODonnees.Variables
			If v Is Nothing Then Exit Sub

			Dim ChV As New Projet.Formes.Variables.ChoixXYID(v, mPr)

			' The current variables prefill the dialog only if they still exist in the source.
			If GetIODonnees.Variables.VariableExiste(mVarX) Then ChV.TX.Text = mVarX
			If GetIODonnees.Variables.VariableExiste(mVarY) Then ChV.TY.Text = mVarY

			If ChV.ShowDialog = DialogResult.OK Then
				mVarX = ChV.TX.Text
				mVarY = ChV.TY.Text
				If ChV.IsProj Then
                    ' A clone of the dialog's projection is stored; turning the projection off
                    ' clears mPr.
                    mPr = CType(ChV.mPr.Clone, Selrazo.Parseur.GeoProjections.IProjection)
				Else
					mPr = Nothing
				End If

				'On filtre que les fonds .msh car ipoints doit générer
				'  un fond de carte.
				SF = New Windows.Forms.Librairies.SaveFile
				SF.Filter = "Fond de carte Cynorel (*.msh)|*.msh"
				' Prefilled with FichierMSH, which resolves a library name to its file.
				SF.NomFichier = FichierMSH
				If SF.ShowDialog = DialogResult.OK Then
					mFicOutMSH = SF.FileName

					Dim R As String 'Path de la librairie.
					Dim F As String 'Nom du fichier.

					' Example: "D:\data\communes.msh" gives R "D:\data" and F "communes". If R is
					' a registered library folder, the library takes that library's name and
					' mFicOutMSH becomes "communes". Otherwise the library is cleared and
					' mFicOutMSH keeps the full path, which GenereSyntaxe later splits again.
					R = mFicOutMSH.Substring(0, mFicOutMSH.LastIndexOf("\"))
					F = mFicOutMSH.Substring(mFicOutMSH.LastIndexOf("\") + 1)
					F = F.Substring(0, F.LastIndexOf("."))
					'On définit une nouvelle librairie.
					If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(R) Then
						mLibrOutMSH = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(R)
						mFicOutMSH = F
					Else
						mLibrOutMSH = ""
					End If

					'Mise a jour du label dans l'interface.
					If mLibrOutMSH <> "" Then
						Me.Label = mLibrOutMSH & "." & mFicOutMSH
					Else
						Me.Label = F
					End If

				End If
			End If
		End Sub


		''' <summary>
		''' The order of the parts is required: the data source's script first, then the
		''' IMPORTPOINTS run that reads its table, then the COUCHEMSH selection of the new layer,
		''' then the map items.
		''' </summary>
		Public Function GenereSyntaxe() As String
			If Me.IsValide Then

				Dim Str As String = ""
				' _TEMP1 - Si librairie en sortie non valide on crée une nouvelle librairie temporaire.
				'-------------------
				str &= GetIODonnees.GetSyntaxe & vbCrLf & vbCrLf
				Dim IsNewLib As Boolean = False
				Dim Nom As String
				Dim FichMSH As String
				Dim PathNewLib As String
				' When mLibrOutMSH is not a registered library, mFicOutMSH holds a full path. A
				' temporary library _TEMP1 is declared on its folder and the file is written as
				' _TEMP1.name. Example: "D:\data\communes.msh" gives Chem D:\data and FichierMSH
				' "_TEMP1.communes"; with library MAPS and file communes, it gives
				' "MAPS.communes".
				If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(mLibrOutMSH) Then
					PathNewLib = mFicOutMSH.Substring(0, mFicOutMSH.LastIndexOf("\"))
					Nom = mFicOutMSH.Substring(mFicOutMSH.LastIndexOf("\") + 1)
					Nom = Nom.Substring(0, Nom.LastIndexOf("."))
					IsNewLib = True
					FichMSH = "_TEMP1"
					Str &= "Proc LIB ;" & vbCrLf
					Str &= "  Chem " & PathNewLib & " ;" & vbCrLf
					Str &= "  Nom _TEMP1 ;" & vbCrLf
					Str &= "Finproc ;" & vbCrLf & vbCrLf
				Else
					FichMSH = Me.mLibrOutMSH
					Nom = mFicOutMSH
				End If
				'--------------------

				Str = Str & "Proc IMPORTPOINTS ;" & vbCrLf
				Str = Str & "  NoRedraw ;" & vbCrLf
				' The input table is named as library.name, derived from the data source's file.
				Str = Str & "  Table """ & Fonctions.Get_Librairie_Dot_Nom_FromFile(GetIODonnees.FichierSELRAZO) & """ ;" & vbCrLf
				Str = Str & "  VarX " & Me.mVarX & " ;" & vbCrLf
				Str = Str & "  VarY " & Me.mVarY & " ;" & vbCrLf
				Str = Str & "  FichierMSH """ & MyCodeFonctions.SetEchappement(FichMSH & "." & Nom) & """ ;" & vbCrLf
				' The projection attributes are written with ToString on one SetProjection line.
				If Not mPr Is Nothing Then
					Str = Str & "  SetProjection Id = " & mPr.ProjID.ToString & " Unite = " & mPr.Unite.ToString & " Angle = " & mPr.AngleUnite.ToString & " Coordonnees = " & mPr.TypeCoord.ToString & " ;" & vbCrLf
				End If
				Str = Str & "Finproc ;" & vbCrLf & vbCrLf

				' The temporary library is erased right after the import, so later blocks cannot
				' refer to _TEMP1.
				If IsNewLib Then
					Str &= "Proc LIB ;" & vbCrLf
					Str &= "  Nom _TEMP1 ;" & vbCrLf
					Str &= "  Efface ;" & vbCrLf
					Str &= "Finproc ;" & vbCrLf & vbCrLf
				End If

				Dim i As Integer
				' COUCHEMSH selects the new point layer by NomCouche and hosts each linked
				' selectable tool's script. Keys no longer present in Parent are skipped. The
				' legend is written only inside this block, so a legend with no selectable output
				' produces nothing.
				If mArraySelectionnable.Count > 0 Then
					Str &= "Proc COUCHEMSH ;" & vbCrLf
					Str &= "  NoRedraw ;" & vbCrLf
					Str &= "  Select " & Me.TP.ToString & " = """ & Me.NomCouche & """ ;" & vbCrLf
					For i = 0 To mArraySelectionnable.Count - 1
						If Me.Parent.CleExiste(CType(mArraySelectionnable(i), String)) Then
							Str &= GetIOout(CType(mArraySelectionnable(i), String)).GenereSyntaxe
						End If
					Next
					If Me.Parent.CleExiste(IOLegende) Then
						Str &= GetIOLegende.GetSyntaxe
					End If
					Str &= "Finproc ;" & vbCrLf & vbCrLf
				End If

				Dim cpi As Projet.Interfaces.ICarteItem

				' Map items are resolved again through Parent by their key.
				For i = 0 To mArrayCarteItems.Count - 1
					cpi = GetIOCarteItem(CType(mArrayCarteItems(i), Projet.Interfaces.IOutil).Cle)
					Str &= cpi.GetSyntaxe
				Next

				Return Str
			Else
				Return ""
			End If
		End Function

		Public Overrides Function HasSyntaxe() As Boolean
			If IsValide() Then Return True
			Return False
		End Function

		''' <summary>
		''' Checks in order: a data source is linked, its variables exist, the X and Y variables are
		''' found, and an output file is set. A blank library name is accepted for the full-path
		''' case, while a named library must be registered.
		''' </summary>
		Public Overrides Function IsValide() As Boolean
			'Valide s'il existe un dossier d'extraction et si un objet carte
			' est associé.
			If Me.Parent.CleExiste(IODonnees) Then
				If Not GetIODonnees.Variables Is Nothing Then
					If GetIODonnees.Variables.VariableExiste(mVarX) Then
						If GetIODonnees.Variables.VariableExiste(mVarY) Then
							If mFicOutMSH <> "" Then
								If mLibrOutMSH <> "" Then
									If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(mLibrOutMSH) = False Then
										Return False
									End If
								End If
								Return True
							End If
						End If
					End If
				End If
			End If

			Return False
		End Function


		''' <summary>
		''' Throws on the first failing condition, in the order IsValide tests them, with a message
		''' naming the missing variable or library.
		''' </summary>
		Public Overrides Sub CatchException()
			If Not Me.Parent.CleExiste(IODonnees) Then Throw New MyTransformerException("Aucune source de données n'est reliée à l'objet.", Me)
			If GetIODonnees.Variables Is Nothing Then Throw New MyTransformerException("Les propriétés de la source de données ne sont pas définies.", Me)
			If Not GetIODonnees.Variables.VariableExiste(mVarX) Then Throw New MyTransformerException("La variable " & mVarX & " n'appartient pas à la source de données.", Me)
			If Not GetIODonnees.Variables.VariableExiste(mVarY) Then Throw New MyTransformerException("La variable " & mVarY & " n'appartient pas à la source de données.", Me)

			If mFicOutMSH = "" Then Throw New MyTransformerException("Aucun fichier de sortie n'est spécifié pour l'objet.", Me)
			If mLibrOutMSH <> "" Then
				If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(mLibrOutMSH) = False Then
					Throw New MyTransformerException("La librairie " & mLibrOutMSH & " n'existe pas.", Me)
				End If
			End If
		End Sub


#End Region

#Region "transfert de données"
		''' <summary>
		''' With Affecte False, the function only tests whether the link would be accepted. It
		''' accepts one Jointurable source, map items without duplicates, and one legend. Only the
		''' source link also goes to MyBase.SetLienIN. Refused and duplicate cases reach the final
		''' Return False.
		''' </summary>
		Friend Overrides Function SetLienIN(ByVal IO As Projet.Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
			If IO.Groupe = Declarations.GroupeOutil.Jointurable Then
				'Test si n'est pas déjà lié.
				If Not Me.Parent.CleExiste(IODonnees) Then
					If Affecte Then
						IODonnees = IO.Cle
						MyBase.SetLienIN(IO, True)
					End If
					' A MyOutilGeocodage source fixes the variables to LONGITUDE and LATITUDE,
					' overwriting any earlier choice.
					If TypeOf (Me.GetIODonnees) Is MyOutilGeocodage Then
						mVarX = "LONGITUDE"
						mVarY = "LATITUDE"
					End If
					Return True
				Else
					Return False
				End If
			ElseIf IO.Groupe = Declarations.GroupeOutil.CarteItem Then
				If Not mArrayCarteItems.Contains(IO) Then
					If Affecte Then mArrayCarteItems.Add(IO)
					Return True
				End If
			ElseIf IO.Groupe = Declarations.GroupeOutil.LegendeCouche Then
				If Not Me.Parent.CleExiste(IOLegende) Then
					If Affecte Then IOLegende = IO.Cle
					Return True
				End If
			End If

			Return False
		End Function

		''' <summary>
		''' Selectable outputs are stored by key, without duplicates, and reported to
		''' MyBase.SetLienOUT. A duplicate falls off the end of the function, which VB returns as
		''' False. Discretisable outputs are accepted without being stored.
		''' </summary>
		Friend Overrides Function SetLienOUT(ByVal IO As Projet.Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
			If IO.Groupe = Declarations.GroupeOutil.Selectionnable Then
				'Test si n'est pas déjà lié.
				If Not mArraySelectionnable.Contains(IO.Cle) Then
					If Affecte Then
						mArraySelectionnable.Add(IO.Cle)
						MyBase.SetLienOUT(IO, True)
					End If
					Return True
				End If
			ElseIf IO.Groupe = Declarations.GroupeOutil.Discretisable Then
				Return True
			Else
				Return False
			End If
		End Function

		''' <summary>
		''' Removal follows the group of the link. The data source and legend keys are cleared
		''' whenever such a link exists, while map items and selectable keys are removed only if IO
		''' is in the list.
		''' </summary>
		Friend Overrides Sub RemoveLienIn(ByVal IO As Projet.Interfaces.IOutil)
			If IO.Groupe = Declarations.GroupeOutil.Jointurable AndAlso Me.Parent.CleExiste(IODonnees) Then
				MyBase.RemoveLienIn(IO)
				IODonnees = ""
			End If
			If IO.Groupe = Declarations.GroupeOutil.CarteItem AndAlso Me.mArrayCarteItems.Contains(IO) Then
				MyBase.RemoveLienIn(IO)
				mArrayCarteItems.Remove(IO)
			End If
			If IO.Groupe = Declarations.GroupeOutil.Selectionnable AndAlso Me.mArraySelectionnable.Contains(IO.Cle) Then
				MyBase.RemoveLienIn(IO)
				mArraySelectionnable.Remove(IO.Cle)
			End If

			If IO.Groupe = Declarations.GroupeOutil.LegendeCouche AndAlso Me.Parent.CleExiste(IOLegende) Then
				MyBase.RemoveLienIn(IO)
				IOLegende = ""
			End If

		End Sub

		''' <summary>
		''' Mirrors RemoveLienIn, calling MyBase.RemoveLienOut instead.
		''' </summary>
		Friend Overrides Sub RemoveLienOut(ByVal IO As Projet.Interfaces.IOutil)
			If IO.Groupe = Declarations.GroupeOutil.Jointurable AndAlso Me.Parent.CleExiste(IODonnees) Then
				MyBase.RemoveLienOut(IO)
				IODonnees = ""
			End If
			If IO.Groupe = Declarations.GroupeOutil.CarteItem AndAlso Me.mArrayCarteItems.Contains(IO) Then
				MyBase.RemoveLienOut(IO)
				mArrayCarteItems.Remove(IO)
			End If
			If IO.Groupe = Declarations.GroupeOutil.Selectionnable AndAlso Me.mArraySelectionnable.Contains(IO.Cle) Then
				MyBase.RemoveLienOut(IO)
				mArraySelectionnable.Remove(IO.Cle)
			End If

			If IO.Groupe = Declarations.GroupeOutil.LegendeCouche AndAlso Me.Parent.CleExiste(IOLegende) Then
				MyBase.RemoveLienOut(IO)
				IOLegende = ""
			End If

		End Sub


#End Region

		Public Overrides Property DicoFond() As Projet.Dico.MyDicoFonds
			Get
				Return MyBase.DicoFond
			End Get
			Set(ByVal Value As Projet.Dico.MyDicoFonds)
				MyBase.DicoFond = Value
			End Set
		End Property

		''' <summary>
		''' With a library, RenvoiFichier resolves "LIB.name" with the .msh extension; without one,
		''' mFicOutMSH is returned as stored, which is a full path. The setter writes mFicOutMSH
		''' directly and leaves the library unchanged.
		''' </summary>
		Public Property FichierMSH() As String Implements Interfaces.IDiscretisable.FichierMSH
			Get
				If mLibrOutMSH <> "" Then
					Return Fonctions.RenvoiFichier(mLibrOutMSH & "." & mFicOutMSH, ".msh", False)
				End If
				Return mFicOutMSH
			End Get
			Set(ByVal Value As String)
				mFicOutMSH = Value
			End Set
		End Property

		''' <summary>
		''' Same once-only rule: IsCodeAlreadySent makes later calls return an empty string.
		''' </summary>
		Public Overrides Function GetSyntaxe() As String Implements Interfaces.IDiscretisable.GetSyntaxe
			If Me.IsValide() AndAlso Not IsCodeAlreadySent Then
				IsCodeAlreadySent = True
				Return GenereSyntaxe()
			End If
			Return ""
		End Function

		Public Property Identifiant() As String Implements Interfaces.IDiscretisable.Identifiant
			Get
				Return ""
			End Get
			Set(ByVal Value As String)
				'RAS
			End Set
		End Property

		''' <summary>
		''' The layer name is the output file name without its folder or extension, in upper case:
		''' "D:\data\communes.msh" gives "COMMUNES". The getter returns Nothing while the tool is
		''' invalid.
		''' </summary>
		Public Property NomCouche() As String Implements Interfaces.IDiscretisable.NomCouche
			Get
				If IsValide() Then
					Dim Nom As String = FichierMSH.Substring(FichierMSH.LastIndexOf("\") + 1)
					Nom = Nom.Substring(0, Nom.LastIndexOf("."))
					Return Nom.ToUpper
				End If
				Return Nothing
			End Get
			Set(ByVal Value As String)
				'RAS
			End Set
		End Property

		''' <summary>
		''' Imported layers are always point layers, and COUCHEMSH uses this value in its Select
		''' line.
		''' </summary>
		Public Property TP() As Selrazo.Carte.Fonctions.TypeDeParent Implements Interfaces.IDiscretisable.TP
			Get
				Return Carte.Fonctions.TypeDeParent.Point
			End Get
			Set(ByVal Value As Carte.Fonctions.TypeDeParent)
				'RAS
			End Set
		End Property

		Public Property Variables() As Parseur.MyVariables Implements Interfaces.IDiscretisable.Variables
			Get
				If Me.Parent.CleExiste(IODonnees) Then
					Return GetIODonnees.Variables
				End If
				Return Nothing
			End Get
			Set(ByVal Value As Parseur.MyVariables)
				'RAS
			End Set
		End Property

#Region "Serialisation"
		''' <summary>
		''' Restores the fields listed by MySerialiseur.GetMembres by name. Fields missing from the
		''' stream are skipped and keep their initializer values.
		''' </summary>
		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
			Dim type As Type = Me.GetType
			Dim al As ArrayList = Config.Serialisation.MySerialiseur.GetMembres(type)
			For Each fi As System.Reflection.FieldInfo In al
				Try
					fi.SetValue(Me, info.GetValue(fi.Name, fi.FieldType))
				Catch ex As Exception
				End Try
			Next
		End Sub

		''' <summary>
		''' Writes the fields listed by MySerialiseur.GetMembres by name, after the base data.
		''' </summary>
		Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.GetObjectData(info, context)

			Dim type As Type = Me.GetType
			Dim al As ArrayList = Config.Serialisation.MySerialiseur.GetMembres(type)
			For Each fi As System.Reflection.FieldInfo In al
				info.AddValue(fi.Name, fi.GetValue(Me))
			Next

		End Sub
#End Region

		''' <summary>
		''' The clone shares the parent and the key; its lists, links and background dictionary are
		''' copies.
		''' </summary>
		Public Overrides Function Clone() As Object
			Dim n As New MyOutilImportPoints
			n.mFicOutMSH = mFicOutMSH
			n.mLibrOutMSH = mLibrOutMSH
			n.IODonnees = IODonnees
			n.IOLegende = IOLegende
			' Both lists are shallow copies. mPr is assigned, not cloned, so the original and the
			' clone refer to the same projection object until SetProprietes stores a new one.
			n.mArrayCarteItems = CType(mArrayCarteItems.Clone, ArrayList)
			n.mArraySelectionnable = CType(mArraySelectionnable.Clone, ArrayList)
			n.mVarX = mVarX
			n.mVarY = mVarY
			n.mPr = mPr
			Return CopieVers(n)
		End Function

	End Class
End Namespace
