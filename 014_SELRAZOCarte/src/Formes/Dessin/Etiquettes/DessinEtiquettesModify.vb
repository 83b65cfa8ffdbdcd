' A modal dialog for editing the labels of a map layer on a cloned working copy, and for writing
' those edits back to the layer when OK is pressed. The constructor clones the labels of the
' layer's first item, and the combo CL lists that copy's keys. Selecting a key loads the label's
' text style and caption, which the edit handlers then change on the copy. Every edited ID is
' collected in ArrayModified, and ApplyChanges copies only those IDs back to the layer. Deleting a
' label acts on the layer at once, without waiting for OK.
Imports Selrazo.Parseur
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Windows
Imports Selrazo.Windows.Forms
Imports Selrazo.Config

Namespace Formes.Dessin.Etiquettes
Partial Public Class DessinEtiquettesModify
	''' <summary>
	''' Set True by ApplyChanges for each ID it processes, so the caller can see after OK whether
	''' anything was written back.
	''' </summary>
	Public HasChange As Boolean = False
	Private mRedraw As Boolean = False
	''' <summary>
	''' Row IDs that receive the edits. When empty, ApplyChanges updates every item of the layer
	''' instead.
	''' </summary>
	Private mSelectedIDs As Selrazo.Config.Index.MyRowIDArray
	Private mCouche As Carte.Couches.MyCoucheFactory
    ''' <summary>
    ''' Working copy keyed by label ID. Previews and edits touch only this copy until ApplyChanges.
    ''' </summary>
    Public mEtiquettes As Carte.Couches.MyEtiquettes

	Public Sub New(ByVal Couche As Carte.Couches.MyCoucheFactory, ByVal SelectedIDs As Selrazo.Config.Index.MyRowIDArray, ByVal Redraw As Boolean)
		InitializeComponent()
		mRedraw = Redraw

		mSelectedIDs = SelectedIDs

		mCouche = Couche

		If Not mCouche.TableSELRAZO Is Nothing Then
			Dim vars As Parseur.MyVariables = mCouche.TableSELRAZO.VariablesAttributs
		End If
		' The labels of item 0 serve as the template for the whole layer.
		Dim ListeEtiquettes As Carte.Couches.MyEtiquettes = mCouche(0).Etiquettes

		Dim d As DictionaryEntry
		Dim Etiquette As Carte.Couches.MyEtiquette
		Dim dic As DictionaryEntry
		Dim enumDic As IDictionaryEnumerator = ListeEtiquettes.GetEnumerator
		While enumDic.MoveNext
			dic = enumDic.Current
			d = dic
			Etiquette = d.Value
			' Each caption is refreshed from the map-level label with the same key before cloning,
			' so the copy starts with the map's current captions.
			Etiquette.Label = mCouche.Carte.Etiquettes.Item(d.Key).Label
		End While

		If Not ListeEtiquettes Is Nothing Then
            mEtiquettes = ListeEtiquettes.Clone
		End If
		AddHandler P.Paint, AddressOf P_Paint
	End Sub

	Private Sub DessinTitres_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
		ReInitCL(Nothing)
	End Sub
	Public Sub ReInitCL(ByVal P As Carte.Couches.MyEtiquette)
		CL.Text = ""
		CL.Items.Clear()
		If mEtiquettes.Count = 0 Then Exit Sub
		Dim d As DictionaryEntry
		Dim dic As DictionaryEntry
		Dim enumDic As IDictionaryEnumerator = mEtiquettes.GetEnumerator
		While enumDic.MoveNext
			dic = enumDic.Current
			d = dic
			CL.Items.Add(d.Key)
		End While

		If Not P Is Nothing Then
			CL.Text = P.ID
		Else
			CL.Text = CL.Items.Item(0)
		End If

		Me.P.Invalidate()
	End Sub

    ''' <summary>
    ''' IDs edited, added or deleted. The Contains check before every Add keeps each ID in it only
    ''' once.
    ''' </summary>
    Public ArrayModified As New List(Of String)

	Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
		If mCouche.Etiquettes.CleExiste(CL.SelectedItem) Then
			Dim obj As Carte.Couches.MyEtiquette = mCouche.Etiquettes.Item(CL.SelectedItem)
			' Only a label whose ParentObjet is this layer can be deleted here.
			If Not obj.ParentObjet Is Nothing AndAlso obj.ParentObjet Is mCouche Then
				If Not ArrayModified.Contains(obj.ID) Then ArrayModified.Add(obj.ID)
				' The label is removed from the layer and its bitmap from the map right away, so
				' Cancel does not bring it back.
				mCouche.RemoveEtiquettes(CL.SelectedItem)
				mEtiquettes.Remove(CL.SelectedItem)

				mCouche.Carte.ListeBMP.Remove(obj.ID)

				mCouche.Carte.RedrawBMPFinal()
				mCouche.Carte.Invalidate()

				ReInitCL(Nothing)
			End If
		End If
	End Sub

    ''' <summary>
    ''' While True, the text-style and caption handlers ignore events raised as controls are filled
    ''' in code, so filling them does not edit the label.
    ''' </summary>
    Dim IsLock As Boolean = False

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Not mCouche Is Nothing AndAlso Not mCouche.TableSELRAZO Is Nothing Then
            Dim et As Carte.Couches.MyEtiquette = mCouche.AddNewEtiquette(True)
            If Not et Is Nothing Then
                If Not ArrayModified.Contains(et.ID) Then ArrayModified.Add(et.ID)
                mEtiquettes.Add(et.ID, et.Clone)
                IsLock = True
                ReInitCL(et)
                IsLock = False
            End If
        End If
    End Sub

	Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
		If Me.mEtiquettes.Count = 0 Then
            MsgBox("Aucune étiquette n'est sélectionnée pour être modifiée !", MsgBoxStyle.Exclamation, "Etiquettes")
			Exit Sub
		End If

		Dim obj As Carte.Couches.MyEtiquette = mEtiquettes(CL.SelectedItem)

		If Not obj Is Nothing AndAlso Not obj.ParentObjet Is Nothing Then
			Dim Vars As MyVariables
            If Not obj.ParentObjet.TableSELRAZO Is Nothing Then
                Vars = obj.ParentObjet.TableSELRAZO.mVariables
            End If

			' Vars stays Nothing when the parent has no TableSELRAZO. The label is marked modified
			' only when SetEtiquette returns True.
			If obj.SetEtiquette(Vars) Then
				If Not ArrayModified.Contains(obj.ID) Then ArrayModified.Add(obj.ID)
				ReInitCL(obj)
			End If
		End If
	End Sub

	Private Sub CL_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CL.SelectedIndexChanged
		Dim obj As Carte.Couches.MyEtiquette = mEtiquettes(CL.SelectedItem)
        If Not obj Is Nothing Then
            IsLock = True
            ' Filling the style list and the caption under IsLock keeps these events from writing
            ' back into the label.
            InitListeTexte(obj.T.Nom)
            Me.LabelCouche.Text = obj.Label
            IsLock = False
        End If

		Me.P.Invalidate()
	End Sub

	Private Sub ApplyChanges()
		For Each ID As String In ArrayModified
            If mCouche.Etiquettes.CleExiste(ID) Then
                mCouche.Etiquette(ID).GetProprietesFromSansTexte(mEtiquettes(ID))

                If mSelectedIDs.Count = 0 Then
                    ' With no selection, every item gets the properties. For example, with
                    ' mCouche.Count = 3, ItemEtiquette(ID, 0), (ID, 1) and (ID, 2) are each
                    ' updated.
                    For i As Integer = 0 To mCouche.Count - 1
                        mCouche.ItemEtiquette(ID, i).GetProprietesFromSansTexte(mEtiquettes(ID))
                        ' The relative position is copied only when IsPosition is checked.
                        ' Otherwise each item keeps its own offset.
                        If IsPosition.Checked Then
                            mCouche.ItemEtiquette(ID, i).PositionRelative = mEtiquettes(ID).PositionRelative
                        End If


                    Next
                Else
                    For i As Integer = 0 To mSelectedIDs.Count - 1
                        mCouche.ItemEtiquette(ID, mSelectedIDs(i)).GetProprietesFromSansTexte(mEtiquettes(ID))
                        If IsPosition.Checked Then
                            mCouche.ItemEtiquette(ID, mSelectedIDs(i)).PositionRelative = mEtiquettes(ID).PositionRelative
                        End If
                    Next
                End If
                ' The caption is stored once on the map-level label and not on each item.
                mCouche.Carte.Etiquettes.Item(ID).Label = mEtiquettes(ID).Label
            End If
			HasChange = True
		Next
		' When Redraw was False, the layer and map are not repainted here.
		If mRedraw Then
			mCouche.RedrawEtiquettes()
			mCouche.Carte.RedrawBMPFinal()
			mCouche.Carte.CarteControl.P.Invalidate()
		End If
	End Sub

	Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
		ApplyChanges()
        ' Setting DialogResult closes the modal form. Button4 closes it the same way without
        ' calling ApplyChanges, so the working copy is dropped.
        Me.DialogResult = DialogResult.OK
	End Sub

	Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = DialogResult.Cancel
	End Sub

	''' <summary>
	''' The preview shows the selected label at the centre of P.
	''' </summary>
	Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
		If mEtiquettes Is Nothing OrElse CL.SelectedItem Is Nothing Then Exit Sub
		Dim obj As Carte.Couches.MyEtiquette = mEtiquettes(CL.SelectedItem)
		If obj Is Nothing Then Exit Sub
		' Drawing a clone lets the offset and text be overridden for the preview without changing
		' the working copy.
		Dim t As Carte.Couches.MyEtiquette = obj.Clone
		t.PositionRelative = New Point(0, 0)
		' The preview shows the MacroTexte result instead of the stored Texte.
		t.Texte = obj.MacroTexte
		t.Draw(e.Graphics, P.Width / 2, P.Height / 2)
	End Sub

	Public Sub InitListeTexte(ByVal Defaut As String)
		Dim Liste As List(Of String) = MyTextes.Instance.ToStrings
		Dim Images As List(Of Bitmap) = MyTextes.Instance.Images
		' Defaut names the style to preselect among those listed by MyTextes.Instance.
		SchCoul.Initialize(Liste, Images, Defaut)
	End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        If IsLock Then Exit Sub
        Dim PP As Utilities.Dessin.MyTexte = MyTextes.Instance.Item(SchCoul.Text)
        Dim Eti As Carte.Couches.MyEtiquette = mEtiquettes(CL.SelectedItem)
        If PP Is Nothing Or Eti Is Nothing Then Exit Sub

        ' The chosen style's properties and name go into the working label's T, and the preview is
        ' repainted to show them.
        Eti.T.GetProprietesFromOpen(PP, False)
        Eti.T.Nom = PP.Nom

        If Not ArrayModified.Contains(Eti.ID) Then ArrayModified.Add(Eti.ID)
        P.Invalidate()
    End Sub

    Private Sub LabelCouche_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelCouche.TextChanged
        If IsLock Then Exit Sub
        Dim obj As Carte.Couches.MyEtiquette = mEtiquettes(CL.SelectedItem)
        If Not obj Is Nothing Then
            ' Each keystroke writes the caption into the working copy. The map label gets it only
            ' in ApplyChanges.
            obj.Label = Me.LabelCouche.Text
            If Not ArrayModified.Contains(obj.ID) Then ArrayModified.Add(obj.ID)
        End If
    End Sub
End Class
End Namespace
