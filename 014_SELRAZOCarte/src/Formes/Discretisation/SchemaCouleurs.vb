' Edits a colour scheme, which is an ordered list of backgrounds that each carry a border, and
' then stores it in the shared scheme table or applies it to the layer factory selected in the
' CartesControl given to the constructor. Loading fills SchCoul from the shared table. Choosing an
' entry makes GetColors clone that scheme into mSchemas. Every edit handler (count, borders, grid
' edits, inserts, removals) changes mSchemas and then calls InitColors, which rebuilds the grid
' from a fresh clone. Saving adds mSchemas under the name typed in NomFic. Applying needs that
' name to be stored and mapped to the very instance in mSchemas, then opens it on the factory and
' closes with OK.
Imports Selrazo.Utilities.Dessin.Colors
Imports Selrazo.Utilities.Dessin

Namespace Formes.Discretisation
Partial Public Class SchemaCouleurs
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Set by the Load handler from the parent group type, as are IsFlux and IsReseaux below.
    ''' </summary>
    Private IsPoints As Boolean = False
    ''' <summary>
    ''' The working scheme that every handler edits. GetColors replaces it with a clone, while
    ''' StockDansTable stores this same instance, which is what Button4 later tests by reference.
    ''' </summary>
    Public mSchemas As New Selrazo.Utilities.Schemas.MySchemaCouleur
    Private nbPerso As Short = 1
    Private mCC As CartesControl
    Private EXCollec As New Collection
    Private Lock As Boolean = True

    Private IsFlux As Boolean = False
    Private IsReseaux As Boolean = False



    ''' <summary>
    ''' C is kept in mCC and is dereferenced by the Load handler and by InitListeSchemasCouleurs, so
    ''' it must not be Nothing.
    ''' </summary>
    Public Sub New(ByVal C As CartesControl)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        MyToolStripColors1.IsBack = False
        MyToolStripColors1.IsLabel = True
        MyToolStripColors1.Label = "Changer les bordures"

        MyToolStripColors1.Initialize()
        mCC = C
    End Sub

#Region " Handles "
    Private Sub SchemaCouleurs_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Lock = False
        ' Enum.Parse is case-insensitive here, but text in ListeGroupe that names no TypeDeParent
        ' member, including empty text, throws ArgumentException.
        Dim pG As Fonctions.TypeDeParent = CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mCC.mPanelDC.ListeGroupe.Text, True), Fonctions.TypeDeParent)
        If pG = Fonctions.TypeDeParent.Flux Then
            IsFlux = True
        End If
        If pG = Fonctions.TypeDeParent.Reseau Then
            IsReseaux = True
        End If
        If pG = Fonctions.TypeDeParent.Point Then
            IsPoints = True
        End If
        ' Without a selected factory the name passed on stays empty, so InitListeSchemasCouleurs
        ' falls through to the map or folder lookup.
        Dim mCoucheFactory As Carte.Couches.MyCoucheFactory = mCC.GetCoucheFactorySelected
        Dim schemaDeCouleurs As String = ""
        If mCoucheFactory IsNot Nothing Then
            schemaDeCouleurs = mCoucheFactory.SchemaDeCouleurs
        End If
        InitListeSchemasCouleurs(schemaDeCouleurs)

    End Sub
    ''' <summary>
    ''' Only Color1 of each border changes, taking the first interior colour of the picked colour;
    ''' other border settings are kept.
    ''' </summary>
    Private Sub MyToolStripColors1_BordChanged(ByVal sender As Object, ByVal e As Utilities.Dessin.Colors.EditColorCancelEventArgs) Handles MyToolStripColors1.BordChanged
        For i As Integer = 0 To mSchemas.Count - 1
            mSchemas.Item(i).Bord.Color1 = e.Color.Interieur.Col1
        Next
        InitColors()
    End Sub
    ''' <summary>
    ''' The first entry is cloned so the border dialog opens on its current settings; an empty
    ''' scheme uses a new MyBackground(False) instead. Only when SetBordureSimple returns True does
    ''' each entry get its own clone of the edited border, so no two entries share one border
    ''' object.
    ''' </summary>
    Private Sub MyToolStripButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyToolStripButton1.Click
        Dim mFond As New Selrazo.Utilities.Dessin.MyBackground(False)
        If mSchemas.Count > 0 Then
            mFond = mSchemas.Item(0).Clone
        End If
        If mFond.Bord.SetBordureSimple() Then
            For i As Integer = 0 To mSchemas.Count - 1
                mSchemas.Item(i).Bord = mFond.Bord.Clone
            Next
            InitColors()
        End If
    End Sub
    ''' <summary>
    ''' Previews only the first entry's border, as a horizontal line through the middle of PBord;
    ''' InitColors invalidates it after each change.
    ''' </summary>
    Private Sub PBord_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PBord.Paint
        e.Graphics.Clear(Color.White)
        If mSchemas.Count > 0 Then
            mSchemas.Item(0).Bord.DrawLine(e.Graphics, 0, PBord.Height / 2, PBord.Width, PBord.Height / 2)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Fills SchCoul with the shared table's names and images, then picks the shown name. It uses
    ''' Defaut when that is non-empty, otherwise the selected factory's scheme when a map is open,
    ''' otherwise the most recently written scheme file in the COULEURS folder, and Defaut again as
    ''' the fallback.
    ''' </summary>
    Public Sub InitListeSchemasCouleurs(ByVal Defaut As String)
        Dim tableau As List(Of String) = Selrazo.Utilities.Schemas.MySchemaCouleurs.Instance.ToStrings
        Dim images As List(Of Bitmap) = Selrazo.Utilities.Schemas.MySchemaCouleurs.Instance.Images
        SchCoul.Initialize(tableau, images, Defaut)
        ' In VB string comparison Nothing equals an empty string, so this test is False for both.
        If Defaut <> Nothing Then
            SchCoul.Text = Defaut
        Else
            If mCC.mCarte IsNot Nothing Then

                If mCC.GetCoucheFactorySelected IsNot Nothing Then
                    SchCoul.Text = mCC.GetCoucheFactorySelected.SchemaDeCouleurs
                Else
                    SchCoul.Text = Defaut
                End If
            Else


                If Selrazo.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
                    ' GetFiles throws if the folder named by the COULEURS entry does not exist.
                    Dim monRep As New System.IO.DirectoryInfo(Selrazo.Config.Déclarations.CONFIG.GENERAL.mLibs.Item("COULEURS"))
                    Dim Fichiers() As System.IO.FileInfo = monRep.GetFiles("*.selrazo")

                    ' With no .selrazo files in the folder, the default is kept and nothing more
                    ' is read.
                    If Fichiers.Length <= 0 Then
                        SchCoul.Text = Defaut
                        Exit Sub
                    End If
                    ' Picks the file with the latest write time; with strict ">" the first file
                    ' found wins a tie. Example: "Rouge.selrazo" gives the scheme name "Rouge".
                    Dim LastDate As Date = Fichiers(0).LastWriteTime
                    Dim LastSchemasDeCouleurs As String = Fichiers(0).Name.Substring(0, Fichiers(0).Name.LastIndexOf("."))
                    For Each Fichier As System.IO.FileInfo In Fichiers
                        If Fichier.LastWriteTime.CompareTo(LastDate) > 0 Then
                            LastDate = Fichier.LastWriteTime
                            LastSchemasDeCouleurs = (Fichier.Name.Substring(0, Fichier.Name.LastIndexOf(".")))
                        End If
                    Next
                    SchCoul.Text = LastSchemasDeCouleurs
                Else
                    SchCoul.Text = Defaut
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The name is read before saving, and reloading the list with it makes SchCoul show the saved
    ''' scheme.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Nom As String = NomFic.Text
        If StockDansTable() Then
            InitListeSchemasCouleurs(Nom)
        End If
    End Sub
    ''' <summary>
    ''' Deletion asks for confirmation and reloads the list with "Defaut" only when Remove reports
    ''' success.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Selrazo.Utilities.Schemas.MySchemaCouleurs.Instance.ContainsKey(NomFic.Text) Then
            If MsgBox("Voulez-vous supprimer le schéma " & NomFic.Text & " ?", MsgBoxStyle.OkCancel, "Schéma de couleurs") = MsgBoxResult.Ok Then
                If Selrazo.Utilities.Schemas.MySchemaCouleurs.Instance.Remove(NomFic.Text) Then
                    InitListeSchemasCouleurs("Defaut")
                End If
            End If
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
    ''' <summary>
    ''' Applying passes two guards: the typed name must be stored, and the stored item must be
    ''' mSchemas itself. A clone loaded by GetColors is a different instance, so it is offered for
    ''' saving first, and declining either prompt leaves without closing.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click


        If Not Selrazo.Utilities.Schemas.MySchemaCouleurs.Instance.ContainsKey(NomFic.Text) Then
            If MsgBox("Le schéma " & NomFic.Text & " n'est pas enregistré, voulez-vous le sauvegarder ?", MsgBoxStyle.OkCancel, "Schéma de couleurs") = MsgBoxResult.Ok Then
                Button1_Click(Nothing, Nothing)
            Else
                MsgBox("Choisissez un schéma ou créez un nouveau schéma avant d'appliquer à la carte.", MsgBoxStyle.Information, "Schéma de couleurs")
                Exit Sub
            End If
        End If
        ' Checked again because the save in the first guard returns early without storing when
        ' NomFic is empty.
        If Utilities.Schemas.MySchemaCouleurs.Instance.ContainsKey(NomFic.Text) Then
            Dim mCoucheFactory As Carte.Couches.MyCoucheFactory = mCC.GetCoucheFactorySelected
            Dim MSC As Selrazo.Utilities.Schemas.MySchemaCouleur = CType(Utilities.Schemas.MySchemaCouleurs.Instance.Item(NomFic.Text), Selrazo.Utilities.Schemas.MySchemaCouleur)
            If mSchemas IsNot MSC Then
                If MsgBox("Le schéma " & NomFic.Text & " n'est pas enregistré, voulez-vous le sauvegarder ?", MsgBoxStyle.OkCancel, "Schéma de couleurs") = MsgBoxResult.Ok Then
                    Button1_Click(Nothing, Nothing)
                Else
                    MsgBox("Choisissez un schéma ou créez un nouveau schéma avant d'appliquer à la carte.", MsgBoxStyle.Information, "Schéma de couleurs")
                    Exit Sub
                End If
            End If

            If mCoucheFactory IsNot Nothing Then
                ' After a save through Button1_Click, SchCoul's text has been set to the saved
                ' NomFic name.
                mCoucheFactory.OuvreSchemaCouleur(SchCoul.Text, True, False)
                mCC.GenereSyntaxeSCHEMACOULEUR(mCoucheFactory, False)
            End If
            DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub
    ''' <summary>
    ''' Picks the grid layout from the entry count: more than 150 gives 22 columns of 16 px, 85 to
    ''' 150 gives 15 of 24, 41 to 84 gives 12 of 32, and 40 or fewer gives 8 of 48. For example, 50
    ''' entries give 12 columns.
    ''' </summary>
    Private Sub InitColors()
        If mSchemas.Count > 150 Then
            ColorGrid1.Columns = 22
            ColorGrid1.CellSize = New Size(16, 16)
        ElseIf mSchemas.Count > 12 * 7 Then
            ColorGrid1.Columns = 15
            ColorGrid1.CellSize = New Size(24, 24)
        ElseIf mSchemas.Count > 5 * 8 Then
            ColorGrid1.Columns = 12
            ColorGrid1.CellSize = New Size(32, 32)
        Else
            ColorGrid1.Columns = 8
            ColorGrid1.CellSize = New Size(48, 48)
        End If
        ' The grid receives a clone, so its changes reach mSchemas only through the event handlers
        ' below.
        ColorGrid1.Colors = New Selrazo.Utilities.Dessin.Colors.MyColorCollection(DirectCast(mSchemas.Clone, Selrazo.Utilities.Schemas.MySchemaCouleur))
        PBord.Invalidate()
    End Sub

    ''' <summary>
    ''' Loads the scheme named in SchCoul as a clone, so the stored copy stays unchanged until it is
    ''' saved. The explicit Nb_ValueChanged call refreshes the grid even when setting Value raised
    ''' no change event.
    ''' </summary>
    Public Sub GetColors()
        mSchemas = CType(Selrazo.Utilities.MyInstanceFactory.Instance(Utilities.MyInstanceFactory.TypeXMLObject.SchemaCouleurs).Item(SchCoul.Text).Clone, Selrazo.Utilities.Schemas.MySchemaCouleur)

        If mSchemas IsNot Nothing Then
            Nb.Value = mSchemas.Count
            Nb_ValueChanged(Nb, System.EventArgs.Empty)
        Else
            mSchemas = New Selrazo.Utilities.Schemas.MySchemaCouleur(False)
        End If
        InitColors()
    End Sub
    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        GetColors()
        ' Set after GetColors so the name field follows the newly loaded scheme.
        NomFic.Text = SchCoul.Text
    End Sub
    ''' <summary>
    ''' Stores the working instance itself, not a copy, under NomFic's name; an empty name is
    ''' refused with a message and False.
    ''' </summary>
    Private Function StockDansTable() As Boolean
        If NomFic.Text = "" Then
            MsgBox("Vous devez choisir un nom pour le schema", MsgBoxStyle.Information, "Couleurs")
            Return False
        End If
        Selrazo.Utilities.Schemas.MySchemaCouleurs.Instance.Add(NomFic.Text, mSchemas)
        Return True
    End Function
    ''' <summary>
    ''' Grows by appending default backgrounds and shrinks by dropping entries from the end, so the
    ''' first entries keep their colours. For example, 5 entries with Nb at 3 removes index 4, then
    ''' index 3.
    ''' </summary>
    Private Sub Nb_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Nb.ValueChanged
        While Nb.Value > mSchemas.Count
            mSchemas.Add(New Selrazo.Utilities.Dessin.MyBackground)
        End While
        While Nb.Value < mSchemas.Count
            mSchemas.Remove(mSchemas.Count - 1)
        End While
        Try
            InitColors()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets each entry's IsBord to the checkbox state; the same checkbox also switches how
    ''' ColorGrid1_EditingColor edits an entry.
    ''' </summary>
    Private Sub IsBords_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsBords.CheckedChanged
        If mSchemas IsNot Nothing Then
            For i As Integer = 0 To mSchemas.Count - 1
                Dim mM As Selrazo.Utilities.Dessin.MyBackground = mSchemas.Item(i)
                mM.Bord.IsBord = Me.IsBords.Checked
            Next
            InitColors()
        End If

    End Sub

    ''' <summary>
    ''' When IsBords is checked, the grid's own edit is cancelled and the entry is edited through
    ''' SetBackgroundSimple, redrawing only on True; otherwise the grid's colour is cloned into the
    ''' entry.
    ''' </summary>
    Private Sub ColorGrid1_EditingColor(ByVal sender As Object, ByVal e As Utilities.Dessin.Colors.EditColorCancelEventArgs) Handles ColorGrid1.EditingColor
        If IsBords.Checked Then
            If mSchemas.Item(e.ColorIndex).SetBackgroundSimple() Then
                InitColors()
            End If
            e.Cancel = True
        Else
            mSchemas.Item(e.ColorIndex) = e.Color.Clone
        End If
    End Sub

    Private Sub ColorGrid1_EndEditingColor(ByVal sender As Object, ByVal e As Utilities.Dessin.Colors.EditColorCancelEventArgs) Handles ColorGrid1.EndEditingColor
        ' A clone is stored so the entry does not share an object with the grid.
        mSchemas.Item(e.ColorIndex) = e.Color.Clone
    End Sub

    ''' <summary>
    ''' Inserts a copy of the entry at index in front of it; an index at or beyond Count is ignored,
    ''' so nothing is ever appended at the end.
    ''' </summary>
    Private Sub ColorGrid1_InsertColor(ByVal index As Integer) Handles ColorGrid1.InsertColor
        If mSchemas.Count > index Then
            mSchemas.Insert(index, mSchemas.Item(index).Clone)
            InitColors()
        End If
    End Sub

    Private Sub ColorGrid1_RemoveColor(ByVal sender As Object, ByVal e As Utilities.Dessin.Colors.EditColorCancelEventArgs) Handles ColorGrid1.RemoveColor
        ' An index at or beyond Count is ignored, leaving the scheme and the grid unchanged.
        If mSchemas.Count > e.ColorIndex Then
            mSchemas.Remove(e.ColorIndex)
            InitColors()
        End If
    End Sub

End Class
End Namespace
