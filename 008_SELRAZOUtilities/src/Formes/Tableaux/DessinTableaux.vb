' A dialog that edits the tables held in a MyTableaux collection. It picks a table by ID, adds or
' removes tables, sets row and column counts, margins and the title, header and label flags, and
' applies text, background and border styles to the table, its columns and its cells. It can also
' bind a data source file to the table. On Load, ReInitLID fills the ID list and chooses the
' current table, and InitProprietesTableau copies that table's values into the controls. Each edit
' handler writes into mTableau and then calls ReinitTableau to push the check box flags and
' redraw. The Lock flag stops programmatic control updates from running those handlers.
Imports Selrazo.Utilities.Tableaux

Namespace Formes.Tableaux
Public Class DessinTableaux
#Region "Déclaration des variables"
    ''' <summary>
    ''' Collection being edited; its oC member is the canvas that Redraw and Fermer_Click refresh.
    ''' </summary>
    Friend mTableaux As MyTableaux
    ''' <summary>
    ''' Table currently shown in the controls. It can be Nothing, so every handler tests it before
    ''' writing.
    ''' </summary>
    Friend mTableau As MyTableau
    ''' <summary>
    ''' ID to preselect, given by the second constructor. ReInitLID uses it once and then clears it.
    ''' </summary>
    Private Sel As String
    ''' <summary>
    ''' True while the form sets its own controls, so that ValueChanged and CheckedChanged handlers
    ''' exit without writing back into the table or resizing it.
    ''' </summary>
    Private Lock As Boolean = False
    ''' <summary>
    ''' Owner form, also passed on to the DessinColonnes dialog.
    ''' </summary>
    Private Appliform As Form
#End Region

    Private Declare Ansi Function SetParent Lib "user32" (ByVal hWndChild As IntPtr, ByVal hwndNewParent As IntPtr) As IntPtr

    ''' <summary>
    ''' The margin handlers have no Handles clause, so they are attached here; each X/Y pair of
    ''' spinners shares one handler.
    ''' </summary>
    Public Sub New(ByVal Appliform As Form, ByVal Tableaux As MyTableaux)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        Me.Owner = Appliform
        Me.Appliform = Appliform
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        mTableaux = Tableaux
        AddHandler MCCY.ValueChanged, AddressOf MCCX_ValueChanged
        AddHandler MCCX.ValueChanged, AddressOf MCCX_ValueChanged
        AddHandler MCY.ValueChanged, AddressOf MCX_ValueChanged
        AddHandler MCX.ValueChanged, AddressOf MCX_ValueChanged
        AddHandler MTY.ValueChanged, AddressOf MTX_ValueChanged
        AddHandler MTX.ValueChanged, AddressOf MTX_ValueChanged
    End Sub
    ''' <summary>
    ''' Same wiring as the first constructor, but it also resolves Sel at once so that mTableau is
    ''' set before Load and the list opens on that table.
    ''' </summary>
    Public Sub New(ByVal Appliform As Form, ByVal Tableaux As MyTableaux, ByVal Sel As String)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        Me.Owner = Appliform
        Me.Appliform = Appliform
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        mTableaux = Tableaux
        mTableau = Tableaux(Sel)
        Me.Sel = Sel
        AddHandler MCCY.ValueChanged, AddressOf MCCX_ValueChanged
        AddHandler MCCX.ValueChanged, AddressOf MCCX_ValueChanged
        AddHandler MCY.ValueChanged, AddressOf MCX_ValueChanged
        AddHandler MCX.ValueChanged, AddressOf MCX_ValueChanged
        AddHandler MTY.ValueChanged, AddressOf MTX_ValueChanged
        AddHandler MTX.ValueChanged, AddressOf MTX_ValueChanged
    End Sub

#Region "Gestion de l'exécution"
    Private Sub DessinTableaux_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ReInitLID()
        InitProprietesTableau()
    End Sub
    ''' <summary>
    ''' Rebuilds the ID list from the collection and picks the table to show. The pending Sel wins
    ''' first, then the current SelID if it still exists, then the first ID. It is called again
    ''' after an add or a removal.
    ''' </summary>
    Friend Sub ReInitLID()
        ListeID.Items.Clear()
        Dim i As Integer
        For i = 0 To mTableaux.Count - 1
            ListeID.Items.Add(mTableaux.Item(i).ID)
        Next
        If Sel <> "" And mTableaux.TableauExiste(Sel) Then
            ListeID.Text = Sel
            SelID.Text = Sel
            ' Clearing Sel means later calls, such as after adding or deleting a table, rely on
            ' SelID and not on the initial preselection.
            Sel = ""
        ElseIf mTableaux.TableauExiste(SelID.Text) Then
            ListeID.Text = SelID.Text
        ElseIf mTableaux.Count > 0 Then
            ListeID.Text = CStr(ListeID.Items(0))
        End If
        ' The table is looked up from SelID. In the last branch, SelID changes only through
        ' ListeID_SelectedIndexChanged, which reacts to the list selection.
        mTableau = mTableaux(SelID.Text)
        InitProprietesTableau()
    End Sub
    ''' <summary>
    ''' Copies the three check boxes into the table and redraws it. The Lock guard keeps it from
    ''' running while InitProprietesTableau loads values.
    ''' </summary>
    Private Sub ReinitTableau()
        If Not mTableau Is Nothing And Not Lock Then
            mTableau.IsEntete = IsEntete.Checked
            mTableau.IsTitre = IsTitre.Checked
            mTableau.IsLabel = IsLabel.Checked
            mTableau.ReDraw()
        End If
    End Sub

    ''' <summary>
    ''' Loads the spinners and check boxes from mTableau under Lock.
    ''' </summary>
    ''' <summary>
    ''' Header margin of the table (MCX, MCY), then the table is restyled and redrawn.
    ''' </summary>
    Private Sub MCX_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' One handler serves both MCX and MCY, and it rebuilds the size from both spinners. For
        ' example, MCX=4 and MCY=2 give Size(4,2). CInt rounds a fractional value to the nearest
        ' integer, with ties going to even.
        If mTableau Is Nothing Or Lock Then Exit Sub
        mTableau.mMargeColonne = New Size(CInt(MCX.Value), CInt(MCY.Value))
        ' The column margin changes item layout, so items are restyled before the redraw.
        mTableau.ChangeProprietesItems()
        ReinitTableau()
    End Sub

    ''' <summary>
    ''' Cell margin of the table (MCCX, MCCY), then the table is restyled and redrawn.
    ''' </summary>
    Private Sub MCCX_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If mTableau Is Nothing Or Lock Then Exit Sub
        mTableau.mMargeCellule = New Size(CInt(MCCX.Value), CInt(MCCY.Value))
        mTableau.ChangeProprietesItems()
        ReinitTableau()
    End Sub

    ''' <summary>
    ''' Title margin of the table (MTX, MTY), then the table is redrawn.
    ''' </summary>
    Private Sub MTX_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Unlike the column and cell margins, the title margin does not call
        ' ChangeProprietesItems, and goes straight to the redraw.
        If mTableau Is Nothing Or Lock Then Exit Sub
        mTableau.mMargeTitre = New Size(CInt(MTX.Value), CInt(MTY.Value))
        ReinitTableau()
    End Sub

    ''' <summary>
    ''' Lock is held for the whole load, so these assignments do not fire the handlers that would
    ''' resize or restyle the table. If mTableau is Nothing, the controls keep their previous
    ''' values.
    ''' </summary>
    Private Sub InitProprietesTableau()
        Lock = True
        If Not mTableau Is Nothing Then
            ' The table is a list of columns, so the row count comes from the first column. For
            ' example, 2 columns of 3 cells give Lignes=3 and Colonnes=2, and a table with no
            ' columns gives 0 rows.
            If mTableau.Count > 0 Then Lignes.Value = mTableau(0).Count Else Lignes.Value = 0
            Colonnes.Value = mTableau.Count
            IsTitre.Checked = mTableau.IsTitre
            IsEntete.Checked = mTableau.IsEntete
            IsLabel.Checked = mTableau.IsLabel
            MTX.Value = mTableau.mMargeTitre.Width
            MTY.Value = mTableau.mMargeTitre.Height
            MCX.Value = mTableau.mMargeColonne.Width
            MCY.Value = mTableau.mMargeColonne.Height
            MCCX.Value = mTableau.mMargeCellule.Width
            MCCY.Value = mTableau.mMargeCellule.Height
        End If
        Lock = False
    End Sub

    ''' <summary>
    ''' An ID that is not in the collection clears SelID but leaves mTableau on the previously shown
    ''' table.
    ''' </summary>
    Private Sub ListeID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListeID.SelectedIndexChanged
        If mTableaux.TableauExiste(ListeID.Text) Then
            SelID.Text = ListeID.Text
            mTableau = mTableaux(SelID.Text)
            InitProprietesTableau()
        Else
            SelID.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Adds a new table only when the ID is non-empty and not already used. The empty ElseIf branch
    ''' does nothing.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Not mTableaux.TableauExiste(AddID.Text) And AddID.Text <> "" Then
            Dim zTableau As New MyTableau
            zTableau.ID = AddID.Text
            ' SelID is set before ReInitLID, so its second branch selects the new table.
            SelID.Text = AddID.Text
            mTableaux.Add(zTableau)
            ' New tables start with 3 rows and 2 columns, and the spinners are set to match under
            ' Lock so they do not try to resize it.
            zTableau.InitTableau(3, 2)
            Lock = True
            Lignes.Value = 3
            Colonnes.Value = 2
            Lock = False
            ' At this point mTableau is still the previous table; ReInitLID then switches to the
            ' new one and reloads the controls.
            InitProprietesTableau()
            ReInitLID()
        ElseIf AddID.Text = "" Then
        End If
    End Sub

    ''' <summary>
    ''' After removal, SelID no longer names an existing table, so ReInitLID falls back to the first
    ''' remaining ID. Redraw then refreshes the whole canvas.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If mTableaux.TableauExiste(SelID.Text) Then
            mTableaux.Remove(SelID.Text)
            ReInitLID()
            Redraw()
        End If
    End Sub

    ''' <summary>
    ''' Shared by the three flag check boxes, since ReinitTableau reads all three at once.
    ''' </summary>
    Private Sub IsEntete_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsEntete.CheckedChanged, IsLabel.CheckedChanged, IsTitre.CheckedChanged
        If Not mTableau Is Nothing And Not Lock Then ReinitTableau()
    End Sub

    ''' <summary>
    ''' Opens the text style editor for cells, labelled by MacroTexte. If it returns True, the style
    ''' is copied to every column's cell style and to each cell.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If Not mTableau Is Nothing And Not Lock Then
            mTableau.mTexteCellule.MacroTexte = "Cellules"
            If mTableau.mTexteCellule.SetProprietes() Then
                Dim i As Integer, j As Integer
                Dim zCol As MyColonne
                Dim zCel As MyCellule
                For i = 0 To mTableau.Count - 1
                    zCol = mTableau.Item(i)
                    zCol.mTexteCellule.GetProprietesFromOpen(mTableau.mTexteCellule)
                    ' Cells are read with indexes 1 to Count, while columns use 0 to Count-1. This
                    ' loop and the ones below keep that split.
                    For j = 1 To zCol.Count
                        zCel = zCol.Item(j)
                        zCel.mTexteCellule.GetProprietesFromOpen(mTableau.mTexteCellule)
                    Next
                Next
                Me.ReinitTableau()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applies the cell background fill. Columns receive the whole background, while each cell
    ''' receives only its Interieur part.
    ''' </summary>
    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
        If Not mTableau Is Nothing And Not Lock Then
            If mTableau.mBackCellule.SetInterieurSimple() Then
                Dim i As Integer, j As Integer
                Dim zCol As MyColonne
                Dim zCel As MyCellule
                For i = 0 To mTableau.Count - 1
                    zCol = mTableau.Item(i)
                    zCol.mBackCellule.GetProprietesFromBackground(mTableau.mBackCellule)
                    For j = 1 To zCol.Count
                        zCel = zCol.Item(j)
                        zCel.mBackCellule.Interieur.GetProprietesFromBackground(mTableau.mBackCellule.Interieur)
                    Next
                Next
                Me.ReinitTableau()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Applies cell borders. Columns receive the whole background, while each cell receives only
    ''' its Bord part.
    ''' </summary>
    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
        If Not mTableau Is Nothing And Not Lock Then
            If mTableau.mBackCellule.SetBorduresSimple() Then
                Dim i As Integer, j As Integer
                Dim zCol As MyColonne
                Dim zCel As MyCellule
                For i = 0 To mTableau.Count - 1
                    zCol = mTableau.Item(i)
                    zCol.mBackCellule.GetProprietesFromBackground(mTableau.mBackCellule)
                    For j = 1 To zCol.Count
                        zCel = zCol.Item(j)
                        zCel.mBackCellule.Bord.GetProprietesFromBord(mTableau.mBackCellule.Bord)
                    Next
                Next
                Me.ReinitTableau()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the header text style. It is copied to the columns only when IsLabel is set; otherwise
    ''' only the table-level style changes.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Not mTableau Is Nothing And Not Lock Then
            mTableau.mTexteColonne.MacroTexte = "Entêtes"
            If mTableau.mTexteColonne.SetProprietes() Then
                Dim i As Integer
                If mTableau.IsLabel Then
                    Dim zCol As MyColonne
                    For i = 0 To mTableau.Count - 1
                        zCol = mTableau.Item(i)
                        zCol.mTexteColonne.GetProprietesFromOpen(mTableau.mTexteColonne)
                    Next
                End If
                Me.ReinitTableau()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the header background fill to each column; cells are not touched.
    ''' </summary>
    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        If Not mTableau Is Nothing And Not Lock Then
            If mTableau.mBackColonne.SetInterieurSimple() Then
                Dim i As Integer
                Dim zCol As MyColonne
                For i = 0 To mTableau.Count - 1
                    zCol = mTableau.Item(i)
                    zCol.mBackColonne.Interieur.GetProprietesFromBackground(mTableau.mBackColonne.Interieur)
                Next
                Me.ReinitTableau()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the header borders to each column; cells are not touched.
    ''' </summary>
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        If Not mTableau Is Nothing And Not Lock Then
            If mTableau.mBackColonne.SetBorduresSimple() Then
                Dim i As Integer
                Dim zCol As MyColonne
                For i = 0 To mTableau.Count - 1
                    zCol = mTableau.Item(i)
                    zCol.mBackColonne.Bord.GetProprietesFromBord(mTableau.mBackColonne.Bord)
                Next
                Me.ReinitTableau()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Title text, fill and border exist only at table level, so these three handlers just redraw
    ''' after a confirmed edit.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If Not mTableau Is Nothing And Not Lock Then
            If mTableau.mTexteTitre.SetProprietes() Then
                ReinitTableau()
            End If
        End If
    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        If Not mTableau Is Nothing And Not Lock Then
            If mTableau.mBackTitre.SetInterieurSimple() Then
                Me.ReinitTableau()
            End If
        End If
    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        If Not mTableau Is Nothing And Not Lock Then
            If mTableau.mBackTitre.SetBorduresSimple() Then
                Me.ReinitTableau()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resizes rows only when no data source is bound. Growing applies at once, and shrinking asks
    ''' first. For example, with 5 rows and a spinner at 3, it asks to delete 2 rows. A value of 0
    ''' changes nothing, and with a data source the spinner is not reset.
    ''' </summary>
    Private Sub Lignes_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lignes.ValueChanged
        If Not mTableau Is Nothing And Not Lock Then
            If mTableau.DataSource Is Nothing Then
                Dim num As Integer
                If mTableau.Count > 0 Then num = mTableau(0).Count Else num = 0
                If Lignes.Value > num Then
                    mTableau.SetLignes(Lignes.Value)
                    ReinitTableau()
                ElseIf Lignes.Value < num And Lignes.Value > 0 Then
                    If MsgBox("Voulez-vous supprimer " & (num - Lignes.Value).ToString & " lignes du tableau ?", MsgBoxStyle.OkCancel, "Tableau") = MsgBoxResult.Ok Then
                        mTableau.SetLignes(Lignes.Value)
                        ReinitTableau()
                    Else
                        ' Cancel puts the spinner back under Lock, so this handler does not run
                        ' again.
                        Lock = True
                        Lignes.Value = num
                        Lock = False
                    End If
                End If
            Else
                MsgBox("Vous devez déconnecter la source de données avant de modifier les lignes du tableau", MsgBoxStyle.Information, "Tableau")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rules as Lignes_ValueChanged, with mTableau.Count as the current column count.
    ''' </summary>
    Private Sub Colonnes_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Colonnes.ValueChanged
        If Not mTableau Is Nothing And Not Lock Then
            If mTableau.DataSource Is Nothing Then
                Dim num As Integer
                num = mTableau.Count
                If Colonnes.Value > num Then
                    mTableau.SetColonnes(Colonnes.Value)
                    ReinitTableau()
                ElseIf Colonnes.Value < num And Colonnes.Value > 0 Then
                    If MsgBox("Voulez-vous supprimer " & (num - Colonnes.Value).ToString & " colonnes du tableau ?", MsgBoxStyle.OkCancel, "Tableau") = MsgBoxResult.Ok Then
                        mTableau.SetColonnes(Colonnes.Value)
                        ReinitTableau()
                    Else
                        Lock = True
                        Colonnes.Value = num
                        Lock = False
                    End If
                End If
            Else
                MsgBox("Vous devez déconnecter la source de données avant de modifier les colonnes du tableau", MsgBoxStyle.Information, "Tableau")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Redraws using the current check box values without any other change.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Not mTableau Is Nothing And Not Lock Then
            ReinitTableau()
        End If
    End Sub

    ''' <summary>
    ''' Opens the column editor as a modal dialog, and only when no data source is bound.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If Not mTableau Is Nothing And Not Lock Then
            If mTableau.DataSource Is Nothing Then
                Dim d As New DessinColonnes(Me.Appliform, mTableaux, mTableau)
                d.ShowDialog()
            Else
                MsgBox("Vous devez déconnecter la source de données avant de modifier les colonnes du tableau", MsgBoxStyle.Information, "Tableau")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Binds a data file. DataSource is read right after mDataSourceFile is set, and the spinners
    ''' take its P (columns) and N (rows) under Lock so that the resize handlers do not refuse the
    ''' change or prompt.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Not mTableau Is Nothing And Not Lock Then
            Dim f As New Selrazo.Windows.Forms.Librairies.OpenFile
            f.Filter = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.8")
            If f.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                mTableau.mDataSourceFile = f.FileName
                Table.Text = Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(f.FileName)
                ' The variable list is cleared because the previous selection refers to the old
                ' source.
                mTableau.mVars.Clear()
                Lock = True
                Colonnes.Value = mTableau.DataSource.P
                Lignes.Value = mTableau.DataSource.N
                Lock = False
                ReinitTableau()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick variables from the bound source. The column count becomes the number of
    ''' chosen variables, and the row count becomes N.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        If Not mTableau Is Nothing And Not Lock Then
            If Not mTableau.DataSource Is Nothing And Not Lock Then
                Dim d As New Selrazo.Data.ChoixVariables(mTableau.DataSource, mTableau.mVars)
                If d.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    mTableau.mVars = d.SelectedVariables
                    Lock = True
                    Colonnes.Value = mTableau.mVars.Count
                    Lignes.Value = mTableau.DataSource.N
                    Lock = False
                    ReinitTableau()
                End If

            Else
                MsgBox("Vous devez d'abord définir une source de données.", MsgBoxStyle.Information, "Source de données")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Unbinds the source by clearing the file name. It does not redraw or reset the spinners.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If Not mTableau Is Nothing And Not Lock Then
            mTableau.mDataSourceFile = ""
            Table.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Shows the bound data in a 600×600 viewer.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If Not mTableau Is Nothing And Not Lock Then
            If Not mTableau.DataSource Is Nothing Then
                Dim f As New Selrazo.Data.Formes.Donnees(mTableau.DataSource, "Source de données")
                f.Size = New Size(600, 600)
                f.ImageString = "TableAttributs"
                f.ShowDialog()

            Else
                MsgBox("Vous devez d'abord définir une source de données.", MsgBoxStyle.Information, "Source de données")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a table from a computed function. If no source is bound, the user is first asked for
    ''' one. The ValeursFonction result is compiled into an output file, which becomes the temporary
    ''' source.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        If Not mTableau Is Nothing And Not Lock Then
            If mTableau.DataSource Is Nothing Then
                Dim f As New Selrazo.Windows.Forms.Librairies.OpenFile
                f.Filter = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.8")
                If f.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    mTableau.mDataSourceFile = f.FileName
                    Table.Text = Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(f.FileName)
                End If
            End If

            If Not mTableau.DataSource Is Nothing Then
                Dim f As New ValeursFonction(mTableau.DataSource.Fichier, -1)
                If f.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    Fonctions.EventRaiser.onCompile(f.Syntaxe, True, False)
                    mTableau.mDataSourceFile = ""
                    Table.Text = ""
                    mTableau.mDataSourceFile = f.FichierSortie
                    mTableau.mVars.Clear()
                    ' The columns are the ID variable followed by each value variable, in that
                    ' order.
                    mTableau.mVars.Add(f.VarID.Nom)
                    Dim i As Integer
                    For i = 0 To f.VarValeur.Count - 1
                        mTableau.mVars.Add(f.VarValeur(i).Nom)
                    Next
                    Lock = True
                    Colonnes.Value = mTableau.DataSource.P
                    Lignes.Value = mTableau.DataSource.N
                    Lock = False
                    ReinitTableau()
                    ' The temporary source must stay bound until ReinitTableau has drawn from it.
                    ' Only then is it unbound and its output file deleted.
                    mTableau.mDataSourceFile = ""
                    System.IO.File.Delete(f.FichierSortie)

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Redraws every table on the canvas, rebuilds the final bitmap, and then invalidates the
    ''' canvas so it repaints.
    ''' </summary>
    Private Sub Redraw()
        mTableaux.oC.RedrawTableaux()
        mTableaux.oC.RedrawBMPFinal()
        mTableaux.oC.Invalidate()
    End Sub

    ''' <summary>
    ''' Invalidates the canvas before closing so it repaints with the edits.
    ''' </summary>
    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        mTableaux.oC.Invalidate()
        Me.Close()
    End Sub

#End Region

End Class
End Namespace
