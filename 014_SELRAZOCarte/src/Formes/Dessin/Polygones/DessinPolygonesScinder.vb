' Splits one polygon of a layer, or one zone of the map background, into two along a line the user
' draws on the map. Mouse releases on the map panel, routed here by SetHandlers, add a first point
' snapped to a border vertex, free intermediate points and a last snapped vertex, or delete a
' point. After each release GetPaths rebuilds the two halves and hands them to the map control as
' preview paths. Applying validates the line; CreerPolygones or CreerCartes then builds two new
' items from the halves, rewrites the attribute table through AjouterLigne and saves the result as
' .msh. The map control's selected points, cut paths, mode and mouse handlers are shared state,
' and Fermeture resets them when the window closes.
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Base
Imports Selrazo.Config
Imports System.Collections.Generic
Imports Selrazo.Windows.Forms.Librairies
Imports Selrazo.Parseur

Namespace Formes.Dessin.Polygones
Public Class DessinPolygonesScinder
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' Chooses what is split: Carte works on the zone at mIndex in the map background, Polygone on
    ''' mPoly in the layer whose key is mPolys.
    ''' </summary>
    Private Enum TypeDePolygone
        Carte
        Polygone
    End Enum
    ''' <summary>
    ''' Decides what the next mouse release on the map does; in Aucun, clicks are ignored.
    ''' </summary>
    Private Enum ModeEnum
        Aucun
        PremierPoint
        DessinPoints
        DernierPoint
        SupprimePoint
    End Enum
    Private oParent As DessinPolygones
    Private mCC As CartesControl
    ''' <summary>
    ''' Key of the layer in mCC.mCarte.mListeCouches that holds mPoly.
    ''' </summary>
    Private mPolys As String
    Private mPoly As MyPolygone
    Private mType As TypeDePolygone = TypeDePolygone.Polygone
    Private mIndex As Integer
    ''' <summary>
    ''' The two halves built by GetPaths, each a ring of border vertices followed by part of the cut
    ''' line; CreerCartes builds its zones from them.
    ''' </summary>
    Private mPts1 As New GeoProjections.MyTriPointArray
    Private mPts2 As New GeoProjections.MyTriPointArray
    ''' <summary>
    ''' Vertices of the outer ring being split, from GetMajeurPoints; the first and last drawn
    ''' points must equal one of them exactly.
    ''' </summary>
    Private mOp As Selrazo.Parseur.GeoProjections.MyTriPointArray
    ''' <summary>
    ''' Keeps SetHandlers and RemoveHandlers paired, so the map's handlers are swapped in and out
    ''' only once each.
    ''' </summary>
    Friend IsHandled As Boolean = False
    Private Mode As ModeEnum = ModeEnum.Aucun
    Private Declare Function SetParent Lib "user32" (ByVal hWndChild As IntPtr, ByVal hwndNewParent As IntPtr) As IntPtr
    ''' <summary>
    ''' Used from the polygon drawing window, which the Closing handler refreshes and shows again.
    ''' Unlike the next constructor, it reads the major points without opening any point store
    ''' first.
    ''' </summary>
    Public Sub New(ByVal oP As DessinPolygones, ByVal Appliform As Object, ByVal CC As CartesControl, ByVal Polys As String, ByVal Poly As MyPolygone)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        oParent = oP
        mCC = CC
        mPolys = Polys
        mPoly = Poly
        mOp = mPoly.GetMajeurPoints
        mType = TypeDePolygone.Polygone
        Me.TopMost = True
        Me.Owner = Appliform

    End Sub
    Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl, ByVal Polys As String, ByVal Poly As MyPolygone)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mCC = CC
        mPolys = Polys
        mPoly = Poly
        ' The layer's and the polygon's point stores are opened so GetMajeurPoints can read the
        ' points; only the layer's store is closed again.
        mPoly.Parent.OpenPTS()
        mPoly.OpenPTS()
        mOp = mPoly.GetMajeurPoints
        mPoly.Parent.ClosePTS()
        mType = TypeDePolygone.Polygone
        Me.TopMost = True
        Me.Owner = Appliform

    End Sub
    ''' <summary>
    ''' Splits zone Index of the map background. When CC is Nothing, no field is set and the window
    ''' gets no owner.
    ''' </summary>
    Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl, ByVal Index As Integer)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        If CC IsNot Nothing Then
            mCC = CC
            mIndex = Index
            mOp = mCC.mCarte.Item(Index).ToCarte.GetMajeurPoints
            mType = TypeDePolygone.Carte
            Me.TopMost = True
            Me.Owner = Appliform
        End If

    End Sub

    Private Sub DessinPolygonesScinder_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SetHandlers()
        AfficheMode()
    End Sub

    ''' <summary>
    ''' Applies the split. Both branches redraw behind a two-step progress bar and then close the
    ''' window, which runs Fermeture through the Closing handler.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Appliquer() Then
            Select Case mType
                Case TypeDePolygone.Carte
                    CreerCartes()
                    ' The map draws the zones its spatial index finds: the two new ones, not the old.
                    mCC.mCarte.ReBuildSpatialIndex()
                    mCC.InitialiseProgressBar(2)
                    mCC.onDemarreProgress()

                    mCC.mCarte.ReDraw()
                    mCC.onFinProgress()
                    mCC.P.Invalidate()
                    Me.Close()
                Case TypeDePolygone.Polygone
                    CreerPolygones()

                    mCC.InitialiseProgressBar(2)
                    mCC.onDemarreProgress()
                    mCC.mCarte.RedrawPolygones(False)
                    mCC.mCarte.RedrawBMPFinal()
                    mCC.onFinProgress()
                    mCC.P.Invalidate()
                    Me.Close()
            End Select

        End If
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Close()
    End Sub

    ''' <summary>
    ''' The map is put back to normal before the parent drawing window, when there is one, is
    ''' reinitialised, redrawn and shown again.
    ''' </summary>
    Private Sub DessinPolygonesScinder_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Fermeture()
        If Not oParent Is Nothing Then
            oParent.ReInitLID()
            oParent.Redraw()
            oParent.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The map keeps painting, as it draws the cut in DecoupePolygones mode, while its mouse
    ''' handling gives way to this window's.
    ''' </summary>
    Private Sub SetHandlers()
        If IsHandled = False Then
            mCC.RemoveHandlers()
            AddHandler mCC.P.Paint, AddressOf mCC.P_Paint
            AddHandler mCC.P.MouseDown, AddressOf P_MouseDown
            AddHandler mCC.P.MouseUp, AddressOf P_MouseUp
            IsHandled = True
        End If
    End Sub

    ''' <summary>
    ''' Undoes SetHandlers and hands the map control its own handlers back through mCC.SetHandlers.
    ''' </summary>
    Private Sub RemoveHandlers()
        If IsHandled Then
            RemoveHandler mCC.P.Paint, AddressOf mCC.P_Paint
            RemoveHandler mCC.P.MouseDown, AddressOf P_MouseDown
            RemoveHandler mCC.P.MouseUp, AddressOf P_MouseUp
            mCC.SetHandlers()
            IsHandled = False
        End If
    End Sub

    ''' <summary>
    ''' The drawn line and the preview halves are dropped, and the map returns to normal mode.
    ''' </summary>
    Private Sub Fermeture()
        RemoveHandlers()
        mCC.mSelPoints.Clear()
        If mCC.mDecoupePath1 IsNot Nothing Then
            mCC.mDecoupePath1.Dispose()
            mCC.mDecoupePath1 = Nothing
        End If
        If mCC.mDecoupePath2 IsNot Nothing Then
            mCC.mDecoupePath2.Dispose()
            mCC.mDecoupePath2 = Nothing
        End If
        mCC.Mode = ModificationMode.Normal
        mCC.P.Invalidate()
    End Sub

    ''' <summary>
    ''' Same test as the preview uses, but with messages shown for a bad first or last point.
    ''' </summary>
    Private Function Appliquer() As Boolean
        If IsValide(True) Then

            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' At least two points are needed. The first and last must sit on two different border
    ''' vertices, and every point in between must not. A middle point on the border, or a last point
    ''' on the first one's vertex, fails silently, even when msg is True.
    ''' </summary>
    Private Function IsValide(ByVal msg As Boolean) As Boolean

        ' A line needs at least its two border points.
        If mCC.mSelPoints.Count < 2 Then
            Return False
        Else
            For i As Integer = 0 To mCC.mSelPoints.Count - 1
                Dim Pt As GeoProjections.MyTriPoint = mCC.mSelPoints(i)
                If i = 0 Then
                    If Not IsOnContour(Pt) Then
                        If msg Then MsgBox("Le premier point du dessin n'appartient pas au bord du polygone. Réessayez !", MsgBoxStyle.Information, "Découper des zones")
                        Return False
                    End If
                ElseIf i = mCC.mSelPoints.Count - 1 Then
                    If Not IsOnContour(Pt) Then
                        If msg Then MsgBox("Le dernier point du dessin n'appartient pas au bord du polygone. Réessayez !", MsgBoxStyle.Information, "Découper des zones")
                        Return False
                    End If
                Else
                    If IsOnContour(Pt) Then
                        Return False
                    End If
                End If
            Next
        End If
        ' A line that starts and ends on the same vertex cuts nothing off.
        If GetIndiceDeb() = GetIndiceFin() Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Restarts the line: the points are cleared, and the next click must pick the first border
    ''' vertex.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        mCC.mSelPoints.Clear()
        Mode = ModeEnum.PremierPoint
        AfficheMode()
    End Sub

    ''' <summary>
    ''' Resumes adding intermediate points; this is refused with a warning while no point exists
    ''' yet.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If mCC.mSelPoints.Count > 0 Then
            Mode = ModeEnum.DessinPoints
            AfficheMode()
        Else
            LANGMESSAGES.GetAvertissement("Carte.116")
        End If
    End Sub

    ''' <summary>
    ''' The next click ends the line on a border vertex; at least one point must already exist.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If mCC.mSelPoints.Count > 0 Then
            Mode = ModeEnum.DernierPoint
            AfficheMode()
        Else
            LANGMESSAGES.GetAvertissement("Carte.115")
        End If
    End Sub
    ''' <summary>
    ''' The next click deletes a drawn point near it.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If mCC.mSelPoints.Count > 0 Then
            Mode = ModeEnum.SupprimePoint
            AfficheMode()
        Else
            LANGMESSAGES.GetAvertissement("Carte.114")
        End If
    End Sub
    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Mode = ModeEnum.Aucun Then Exit Sub


    End Sub
    ''' <summary>
    ''' Converts the click from panel pixels to real map coordinates and acts according to the mode.
    ''' Whatever happened, the preview halves are rebuilt and the panel is repainted.
    ''' </summary>
    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Mode = ModeEnum.Aucun Then Exit Sub

        Dim Pt As GeoProjections.MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(e.X, e.Y)
        If Mode = ModeEnum.PremierPoint Then
            If IsOnContour(Pt) Then
                ' The vertex itself is stored, cloned, rather than the click, so its X and Y equal
                ' a vertex of mOp exactly, as GetIndiceDeb and GetIndiceFin require.
                mCC.mSelPoints.Add(GetPointOnContour(Pt).Clone)
                Mode = ModeEnum.DessinPoints
                AfficheMode()

            Else
                LANGMESSAGES.GetAvertissement("Carte.112")
            End If

        ElseIf Mode = ModeEnum.DernierPoint Then
            If IsOnContour(Pt) Then
                mCC.mSelPoints.Add(GetPointOnContour(Pt).Clone)
                ' After the last point the mode drops to Aucun, so further clicks do nothing until
                ' a button picks a mode.
                Mode = ModeEnum.Aucun
                AfficheMode()

            Else
                LANGMESSAGES.GetAvertissement("Carte.112")
            End If

        ElseIf Mode = ModeEnum.DessinPoints Then
            ' Intermediate points must stay off the border; IsValide rejects a line with a middle
            ' point near a vertex.
            If Not IsOnContour(Pt) Then
                mCC.mSelPoints.Add(Pt)
            Else
                LANGMESSAGES.GetAvertissement("Carte.113")
            End If


        ElseIf Mode = ModeEnum.SupprimePoint Then
            ' A click that is not near any drawn point changes nothing.
            If IsOnSelPoint(Pt) Then
                RemoveSelPoint(Pt)
            End If
        End If
        GetPaths()
        mCC.P.Invalidate()
    End Sub
    Private Sub AfficheMode()
        Select Case Mode
            Case ModeEnum.Aucun
                Label1.Text = "Aucune action"
            Case ModeEnum.DernierPoint
                Label1.Text = "Sélection du dernier point"
            Case ModeEnum.DessinPoints
                Label1.Text = "Dessin des points intermédiaires"
            Case ModeEnum.PremierPoint
                Label1.Text = "Sélection du premier point"
            Case ModeEnum.SupprimePoint
                Label1.Text = "Suppression d'un point"
        End Select
    End Sub
    ''' <summary>
    ''' Rewrites the attribute table Pref.selrazo through a temporary file. Row i, which is compared
    ''' with 1-based row numbers, is dropped from its place, and two copies are appended at the end
    ''' with NewID1 and NewID2. Every row after i moves up by one.
    ''' </summary>
    Public Sub AjouterLigne(ByVal Pref As String, ByVal i As Integer, ByVal NewID1 As String, ByVal NewID2 As String)
        'Attention dégeu: ajout CONFIG.GENERAL.libs("TEMP")
        Dim IDIndex As Integer
        ' Position of the identifier column in the attribute table, or -1 when there is none; it
        ' comes from the map or from the layer, according to the target.
        Select Case mType
            Case TypeDePolygone.Carte
                IDIndex = mCC.mCarte.IDIndex
            Case TypeDePolygone.Polygone
                Dim Ps As MyPolygones = mCC.mCarte.mListeCouches(mPolys)
                IDIndex = Ps.IDIndex
        End Select

        Dim MT As New Selrazo.Data.MyTable
        MT.Fichier = Pref & ".selrazo"
        ' The new table is written under a free name in the TEMP folder and copied over the
        ' original at the end.
        Dim Name As String = Fonctions.GetFreeFile(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("TEMP"), "_temp", "selrazo")
        Dim MTW As New Selrazo.Data.MyTable
        MTW.NouveauFichier = Name
        Dim Vars As MyVariables = MT.VariablesAttributs
        ' A text identifier column is widened to fit the longer new ID. For example, with a column
        ' length of 4 and a NewID1 of 5 characters, the length becomes 5 before InitTab lays out
        ' the new table.
        If IDIndex > -1 Then
            Dim var As MyVariable = Vars(IDIndex)
            If var IsNot Nothing AndAlso Not MyVariable.IsTypeNumeric(var.mType) Then
                Dim l As Integer = var.Longueur
                If l < NewID1.Length Or l < NewID2.Length Then
                    Vars(IDIndex).Longueur = Math.Max(NewID1.Length, NewID2.Length)
                End If
            End If
        End If
        MTW.InitTab(Vars)
        Dim s As String()
        Dim sf As String()
        ' Rows are read 1 to N; every row but i is copied in order, and row i's values are kept in
        ' sf.
        For j As Integer = 1 To MT.N
            s = MT.RecupLigneTexte(j)
            If j <> i Then
                Vars.SetValues(s)
                MTW.RempliTab(Vars, True)
            Else
                sf = s
            End If

        Next
        'Modif ID
        If IDIndex > -1 Then sf(IDIndex) = NewID1
        ' The first copy of row i carries NewID1, and the second below carries NewID2, with all
        ' other attributes equal. With IDIndex -1, both copies keep the old identifier.
        Vars.SetValues(sf)
        MTW.RempliTab(Vars, True)

        'Nouvelle Ligne   
        If IDIndex > -1 Then sf(IDIndex) = NewID2

        Vars.SetValues(sf)
        MTW.RempliTab(Vars, True)

        ' The source table is closed and the new one finished before the copy overwrites the
        ' source file; mCC.DCBind runs before the temporary file is deleted.
        MT.CloseTable()
        MTW.RempliFin()
        IO.File.Copy(Name, MT.Fichier, True)
        mCC.DCBind()
        IO.File.Delete(Name)
    End Sub
    ''' <summary>
    ''' Asks for a new layer name and copies the layer's table there. Returns the chosen path
    ''' without extension, or an empty string when the dialog is cancelled.
    ''' </summary>
    Friend Function EnregistrerPolysGroupeSous(ByVal Ps As MyPolygones) As String
        Dim rep As DialogResult
        Dim filesave As New SaveFile
        filesave.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        filesave.IsValideNameCouche = True

        rep = filesave.ShowDialog()
        If rep = DialogResult.OK Then
            Dim NewName As String = filesave.FileNameWithoutExtension
            ' The copy is skipped when the chosen name is the table itself, compared without
            ' regard to case.
            If NewName.ToLower & ".selrazo" <> Ps.TableSELRAZO.Fichier.ToLower Then System.IO.File.Copy(Ps.TableSELRAZO.Fichier, NewName & ".selrazo", True)
            Return NewName
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Replaces mPoly in its layer with two new polygons built from the preview halves, then
    ''' updates the table and the file positions and saves the layer.
    ''' </summary>
    Private Sub CreerPolygones()
        Dim Pref As String
        Dim p As GeoProjections.MyRectangleF = mCC.mCarte.Bounds

        'Création en mémoire des polygones
        Dim P1 As MyPolygone
        Dim P2 As MyPolygone
        '--------------------------------------------
        Pref = ""

        Dim rep As DialogResult
        ' Yes saves the result under a name the user picks. No overwrites the layer's own files,
        ' taking the table path without its extension as the prefix.
        rep = LANGMESSAGES.GetOuiNon("Carte.30")
        If rep = System.Windows.Forms.DialogResult.Yes Then
            Pref = EnregistrerPolysGroupeSous(mCC.mCarte.mListeCouches.Item(mPolys))
        Else
            Pref = mCC.mCarte.mListeCouches.Item(mPolys).TableSELRAZO.Fichier
            Pref = Pref.Substring(0, Pref.LastIndexOf("."))
        End If

        ' Nothing is changed when no table file exists under the prefix.
        If Not System.IO.File.Exists(Pref & ".selrazo") Then
            LANGMESSAGES.GetAvertissement("Carte.26")
            Exit Sub
        End If
        '--------------------------------------------
        P1 = New MyPolygone
        'Scinder le polygone à partir du fichier selrazo
        P1.Identifiant = mCC.mCarte.mListeCouches.Item(mPolys).GetFreeID(mPoly.Identifiant)

        P1.IsDessine = True
        mCC.mCarte.mListeCouches.Item(mPolys).AddIfNotExist(P1)

        P2 = New MyPolygone
        ' P2's identifier is requested after P1 has been added, so this lookup runs against a
        ' layer that already holds P1.
        P2.Identifiant = mCC.mCarte.mListeCouches.Item(mPolys).GetFreeID(mPoly.Identifiant)

        P2.IsDessine = True
        mCC.mCarte.mListeCouches.Item(mPolys).AddIfNotExist(P2)
        '--------------------------------------------

        For i As Integer = 0 To mCC.mDecoupePath1.PathPoints.Length - 1
            ' The outlines come from the preview paths, which GetPaths built from mPts1 and mPts2,
            ' so the new polygons match the halves shown on screen.
            Dim oP As PointF = mCC.mDecoupePath1.PathPoints(i)
            P1.mPts("1").AddPoint(oP.X, oP.Y, True)
        Next
        'copy path2
        For i As Integer = 0 To mCC.mDecoupePath2.PathPoints.Length - 1
            Dim oP As PointF = mCC.mDecoupePath2.PathPoints(i)
            P2.mPts("1").AddPoint(oP.X, oP.Y, True)

        Next
        'Traitement points du bord
        If mPoly.mPts.Count > 1 Then

            ' Every ring of the original except the outer one at index j goes to P1 only; P2 gets
            ' just its outline.
            Dim j As Integer = mPoly.mPts.GetMajeurPointsIndex

            For i As Integer = 0 To mPoly.mPts.Count - 1
                If i <> j Then
                    P1.mPts.Add(mPoly.mPts.Item(i).Clone)
                End If
            Next
        End If
        '--------------------------------------------
        '--------------------------------------------

        Dim Ps As MyPolygones = mCC.mCarte.mListeCouches.Item(mPolys)

        If Not Ps.TableSELRAZO Is Nothing Then
            ' Row of the original in the attribute table; -1 leaves the table untouched.
            Dim i As Integer = mPoly.IndexPostionDansFichier
            If i > -1 Then

                ' Worked example: with five polygons and the original at row 2, Count is 7 once
                ' both halves are added, so P1 starts at 6 and P2 at 7. The loop below lowers both
                ' to 5 and 6, the rows AjouterLigne appends.
                P1.IndexPostionDansFichier = Ps.Count - 1
                P2.IndexPostionDansFichier = Ps.Count

                AjouterLigne(Pref, i, P1.Identifiant, P2.Identifiant)
                For j As Integer = 0 To Ps.Count - 1
                    Dim c As MyPolygone = Ps.Item(j)
                    ' Row i has left its place, so every item stored after it, the two new ones
                    ' included, moves up one row; the original itself, at i, is unaffected.
                    If c.IndexPostionDansFichier > i Then
                        c.IndexPostionDansFichier -= 1 'Décaler d'un cran la case graphique puisqu'on a une ligne supplémentaire dans la lid

                    End If
                Next
            End If

        End If
        ' The original leaves the layer only after its row has been copied; the layer is then
        ' flagged for drawing and saved under the prefix.
        mCC.mCarte.mListeCouches.Item(mPolys).Remove(mPoly.Identifiant)

        mCC.mCarte.mListeCouches.Item(mPolys).SetDessine(True)
        EnregistrerPolysGroupeSous(Pref, mCC.mCarte.mListeCouches.Item(mPolys))
    End Sub
    ''' <summary>
    ''' Map-background variant of the save-as dialog: it copies the map's table to the chosen name
    ''' and returns that name without extension, or an empty string on cancel.
    ''' </summary>
    Friend Function EnregistrerCartesSous() As String
        Dim rep As DialogResult
        Dim filesave As New SaveFile
        filesave.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        filesave.IsValideNameCouche = True

        rep = filesave.ShowDialog()
        If rep = DialogResult.OK Then
            Dim NewName As String = filesave.FileNameWithoutExtension
            If NewName.ToLower & ".selrazo" <> mCC.mCarte.TableSELRAZO.Fichier.ToLower Then System.IO.File.Copy(mCC.mCarte.TableSELRAZO.Fichier, NewName & ".selrazo", True)
            Return NewName
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Writes the split layer to Pref.msh; its table Pref.selrazo already holds the split rows.
    ''' </summary>
    Friend Sub EnregistrerPolysGroupeSous(ByVal Pref As String, ByVal Ps As Selrazo.Carte.Couches.MyPolygones)
        Dim CV As New Formats.MSH.MyMIGtoMSH
        CV.Save(Pref, Ps, mCC.mCarte.Projection, mCC.mCarte.OrigineBounds, False, Ps.IsOpenPTS)
        Ps.FichierSourceMSH = Pref & ".msh"
        Ps.TableSELRAZO.Fichier = Pref & ".selrazo"
    End Sub

    ''' <summary>
    ''' Writes the split map background to Pref.msh; its table Pref.selrazo already holds the split
    ''' rows, so it is made the map's table before the save, which would otherwise copy the old one.
    ''' </summary>
    Friend Sub EnregistrerCartesSous(ByVal Pref As String)
        mCC.mCarte.TableSELRAZO.Fichier = Pref & ".selrazo"
        Dim CV As New Formats.MSH.MyMIGtoMSH
        CV.Save(Pref, mCC.mCarte, mCC.mCarte.IsOpenPTS)
        mCC.mCarte.FichierSourceMSH = Pref & ".msh"
    End Sub

    ''' <summary>
    ''' Replaces zone mIndex of the map background with two zones built from mPts1 and mPts2, then
    ''' updates the table and the file positions and saves the map.
    ''' </summary>
    Private Sub CreerCartes()
        Dim Pref As String = ""

        Dim rep As DialogResult
        rep = LANGMESSAGES.GetOuiNon("Carte.30")
        If rep = System.Windows.Forms.DialogResult.Yes Then
            Pref = EnregistrerCartesSous()
        Else
            ' The table path without its extension is the prefix when the user keeps the current
            ' files.
            Pref = mCC.mCarte.TableSELRAZO.Fichier.Substring(0, mCC.mCarte.TableSELRAZO.Fichier.LastIndexOf("."))
        End If

        If Not System.IO.File.Exists(Pref & ".selrazo") Then
            LANGMESSAGES.GetAvertissement("Carte.26")
            Exit Sub
        End If
        '--------------------------------------------
        'Création en mémoire des polygones
        Dim C1 As MyCarte
        Dim C2 As MyCarte
        '--------------------------------------------
        C1 = New MyCarte
        ' The zone index as text is the base for both free identifiers; C1 is added before C2's
        ' lookup.
        C1.Identifiant = mCC.mCarte.GetFreeID(mIndex.ToString)
        mCC.mCarte.Add(C1, False)
        For Each Pt As MyPoint In C1.mPts
            Pt.CalculCentre()
        Next

        C2 = New MyCarte
        C2.Identifiant = mCC.mCarte.GetFreeID(mIndex.ToString)
        mCC.mCarte.Add(C2, False)
        For Each Pt As MyPoint In C2.mPts
            Pt.CalculCentre()
        Next
        '--------------------------------------------

        ' The two zones hold their points in memory: the map is saved from them.
        C1.IsOpenPTS = True
        C2.IsOpenPTS = True
        ' The first ring of each zone gets its half's points, with the first point appended when
        ' the last one differs, so the ring is closed. The halves must come from GetPaths on the
        ' current valid line, which every mouse release ensures.
        C1.mPts("1").mOp = mPts1
        If mPts1(mPts1.Count - 1).Equals(mPts1(0)) = False Then
            C1.mPts("1").AddPoint(mPts1(0), True)
        End If

        C2.mPts("1").mOp = mPts2
        If mPts2(mPts2.Count - 1).Equals(mPts2(0)) = False Then
            C2.mPts("1").AddPoint(mPts2(0), True)
        End If
        'Traitement points du bord
        If mCC.mCarte.Item(mIndex).ToCarte.mPts.Count > 1 Then

            ' As with polygons, every ring of the original other than its outer one is copied into
            ' C1 only.
            Dim j As Integer = mCC.mCarte.Item(mIndex).ToCarte.mPts.GetMajeurPointsIndex

            For i As Integer = 0 To mCC.mCarte.Item(mIndex).ToCarte.mPts.Count - 1
                If i <> j Then
                    C1.mPts.Add(mCC.mCarte.Item(mIndex).ToCarte.mPts.Item(i).Clone)
                End If
            Next
        End If
        ' The bounds are taken from the new points, since the zones were created empty.
        C1.Bounds = C1.mPts.GetBounds
        C2.Bounds = C2.mPts.GetBounds

        '--------------------------------------------

        If Not mCC.mCarte.TableSELRAZO Is Nothing Then
            ' Same row shift as in CreerPolygones: the two new zones take the last two positions,
            ' and everything after row i moves up one.
            Dim i As Integer = mCC.mCarte.Item(mIndex).IndexPostionDansFichier
            If i > -1 Then

                C1.IndexPostionDansFichier = mCC.mCarte.Count - 1
                C2.IndexPostionDansFichier = mCC.mCarte.Count

                AjouterLigne(Pref, i, C1.Identifiant, C2.Identifiant)
                For j As Integer = 0 To mCC.mCarte.Count - 1
                    Dim c As MyCarte = mCC.mCarte.Item(j)
                    If c.IndexPostionDansFichier > i Then
                        c.IndexPostionDansFichier -= 1 'Décaler d'un cran la case graphique puisqu'on a une ligne supplémentaire dans la lid

                    End If
                Next
            End If

        End If
        ' The original zone is removed once the table is rewritten, and the map is then saved
        ' under the prefix.
        mCC.mCarte.Remove(mIndex, True)

        EnregistrerCartesSous(Pref)

    End Sub
    ''' <summary>
    ''' Builds both halves from mOp and the drawn line. While the line is not valid, the preview
    ''' paths are dropped and the halves keep their last values.
    ''' </summary>
    Private Sub GetPaths()
        If Not IsValide(False) Then
            If mCC.mDecoupePath1 IsNot Nothing Then
                mCC.mDecoupePath1.Dispose()
                mCC.mDecoupePath1 = Nothing
            End If
            If mCC.mDecoupePath2 IsNot Nothing Then
                mCC.mDecoupePath2.Dispose()
                mCC.mDecoupePath2 = Nothing
            End If
            Exit Sub
        End If
        mPts1 = New GeoProjections.MyTriPointArray
        mPts2 = New GeoProjections.MyTriPointArray
        Dim iDeb As Integer = GetIndiceDeb()
        Dim iFin As Integer = GetIndiceFin()

        ' IsValide has refused iDeb = iFin, so one branch always fills both halves.
        If iFin < iDeb Then
            ' Line drawn against vertex order. With six vertices, iDeb 4, iFin 1 and points S0 to
            ' S3: mPts1 is v1 v2 v3 v4 S1 S2 S3 and mPts2 is v4 v5 v0 v1 S2 S1 S0. Each ring ends
            ' on a point equal to its first vertex.
            For i As Integer = iFin To iDeb
                mPts1.Add(mOp(i))

            Next
            For i As Integer = 1 To mCC.mSelPoints.Count - 1
                mPts1.Add(mCC.mSelPoints(i))
            Next
            For i As Integer = iDeb To mOp.Length - 1
                mPts2.Add(mOp(i))
            Next
            For i As Integer = 0 To iFin
                mPts2.Add(mOp(i))
            Next
            For i As Integer = mCC.mSelPoints.Count - 2 To 0 Step -1
                mPts2.Add(mCC.mSelPoints(i))
            Next

        ElseIf iDeb < iFin Then
            ' Line drawn with vertex order. With six vertices, iDeb 1, iFin 4 and points S0 to S3:
            ' mPts1 is v1 v2 v3 v4 S2 S1 S0 and mPts2 is v4 v5 v0 v1 S1 S2 S3.
            For i As Integer = iDeb To iFin
                mPts1.Add(mOp(i))
            Next
            For i As Integer = mCC.mSelPoints.Count - 2 To 0 Step -1
                mPts1.Add(mCC.mSelPoints(i))
            Next
            For i As Integer = iFin To mOp.Length - 1
                mPts2.Add(mOp(i))
            Next
            For i As Integer = 0 To iDeb
                mPts2.Add(mOp(i))
            Next
            For i As Integer = 1 To mCC.mSelPoints.Count - 1
                mPts2.Add(mCC.mSelPoints(i))
            Next
        End If

        ' The old paths are disposed before new ones replace them in the map control, which paints
        ' them.
        If mCC.mDecoupePath1 IsNot Nothing Then mCC.mDecoupePath1.Dispose()
        mCC.mDecoupePath1 = New Drawing2D.GraphicsPath
        mCC.mDecoupePath1.AddPolygon(mPts1.ToTableauPointf)
        If mCC.mDecoupePath2 IsNot Nothing Then mCC.mDecoupePath2.Dispose()
        mCC.mDecoupePath2 = New Drawing2D.GraphicsPath
        mCC.mDecoupePath2.AddPolygon(mPts2.ToTableauPointf)
    End Sub
    ''' <summary>
    ''' Returns the first index in mOp whose X and Y equal those of the first drawn point exactly.
    ''' When nothing matches, the loop ends and the function returns 0, the Integer default.
    ''' </summary>
    Private Function GetIndiceDeb() As Integer
        Dim Pt1 As GeoProjections.MyTriPoint = mCC.mSelPoints.Item(0)
        For i As Integer = 0 To mOp.Length - 1
            Dim Pt2 As GeoProjections.MyTriPoint = mOp(i)
            If Pt1.X = Pt2.X And Pt1.Y = Pt2.Y Then
                Return i
            End If
        Next
    End Function
    ''' <summary>
    ''' Same exact match as GetIndiceDeb, for the last drawn point.
    ''' </summary>
    Private Function GetIndiceFin() As Integer
        Dim Pt1 As GeoProjections.MyTriPoint = mCC.mSelPoints.Item(mCC.mSelPoints.Count - 1)
        For i As Integer = 0 To mOp.Length - 1
            Dim Pt2 As GeoProjections.MyTriPoint = mOp(i)
            If Pt1.X = Pt2.X And Pt1.Y = Pt2.Y Then
                Return i
            End If
        Next
    End Function
    ''' <summary>
    ''' Each vertex is turned into panel pixels, surrounded by a 4 by 4 pixel square and turned back
    ''' into real bounds. The tolerance is therefore about 2 pixels at any zoom. Returns False when
    ''' no vertex is that close.
    ''' </summary>
    Private Function IsOnContour(ByVal Pt As GeoProjections.MyTriPoint) As Boolean

        For i As Integer = 0 To mOp.Length - 1
            Dim ptf As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(mOp(i))
            Dim r As New Rectangle(ptf.X - 2, ptf.Y - 2, 4, 4)
            Dim Bds As Selrazo.Parseur.GeoProjections.MyRectangleF = mCC.mCarte.GetReelBoundsFromPTPBox(r)
            If Bds.Contains(Pt) Then

                Return True
            End If
        Next
    End Function
    ''' <summary>
    ''' Same 2 pixel test as IsOnContour, against the drawn points instead of the border.
    ''' </summary>
    Private Function IsOnSelPoint(ByVal Pt As GeoProjections.MyTriPoint) As Boolean

        For i As Integer = 0 To mCC.mSelPoints.Count - 1
            Dim ptf As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(mCC.mSelPoints(i))
            Dim r As New Rectangle(ptf.X - 2, ptf.Y - 2, 4, 4)
            Dim Bds As Selrazo.Parseur.GeoProjections.MyRectangleF = mCC.mCarte.GetReelBoundsFromPTPBox(r)
            If Bds.Contains(Pt) Then

                Return True
            End If
        Next

    End Function
    ''' <summary>
    ''' Removes only the first drawn point, in list order, within 2 pixels of the click.
    ''' </summary>
    Private Sub RemoveSelPoint(ByVal Pt As GeoProjections.MyTriPoint)

        For i As Integer = 0 To mCC.mSelPoints.Count - 1
            Dim ptf As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(mCC.mSelPoints(i))
            Dim r As New Rectangle(ptf.X - 2, ptf.Y - 2, 4, 4)
            Dim Bds As Selrazo.Parseur.GeoProjections.MyRectangleF = mCC.mCarte.GetReelBoundsFromPTPBox(r)
            If Bds.Contains(Pt) Then
                mCC.mSelPoints.RemoveAt(i)
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the first vertex in mOp order within 2 pixels of Pt, or Nothing when none is close;
    ''' callers test IsOnContour first.
    ''' </summary>
    Private Function GetPointOnContour(ByVal Pt As GeoProjections.MyTriPoint) As GeoProjections.MyTriPoint
        Dim Bds As Selrazo.Parseur.GeoProjections.MyRectangleF
        For i As Integer = 0 To mOp.Length - 1
            Dim ptf As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(mOp(i))
            Dim r As New Rectangle(ptf.X - 2, ptf.Y - 2, 4, 4)
            Bds = mCC.mCarte.GetReelBoundsFromPTPBox(r)
            If Bds.Contains(Pt) Then
                Return mOp(i)
            End If
        Next

    End Function
End Class
End Namespace
