' A dialog that collects settings for a map background layer: the mesh file, an optional parameter
' structure read from a sibling file, an identifier field, a parent type and a source projection.
' Load fills the parent-type list, and the buttons then fill the fields in any order. Button4
' loads mVars, which Button2, Button6 and the validation in Button1 then use. Validation only sets
' DialogResult to OK, which closes the modal form. Invalid input leaves the dialog open with no
' message.
Imports Selrazo.Utilities
Imports Selrazo.Parseur
Imports Selrazo.Carte
Imports Selrazo.Carte.Formes
Imports Selrazo.Carte.Fonctions

Namespace Formes
Public Class FondDeCarte
    Public ID As String
    Public mPr As GeoProjections.IProjection
    ''' <summary>
    ''' Holds the variable structure shared by the file picker, which loads it, Button6, which edits
    ''' it, and the identifier picker and validation, which read it.
    ''' </summary>
    Public mVars As New MyVariables

    ''' <summary>
    ''' Set this before the form loads, because Load uses it to preselect the entry in TP.
    ''' </summary>
    Public mTp As TypeDeParent = TypeDeParent.Aucun

    Private Sub FondDeCarte_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim ListePar() As String = [Enum].GetNames(GetType(TypeDeParent))
        For Each p As String In ListePar
            TP.Items.Add(p)
        Next
        ' Selects the entry whose text matches the enum name, so TP starts at mTp's current value.
        TP.Text = mTp.ToString
    End Sub

    Friend Property Projection() As GeoProjections.IProjection
        Get
            Return mPr
        End Get
        Set(ByVal value As GeoProjections.IProjection)
            mPr = value
            ' Clearing the projection with Nothing shows "Aucune", empties the coordinate type and
            ' unchecks IsProjection.
            If mPr IsNot Nothing Then
                ProjectionSource.Text = mPr.Nom
                CoordSource.Text = mPr.TypeCoord.ToString
                IsProjection.Checked = True
            Else
                ProjectionSource.Text = "Aucune"
                CoordSource.Text = ""
                IsProjection.Checked = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the checkbox directly, so its value can differ from whether mPr is set.
    ''' </summary>
    Friend Property IsProj() As Boolean
        Get
            Return IsProjection.Checked
        End Get
        Set(ByVal value As Boolean)
            IsProjection.Checked = value
        End Set
    End Property

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        'Annulation
        Me.Close()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        'Choisir le fichier bitmap
        Dim FDLG As New Selrazo.Windows.Forms.Librairies.OpenFile
        FDLG.Filter = "Fond de carte Cynorel (*.msh)|*.msh"
        If FDLG.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            If IO.File.Exists(FDLG.FileName) Then
                Fond.Text = FDLG.FileName
                ' Strips the last four characters and adds ".selrazo", so "zone.msh" looks for
                ' "zone.selrazo" beside it.
                Dim path As String = Fond.Text.Substring(0, Fond.Text.Length - 4) & ".selrazo"
                If IO.File.Exists(path) Then
                    mVars.OpenStructure(path)
                End If
            End If
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'Validation
        If IO.File.Exists(Fond.Text) And IsParam.Checked = False Then
            'Tout est okay
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ElseIf IsParam.Checked = True And Fond.Text <> "" And mVars.Count > 0 And NomCouche.Text <> "" Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        'Choisir l'identifiant
        Identifiant.Text = ""
        ' Clearing first means that with no variables, a cancel or no selection (iID -1), the
        ' identifier ends up empty.
        If mVars.Count > 0 Then
            Dim newVarSelect As New Selrazo.Carte.Formes.Variables.MMTChoixIDVars(mVars)
            If newVarSelect.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                If newVarSelect.iID > -1 Then
                    Identifiant.Text = mVars.Item(newVarSelect.iID).Nom
                End If
            End If
        End If
    End Sub

    Private Sub IsParam_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsParam.CheckedChanged
        If IsParam.Checked = True Then
            Button6.Visible = True
        Else
            Button6.Visible = False
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        'Editer les paramètres de ce formulaire
        mVars.EditStructure()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        'Choisir une projection en source
        Dim newChoixProj As New Selrazo.Carte.Formes.Transformations.ChoixProj(Nothing)
        If newChoixProj.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Assigns through the property so the labels and the checkbox update. A Nothing result
            ' shows "Aucune".
            Projection = newChoixProj.mPr
        End If
    End Sub

End Class
End Namespace
