' Splits one shape in two along a cut line the user draws on the map: either an entry of the map
' control's base map, chosen by index, or a polygon of a named polygon group. Clicks on the map
' picture box are turned into real coordinates and, according to the current mode, added to or
' removed from the control's shared selection list mSelPoints. After every click, GetPaths
' rebuilds the two halves from the shape's major ring and the drawn points, and stores them as the
' control's two preview paths. Applying validates the cut, creates two new shapes with free IDs,
' duplicates the original's attribute row for them, removes the original and redraws. Closing the
' form hands control back to the parent drawing tool when one was given.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Drawing.Imaging

Imports System.Drawing.Drawing2D

Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Windows.Forms.Librairies
Imports SELRAZO.Carte.Classes.Evenements.Dessin

Namespace Formes.Dessin.Polygones
Partial Public Class DessinPolygonesScinder
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Win32 SetParent from user32, which gives a window handle a new parent window and returns the
    ''' previous parent.
    ''' </summary>
    Private Declare Function SetParent Lib "user32" ( _
        ByVal hWndChild As IntPtr, _
        ByVal hwndNewParent As IntPtr) As IntPtr

#Region "Constructeurs"
    ''' <summary>
    ''' Splits a polygon of the group named Polys; oP is the drawing tool that the Closing handler
    ''' re-initialises, redraws and shows again. mOp holds the polygon's major ring, the contour
    ''' that every hit test and the split itself work on.
    ''' </summary>
    Public Sub New(ByVal oP As DessinPolygones, ByVal Appliform As Object, ByVal CC As CartesControl, ByVal Polys As String, ByVal Poly As SELRAZO.Carte.Couches.Polygones.MyPolygone)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        Me.oParent = oP
        Me.mCC = CC
        Me.mPolys = Polys
        Me.mPoly = Poly
        Me.mOp = Me.mPoly.GetMajeurPoints
        Me.mType = 1
        Me.TopMost = True
        Me.Owner = Appliform

    End Sub

    ''' <summary>
    ''' Same as the first constructor but without a parent tool, so closing the form restores
    ''' nothing.
    ''' </summary>
    Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl, ByVal Polys As String, ByVal Poly As SELRAZO.Carte.Couches.Polygones.MyPolygone)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        Me.mCC = CC
        Me.mPolys = Polys
        Me.mPoly = Poly
        Me.mOp = Me.mPoly.GetMajeurPoints
        Me.mType = 1
        Me.TopMost = True
        Me.Owner = Appliform

    End Sub

    ''' <summary>
    ''' Splits the base-map entry at Index; mType 0 selects the map branch when applying, and mIndex
    ''' later identifies the entry whose rings are copied and which is removed.
    ''' </summary>
    Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl, ByVal Index As Integer)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        Me.mCC = CC
        Me.mIndex = Index
        Me.mOp = Me.mCC.mCarte(Index).GetMajeurPoints
        Me.mType = 0
        Me.TopMost = True
        Me.Owner = Appliform

    End Sub

#End Region


#Region "Variables"

    ''' <summary>
    ''' Both halves are rebuilt by GetPaths on every valid selection; CreerCartes assigns them as
    ''' the outer rings of the two new map entries, so they must reflect the last valid cut.
    ''' </summary>
    Dim mPts1 As New SELRAZO.Parseur.GeoProjections.MyTriPointArray
    Dim mPts2 As New SELRAZO.Parseur.GeoProjections.MyTriPointArray

    ''' <summary>
    ''' States of the click handler: first point on the contour, intermediate points off it, last
    ''' point on it, deletion, or no action once the last point is placed.
    ''' </summary>
    Private Enum ModeEnum As Integer
        Aucun = 0
        PremierPoint = 1
        DessinPoints = 2
        DernierPoint = 3
        SupprimePoint = 4
    End Enum

    ' Definition de l'axe du dessin en cours
    Private Enum TypeDePolygone As Integer
        ''' <summary>
        ''' Values match mType, which is set to 0 by the index constructor and to 1 by the polygon
        ''' constructors.
        ''' </summary>
        Carte = 0
        Polygone = 1

    End Enum
#End Region


#Region "Initialisation"

#End Region

#Region "Destruction"

#End Region

    Private Sub DessinPolygonesScinder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Capture des évenements du dessin
        Me.SetHandlers()
        Me.AfficheMode()
    End Sub

    ''' <summary>
    ''' On a failed validation a message is shown and the form stays open; on success the split is
    ''' written, the map is redrawn under a two-step progress bar and the form closes, which runs
    ''' the Closing handler. Map entries need a full ReDraw, polygons only their layer plus the
    ''' final bitmap.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Me.Appliquer Then
            Select Case Me.mType
                Case TypeDePolygone.Carte
                    Me.CreerCartes()
                    Me.mCC.InitialiseProgressBar(2)
                    Me.mCC.onDemarreProgress()
                    Me.mCC.mCarte.ReDraw()
                    Me.mCC.onFinProgress()
                    Me.mCC.P.Invalidate()
                    Me.Close()
                Case TypeDePolygone.Polygone
                    Me.CreerPolygones()
                    Me.mCC.InitialiseProgressBar(2)
                    Me.mCC.onDemarreProgress()
                    Me.mCC.mCarte.RedrawPolygones(False)
                    Me.mCC.mCarte.RedrawBMPFinal()
                    Me.mCC.onFinProgress()
                    Me.mCC.P.Invalidate()
                    Me.Close()
            End Select
        End If
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fermeture runs first, then the parent tool, if any, is reset and made visible again.
    ''' </summary>
    Private Sub DessinPolygonesScinder_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Me.Fermeture()

        ' Relancement du mode initial
        If Not Me.oParent Is Nothing Then
            Me.oParent.ReInitLID()
            Me.oParent.Redraw()
            Me.oParent.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Wraps IsValide with messages enabled and returns its result unchanged.
    ''' </summary>
    Private Function Appliquer() As Boolean
        Dim ret As Boolean = Me.IsValide(True)

        If ret Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' A usable cut has at least two points, its first and last on the contour within the pixel
    ''' tolerance of IsOnContour, every intermediate point off the contour, and a last point not at
    ''' the first point's coordinates. Only the first and last contour failures explain themselves
    ''' when msg is True; the other failures return silently. GetPaths calls it with msg False to
    ''' decide whether there is a preview.
    ''' </summary>
    Private Function IsValide(ByVal msg As Boolean) As Boolean
        Dim i As Integer
        If Me.mCC.mSelPoints.Count < 2 Then Return False

        For i = 0 To Me.mCC.mSelPoints.Count - 1
            Dim p As SELRAZO.Parseur.GeoProjections.MyTriPoint
            p = Me.mCC.mSelPoints(i)
            If i = 0 Then
                If Not Me.IsOnContour(p) Then
                    If msg Then MsgBox("Le premier point du dessin n'appartient pas au bord du polygone. Réessayez !", MsgBoxStyle.Information, "Découper des zones")
                    Return False
                End If
            ElseIf i = Me.mCC.mSelPoints.Count - 1 Then
                If Not Me.IsOnContour(p) Then
                    If msg Then MsgBox("Le dernier point du dessin n'appartient pas au bord du polygone. Réessayez !", MsgBoxStyle.Information, "Découper des zones")
                    Return False
                End If
                ' Equal ends would give the same start and end vertex index, leaving GetPaths with
                ' neither of its two branches.
                If p.X = Me.mCC.mSelPoints(0).X And p.Y = Me.mCC.mSelPoints(0).Y Then Return False
            Else
                If Me.IsOnContour(p) Then Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Restarts the cut: the selection is cleared and the next click must hit the contour.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.mCC.mSelPoints.Clear()

        Me.Mode = ModeEnum.PremierPoint
        Me.AfficheMode()
    End Sub

    ''' <summary>
    ''' Resumes adding intermediate points, which needs a first point already chosen.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If Me.mCC.mSelPoints.Count > 0 Then
            Me.Mode = ModeEnum.DessinPoints
            Me.AfficheMode()
        Else
            MsgBox("Vous devez d'abord sélectionner un premier point appartenant au contour du polygone avant de commencer le dessin.", MsgBoxStyle.Information, "Découper des zones")
        End If
    End Sub

    ''' <summary>
    ''' The next contour click will end the cut.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Me.mCC.mSelPoints.Count > 0 Then
            Me.Mode = ModeEnum.DernierPoint
            Me.AfficheMode()
        Else
            MsgBox("Vous devez d'abord sélectionner un premier point appartenant au contour du polygone avant de sélectionner le dernier point.", MsgBoxStyle.Information, "Découper des zones")
        End If
    End Sub
    ''' <summary>
    ''' The next click removes a selected point lying within the pixel tolerance.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Me.mCC.mSelPoints.Count > 0 Then
            Me.Mode = ModeEnum.SupprimePoint
            Me.AfficheMode()
        Else
            MsgBox("Le dessin n'est pas commencé.", MsgBoxStyle.Information, "Découper des zones")
        End If
    End Sub

    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Me.Mode = ModeEnum.Aucun Then Exit Sub
    End Sub

    ''' <summary>
    ''' Pixel coordinates are converted to real map coordinates first, because the selection list
    ''' and the contour are both kept in real coordinates.
    ''' </summary>
    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Aucun is set once the last point is placed, so clicks are ignored until a button changes
        ' the mode.
        If Me.Mode = ModeEnum.Aucun Then Exit Sub


        Dim p As SELRAZO.Parseur.GeoProjections.MyTriPoint = Me.mCC.mCarte.GetReelCoordonneesFromPTPBox(e.X, e.Y)
        If Me.Mode = ModeEnum.PremierPoint Then


            If Me.IsOnContour(p) Then
                ' A clone of the actual vertex is stored rather than the click position, so
                ' GetIndiceDeb can find it in mOp by exact X and Y equality.
                Me.mCC.mSelPoints.Add(Me.GetPointOnContour(p).Clone)
                Me.Mode = ModeEnum.DessinPoints
                Me.AfficheMode()
            Else
                MsgBox("Vous devez cliquer sur un point du contour", MsgBoxStyle.Information, "Avertissement")
            End If

        ElseIf Me.Mode = ModeEnum.DernierPoint Then

            If Me.IsOnContour(p) Then
                ' Snapped the same way so GetIndiceFin finds an exact match.
                Me.mCC.mSelPoints.Add(Me.GetPointOnContour(p).Clone)
                Me.Mode = ModeEnum.Aucun
                Me.AfficheMode()
            Else
                MsgBox("Vous devez cliquer sur un point du contour", MsgBoxStyle.Information, "Avertissement")
            End If

        ElseIf Me.Mode = ModeEnum.DessinPoints Then

            ' On doit vérifier que le point choisi n'est pas sur le polygone
            If Not Me.IsOnContour(p) Then
                ' Intermediate points keep the raw click position; they are not snapped to
                ' anything.
                Me.mCC.mSelPoints.Add(p)
            Else
                MsgBox("Les points du dessin de découpe ne doivent pas appartenir au polygones d'origine", MsgBoxStyle.Information, "Avertissement")
            End If

        ElseIf Me.Mode = ModeEnum.SupprimePoint Then

            ' IsOnSelPoint and RemoveSelPoint use the same ±2 pixel square, so a removal happens
            ' only when a selected point is actually hit.
            If Me.IsOnSelPoint(p) Then
                Me.RemoveSelPoint(p)
            End If

        End If

        ' Runs after every click, including rejected ones, so the preview paths follow the current
        ' selection or are cleared when it is not a valid cut.
        Me.GetPaths()
        Me.mCC.P.Invalidate()

    End Sub

    ''' <summary>
    ''' Mirrors the current mode in Label1; called after each mode change.
    ''' </summary>
    Private Sub AfficheMode()
        Select Case Me.Mode
            Case ModeEnum.Aucun
                Me.Label1.Text = "Aucune action"
            Case ModeEnum.DernierPoint
                Me.Label1.Text = "Sélection du dernier point"
            Case ModeEnum.DessinPoints
                Me.Label1.Text = "Dessin des points intermédiaires"
            Case ModeEnum.PremierPoint
                Me.Label1.Text = "Sélection du premier point"
            Case ModeEnum.SupprimePoint
                Me.Label1.Text = "Suppression d'un point"
        End Select
    End Sub

    ''' <summary>
    ''' Rewrites the attribute table Pref.selrazo so that row i, compared with 1-based row numbers,
    ''' is dropped and two copies of it are appended at the end with NewID1 and NewID2 in the ID
    ''' column j. Every row after i therefore moves up by one, which the callers compensate for.
    ''' </summary>
    Public Sub AjouterLigne(ByVal Pref As String, ByVal i As Integer, ByVal NewID1 As String, ByVal NewID2 As String)
        Dim j As Integer

        ' j is the attribute column holding the ID, taken from the map or from the polygon group
        ' depending on mType.
        Select Case Me.mType
            Case TypeDePolygone.Carte
                j = Me.mCC.mCarte.mIDIndex
            Case TypeDePolygone.Polygone
                Dim ps As SELRAZO.Carte.Couches.Polygones.MyPolygones
                ps = Me.mCC.mCarte.mPolygones.Item(Me.mPolys)
                j = CInt(ps.mIDIndex)
        End Select

        Dim T As New SELRAZO.Data.MyTable
        T.Fichier = Pref & ".selrazo"

        Dim c As String = SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin("TEMP")

        Dim FileName As String = SELRAZO.Config.Fonctions.GetFreeFile(c, "_temp", "selrazo")
        Dim NewT As New SELRAZO.Data.MyTable
        NewT.NouveauFichier = FileName

        Dim v As SELRAZO.Parseur.MyVariables = T.VariablesAttributs
        Dim Vaff() As String = Nothing
        ' A text ID column is widened when either new ID is longer than its declared length; for
        ' example, a length of 3 with new IDs of 4 and 5 characters becomes 5. Numeric columns are
        ' left alone.
        If j > -1 Then
            Dim var As SELRAZO.Parseur.MyVariable = v.Item(j)
            If Not var Is Nothing Then
                If Not SELRAZO.Parseur.MyVariable.IsTypeNumeric(var.mType) Then
                    Dim l As Integer = var.Longueur
                    If l < NewID1.Length Or l < NewID2.Length Then
                        v.Item(j).Longueur = Math.Max(NewID1.Length, NewID2.Length)
                    End If
                End If
            End If
        End If


        NewT.InitTab(v)
        Dim r As Integer
        Dim w() As String

        ' Rows are copied in order except row i, which is kept in Vaff for the two copies written
        ' after the loop.
        For r = 1 To T.N
            w = T.RecupLigneTexte(r)
            If r = i Then
                Vaff = w
            Else
                v.SetValues(w)
                NewT.RempliTab(v, True)
            End If
        Next

        ' Both appended rows keep all of the original's attributes; only the ID differs.
        Vaff(j) = NewID1
        v.SetValues(Vaff)
        NewT.RempliTab(v, True)

        Vaff(j) = NewID2
        v.SetValues(Vaff)
        NewT.RempliTab(v, True)

        T.CloseTable()
        NewT.RempliFin()

        ' The new table is built in a free TEMP file and only then copied over Pref.selrazo, which
        ' replaces the existing file.
        System.IO.File.Copy(FileName, T.Fichier, True)

        Me.mCC.DCBind()

        ' On efface le fichier temporaire 
        System.IO.File.Delete(FileName)

    End Sub
    ''' <summary>
    ''' Asks for a new .msh name and returns it without its extension, after copying the group's
    ''' .selrazo attribute file to the new name unless both paths are equal ignoring case.
    ''' Cancelling returns an empty string instead of a name.
    ''' </summary>
    Friend Function EnregistrerPolysGroupeSous(ByVal Ps As SELRAZO.Carte.Couches.Polygones.MyPolygones) As String
        ' Création du feuillage de la modale de création des nouveaux polygones
        Dim mSF As New SELRAZO.Windows.Forms.Librairies.SaveFile
        mSF.InitialDirectory = SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        mSF.Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
        mSF.IsValideNameCouche = True
        Dim statut As DialogResult = mSF.ShowDialog
        If statut = DialogResult.OK Then
            Dim f As String = mSF.FileName.Substring(0, mSF.FileName.LastIndexOf("."))
            Dim FicheSELRAZO As String = f & ".selrazo"
            If FicheSELRAZO.ToLower <> Ps.TaSELRAZO.Fichier.ToLower Then System.IO.File.Copy(Ps.TaSELRAZO.Fichier, FicheSELRAZO, True)
            Return f
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Two new polygons get free IDs derived from the original's, and their first rings come from
    ''' the two preview paths; the first also inherits the original's non-major rings. The attribute
    ''' table is then updated, the original removed and the group saved under pref.
    ''' </summary>
    Private Sub CreerPolygones()
        Dim R As SELRAZO.Parseur.GeoProjections.MyRectangleF = Me.mCC.mCarte.Bounds

        Dim pref As String = ""

        ' Either the group is saved under a new name, or the current .selrazo path minus its
        ' extension is reused.
        If MsgBox("Voulez-vous enregistrer le fond de carte sous un nouveau nom ?", MsgBoxStyle.YesNo, "Sauvegarde") = vbYes Then
            pref = Me.EnregistrerPolysGroupeSous(Me.mCC.mCarte.mPolygones.Item(Me.mPolys))
        Else
            pref = Me.mCC.mCarte.mPolygones.Item(Me.mPolys).TaSELRAZO.Fichier
            pref = pref.Substring(0, pref.LastIndexOf("."))
        End If

        ' Stops when no attribute file exists under the chosen prefix.
        If Not System.IO.File.Exists(pref & ".selrazo") Then
            MsgBox("L'opération a été annulée !", MsgBoxStyle.Information, "Sauvegarde")
            Exit Sub
        Else

            Dim NewPoly1 As New SELRAZO.Carte.Couches.Polygones.MyPolygone
            NewPoly1.ID = Me.mCC.mCarte.mPolygones.Item(Me.mPolys).GetFreeID(Me.mPoly.ID)
            NewPoly1.IsDessine = True
            Me.mCC.mCarte.mPolygones.Item(Me.mPolys).Add(NewPoly1)

            Dim NewPoly2 As New SELRAZO.Carte.Couches.Polygones.MyPolygone
            NewPoly2.ID = Me.mCC.mCarte.mPolygones.Item(Me.mPolys).GetFreeID(Me.mPoly.ID)
            NewPoly2.IsDessine = True
            Me.mCC.mCarte.mPolygones.Item(Me.mPolys).Add(NewPoly2)

            ' Premier polygone
            Dim i As Integer
            ' Each outer ring is read from the preview path built by GetPaths after the last
            ' click, which used the same selection that Appliquer just validated.
            For i = 0 To Me.mCC.mDecoupePath1.PathPoints.Length - 1
                Dim pf As PointF = Me.mCC.mDecoupePath1.PathPoints(i)
                NewPoly1.mPts.Item("1").AddPoint(pf.X, pf.Y, True)
            Next
            ' Second polygone
            Dim j As Integer
            For j = 0 To Me.mCC.mDecoupePath2.PathPoints.Length - 1
                Dim pf As PointF = Me.mCC.mDecoupePath2.PathPoints(j)
                NewPoly2.mPts.Item("1").AddPoint(pf.X, pf.Y, True)
            Next

            ' On ajoute aux nouveaux polygone cree tout les points du polygone cede sauf le majeur
            If Me.mPoly.mPts.Count > 1 Then
                Dim k As Integer
                Dim ii As Integer = Me.mPoly.mPts.GetMajeurPointsIndex()
                For k = 0 To Me.mPoly.mPts.Count - 1
                    If Not k = ii Then
                        NewPoly1.mPts.Add(Me.mPoly.mPts.Item(k).Clone)
                    End If
                Next
            End If

            ' Gestion de la correspondance de l'index des points avec le fichier SELRAZO si il existe
            Dim Arr As SELRAZO.Carte.Couches.Polygones.MyPolygones = Me.mCC.mCarte.mPolygones.Item(Me.mPolys)
            If Not Arr.TaSELRAZO Is Nothing Then

                Dim index As Integer = Me.mPoly.IndexPostionDansFichier
                ' In a group of five polygons with the original at file position 2, Count is 7
                ' after the two Adds, so the new polygons get 6 and 7. The shift loop also visits
                ' them and brings them to 5 and 6, matching the last two of the six rows
                ' AjouterLigne writes, while positions 3, 4 and 5 become 2, 3 and 4.
                If index > -1 Then
                    ' il s'agit de l'avant dernier et du dernier du groupe
                    NewPoly1.IndexPostionDansFichier = Arr.Count - 1
                    NewPoly2.IndexPostionDansFichier = Arr.Count
                    Me.AjouterLigne(pref, index, NewPoly1.ID, NewPoly2.ID)
                    ' On décale ensuite de 1 maintenant
                    Dim x As Integer
                    ' Rows after the original moved up one in the file, so every polygon
                    ' positioned after index is decremented.
                    For x = 0 To Arr.Count - 1
                        Dim indexpoly As SELRAZO.Carte.Couches.Polygones.MyPolygone = Arr.Item(x)
                        If indexpoly.IndexPostionDansFichier > index Then
                            indexpoly.IndexPostionDansFichier -= 1
                        End If
                    Next
                End If

            End If

            ' The original is removed only after its file position was read and the other
            ' positions shifted.
            Me.mCC.mCarte.mPolygones.Item(Me.mPolys).Remove(Me.mPoly.ID)

            ' Le MyPolygones existe
            Me.EnregistrerPolysGroupeSous(pref, Me.mCC.mCarte.mPolygones.Item(Me.mPolys))

        End If
    End Sub


    ''' <summary>
    ''' Same as EnregistrerPolysGroupeSous, but it copies the map's own .selrazo attribute file.
    ''' </summary>
    Friend Function EnregistrerCartesSous() As String
        ' Création du feuillage de la modale de création des nouveaux polygones
        Dim mSF As New SELRAZO.Windows.Forms.Librairies.SaveFile
        mSF.InitialDirectory = SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        mSF.Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
        mSF.IsValideNameCouche = True
        Dim statut As DialogResult = mSF.ShowDialog
        If statut = DialogResult.OK Then
            Dim f As String = mSF.FileName.Substring(0, mSF.FileName.LastIndexOf("."))
            Dim FicheSELRAZO As String = f & ".selrazo"
            If FicheSELRAZO.ToLower <> Me.mCC.mCarte.TaSELRAZO.Fichier.ToLower Then System.IO.File.Copy(Me.mCC.mCarte.TaSELRAZO.Fichier, FicheSELRAZO, True)
            Return f
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Map version of CreerPolygones: the halves come from mPts1 and mPts2 rather than the preview
    ''' paths, and each ring is closed by appending its first point when its last point differs.
    ''' File positions are handled the same way using the map's own Count.
    ''' </summary>
    Private Sub CreerCartes()
        Dim pref As String = ""

        If MsgBox("Voulez-vous enregistrer le fond de carte sous un nouveau nom ?", MsgBoxStyle.YesNo, "Sauvegarde") = vbYes Then
            pref = Me.EnregistrerCartesSous()
        Else
            pref = Me.mCC.mCarte.TaSELRAZO.Fichier.Substring(0, Me.mCC.mCarte.TaSELRAZO.Fichier.LastIndexOf("."))
        End If

        If Not System.IO.File.Exists(pref & ".selrazo") Then
            MsgBox("L'opération a été annulée !", MsgBoxStyle.Information, "Sauvegarde")
            Exit Sub
        Else

            Dim NewCarte1 As New SELRAZO.Carte.Base.MyCarte
            NewCarte1.ID = Me.mCC.mCarte.GetFreeID(Me.mIndex.ToString)
            Me.mCC.mCarte.Add(NewCarte1, False)
            Dim pt1 As SELRAZO.Carte.Base.MyPoint
            For Each pt1 In NewCarte1.mPts
                pt1.CalculCentre()
            Next

            Dim NewCarte2 As New SELRAZO.Carte.Base.MyCarte
            NewCarte2.ID = Me.mCC.mCarte.GetFreeID(Me.mIndex.ToString)
            Me.mCC.mCarte.Add(NewCarte2, False)
            Dim pt2 As SELRAZO.Carte.Base.MyPoint
            For Each pt2 In NewCarte2.mPts
                pt2.CalculCentre()
            Next

            ' Premier polygone
            NewCarte1.mPts.Item("1").mOp = Me.mPts1
            ' A ring whose last point already equals its first is left as is, which avoids a
            ' duplicate closing vertex.
            If Not Me.mPts1.Item(Me.mPts1.Count - 1).Equals(Me.mPts1.Item(0)) Then
                NewCarte1.mPts.Item("1").AddPoint(Me.mPts1.Item(0), True)
            End If

            NewCarte2.mPts.Item("1").mOp = Me.mPts2
            If Not Me.mPts2.Item(Me.mPts2.Count - 1).Equals(Me.mPts2.Item(0)) Then
                NewCarte2.mPts.Item("1").AddPoint(Me.mPts2.Item(0), True)
            End If

            ' Non-major rings of the original map entry go to the first new entry only.
            If Me.mCC.mCarte.Item(Me.mIndex).mPts.Count > 1 Then
                Dim w As Integer
                Dim ii As Integer = Me.mCC.mCarte.Item(Me.mIndex).mPts.GetMajeurPointsIndex
                For w = 0 To Me.mCC.mCarte.Item(Me.mIndex).mPts.Count - 1
                    If Not w = ii Then
                        NewCarte1.mPts.Add(Me.mCC.mCarte.Item(Me.mIndex).mPts.Item(w).Clone)
                    End If
                Next
            End If


            ' Gestion de la correspondance de l'index des points avec le fichier SELRAZO si il existe
            If Not Me.mCC.mCarte.TaSELRAZO Is Nothing Then

                Dim index As Integer = Me.mCC.mCarte.Item(Me.mIndex).IndexPostionDansFichier
                If index > -1 Then
                    ' il s'agit de l'avant dernier et du dernier du groupe
                    NewCarte1.IndexPostionDansFichier = Me.mCC.mCarte.Count - 1
                    NewCarte2.IndexPostionDansFichier = Me.mCC.mCarte.Count
                    Me.AjouterLigne(pref, index, NewCarte1.ID, NewCarte2.ID)
                    ' On décale ensuite de 1 maintenant
                    Dim x As Integer
                    For x = 0 To Me.mCC.mCarte.Count - 1
                        Dim indexcarte As SELRAZO.Carte.Base.MyCarte = Me.mCC.mCarte.Item(x)
                        If indexcarte.IndexPostionDansFichier > index Then
                            indexcarte.IndexPostionDansFichier -= 1
                        End If
                    Next
                End If

            End If

            ' Removal comes after the original's file position was read and its rings copied.
            Me.mCC.mCarte.Remove(Me.mIndex, True)

            ' Le MyPolygones existe
            Me.EnregistrerCartesSous(pref)

        End If
    End Sub

    ''' <summary>
    ''' Start and end indices are the major-ring vertices matching the first and last selected
    ''' points. Each half walks the ring in increasing index order from one of them to the other,
    ''' wrapping past the end for one half, then returns along the cut forward or backward so it
    ''' closes where it began.
    ''' </summary>
    Private Sub GetPaths()
        If Not Me.IsValide(False) Then

            ' Without a valid cut, both shared preview paths are disposed and set to Nothing.
            If Not Me.mCC.mDecoupePath1 Is Nothing Then
                Me.mCC.mDecoupePath1.Dispose()
                Me.mCC.mDecoupePath1 = Nothing
            End If
            If Not Me.mCC.mDecoupePath2 Is Nothing Then
                Me.mCC.mDecoupePath2.Dispose()
                Me.mCC.mDecoupePath2 = Nothing
            End If
            Exit Sub

        End If

        ' On explore par la droite puis par la gauche pour vérifier si on tombe ou non sur le premier point sélectionné

        Me.mPts1 = New SELRAZO.Parseur.GeoProjections.MyTriPointArray
        Me.mPts2 = New SELRAZO.Parseur.GeoProjections.MyTriPointArray

        ' On cherche les indices de départ et de fin dans le tableau des points d'origine
        Dim Debut As Integer = Me.GetIndiceDeb
        Dim Fin As Integer = Me.GetIndiceFin

        Dim i As Integer, j As Integer

        ' With a six-vertex ring v0 to v5, Debut 4, Fin 1 and the cut v4 a b v1, mPts1 becomes v1
        ' v2 v3 v4 a b v1 and mPts2 becomes v4 v5 v0 v1 b a v4.
        If Fin < Debut Then
            For i = Fin To Debut
                Me.mPts1.Add(Me.mOp(i))
            Next
            ' Starts at 1 because the first selected point equals mOp(Debut), which was just
            ' added.
            For j = 1 To Me.mCC.mSelPoints.Count - 1
                Me.mPts1.Add(Me.mCC.mSelPoints.Item(j))
            Next

            For i = Debut To Me.mOp.Length - 1
                Me.mPts2.Add(Me.mOp(i))
            Next
            For i = 0 To Fin
                Me.mPts2.Add(Me.mOp(i))
            Next
            ' Count-2 skips the last selected point, which equals mOp(Fin) just added, and walks
            ' the cut back to its start.
            For i = Me.mCC.mSelPoints.Count - 2 To 0 Step -1
                Me.mPts2.Add(Me.mCC.mSelPoints.Item(i))
            Next
        ElseIf Debut < Fin Then
            For i = Debut To Fin
                Me.mPts1.Add(Me.mOp(i))
            Next
            For j = Me.mCC.mSelPoints.Count - 2 To 0 Step -1
                Me.mPts1.Add(Me.mCC.mSelPoints.Item(j))
            Next
            For i = Fin To Me.mOp.Length - 1
                Me.mPts2.Add(Me.mOp(i))
            Next
            For i = 0 To Debut
                Me.mPts2.Add(Me.mOp(i))
            Next
            For i = 1 To Me.mCC.mSelPoints.Count - 1
                Me.mPts2.Add(Me.mCC.mSelPoints.Item(i))
            Next
        End If

        ' Stored on the map control, where CreerPolygones reads the points back.
        Me.mCC.mDecoupePath1 = New GraphicsPath
        Me.mCC.mDecoupePath1.AddPolygon(Me.mPts1.ToTableauPointf)

        Me.mCC.mDecoupePath2 = New GraphicsPath
        Me.mCC.mDecoupePath2.AddPolygon(Me.mPts2.ToTableauPointf)
    End Sub

    ''' <summary>
    ''' Returns the index of the first major-ring vertex with exactly the same X and Y as the first
    ''' selected point; when none matches, the function ends without Return and yields 0.
    ''' </summary>
    Private Function GetIndiceDeb() As Integer
        ' On cherche l'indice du tableau des points d'origine du premier point sélectionné
        Dim PtFin As SELRAZO.Parseur.GeoProjections.MyTriPoint = Me.mCC.mSelPoints.Item(0)
        Dim i As Integer
        For i = 0 To Me.mOp.Length - 1
            Dim p As SELRAZO.Parseur.GeoProjections.MyTriPoint = Me.mOp.Item(i)
            If PtFin.X = p.X And PtFin.Y = p.Y Then
                Return i
            End If
        Next
    End Function

    ''' <summary>
    ''' Same search for the last selected point.
    ''' </summary>
    Private Function GetIndiceFin() As Integer
        ' On cherche l'indice du tableau des points d'origine du dernier point sélectionné
        Dim PtFin As SELRAZO.Parseur.GeoProjections.MyTriPoint = Me.mCC.mSelPoints.Item(Me.mCC.mSelPoints.Count - 1)
        Dim i As Integer
        For i = 0 To Me.mOp.Length - 1
            Dim p As SELRAZO.Parseur.GeoProjections.MyTriPoint = Me.mOp.Item(i)
            If PtFin.X = p.X And PtFin.Y = p.Y Then
                Return i
            End If
        Next
    End Function

    ''' <summary>
    ''' True when Pt lies in a 4×4 pixel square around any major-ring vertex at the current zoom:
    ''' each vertex is projected to picture-box pixels, the square is built from (x-2, y-2) and
    ''' converted back to real bounds. A vertex at pixel (100.6, 50.2) gives a square from (99, 48)
    ''' to (103, 52). Ends with False when no vertex matches.
    ''' </summary>
    Private Function IsOnContour(ByVal Pt As SELRAZO.Parseur.GeoProjections.MyTriPoint) As Boolean
        Dim i As Integer
        For i = 0 To Me.mOp.Length - 1
            ' On vérifie si le point cliqué appartient au polygone
            Dim np As System.Drawing.PointF = Me.mCC.mCarte.GetPTPBoxFromReelCoordonnees(Me.mOp.Item(i))
            Dim R As New System.Drawing.Rectangle(CInt(np.X - 2), CInt(np.Y - 2), 4, 4)
            Dim r2 As System.Drawing.RectangleF = R
            Dim r3 As SELRAZO.Parseur.GeoProjections.MyRectangleF = Me.mCC.mCarte.GetReelBoundsFromPTPBox(r2)
            If r3.Contains(Pt) Then
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' Same tolerance test, applied to the selected points.
    ''' </summary>
    Private Function IsOnSelPoint(ByVal Pt As SELRAZO.Parseur.GeoProjections.MyTriPoint) As Boolean
        Dim i As Integer
        For i = 0 To Me.mCC.mSelPoints.Count - 1
            ' On vérifie si le point cliqué appartient au polygone
            Dim np As System.Drawing.PointF = Me.mCC.mCarte.GetPTPBoxFromReelCoordonnees(Me.mCC.mSelPoints.Item(i))
            Dim R As New System.Drawing.Rectangle(CInt(np.X - 2), CInt(np.Y - 2), 4, 4)
            Dim r2 As SELRAZO.Parseur.GeoProjections.MyRectangleF = Me.mCC.mCarte.GetReelBoundsFromPTPBox(R)
            If r2.Contains(Pt) Then
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' Removes only the first selected point found within tolerance; Exit For also stops the loop
    ''' from running past the shortened list.
    ''' </summary>
    Private Sub RemoveSelPoint(ByVal Pt As SELRAZO.Parseur.GeoProjections.MyTriPoint)
        Dim i As Integer
        For i = 0 To Me.mCC.mSelPoints.Count - 1
            ' On vérifie si le point cliqué appartient au polygone
            Dim np As System.Drawing.PointF = Me.mCC.mCarte.GetPTPBoxFromReelCoordonnees(Me.mCC.mSelPoints.Item(i))
            Dim R As New System.Drawing.Rectangle(CInt(np.X - 2), CInt(np.Y - 2), 4, 4)
            Dim r2 As SELRAZO.Parseur.GeoProjections.MyRectangleF = Me.mCC.mCarte.GetReelBoundsFromPTPBox(R)
            If r2.Contains(Pt) Then
                Me.mCC.mSelPoints.RemoveAt(i)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the mOp vertex object itself, the first match in ring order, which the caller
    ''' clones. It tests vertices in the same order and with the same square as IsOnContour, so
    ''' after a successful IsOnContour it does not return Nothing.
    ''' </summary>
    Private Function GetPointOnContour(ByVal Pt As SELRAZO.Parseur.GeoProjections.MyTriPoint) As SELRAZO.Parseur.GeoProjections.MyTriPoint
        Dim i As Integer
        For i = 0 To Me.mOp.Length - 1
            ' On vérifie si le point cliqué appartient au polygone
            Dim np As System.Drawing.PointF = Me.mCC.mCarte.GetPTPBoxFromReelCoordonnees(Me.mOp.Item(i))
            Dim R As New System.Drawing.Rectangle(CInt(np.X - 2), CInt(np.Y - 2), 4, 4)
            Dim r2 As SELRAZO.Parseur.GeoProjections.MyRectangleF = Me.mCC.mCarte.GetReelBoundsFromPTPBox(R)
            If r2.Contains(Pt) Then
                Return Me.mOp.Item(i)
            End If
        Next
        Return Nothing
    End Function
End Class
End Namespace
