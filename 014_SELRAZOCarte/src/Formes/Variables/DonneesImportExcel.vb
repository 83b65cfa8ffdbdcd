' Sets a map layer's attribute table beside a table converted from an Excel workbook, and joins a
' chosen workbook column onto the layer. On Load it builds two DonneeControl grids, opens the
' layer's table with its identifier column marked, and runs the workbook import assistant, which
' gives the converted table path kept in mFicSELRAZO and the sheet list. A column pick in the map
' grid goes to CartesControl. The import identifier is kept in mNomVar. The join checks both
' sides, may compile a generated type-change script, then opens the values on the layer and
' refreshes the map panel. IsLock keeps sheet-list events from acting while InitDonnees reloads.
Imports System.IO
Imports System.Reflection
Imports Selrazo.Data
Imports Selrazo.Config
Imports Selrazo.Parseur
Namespace Formes.Variables
Public Class DonneesImportExcel

#Region "Declarations"
    ''' <summary>
    ''' Map control that supplies the selected layer and receives identifier picks, compiled scripts
    ''' and refresh calls.
    ''' </summary>
    Private mCC As CartesControl
    ''' <summary>
    ''' Layer taken from mCC at construction; its TableSELRAZO and IDIndex give the map side of the
    ''' join.
    ''' </summary>
    Private mIA As Base.Divers.IAttributable
    Private mFicExcel As String
    ''' <summary>
    ''' Path of the table converted from the current sheet; emptied when a new workbook is picked
    ''' and replaced on each sheet change, so every reader checks File.Exists first.
    ''' </summary>
    Private mFicSELRAZO As String
    ''' <summary>
    ''' Result of the import assistant: sheet list, current sheet and per-sheet conversion; Nothing
    ''' when the assistant fails.
    ''' </summary>
    Private mBdd As Data.Access.MyDataAccessExcel
    ''' <summary>
    ''' Name of the import column used as join key; empty means none chosen, which stops the join
    ''' with warning Carte.124.
    ''' </summary>
    Private mNomVar As String = ""
    ''' <summary>
    ''' Starts True so that the sheet list can be filled before the first load ends without
    ''' LFeuilles_SelectedIndexChanged re-converting a sheet.
    ''' </summary>
    Private IsLock As Boolean = True
    ''' <summary>
    ''' Whether a column pick in DExcel runs SelectColonneDonnees; Button3 toggles it together with
    ''' the handler.
    ''' </summary>
    Private IsAutoIdent As Boolean = True
    ''' <summary>
    ''' Set when the chosen import column was accepted though it could not be defined as identifier;
    ''' makes DoJointure use OuvreValeurFonction instead of OuvreValeur.
    ''' </summary>
    Private IsAgrege As Boolean = False
#End Region


