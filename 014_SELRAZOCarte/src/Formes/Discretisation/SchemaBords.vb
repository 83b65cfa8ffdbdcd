' Lets the user edit a border scheme, an ordered list of MyBord entries held in mSchemas, and
' save, delete or apply it from the shared MySchemaBords store. Choosing a name in SchBords loads
' a clone of that stored scheme into mSchemas. Nb, BordGrid1 events and the copy buttons then
' change mSchemas, and InitColors redraws the grid from a fresh clone after each change. Saving
' stores mSchemas under the name in NomFic. Applying passes the scheme name to the layer factory
' selected in the CartesControl and closes the dialog with OK.
Imports Selrazo.Windows.Forms
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Dessin.Colors
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Base.Divers

Namespace Formes.Discretisation
Public Class SchemaBords
    Inherits MyToolBoxStyle
    ''' <summary>
    ''' Working scheme being edited. GetColors replaces it with a clone of the chosen stored scheme,
    ''' so edits reach the store only through StockDansTable.
    ''' </summary>
    Public mSchemas As New MySchemaBord
    Private nbPerso As Short = 1
    Private mCC As CartesControl
    Private Lock As Boolean = True
    ''' <summary>
    ''' The control is kept so that Load and Button4 can reach the currently selected layer factory.
    ''' </summary>
    Public Sub New(ByVal C As CartesControl)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mCC = C
    End Sub

    ''' <summary>
    ''' Preselects the border scheme of the selected layer, or "Defaut" when no layer is selected.
    ''' </summary>
    Private Sub SchemaBords_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Lock = False
        Dim C As IDiscretisable = mCC.GetCoucheFactorySelected
        Dim De As String = "Defaut"
        If Not C Is Nothing Then De = C.SchemaDeBordures
        InitListeSchemasBords(De)
        InitListeSchemasCouleurs("Defaut")
    End Sub
    Public Sub InitListeSchemasCouleurs(ByVal Defaut As String)
        Dim Strings As List(Of String) = MySchemaCouleurs.Instance.ToStrings
        Dim Images As List(Of Bitmap) = MySchemaCouleurs.Instance.Images
        SchCoul.Initialize(Strings, Images, Defaut)
        ' VB compares Nothing as an empty string, so the combo text is forced only for a non-empty
        ' name.
        If Defaut <> Nothing Then SchCoul.Text = Defaut
    End Sub
    ''' <summary>
    ''' With an empty name, this falls back to the selected layer's scheme name, and only when a map
    ''' is loaded.
    ''' </summary>
    Public Sub InitListeSchemasBords(ByVal Defaut As String)
        Dim Strings As List(Of String) = MySchemaBords.Instance.ToStrings
        Dim Images As List(Of Bitmap) = MySchemaBords.Instance.Images
        SchBords.Initialize(Strings, Images, Defaut)
        If Defaut <> Nothing Then
            SchBords.Text = Defaut
        ElseIf Not mCC.mCarte Is Nothing Then
            If Not mCC.GetCoucheFactorySelected Is Nothing Then
                SchBords.Text = mCC.GetCoucheFactorySelected.SchemaDeBordures
            Else
                SchBords.Text = Defaut
            End If
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'enregistre dans les objets Bord
        Dim a As String = NomFic.Text
        If StockDansTable() Then
            InitListeSchemasBords(a)
        End If

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If MySchemaBords.Instance.ContainsKey(NomFic.Text) Then
            If MsgBox("Voulez-vous supprimer le schéma " & NomFic.Text & " ?", MsgBoxStyle.OkCancel, "Schéma de couleurs") = MsgBoxResult.Ok Then
                If MySchemaBords.Instance.Remove(NomFic.Text) Then
                    InitListeSchemasBords("Defaut")
                End If
            End If
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Asks to save an unregistered scheme, then asks again if the working copy differs from the
    ''' stored one. Declining either prompt aborts. The layer receives the scheme by name, so
    ''' unsaved edits would not reach it.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If Not MySchemaBords.Instance.ContainsKey(NomFic.Text) Then
            If MsgBox("Le schéma " & NomFic.Text & " n'est pas enregistré, voulez-vous le sauvegarder ?", MsgBoxStyle.OkCancel, "Schéma de couleurs") = MsgBoxResult.Ok Then
                Button1_Click(Nothing, Nothing)
            Else
                MsgBox("Choisissez un schéma ou créez un nouveau schéma avant d'appliquer à la carte.", MsgBoxStyle.Information, "Schéma de couleurs")
                Exit Sub
            End If
        End If

        ' This check fails again when saving was refused because NomFic was empty, and then
        ' nothing happens.
        If MySchemaBords.Instance.ContainsKey(NomFic.Text) Then
            Dim C As MyCoucheFactory = mCC.GetCoucheFactorySelected
            Dim mS As MySchemaBord = MySchemaBords.Instance(NomFic.Text)
            If mSchemas = mS Then

            Else
                If MsgBox("Le schéma " & NomFic.Text & " n'est pas enregistré, voulez-vous le sauvegarder ?", MsgBoxStyle.OkCancel, "Schéma de couleurs") = MsgBoxResult.Ok Then
                    Button1_Click(Nothing, Nothing)
                Else
                    MsgBox("Choisissez un schéma ou créez un nouveau schéma avant d'appliquer à la carte.", MsgBoxStyle.Information, "Schéma de couleurs")
                    Exit Sub
                End If
            End If
            If Not C Is Nothing Then C.OuvreSchemaBordure(SchBords.Text, True, False)
            DialogResult = DialogResult.OK
        End If
    End Sub
    ''' <summary>
    ''' Picks the grid layout from the entry count: more than 150 gives 22 columns of 16 px, 85 to
    ''' 150 gives 15 of 24, 41 to 84 gives 12 of 32, and otherwise 8 of 48. For example, 100 entries
    ''' give 15 columns of 24 px. The grid gets a clone, so its edits only return through the edit
    ''' events.
    ''' </summary>
    Private Sub InitColors()

        If mSchemas.Count > 150 Then
            BordGrid1.Columns = 22
            BordGrid1.CellSize = New Size(16, 16)
        ElseIf mSchemas.Count > 84 Then
            BordGrid1.Columns = 15
            BordGrid1.CellSize = New Size(24, 24)
        ElseIf mSchemas.Count > 40 Then
            BordGrid1.Columns = 12
            BordGrid1.CellSize = New Size(32, 32)
        Else
            BordGrid1.Columns = 8
            BordGrid1.CellSize = New Size(48, 48)
        End If
        BordGrid1.Bords = mSchemas.Clone
    End Sub
    ''' <summary>
    ''' Nb_ValueChanged is called explicitly so that the list is resized and redrawn even if setting
    ''' Value raises no event.
    ''' </summary>
    Public Sub GetColors()
        mSchemas = MySchemaBords.Instance(SchBords.Text).Clone
        If Not mSchemas Is Nothing Then
            Nb.Value = mSchemas.Count
            Nb_ValueChanged(Nb, System.EventArgs.Empty)
        Else
            mSchemas = New MySchemaBord(False)
        End If
        InitColors()
    End Sub
    ''' <summary>
    ''' When NomFic is empty, Exit Function leaves the default False, so callers skip refreshing the
    ''' list.
    ''' </summary>
    Private Function StockDansTable() As Boolean
        If NomFic.Text = "" Then
            MsgBox("Vous devez choisir un nom pour le schema", MsgBoxStyle.Information, "Couleurs")
            Exit Function
        End If
        MySchemaBords.Instance.Add(NomFic.Text, mSchemas)
        Return True
    End Function


    ''' <summary>
    ''' Pads the list with default MyBord entries or trims it from the end until the count matches
    ''' Nb. For example, with 5 entries, Nb = 8 appends three and Nb = 3 drops the last two. Any
    ''' exception from the redraw is ignored, so the resize still stands.
    ''' </summary>
    Private Sub Nb_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Nb.ValueChanged

        While mSchemas.Count < Nb.Value
            mSchemas.Add(New MyBord)
        End While
        While mSchemas.Count > Nb.Value
            mSchemas.Remove(mSchemas.Count - 1)
        End While
        Try
            InitColors()

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Uses the first entry, or a blank border when the list is empty, as a template. Only when
    ''' SetBordureSimple returns True are its properties copied to every entry.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim b0 As New MyBord(False)
        Dim BCoul As MyBord
        If mSchemas.Count > 0 Then b0 = mSchemas(0).Clone
        If b0.SetBordureSimple Then
            For i As Integer = 0 To mSchemas.Count - 1
                ' A clone is taken before copying so that each entry keeps its own two colours
                ' after taking the template's other properties.
                BCoul = mSchemas(i).Clone
                mSchemas(i).GetProprietesFromBord(b0)
                mSchemas(i).Color1 = BCoul.Color1
                mSchemas(i).Color2 = BCoul.Color2
            Next
            InitColors()
        End If
    End Sub


    ''' <summary>
    ''' Copies colour j's inner first colour into border j and sets the RouteSimple type. For
    ''' example, with 10 borders and 6 colours, borders 6 to 9 stay unchanged, and surplus colours
    ''' are ignored.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If MySchemaCouleurs.Instance.ContainsKey(SchCoul.Text) Then
            Dim col As MySchemaCouleur = MySchemaCouleurs.Instance.Item(SchCoul.Text)
            If mSchemas Is Nothing Then
                mSchemas = New MySchemaBord
                Do While mSchemas.Count < col.Count
                    mSchemas.Add(New MyBord)
                Loop
            End If
            For j As Integer = 0 To mSchemas.Count - 1
                If j < col.Count Then
                    mSchemas(j).Color1 = col(j).Interieur.Col1
                    mSchemas(j).mType = Selrazo.Config.IBord.TypeBordure.RouteSimple

                End If
            Next
            InitColors()
        End If

    End Sub

    Private Sub SchBords_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchBords.SelectedIndexChanged
        GetColors()
        ' NomFic follows the selection so that save, delete and apply act on the loaded scheme.
        NomFic.Text = SchBords.Text
    End Sub

    Private Sub BordGrid1_EditingColor(ByVal sender As Object, ByVal e As Selrazo.Utilities.Dessin.Colors.EditBordsColorCancelEventArgs) Handles BordGrid1.EditingColor
        ' In border mode, the entry is edited in place through SetBordureSimple and the grid's own
        ' edit is cancelled. Otherwise the grid's border is cloned back into the list.
        If IsBords.Checked Then
            If mSchemas(e.ColorIndex).SetBordureSimple Then
                InitColors()
            End If
            e.Cancel = True
        Else
            mSchemas(e.ColorIndex) = CType(e.Bord.Clone, MyBord)
        End If
    End Sub

    Private Sub BordGrid1_EndEditingColor(ByVal sender As Object, ByVal e As Selrazo.Utilities.Dessin.Colors.EditBordsColorCancelEventArgs) Handles BordGrid1.EndEditingColor
        mSchemas(e.ColorIndex) = CType(e.Bord.Clone, MyBord)
    End Sub
    ''' <summary>
    ''' Inserts a copy of the entry at index just before it. Indexes past the end are ignored.
    ''' </summary>
    Private Sub BordGrid1_InsertColor(ByVal index As Integer) Handles BordGrid1.InsertColor
        If mSchemas.Count > index Then
            mSchemas.Insert(index, CType(mSchemas(index).Clone, MyBord))
            InitColors()
        End If
    End Sub
    Private Sub BordGrid1_RemoveColor(ByVal sender As Object, ByVal e As Selrazo.Utilities.Dessin.Colors.EditBordsColorCancelEventArgs) Handles BordGrid1.RemoveColor
        ' The range check ignores removal requests for indexes that no longer exist.
        If mSchemas.Count > e.ColorIndex Then
            mSchemas.Remove(e.ColorIndex)
            InitColors()
        End If

    End Sub


End Class
End Namespace
