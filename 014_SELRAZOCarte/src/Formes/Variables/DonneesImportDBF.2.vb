' A dialog for joining a DBase file to the attribute data of the map item selected in a
' CartesControl. It shows two grids side by side, one with the map background data and one with
' the data to import. Clicking a column in the import grid sets the join column, and clicking a
' column in the map grid passes the map identifier to the CartesControl. The Jointure button then
' checks that the two key columns have compatible types. It loads the imported values, with
' aggregation if requested, and refreshes the map data and display.
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Parseur
Imports SELRAZO.Data
Imports SELRAZO.Data.Access
Imports SELRAZO.Windows.Forms.Librairies

Namespace Formes.Variables
Public Class DonneesImportDBF
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Receives the chosen map identifier column and performs the join loading and the display
    ''' refresh.
    ''' </summary>
    Private mCC As CartesControl
    Private mFicDBF As String
    ''' <summary>
    ''' Path of the table produced by the DBase import assistant. The join and Button2 test it with
    ''' File.Exists, so while it is Nothing or empty they do nothing.
    ''' </summary>
    Private mFicSELRAZO As String
    Private mBdd As MyDataAccessDBase
    ''' <summary>
    ''' Join column of the imported data. It starts empty, so DoJointure refuses to join until a
    ''' column has been clicked.
    ''' </summary>
    Private mNomVar As String = ""

    Private IsLock As Boolean = True
    Private IsAutoIdent As Boolean = True
    ''' <summary>
    ''' When True, DoJointure loads values through the aggregating call instead of the plain one.
    ''' </summary>
    Private IsAgrege As Boolean = False

    ''' <summary>
    ''' Only stores its inputs, including the map item selected at construction. Files are read
    ''' later, in the Load handler.
    ''' </summary>
    Public Sub New(ByVal CC As CartesControl, ByVal Fic As String)

        InitializeComponent()

        mCC = CC
        mIA = CC.GetIAttributableSelected
        mFicDBF = Fic
    End Sub

#Region "Code ajouté pour dessin de DC"
    Private Sub DonneesPanel_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

    End Sub

    ''' <summary>
    ''' The column selection handlers are attached after the data has been initialised. Events
    ''' raised while the grids are filled therefore never reach SelectColonneDonnees or
    ''' SelectColonneCarte.
    ''' </summary>
    Private Sub DonneesPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DDBF.DefinirIdentifiant()
        InitClasseDBF()
        InitDonnees()

        AddHandler DDBF.SelectedColonne, AddressOf SelectColonneDonnees
        AddHandler DCarte.SelectedColonne, AddressOf SelectColonneCarte


    End Sub