#Region "Initialisation"
    ''' <summary>
    ''' When CC is Nothing, mCC, mIA and mFicExcel stay unset; Load still runs, skips the layer
    ''' table, and File.Exists on a Nothing path is False, so no import runs.
    ''' </summary>
    Public Sub New(ByVal CC As CartesControl, ByVal Fic As String)
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If Not CC Is Nothing Then
            Me.mCC = CC
            Me.mIA = CC.GetCoucheFactorySelected
            Me.mFicExcel = Fic
        End If
        AddHandler Me.Closing, AddressOf DonneesPanel_Closing
        AddHandler Me.Load, AddressOf DonneesPanel_Load
    End Sub
    ''' <summary>
    ''' Builds the two grids and their title bars in code; PanelCarte and PanelExcel must already
    ''' exist from InitializeComponent, and this must run before anything touches DCarte or DExcel.
    ''' </summary>
    Private Sub InitialiseDC()
        DCarte = New DonneeControl()
        DExcel = New DonneeControl
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.PanelCarte.SuspendLayout()
        Me.PanelExcel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        '
        'PanelCarte
        '
        Me.PanelCarte.Controls.Add(Me.DCarte)
        ' The Fill grid is added before the Top header panel because WinForms docks the last-added
        ' control first, so the header takes the top strip and the grid fills the rest.
        Me.PanelCarte.Controls.Add(Me.Panel2)
        '
        'PanelExcel
        '
        Me.PanelExcel.Controls.Add(Me.DExcel)
        Me.PanelExcel.Controls.Add(Me.Panel3)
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
#End Region

    ''' <summary>
    ''' Opens the layer's table in DCarte as the base-map side and marks its identifier column by
    ''' name; IDIndex -1 means the layer has none and nothing is marked.
    ''' </summary>
    Private Sub OuvreDonneesIA()
        DCarte.OuvreDonnees(mIA.TableSELRAZO.Fichier)
        DCarte.IsFond = True
        If mIA.IDIndex <> -1 Then
            Dim v As MyVariable = CType(mIA.TableSELRAZO.VariablesAttributs.Item(mIA.IDIndex), MyVariable)
            If Not v Is Nothing Then DCarte.SetID(v.Nom)
        End If
    End Sub
    ''' <summary>
    ''' Runs only when the workbook file exists, otherwise mBdd and the sheet list are left as they
    ''' were. On failure it warns with the file name and sets DialogResult to Cancel, which ends the
    ''' form when shown as a dialog.
    ''' </summary>
    Private Sub InitClasseExcel()
        If File.Exists(mFicExcel) Then
            mBdd = Access.MyDataAccessExcel.AssistantImportExcel(mFicExcel)
            If Not mBdd Is Nothing Then
                If Not mBdd.Table Is Nothing Then
                    mFicSELRAZO = mBdd.Table.Fichier
                End If
                ' Filling the list and setting Text can raise SelectedIndexChanged; IsLock is True
                ' here, so that handler does nothing.
                LFeuilles.Items.Clear()
                For _Index As Integer = 0 To mBdd.LTables.Count - 1
                    LFeuilles.Items.Add(mBdd.LTables.Item(_Index))
                Next
                LFeuilles.Text = mBdd.Feuille
            Else
                Déclarations.LANGMESSAGES.GetAvertissement("Data.30", "FICHIER", mFicExcel)
                Me.DialogResult = DialogResult.Cancel
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only closes with OK; the join has already been applied by Jointure, so nothing is saved
    ''' here.
    ''' </summary>
    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = DialogResult.OK
    End Sub


    ''' <summary>
    ''' If the picked column cannot be defined as identifier, the user is asked (Carte.126); OK
    ''' keeps it as join key with aggregation, Cancel leaves mNomVar and IsAgrege unchanged. When it
    ''' can be defined, this method only clears IsAgrege and does not set mNomVar.
    ''' </summary>
    Private Sub SelectColonneDonnees(ByVal NomVar As String)
        If Not DExcel.DefinirIdentifiant(False) Then
            If Déclarations.LANGMESSAGES.GetOkCancel("Carte.126") = DialogResult.OK Then
                Me.SetIdExcel(NomVar)
                Me.IsAgrege = True
            End If
        Else
            Me.IsAgrege = False
        End If
    End Sub
    ''' <summary>
    ''' Also handles DExcel.ChangeID, so both an explicit identifier change and an accepted
    ''' non-identifier pick end up in mNomVar.
    ''' </summary>
    Private Sub SetIdExcel(ByVal NomVar As String)
        Me.mNomVar = NomVar
    End Sub
    ''' <summary>
    ''' The map-side identifier is held through mCC and the layer, not by this form.
    ''' </summary>
    Private Sub SelectColonneCarte(ByVal NomVar As String)
        mCC.SetIDVar(NomVar)
    End Sub

    ''' <summary>
    ''' Builds the two grids, converts the workbook's sheet and fills them, then lets column picks
    ''' choose the identifiers and sheet changes take effect.
    ''' </summary>
    Private Sub DonneesPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        InitialiseDC()
        InitDonnees(True)
        AddHandler DCarte.SelectedColonne, AddressOf SelectColonneCarte
        AddHandler DExcel.ChangeID, AddressOf SetIdExcel
        ' IsAutoIdent starts True, so this attachment matches the state Button3 toggles from.
        If IsAutoIdent Then AddHandler DExcel.SelectedColonne, AddressOf SelectColonneDonnees
    End Sub

    ''' <summary>
    ''' Closes both grids; the converted table file is not deleted here.
    ''' </summary>
    Private Sub DonneesPanel_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        CloseDExcel()
        DCarte.Close()
    End Sub

    Private Sub CloseDExcel()
        DExcel.Close()
    End Sub

    ''' <summary>
    ''' Shows the layer's data and the sheet's table. IsNouveauClasseur runs the import assistant
    ''' on the workbook and lists its sheets; otherwise the sheet already converted is shown.
    ''' </summary>
    Private Sub InitDonnees(ByVal IsNouveauClasseur As Boolean)
        ' DExcel is closed first and the key and aggregation flag reset, since any earlier choice
        ' belonged to the table being replaced.
        IsLock = True
        CloseDExcel()
        mNomVar = ""
        IsAgrege = False
        If mIA IsNot Nothing AndAlso mIA.TableSELRAZO IsNot Nothing Then OuvreDonneesIA()
        If IsNouveauClasseur Then InitClasseExcel()
        ' With no converted file, DExcel stays closed and empty.
        If File.Exists(mFicSELRAZO) Then DExcel.OuvreDonnees(mFicSELRAZO)
        IsLock = False
    End Sub

