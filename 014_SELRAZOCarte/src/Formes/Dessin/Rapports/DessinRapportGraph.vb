' A settings dialog that edits a copy of a box-plot graph parameter object, held in the public
' field mParams. On load, the distribution list is filled and Init copies mParams into the
' controls while Lock is set. After that, every control event calls ReInitProprietes, which writes
' all control values back into mParams at once. The style buttons each open their own editor and
' keep only a named style. OK and Close just set DialogResult.
Namespace Formes.Dessin.Rapports
Public Class DessinRapportGraph
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Public mParams As Couches.Rapports.MyRapportBoxPlot.MyParamGraph
    ''' <summary>
    ''' True while Load fills the controls, so that the change events Init raises do not write
    ''' half-filled control values back into mParams.
    ''' </summary>
    Private Lock As Boolean = False
    '-----------------------------------------------------------------------------
    Public Sub New(ByVal Params As Couches.Rapports.MyRapportBoxPlot.MyParamGraph)
        MyBase.New()
        InitializeComponent()
        If Params IsNot Nothing Then
            ' Edits go to the object returned by Params.Clone, not to Params itself; when Params
            ' is Nothing, mParams stays Nothing.
            mParams = CType(Params.Clone, Selrazo.Carte.Couches.Rapports.MyRapportBoxPlot.MyParamGraph)
        End If
    End Sub
    '-----------------------------------------------------------------------------
    Private Sub DessinRapportGraph_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Lock = True
        Densite.Items.Clear()
        ' The list holds the enum's names, so Enum.Parse in ReInitProprietes can turn the selected
        ' text back into a value.
        For Each nom As String In System.Enum.GetNames(GetType(Parseur.Fonctions.FonctionsDivers.NomLoiProba))
            Densite.Items.Add(nom)
        Next
        ' Selects the first name as a default; Init then replaces it with mParams.Loi.ToString.
        Densite.Text = CType(Densite.Items(0), String)
        Init()
        Lock = False
    End Sub
    '-----------------------------------------------------------------------------
    Private Sub Init()
        PText.BackColor = mParams.CouleurPolice
        PTrans.BackColor = mParams.CouleurTransparent
        
        IsBord.Checked = mParams.IsBordCadre

        IsLabel.Checked = mParams.IsText
        IsVerticale.Checked = mParams.IsVerticaleBox
        IsTrans.Checked = mParams.IsCouleurTransparent
        Format.Text = mParams.FormatValeur
        FD.Font = mParams.F

        NbClasses.Value = mParams.NbClasses
        Densite.Text = mParams.Loi.ToString
        IsDensite.Checked = mParams.IsDensite
        ParamLoi1.Text = mParams.ParamLoi1.ToString
        ParamLoi2.Text = mParams.ParamLoi2.ToString

        ListeHRef.Text = mParams.ListeHRef
    End Sub
    '-------------------------------------------------------------------------------
    Private Sub ReInitProprietes()
        ' Skips all writes while Load is running and when there is no parameter object.
        If Lock Then Exit Sub
        If mParams Is Nothing Then Exit Sub
        mParams.CouleurPolice = PText.BackColor
        mParams.CouleurTransparent = PTrans.BackColor
        mParams.IsBordCadre = IsBord.Checked

        mParams.IsText = IsLabel.Checked
        mParams.IsVerticaleBox = IsVerticale.Checked
        mParams.IsCouleurTransparent = IsTrans.Checked
        mParams.FormatValeur = Format.Text
        mParams.F = FD.Font

        ' NbClasses.Value is Decimal; CInt rounds to the nearest even integer, so 2.5 gives 2.
        mParams.NbClasses = CInt(NbClasses.Value)
        ' The name is parsed in the same enum that filled the list, then converted to the type
        ' mParams.Loi expects.
        mParams.Loi = CType([Enum].Parse(GetType(Parseur.Fonctions.FonctionsDivers.NomLoiProba), Densite.Text), Stat.NomLoiProba)
        mParams.IsDensite = IsDensite.Checked

        mParams.ListeHRef = ListeHRef.Text


        ' Both values start at the stored parameters, so a failed parse leaves them unchanged.
        Dim V1 As Double = mParams.ParamLoi1, V2 As Double = mParams.ParamLoi2
        Try
            ' A comma becomes a dot and the value is read with the invariant culture, so "2.5" and
            ' "2,5" both read as 2.5 whatever the current culture. Each value is read on its own.
            If Not Double.TryParse(ParamLoi1.Text.Replace(",", "."), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, V1) Then V1 = mParams.ParamLoi1
            ' For example "1.000,5" becomes "1.000.5", which has two points and fails to parse, so
            ' ParamLoi2 keeps its old value.
            If Not Double.TryParse(ParamLoi2.Text.Replace(",", "."), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, V2) Then V2 = mParams.ParamLoi2
        Catch ex As Exception

        End Try
        ' A value that cannot be read keeps the previous parameter.
        mParams.ParamLoi1 = V1
        mParams.ParamLoi2 = V2


    End Sub
    '-----------------------------------------------------------------------------
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' The dialog result is not checked; FD.Font is written back either way, and after Cancel
        ' it still holds the font it had before.
        FD.ShowDialog()
        ReInitProprietes()

    End Sub

    ''' <summary>
    ''' One handler serves both colour boxes; the sender tells which box is being edited.
    ''' </summary>
    Private Sub PBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PText.Click, PTrans.Click
        Dim Pic As PictureBox = CType(sender, PictureBox)
        ' Preloading the current colour means that if the dialog is cancelled, the same colour is
        ' assigned back.
        CDCol.Color = Pic.BackColor
        CDCol.ShowDialog()
        Me.Invalidate(True)
        Pic.BackColor = CDCol.Color
        ReInitProprietes()
    End Sub

    ''' <summary>
    ''' Any of the five check boxes triggers a full rewrite of every field, not only the one that
    ''' changed.
    ''' </summary>
    Private Sub IsVerticale_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsVerticale.CheckedChanged, IsLabel.CheckedChanged, IsBord.CheckedChanged, IsDensite.CheckedChanged, IsTrans.CheckedChanged
        ReInitProprietes()
    End Sub

    ''' <summary>
    ''' Runs on every keystroke, so a number typed part way, such as "2.", is parsed as it stands,
    ''' and text that cannot be read keeps the stored value.
    ''' </summary>
    Private Sub Format_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Format.TextChanged, ParamLoi1.TextChanged, ParamLoi2.TextChanged, ListeHRef.TextChanged
        ReInitProprietes()
    End Sub

    Private Sub NbClasses_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NbClasses.ValueChanged
        ReInitProprietes()
    End Sub

    ''' <summary>
    ''' Only Densite feeds mParams here, through the parsed law in ReInitProprietes.
    ''' </summary>
    Private Sub TypeBarre_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypeBarre.SelectedIndexChanged, Densite.SelectedIndexChanged
        ReInitProprietes()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Setting DialogResult on a form shown modally closes it and returns this value to the
        ' caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Each style editor is opened with the current name. When SetProprietes returns True, only
        ' a named style is stored; an unnamed one is refused with a message, and the field keeps
        ' its old name.
        Dim l As New Graph.MyCadre(New Graph.MyGraph, mParams.Cadre)
        If l.SetProprietes Then
            If l.IsNamed Then
                mParams.Cadre = l.Nom
            Else
                MsgBox("Vous devez utiliser un Cadre prédéfinis", MsgBoxStyle.Information, "Cadre")
            End If
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Same pattern as the frame editor, applied to mParams.Barres.
        Dim l As New Graph.MyBarre(mParams.Barres)
        If l.SetProprietes Then
            If l.IsNamed Then
                mParams.Barres = l.Nom
            Else
                MsgBox("Vous devez utiliser des barres prédéfinies", MsgBoxStyle.Information, "Barres")
            End If
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Same pattern, applied to mParams.Trait.
        Dim l As New Graph.MyLigne(mParams.Trait)
        If l.SetProprietes Then
            If l.IsNamed Then
                mParams.Trait = l.Nom
            Else
                MsgBox("Vous devez utiliser des courbes prédéfinies", MsgBoxStyle.Information, "Courbes")
            End If
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Same pattern, applied to mParams.Axe.
        Dim l As New Graph.MyAbscisse(mParams.Axe)
        If l.SetProprietes Then
            If l.IsNamed Then
                mParams.Axe = l.Nom
            Else
                MsgBox("Vous devez utiliser des axes prédéfinis", MsgBoxStyle.Information, "Axes")
            End If
        End If
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' Same pattern, applied to mParams.SplineLoi.
        Dim l As New Graph.MySpline(mParams.SplineLoi)
        If l.SetProprietes Then
            If l.IsNamed Then
                mParams.SplineLoi = l.Nom
            Else
                MsgBox("Vous devez utiliser des splines prédéfinis", MsgBoxStyle.Information, "Splines")
            End If
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ' Same pattern, applied to mParams.HRef. The reference values typed in ListeHRef are
        ' stored separately, through ReInitProprietes.
        Dim l As New Graph.MyOrdonnee(mParams.HRef)
        If l.SetProprietes Then
            If l.IsNamed Then
                mParams.HRef = l.Nom
            Else
                MsgBox("Vous devez utiliser des axes prédéfinis", MsgBoxStyle.Information, "HRef")
            End If
        End If
    End Sub
End Class
End Namespace