#End Region

    ''' <summary>
    ''' Builds the two grids and their header labels in code. Each grid is added to its panel before
    ''' its 24-pixel header panel. WinForms docks from the last control in the collection backwards,
    ''' so the Top header is placed first and the Fill grid takes the remaining space instead of
    ''' sitting under the header.
    ''' </summary>
    Private Sub InitialiseDC()
        DCarte = New DonneeControl
        DDBF = New DonneeControl
        Label1 = New System.Windows.Forms.Label
        Label2 = New System.Windows.Forms.Label()
        Panel2 = New System.Windows.Forms.Panel()
        Panel3 = New System.Windows.Forms.Panel()
        ' Layout is suspended while the children are configured. It is resumed with False at the
        ' end, so no intermediate layout passes run.
        PanelCarte.SuspendLayout()
        PanelDBF.SuspendLayout()
        Panel2.SuspendLayout()
        Panel3.SuspendLayout()
        '
        'PanelCarte
        '
        Me.PanelCarte.Controls.Add(DCarte)
        Me.PanelCarte.Controls.Add(Panel2)
        '
        'PanelDBF
        '
        Me.PanelDBF.Controls.Add(DDBF)
        Me.PanelDBF.Controls.Add(Panel3)
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Firebrick
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(216, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Données du fond de carte"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Firebrick
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(216, 24)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Données à importer"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(384, 24)
        Me.Panel2.TabIndex = 0
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(784, 24)
        Me.Panel3.TabIndex = 1
        '
        'DCarte
        '
        DCarte.AllowDrop = True
        DCarte.Dock = System.Windows.Forms.DockStyle.Fill
        DCarte.Location = New System.Drawing.Point(0, 0)
        DCarte.Name = "DCarte"
        DCarte.Size = New System.Drawing.Size(664, 461)
        DCarte.TabIndex = 0
        '
        'DDBF
        '
        DDBF.AllowDrop = True
        DDBF.Dock = System.Windows.Forms.DockStyle.Fill
        DDBF.Location = New System.Drawing.Point(0, 0)
        DDBF.Name = "DDBF"
        DDBF.Size = New System.Drawing.Size(664, 461)
        DDBF.TabIndex = 0
        '
        'DonneesImportDBF
        '
        PanelCarte.ResumeLayout(False)
        PanelDBF.ResumeLayout(False)
        Panel2.ResumeLayout(False)
        Panel3.ResumeLayout(False)
    End Sub


    ''' <summary>
    ''' Reloads the map item's table into the map grid and marks it as the background data. An
    ''' IDIndex of -1 means no identifier is defined, so no column is highlighted as ID.
    ''' </summary>
    Private Sub OuvreDonneesIA()
        DCarte.OuvreDonnees(mIA.TableSELRAZO.Fichier)
        DCarte.IsFond = True
        If mIA.IDIndex <> -1 Then
            Dim MyV As MyVariable = mIA.TableSELRAZO.VariablesAttributs(mIA.IDIndex)
            If MyV IsNot Nothing Then
                DCarte.SetID(MyV.Nom)
            End If
        End If
    End Sub

    Private Sub InitClasseDBF()
        ' If the file is missing or the assistant returns no table, mFicSELRAZO keeps its previous
        ' value, and File.Exists(Nothing) is False.
        If System.IO.File.Exists(mFicDBF) Then
            mBdd = MyDataAccessDBase.AssistantImportDBF(mFicDBF)
            If mBdd IsNot Nothing Then
                If mBdd.Table IsNot Nothing Then
                    mFicSELRAZO = mBdd.Table.Fichier
                End If
            End If
        End If
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        ' Closing only returns OK. No join is performed here, so the user must press Jointure
        ' first.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub SelectColonneDonnees(ByVal NomVar As String)

        ' DefinirIdentifiant(False) returns False when the clicked column has duplicate values.
        ' Such a column is kept as the join key with aggregation enabled only when the user
        ' confirms with OK. Cancel leaves mNomVar and IsAgrege as they were.
        If DDBF.DefinirIdentifiant(False) = False Then
            If MsgBox("La variable possède des doublons, souhaitez-vous agréger les données ?", MsgBoxStyle.OkCancel, "Jointure") = MsgBoxResult.Ok Then
                SetIdExcel(NomVar)
                IsAgrege = True
            End If
        Else
            SetIdExcel(NomVar)
            IsAgrege = False
        End If

    End Sub

    Private Sub SetIdExcel(ByVal NomVar As String)
        mNomVar = NomVar
    End Sub

    ''' <summary>
    ''' Forwards the clicked map column to the CartesControl as its identifier variable. The join
    ''' later reads that identifier through mIA.IDIndex.
    ''' </summary>
    Private Sub SelectColonneCarte(ByVal NomVar As String)
        mCC.SetIDVar(NomVar)
    End Sub

    ''' <summary>
    ''' Missing files, a missing table or a null key variable end the method silently. Only a
    ''' missing map key, a missing join column or incompatible types produce a message.
    ''' </summary>
    Private Sub DoJointure()
        If System.IO.File.Exists(mFicSELRAZO) Then
            If mIA IsNot Nothing AndAlso mIA.TableSELRAZO IsNot Nothing Then
                If mIA.IDIndex > -1 Then
                    Dim V As MyVariable = mIA.TableSELRAZO.VariablesAttributs(mIA.IDIndex)
                    If V IsNot Nothing Then
                        ' mNomVar stays empty until a column of the imported data has been
                        ' selected as the join key.
                        If mNomVar <> "" Then
                            Dim T As New MyTable
                            T.Fichier = mFicSELRAZO
                            If T.VariablesAttributs.VariableExiste(mNomVar) Then
                                Dim VExcel As MyVariable = T.VariablesAttributs.Variable(mNomVar)
                                If VExcel IsNot Nothing Then
                                    ' Types match when they are equal or when both are numeric.
                                    ' For example, an integer key can join a double key, but a
                                    ' text key cannot join a numeric one, and that case falls to
                                    ' the explanatory message.
                                    If (VExcel.mType = V.mType) Or (MyVariable.IsTypeNumeric(VExcel.mType) And MyVariable.IsTypeNumeric(V.mType)) Then
                                        ' The loading calls take the column by its index in the
                                        ' imported table, not by its name.
                                        Dim Id As Integer = T.VariablesAttributs.IndiceVariable(mNomVar)
                                        Me.Cursor = Cursors.WaitCursor
                                        If IsAgrege Then
                                            mCC.OuvreValeurFonctionSELRAZO(mFicSELRAZO, Id, -1, False)
                                        Else
                                            mCC.OuvreValeurSELRAZO(mFicSELRAZO, Id, -1, False)
                                        End If
                                        ' After the values are loaded, the map table is reopened
                                        ' so the grid shows the new data. Then the group is
                                        ' reapplied, the controls are rebound and the
                                        ' point-loading flag is reset, in that order.
                                        OuvreDonneesIA()
                                        mCC.mPanelDC_GroupeChanged(mIA.TypeParent.ToString, False)
                                        mCC.DCBind()
                                        mCC.mPanelDC.IsLoadPoints = False
                                        Me.Cursor = Cursors.Default
                                    Else
                                        Dim Txt As String = "La variable " & V.Nom & " est de type " & V.mType.ToString & "." & vbCrLf & _
                                                            "La variable " & VExcel.Nom & " est de type " & VExcel.mType.ToString & "." & vbCrLf & _
                                                            "Pour effectuer une jointure, les types doivent être équivalent." & vbCrLf & vbCrLf & _
                                                            "Vous pouvez ajouter une variable (click-droit sur les données) dans le tableau de données à importer en utilisant la syntaxe "
                                        ' The message suggests the conversion that goes in the
                                        ' needed direction. Numeric columns get text formatting,
                                        ' for example Format(x,'00') gives two digits. Text
                                        ' columns get CInt.
                                        If MyVariable.IsTypeNumeric(VExcel.mType) Then
                                            Txt = Txt & "Cstr(" & VExcel.Nom & ") ou Format(" & VExcel.Nom & ",'00') pour formater sur 2 positions."
                                        Else
                                            Txt = Txt & "CInt(" & VExcel.Nom & ")"
                                        End If
                                        MsgBox(Txt, MsgBoxStyle.Information, "Importation de données")
                                    End If
                                End If
                            Else
                                MsgBox("La variable " & mNomVar & " n'existe pas.", MsgBoxStyle.Information, "Importation de données")
                            End If
                        Else
                            MsgBox("Vous devez définir la variable de jointure." & vbCrLf & "(en cliquant sur une colonne de l'éditeur de données)", MsgBoxStyle.Information, "Importation de données")
                        End If
                    End If
                Else
                    MsgBox("Vous devez définir la clé de jointure du fond de carte." & vbCrLf & "(en cliquant sur une colonne de l'éditeur de données, puis en faisant " & vbCrLf & _
                           "Click-droit --> Variable sélectionnée --> Définir comme identifiant)", MsgBoxStyle.Information, "Importation de données")
                End If
            End If
        End If
    End Sub

    Private Sub Jointure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Jointure.Click
        DoJointure()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        OuvreFichier()
    End Sub

    Private Function OuvreFichier() As Boolean
        Dim FD As New OpenFile
        FD.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited

        FD.Filter = "Fichier DBase (*.dbf)|*.dbf"
        If FD.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' The new file is not run through the import assistant here. Only InitDonnees(True)
            ' reloads the grid.
            mFicDBF = FD.FileName
            ' Clearing the table path means the join and Button2 do nothing until mFicSELRAZO is
            ' set again.
            mFicSELRAZO = ""
            InitDonnees(True)
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' New variables can be added only once an imported table file exists.
        If System.IO.File.Exists(mFicSELRAZO) Then
            DDBF.AjouteVar()
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Toggles the subscription of SelectColonneDonnees. IsAutoIdent starts True to match the
        ' handler attached on Load, so at most one subscription exists at a time. While it is off,
        ' clicking import columns leaves mNomVar and IsAgrege unchanged.
        If IsAutoIdent Then
            RemoveHandler DDBF.SelectedColonne, AddressOf SelectColonneDonnees
            Button3.Text = "Activer la sélection automatique d'identifiant"
            IsAutoIdent = False
            Button3.ImageString = "Identifiants"
        Else
            AddHandler DDBF.SelectedColonne, AddressOf SelectColonneDonnees
            Button3.Text = "Désactiver la sélection automatique d'identifiant"
            IsAutoIdent = True
            Button3.ImageString = "SupprimerIdentifiants"
        End If
    End Sub

    Private Sub DonneesImport_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If PanelCarte IsNot Nothing Then
            ' The map panel takes half of the width left beside Panel4. For example, a form width
            ' of 1001 and a Panel4 width of 200 give 400.5, which CInt rounds to 400 because it
            ' rounds halves to the even number.
            PanelCarte.Width = CInt((Me.Width - Panel4.Width) / 2)
        End If
    End Sub

End Class
End Namespace