#Region "Jointure"
    ''' <summary>
    ''' Checks, in order: converted file exists, layer and its table exist, layer identifier
    ''' resolves to a variable, an import column is chosen, and that column exists in a table with
    ''' at least one row. Only the last two raise a warning; the other failures return False
    ''' silently. Example: mNomVar "CODE" in a table with zero rows warns Carte.123 with VAR = CODE.
    ''' </summary>
    Private Function IsValide() As Boolean
        If File.Exists(mFicSELRAZO) Then
            If Not mIA Is Nothing Then
                If Not mIA.TableSELRAZO Is Nothing Then
                    If mIA.IDIndex > -1 Then
                        Dim vc As MyVariable = CType(mIA.TableSELRAZO.VariablesAttributs.Item(mIA.IDIndex), MyVariable)
                        If Not vc Is Nothing Then
                            If Not mNomVar = "" Then
                                Dim t2 As New MyTable
                                t2.Fichier = mFicSELRAZO
                                If t2.VariablesAttributs.VariableExiste(mNomVar) And t2.N > 0 Then
                                    Dim ve As MyVariable = t2.VariablesAttributs.Variable(mNomVar)
                                    If Not ve Is Nothing Then Return True
                                Else
                                    Déclarations.LANGMESSAGES.GetAvertissement("Carte.123", "VAR", mNomVar)
                                End If
                            Else
                                Déclarations.LANGMESSAGES.GetAvertissement("Carte.124")
                            End If
                        End If
                    End If
                End If
            End If

        End If
        Return False
    End Function
    ''' <summary>
    ''' When the import column's type differs from the layer identifier's, fills the embedded
    ''' ChangeType template and compiles it through mCC. Source and output use the same name, so the
    ''' converted table is rewritten in place. Example: text identifier of length 5 and a numeric
    ''' import column gives "Longueur = 5" and an empty ##FORMAT##.
    ''' </summary>
    Private Function SetTypes() As Boolean
        Dim XX As MyVariable = CType(mIA.TableSELRAZO.VariablesAttributs.Item(mIA.IDIndex), MyVariable)
        If Not XX Is Nothing Then
            If Not mNomVar = "" Then
                Dim t2 As New MyTable
                t2.Fichier = mFicSELRAZO
                If t2.VariablesAttributs.VariableExiste(mNomVar) And t2.N > 0 Then
                    Dim ve As MyVariable = t2.VariablesAttributs.Variable(mNomVar)
                    ' Same type on both sides: no script is built or compiled.
                    If Not ve Is Nothing AndAlso (Not ve.mType = XX.mType) Then
                        Dim executingAssembly As Assembly = Assembly.GetExecutingAssembly()
                        Dim text As StreamReader
                        Dim str As Stream
                        str = executingAssembly.GetManifestResourceStream("Selrazo.Carte.PGM.ChangeType.mat")
                        text = New StreamReader(str)
                        Dim sMat As String = text.ReadToEnd
                        text.Close()
                        sMat = sMat.Replace("##SOURCE##", Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(mFicSELRAZO))
                        sMat = sMat.Replace("##SORTIE##", Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(mFicSELRAZO))
                        sMat = sMat.Replace("##VAR##", mNomVar)
                        sMat = sMat.Replace("##TYPE##", XX.mType.ToString)

                        ' Numeric types carry a Format and others a Longueur; the placeholder not
                        ' used is blanked so the template stays complete.
                        If MyVariable.IsTypeNumeric(XX.mType) Then
                            sMat = sMat.Replace("##FORMAT##", "Format = '" & MyCodeFonctions.SetEchappement(XX.mFormat) & "'")
                            sMat = sMat.Replace("##LONGUEUR##", "")
                        Else
                            sMat = sMat.Replace("##LONGUEUR##", "Longueur = " & XX.Longueur.ToString)
                            sMat = sMat.Replace("##FORMAT##", "")
                        End If

                        mCC.onCompile(sMat, True, True)

                    End If
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' After validation, converts the column type, then finds the column's index in the converted
    ''' table and opens it onto the layer. It then reopens DCarte so the new column shows, and
    ''' refreshes the map panel and its binding.
    ''' </summary>
    Private Sub DoJointure()

        If IsValide() Then
            Cursor = Cursors.WaitCursor
            SetTypes()
            Dim NewIndex As Integer
            ' Reopened after SetTypes so the index reflects the table as the compiled script left
            ' it.
            Dim t2 As New MyTable
            t2.Fichier = mFicSELRAZO
            NewIndex = t2.VariablesAttributs.IndiceVariable(mNomVar)
            t2.CloseTable()

            ' -1 means the column was not found; nothing is joined and only the cursor is
            ' restored.
            If Not NewIndex = -1 Then
                If IsAgrege Then
                    Me.mIA.OuvreValeurFonction(mFicSELRAZO, NewIndex, False)
                Else
                    Me.mIA.OuvreValeur(mFicSELRAZO, NewIndex, -1, False)
                End If

                OuvreDonneesIA()
                mCC.mPanelDC_GroupeChanged(mIA.TypeParent.ToString, False)
                mCC.DCBind()
                mCC.mPanelDC.IsLoadPoints = False
            End If
            Cursor = Cursors.Default
        End If
    End Sub
#End Region

#Region "Evènements de liste"
    Private Sub Jointure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Jointure.Click
        DoJointure()
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        OuvreFichier()
    End Sub
    ''' <summary>
    ''' Clearing mFicSELRAZO before reloading keeps the previous sheet's table from being shown if
    ''' the new workbook fails to import. Returns True on any file pick, whether or not the import
    ''' succeeds.
    ''' </summary>
    Private Function OuvreFichier() As Boolean
        Dim ofd As New Windows.Forms.Librairies.OpenFile
        ofd.Filter = Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.7")
        If ofd.ShowDialog = DialogResult.OK Then
            Me.mFicExcel = ofd.FileName
            Me.mFicSELRAZO = ""
            InitDonnees(True)
            Return True
        End If
        Return False
    End Function
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Adds a variable only while a converted table exists.
        If File.Exists(Me.mFicSELRAZO) Then DExcel.AjouteVar()
    End Sub
    ''' <summary>
    ''' Button text and image describe what the next click will do, the opposite of the state just
    ''' set.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If IsAutoIdent Then
            RemoveHandler DExcel.SelectedColonne, AddressOf Me.SelectColonneDonnees
            Button3.Text = "Activer la sélection automatique d'identifiant"
            IsAutoIdent = False
            Button3.ImageString = "Identifiants"
        Else
            AddHandler DExcel.SelectedColonne, AddressOf Me.SelectColonneDonnees
            Button3.Text = "Désactiver la sélection automatique d'identifiant"
            IsAutoIdent = True
            Button3.ImageString = "SupprimerIdentifiants"
        End If
    End Sub
#End Region

#Region "Evènement de controls"
    Private Sub DonneesImport_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Not Me.PanelCarte Is Nothing Then
            ' PanelCarte gets half the width left beside Panel4; e.g. width 1001 and Panel4 200
            ' give 400.5, which CInt rounds to even, 400.
            Me.PanelCarte.Width = CInt((Me.Width - Panel4.Width) / 2)
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Ignored during reloads (IsLock) or without an import. Reloads with False so the assistant is
    ''' not rerun and the sheet list is kept.
    ''' </summary>
    Private Sub LFeuilles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LFeuilles.SelectedIndexChanged
        If Not IsLock Then
            If Not Me.mBdd Is Nothing Then
                If File.Exists(mFicSELRAZO) Then
                    ' The grid is closed before the file it shows is deleted; a failed delete is
                    ' ignored and a new path is taken anyway.
                    Me.CloseDExcel()
                    Try
                        File.Delete(mFicSELRAZO)
                    Catch ex As Exception

                    End Try
                End If
                ' Each sheet change replaces mFicSELRAZO with a fresh cynoreln of the chosen
                ' sheet.
                Me.mFicSELRAZO = mBdd.GetTableCynorel(CStr(Me.LFeuilles.Items(Me.LFeuilles.SelectedIndex)))
                InitDonnees(False)
            End If
        End If
    End Sub
 
End Class
End Namespace
