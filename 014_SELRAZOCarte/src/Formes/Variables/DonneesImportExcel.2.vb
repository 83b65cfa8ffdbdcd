' Shows the selected map layer's attribute table beside data imported from an Excel workbook, and
' joins the imported data to the map on an identifier column. The constructor records the map
' control, the layer selected at that moment and the workbook path. InitClasseExcel runs the
' import wizard and lists the workbook's sheets; picking a sheet rebuilds the table file held in
' mFicSELRAZO. Column clicks in DExcel set the join variable mNomVar and the IsAgrege flag.
' DoJointure checks both identifiers before asking the map control to load the imported values and
' refreshing both views.
Imports SELRAZO.Graph

Namespace Formes.Variables
Partial Public Class DonneesImportExcel
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle


    Public Sub New(ByVal CC As CartesControl, ByVal Fic As String)
        InitializeComponent()

        mCC = CC
        ' The layer is read once here, so selecting another layer in the map later does not change
        ' which table this form joins into.
        mIA = CC.GetIAttributableSelected
        mFicExcel = Fic
        AddHandler Me.Load, AddressOf DonneesPanel_Load
        AddHandler Me.Closing, AddressOf DonneesPanel_Closing
    End Sub


    ''' <summary>
    ''' Builds the two DonneeControl grids and their title strips in code, one pair per side panel.
    ''' </summary>
    Private Sub InitialiseDC()
        DCarte = New SELRAZO.Data.DonneeControl
        DExcel = New SELRAZO.Data.DonneeControl

        Label1 = New System.Windows.Forms.Label
        Label2 = New System.Windows.Forms.Label
        Panel2 = New System.Windows.Forms.Panel
        Panel3 = New System.Windows.Forms.Panel
        PanelCarte.SuspendLayout()
        PanelExcel.SuspendLayout()
        Panel2.SuspendLayout()
        Panel3.SuspendLayout()

        ' Adding the Fill grid before the Top title panel matters: WinForms docks the last-added
        ' control first, so the 24-pixel title strip takes the top and the grid fills the space
        ' below it instead of lying under the strip.
        PanelCarte.Controls.Add(DCarte)
        PanelCarte.Controls.Add(Panel2)
        PanelExcel.Controls.Add(DExcel)
        PanelExcel.Controls.Add(Panel3)


        '
        'Label1
        '
        Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label1.ForeColor = System.Drawing.Color.Firebrick
        Label1.Location = New System.Drawing.Point(0, 0)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(216, 24)
        Label1.TabIndex = 0
        Label1.Text = "Données du fond de carte"
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label2.ForeColor = System.Drawing.Color.Firebrick
        Label2.Location = New System.Drawing.Point(0, 0)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(216, 24)
        Label2.TabIndex = 1
        Label2.Text = "Données à importer"
        Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft

        '
        'Panel2
        '
        Panel2.Controls.Add(Label1)
        Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Panel2.Location = New System.Drawing.Point(0, 0)
        Panel2.Name = "Panel2"
        Panel2.Size = New System.Drawing.Size(384, 24)
        Panel2.TabIndex = 0
        '
        'Panel3
        '
        Panel3.Controls.Add(Label2)
        Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Panel3.Location = New System.Drawing.Point(0, 0)
        Panel3.Name = "Panel3"
        Panel3.Size = New System.Drawing.Size(784, 24)
        Panel3.TabIndex = 1
        '
        'DCarte
        '
        Me.DCarte.AllowDrop = True
        Me.DCarte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DCarte.Location = New System.Drawing.Point(0, 0)
        Me.DCarte.Name = "DCarte"
        Me.DCarte.Size = New System.Drawing.Size(664, 461)
        Me.DCarte.TabIndex = 0
        '
        'DExcel
        '
        Me.DExcel.AllowDrop = True
        Me.DExcel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DExcel.Location = New System.Drawing.Point(0, 0)
        Me.DExcel.Name = "DExcel"
        Me.DExcel.Size = New System.Drawing.Size(664, 461)
        Me.DExcel.TabIndex = 0
        '
        PanelCarte.ResumeLayout(False)
        PanelExcel.ResumeLayout(False)
        Panel2.ResumeLayout(False)
        Panel3.ResumeLayout(False)

    End Sub


    ''' <summary>
    ''' Reloads the layer's table file into DCarte, marks that grid as the base map and highlights
    ''' the layer's identifier column; DoJointure calls it again after a join so the added columns
    ''' appear.
    ''' </summary>
    Private Sub OuvreDonneesIA()
        DCarte.OuvreDonnees(mIA.TableSELRAZO.Fichier)
        DCarte.IsFond = True
        ' An IDIndex of -1 means the layer has no identifier yet, so no column is marked.
        If mIA.IDIndex <> -1 Then
            Dim var As SELRAZO.Parseur.MyVariable
            var = mIA.TableSELRAZO.VariablesAttributs()(mIA.IDIndex)
            If Not var Is Nothing Then DCarte.SetID(var.Nom)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when the workbook path does not exist or the wizard returns Nothing.
    ''' </summary>
    Private Sub InitClasseExcel()
        If IO.File.Exists(mFicExcel) Then
            mBdd = SELRAZO.Data.Access.MyDataAccessExcel.AssistantImportExcel(mFicExcel)
            If Not mBdd Is Nothing Then
                ' mFicSELRAZO is set only when the import produced a table. Otherwise it keeps its
                ' previous value.
                If Not mBdd.Table Is Nothing Then mFicSELRAZO = mBdd.Table.Fichier

                ' Clearing first keeps repeated imports from listing the same sheets twice.
                LFeuilles.Items.Clear()
                For i As Integer = 0 To mBdd.LTables.Count - 1
                    LFeuilles.Items.Add(mBdd.LTables(i))
                Next
                LFeuilles.Text = mBdd.Feuille
            End If
        End If

    End Sub


    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        ' Setting DialogResult on a form shown with ShowDialog closes it and returns OK to the
        ' caller.
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub


    '----------------------------------------------------------------
    ' GESTION DES EVENEMENTS
    '----------------------------------------------------------------
    ' Selection d'un identifiant pour les données à importer
    ' Ajout de la variable de jointure pour les données à importer
    '----------------------------------------------------------------
    Private Sub SelectColonneDonnees(ByVal NomVar As String)
        ' A False result leads to the duplicates prompt; if the user cancels, mNomVar and IsAgrege
        ' keep their previous values, so the earlier join column stays in force.
        If DExcel.DefinirIdentifiant(False) Then
            SetIdExcel(NomVar)
            ' IsAgrege later decides whether DoJointure calls OuvreValeurFonctionSELRAZO
            ' (duplicates aggregated) or OuvreValeurSELRAZO.
            IsAgrege = False
        Else
            If MsgBox("La variable possède des doublons, souhaitez-vous agréger les données ?", MsgBoxStyle.OkCancel, "Jointure") = MsgBoxResult.Ok Then
                SetIdExcel(NomVar)
                IsAgrege = True
            End If
        End If
    End Sub
    Private Sub SetIdExcel(ByVal NomVar As String)
        mNomVar = NomVar
    End Sub

    '----------------------------------------------------------------
    ' GESTION DES EVENEMENTS
    '----------------------------------------------------------------
    ' Selection d'un identifiant pour le fond de carte
    '----------------------------------------------------------------
    Private Sub SelectColonneCarte(ByVal NomVar As String)
        mCC.SetIDVar(NomVar)
    End Sub


    ''' <summary>
    ''' Returns silently when the table file is missing or no layer or layer table is available;
    ''' every other failed check ends in a message box.
    ''' </summary>
    Private Sub DoJointure()
        ' Effectuer la jointure des données sur la variable d'identifiant
        If IO.File.Exists(mFicSELRAZO) AndAlso Not mIA Is Nothing AndAlso Not mIA.TableSELRAZO Is Nothing Then
            ' On teste si l'idetifiant du fond de carte est bien Définir
            If mIA.IDIndex > -1 Then
                Dim Varfond As SELRAZO.Parseur.MyVariable = mIA.TableSELRAZO.VariablesAttributs()(mIA.IDIndex)
                If Not Varfond Is Nothing Then
                    ' On teste si l'idetifiant des données à importer est bien défini
                    If mNomVar <> "" Then
                        Dim MycT As New Data.MyTable
                        MycT.Fichier = mFicSELRAZO
                        If MycT.VariablesAttributs.VariableExiste(mNomVar) Then
                            Dim Var As Parseur.MyVariable = MycT.VariablesAttributs.Variable(mNomVar)
                            If Not Var Is Nothing Then
                                ' In VB, And binds tighter than Or, so this reads "same type, or
                                ' both numeric": an integer key can join a double key, but a text
                                ' key cannot join an integer key. Or and And evaluate both sides.
                                If Var.mType = Varfond.mType Or Parseur.MyVariable.IsTypeNumeric(Var.mType) And Parseur.MyVariable.IsTypeNumeric(Varfond.mType) Then
                                    ' The column's position in the imported table, not its name,
                                    ' is what the map control receives.
                                    Dim i_var As Integer = MycT.VariablesAttributs.IndiceVariable(mNomVar)

                                    Cursor = Cursors.WaitCursor
                                    If IsAgrege Then
                                        mCC.OuvreValeurFonctionSELRAZO(mFicSELRAZO, i_var, -1, False)
                                    Else
                                        mCC.OuvreValeurSELRAZO(mFicSELRAZO, i_var, -1, False)
                                    End If

                                    ' Order matters here: the values are loaded first, then DCarte
                                    ' is reloaded so it shows them, then the group is refreshed
                                    ' and the grid rebound.
                                    OuvreDonneesIA()
                                    mCC.mPanelDC_GroupeChanged(mIA.TypeParent.ToString, False)
                                    mCC.DCBind()
                                    mCC.mPanelDC.IsLoadPoints = False
                                    Cursor = Cursors.Default

                                Else
                                    Dim Msg As String = "La variable " & Varfond.Nom & " est de type " & Varfond.mType.ToString & "." & _
                                                        vbCrLf & "La variable " & Var.Nom & " est de type " & Var.mType.ToString & "." & _
                                                        vbCrLf & "Pour effectuer une jointure, les types doivent être équivalent." & vbCrLf & vbCrLf & _
                                                        "Vous pouvez ajouter une variable (click-droit sur les données) dans le tableau de données à importer en utilisant la syntaxe "
                                    ' The suggested conversion depends on the imported column's
                                    ' type: a numeric column is advised to become text, where
                                    ' Format with '00' pads to two characters (5 becomes "05"),
                                    ' while a text column is advised to become an integer through
                                    ' CInt.
                                    If SELRAZO.Parseur.MyVariable.IsTypeNumeric(Var.mType) Then
                                        Msg &= "Cstr(" & Var.Nom & ") ou Format(" & Var.Nom & ",'00') pour formater sur 2 positions."
                                    Else
                                        Msg &= "CInt(" & Var.Nom & ")"
                                    End If
                                    MsgBox(Msg, MsgBoxStyle.Information, "Importation de données")
                                End If
                            End If
                        Else
                            ' Reached when mNomVar names a column that is not in the table file
                            ' currently held in mFicSELRAZO.
                            MsgBox("La variable " & mNomVar & " n'existe pas.", MsgBoxStyle.Information, "Importation de données")
                        End If
                    Else
                        MsgBox("Vous devez définir la variable de jointure." & vbCrLf & "(en cliquant sur une colonne de l'éditeur de données)", MsgBoxStyle.Information, "Importation de données")
                    End If
                End If
            Else
                ' Reached when the layer's IDIndex is -1 or lower.
                MsgBox("Vous devez définir la clé de jointure du fond de carte." & vbCrLf & "(en cliquant sur une colonne de l'éditeur de données, puis en faisant " & vbCrLf & "Click-droit --> Variable sélectionnée --> Définir comme identifiant)", MsgBoxStyle.Information, "Importation de données")
            End If
        End If
    End Sub

    Private Sub Jointure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Jointure.Click
        ' Tester si l'idetifiant du fond de carte est bien Définir
        DoJointure()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        OuvreFichier()
    End Sub
    ''' <summary>
    ''' Returns True only when the user picks a file. The filter offers only .xls workbooks.
    ''' </summary>
    Private Function OuvreFichier() As Boolean
        Dim FormLit As New SELRAZO.Windows.Forms.Librairies.OpenFile
        FormLit.InitialDirectory = SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        FormLit.Filter = "Fichier Excel (*.xls)|*.xls"
        If FormLit.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            mFicExcel = FormLit.FileName
            ' Clearing mFicSELRAZO first stops InitDonnees and the other handlers from using the
            ' previous workbook's table file.
            mFicSELRAZO = ""
            InitDonnees(True)

            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Adding a variable needs an existing imported table file, so the click is ignored until a
    ''' sheet has been loaded.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Ajouter une variable
        If IO.File.Exists(mFicSELRAZO) Then DExcel.AjouteVar()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' IsAutoIdent records whether SelectColonneDonnees is attached; toggling through this flag
        ' keeps the handler attached at most once, since a second AddHandler would make each
        ' column click run twice.
        If IsAutoIdent Then
            RemoveHandler DExcel.SelectedColonne, AddressOf SelectColonneDonnees
            Button3.Text = "Activer la sélection automatique d'identifiant"
            IsAutoIdent = False
            Button3.ImageString = "Identifiants"
        Else
            AddHandler DExcel.SelectedColonne, AddressOf SelectColonneDonnees
            Button3.Text = "Désactiver la sélection automatique d'identifiant"
            IsAutoIdent = True
            Button3.ImageString = "SupprimerIdentifiants"
        End If
    End Sub

    Private Sub DonneesImport_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Resize can fire while the form is still being built, before PanelCarte exists.
        If Not PanelCarte Is Nothing Then
            ' Gives PanelCarte half of the width left beside Panel4; the Double result is rounded
            ' to an integer, e.g. (1001 - 200) / 2 = 400.5, which becomes 400 because VB rounds
            ' halves to even.
            PanelCarte.Width = (Me.Width - Panel4.Width) / 2
        End If
    End Sub

    Private Sub LFeuilles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LFeuilles.SelectedIndexChanged
        ' While IsLock is set, changing the selection does not reload anything.
        If IsLock Then Exit Sub
        If Not mBdd Is Nothing Then
            If IO.File.Exists(mFicSELRAZO) Then
                ' The grid is closed before the old table file is deleted; a failed delete is
                ' swallowed, so the file stays on disk and the sheet switch still goes ahead.
                CloseDExcel()
                Try
                    IO.File.Delete(mFicSELRAZO)
                Catch ex As Exception

                End Try

            End If
            ' A new table file is generated for the chosen sheet and replaces mFicSELRAZO;
            ' InitDonnees is passed False here, whereas OuvreFichier passes True after a new
            ' workbook is chosen.
            mFicSELRAZO = mBdd.GetTableCynorel(LFeuilles.Items(LFeuilles.SelectedIndex))
            InitDonnees(False)
        End If
    End Sub

End Class
End Namespace
