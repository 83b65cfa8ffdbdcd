' Menu actions of the map user control that create, import, save, transform and delete layers on
' the current map held in mCarte. Most actions stop or warn when mCarte is Nothing. Many read the
' selected group's type and name from mPanelDC.ListeGroupe and mPanelDC.NomGroupe, open a dialog
' or editor form that does the work, and then invalidate P to repaint. OuvrePositionsVillesCercles
' imports a point table into a new circle or point layer, saves it as MSH and binds its companion
' table. SupprimeSelectedZone removes the selected zones and, when asked, rewrites the MSH and the
' table, then calls DecaleIndexPositionDansFichier so the remaining items' file positions match
' the table rows that are left.
Option Strict Off
Option Explicit On 

Imports System.IO
Imports Microsoft.Win32.Registry
Imports Selrazo.Utilities
Imports Selrazo.Windows.Forms
Imports Selrazo.Geocodage.Liens
Imports Selrazo.Config.Déclarations
Imports Selrazo.Carte.Fonctions
Imports Selrazo.Carte.Principales

#Region "CONTROL CARTE"

Partial Public Class CartesControl
	Inherits UserControl
	Implements Selrazo.Carte.Base.Divers.ICarteControl

#Region "Declarations"

#Region "Dessin"

#End Region

#End Region

#Region "Events"

#End Region

#Region "Propriétés"

#End Region

#Region "MENU"

#Region "MENU CREATION COUCHES"

