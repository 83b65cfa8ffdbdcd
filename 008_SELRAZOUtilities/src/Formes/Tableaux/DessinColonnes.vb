' Provides a dialog for editing the columns of one table. It lists the columns, shows the selected
' column's name, label, format, type and margins, and lets the user add, delete, reorder and
' restyle columns. The selected column is kept in mCol. Clicking a row loads that column into the
' editors through InitProprietesColonne, and edits go back through ReinitColonne, which writes the
' fields and asks the table to redraw. Cell styles chosen for a column are copied to each of its
' cells, while header styles stay on the column, and the Lock flag stops control events from
' writing back while the editors are filled by code.
Namespace Formes.Tableaux
Public Class DessinColonnes
    Private mTableaux As Selrazo.Utilities.Tableaux.MyTableaux
    Friend mTableau As Selrazo.Utilities.Tableaux.MyTableau
    ''' <summary>
    ''' The column being edited. It is Nothing until a column is chosen or the table has a first
    ''' column, and most handlers do nothing while it is Nothing.
    ''' </summary>
    Private mCol As Selrazo.Utilities.Tableaux.MyColonne
    Private Colindex_ As Integer = 0
    Private Declare Function SetParent Lib "user32" (ByVal hWndChild As IntPtr, ByVal hwndNewParent As IntPtr) As IntPtr
    ''' <summary>
    ''' Starts True so that control events raised during construction and loading change nothing.
    ''' InitProprietesColonne sets it around its own writes for the same reason.
    ''' </summary>
    Private Lock As Boolean = True
    Public Sub New(ByVal Appliform As Form, ByVal Tableaux As Selrazo.Utilities.Tableaux.MyTableaux, ByVal Tableau As Selrazo.Utilities.Tableaux.MyTableau)
        MyBase.New()
        'Cet appel est requis par le Concepteur Windows Forms.
        InitializeComponent()

        Me.Owner = Appliform
        mTableaux = Tableaux
        mTableau = Tableau

        ' Image 0 is the numeric symbol and image 1 the character symbol, matching the ImageIndex
        ' values chosen in ReInitLColonnes, so this order must be kept.
        Me.ImageList.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("Numerique", True, New RectangleF(0, 0, 16, 16)))
        Me.ImageList.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("Caractere", True, New RectangleF(0, 0, 16, 16)))
        ' Both X and Y controls of a pair share one handler because the two values together form a
        ' single Size.
        AddHandler MCCY.ValueChanged, AddressOf MCCX_ValueChanged
        AddHandler MCCX.ValueChanged, AddressOf MCCX_ValueChanged
        AddHandler MCY.ValueChanged, AddressOf MCX_ValueChanged
        AddHandler MCX.ValueChanged, AddressOf MCX_ValueChanged
    End Sub
    ''' <summary>
    ''' Same as the first constructor, but preselects the given column; with the other constructor
    ''' ReInitLColonnes falls back to the first column of the table.
    ''' </summary>
    Public Sub New(ByVal Appliform As Form, ByVal Tableaux As Selrazo.Utilities.Tableaux.MyTableaux, ByVal Tableau As Selrazo.Utilities.Tableaux.MyTableau, ByVal Colonne As Selrazo.Utilities.Tableaux.MyColonne)
        MyBase.New()
        InitializeComponent()

        Me.Owner = Appliform
        mTableaux = Tableaux
        mTableau = Tableau
        mCol = Colonne


        Me.ImageList.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("Numerique", True, New RectangleF(0, 0, 16, 16)))
        Me.ImageList.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("Caractere", True, New RectangleF(0, 0, 16, 16)))
        AddHandler MCCY.ValueChanged, AddressOf MCCX_ValueChanged
        AddHandler MCCX.ValueChanged, AddressOf MCCX_ValueChanged
        AddHandler MCY.ValueChanged, AddressOf MCX_ValueChanged
        AddHandler MCX.ValueChanged, AddressOf MCX_ValueChanged

    End Sub
    Private Sub DessinTableaux_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ListFile.Columns.Add(Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 100, HorizontalAlignment.Left)
        ListFile.Columns.Add(Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Right)
        ListFile.Columns.Add(Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Label"), 200, HorizontalAlignment.Right)
        ListFile.Columns.Add(Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Format"), 80, HorizontalAlignment.Right)

        LTyp.Items.Clear()
        ' The type list holds the enum names, so its text can later be parsed back by
        ' ReinitColonne and Button2_Click.
        For Each Ks As String In [Enum].GetNames(GetType(Selrazo.Parseur.MyVariable.TypeDeVariable))
            LTyp.Items.Add(Ks)
        Next

        ReInitLColonnes()
        ' The fields were already filled by ReInitLColonnes; only from here on do user edits reach
        ' the column.
        Lock = False
    End Sub

    ''' <summary>
    ''' Rebuilds the list from the table in column order, with columns indexed from 0, then
    ''' refreshes the editors for mCol.
    ''' </summary>
    Friend Sub ReInitLColonnes()
        ListFile.BeginUpdate()
        ListFile.Items.Clear()
        Dim Item As ListViewItem
        Dim Col As Selrazo.Utilities.Tableaux.MyColonne
        For I As Integer = 0 To Me.mTableau.Count - 1
            Col = Me.mTableau(I)
            Item = New ListViewItem(Col.Nom)
            Item.SubItems.Add(Col.Typ.ToString)
            Item.SubItems.Add(Col.Label)
            Item.SubItems.Add(Col.Forma)
            If Selrazo.Parseur.MyVariable.IsTypeNumeric(Col.Typ) Then
                ListFile.Items.Add(Item).ImageIndex = 0
            Else
                ListFile.Items.Add(Item).ImageIndex = 1
            End If
        Next
        ListFile.EndUpdate()
        ' Keeps a deleted or missing selection from leaving the editors empty while the table
        ' still has columns.
        If mCol Is Nothing AndAlso mTableau.Count > 0 Then
            mCol = mTableau(0)
        End If
        InitProprietesColonne()
    End Sub
    ''' <summary>
    ''' Writes the editor values into mCol and redraws the table. A rename is accepted when only the
    ''' letter case changes or the new name is unused, so renaming "prix" to "Prix" passes even
    ''' though NomExist would report it. When a rename is refused, label, format and type are still
    ''' saved.
    ''' </summary>
    Private Sub ReinitColonne()
        If mCol IsNot Nothing And Not Lock Then
            If Me.Nom.Text.ToUpper = mCol.Nom.ToUpper OrElse Not Me.mTableau.NomExist(Me.Nom.Text) Then
                mCol.Nom = Me.Nom.Text
            Else
                MsgBox("La colonne " & Me.Nom.Text & " existe déjà.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Colonnes")
            End If
            mCol.Label = Me.Libelle.Text
            mCol.Forma = Me.Format.Text
            ' Parse throws if LTyp's text is not one of the enum names filled at load.
            mCol.Typ = [Enum].Parse(GetType(Selrazo.Parseur.MyVariable.TypeDeVariable), Me.LTyp.Text)
            mTableau.ReDraw()
        End If
    End Sub
    ''' <summary>
    ''' Header margin of the selected column (MCX, MCY), then the table is redrawn.
    ''' </summary>
    Private Sub MCX_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If mCol Is Nothing Or Lock Then Exit Sub
        mCol.mMargeColonne = New Size(CInt(MCX.Value), CInt(MCY.Value))
        ReinitColonne()
    End Sub

    ''' <summary>
    ''' Cell margin of the selected column (MCCX, MCCY), given to each of its cells, then the table
    ''' is redrawn.
    ''' </summary>
    Private Sub MCCX_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If mCol Is Nothing Or Lock Then Exit Sub
        mCol.mMargeCellule = New Size(CInt(MCCX.Value), CInt(MCCY.Value))
        ' Cells of a column are indexed from 1 to Count, unlike the columns of the table.
        For I As Integer = 1 To mCol.Count
            mCol.Item(I).mMargeCellule = mCol.mMargeCellule
        Next
        ReinitColonne()
    End Sub

    Private Sub InitProprietesColonne()
        ' Setting the control values below raises ValueChanged; Lock makes those handlers exit at
        ' once instead of writing half-loaded values back.
        Lock = True
        If mCol IsNot Nothing Then
            Me.Nom.Text = mCol.Nom
            Me.Libelle.Text = mCol.Label
            Me.Format.Text = mCol.Forma
            Me.LTyp.Text = mCol.Typ.ToString
            Me.MCX.Value = mCol.mMargeColonne.Width
            Me.MCY.Value = mCol.mMargeColonne.Height
            Me.MCCX.Value = mCol.mMargeCellule.Width
            Me.MCCY.Value = mCol.mMargeCellule.Height
        End If
        Lock = False
    End Sub
    Private Sub ListFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListFile.Click
        If Lock Then Exit Sub
        Dim item As ListViewItem = Me.ListFile.FocusedItem
        ' Columns are looked up by the name shown in the first list column.
        mCol = Me.mTableau.Item(item.Text)
        InitProprietesColonne()
    End Sub
    ''' <summary>
    ''' Adds a new column built from the editor values, with one cell per table row. In a 3-row
    ''' table that already has 2 columns, the cells are keyed Cell(1,3), Cell(2,3) and Cell(3,3),
    ''' each given its row number. An empty name or a name already present only shows a message.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Me.Nom.Text <> "" Then
            If Not Me.mTableau.NomExist(Me.Nom.Text) Then
                Dim col As New Selrazo.Utilities.Tableaux.MyColonne
                col.Nom = Me.Nom.Text
                col.Label = Me.Libelle.Text
                ' TryParse leaves the type at its default when the text is not a valid name.
                [Enum].TryParse(Of Selrazo.Parseur.MyVariable.TypeDeVariable)(Me.LTyp.Text, col.Typ)
                col.Forma = Me.Format.Text
                For I As Integer = 1 To Me.mTableau.nLignes
                    col.Add("Cell(" & I.ToString & "," & (mTableau.Count + 1).ToString & ")", I)
                Next
                mTableau.AddColonne(col)
                ' The new column becomes the selection, so the rebuilt list shows its properties.
                mCol = Me.mTableau.Item(Me.Nom.Text)
                ReInitLColonnes()
            Else
                MsgBox("La colonne " & Me.Nom.Text & " existe déjà.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Colonnes")
            End If
        Else
            MsgBox("Vous devez choisir un nom de colonne.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Colonnes")
        End If
    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If mCol IsNot Nothing Then
            ' Removal is by name; the first remaining column, if any, is then selected.
            mTableau.Remove(mCol.Nom)
            mCol = Nothing
            If mTableau.Count > 0 Then mCol = mTableau.Item(0)
            ReInitLColonnes()
        End If
    End Sub
    ''' <summary>
    ''' Sets the text style of the cells: the column's own cell text is edited, and when
    ''' SetProprietes returns True it is copied to each cell.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If mTableau IsNot Nothing And Not Lock Then
            If mCol IsNot Nothing Then
                mCol.mTexteCellule.MacroTexte = "Cellule"
                If mCol.mTexteCellule.SetProprietes Then
                    For I As Integer = 1 To mCol.Count
                        mCol.Item(I).mTexteCellule.GetProprietesFromOpen(mCol.mTexteCellule)
                    Next
                    ReinitColonne()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same pattern for the cell interior: only a confirmed edit is copied to every cell, then the
    ''' table is redrawn.
    ''' </summary>
    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
        If mTableau IsNot Nothing And Not Lock Then
            If mCol IsNot Nothing Then
                If mCol.mBackCellule.SetInterieurSimple Then
                    For I As Integer = 1 To mCol.Count
                        mCol.Item(I).mBackCellule.GetProprietesFromBackground(mCol.mBackCellule)
                    Next
                    ReinitColonne()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as the interior case, but for the cell borders.
    ''' </summary>
    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
        If mTableau IsNot Nothing And Not Lock Then
            If mCol IsNot Nothing Then
                If mCol.mBackCellule.SetBorduresSimple Then
                    For I As Integer = 1 To mCol.Count
                        mCol.Item(I).mBackCellule.GetProprietesFromBackground(mCol.mBackCellule)
                    Next
                    ReinitColonne()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Edits the header text style, seeded with the current label, and copies the possibly changed
    ''' text back to the label box so that ReinitColonne saves it as the label.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If mTableau IsNot Nothing And Not Lock Then
            If mCol IsNot Nothing Then
                mCol.mTexteColonne.MacroTexte = Me.Libelle.Text
                If mCol.mTexteColonne.SetProprietes Then
                    Me.Libelle.Text = mCol.mTexteColonne.MacroTexte
                    ReinitColonne()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Header interior and borders below are set on the column only, not copied to cells.
    ''' </summary>
    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        If mTableau IsNot Nothing And Not Lock Then
            If mCol IsNot Nothing Then
                If mCol.mBackColonne.SetInterieurSimple Then
                    ReinitColonne()
                End If
            End If
        End If
    End Sub
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        If mTableau IsNot Nothing And Not Lock Then
            If mCol IsNot Nothing Then
                If mCol.mBackColonne.SetBorduresSimple Then
                    ReinitColonne()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applies the pending editor values, then rebuilds the list so that a new name, type or label
    ''' appears.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If mCol IsNot Nothing And Not Lock Then
            ReinitColonne()
            ReInitLColonnes()
        End If
    End Sub
    'Monter
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If mCol IsNot Nothing And Not Lock Then
            ' Moves by removing and reinserting one place earlier. With columns A, B, C and C
            ' selected, i = 2; the removal leaves A, B and inserting at 1 gives A, C, B. The first
            ' column is left in place.
            Dim i As Integer = mTableau.indexOf(mCol.Nom)
            If i > 0 Then
                mTableau.Remove(mCol.Nom)
                mTableau.Insert(i - 1, mCol)
                ReInitLColonnes()
            End If
        End If
    End Sub

    'Descendre
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If mCol IsNot Nothing And Not Lock Then
            ' The mirror move: with A, B, C and B selected, i = 1; the removal leaves A, C and
            ' inserting at 2 gives A, C, B. The index stays valid because i is below Count - 1
            ' before the removal.
            Dim i As Integer = mTableau.indexOf(mCol.Nom)
            If i < mTableau.Count - 1 Then
                mTableau.Remove(mCol.Nom)
                mTableau.Insert(i + 1, mCol)
                ReInitLColonnes()
            End If
        End If
    End Sub
    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        ' Edits were already applied and redrawn as they were made, so closing only calls
        ' Invalidate on mTableaux.oC before the form closes.
        Me.mTableaux.oC.Invalidate()
        Me.Close()
    End Sub
End Class
End Namespace
