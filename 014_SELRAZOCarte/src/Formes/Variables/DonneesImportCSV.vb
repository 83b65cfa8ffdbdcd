' Lets the user join columns from a CSV file onto the attribute table of the layer selected in the
' map control. The constructor keeps the map control, that layer and the CSV path, and Load builds
' two grids, converts the CSV into a temporary table with CreationTable and opens the layer on the
' left and the CSV on the right. Column picks choose the identifiers: a pick on the layer side
' goes to the map control's SetIDVar, and a pick on the CSV side records mNomVar and IsAgrege. The
' join button checks both identifiers, aligns the CSV identifier's type with the layer's through a
' compiled script, loads the values into the layer and refreshes the map control. Choosing another
' CSV deletes the previous temporary table and converts the new file for the CSV side only.
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Data
Imports Selrazo.Windows.Forms
Imports Selrazo.Data.Access
Imports Selrazo.Config.Déclarations

Namespace Formes.Variables
    Partial Public Class DonneesImportCSV
        Inherits MyToolBoxStyle

        ''' <summary>
        ''' Map control owning the layer; it also compiles the type-change script and is refreshed
        ''' after a join.
        ''' </summary>
        Dim mCC As CartesControl
        ''' <summary>
        ''' Layer selected in the map control at construction; stays Nothing when no map control was
        ''' given.
        ''' </summary>
        Dim mIA As Base.Divers.IAttributable
        Dim mFicCSV As String
        ''' <summary>
        ''' Temporary table converted from the CSV; it stays unset until InitClasseCSV produces a
        ''' table with rows, and OuvreFichier resets it to "" before converting a new file.
        ''' </summary>
        Dim mFicSELRAZO As String
        Dim mBdd As MyDataAccessDBase
        ''' <summary>
        ''' CSV column chosen as identifier; "" means none, which IsValide reports with the
        ''' Carte.124 warning.
        ''' </summary>
        Private mNomVar As String = ""
        Private IsLock As Boolean = True
        ''' <summary>
        ''' When True, a column pick in the CSV grid runs SelectColonneDonnees; starts True and is
        ''' toggled by Button3.
        ''' </summary>
        Private IsAutoIdent As Boolean = True
        ''' <summary>
        ''' Chooses OuvreValeurFonction over OuvreValeur in DoJointure; set only when the user
        ''' accepts the Carte.126 prompt.
        ''' </summary>
        Dim IsAgrege As Boolean = False

        Sub New(ByVal CC As CartesControl, ByVal Fic As String)

            ' This call is required by the Windows Form Designer.
            InitializeComponent()
            ' Without a map control, the layer and the CSV path are not stored, so Fic is ignored
            ' and nothing is loaded.
            If CC IsNot Nothing Then
                mCC = CC
                mIA = CC.GetCoucheFactorySelected
                mFicCSV = Fic
            End If
            ' Add any initialization after the InitializeComponent() call.
            AddHandler Me.Closing, AddressOf DonneesPanel_Closing
            AddHandler Me.Load, AddressOf DonneesPanel_Load

        End Sub
        ''' <summary>
        ''' Grids and header panels are created here at Load time, not in the constructor, and are
        ''' placed into the designer's PanelCarte and PanelCSV.
        ''' </summary>
        Private Sub InitialiseDC()
            DCarte = New Selrazo.Data.DonneeControl
            DCSV = New Selrazo.Data.DonneeControl
            Label1 = New System.Windows.Forms.Label
            Label2 = New System.Windows.Forms.Label
            Panel2 = New System.Windows.Forms.Panel
            Panel3 = New System.Windows.Forms.Panel
            ' Layout is suspended on the four containers while children are added and resumed with
            ' False at the end, so no intermediate layout pass runs.
            PanelCarte.SuspendLayout()
            PanelCSV.SuspendLayout()
            Panel2.SuspendLayout()
            Panel3.SuspendLayout()
            '
            'PanelCarte
            '
            PanelCarte.Controls.Add(DCarte)
            PanelCarte.Controls.Add(Panel2)

            '
            'PanelDBF
            '
            PanelCSV.Controls.Add(DCSV)
            PanelCSV.Controls.Add(Panel3)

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
            DCarte.AllowDrop = True
            DCarte.Dock = System.Windows.Forms.DockStyle.Fill
            DCarte.Location = New System.Drawing.Point(0, 0)
            DCarte.Name = "DCarte"
            DCarte.Size = New System.Drawing.Size(664, 461)
            DCarte.TabIndex = 0

            '
            'DDBF
            '
            DCSV.AllowDrop = True
            DCSV.Dock = System.Windows.Forms.DockStyle.Fill
            DCSV.Location = New System.Drawing.Point(0, 0)
            DCSV.Name = "DDBF"
            DCSV.Size = New System.Drawing.Size(664, 461)
            DCSV.TabIndex = 0

            PanelCarte.ResumeLayout(False)
            PanelCSV.ResumeLayout(False)
            Panel2.ResumeLayout(False)
            Panel3.ResumeLayout(False)

        End Sub
        ''' <summary>
        ''' Needs mIA and its table to be set; InitDonnees checks this, and DoJointure reaches it
        ''' only after IsValide has.
        ''' </summary>
        Private Sub OuvreDonneesIA()
            Me.DCarte.OuvreDonnees(mIA.TableSELRAZO.Fichier)
            Me.DCarte.IsFond = True
            ' An IDIndex of -1 means the layer has no identifier, so no column is marked in the
            ' grid.
            If mIA.IDIndex <> -1 Then
                Dim VA As MyVariable = mIA.TableSELRAZO.VariablesAttributs()(mIA.IDIndex)
                If VA IsNot Nothing Then
                    Me.DCarte.SetID(VA.Nom)
                End If

            End If

        End Sub
        ''' <summary>
        ''' Does nothing when the CSV path does not exist, leaving mFicSELRAZO as it was.
        ''' </summary>
        Private Sub InitClasseCSV()
            If IO.File.Exists(mFicCSV) Then
                Dim CT As New CreationTable
                CT.FichierSource = mFicCSV
                CT.LongueurScan = 1000
                CT.SepVar = ";"
                CT.IsNameInFic = True
                ' The output goes to a fresh temporary name from GetFreeFile, so each conversion
                ' writes a new file.
                CT.FichierSortie = Config.Fonctions.GetFreeFile("TEMP", "_ImportCSV", "selrazo")
                ' Errors from Execute are swallowed; success is judged only by whether the output
                ' file exists.
                Try
                    CT.Execute()
                Catch ex As Exception

                End Try


                If IO.File.Exists(CT.FichierSortie) Then
                    Dim T As New MyTable
                    T.Fichier = CT.FichierSortie
                    ' A table with no rows leaves mFicSELRAZO unchanged, and no warning is shown.
                    If T.N > 0 Then
                        mFicSELRAZO = CT.FichierSortie
                    End If

                Else
                    ' On failure the CSV path is shown in warning Data.31 and DialogResult becomes
                    ' Cancel, which closes the form when it is shown modally.
                    LANGMESSAGES.GetAvertissement("Data.31", "FICHIER", mFicCSV)
                    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                End If

            End If

        End Sub
        ''' <summary>
        ''' Only closes with OK; the join is done by the Jointure button, not here.
        ''' </summary>
        Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub
        Private Sub SelectColonneDonnees(ByVal NomVar As String)
            ' When DefinirIdentifiant succeeds only IsAgrege is cleared; mNomVar then comes
            ' through the ChangeID event wired in Load.
            If Me.DCSV.DefinirIdentifiant(False) Then
                IsAgrege = False
            Else
                ' On Cancel nothing changes, so the earlier identifier and IsAgrege stay in force.
                If LANGMESSAGES.GetOkCancel("Carte.126") = System.Windows.Forms.DialogResult.OK Then
                    Me.SetIdExcel(NomVar)
                    IsAgrege = True
                End If
            End If

        End Sub
        ''' <summary>
        ''' Also the handler of the CSV grid's ChangeID event.
        ''' </summary>
        Private Sub SetIdExcel(ByVal NomVar As String)
            mNomVar = NomVar

        End Sub
        ''' <summary>
        ''' The layer's identifier is changed in the map control directly, with no check on the
        ''' column.
        ''' </summary>
        Private Sub SelectColonneCarte(ByVal NomVar As String)
            mCC.SetIDVar(NomVar)

        End Sub

        ''' <summary>
        ''' Builds the two grids, converts the CSV and fills them, then lets column picks choose the
        ''' identifiers: the layer's on the left, the CSV's on the right.
        ''' </summary>
        Private Sub DonneesPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs)
            Me.InitialiseDC()
            Me.InitDonnees(False)
            AddHandler Me.DCarte.SelectedColonne, AddressOf Me.SelectColonneCarte
            AddHandler Me.DCSV.ChangeID, AddressOf Me.SetIdExcel
            ' This handler depends on IsAutoIdent here and in Button3_Click, so it is attached at
            ' most once.
            If IsAutoIdent Then AddHandler Me.DCSV.SelectedColonne, AddressOf Me.SelectColonneDonnees
        End Sub

        Private Sub DonneesPanel_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
            Me.CloseDCSV()
            Me.DCarte.Close()
        End Sub

        ''' <summary>
        ''' Kept apart from the Closing handler because OuvreFichier must release the CSV grid
        ''' before deleting its file.
        ''' </summary>
        Private Sub CloseDCSV()
            Me.DCSV.Close()
        End Sub

        ''' <summary>
        ''' Converts the CSV into a table and shows it beside the layer's data. With
        ''' IsNouveauFichier only the CSV side changes: its identifier is chosen again.
        ''' </summary>
        Private Sub InitDonnees(ByVal IsNouveauFichier As Boolean)
            If IsNouveauFichier Then
                mNomVar = ""
                IsAgrege = False
            ElseIf mIA IsNot Nothing AndAlso mIA.TableSELRAZO IsNot Nothing Then
                Me.OuvreDonneesIA()
            End If
            Me.InitClasseCSV()
            ' After a failed conversion of a new file mFicSELRAZO is empty, so the CSV grid is not
            ' reopened.
            If IO.File.Exists(mFicSELRAZO) Then Me.DCSV.OuvreDonnees(mFicSELRAZO)
        End Sub
        Private Function IsValide() As Boolean
            ' Missing temporary table, missing layer table or a layer without identifier return
            ' False without any message.
            If IO.File.Exists(mFicSELRAZO) AndAlso mIA IsNot Nothing AndAlso mIA.TableSELRAZO IsNot Nothing AndAlso mIA.IDIndex > -1 Then
                Dim VAMIG As MyVariable = mIA.TableSELRAZO.VariablesAttributs()(mIA.IDIndex)
                If VAMIG IsNot Nothing Then
                    If mNomVar <> "" Then
                        Dim T As New MyTable
                        T.Fichier = mFicSELRAZO
                        ' Carte.123 names the chosen column when it is missing from the table or
                        ' the table has no rows.
                        If T.VariablesAttributs.VariableExiste(mNomVar) And T.N > 0 Then
                            Dim VA As MyVariable = T.VariablesAttributs.Variable(mNomVar)
                            If VA IsNot Nothing Then
                                Return True
                            End If
                        Else
                            LANGMESSAGES.GetAvertissement("Carte.123", "VAR", mNomVar)
                        End If
                    Else
                        LANGMESSAGES.GetAvertissement("Carte.124")
                    End If

                End If
            End If
            Return False
        End Function
        ''' <summary>
        ''' Vérifie que le champ identifiant de la table de la couche correspond au champ identifiant dans le fichier CSV
        ''' </summary>
        ''' <remarks></remarks>
        Private Function SetTypes() As Boolean
            ' Called only after IsValide succeeded, which ensures mIA, its table and IDIndex > -1.
            Dim VSelrazo As MyVariable = mIA.TableSELRAZO.VariablesAttributs()(mIA.IDIndex)
            If VSelrazo IsNot Nothing Then
                If mNomVar <> "" Then
                    Dim T As New MyTable
                    T.Fichier = mFicSELRAZO
                    If T.VariablesAttributs.VariableExiste(mNomVar) And T.N > 0 Then
                        Dim VA As MyVariable = T.VariablesAttributs.Variable(mNomVar)
                        If VA IsNot Nothing Then
                            ' Only a type mismatch triggers the rewrite; the embedded
                            ' ChangeType.mat script gets its placeholders filled and is compiled
                            ' by the map control.
                            If VA.mType <> VSelrazo.mType Then
                                'Application du changement de type
                                Dim Assembleur As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
                                Dim LectureRessource As IO.StreamReader
                                Dim Reader As String
                                Dim RessourceString As IO.Stream = Assembleur.GetManifestResourceStream("Selrazo.Carte.PGM.ChangeType.mat")
                                LectureRessource = New IO.StreamReader(RessourceString)
                                Reader = LectureRessource.ReadToEnd
                                LectureRessource.Close()
                                ' The same library name is given for ##SOURCE## and ##SORTIE##, so
                                ' the temporary table is the one being converted.
                                Reader = Reader.Replace("##SOURCE##", Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(mFicSELRAZO))
                                Reader = Reader.Replace("##SORTIE##", Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(mFicSELRAZO))
                                Reader = Reader.Replace("##VAR##", mNomVar)
                                Reader = Reader.Replace("##TYPE##", VSelrazo.mType.ToString)
                                ' Numeric types receive a Format clause and other types a Longueur
                                ' clause, the other placeholder being blanked; a text identifier
                                ' of length 10 gives "Longueur = 10".
                                If MyVariable.IsTypeNumeric(VSelrazo.mType) Then
                                    Reader = Reader.Replace("##FORMAT##", "Format = '" & MyCodeFonctions.SetEchappement(VSelrazo.mFormat) & "'")
                                    Reader = Reader.Replace("##LONGUEUR##", "")
                                Else
                                    Reader = Reader.Replace("##LONGUEUR##", "Longueur = " & VSelrazo.Longueur.ToString)
                                    Reader = Reader.Replace("##FORMAT##", "")
                                End If

                                mCC.onCompile(Reader, True, True)
                            End If

                        End If

                    End If
                End If
            End If

        End Function
        Private Sub DoJointure()
            If IsValide() Then
                Me.Cursor = Cursors.WaitCursor
                ' Types are aligned before the CSV table is reopened, so the index is read from
                ' the converted table.
                SetTypes()
                'Récupération de l'indice de la variable du fichier csv
                Dim TB As New MyTable
                Dim IndCSV As Integer
                TB.Fichier = mFicSELRAZO
                IndCSV = TB.VariablesAttributs.IndiceVariable(mNomVar)
                ' The table is closed before the layer reads the same file.
                TB.CloseTable()

                ' A column not found gives a negative index, and the join is skipped without a
                ' message.
                If IndCSV > -1 Then
                    If IsAgrege Then
                        ' The aggregated path is chosen when the user accepted Carte.126; the
                        ' direct path passes -1 as its third argument.
                        mIA.OuvreValeurFonction(mFicSELRAZO, IndCSV, False)
                    Else
                        mIA.OuvreValeur(mFicSELRAZO, IndCSV, -1, False)
                    End If
                    ' The layer grid is reopened so the joined columns appear, then the map
                    ' control's data panel is regrouped and rebound.
                    Me.OuvreDonneesIA()
                    Me.mCC.mPanelDC_GroupeChanged(mIA.TypeParent.ToString, False)
                    Me.mCC.DCBind()
                    Me.mCC.mPanelDC.IsLoadPoints = False
                End If
                ' The cursor changes only inside this branch, so a failed IsValide leaves it
                ' untouched.
                Me.Cursor = Cursors.Default
            End If
        End Sub

        Private Sub Jointure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Jointure.Click
            DoJointure()
        End Sub

        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

            OuvreFichier()
        End Sub

        ''' <summary>
        ''' Returns whether a file was chosen; Button1_Click ignores the result.
        ''' </summary>
        Private Function OuvreFichier() As Boolean
            Dim FIC As New Selrazo.Windows.Forms.Librairies.OpenFile
            FIC.Filter = "Fichier CSV (*.csv)|*.csv"
            Dim Res As DialogResult = FIC.ShowDialog
            If Res = System.Windows.Forms.DialogResult.OK Then
                ' The CSV grid is closed before the delete; a failed delete is ignored and leaves
                ' the old temporary file on disk.
                If IO.File.Exists(mFicSELRAZO) Then
                    Me.CloseDCSV()
                    Try
                        IO.File.Delete(mFicSELRAZO)
                    Catch ex As Exception

                    End Try
                End If
                mFicCSV = FIC.FileName
                mFicSELRAZO = ""
                ' True keeps the layer side and clears the previous CSV identifier and IsAgrege.
                Me.InitDonnees(True)
                Return True
            Else
                Return False

            End If

        End Function

        Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
            ' Adding a variable needs the converted table, so the button does nothing before a
            ' successful conversion.
            If IO.File.Exists(mFicSELRAZO) Then
                Me.DCSV.AjouteVar()
            End If

        End Sub

        Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
            ' The button text and image then offer the opposite action to the new state.
            If IsAutoIdent Then
                RemoveHandler DCSV.SelectedColonne, AddressOf Me.SelectColonneDonnees
                Button3.Text = "Activer la sélection automatique d'identifiant"
                IsAutoIdent = False
                Button3.ImageString = "Identifiants"
            Else
                AddHandler DCSV.SelectedColonne, AddressOf Me.SelectColonneDonnees
                Button3.Text = "Désactiver la sélection automatique d'identifiant"
                IsAutoIdent = True
                Button3.ImageString = "SupprimerIdentifiants"
            End If
        End Sub

        Private Sub DonneesImport_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
            ' Guards against Resize arriving before PanelCarte exists.
            If Me.PanelCarte IsNot Nothing Then
                ' PanelCarte takes half the width beside Panel4; width 1001 with Panel4 at 200
                ' gives 400.5, which CInt rounds to 400 (to even).
                Me.PanelCarte.Width = CInt((Me.Width - Me.Panel4.Width) / 2)
            End If

        End Sub
    End Class
End Namespace
