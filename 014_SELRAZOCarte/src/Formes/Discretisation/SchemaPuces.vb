' A dialog for editing a working copy (mSchemas) of a named puce scheme taken from the shared
' MySchemaPuces registry. The user can change the number of puces, their borders, their shared
' properties or their backgrounds (taken from a MySchemaCouleurs scheme), and can edit single
' cells in PuceGrid1. Each change ends in InitColors, which resizes the grid and hands it a clone,
' so grid edits only reach mSchemas through the grid's edit events. StockDansTable writes the copy
' back to the registry under NomFic's name. Button4 then applies that name to the selected layer
' factory. The Lock flag keeps control events from reacting while the form fills or resyncs its
' controls.
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Dessin.Colors

Namespace Formes.Discretisation
''' --------------------------------------------------------------------------------
''' <summary>
''' Fenêtre de gestion des schémas de puces
''' </summary>
''' --------------------------------------------------------------------------------
Public Class SchemaPuces

    ''' <summary>
    ''' The working list of puces. It is always replaced by a clone of a registry entry, so edits
    ''' stay off the stored scheme until StockDansTable adds it back.
    ''' </summary>
    Public mSchemas As New MySchemaPuce
    Private nbPerso As Short = 1
    Private mCC As CartesControl
    ''' <summary>
    ''' Starts as True so that events fired while the designer controls are built and filled are
    ''' ignored. SchemaPuces_Load clears it only after the first GetColors.
    ''' </summary>
    Private Lock As Boolean = True

    Sub New(ByVal C As CartesControl)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        MyToolStripColors1.IsBack = False
        MyToolStripColors1.IsLabel = True
        MyToolStripColors1.Label = "Changer les bordures"
        ' Configures the colour strip for border-only edits before Initialize, which appears to
        ' read these settings.
        MyToolStripColors1.Initialize()
        mCC = C
    End Sub

#Region "Initialisations"

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' Initialisations au chargement de la fenêtre
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' --------------------------------------------------------------------------------
    Private Sub SchemaPuces_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The initial scheme name comes from the selected discretisable layer when there is one;
        ' otherwise "Defaut" is used.
        Dim vCF As Base.Divers.IDiscretisable = mCC.GetCoucheFactorySelected()
        Dim Sh As String = "Defaut"
        If vCF IsNot Nothing Then
            Sh = vCF.SchemaDePuces
        End If
        InitListeSchemasPuces(Sh)
        InitListeSchemasCouleurs("Defaut")

        ' The name box starts with the selected scheme name, so saving without renaming overwrites
        ' that entry.
        NomFic.Text = SchPuces.Text
        GetColors()
        Lock = False
    End Sub

    Private Sub MyToolStripColors1_BordChanged(ByVal sender As Object, ByVal e As Utilities.Dessin.Colors.EditColorCancelEventArgs) Handles MyToolStripColors1.BordChanged
        Dim i As Integer
        For i = 0 To mSchemas.Count - 1
            ' The interior colour picked in the strip becomes the border colour of every puce in
            ' the working list.
            mSchemas(i).Back.Bord.Color1 = e.Color.Interieur.Col1
        Next
        InitColors()
    End Sub

    Private Sub MyToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim P As New Utilities.Dessin.MyPuce(False)
        ' The first puce seeds the property dialog, so its current settings show as the defaults;
        ' with an empty list a fresh puce is used.
        If mSchemas.Count > 0 Then P = mSchemas(0).Clone

        If P.SetProprietes() Then
            Dim i As Integer
            Dim ba As Utilities.Dessin.MyBackground
            For i = 0 To mSchemas.Count - 1
                ' Each background is saved and restored around GetProprietesFromPuce, so the
                ' shared properties apply to all puces while each keeps its own background.
                ba = mSchemas(i).Back.Clone
                mSchemas(i).GetProprietesFromPuce(P)
                mSchemas(i).Back = ba
            Next
            InitColors()
        End If
    End Sub

    Private Sub PBord_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PBord.Paint
        e.Graphics.Clear(Color.White)
        If mSchemas.Count > 0 Then
            ' The border preview always shows the first puce's border, drawn as a horizontal line
            ' through the middle of the panel.
            Dim B As Utilities.Dessin.MyBord = mSchemas(0).Back.Bord
            B.DrawLine(e.Graphics, 0, PBord.Height / 2, PBord.Width, PBord.Height / 2)
        End If
    End Sub

    Public Sub InitListeSchemasCouleurs(ByVal Defaut As String)
        Dim Noms As List(Of String) = MySchemaCouleurs.Instance.ToStrings
        Dim Images As List(Of Bitmap) = MySchemaCouleurs.Instance.Images
        SchCoul.Initialize(Noms, Images, Defaut)

        If Defaut <> Nothing Then SchCoul.Text = Defaut
    End Sub

    Public Sub InitListeSchemasPuces(ByVal Defaut As String)
        Dim Noms As List(Of String) = MySchemaPuces.Instance.ToStrings
        Dim Images As List(Of Bitmap) = MySchemaPuces.Instance.Images
        SchPuces.Initialize(Noms, Images, Defaut)

        ' An explicit name wins. Without one, the name falls back to the selected layer factory's
        ' scheme, if any.
        If Defaut <> Nothing Then
            SchPuces.Text = Defaut
        ElseIf mCC.mCarte IsNot Nothing Then
            If mCC.GetCoucheFactorySelected Is Nothing Then
                SchPuces.Text = Defaut
            Else
                SchPuces.Text = mCC.GetCoucheFactorySelected.SchemaDePuces
            End If
        End If
    End Sub
#End Region
#Region "Evenements"

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The name is read before saving because InitListeSchemasPuces rebuilds the combo, and the
        ' rebuilt list should then select the name just stored.
        Dim S As String = NomFic.Text
        If StockDansTable() Then
            InitListeSchemasPuces(S)
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        If MySchemaPuces.Instance.ContainsKey(NomFic.Text) Then
            If MsgBox("Voulez-vous supprimer le schéma " & NomFic.Text & " ?", MsgBoxStyle.OkCancel, "Schéma de couleurs") = MsgBoxResult.Ok Then
                ' After a confirmed removal, the list is rebuilt and falls back to the "Defaut"
                ' scheme.
                If MySchemaPuces.Instance.Remove(NomFic.Text) Then
                    InitListeSchemasPuces("Defaut")
                End If
            End If
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' A name not in the registry is offered for saving first; if the user declines, nothing is
        ' applied.
        If Not MySchemaPuces.Instance.ContainsKey(NomFic.Text) Then
            If MsgBox("Le schéma " & NomFic.Text & " n'est pas enregistré, voulez-vous le sauvegarder ?", MsgBoxStyle.OkCancel, "Schéma de couleurs") = MsgBoxResult.Ok Then
                Button1_Click(Nothing, Nothing)
            Else
                MsgBox("Choisissez un schéma ou créez un nouveau schéma avant d'appliquer à la carte.", MsgBoxStyle.Information, "Schéma de couleurs")
                Exit Sub
            End If
        End If
        If MySchemaPuces.Instance.ContainsKey(NomFic.Text) Then
            Dim vCF As Couches.MyCoucheFactory = mCC.GetCoucheFactorySelected
            Dim Sp As MySchemaPuce = MySchemaPuces.Instance(NomFic.Text)
            ' A registered name whose stored scheme differs from the working copy is handled the
            ' same way, so the layer only gets a scheme that matches what is on screen.
            If Not mSchemas = Sp Then
                If MsgBox("Le schéma " & NomFic.Text & " n'est pas enregistré, voulez-vous le sauvegarder ?", MsgBoxStyle.OkCancel, "Schéma de couleurs") = MsgBoxResult.Ok Then
                    Button1_Click(Nothing, Nothing)
                Else
                    MsgBox("Choisissez un schéma ou créez un nouveau schéma avant d'appliquer à la carte.", MsgBoxStyle.Information, "Schéma de couleurs")
                    Exit Sub
                End If
            End If
            If vCF IsNot Nothing Then
                ' The layer opens the scheme by the combo's text. After Button1_Click,
                ' InitListeSchemasPuces has set it to the saved name, so it matches NomFic.
                vCF.OuvreSchemaPuce(SchPuces.Text, True, False)
                mCC.GenereSyntaxeSCHEMAPUCES(vCF, False)
            End If

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If

    End Sub

    Private Sub InitColors()
        ' The grid layout tightens as the count grows: 100 puces is above 84 but not above 150,
        ' which gives 15 columns of 24×24 cells; 30 puces gives 8 columns of 48×48.
        If mSchemas.Count > 150 Then
            PuceGrid1.Columns = 22
            PuceGrid1.CellSize = New Size(16, 16)
        ElseIf mSchemas.Count > 84 Then
            PuceGrid1.Columns = 15
            PuceGrid1.CellSize = New Size(24, 24)
        ElseIf mSchemas.Count > 40 Then
            PuceGrid1.Columns = 12
            PuceGrid1.CellSize = New Size(32, 32)
        Else
            PuceGrid1.Columns = 8
            PuceGrid1.CellSize = New Size(48, 48)
        End If
        ' The grid gets a clone, so its own edits don't change mSchemas directly; the EditingColor
        ' and EndEditingColor handlers copy results back.
        PuceGrid1.Puces = mSchemas.Clone
        PBord.Invalidate()
    End Sub

    Public Sub GetColors()
        If MySchemaPuces.Instance.ContainsKey(SchPuces.Text) Then
            ' If the combo text names no registered scheme, the current working list is kept.
            mSchemas = MySchemaPuces.Instance(SchPuces.Text).Clone
        End If
        ' Lock is set while Nb is synced to the loaded count, so the value change doesn't add or
        ' trim puces; with Lock set, the explicit Nb_ValueChanged call also returns at once.
        Lock = True
        If mSchemas IsNot Nothing Then
            Nb.Value = mSchemas.Count
            Nb_ValueChanged(Nb, System.EventArgs.Empty)
        Else
            mSchemas = New MySchemaPuce(False)
        End If
        InitColors()
        Lock = False
    End Sub

    Private Function StockDansTable() As Boolean
        If NomFic.Text = "" Then
            MsgBox("Vous devez choisir un nom pour le schema", MsgBoxStyle.Information, "Couleurs")
            Return False
        End If

        ' Add is given the working list itself, not a clone, under the typed name.
        MySchemaPuces.Instance.Add(NomFic.Text, mSchemas)
        Return True
    End Function

    Private Sub Nb_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Nb.ValueChanged
        If Lock Then Exit Sub

        ' Growing appends default puces at the end, and shrinking drops puces from the end, so
        ' existing puces keep their positions. For example, going from 10 to 7 removes indices 9,
        ' 8 and 7.
        While mSchemas.Count < Nb.Value
            mSchemas.Add(New MyPuce)
        End While

        While mSchemas.Count > Nb.Value
            mSchemas.Remove(mSchemas.Count - 1)
        End While

        Try
            InitColors()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub IsBords_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsBords.CheckedChanged
        If Lock Then Exit Sub
        If mSchemas IsNot Nothing Then
            Dim i As Integer
            For i = 0 To mSchemas.Count - 1
                With mSchemas(i)
                    ' Only the border on/off flag is set on each puce; border colour and style
                    ' stay as they are.
                    .Back.Bord.IsBord = IsBords.Checked
                End With
            Next
            InitColors()
        End If

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim P As New Utilities.Dessin.MyPuce(False)
        If mSchemas.Count > 0 Then P = mSchemas(0).Clone

        If P.SetProprietes() Then
            Dim i As Integer
            Dim ba As Utilities.Dessin.MyBackground
            For i = 0 To mSchemas.Count - 1
                ba = mSchemas(i).Back.Clone
                mSchemas(i).GetProprietesFromPuce(P)
                mSchemas(i).Back = ba
            Next
            InitColors()
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If MySchemaCouleurs.Instance.ContainsKey(SchCoul.Text) Then
            Dim S As MySchemaCouleur = MySchemaCouleurs.Instance(SchCoul.Text)
            ' With no working list, one default puce is created per colour entry so that every
            ' colour has a puce to go on.
            If mSchemas Is Nothing Then
                mSchemas = New MySchemaPuce
                While mSchemas.Count < S.Count
                    mSchemas.Add(New MyPuce)
                End While
            End If
            Dim i As Integer
            For i = 0 To mSchemas.Count - 1
                ' Backgrounds are copied by index. With 10 puces and 6 colours, puces 0–5 get new
                ' backgrounds and 6–9 keep theirs.
                If i < S.Count Then
                    mSchemas(i).Back = S(i).Clone
                End If
            Next
            InitColors()
        End If
    End Sub

    Private Sub SchPuces_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchPuces.SelectedIndexChanged
        If Lock Then Exit Sub

        GetColors()
        ' GetColors runs before NomFic is updated, so the name box follows the newly loaded
        ' scheme.
        NomFic.Text = SchPuces.Text
    End Sub

    Private Sub PuceGrid1_EditingColor(ByVal sender As Object, ByVal e As Utilities.Dessin.Colors.EditPucesColorCancelEventArgs) Handles PuceGrid1.EditingColor
        ' When borders are shown, the puce's own property dialog is used and the grid's built-in
        ' edit is cancelled; otherwise the grid's edited puce replaces the stored one.
        If IsBords.Checked Then
            If mSchemas(e.ColorIndex).SetProprietes Then
                InitColors()
            End If
            e.Cancel = True
        Else
            mSchemas(e.ColorIndex) = e.Puce.Clone
        End If
    End Sub

    Private Sub PuceGrid1_EndEditingColor(ByVal sender As Object, ByVal e As Utilities.Dessin.Colors.EditPucesColorCancelEventArgs) Handles PuceGrid1.EndEditingColor
        mSchemas(e.ColorIndex) = e.Puce.Clone
    End Sub

    Private Sub PuceGrid1_InsertColor(ByVal index As Integer) Handles PuceGrid1.InsertColor
        If mSchemas.Count > index Then
            ' Inserting duplicates the puce at the target index in front of it. An index at or
            ' past the end is ignored.
            mSchemas.Insert(index, mSchemas(index).Clone)
            InitColors()
        End If
    End Sub

    Private Sub PuceGrid1_RemoveColor(ByVal sender As Object, ByVal e As Utilities.Dessin.Colors.EditPucesColorCancelEventArgs) Handles PuceGrid1.RemoveColor
        ' Removal is bounded by the current count, so an index past the end does nothing.
        If mSchemas.Count > e.ColorIndex Then
            mSchemas.Remove(e.ColorIndex)
            InitColors()
        End If
    End Sub
#End Region
End Class
End Namespace
