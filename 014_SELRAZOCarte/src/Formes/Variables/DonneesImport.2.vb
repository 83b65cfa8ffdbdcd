' Provides a dialog that joins the rows of a chosen table file to the attribute table of the map
' background held by a CartesControl. The constructors store the control, its selected
' attributable object and the file path, and Load then builds two grids: DCarte for the background
' data and DExcel for the file to import. Picking a column in DExcel records the join variable and
' whether duplicate keys must be aggregated, once automatic identification is switched on with
' Button3. Jointure then runs DoJointure, which checks the background key, the join variable and
' their types before asking the control to load the values.
Namespace Formes.Variables
Partial Public Class DonneesImport
Inherits SELRAZO.Windows.Forms.MyToolBoxStyle
#Region "Déclarations"

#End Region

#Region "Initialisations"
    ''' <summary>
    ''' mIA is read from the control once, here, so the dialog keeps working on the object that was
    ''' selected when it was created; IsDeleteAfter keeps its default.
    ''' </summary>
    Public Sub New(ByVal CC As CartesControl, ByVal Fic As String)
        InitializeComponent()
        Me.mCC = CC
        Me.mIA = CC.GetIAttributableSelected
        Me.mFic = Fic

    End Sub
    ''' <summary>
    ''' When IsDeleteAfter is True, the file at Fic is deleted on Fermer, or as soon as another file
    ''' is picked in OuvreFichier.
    ''' </summary>
    Public Sub New(ByVal CC As CartesControl, ByVal Fic As String, ByVal IsDeleteAfter As Boolean)
        InitializeComponent()
        Me.mCC = CC
        Me.mIA = CC.GetIAttributableSelected
        Me.mFic = Fic
        Me.IsDeleteAfter = IsDeleteAfter
    End Sub
    ''' <summary>
    ''' Builds the two grids and their header labels in code, on top of the designer panels; Load
    ''' calls it before InitDonnees so that DCarte and DExcel exist by then.
    ''' </summary>
    Private Sub InitialiseDC()
        Me.DCarte = New SELRAZO.Data.DonneeControl
        Me.DExcel = New SELRAZO.Data.DonneeControl
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel

        ' Layout is suspended while children are added and resumed with False at the end, so no
        ' layout pass runs halfway through the setup.
        Me.PanelCarte.SuspendLayout()
        Me.PanelExcel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        ' The Fill grid is added before its Top header panel, so WinForms docks the header first
        ' and the grid fills the space below it; swapping the two Add calls would let the grid run
        ' under the header.
        Me.PanelCarte.Controls.Add(Me.DCarte)
        Me.PanelCarte.Controls.Add(Me.Panel2)
        Me.PanelExcel.Controls.Add(Me.DExcel)
        Me.PanelExcel.Controls.Add(Me.Panel3)

        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Firebrick
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(216, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Données du fond de carte"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft

        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Firebrick
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(216, 24)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Données à importer"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft

        Me.Panel2.Controls.Add(Me.Label1)
        ' With Top docking, the width set in Size is replaced by the parent's width, so the
        ' unequal widths of Panel2 and Panel3 have no visible effect.
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(384, 24)
        Me.Panel2.TabIndex = 0
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(784, 24)
        Me.Panel3.TabIndex = 1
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

        Me.PanelCarte.ResumeLayout(False)
        Me.PanelExcel.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Reloads the background table into the left grid and flags it as background data; an IDIndex
    ''' of -1 means no key is defined, so no column is highlighted.
    ''' </summary>
    Private Sub OuvreDonneesIA()
        Me.DCarte.OuvreDonnees(mIA.TableSELRAZO.Fichier)
        Me.DCarte.IsFond = True
        'On positionne la sélection sur la variable sélectionnée, ici la variable ID
        If mIA.IDIndex <> -1 Then
            Dim V As Parseur.MyVariable = Me.mIA.TableSELRAZO.VariablesAttributs(mIA.IDIndex)
            If Not V Is Nothing Then Me.DCarte.SetID(V.Nom)
        End If
    End Sub
 
   
#End Region
#Region "Jointure"

    ''' <summary>
    ''' Called through DExcel.SelectedColonne only while automatic identification is on. If
    ''' DefinirIdentifiant returns False, the user is asked whether to aggregate, and Cancel leaves
    ''' mNomVar and IsAgrege as they were after the previous selection.
    ''' </summary>
    Private Sub SelectColonneDonnees(ByVal NomVar As String)
        If Me.DExcel.DefinirIdentifiant(False) = True Then
            SetIdExcel(NomVar)
            Me.IsAgrege = False
        Else
            If MsgBox("La variable possède des doublons, souhaitez-vous agréger les données ?", MsgBoxStyle.OkCancel, "Jointure") = MsgBoxResult.Ok Then
                SetIdExcel(NomVar)
                Me.IsAgrege = True
            End If
        End If
    End Sub
    ''' <param name="NomVar">Nom de la variable sélectionnée dans le panel droit (= données Excel à importer)</param>
    Private Sub SetIdExcel(ByVal NomVar As String)
        ' DoJointure reads mNomVar later; while it is still an empty string, the join is refused.
        Me.mNomVar = NomVar
    End Sub

    ''' <summary>
    '''       Quand une variable est sélectionnée, on définit l'ID de navigation
    ''' </summary>
    Private Sub SelectColonneCarte(ByVal NomVar As String)
        ' Only hands the column name to the map control, which sets its navigation ID from it.
        Me.mCC.SetIDVar(NomVar)
    End Sub
    Private Sub DoJointure()
        ' If the file is missing or no background table is selected, the method returns without
        ' any message.
        If IO.File.Exists(mFic) AndAlso mIA IsNot Nothing AndAlso mIA.TableSELRAZO IsNot Nothing Then
            '1- On vérifie que la variable est définie dans le fond de carte
            'Me.mIA.IndexVariable doit être sélectionné dans le panel de données
            If Me.mIA.IDIndex > -1 Then
                Dim V As Parseur.MyVariable = mIA.TableSELRAZO.VariablesAttributs(Me.mIA.IDIndex)
                If Not V Is Nothing Then
                    '2- On vérifie que la variable à importer est sélectionnée
                    If Me.mNomVar <> "" Then
                        ' A separate table is opened from the import file just to look up the join
                        ' variable's type and its column index; Fichier is set before
                        ' VariablesAttributs is read.
                        Dim TabVar As New SELRAZO.Data.MyTable
                        TabVar.Fichier = Me.mFic
                        If TabVar.VariablesAttributs.VariableExiste(Me.mNomVar) Then
                            Dim V2 As Parseur.MyVariable = TabVar.VariablesAttributs.Variable(Me.mNomVar)
                            If Not V2 Is Nothing Then
                                ' Types match when they are equal or both numeric. For example, an
                                ' integer key joined to a double column is accepted, while a text
                                ' key against a numeric column falls to the message branch.
                                If V2.mType = V.mType Or (Parseur.MyVariable.IsTypeNumeric(V2.mType) And Parseur.MyVariable.IsTypeNumeric(V.mType)) Then
                                    ' The import column index is passed on to the control together
                                    ' with the -1 and False arguments, unchanged in both branches.
                                    Dim num As Integer = TabVar.VariablesAttributs.IndiceVariable(Me.mNomVar)
                                    Me.Cursor = Cursors.WaitCursor
                                    ' Without duplicates each key maps to one row. Otherwise
                                    ' duplicate keys are aggregated through
                                    ' OuvreValeurFonctionSELRAZO.
                                    If Not Me.IsAgrege Then
                                        Me.mCC.OuvreValeurSELRAZO(Me.mFic, num, -1, False)
                                    Else
                                        Me.mCC.OuvreValeurFonctionSELRAZO(Me.mFic, num, -1, False)
                                    End If

                                    ' After the values are loaded, the left grid is reopened to
                                    ' show them, then the control's data panel is regrouped on the
                                    ' parent type, rebound and its point-loading flag cleared, in
                                    ' that order.
                                    OuvreDonneesIA()
                                    Me.mCC.mPanelDC_GroupeChanged(Me.mIA.TypeParent.ToString, False)
                                    Me.mCC.DCBind()
                                    Me.mCC.mPanelDC.IsLoadPoints = False
                                    Me.Cursor = Cursors.Default
                                Else
                                    ' The message names both types and then suggests a conversion
                                    ' expression for a new variable in the import grid.
                                    Dim msg As String = "La variable " & V.Nom & " est de type " & V.mType.ToString & "." & vbCrLf & "La variable " & V2.Nom & " est de type " & V2.mType.ToString & "." & vbCrLf & "Pour effectuer une jointure, les types doivent être équivalent." & vbCrLf & vbCrLf & "Vous pouvez ajouter une variable (click-droit sur les données) dans le tableau de données à importer en utilisant la syntaxe "

                                    ' A numeric import variable means the background key is of
                                    ' another type, so string conversions are offered; otherwise
                                    ' an integer conversion is.
                                    If Parseur.MyVariable.IsTypeNumeric(V2.mType) Then
                                        msg = msg & "Cstr(" & V2.Nom & ") ou Format(" & V2.Nom & ",'00') pour formater sur 2 positions."
                                    Else
                                        msg = msg & "CInt(" & V2.Nom & ")"
                                    End If
                                    MsgBox(msg, MsgBoxStyle.Information, "Importation de données")
                                End If
                            End If
                        Else
                            MsgBox("La variable " & Me.mNomVar & " n'existe pas.", MsgBoxStyle.Information, "Importation de données")
                        End If
                    Else
                        MsgBox("Vous devez définir la variable de jointure." & vbCrLf & "(en cliquant sur une colonne de l'éditeur de données)", MsgBoxStyle.Information, "Importation de données")
                    End If
                End If
            Else
                MsgBox("Vous devez définir la clé de jointure du fond de carte." & vbCrLf & "(en cliquant sur une colonne de l'éditeur de données, puis en faisant " & vbCrLf & "Click-droit --> Variable sélectionnée --> Définir comme identifiant)", MsgBoxStyle.Information, "Importation de données")
            End If
        End If
    End Sub

    Private Function VerifieTypes() As Boolean

    End Function

#End Region

#Region "Evènements"
    Private Sub Jointure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Jointure.Click
        DoJointure()
    End Sub

    ''' <summary>
    ''' The temporary file is removed before DialogResult is set, because setting it closes the
    ''' modal dialog.
    ''' </summary>
    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        If IsDeleteAfter AndAlso IO.File.Exists(mFic) Then IO.File.Delete(mFic)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.OuvreFichier()
    End Sub

    ''' <summary>
    ''' Returns True only when the user confirms a file. If the previous file was temporary and
    ''' differs from the new one, it is deleted and IsDeleteAfter is cleared, so the file the user
    ''' picked is never deleted on Fermer.
    ''' </summary>
    Private Function OuvreFichier() As Boolean
        Dim Ouv As New Windows.Forms.Librairies.OpenFile
        Ouv.InitialDirectory = Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        Ouv.Filter = "Table Cynorel (*.selrazo)|*.selrazo"
        If Ouv.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim FicPrec As String = mFic
            mFic = Ouv.FileName
            ' The True argument distinguishes this reload from the first load done in the Load
            ' handler.
            Me.InitDonnees(True)
            If IsDeleteAfter AndAlso FicPrec <> mFic Then
                If IO.File.Exists(FicPrec) Then IO.File.Delete(FicPrec)
                IsDeleteAfter = False
            End If
            Return True
        End If
        Return False
    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Nothing happens while no import file exists on disk.
        If IO.File.Exists(mFic) Then
            DExcel.AjouteVar()
        End If

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' IsAutoIdent mirrors whether SelectColonneDonnees is attached, so the handler is never
        ' added twice; the button text and image describe the next click's action.
        If IsAutoIdent Then
            RemoveHandler Me.DExcel.SelectedColonne, AddressOf SelectColonneDonnees
            Me.Button3.Text = "Activer la sélection automatique d'identifiant"
            IsAutoIdent = False
            Me.Button3.ImageString = "Identifiants"
        Else
            AddHandler Me.DExcel.SelectedColonne, AddressOf SelectColonneDonnees
            Me.Button3.Text = "Désactiver la sélection automatique d'identifiant"
            IsAutoIdent = True
            Me.Button3.ImageString = "SupprimerIdentifiants"
        End If
    End Sub
    Private Sub DonneesImport_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The map panel takes half of the width left beside Panel4. For example, a form width of
        ' 1001 and a Panel4 width of 200 give 801 / 2 = 400.5, which CInt rounds to even as 400.
        ' The Nothing check covers a Resize raised before PanelCarte is created.
        If PanelCarte IsNot Nothing Then Me.PanelCarte.Width = CInt((Me.Width - Me.Panel4.Width) / 2)
    End Sub


    ''' <summary>
    ''' Initialisation de la fenêtre
    ''' </summary>
    Private Sub DonneesPanel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' InitialiseDC creates DCarte and DExcel, so it must run before InitDonnees.
        Me.InitialiseDC()
        Me.InitDonnees()
    End Sub
    Private Sub DonneesPanel_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    End Sub
#End Region

End Class
End Namespace
