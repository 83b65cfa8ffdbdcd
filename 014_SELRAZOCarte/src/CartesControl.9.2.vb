' Routes the map control's commands for GPS traces, drawn objects, flows, point layers and circle
' layers to the dialog forms that do the work, or to short procedures kept here. Most entry points
' first check that a map (mCarte) is loaded; some show a warning when it is not, and others return
' silently. The trace commands also need mSelectedTrace. Several commands read the active layer
' type and group name from the data panel (mPanelDC.ListeGroupe and NomGroupe) and look that group
' up in the map's collections. The flow commands share the DFlux form field. After a change the
' map bitmap is redrawn and the panel P is invalidated so it repaints.
Option Strict Off
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Data.OleDb
Imports System.Xml.Serialization
Imports SELRAZO.Data
Imports SELRAZO.Utilities.String
Imports SELRAZO.Utilities
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Utilities.Srs
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Couches.Traces
Imports SELRAZO.Carte.Formes.Dessin
Imports SELRAZO.Carte.Formes.Dessin.Entites
Imports SELRAZO.Carte.Formes.Projection
Imports SELRAZO.Carte.Formes.Geometrie
Imports SELRAZO.Carte.Formes
Imports SELRAZO.Carte.Base.Geometrie

Partial Public Class CartesControl
    Inherits UserControl
    Implements Divers.ICarteControl

#Region "Variables prives"
    'Dessin de formes géométriques
#End Region
  
#Region "Variables public"

