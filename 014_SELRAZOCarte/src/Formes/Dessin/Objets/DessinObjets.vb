' A tool window for managing named groups of map objects and their identifiers, and for redrawing
' one object's geometry on the map of a CartesControl. SetCarteControl must run before any
' handler, since every handler uses mCC and mObjets without checking them. The SelGR and SelID
' boxes hold the current group and identifier, and ListeGR and ListeID are rebuilt from the shared
' collection. Drawing works on a clone placed in mCC.mSelObjet while the control is in
' DessinObjets mode. Button3_Click writes that clone back into the group and redraws, and most
' handlers call it first so a drawing in progress is saved before the selection changes.
Option Strict On
Option Explicit On
Imports Selrazo.Carte.Couches.Objets
Imports Selrazo.Config
Imports Selrazo.Windows.Forms

Namespace Formes.Dessin.Objets
''' <summary>
''' The toolbox stays above its owner form, and its changes reach the map because it edits the map's
''' own object collection.
''' </summary>
Public Class DessinObjets
    Inherits MyToolBoxStyle
    'Declaration du under controle qui sera utilisé par le toolbox
    Private mCC As CartesControl
    ''' <summary>
    ''' Set by SetCarteControl to the same collection as mCC.mCarte.mObjets, so adding or removing
    ''' here changes the map directly.
    ''' </summary>
    Friend mObjets As MyGroupesObjets

    'Constructeur. il est obligatoire de passer la form propriétaire associée pour le bon fonctionnement
    Public Sub New(ByVal Appliform As System.Windows.Forms.Form)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez toute initialisation après l'appel à InitializeComponent().
        'La form est toujours en topmost
        Me.TopMost = True
        'la form appliform est le owner de cette fiche, ainsi la carte hérite des formes associéàes
        Me.Owner = Appliform
    End Sub

    Private Declare Function SetParent Lib "user32" (ByVal hWndChild As IntPtr, ByVal hwndNewParent As IntPtr) As IntPtr

    'inialise le controle de carte en cours
    Friend Sub SetCarteControl(ByVal CC As CartesControl)
        ' Stores the map control and binds mObjets before Init fills the lists, because ReInitLGR
        ' reads both.
        mCC = CC
        mObjets = mCC.mCarte.mObjets
        Me.Init()
    End Sub
    'initialise les caractéristiques du toolbox
    Friend Sub Init()
        Me.ReInitLGR()
    End Sub

    Friend Sub ReInitLGR()
        ' Rebuilds the group list from the dictionary keys. It keeps the current SelGR choice if
        ' that group still exists and otherwise shows the first group. With no groups, the list
        ' text is left as it was.
        ListeGR.Items.Clear()
        For Each O As DictionaryEntry In mCC.mCarte.mObjets
            ListeGR.Items.Add(O.Key)
        Next
        If mObjets.CleExiste(SelGR.Text) Then
            ListeGR.Text = SelGR.Text
        ElseIf ListeGR.Items.Count > 0 Then
            ListeGR.Text = CStr(ListeGR.Items(0))
        End If
    End Sub
    Friend Sub ReInitLID()
        Dim ob As MyObjets
        ' Callers only reach this after checking CleExiste(SelGR.Text), so the lookup assumes the
        ' selected group exists.
        ob = mObjets(SelGR.Text)
        ListeID.Items.Clear()
        For i As Integer = 0 To ob.Count - 1
            ListeID.Items.Add(ob(i).ID)
        Next
        ' Keeps the selected identifier if it is still in the group, otherwise falls back to the
        ' first one. An empty group leaves the text unchanged.
        If ob.ObjetExiste(SelID.Text) Then
            ListeID.Text = SelID.Text
        ElseIf ob.Count > 0 Then
            ListeID.Text = CStr(ListeID.Items(0))
        End If

    End Sub

    Private Sub ListeGR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeGR.SelectedIndexChanged
        ' The pending drawing is saved before SelGR or SelID change. Button3_Click writes to
        ' whatever group and identifier are selected when it runs, so saving afterwards would
        ' store the clone under the new selection.
        If mCC.Mode = Fonctions.ModificationMode.DessinObjets Then
            Button3_Click(Nothing, Nothing)
        End If
        If mObjets.CleExiste(ListeGR.Text) Then
            SelGR.Text = ListeGR.Text
            ReInitLID()
        Else
            Info.Text = LANGMESSAGES.GetStringByNumber("Carte.131")
            ' Clearing SelGR makes later handlers see no group, so they report a message instead
            ' of acting.
            SelGR.Text = ""
        End If
    End Sub

    Private Sub ListeID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeID.SelectedIndexChanged
        If mCC.Mode = Fonctions.ModificationMode.DessinObjets Then
            Button3_Click(Nothing, Nothing)
        End If
        If mObjets.CleExiste(SelGR.Text) Then
            Dim Obj As MyObjets
            Obj = mObjets(SelGR.Text)
            If Obj.ObjetExiste(ListeID.Text) Then
                SelID.Text = ListeID.Text
            Else
                Info.Text = LANGMESSAGES.GetStringByNumber("Carte.133")
                SelID.Text = ""
            End If
        Else
            Info.Text = LANGMESSAGES.GetStringByNumber("Carte.133")
            SelID.Text = ""
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If mCC.Mode = Fonctions.ModificationMode.DessinObjets Then
            Button3_Click(Nothing, Nothing)
        End If
        ' Duplicate group names are refused. The new group is created only after its properties
        ' dialog is confirmed.
        If mObjets.CleExiste(AddGR.Text) Then
            Info.Text = LANGMESSAGES.GetStringByNumber("Carte.132", "GR", AddGR.Text)
        Else
            Dim Obj As MyObjets = New MyObjets
            Dim Dial As DessinObjetsProprietes
            Dial = New DessinObjetsProprietes(mCC.mCarte)

            ' The toolbox is hidden while the modal dialog is open and shown again on both OK and
            ' cancel. Cancel leaves without adding anything.
            Me.Visible = False ' Plus longtemps, pour profiter du temps d'attente lié à la création de GrilleControl
            If Dial.ShowDialog() = DialogResult.OK Then
                Obj.GetProprietesFromObjets(Dial.mObjets)
                Me.Visible = True
            Else
                Me.Visible = True
                Exit Sub
            End If

            Info.Text = "Le groupe d'objets a été ajouté"
            ' The group is stored under the name as typed, while the selection takes its
            ' upper-case form before the lists are rebuilt.
            mObjets.Add(AddGR.Text, Obj)

            SelGR.Text = AddGR.Text.ToUpper
            SelID.Text = ""
            AddID.Text = ""

            Me.ReInitLGR()

        End If
    End Sub

    Private Sub Button6_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If (mObjets.CleExiste(SelGR.Text)) Then
            If (LANGMESSAGES.GetOkCancel("Carte.128", "GR", SelGR.Text) = System.Windows.Forms.DialogResult.OK) Then
                ' Deleting a group drops any drawing in progress without saving it: the mode goes
                ' back to Normal and the temporary object is cleared before the map is redrawn.
                mObjets.Remove(SelGR.Text)
                mCC.Mode = Fonctions.ModificationMode.Normal
                mCC.mSelObjet = Nothing
                Info.Text = "Le groupe d'objets a été supprimé"
                SelGR.Text = ""
                SelID.Text = ""
                AddID.Text = ""
                Me.ReInitLGR()
                Me.Redraw()
            Else
                Info.Text = "Le groupe d'objets n'a pas été supprimé"
            End If
        Else
            Info.Text = "Le groupe de réseaux n'a pas été supprimé"
        End If
    End Sub


    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If (mObjets.CleExiste(SelGR.Text)) Then
            ' The dialog starts from the existing group. Its properties are copied back only on
            ' OK, and the map is redrawn only in that case.
            Dim Dial As New DessinObjetsProprietes(mCC.mCarte, mObjets(SelGR.Text))
            Me.Visible = False
            If Dial.ShowDialog() = DialogResult.OK Then
                mObjets(SelGR.Text).GetProprietesFromObjets(Dial.mObjets)
                Me.Redraw()
            End If
            Dial.Close()
            Me.Visible = True
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If mCC.Mode = Fonctions.ModificationMode.DessinObjets Then
            Button3_Click(Nothing, Nothing)
        End If
        If mObjets.CleExiste(SelGR.Text) Then
            ' A new identifier must be non-empty and not already in the group. An empty identifier
            ' falls to the ElseIf message whether or not it exists.
            If Not (mObjets(SelGR.Text).ObjetExiste(AddID.Text)) And AddID.Text <> "" Then
                Info.Text = "L'identifiant associé au groupe d'objets " & SelGR.Text & " a bien été ajouté"
                If IsMessage.Checked Then
                    MsgBox("Vous devez maintenant dessiner l'objet en cliquant sur le bouton 'Commencer le dessin de l'objet'.", MsgBoxStyle.Information, "Dessin d'objets")
                End If
                Dim rv As MyObjet
                ' The new object gets only its identifier here. Its geometry is drawn later
                ' through Button4_Click.
                rv = New MyObjet
                rv.ID = AddID.Text
                SelID.Text = AddID.Text
                mObjets(SelGR.Text).Add(rv)
                Me.ReInitLID()
            ElseIf AddID.Text = "" Then
                Info.Text = "L'identifiant sélectionné ne doit pas être vide"
            Else
                Info.Text = "L'identifiant sélectionné existe déjà"
            End If
        Else
            Info.Text = "Le groupe sélectionné n'existe pas"
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If mObjets.CleExiste(SelGR.Text) Then
            If mObjets(SelGR.Text).ObjetExiste(SelID.Text) Then
                Info.Text = "L'identifiant " & SelID.Text & " associé au groupe d'objets " & SelGR.Text & " a bien été supprimé"
                ' If a drawing is active, it is dropped rather than saved, because its identifier
                ' no longer exists.
                Me.mObjets(SelGR.Text).Remove(SelID.Text)
                If mCC.Mode = Fonctions.ModificationMode.DessinObjets Then
                    mCC.Mode = Fonctions.ModificationMode.Normal
                    mCC.mSelObjet = Nothing
                End If
                Me.ReInitLID()
                Me.Redraw()
            Else
                Info.Text = "L'identifiant sélectionné n'existe pas"
            End If
        Else
            Info.Text = "Le groupe sélectionné n'existe pas"
        End If
    End Sub
    Private Sub Redraw()
        ' The progress bar has two steps, one for each redraw: objects first, then the final
        ' bitmap built from them. Invalidating P then repaints the map.
        mCC.InitialiseProgressBar(2)
        mCC.onDemarreProgress()
        mCC.mCarte.RedrawObjets()
        mCC.mCarte.RedrawBMPFinal()
        mCC.onFinProgress()
        mCC.P.Invalidate()
    End Sub

    'Si le groupe et l'identifiant sont définis alors on passe en mode dessin d'objet
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If mCC.Mode = Fonctions.ModificationMode.DessinObjets Then
            Button3_Click(Nothing, Nothing)
        End If
        If mObjets.CleExiste(SelGR.Text) Then
            Dim Obj As MyObjets
            Obj = mObjets(SelGR.Text)
            'Si l'identifiant éxsite:
            If Obj.ObjetExiste(SelID.Text) Then
                ' The hint differs by shape. Rectangles and ellipses are drawn by dragging, and
                ' other types by clicking points, starting from the second point.
                Select Case (Obj.mType)
                    Case MyObjet.TypeObjet.Rectangle, MyObjet.TypeObjet.Ellipse
                        If (IsMessage.Checked = True) Then
                            MsgBox("Cliquez sur la carte, et maintenez le bouton enfoncé en étirant le rectangle." & vbNewLine & _
                                   "Relachez quand vous avez fini." & vbNewLine & _
                                   "Vous pouvez recommencer l'opération si le dessin ne vous convient pas." & vbNewLine & _
                                   "Une fois le dessin terminé, cliquez sur le bouton 'Ajouter l'objet au groupe'", MsgBoxStyle.Information, "Dessin d'objets")
                        End If
                    Case Else
                        If (IsMessage.Checked = True) Then
                            MsgBox("Cliquez sur la carte pour dessiner l'objet." & vbNewLine & _
                                   "Le dessin ne s'effectue qu'à partir du deuxième point." & vbNewLine & _
                                   "Cliquez sur le bouton 'Ajouter l'objet au groupe' pour finaliser le dessin", MsgBoxStyle.Information, "Dessin d'objets")
                        End If
                End Select
                ' Drawing edits a clone, so the stored object stays untouched until Button3_Click
                ' commits the clone.
                mCC.mSelObjet = CType(Obj(SelID.Text).Clone(), MyObjet) ' Objet copié dans une zone temp
                mCC.Mode = Fonctions.ModificationMode.DessinObjets ' Mode dessin d'objets
                mCC.Focus()
                Select Case (Obj.mType)
                    Case MyObjet.TypeObjet.Rectangle, MyObjet.TypeObjet.Ellipse
                        ' Only for rectangles and ellipses is the toolbox hidden while dragging.
                        ' For other types it stays visible so the user can press the finish
                        ' button.
                        MyBase.Visible = False
                End Select
            Else
                Info.Text = "L'identifiant sélectionné n'existe pas"
            End If
        Else
            Info.Text = "Le groupe sélectionné n'existe pas"
        End If
    End Sub

    ''' <summary>
    ''' Friend, and called from several handlers to commit the drawing. It exits without changing
    ''' the mode if the group or identifier is missing or no temporary object exists.
    ''' </summary>
    Friend Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Not (mCC.mCarte.mObjets.CleExiste(Me.SelGR.Text)) Then Exit Sub
        If Not (mCC.mCarte.mObjets(SelGR.Text).ObjetExiste(SelID.Text)) Then Exit Sub
        If mCC.mSelObjet Is Nothing Then Exit Sub
        ' Replaces the stored object by removing it and adding a fresh clone of the temporary one.
        ' This lets mSelObjet be set to Nothing afterwards without affecting the stored copy.
        mCC.mCarte.mObjets(SelGR.Text).Remove(SelID.Text)
        mCC.mCarte.mObjets(SelGR.Text).Add(CType(mCC.mSelObjet.Clone(), MyObjet))
        mCC.Mode = Fonctions.ModificationMode.Normal ' Mode normal :)
        mCC.InitialiseProgressBar(2) ' On initialise la barre de progression avec le nombre d'étapes
        mCC.onDemarreProgress() ' La barre se met en place
        mCC.mCarte.RedrawObjets() ' Redessiner uniquement les objets
        mCC.mCarte.RedrawBMPFinal()
        mCC.onFinProgress() ' On enlève la barre de progression
        mCC.mSelObjet = Nothing
        mCC.P.Invalidate()
    End Sub


    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' SI Le dessin est activé
        If mCC.Mode = Fonctions.ModificationMode.DessinObjets Then
            ' Removes the last drawn point. For example, with 3 points, ReDim Preserve T(1) keeps
            ' indexes 0 and 1, and with a single point mOp becomes Nothing. ReDim Preserve builds
            ' a new array, so it must be assigned back to mOp. A Nothing point array changes
            ' nothing.
            Dim T() As System.Drawing.PointF = mCC.mSelObjet.mOp 'Récupérer les points de l'objet temporaire
            If Not (IsNothing(T)) Then 'Si le tableau de points existe
                If T.Length > 1 Then ' S'il y a plus d'un point
                    ReDim Preserve T(T.Length - 2) ' on supprime un point
                    mCC.mSelObjet.mOp = T ' On applique le nouveau tableau de points
                    mCC.P.Invalidate()
                ElseIf T.Length = 1 Then
                    mCC.mSelObjet.mOp = Nothing ' S'il n'y a plus qu'un point, alors toutes les ressources sont libérées
                    mCC.P.Invalidate()
                Else
                    Info.Text = "Le réseau sélectionné ne possède plus de points" ' Sinon aucune modification
                End If
            End If
        End If
    End Sub


    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        If mCC.Mode = Fonctions.ModificationMode.DessinObjets Then
            Button3_Click(Nothing, Nothing)
        End If
        ' The mode is forced to Normal even if nothing was saved, so closing never leaves the map
        ' in drawing mode.
        mCC.Mode = Fonctions.ModificationMode.Normal
        mCC.Invalidate()
        Me.Close()
    End Sub

End Class
End Namespace