#Region "GROUPES VILLES"

	''' <summary>
	''' Builds a new circle layer (IsCercle) or point layer from a table of coordinates, saves it to
	''' PathMSH and returns it. The rows are read from a temporary copy that holds an added ID
	''' column, so the layer's identifiers and IDIndex refer to that copy. The copy is then
	''' published next to the MSH file under the same base name.
	''' </summary>
	Function OuvrePositionsVillesCercles(ByVal Path As String, ByVal PathMSH As String, ByVal VarX As String, ByVal VarY As String, ByVal Pr As Parseur.GeoProjections.IProjection, ByVal IsCercle As Boolean,
	 ByVal VarRayon As String, ByVal DefaultRayon As Double, ByVal Redessine As Boolean) As Couches.MyCoucheFactory

		Dim IX, IY, IID, IRAY As Integer

		Dim Var As Parseur.MyVariables
		Dim T As Data.MyTable
		Dim Mcerc As Couches.MyCercles
		Dim Mvil As Couches.MyVilles

		Dim lign() As String
		Dim X, Y, R As Double
		Dim IDFIC As String

		Dim Pointprojectif As Parseur.GeoProjections.MyTriPoint

		Dim i As Integer

		Dim PTransformer As Parseur.GeoProjections.MyProjectionTransform

		Dim Ob As Couches.MyCoucheFactory
		Dim NomIDVar As String, NomGroupe As String

		' A transformer is built only when both the source projection and the map projection are
		' set; otherwise coordinates are kept exactly as read.
		If Not Pr Is Nothing And Not mCarte.Projection Is Nothing Then
			PTransformer = New Parseur.GeoProjections.MyProjectionTransform()
			PTransformer.ProjectionSource = Pr
			PTransformer.ProjectionDestination = mCarte.Projection
		End If

		' The copy overwrites any earlier TEMP.ImportPoints file. The ID column created below is
		' looked up in this copy, not in the source file.
		File.Copy(Path, Config.Fonctions.RenvoiFichier("TEMP.ImportPoints", ".selrazo", False), True)

		T = New Data.MyTable()
		T.Fichier = Path
		Var = T.VariablesAttributs()
		IX = Var.IndiceVariable(VarX)
		IY = Var.IndiceVariable(VarY)
		' IRAY keeps its default of 0 for point layers; it is only read in the circle branch.
		If IsCercle Then
			IRAY = Var.IndiceVariable(VarRayon)
		End If
		' CreateIDVar runs between SetHandle and RemoveHandle for this control, so the pair must
		' stay around the call.
		Base.MyFichier.SetHandle(Me)
		NomIDVar = Base.MyFichier.CreateIDVar(T.Fichier, "TEMP.ImportPoints", "ID")
		Base.MyFichier.RemoveHandle(Me)

		T.CloseTable()
		' The table is reopened on the temporary copy so that IID is the index of the generated ID
		' column in that file.
		T.Fichier = Config.Fonctions.RenvoiFichier("TEMP.ImportPoints", ".selrazo", False)
		Var = T.VariablesAttributs()
		IID = Var.IndiceVariable(NomIDVar)

		' The group name is the upper-cased MSH file name: "pts.msh" gives "PTS". If that name is
		' taken, "PTS0", "PTS1", and so on are tried, each built from the base name rather than
		' appended to the previous try.
		NomGroupe = System.IO.Path.GetFileNameWithoutExtension(PathMSH).ToUpper()
		Dim Nom As String
		Nom = NomGroupe
		Dim num As Integer
		num = 0
		Do While mCarte.mListeCouches.CleExiste(NomGroupe)
			NomGroupe = Nom & num.ToString
			num += 1
		Loop

		' The empty layer is registered under its unique name before any item is added.
		If IsCercle Then
			Mcerc = New Couches.MyCercles()
			mCarte.mListeCouches.Add(NomGroupe, Mcerc)
		Else
			Mvil = New Couches.MyVilles()
			mCarte.mListeCouches.Add(NomGroupe, Mvil)
		End If

		' Rows are numbered from 1 to T.N. A row whose coordinate or radius text does not convert,
		' or whose columns are too few, raises an exception and is left out of the layer.
		For i = 1 To T.N

			lign = T.RecupLigneTexte(i)
			Try

				' CDbl follows the current culture, so the decimal separator in the file must
				' match it.
				X = CDbl(lign(IX))
				Y = CDbl(lign(IY))

				If Not PTransformer Is Nothing Then
					Pointprojectif = New Parseur.GeoProjections.MyTriPoint(X, Y)
					Pointprojectif = PTransformer.Transform(Pointprojectif)
					X = Pointprojectif.X
					Y = Pointprojectif.Y
				End If

				IDFIC = lign(IID)

				If IsCercle Then

					Dim C As Couches.MyCercle
					C = New Couches.MyCercle()
					C.IsDessine = True
					C.Parent = Mcerc
					C.Identifiant = IDFIC
					C.Coord = New Parseur.GeoProjections.MyTriPoint(X, Y)
					' A negative radius index makes every circle use DefaultRayon. Otherwise the
					' radius text is converted implicitly, which Option Strict Off allows.
					If IRAY > -1 Then
						R = lign(IRAY)
						C.SetRayon(R)
					Else
						C.SetRayon(DefaultRayon)
					End If
					Mcerc.Add(C)

				Else

					Dim C As Couches.MyVille

					C = New Couches.MyVille()
					C.IsDessine = True
					C.Parent = Mvil
					C.Identifiant = IDFIC
					C.Coord = New Parseur.GeoProjections.MyTriPoint(X, Y)
					Mvil.Add(C)

				End If

			Catch Ex As Exception

			End Try

		Next

		T.CloseTable()

		' The parent map is set before SauverMSH is called.
		If IsCercle Then
			Mcerc.SetParentCarte(mCarte)
			Mcerc.SauverMSH(PathMSH)
		Else
			Mvil.SetParentCarte(mCarte)
			Mvil.SauverMSH(PathMSH)
		End If

		' The companion table is named after the MSH file with its extension swapped, e.g.
		' "pts.msh" gives "pts.selrazo". PathMSH must contain a dot, or Substring throws.
		RaiseEvent CopieFicSansDecomp("TEMP.ImportPoints", PathMSH.Substring(0, PathMSH.LastIndexOf(".")) + ".selrazo", "")

		If IsCercle Then
			Ob = Mcerc
		Else
			Ob = Mvil
		End If

		' The spatial index is rebuilt once, after every row has been added and before any redraw.
		Ob.ReBuildSpatialIndex()

		' The layer's table points at the published copy. IDIndex takes the ID column index found
		' in the temporary file, which has the same layout.
		Ob.TableSELRAZO = New Data.MyTable()
		Ob.TableSELRAZO.Fichier = PathMSH.Substring(0, PathMSH.LastIndexOf(".")) + ".selrazo"
		Ob.TableSELRAZO.CloseTable()
		Ob.IDIndex = IID

		' The panel is set to the new layer's type and name, so the actions in this file that read
		' ListeGroupe and NomGroupe then act on it.
		mPanelDC.ListeGroupe.Text = CType(Ob.TypeParent, Fonctions.TypeDeParent).ToString
		mPanelDC.NomGroupe.Text = Ob.NomCouche
		DataBind(False)

		' The order is: redraw the layer's own image, recompose the final bitmap, then repaint the
		' control.
		If Redessine Then
			Ob.ReDrawIA()
			mCarte.RedrawBMPFinal()
			P.Invalidate()
		End If

		Return Ob

	End Function

	''' <summary>
	''' Opens the point editor as a modeless window, with its Compile event wired to onCompile, or
	''' warns when no map is loaded.
	''' </summary>
	Function DessinGestionVilles()
		If Not mCarte Is Nothing Then
			DVilles = New Formes.Dessin.Points.DessinVilles(AppliForm)
			AddHandler DVilles.Compile, AddressOf onCompile
			DVilles.SetCarteControl(Me)
			DVilles.Show()
		Else
			LANGMESSAGES.GetAvertissement("Carte.42")
		End If
	End Function