#End Region

    ''' <summary>
    ''' Opens the modal trace drawing dialog for this control, or warns when no map or background is
    ''' loaded.
    ''' </summary>
    Public Sub DessinTraces() Implements Divers.ICarteControl.DessinTraces
        If Me.mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de gérer des traces", MsgBoxStyle.Exclamation, "Avertissement")
        Else
            Dim DessinTracesGPS As New Formes.Dessin.Traces.DessinTraces(Me)
            ' The dialog receives the current map extent in longitude/latitude as its default
            ' origin bounds before it is shown.
            DessinTracesGPS.DefaultOrigineBounds = GetLongLatBounds()
            DessinTracesGPS.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Opens the modal trace activation dialog for this control, with the same map guard as the
    ''' other trace commands.
    ''' </summary>
    Public Sub ActivationTraces() Implements Divers.ICarteControl.ActivationTraces
        If Me.mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de gérer des traces", MsgBoxStyle.Exclamation, "Avertissement")
        Else
            Dim activeTracesGPS As New Formes.Dessin.Traces.ActivationTrace(Me)
            activeTracesGPS.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Shows the properties of the selected trace through the ProprietesTrace overload, after
    ''' checking the map and the selection.
    ''' </summary>
    Public Sub ProprietesTraces() Implements Divers.ICarteControl.ProprietesTraces
        If Me.mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de gérer des traces", MsgBoxStyle.Exclamation, "Avertissement")
            Return
        End If
        ' The map is checked first, so the selection warning appears only when a map exists.
        If mSelectedTrace Is Nothing Then
            MsgBox("Vous devez d'abord sélectionner une trace", MsgBoxStyle.Exclamation, "Avertissement")
            Return
        End If
        ProprietesTrace(mSelectedTrace)
    End Sub

    ''' <summary>
    ''' Opens the profile of the selected trace through the ProfilTrace overload, using the same two
    ''' guards as ProprietesTraces.
    ''' </summary>
    Public Sub ProfilTraces() Implements Divers.ICarteControl.ProfilTraces
        If Me.mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de gérer des traces", MsgBoxStyle.Exclamation, "Avertissement")
            Return
        End If
        If mSelectedTrace Is Nothing Then
            MsgBox("Vous devez d'abord sélectionner une trace", MsgBoxStyle.Exclamation, "Avertissement")
            Return
        End If
        ProfilTrace(mSelectedTrace)
    End Sub

    ''' <summary>
    ''' Edits the marks of the selected trace in MarkTraceGPS. Only on OK are the form's edited
    ''' trace properties copied into the stored trace, and only then are the marks and the affected
    ''' part of the map redrawn.
    ''' </summary>
    Public Sub MarkTraces() Implements Divers.ICarteControl.MarkTraces
        If Me.mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de gérer des traces", MsgBoxStyle.Exclamation, "Avertissement")
            Return
        End If
        If mSelectedTrace Is Nothing Then
            MsgBox("Vous devez d'abord sélectionner une trace", MsgBoxStyle.Exclamation, "Avertissement")
            Return
        End If
        Dim formTrace As New Formes.Dessin.Traces.MarkTraceGPS(mSelectedTrace)
        If formTrace.ShowDialog = DialogResult.OK Then
            ' FilesID is emptied first, so it holds only the selected trace's bounds rectangle
            ' when the partial redraw below runs.
            mCarte.FilesID.Clear()
            mCarte.AddFilesID(mSelectedTrace.GetCarteBounds.ToRectangle)
            ' The form works on its own mTrace. The stored entry, looked up by ID, takes those
            ' properties only here, so cancelling the dialog leaves the stored trace unchanged.
            mCarte.mTracesGPS.Item(mSelectedTrace.ID).GetProprieteFrom(formTrace.mTrace)
            ' The selection is set again from the collection entry, looked up by ID, after that
            ' entry has been updated.
            SelectedTrace = mCarte.mTracesGPS.Item(mSelectedTrace.ID)
            ' The wait cursor covers the mark redraw and the partial bitmap redraw. The default
            ' cursor is then restored and the panel is invalidated.
            P.Cursor = Cursors.WaitCursor
            mSelectedTrace.RedrawMarks()
            mCarte.RedrawBMPFinalPartiel()
            P.Cursor = Cursors.Default
            P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Redraws the selected trace only when its attribute series has View set. This is a full trace
    ''' redraw (Redraw(False)) followed by a full rebuild of the final bitmap, not the partial
    ''' redraw used in MarkTraces.
    ''' </summary>
    Public Sub AttributsTrace() Implements Divers.ICarteControl.AttributsTrace
        If Me.mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de gérer des traces", MsgBoxStyle.Exclamation, "Avertissement")
            Return
        End If
        If mSelectedTrace Is Nothing Then
            MsgBox("Vous devez d'abord sélectionner une trace", MsgBoxStyle.Exclamation, "Avertissement")
            Return
        End If
        If mSelectedTrace.mAttributeSeries.View Then
            P.Cursor = Cursors.WaitCursor
            mSelectedTrace.Redraw(False)
            mCarte.RedrawBMPFinal()
            P.Cursor = Cursors.Default
            P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' No map or selection check is made here; mSelectedTrace is passed as is to the overload, even
    ''' when it is Nothing.
    ''' </summary>
    Public Sub SupprimerTrace() Implements Divers.ICarteControl.SupprimerTrace
        SupprimerTrace(mSelectedTrace)
    End Sub

    ''' <summary>
    ''' Declared as a Function without a return type or value; under Option Strict Off it returns an
    ''' Object that is Nothing. Opens the objects drawing form as a modeless window owned by
    ''' AppliForm and keeps it in DObjets.
    ''' </summary>
    Public Function DessinObjets() Implements Divers.ICarteControl.DessinObjets
        If Me.mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de dessiner des objets.", MsgBoxStyle.Exclamation, "Avertissement")
        Else
            ' When IsExpire(False) is true, the function leaves before any form is created.
            If IsExpire(False) Then Exit Function
            DObjets = New Formes.Dessin.Objets.DessinObjets(AppliForm)
            DObjets.SetCarteControl(Me)
            DObjets.Show()
        End If
    End Function

    ''' <summary>
    ''' Writes every object of every object group to a table file at Path, one row per stored point.
    ''' It returns without writing when there is no map, no object group, or when IsExpire(False) is
    ''' true.
    ''' </summary>
    Public Sub SauverObjets(ByVal Path As String) Implements Divers.ICarteControl.SauverObjets
        If mCarte Is Nothing Then Return
        If mCarte.mObjets.Count = 0 Then Return
        If IsExpire(False) Then Return
        Dim vars As Parseur.MyVariables
        Dim tab As MyTable
        Dim i As Integer
        Dim value As DictionaryEntry
        Dim os As Couches.Objets.MyObjets
        Dim o As Couches.Objets.MyObjet

        ' The schema has 21 columns in a fixed order. The loop below fills them by index: 0 group,
        ' 1 ID, 2-3 X/Y, 4 type, 5-10 the RGB of both colours, 11-20 tension, border, opacity and
        ' pen settings. Adding or reordering a column shifts those indices.
        vars = New Parseur.MyVariables
        vars.Add("GROUPE", Parseur.MyVariable.TypeDeVariable.C, "", "Nom du groupe d'objets", 256)
        vars.Add("ID", Parseur.MyVariable.TypeDeVariable.C, "", "Identifiant de l'objet", 256)
        vars.Add("X", Parseur.MyVariable.TypeDeVariable.Numeric, "0", "Coordonnées X")
        vars.Add("Y", Parseur.MyVariable.TypeDeVariable.Numeric, "0", "Coordonnée Y")
        vars.Add("TYPE", Parseur.MyVariable.TypeDeVariable.C, "", "Type d'objet", 256)
        vars.Add("R1", Parseur.MyVariable.TypeDeVariable.Int32, "0", "Composante rouge de la 1ère couleur")
        vars.Add("G1", Parseur.MyVariable.TypeDeVariable.Int32, "0", "Composante verte de la 1ère couleur")
        vars.Add("B1", Parseur.MyVariable.TypeDeVariable.Int32, "0", "Composante bleue de la 1ère couleur")
        vars.Add("R2", Parseur.MyVariable.TypeDeVariable.Int32, "0", "Composante rouge de la 2ème couleur")
        vars.Add("G2", Parseur.MyVariable.TypeDeVariable.Int32, "0", "Composante verte de la 2ème couleur")
        vars.Add("B2", Parseur.MyVariable.TypeDeVariable.Int32, "0", "Composante bleue de la 2ème couleur")
        vars.Add("TENSION", Parseur.MyVariable.TypeDeVariable.Numeric, "0", "Tension de la courbure")
        vars.Add("EPAISSEURBORD", Parseur.MyVariable.TypeDeVariable.[Double], "0", "Epaisseur des bordures")
        vars.Add("OPACITE", Parseur.MyVariable.TypeDeVariable.[Double], "0", "Opacité des réseaux")
        vars.Add("ISPLEIN", Parseur.MyVariable.TypeDeVariable.[Boolean], "0", "plein=1 ou vide=0")
        vars.Add("ISBORD", Parseur.MyVariable.TypeDeVariable.[Boolean], "0", "Bordure ou non")
        ' The pen settings are written as the integer values of their enums.
        vars.Add("DASHCAP", Parseur.MyVariable.TypeDeVariable.Int32, "0", "")
        vars.Add("DASHSTYLE", Parseur.MyVariable.TypeDeVariable.Int32, "0", "")
        vars.Add("ENDCAP", Parseur.MyVariable.TypeDeVariable.Int32, "0", "")
        vars.Add("STARTCAP", Parseur.MyVariable.TypeDeVariable.Int32, "0", "")
        vars.Add("LINEJOIN", Parseur.MyVariable.TypeDeVariable.Int32, "0", "")
        tab = New MyTable
        ' Records whether any row has been written. If none has, the file is deleted after it is
        ' closed.
        Dim HasBeenWrote As Boolean = False
        tab.NouveauFichier = Path
        ' mObjets is enumerated as DictionaryEntry pairs: the key is the group name and the value
        ' is the MyObjets group.
        For Each value In mCarte.mObjets
            os = value.Value
            For Each o In os
                ' The columns shared by the object are set once per object, and every row written
                ' for that object repeats them.
                vars(0).Valeur = value.Key
                vars(1).Valeur = o.ID
                vars(4).Valeur = o.mType.ToString
                vars(5).Valeur = o.Couleur1.R.ToString
                vars(6).Valeur = o.Couleur1.G.ToString
                vars(7).Valeur = o.Couleur1.B.ToString
                vars(8).Valeur = o.Couleur2.R.ToString
                vars(9).Valeur = o.Couleur2.G.ToString
                vars(10).Valeur = o.Couleur2.B.ToString
                vars(11).Valeur = o.Tension.ToString
                vars(12).Valeur = o.BorderWidth.ToString
                vars(13).Valeur = o.Opacite.ToString
                ' CType(True, Integer) gives -1 in Visual Basic, so a true flag is written as -1
                ' and a false flag as 0.
                vars(14).Valeur = CType(o.IsPlein, Integer).ToString
                vars(15).Valeur = CType(o.IsBord, Integer).ToString
                vars(16).Valeur = CType(o.DashCap, Integer).ToString
                vars(17).Valeur = CType(o.DashStyle, Integer).ToString
                vars(18).Valeur = CType(o.EndCap, Integer).ToString
                vars(19).Valeur = CType(o.StartCap, Integer).ToString
                vars(20).Valeur = CType(o.LineJoin, Integer).ToString
                ' Rectangles and ellipses take exactly two rows. The first holds Rect's X and Y,
                ' and the second holds Width and Height in the same X/Y columns. For example, a
                ' rectangle at (10, 20) of size 30 by 40 writes X=10, Y=20, then X=30, Y=40.
                Select Case o.mType
                    Case Couches.Objets.MyObjet.TypeObjet.Rectangle, Couches.Objets.MyObjet.TypeObjet.Ellipse
                        vars(2).Valeur = o.Rect.X.ToString
                        vars(3).Valeur = o.Rect.Y.ToString
                        ' Each RempliTab call appends the current values of vars as one row, so
                        ' the X/Y columns must be set before each call.
                        tab.RempliTab(vars, True)
                        vars(2).Valeur = o.Rect.Width.ToString
                        vars(3).Valeur = o.Rect.Height.ToString
                        tab.RempliTab(vars, True)
                        HasBeenWrote = True
                    Case Else
                        ' Other types write one row per point of mOp. An object whose mOp is
                        ' Nothing writes no row and does not set HasBeenWrote.
                        If Not IsNothing(o.mOp) Then
                            For i = 0 To o.mOp.Length - 1
                                vars(2).Valeur = o.mOp(i).X.ToString
                                vars(3).Valeur = o.mOp(i).Y.ToString
                                tab.RempliTab(vars, True)
                                HasBeenWrote = True
                            Next
                        End If
                End Select
            Next
        Next
        ' The table is finished and closed before the file can be deleted.
        tab.RempliFin()
        tab.CloseTable()
        ' For example, when every object is a non-rectangle with mOp set to Nothing, the file has
        ' no rows and is erased.
        If Not HasBeenWrote Then
            tab.EffaceFichier()
        End If
    End Sub

    ''' <summary>
    ''' Runs two dialogs in turn: first the new group's name, then its properties. Only when both
    ''' return OK does a new flux take the properties, get linked to the map, and get stored under
    ''' the chosen name. The modeless identifier form then opens on that stored group.
    ''' </summary>
    Public Sub CreerCoucheFlux() Implements Divers.ICarteControl.CreerCoucheFlux
        If Me.mCarte Is Nothing Then Return
        Dim AddGR As New Formes.Dessin.Flux.AddGroupe(mCarte.mFlux)

        If AddGR.ShowDialog = DialogResult.OK Then
            Dim newFLUX As New Carte.Couches.Flux.MyFlux
            Dim ProprieteFlux As New Formes.Dessin.Flux.DessinFluxProprietes(mCarte, newFLUX)

            If ProprieteFlux.ShowDialog = DialogResult.OK Then
                newFLUX.GetProprietesFromFlux(ProprieteFlux.mFlux)
                ' The properties form's own flux object is disposed once its properties have been
                ' copied into newFLUX.
                ProprieteFlux.mFlux.Dispose()
                newFLUX.SetParentCarte(mCarte)
                mCarte.mFlux.Add(AddGR.NomGR.Text, newFLUX)

                ' The group is fetched back from mCarte.mFlux by name, so the identifier form gets
                ' the instance that was stored.
                Dim DFID As New Formes.Dessin.Flux.DessinFluxIdentifiant(Nothing, AppliForm, Me, mCarte.mFlux(AddGR.NomGR.Text))
                DFID.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the flux group chosen in the data panel through the DessinFlux form. Enum.Parse throws
    ''' ArgumentException when ListeGroupe.Text is not a TypeDeParent name.
    ''' </summary>
    Public Sub EnregistrerGroupeFluxSelectionne() Implements Divers.ICarteControl.EnregistrerGroupeFluxSelectionne
        If Me.mCarte Is Nothing Then Return
        Dim Type As Fonctions.TypeDeParent = CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)
        Dim Nom As String

        Select Case Type
            Case Fonctions.TypeDeParent.Flux
                ' When no DessinFlux form exists, one is created, shown and then hidden so its
                ' methods can run without being seen. NomGroupe.Text is captured first and written
                ' back afterwards, so the user's selection replaces whatever value showing the
                ' form leaves there.
                If DFlux Is Nothing Then
                    Nom = mPanelDC.NomGroupe.Text
                    DFlux = New Formes.Dessin.Flux.DessinFlux(AppliForm, Me)
                    DFlux.Show()
                    DFlux.Visible = False
                    mPanelDC.NomGroupe.Text = Nom
                End If
                ' The group is saved under the name in NomGroupe, and then the form is closed.
                DFlux.EnregistrerFluxGroupeSous(mPanelDC.NomGroupe.Text)
                DFlux.Close()
            Case Else
                ' The message depends on whether any flux group exists: with at least one group it
                ' explains how to select a group, and with none it explains how to open one.
                If mCarte.mFlux.Count > 0 Then
                    MsgBox("Aucun groupe de flux n'est sélectionné." & vbCrLf & vbCrLf & "Pour sélectionner un groupe de flux, sélectionné 'Flux' dans la liste déroulante 'Objet' de l'éditeur de données, " + vbCrLf + "puis votre groupe de flux dans la liste déroulante 'Groupe'", _
                           MsgBoxStyle.Information, "Enregistrement")
                Else
                    MsgBox("Aucun groupe de flux n'est ouvert." & vbCrLf & vbCrLf & "Pour ouvrir un groupe de flux, utilisez le menu Couches --> Flux --> Ajouter un groupe de flux." + vbCrLf + "Vous pouvez aussi dessiner vos flux et les enregistrer au format Cynorel (.selrazo).", _
                           MsgBoxStyle.Information, "Enregistrement")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Imports values into the selected flux group. It follows the same steps as
    ''' EnregistrerGroupeFluxSelectionne: parse the layer type, create a hidden DessinFlux if needed
    ''' with NomGroupe preserved, call OuvreValeursFlux, then close the form.
    ''' </summary>
    Public Sub OuvreValeursFluxGroupeSelectionne() Implements Divers.ICarteControl.OuvreValeursFluxGroupeSelectionne
        If Me.mCarte Is Nothing Then Return
        Dim Type As Fonctions.TypeDeParent = CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)
        Dim Nom As String

        Select Case Type
            Case Fonctions.TypeDeParent.Flux
                If DFlux Is Nothing Then
                    Nom = mPanelDC.NomGroupe.Text
                    DFlux = New Formes.Dessin.Flux.DessinFlux(AppliForm, Me)
                    DFlux.Show()
                    DFlux.Visible = False
                    mPanelDC.NomGroupe.Text = Nom
                End If
                DFlux.OuvreValeursFlux(mPanelDC.NomGroupe.Text)
                DFlux.Close()
            Case Else
                If mCarte.mFlux.Count > 0 Then
                    MsgBox("Aucun groupe de flux n'est sélectionné." & vbCrLf & vbCrLf & "Pour sélectionner un groupe de flux, sélectionné 'Flux' dans la liste déroulante 'Objet' de l'éditeur de données, " + vbCrLf + "puis votre groupe de flux dans la liste déroulante 'Groupe'", _
                          MsgBoxStyle.Information, "Importation de valeurs")
                Else
                    MsgBox("Aucun groupe de flux n'est ouvert." & vbCrLf & vbCrLf & "Pour ouvrir un groupe de flux, utilisez le menu Couches --> Flux --> Ajouter un groupe de Flux (.msh)." + vbCrLf + "Vous pouvez aussi dessiner vos flux et les enregistrer au format Cynorel (.selrazo), vous pourrez ensuite importer des valeurs.", _
                 MsgBoxStyle.Information, "Importation de valeurs")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Always creates a new visible DessinFlux and stores it in DFlux, replacing any earlier
    ''' reference. Like DessinObjets, it returns Nothing as Object.
    ''' </summary>
    Public Function DessinFlux() Implements Divers.ICarteControl.DessinFlux
        If Me.mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de dessiner des flux.", MsgBoxStyle.Exclamation, "Avertissement")
        Else
            DFlux = New Formes.Dessin.Flux.DessinFlux(AppliForm, Me)
            DFlux.Show()
        End If
    End Function

    ''' <summary>
    ''' Associates flows with zones through DessinFlux.OuvreFlux. It reuses DFlux if one exists, or
    ''' creates it hidden, and closes it afterwards. It returns Nothing early when IsExpire(False)
    ''' is true.
    ''' </summary>
    Public Function AjouterFlux() Implements Divers.ICarteControl.AjouterFlux
        If Me.mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant d'associer des flux aux zones.", MsgBoxStyle.Exclamation, "Avertissement")
        Else
            If IsExpire(False) Then Return Nothing
            If DFlux Is Nothing Then
                DFlux = New Formes.Dessin.Flux.DessinFlux(AppliForm, Me)
                DFlux.Show()
                DFlux.Visible = False
            End If
            DFlux.OuvreFlux()
            DFlux.Close()
        End If
    End Function

    ''' <summary>
    ''' Builds a flux layer from a table file. The layer gets a unique name derived from the file
    ''' name, and each table row becomes an undrawn MyFlu that keeps its row index. The layer is
    ''' then tied to the map and the file, and told which columns hold the ID, the origin ID and the
    ''' destination ID, with the layer type and name of each end. It returns Nothing when the file
    ''' does not exist.
    ''' </summary>
    Friend Function OuvreOursins(ByVal Table As String, ByVal TPOri As Fonctions.TypeDeParent, ByVal NomCoucheOri As String, ByVal TPDest As Fonctions.TypeDeParent, ByVal NomCoucheDest As String, _
                                 ByVal Id As String, ByVal IDOri As String, ByVal IDDest As String) As Divers.IAttributable
        If System.IO.File.Exists(Table) Then
            Dim tM As New MyTable
            tM.Fichier = Table
            Dim fi As New System.IO.FileInfo(tM.Fichier)
            Dim temp As String
            Dim temp2 As String
            ' The name drops the last extension, so "trips.dbf" gives "trips". A file name without
            ' a dot makes LastIndexOf return -1, and Substring then throws
            ' ArgumentOutOfRangeException.
            temp = fi.Name.Substring(0, fi.Name.LastIndexOf("."))
            temp2 = temp
            Dim j As Integer = 0
            ' When the base name is taken, suffixes are tried from 0 upwards: "trips", then
            ' "trips0", "trips1" and so on. The group is added before any row is read.
            While mCarte.mFlux.CleExiste(temp2)
                temp2 = temp + j.ToString
                j += 1
            End While
            Dim newFlux As New Carte.Couches.Flux.MyFlux
            mCarte.mFlux.Add(temp2, newFlux)
            Dim nV As Parseur.MyVariables = tM.VariablesAttributs
            Dim indexID As Integer = nV.IndiceVariable(Id)
            Dim indexIDOri As Integer = nV.IndiceVariable(IDOri)
            Dim indexIDDest As Integer = nV.IndiceVariable(IDDest)
            ' Table rows are read from 1 to N, and each row's number is kept in
            ' IndexPostionDansFichier for later reads from the file.
            For I As Integer = 1 To tM.N
                Dim val() As String = tM.RecupLigneTexte(I)
                ' The Id parameter, already used to find its column index, is reused here to hold
                ' each row's ID value.
                Id = val(indexID)
                Dim newFlu As New Carte.Couches.Flux.MyFlu
                newFlu.ID = Id
                newFlu.IndexPostionDansFichier = I
                newFlu.IsDessine = False
                newFlux.Add(newFlu)
            Next
            ' This reader is closed before a second MyTable is opened on the same file for the
            ' layer itself.
            tM.CloseTable()
            'Remplissage des proprietes necessaires à l'utilisation de la base
            newFlux.SetParentCarte(mCarte)
            ' The layer keeps its own table object on the file, and its variables are imported
            ' from that table's attributes. That table is closed again once the column indices
            ' have been set.
            newFlux.TaSELRAZO = New MyTable
            newFlux.TaSELRAZO.Fichier = tM.Fichier
            newFlux.Vars = New Base.Variables.MyVariables
            newFlux.Vars.AddImport(newFlux.TaSELRAZO.VariablesAttributs)
            newFlux.SetIDIndex(indexID)
            newFlux.SetIDOriIndex(indexIDOri, TPOri, NomCoucheOri)
            newFlux.SetIDDestIndex(indexIDDest, TPDest, NomCoucheDest)
            newFlux.TaSELRAZO.CloseTable()
            Return newFlux
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Same two-dialog steps as CreerCoucheFlux, applied to a point group in mCarte.mVilles: name,
    ''' properties, copy, dispose, link, store, then open the modeless identifier form.
    ''' </summary>
    Public Sub CreerCouchePoints() Implements Base.Divers.ICarteControl.CreerCouchePoints
        If Me.mCarte Is Nothing Then Return
        Dim AddGR As New Formes.Dessin.Points.AddGroupePoints(mCarte.mVilles)

        If AddGR.ShowDialog = DialogResult.OK Then
            Dim newPointsZ As New Carte.Couches.Points.MyVilles
            Dim ProprieteVille As New Formes.Dessin.Points.DessinVillesProprietes(mCarte, newPointsZ)

            If ProprieteVille.ShowDialog = DialogResult.OK Then
                newPointsZ.GetProprietesFromVilles(ProprieteVille.mVilles)
                ProprieteVille.mVilles.Dispose()
                newPointsZ.SetParentCarte(mCarte)
                mCarte.mVilles.Add(AddGR.NomGR.Text, newPointsZ)

                Dim DVID As New Formes.Dessin.Points.DessinVillesIdentifiants(Nothing, AppliForm, Me, mCarte.mVilles.Item(AddGR.NomGR.Text))
                DVID.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only when the active layer type is Point is the group looked up by the name in NomGroupe and
    ''' the NPointsZones dialog opened. If the lookup gives Nothing, nothing happens; any other
    ''' layer type shows a message.
    ''' </summary>
    Public Sub CompterPoints() Implements Base.Divers.ICarteControl.CompterPoints
        If Me.mCarte Is Nothing Then Return
        Dim Type As Fonctions.TypeDeParent = CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)

        Select Case Type
            Case Fonctions.TypeDeParent.Point
                Dim Nom As String = mPanelDC.NomGroupe.Text
                Dim v As Couches.Points.MyVilles = mCarte.mVilles.Item(Nom)

                If Not v Is Nothing Then
                    Dim nPzForm As New Formes.Dessin.Points.NPointsZones(Me, v)
                    nPzForm.ShowDialog()
                End If
            Case Else
                MsgBox("Vous devez activer une couche de points avant de lancer cette option.", _
                MsgBoxStyle.Information, "Calcul de barycentre")
        End Select
    End Sub

    ''' <summary>
    ''' Opens the potentials dialog on whatever attributable layer GetIAttributableSelected returns;
    ''' when that is Nothing, no dialog opens.
    ''' </summary>
    Public Sub Potentiels() Implements Divers.ICarteControl.Potentiels
        If Me.mCarte Is Nothing Then Return
        Dim Selection As Base.Divers.IAttributable = GetIAttributableSelected()
        If Selection IsNot Nothing Then
            Dim PotentielForm As New Formes.Dessin.Points.PotentielPoints(Me, Selection)
            PotentielForm.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Exporte tous les cercles vectoriels en points rasters
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ExportCerclesToPoints() Implements Divers.ICarteControl.ExportCerclesToPoints
        ' The active circle group is turned into a new point group. Each point takes the circle's
        ' ID, file row index, a cloned coordinate and the circle's background properties for its
        ' symbol.
        If Me.mCarte Is Nothing Then Return
        Dim Type As Fonctions.TypeDeParent = CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)

        Select Case Type
            Case Fonctions.TypeDeParent.Cercle
                Dim Nom As String = mPanelDC.NomGroupe.Text
                Dim cs As Couches.Cercles.MyCercles = mCarte.mCercles.Item(Nom)

                If Not cs Is Nothing Then
                    'Creation du groupe de points
                    Dim ps As New Couches.Points.MyVilles
                    ps.SetParentCarte(mCarte)
                    Dim c As Couches.Cercles.MyCercle
                    Dim NewPoint As Couches.Points.MyVille
                    For I As Integer = 0 To cs.Count - 1
                        c = cs.Item(I)
                        NewPoint = New Couches.Points.MyVille
                        NewPoint.ID = c.ID
                        NewPoint.IndexPostionDansFichier = c.IndexPostionDansFichier
                        NewPoint.oVs = ps
                        ' Clone gives the point its own coordinate object instead of sharing the
                        ' circle's coordinate.
                        NewPoint.Coord = c.Coord.Clone
                        NewPoint.Puce.mPuce.mBack.GetProprietesFromBackground(c.mBack)
                        ps.Add(NewPoint)
                    Next
                    Dim j As Integer = 0
                    'Création du nom de la couche
                    Dim t As String = Nom & "_POITNS"
                    Dim temp As String = t
                    j = 1
                    While mCarte.mVilles.CleExiste(temp & j.ToString)
                        j = j + 1
                    End While
                    ' The group is added to mVilles before it is saved. When EnregistrerGroupeSous
                    ' returns False, the group stays in the collection but its table is not filled
                    ' and it is not drawn.
                    mCarte.mVilles.Add(temp & j.ToString, ps)
                    If mCarte.mVilles.EnregistrerGroupeSous(temp & j.ToString) Then
                        'remplissage de la table
                        If Not cs.TableSELRAZO Is Nothing Then
                            ' The point table is closed, its file is overwritten by a copy of the
                            ' circle table's file, and the layer is then rebound to the copied
                            ' data.
                            ps.TableSELRAZO.CloseTable()
                            File.Copy(cs.TableSELRAZO.Fichier, ps.TableSELRAZO.Fichier, True)
                            ps.DataBind(False)
                        End If
                        'Dessin des nouveaux points
                        InitialiseProgressBar(3)
                        onDemarreProgress()
                        ps.Redraw()
                        mCarte.mVilles.RedrawLegende()
                        mCarte.RedrawBMPFinal()
                        onFinProgress()
                        P.Invalidate()
                    End If
                End If
            Case Else
                MsgBox("Vous devez activer une couche de cercles avant de lancer cette option.", _
                MsgBoxStyle.Information, "Conversion en points")
        End Select
    End Sub

    ''' <summary>
    ''' For the active point group, opens the modal PointsVersCercles dialog. It uses the same layer
    ''' type and name lookup as CompterPoints.
    ''' </summary>
    Public Sub ExportPointsToCercles() Implements Divers.ICarteControl.ExportPointsToCercles
        If Me.mCarte Is Nothing Then Return
        Dim Type As Fonctions.TypeDeParent = CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)

        Select Case Type
            Case Fonctions.TypeDeParent.Point
                Dim Nom As String = mPanelDC.NomGroupe.Text
                Dim v As Couches.Points.MyVilles = mCarte.mVilles.Item(Nom)

                If Not v Is Nothing Then
                    Dim nPzForm As New Formes.Dessin.Points.PointsVersCercles(Me, v)
                    nPzForm.ShowDialog()
                End If
            Case Else
                MsgBox("Vous devez activer une couche de points avant de lancer cette option.", _
                MsgBoxStyle.Information, "Conversion en cercles")
        End Select
    End Sub

    ''' <summary>
    ''' For the active point group, opens the Barycentre form as a modeless window owned by
    ''' AppliForm. Any other layer type shows a message.
    ''' </summary>
    Public Sub CalculerBarycentre() Implements Divers.ICarteControl.CalculerBarycentre
        If Me.mCarte Is Nothing Then Return
        Dim Type As Fonctions.TypeDeParent = CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)

        Select Case Type
            Case Fonctions.TypeDeParent.Point
                Dim Nom As String = mPanelDC.NomGroupe.Text
                Dim v As Couches.Points.MyVilles = mCarte.mVilles.Item(Nom)

                If Not v Is Nothing Then
                    Dim Bary As New Formes.Dessin.Points.Barycentre(AppliForm, Me, v)
                    Bary.Show()
                End If
            Case Else
                MsgBox("Vous devez activer une couche de points avant de lancer cette option.", _
                 MsgBoxStyle.Information, "Calcul de barycentre")
        End Select
    End Sub

End Class
