' Provides a dialog for editing an arrow scheme, an ordered list of MyFleche items, and for saving
' it in the shared MySchemaFleches registry or applying it to the layer selected in the map
' control. On load, the scheme named by the selected layer (or "Defaut") is cloned into mSchemas
' and shown in FlecheGrid1. Each later edit changes mSchemas and then calls InitColors, which
' resizes the grid and gives it a fresh clone. Lock stays True until the first load ends, so the
' value-changed handlers do nothing while controls are filled. Edits reach the registry only
' through the save button.
Imports Selrazo.Carte.Couches
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Utilities.Dessin.Colors
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Windows.Forms

Namespace Formes.Discretisation
Public Class SchemaFleches
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Working copy of the scheme being edited; the grid only ever holds clones of it.
    ''' </summary>
    Public mSchemas As New MySchemaFleche
    Dim nbPerso As Int16 = 1
    Dim mCC As CartesControl
    ''' <summary>
    ''' While True, Taille, Nb and SchFleches change handlers return at once; cleared at the end of
    ''' GetColors.
    ''' </summary>
    Dim Lock As Boolean = True

    Public Sub New(ByVal C As CartesControl)
        MyBase.New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        MyToolStripColors1.IsBack = False
        MyToolStripColors1.IsLabel = True
        MyToolStripColors1.Label = "Changer les bordures"
        MyToolStripColors1.Initialize()
        ' Kept for Load and the buttons, which read the selected layer and the map from it.
        mCC = C
    End Sub 'New

    Private Sub SchemaFleches_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' With no selected layer the scheme name falls back to "Defaut".
        Dim Coll As IDiscretisable = mCC.GetCoucheFactorySelected

        Dim schema As String = "Defaut" ' nom du schema de fleches à cahrger
        If Not IsNothing(Coll) Then
            schema = Coll.SchemaDeFleches
        End If

        InitListeSchemasFleches(schema)
        InitListeSchemasCouleurs("Defaut")
        ' The name box starts with the chosen scheme so that saving overwrites it unless renamed.
        NomFic.Text = SchFleches.Text

        GetColors()
        Lock = False
    End Sub 'SchemaFleches_Load 

    Private Sub MyToolStripButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim fl As New MyFleche(False)
        If mSchemas.Count > 0 Then fl = mSchemas.Item(0).Clone
        If fl.SetFlecheSimple Then
            For i As Integer = 0 To mSchemas.Count - 1
                Dim b As MyInterieur = mSchemas.Item(i).Interieur.Clone
                mSchemas.Item(i).GetProprietesFromFleche(fl)
                mSchemas.Item(i).Interieur = b
            Next i
            InitColors()
        End If
    End Sub 'MyToolStripButton2_Click 

    Public Sub InitListeSchemasCouleurs(ByVal Defaut As String)
        ' Names and preview images are passed together to the combo, so they must stay in the same
        ' order.
        Dim s As List(Of String) = MySchemaCouleurs.Instance.ToStrings
        Dim sb As List(Of Bitmap) = MySchemaCouleurs.Instance.Images
        SchCoul.Initialize(s, sb, Defaut)
        ' In Visual Basic a string compared with Nothing is compared as empty, so an empty name
        ' also leaves the text unchanged.
        If Defaut <> Nothing Then
            SchCoul.Text = Defaut
        End If
    End Sub 'InitListeSchemasCouleurs

    Public Sub InitListeSchemasFleches(ByVal Defaut As String)
        Dim s As List(Of String) = MySchemaFleches.Instance.ToStrings
        Dim sb As List(Of Bitmap) = MySchemaFleches.Instance.Images

        SchFleches.Initialize(s, sb, Defaut)
        If Defaut <> Nothing Then
            SchFleches.Text = Defaut
        Else

            ' With no name given, the selected layer's own scheme is shown, if a map is loaded.
            If Not mCC.mCarte Is Nothing Then
                If Not mCC.GetCoucheFactorySelected Is Nothing Then
                    SchFleches.Text = mCC.GetCoucheFactorySelected.SchemaDeFleches
                Else
                    SchFleches.Text = Defaut
                End If
            End If

        End If

    End Sub 'InitListeSchemasFleches

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The name is read before saving so the list is reloaded on the scheme just stored.
        Dim schema As String = NomFic.Text
        If StockDansTable() Then
            InitListeSchemasFleches(schema)
        End If
    End Sub 'Button1_Click

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Only a registered scheme can be deleted, and only after the user confirms.
        If MySchemaFleches.Instance.ContainsKey(NomFic.Text) Then
            If MsgBox("Voulez-vous supprimer le schéma " & NomFic.Text & " ?", MsgBoxStyle.OkCancel, "Schéma de couleurs") = MsgBoxResult.Ok Then
                If MySchemaFleches.Instance.Remove(NomFic.Text) Then
                    InitListeSchemasFleches("Defaut")
                End If
            End If
        End If
    End Sub 'Button3_Click

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub 'Button2_Click

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' An unsaved name must be saved first; declining leaves the dialog open without applying.
        If Not MySchemaFleches.Instance.ContainsKey(NomFic.Text) Then
            If MsgBox("Le schéma " & NomFic.Text & " n'est pas enregistré, voulez-vous le sauvegarder ?", MsgBoxStyle.OkCancel, "Schéma de couleurs") = MsgBoxResult.Ok Then
                Button1_Click(Nothing, Nothing)
            Else
                MsgBox("Choisissez un schéma ou créez un nouveau schéma avant d'appliquer à la carte.", MsgBoxStyle.Information, "Schéma de couleurs")
                Exit Sub
            End If
        End If
        If MySchemaFleches.Instance.ContainsKey(NomFic.Text) Then
            Dim Couche As MyCoucheFactory = mCC.GetCoucheFactorySelected
            Dim Schema As MySchemaFleche = MySchemaFleches.Instance.Item(NomFic.Text)
            ' Uses MySchemaFleche's equality operator: a registered name whose stored arrows
            ' differ from the edited ones is again offered for saving.
            If Not (Me.mSchemas = Schema) Then
                If MsgBox("Le schéma " & NomFic.Text & " n'est pas enregistré, voulez-vous le sauvegarder ?", MsgBoxStyle.OkCancel, "Schéma de couleurs") = MsgBoxResult.Ok Then
                    Button1_Click(Nothing, Nothing)
                Else
                    MsgBox("Choisissez un schéma ou créez un nouveau schéma avant d'appliquer à la carte.", MsgBoxStyle.Information, "Schéma de couleurs")
                    Exit Sub
                End If
            End If
            If Not Couche Is Nothing Then
                ' The layer is given the combo's scheme name, which after a save has been reloaded
                ' to the saved name.
                Couche.OuvreSchemaFleche(SchFleches.Text, True, False)
            End If

            Me.DialogResult = DialogResult.OK
        End If

    End Sub 'Button4_Click

    Private Sub InitColors()
        ' More arrows give more columns and smaller cells, e.g. 100 arrows exceed 84 and give 15
        ' columns of 24-pixel cells, so 7 rows.
        If mSchemas.Count > 150 Then
            FlecheGrid1.Columns = 22
            FlecheGrid1.CellSize = New Size(16, 16)
        Else
            If mSchemas.Count > 84 Then
                FlecheGrid1.Columns = 15
                FlecheGrid1.CellSize = New Size(24, 24)
            Else
                If mSchemas.Count > 40 Then
                    FlecheGrid1.Columns = 12
                    FlecheGrid1.CellSize = New Size(32, 32)
                Else
                    FlecheGrid1.Columns = 8
                    FlecheGrid1.CellSize = New Size(48, 48)
                End If
            End If
        End If
        ' The grid works on its own clone; edits come back only through the EditingColor and
        ' EndEditingColor handlers.
        FlecheGrid1.Fleches = Me.mSchemas.Clone()
        PBord.Invalidate()
    End Sub

    Public Sub GetColors()
        ' A stored scheme is cloned so edits do not alter the registry entry before saving; an
        ' unknown name keeps the current arrows.
        If MySchemaFleches.Instance.ContainsKey(SchFleches.Text) Then
            mSchemas = MySchemaFleches.Instance.Item(SchFleches.Text).Clone
        End If
        If Not mSchemas Is Nothing Then
            ' Nb is set to the arrow count so that Nb_ValueChanged neither adds nor removes
            ' arrows.
            Nb.Value = mSchemas.Count
            Nb_ValueChanged(Nb, EventArgs.Empty)
        Else
            mSchemas = New MySchemaFleche(False)
        End If
        ' Taille shows the first arrow's width; when Lock is already False and the value changes,
        ' Taille_ValueChanged gives that width to every arrow.
        If mSchemas.Count > 0 Then Taille.Value = CSng(mSchemas(0).Width)
        InitColors()
        Lock = False
    End Sub 'GetColors

    Private Function StockDansTable() As Boolean
        If NomFic.Text = "" Then 'texte non vide
            MsgBox("Vous devez choisir un nom pour le schema", MsgBoxStyle.Information, "Couleurs")
            Return False
        End If
        ' The working list is stored under the typed name.
        MySchemaFleches.Instance.Add(NomFic.Text, Me.mSchemas)
        Return True
    End Function

    Private Sub Taille_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Taille.ValueChanged
        If Lock Then Exit Sub
        If Not mSchemas Is Nothing Then
            ' One width is applied to every arrow, replacing any per-arrow widths.
            For i As Integer = 0 To mSchemas.Count - 1
                Dim x As MyFleche = mSchemas.Item(i)
                x.Width = CSng(Taille.Value)
            Next i
            InitColors()
        End If
    End Sub 'Taille_ValueChanged

    Private Sub Nb_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Nb.ValueChanged
        If Lock Then Exit Sub

        ' Pads with default arrows or trims from the end until the count matches, e.g. 5 arrows
        ' and Nb 3 removes index 4, then 3.
        While mSchemas.Count < Nb.Value : mSchemas.Add(New MyFleche) : End While
        While mSchemas.Count > Nb.Value : mSchemas.Remove(mSchemas.Count - 1) : End While
        ' Any exception from redrawing the grid is caught here, so the count change stays in
        ' mSchemas.
        Try
            InitColors()
        Catch ex As Exception

        End Try

    End Sub 'Nb_ValueChanged

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim f As New MyFleche(False)
        ' The first arrow serves as the template for the edit; an empty scheme starts from a new
        ' arrow.
        If mSchemas.Count > 0 Then f = mSchemas.Item(0).Clone
        If f.SetFlecheSimple Then
            For i As Integer = 0 To mSchemas.Count - 1
                ' Each arrow's Interieur is cloned before GetProprietesFromFleche overwrites it
                ' and restored after, so only the other properties are shared.
                Dim b As MyInterieur = mSchemas.Item(i).Interieur.Clone
                mSchemas.Item(i).GetProprietesFromFleche(f)
                mSchemas.Item(i).Interieur = b
            Next i
            InitColors()
        End If
    End Sub 'Button6_Click

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If MySchemaCouleurs.Instance.ContainsKey(SchCoul.Text) Then
            Dim Couleurs As MySchemaCouleur = MySchemaCouleurs.Instance.Item(SchCoul.Text)
            If mSchemas Is Nothing Then
                mSchemas = New MySchemaFleche
                ' A missing scheme is created with one arrow per colour.
                While mSchemas.Count < Couleurs.Count : mSchemas.Add(New MyFleche) : End While
            End If
            For i As Integer = 0 To mSchemas.Count - 1
                ' Colours are copied by position: with 8 arrows and 5 colours, arrows 0 to 4
                ' change and 5 to 7 keep their Interieur.
                If i < Couleurs.Count Then
                    mSchemas.Item(i).Interieur = CType(Couleurs(i).Interieur.Clone, MyInterieur)
                End If
            Next i
            InitColors()
        End If
    End Sub 'Button5_Click

    Private Sub SchFleches_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchFleches.SelectedIndexChanged
        If Lock Then Exit Sub
        ' Reloads the arrows of the chosen scheme and copies its name into the name box for
        ' saving.
        GetColors()
        NomFic.Text = SchFleches.Text
    End Sub 'SchFleches_SelectedIndexChanged

    Private Sub FlecheGrid1_EditingColor(ByVal sender As Object, ByVal e As EditFlechesColorCancelEventArgs) Handles FlecheGrid1.EditingColor
        ' With IsBords checked, the arrow's own editor replaces the grid's, and the grid's edit is
        ' cancelled.
        If IsBords.Checked Then
            If mSchemas.Item(e.ColorIndex).SetFlecheSimple Then
                InitColors()
            End If
            e.Cancel = True
        Else
            ' Otherwise the grid's arrow is copied back into the working list at the same index.
            mSchemas.Item(e.ColorIndex) = CType(CType(e.Fleche, MyFleche).Clone, MyFleche)
        End If
    End Sub

    Private Sub FlecheGrid1_EndEditingColor(ByVal sender As Object, ByVal e As EditFlechesColorCancelEventArgs) Handles FlecheGrid1.EndEditingColor
        mSchemas.Item(e.ColorIndex) = CType(CType(e.Fleche, MyFleche).Clone, MyFleche)
    End Sub

    Private Sub FlecheGrid1_InsertColor(ByVal index As Integer) Handles FlecheGrid1.InsertColor
        If mSchemas.Count > index Then
            ' Duplicates the arrow at the index, inserting the copy before it; an index past the
            ' end is ignored.
            mSchemas.Insert(index, mSchemas.Item(index).Clone)
            InitColors()
        End If
    End Sub

    Private Sub FlecheGrid1_RemoveColor(ByVal sender As Object, ByVal e As EditFlechesColorCancelEventArgs) Handles FlecheGrid1.RemoveColor
        ' Only a valid index removes an arrow, after which the grid is rebuilt.
        If mSchemas.Count > e.ColorIndex Then
            mSchemas.Remove(e.ColorIndex)
            InitColors()
        End If
    End Sub
End Class 'SchemaFleches
End Namespace