#End Region

	''' <summary>
	''' Only Carte and Polygone layers qualify. The dialog supplies the variable from ListVar, and a
	''' Dorling cartogram is run only on OK. The repaint happens after either answer.
	''' </summary>
	Sub Cartogram()
		If mCarte Is Nothing Then Exit Sub
		Dim F As Formes.Transformations.MyCartogram
		Dim C As Couches.MyCoucheFactory = GetCoucheFactorySelected()
		If C Is Nothing Then Exit Sub
		If C.TypeParent <> TypeDeParent.Carte And C.TypeParent <> TypeDeParent.Polygone Then Exit Sub
		F = New Formes.Transformations.MyCartogram(Me, C)
		If F.ShowDialog() = DialogResult.OK Then
			Dim Tr As New MyCartogram(Me, C, F.ListVar.Text, MyCartogram.TypeCartogramme.Dorling)
			Tr.Execute()
		End If
		P.Invalidate()
	End Sub

	''' <summary>
	''' The dialog does the simplification itself; this method only repaints when it closes with OK.
	''' </summary>
	Sub DouglasPeuker()
		If mCarte Is Nothing Then Exit Sub
		Dim F As Formes.Transformations.MyDouglasPeuker
		F = New Formes.Transformations.MyDouglasPeuker(Me)
		If F.ShowDialog() = DialogResult.OK Then
			P.Invalidate()
		End If
	End Sub

	''' <summary>
	''' Only a Point group opens the Voronoi dialog, found in mCarte.Points under the name in the
	''' panel. Enum.Parse raises an exception if the panel text is not a TypeDeParent member name.
	''' </summary>
	Sub Voronoi()
		If mCarte Is Nothing Then Exit Sub
		Dim S As TypeDeParent
		Dim Groupe As String
		Dim GroupeP As Couches.MyVilles
		Dim ProprDiv As Formes.Transformations.MyVoronoi
		S = [Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text)
		Select Case S
			Case TypeDeParent.Point
				Groupe = mPanelDC.NomGroupe.Text
				GroupeP = mCarte.Points.Item(Groupe)
				If Not GroupeP Is Nothing Then
					ProprDiv = New Formes.Transformations.MyVoronoi(Me, GroupeP)
					If ProprDiv.ShowDialog() = DialogResult.OK Then
						P.Invalidate()
					End If
				End If
			Case Else
				LANGMESSAGES.GetAvertissement("Carte.43")
		End Select
	End Sub

#Region "GROUPE POLYGONES"

	''' <summary>
	''' Three steps: a naming dialog that receives the existing layers, a properties dialog whose
	''' temporary mPolys is disposed once its properties are copied, then registration under the
	''' chosen name and a modeless identifier editor on the layer fetched back by that name.
	''' </summary>
	Sub CreerCouchePolygones()
		If mCarte Is Nothing Then Exit Sub
		Dim D As Formes.Dessin.Polygones.AddGroupe
		Dim Pol As Couches.MyPolygones
		Dim Dpr As Formes.Dessin.Polygones.DessinPolygonesProprietes
		Dim Dpg As Formes.Dessin.Polygones.DessinPolygonesIdentifiant
		D = New Formes.Dessin.Polygones.AddGroupe(mCarte.mListeCouches)
		If D.ShowDialog() = DialogResult.OK Then
			Pol = New Couches.MyPolygones()
			Dpr = New Formes.Dessin.Polygones.DessinPolygonesProprietes(mCarte, Pol)
			If Dpr.ShowDialog() = DialogResult.OK Then
				Pol.GetProprietesFromPolygones(Dpr.mPolys)
				Dpr.mPolys.Dispose()
				Pol.SetParentCarte(mCarte)
				mCarte.mListeCouches.Add(D.NomGR.Text, Pol)
				Dpg = New Formes.Dessin.Polygones.DessinPolygonesIdentifiant(Nothing, AppliForm, Me, CType(mCarte.Polygones.Item(D.NomGR.Text), Couches.MyPolygones))
				Dpg.Show()
			End If
		End If
	End Sub

	''' <summary>
	''' Reuses the open polygon editor, or creates a hidden one. The group name is read before Show
	''' and written back after it, so the save uses the group that was selected. The editor is
	''' closed in both cases.
	''' </summary>
	Sub EnregistrerGroupePolygonesSelectionne()
		If mCarte Is Nothing Then Exit Sub
		Dim S As Fonctions.TypeDeParent
		Dim Groupe As String
		S = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
		Select Case S
			Case TypeDeParent.Polygone
				If DPolys Is Nothing Then
					Groupe = mPanelDC.NomGroupe.Text
					DPolys = New Formes.Dessin.Polygones.DessinPolygones(AppliForm, Me)
					DPolys.Show()
					DPolys.Visible = False
					mPanelDC.NomGroupe.Text = Groupe
				End If
				DPolys.EnregistrerPolysGroupeSous(mPanelDC.NomGroupe.Text)
				DPolys.Close()
			Case Else
				If mCarte.Polygones.Count > 0 Then
					LANGMESSAGES.GetAvertissement("Carte.6")
				Else
					LANGMESSAGES.GetAvertissement("Carte.6")
				End If
		End Select
	End Sub

	''' <summary>
	''' Same pattern as the save above, but the editor loads values into the selected polygon group.
	''' </summary>
	Sub OuvreValeursPolygonesGroupeSelectionne()
		If mCarte Is Nothing Then Exit Sub
		Dim S As Fonctions.TypeDeParent
		Dim Groupe As String
		S = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
		Select Case S
			Case TypeDeParent.Polygone
				If DPolys Is Nothing Then
					Groupe = mPanelDC.NomGroupe.Text
					DPolys = New Formes.Dessin.Polygones.DessinPolygones(AppliForm, Me)
					DPolys.Show()
					DPolys.Visible = False
					mPanelDC.NomGroupe.Text = Groupe
				End If
				DPolys.OuvreValeursPolys(mPanelDC.NomGroupe.Text)
				DPolys.Close()
			Case Else
				If mCarte.Polygones.Count > 0 Then
					LANGMESSAGES.GetAvertissement("Carte.6")
				Else
					LANGMESSAGES.GetAvertissement("Carte.6")
				End If
		End Select
	End Sub

	''' <summary>
	''' Does nothing without polygon layers. Otherwise it writes every layer of type Polygone with
	''' the map's projection and original bounds. Progress goes to onInfoLog, and an exception's
	''' message is shown as a warning.
	''' </summary>
	Sub SauverPolygonesMSH(ByVal Path As String)
		If mCarte Is Nothing Then Exit Sub
		If mCarte.Polygones.Count = 0 Then Exit Sub
		Dim MsHtoSELRAZO As New Formats.MSH.MyMIGtoMSH
		AddHandler MsHtoSELRAZO.Infolog, AddressOf onInfoLog
		Try
			MsHtoSELRAZO.Save(Path, mCarte.mListeCouches, mCarte.Projection, mCarte.OrigineBounds, TypeDeParent.Polygone)
		Catch ex As Exception
			LANGMESSAGES.GetAvertissement(ex.Message)
		End Try
	End Sub

	''' <summary>
	''' The editor is kept in DPolys, which the group save and open actions reuse.
	''' </summary>
	Function DessinPolygones()
		If mCarte Is Nothing Then
			LANGMESSAGES.GetAvertissement("Carte.1")
		Else
			DPolys = New Formes.Dessin.Polygones.DessinPolygones(AppliForm, Me)
			DPolys.Show()
		End If
	End Function

