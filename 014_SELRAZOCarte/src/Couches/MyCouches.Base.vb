' Joins value data, opens and closes the layer's MSH geometry reader, sorts that MSH by a
' variable, exposes the layer table's database and queries, and clones layer settings. The class
' is itself a list of layer items, so the item-level open and close calls simply walk that list.
' OpenPTS creates the MSH reader on its first call and keeps it until ClosePTS disposes it. The
' query properties all resolve through TableSELRAZO: if it is not a database table, Database,
' DatabaseTable and Requetes all yield Nothing. Clone picks the concrete subclass from TypeParent
' with GetNewCouche, then SetCloneBase copies the settings into it.
Imports System.ComponentModel
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Diagrammes
Imports Selrazo.Carte.Couches.Rapports
Imports Selrazo.Carte.Formats.MSH
Imports Selrazo.Carte.Formes.Variables
Imports Selrazo.Data
Imports Selrazo.Data.Database
Imports Selrazo.Data.Formes.Database
Imports Selrazo.Editeur.Forms.Intervals
Imports Selrazo.Parseur
Imports Selrazo.Parseur.Formats.Algo
Imports Selrazo.Parseur.Formats.Visual
Imports Selrazo.Utilities.Dessin
Imports System.IO
Imports System.ComponentModel.Design.Serialization
Imports Selrazo.Carte.Couches.Shading
Imports Selrazo.Carte.Base.Analyse
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Carte.Base
Imports Selrazo.Utilities
Imports Selrazo.Config
Imports Selrazo.Carte.Couches.Utilitaires
Imports Selrazo.Parseur.Formats.Standards.DelimitedText
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Couches.Others
Imports System.Windows.forms
Imports Selrazo.Carte.Base.Styles
Imports Selrazo.Utilities.Drawing
Imports Selrazo.Geocodage
Imports Selrazo.Parseur.Formats.Exports
Imports Selrazo.Carte.Base.Discretisation
Imports Selrazo.Carte.TypeCarte
Imports Selrazo.Utilities.Excel
Imports Selrazo.Parseur.Formats.Standards
Imports Selrazo.Parseur.Formats
Imports Selrazo.Stat

Namespace Couches

	Partial Public MustInherit Class MyCoucheFactory
		Inherits List(Of MyCoucheItemFactory)
		Implements ICoucheMSH
		Implements IAttributable
		Implements IEtiquettable
		Implements IRequetable


