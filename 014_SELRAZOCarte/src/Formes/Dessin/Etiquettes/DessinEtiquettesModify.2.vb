' Lets the user pick a label from a combo box and edit it, working on the result of Clone on the
' collection given to the constructor. Loading fills the list with the collection's keys; the edit
' button calls SetEtiquette with the parent object's variables, records each changed label once in
' ArrayModified, then refills the list. The OK and close buttons only set DialogResult, and each
' selection change repaints panel P.
Imports SELRAZO.Carte.Couches

Namespace Formes.Dessin.Etiquettes
Public Class DessinEtiquettesModify
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle
    Public mEtiquettes As MyEtiquettes
    Public ArrayModified As New ArrayList
    Public Sub New(ByVal Ts As MyEtiquettes)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        mEtiquettes = Ts.Clone
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        AddHandler P.Paint, AddressOf P_Paint
    End Sub

    Private Sub DessinTitres_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ReInitCL()

    End Sub
    ''' <summary>
    ''' The parameter P hides the panel field, so the panel is reached as Me.P below.
    ''' </summary>
    Public Sub ReInitCL(Optional ByVal P As MyEtiquette = Nothing)
        Me.CL.Text = ""
        Me.CL.Items.Clear()
        If mEtiquettes.Count = 0 Then Exit Sub
        Dim d As DictionaryEntry
        For Each j In mEtiquettes
            d = j
            CL.Items.Add(d.Key)
        Next
        ' The early exit for an empty collection guarantees that item 0 exists here.
        If Not P Is Nothing Then CL.Text = P.ID Else CL.Text = CL.Items.Item(0)
        Me.P.Invalidate()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim TVar As SELRAZO.Parseur.MyVariables

        If mEtiquettes.Count = 0 Then
            MsgBox("Aucune étiquette n'est sélectionnée pour être modifiée !", MsgBoxStyle.Exclamation, "Etiquettes")
            Exit Sub
        End If
        Dim mTitre As IEtiquettes = mEtiquettes.Item(CL.SelectedItem)

        If mTitre Is Nothing OrElse mTitre.ParentObjet Is Nothing Then Exit Sub
        ' Without a parent table, TVar stays Nothing and is passed as such.
        If Not mTitre.ParentObjet.TableSELRAZO Is Nothing Then TVar = mTitre.ParentObjet.TableSELRAZO.mVariables
        If mTitre.SetEtiquette(TVar) Then
            If Not ArrayModified.Contains(mTitre) Then ArrayModified.Add(mTitre)
            ReInitCL(mTitre)

        End If

    End Sub


    Private Sub CL_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CL.SelectedIndexChanged
        Me.P.Invalidate()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = DialogResult.OK
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = DialogResult.Cancel 'Fermer
    End Sub

End Class
End Namespace