#End Region

#Region "GROUPE CERCLES"

	''' <summary>
	''' Same three steps as CreerCouchePolygones. Here the identifier editor takes the layer
	''' straight from mListeCouches.
	''' </summary>
	Sub CreerCoucheCercles()
		If mCarte Is Nothing Then Exit Sub
		Dim D As Formes.Dessin.Cercles.AddGroupe
		Dim Cercl As Couches.MyCercles
		Dim Dpr As Formes.Dessin.Cercles.DessinCerclesProprietes
		Dim Dcg As Formes.Dessin.Cercles.DessinCerclesIdentifiant
		D = New Formes.Dessin.Cercles.AddGroupe(mCarte.mListeCouches)
		If D.ShowDialog() = DialogResult.OK Then
			Cercl = New Couches.MyCercles()
			Dpr = New Formes.Dessin.Cercles.DessinCerclesProprietes(mCarte, Cercl)
			If Dpr.ShowDialog() = DialogResult.OK Then
				Cercl.GetProprietesFromCercles(Dpr.mCercles)
				Dpr.mCercles.Dispose()
				Cercl.SetParentCarte(mCarte)
				mCarte.mListeCouches.Add(D.NomGR.Text, Cercl)
				Dcg = New Formes.Dessin.Cercles.DessinCerclesIdentifiant(Nothing, AppliForm, Me, mCarte.mListeCouches(D.NomGR.Text))
				Dcg.Show()
			End If
		End If
	End Sub

	''' <summary>
	''' With a selection, the radius dialog receives the file indexes of the selected circles.
	''' Without one, it receives the whole layer. Either way the dialog applies the change itself.
	''' </summary>
	Sub RayonCercles()
		Dim C As Couches.MyCoucheFactory = GetCoucheFactorySelected()
		If C Is Nothing Then Exit Sub
		Select Case C.TypeParent
			Case TypeDeParent.Cercle
				If C.SelectedIDs.Count > 0 Then
					Dim ListFichIndex As ArrayList = C.GetArrayFichierIndexSelection
					Dim f As New Formes.Dessin.Cercles.ChoixRayonCercles(Me, C, ListFichIndex)
					If f.ShowDialog() = DialogResult.OK Then
					End If
				Else
					Dim f As New Formes.Dessin.Cercles.ChoixRayonCercles(Me, C)
					If f.ShowDialog() = DialogResult.OK Then
					End If
				End If
			Case Else
				If mCarte.Cercles.Count > 0 Then
					LANGMESSAGES.GetAvertissement("Carte.6")
				Else
					LANGMESSAGES.GetAvertissement("Carte.6")
				End If
		End Select

	End Sub

	''' <summary>
	''' Circle counterpart of the polygon group save, using DCercles with the same name
	''' save-and-restore around Show.
	''' </summary>
	Sub EnregistrerGroupeCerclesSelectionne()
		If mCarte Is Nothing Then Exit Sub
		Dim S As TypeDeParent
		Dim Groupe As String
		S = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
		Select Case S
			Case TypeDeParent.Cercle
				If DCercles Is Nothing Then
					Groupe = mPanelDC.NomGroupe.Text
					DCercles = New Formes.Dessin.Cercles.DessinCercles(AppliForm, Me)
					DCercles.Show()
					DCercles.Visible = False
					mPanelDC.NomGroupe.Text = Groupe
				End If
				DCercles.EnregistrerCerclesGroupeSous(mPanelDC.NomGroupe.Text)
				DCercles.Close()
			Case Else
				If mCarte.Cercles.Count > 0 Then
					LANGMESSAGES.GetAvertissement("Carte.6")
				Else
					LANGMESSAGES.GetAvertissement("Carte.6")
				End If
		End Select
	End Sub

	''' <summary>
	''' Circle counterpart of the polygon group open.
	''' </summary>
	Sub OuvreValeursCerclesGroupeSelectionne()
		If mCarte Is Nothing Then Exit Sub
		Dim S As TypeDeParent
		Dim Groupe As String
		S = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
		Select Case S
			Case TypeDeParent.Cercle
				If DCercles Is Nothing Then
					Groupe = mPanelDC.NomGroupe.Text
					DCercles = New Formes.Dessin.Cercles.DessinCercles(AppliForm, Me)
					DCercles.Show()
					DCercles.Visible = False
					mPanelDC.NomGroupe.Text = Groupe
				End If
				DCercles.OuvreValeursCercles(mPanelDC.NomGroupe.Text)
				DCercles.Close()
			Case Else
				If mCarte.Cercles.Count > 0 Then
					LANGMESSAGES.GetAvertissement("Carte.6")
				Else
					LANGMESSAGES.GetAvertissement("Carte.6")
				End If
		End Select
	End Sub

	''' <summary>
	''' Writes only layers of type Cercle. It does nothing when the map has no circle layer.
	''' </summary>
	Sub SauverCerclesMSH(ByVal Path As String)
		If mCarte Is Nothing Then Exit Sub
		If mCarte.Cercles.Count = 0 Then Exit Sub
		Dim MsHtoSELRAZO As New Formats.MSH.MyMIGtoMSH
		AddHandler MsHtoSELRAZO.Infolog, AddressOf onInfoLog
		Try
			MsHtoSELRAZO.Save(Path, mCarte.mListeCouches, mCarte.Projection, mCarte.OrigineBounds, TypeDeParent.Cercle)
		Catch ex As Exception
			LANGMESSAGES.GetAvertissement(ex.Message)
		End Try
	End Sub

	''' <summary>
	''' The editor is kept in DCercles for the group save and open actions.
	''' </summary>
	Function DessinCercles()
		If mCarte Is Nothing Then
			LANGMESSAGES.GetAvertissement("Carte.1")
		Else
			DCercles = New Formes.Dessin.Cercles.DessinCercles(AppliForm, Me)
			DCercles.Show()
		End If
	End Function

#End Region

	Function DessinIcones()
		If mCarte Is Nothing Then
			LANGMESSAGES.GetAvertissement("Carte.1")
		Else
			DIcones = New Formes.Dessin.Icones.DessinIcones(AppliForm)
			' Shown first: its Load sets the texts of the window's language file, the selected group's label among them.
			DIcones.Show()
			DIcones.SetCarteControl(Me)
		End If
	End Function

#Region "RAPPORTS STATISTIQUES"

	''' <summary>
	''' Loads a statistics report from Path onto the selected layer, which needs a bound table. The
	''' report gets a free ID with the prefix "Rapport stat " and is placed at the cursor in client
	''' coordinates. It is added before its properties dialog opens and removed by that ID if the
	''' dialog is cancelled.
	''' </summary>
	Function AjouteRAPP(ByVal Path As String)
		If mCarte Is Nothing Then
			LANGMESSAGES.GetAvertissement("Carte.1")
			Exit Function
		End If
		Dim C As Couches.MyCoucheFactory
		C = GetCoucheFactorySelected()
		If C Is Nothing Then Exit Function
		If Not C.TableSELRAZO Is Nothing Then
			Dim RappStat As Couches.Rapports.MyRapportStatistique
			Dim DRappProp As Formes.Dessin.Rapports.DessinRapportsProprietes
			RappStat = Serialisation.MyOuverture.LoadRAPPORT(Path)
			If Not RappStat Is Nothing Then
				RappStat.ID = C.RapportStatistiques.GetFreeID("Rapport stat ")
				RappStat.Position = Me.PointToClient(Cursor.Position)
				C.RapportStatistiques.Add(RappStat)
				DRappProp = New Formes.Dessin.Rapports.DessinRapportsProprietes(C, RappStat)
				If DRappProp.ShowDialog() = DialogResult.OK Then
					C.RedrawRapports()
					' Only the file IDs under the report's bounds are recomputed, which lets the
					' partial redraw replace the full recomposition.
					mCarte.mFileIDs = Base.Divers.MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, RappStat.GetBounds)
					mCarte.RedrawBMPFinalPartiel()
					P.Invalidate()
				Else
					C.RapportStatistiques.Remove(RappStat.ID)
				End If
			Else
				LANGMESSAGES.GetAvertissement("Carte.44")
			End If
		Else
			LANGMESSAGES.GetAvertissement("Carte.45")
		End If
	End Function

	''' <summary>
	''' Returns silently when IsExpire(False) is true. Otherwise it opens the report manager
	''' modally, but only for a selected layer that has a table.
	''' </summary>
	Function DessinGestionRapport()
		If mCarte Is Nothing Then
			LANGMESSAGES.GetAvertissement("Carte.1")
		Else
			If IsExpire(False) Then
				Exit Function
			End If
			Dim C As Couches.MyCoucheFactory
			C = GetCoucheFactorySelected()
			If Not C Is Nothing Then
				If Not C.TableSELRAZO Is Nothing Then
					Dim DRApp As Formes.Dessin.Rapports.DessinRapports
					DRApp = New Formes.Dessin.Rapports.DessinRapports(Me, C)
					DRApp.ShowDialog()
				Else
					LANGMESSAGES.GetAvertissement("Carte.45")
				End If
			End If
		End If
	End Function

	Function GestionSymbol()
		Dim SymboleProp As Utilities.Formes.Proprietes.SymboleProprietes
		SymboleProp = New Utilities.Formes.Proprietes.SymboleProprietes()
		SymboleProp.ShowDialog()
	End Function

	Function GestionBibliothequeSymbol()
		Dim SymboleProp As Utilities.Formes.Proprietes.SymbolesBibliotheque
		SymboleProp = New Utilities.Formes.Proprietes.SymbolesBibliotheque()
		SymboleProp.ShowDialog()
	End Function

	''' <summary>
	''' The tables dialog edits mCarte.mTableaux directly, and no redraw follows.
	''' </summary>
	Sub DessinTableaux()
		If mCarte Is Nothing Then Exit Sub
		Dim SP As Utilities.Formes.Tableaux.DessinTableaux = New Utilities.Formes.Tableaux.DessinTableaux(AppliForm, mCarte.mTableaux)
		SP.ShowDialog()
	End Sub

	''' <summary>
	''' Graphics, the final bitmap and the control are redrawn after the dialog closes, whatever its
	''' result.
	''' </summary>
	Sub DessinGraphiques()
		If mCarte Is Nothing Then Exit Sub
		Dim DG As Formes.Dessin.Graphiques.DessinGraphiques
		DG = New Formes.Dessin.Graphiques.DessinGraphiques(mCarte.mGraphiques)
		DG.ShowDialog()
		mCarte.RedrawGraphiques()
		mCarte.RedrawBMPFinal()
		P.Invalidate()
	End Sub