#Region " Méthodes Public"

		Friend Sub OuvreValeurs()

			' Joining needs an identifier variable, so any negative IDIndex stops here before the
			' dialog is shown.
			If Me.IDIndex < 0 Then
				MsgBox("Pour joindre des données, vous devez avoir défini une variable comme identifiant pour la couche " & _
					   Me.NomCouche & ".", MsgBoxStyle.Information, "Ouverture de données")
				Exit Sub
			End If

			Dim MMT As MMTChoixValeur

			Dim DefaultID, DefautValeur As Integer

			' The table is opened only to turn the variable names chosen in the dialog into column
			' indices. It is closed again before OuvreValeur receives the file path and those
			' indices.
			Dim MySourceTable As New MyTable

			MMT = New MMTChoixValeur

			If MMT.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
				Exit Sub
			End If

			MySourceTable.Fichier = MMT.MmtOuvre1.Fichier

			Dim mpv = MySourceTable.VariablesAttributs

			DefaultID = mpv.IndiceVariable(MMT.ID)

			DefautValeur = mpv.IndiceVariable(MMT.Valeur)

			MySourceTable.CloseTable()

			Me.OuvreValeur(MMT.MmtOuvre1.Fichier, DefaultID, DefautValeur, False)

		End Sub

		Public Overridable Sub OpenPTS() Implements ICoucheMSH.OpenPTS
			' If the source file is missing, nothing is created or read and any existing MSH is
			' left as it is.
			If File.Exists(Me.mFichierSourceMSH) Then
				' The reader and its projection transform are set up only when MSH is Nothing, so
				' later calls reuse the same reader and keep its first transform.
				If Me.MSH Is Nothing Then

					Me.MSH = New MyMSH

					If Me.TypeParent <> TypeDeParent.Carte Then
						Dim HasTransforme = False
						' A transform is attached only when the parent type is not Carte, both
						' projections exist, and they are different objects. IsNot compares
						' references, so two distinct but identical projections still get a
						' transform.
						If Me.Carte.Projection IsNot Nothing AndAlso Me.Projection IsNot Nothing AndAlso Me.Projection IsNot Me.Carte.Projection Then
							Dim projmshtransform As New MyProjectionTransform
							projmshtransform.ProjectionSource = Me.mProjection
							projmshtransform.ProjectionDestination = Me.Carte.Projection
							Me.MSH.mProjectionTransform = projmshtransform
							Me.MSH.HasTransforme = True
						End If

					End If

				End If
				' This runs on every call, even when MSH already existed, and passes the layer's
				' own projection.
				Me.MSH.GetFileInfoAlaVolee(Me.mFichierSourceMSH, Me.Projection)
			End If

		End Sub

		Public Overridable Sub ClosePTS() Implements ICoucheMSH.ClosePTS
			' MSH is disposed whenever it is open, even if the source file has left the disk.
			If Me.MSH IsNot Nothing Then
				Me.MSH.Dispose()
				Me.MSH = Nothing
			End If
		End Sub

		Sub OpenPTSItems() Implements ICoucheMSH.OpenPTSItems
			Dim pt As ICoucheItemMSH
			' Each list item is opened through its ICoucheItemMSH interface. The layer's own MSH
			' is not touched here.
			For Each pt In Me
				pt.OpenPTS()
			Next

		End Sub

		Sub ClosePTSItems() Implements ICoucheMSH.ClosePTSItems
			Dim pt As ICoucheItemMSH
			For Each pt In Me
				pt.ClosePTS()
			Next

		End Sub

		Public Sub TriMSH() Implements ICoucheMSH.TriMSH

			Dim CarteProp As MMTChoixByVars

			' Both checks warn and return before any dialog opens. Sorting needs an attached table
			' and an identifier variable.
			If Me.TableSELRAZO Is Nothing Then
				LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Carte.27") & vbCrLf & LANGMESSAGES.GetStringByNumber("Carte.26"))
				Exit Sub
			End If

			If Me.IDIndex = -1 Then
				LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Carte.28") & vbCrLf & LANGMESSAGES.GetStringByNumber("Carte.26"))
				Exit Sub
			End If

			CarteProp = New MMTChoixByVars(Me.TableSELRAZO.VariablesAttributs)
			If CarteProp.ShowDialog = System.Windows.Forms.DialogResult.OK Then

				Dim selVar As String = CType(CarteProp, MMTChoixByVars).ByVars
				Dim pathfilename As String
				pathfilename = Me.CarteControl.SaveDialog_Prefixe(Me.TableSELRAZO)
				' With VB string comparison, a Nothing or an empty path both count as a cancelled
				' save and stop the sort.
				If pathfilename = Nothing Then
					LANGMESSAGES.GetAvertissement("Carte.26")
					Exit Sub
				End If

				' The overload takes the output path, the chosen variable name, the table and the
				' identifier index, and it does the actual sort.
				Me.TriMSH(pathfilename, selVar, Me.TableSELRAZO, Me.IDIndex)


			End If
		End Sub

		Public ReadOnly Property Database() As MyDatabase Implements IRequetable.Database
			Get
				' Returns a value only when TableSELRAZO is a database table; otherwise it returns
				' Nothing.
				If Me.DatabaseTable IsNot Nothing Then
					Return DatabaseTable.DataBase
				End If

				Return Nothing
			End Get
		End Property

		Public ReadOnly Property IsDatabaseTable() As Boolean Implements IRequetable.IsDatabaseTable
			Get
				Return Me.TableSELRAZO IsNot Nothing AndAlso TableSELRAZO.IsDataBaseTable
			End Get
		End Property

		Public ReadOnly Property DatabaseTable() As MyDatabaseTable Implements IRequetable.DatabaseTable
			Get
				If Me.IsDatabaseTable Then
					Return Me.TableSELRAZO.DataBaseTable
				Else
					Return Nothing
				End If
			End Get
		End Property


		Public Property Requetes() As MyDatabaseRequetes Implements IRequetable.Requetes
			Get
				If Me.Database IsNot Nothing Then
					Return Me.Database.Requetes
				End If
				Return Nothing
			End Get
			Set(ByVal Value As MyDatabaseRequetes)
				' When there is no database, the assigned value is dropped without any error.
				If Me.Database IsNot Nothing Then
					Database.Requetes = Value
				End If
			End Set
		End Property

		Public Property DonneesView As DatabaseDonneeView Implements IRequetable.DonneesView
			Get
				Return mDV
			End Get
			Set(ByVal Value As DatabaseDonneeView)
				mDV = Value
			End Set
		End Property


		Public Sub SetProprietesRequetes() Implements IRequetable.SetProprietesRequetes
			' With a database table, the query form edits its queries. Otherwise, if a plain table
			' exists and the user confirms, database properties are set for the folder that holds
			' the table file.
			If Me.DatabaseTable IsNot Nothing Then
				Dim reqfrm As New Requetes(Me.DatabaseTable, Me.Requetes)
				reqfrm.ShowDialog()

			Else
				If Me.TableSELRAZO IsNot Nothing Then
					If LANGMESSAGES.GetOkCancel("Carte.173") = DialogResult.OK Then
						Dim fi As New FileInfo(Me.TableSELRAZO.Fichier)
						DataBases.SetProprietes(fi.DirectoryName)
					End If
				End If

			End If
		End Sub

		''' <summary>
		''' Copies clones of Back, Puce and Fleche from IA. Any of these that is Nothing in IA keeps
		''' its current value here.
		''' </summary>
		Sub GetPropriteteFrom(ByVal IA As MyCoucheFactory)

			If IA.Back IsNot Nothing Then
				Me.Back = CType(IA.Back.Clone, MyBackground)
			End If

			If IA.Puce IsNot Nothing Then
				Me.Puce = CType(IA.Puce.Clone, MyPuce)
			End If

			If IA.Fleche IsNot Nothing Then
				Me.Fleche = CType(IA.Fleche.Clone, MyFleche)
			End If

		End Sub

		Public Overridable Function Clone() As MyCoucheFactory
			Dim oClone As MyCoucheFactory
			oClone = MyCoucheFactory.GetNewCouche(Me.TypeParent)
			SetCloneBase(oClone)
			Return oClone
		End Function

		''' <summary>
		''' Style objects, Graphs, Intervals, the report and Stat are cloned. Names, paths, indices,
		''' schemes and numeric settings are assigned directly.
		''' </summary>
		Public Sub SetCloneBase(ByRef oClone As MyCoucheFactory)

			If Me.Back IsNot Nothing Then
				oClone.Back = CType(Me.Back.Clone, MyBackground)
			End If
			If Me.Puce IsNot Nothing Then
				oClone.Puce = CType(Me.Puce.Clone, MyPuce)
			End If

			If Me.Fleche IsNot Nothing Then
				oClone.Fleche = CType(Me.Fleche.Clone, MyFleche)
			End If

			oClone.NomCouche = Me.NomCouche
			oClone.LabelCouche = Me.LabelCouche

			oClone.mOpacite = Me.mOpacite
			oClone.mIsCoucheVisible = Me.mIsCoucheVisible
			oClone.FichierSourceMSH = Me.FichierSourceMSH
			' The clone gets its own MyTable bound to the same file. Its Variables are rebuilt
			' from that table's attributes, then take their settings from this layer's Variables.
			If Me.TableSELRAZO IsNot Nothing Then
				oClone.TableSELRAZO = New MyTable
				oClone.TableSELRAZO.Fichier = Me.TableSELRAZO.Fichier
				' This refreshes this layer's path, library and name from the table file first, so
				' the assignments just below copy current values into the clone.
				Me.PathTableSELRAZO = Me.TableSELRAZO.Fichier
				Me.SetLibrairieEtNom()

				oClone.Variables = New Base.Variables.MyVariables
				oClone.Variables.AddImport(oClone.TableSELRAZO.VariablesAttributs)
				oClone.Variables.SetProprietes(Me.Variables)

			End If

			oClone.PathTableSELRAZO = Me.PathTableSELRAZO
			oClone.LibTableSELRAZO = Me.LibTableSELRAZO
			oClone.NomFicTableSELRAZO = Me.NomFicTableSELRAZO
			oClone.IDIndex = Me.IDIndex

			If Me.Projection IsNot Nothing Then
				oClone.Projection = Me.Projection.Clone
			End If

			' Graphs, Intervals, RapportStatistiques and Stat are cloned without a Nothing check,
			' so each must be set on the source layer. The cloned graphs are re-parented so they
			' refer to the clone, not the source.
			oClone.Graphs = CType(Me.Graphs.Clone, MyGraphs)
			oClone.Graphs.SetParentCarte(oClone)

			oClone.Intervals = CType(Me.Intervals.Clone, MyIntervals)

			oClone.ValeurIndex = Me.ValeurIndex
			oClone.SchemaDeCouleurs = Me.SchemaDeCouleurs
			oClone.SchemaDePuces = Me.SchemaDePuces
			oClone.SchemaDeBordures = Me.SchemaDeBordures
			oClone.TypeDeSchema = Me.TypeDeSchema

			oClone.ValueType = Me.ValueType
			oClone.mTypeAnalyse = Me.mTypeAnalyse
			oClone.MaxWidthObjects = Me.MaxWidthObjects
			oClone.MinWidthObjects = Me.MinWidthObjects

			oClone.RapportStatistiques = CType(Me.RapportStatistiques.Clone, MyRapportStatistiques)

			oClone.Stat = CType(Me.Stat.Clone, Base.Variables.MyStat)
		End Sub

		''' <summary>
		''' Maps each parent type to its concrete layer class; for example, Point yields MyVilles.
		''' Any value not listed returns Nothing, and Clone then passes that Nothing on to
		''' SetCloneBase.
		''' </summary>
		Public Shared Function GetNewCouche(ByVal TP As TypeDeParent) As MyCoucheFactory
			Select Case TP
				Case TypeDeParent.Carte
					Return New MyCartes(False)
				Case TypeDeParent.Cercle
					Return New MyCercles
				Case TypeDeParent.Flux
					Return New MyFlux
				Case TypeDeParent.Point
					Return New MyVilles
				Case TypeDeParent.Polygone
					Return New MyPolygones
				Case TypeDeParent.Reseau
					Return New MyReseaux

			End Select

			Return Nothing
		End Function

#End Region




	End Class

End Namespace