#End Region

#Region "ZONE DE CHALANDISE"

	''' <summary>
	''' The parent map is attached before SetProprietes, which opens the catchment-area settings.
	''' </summary>
	Sub ZoneChalandise()
		If mCarte Is Nothing Then Exit Sub
		mCarte.mIsochrone.SetParentCarte(mCarte)
		mCarte.mIsochrone.SetProprietes()
	End Sub

#End Region

#End Region

#Region "MENU TRANSFORMATION"

	''' <summary>
	''' Reorients the selected layer and redraws only that layer's image.
	''' </summary>
	Function ClockWiseZone()
		If mCarte Is Nothing Then LANGMESSAGES.GetAvertissement("Carte.64") : Exit Function
		Dim C As Couches.MyCoucheFactory
		C = GetCoucheFactorySelected()
		If Not C Is Nothing Then
			C.OrienteClockWise()
			C.ReDrawIA()
		End If
	End Function

	''' <summary>
	''' Switches the panel to the Carte type before fetching the selected layer, empties that
	''' layer's selection, sets IsControlPressed to True and then shows message Carte.72.
	''' </summary>
	Function DecouperZone()
		If mCarte Is Nothing Then LANGMESSAGES.GetAvertissement("Carte.64") : Exit Function
		mPanelDC.ListeGroupe.Text = [Enum].GetName(GetType(TypeDeParent), TypeDeParent.Carte)
		Dim C As Couches.MyCoucheFactory
		C = GetCoucheFactorySelected()
		If Not C Is Nothing Then
			C.SelectedIDs.Clear()
		End If
		IsControlPressed = True
		LANGMESSAGES.GetAvertissement("Carte.72")
	End Function

#Region "MENU ZONES"

	''' <summary>
	''' Opens the zone identifier editor modelessly, with no zone preset.
	''' </summary>
	Function DessinZone()
		Dim DrawZone As Formes.Dessin.Cartes.DessinZonesIdentifiant
		DrawZone = New Formes.Dessin.Cartes.DessinZonesIdentifiant(AppliForm, Me)
		DrawZone.Show()
	End Function

	''' <summary>
	''' Only the first selected ID is used to pick the zone whose identifier the editor opens on.
	''' </summary>
	Function ModifZone()
		Dim C As Couches.MyCoucheFactory
		C = GetCoucheFactorySelected()
		If Not C Is Nothing Then
			If C.SelectedIDs.Count > 0 Then
				Dim OB As Base.MyCarte
				OB = mCarte.Item(C.SelectedIDs.Item(0))
				If Not OB Is Nothing Then
					Dim DrawZone As Formes.Dessin.Cartes.DessinZonesIdentifiant
					DrawZone = New Formes.Dessin.Cartes.DessinZonesIdentifiant(AppliForm, Me, OB.Identifiant)
					DrawZone.Show()
				End If
			End If
		End If
	End Function
	''' <summary>
	''' Requires a selected layer, but it works on the map's own selection. When IsSauvegarde is
	''' false, the zones are only removed from memory.
	''' </summary>
	Function SupprimeSelectedZone(ByVal IsSauvegarde As Boolean)
		Dim C As Couches.MyCoucheFactory

		C = GetCoucheFactorySelected()
		If C Is Nothing Then Exit Function
		If mCarte.SelectedIDs.Count = 0 Then
			Exit Function
		End If

		' File positions and identifiers are collected before Remove, because the items cannot be
		' resolved once they are gone.
		Dim ALIndex As New ArrayList()

		Dim ALID As New ArrayList()

		Dim Ob As Base.MyCarte
		Dim i As Integer

		For i = 0 To mCarte.SelectedIDs.Count - 1
			Ob = mCarte.Item(mCarte.SelectedIDs.Item(i))
			If Not Ob Is Nothing Then
				ALIndex.Add(Ob.IndexPostionDansFichier)
				ALID.Add(Ob.Identifiant)
			End If
		Next

		mCarte.Remove(ALID, True)
		ClearSelected(True)
		If IsSauvegarde = True Then

			Dim B1, B As Parseur.GeoProjections.MyRectangleF
			Dim NomFichier As String

			' B1 is the bounds after the removal and B the previous original bounds. Both are
			' passed to SetNewOrigineBounds.
			B1 = mCarte.Bounds()

			B = mCarte.OrigineBounds()

			mCarte.SetNewOrigineBounds(B1, mCarte.SetOrigineBounds(), B)

			If Not mCarte.TableSELRAZO Is Nothing Then
				' Yes asks for a new prefix through GetPrefixMSH. No reuses the table's path
				' without its extension, so "C:\m\zones.selrazo" gives "C:\m\zones" and the files
				' are overwritten.
				If LANGMESSAGES.GetOuiNon("Carte.30") = DialogResult.Yes Then
					NomFichier = Me.GetPrefixMSH()
				Else
					NomFichier = mCarte.TableSELRAZO.Fichier.Substring(0, mCarte.TableSELRAZO.Fichier.LastIndexOf("."))
				End If
			Else
				NomFichier = Me.GetPrefixMSH()
			End If
			' By this point the zones are already gone from the map; only the saving and the table
			' update are skipped.
			If NomFichier = Nothing Then
				LANGMESSAGES.GetAvertissement("Carte.26")
			Else
				mCarte.SauverMSH(NomFichier, True)
				If Not mCarte.TableSELRAZO Is Nothing Then
					' Rows are deleted first, then the remaining items' positions are shifted and
					' the ID index is rebuilt from them. Doing this in another order would pair
					' items with the wrong rows.
					mCarte.TableSELRAZO.DeleteRows(ALIndex)
					DecaleIndexPositionDansFichier(ALIndex)
					mCarte.ConstruitIDIndex()
					If Not mCarte.IsOpenPTS Then
						mCarte.OpenPTS()
						mCarte.OpenPTSItems()
					End If
					OpenPtsGroupeSelected()
					mDC.OuvreDonnees(mCarte.TableSELRAZO.Fichier)
					mPanelDC.Text = mCarte.TableSELRAZO.Fichier
					DCBind()
				End If
				' The progress bar is given two steps, one for each redraw that follows.
				InitialiseProgressBar(2)
				onDemarreProgress()
				mCarte.RedrawContours()
				mCarte.RedrawBMPFinal()
				onFinProgress()
				P.Invalidate()
			End If
		End If
	End Function

	''' <summary>
	''' Sorts the deleted row positions and lowers each item's IndexPostionDansFichier by the count
	''' GetNbDecale returns for it, so the positions line up with the rows left after DeleteRows.
	''' </summary>
	Private Function DecaleIndexPositionDansFichier(ByVal SupprIndex As ArrayList)
		Dim arrIDS() As Object = SupprIndex.ToArray
		Array.Sort(arrIDS)
		Dim i, Nb As Integer
		Dim Ob As Base.MyCarte
		For i = 0 To mCarte.Count - 1
			Ob = mCarte.Item(i)
			Nb = Me.GetNbDecale(arrIDS, Ob.IndexPostionDansFichier)
			Ob.IndexPostionDansFichier -= Nb
		Next
	End Function
#End Region

#End Region

#End Region

End Class

#End Region
