' Draws one variable as a text label whose font size is the diagram size. For the map, DrawSuite
' uses the layer item's own label, sized by the parent's value for the variable. Design view and
' legends use the map's label for the layer and the parent's EtiquetteID, sized by GetHauteur, and
' put its font size back afterwards.
Imports Selrazo.Parseur

Namespace Couches.Diagrammes
    Public Class MyGraphItemTailleEtiquettes
        Inherits MyGraphItemFactory

        Public Sub New()
        End Sub

        Public Overrides ReadOnly Property TypeGraph() As MyGraphs.TypeDiagramme
            Get
                Return MyGraphs.TypeDiagramme.TailleEtiquettes
            End Get
        End Property

        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.Rectangle)
            Dim Largeur As Integer = Me.Parent.GetHauteur
            Dim Etiquette As MyEtiquette = Me.Parent.Couche.Carte.Etiquettes.FirstOrNothing(Me.Parent.Couche, Me.Parent.EtiquetteID)
            If Etiquette Is Nothing Then Exit Sub
            If Largeur <= 0 Then Exit Sub
            Dim S As Object
            ' The label's macro text and text become the variable's name only while the legend
            ' sample is drawn. Both are restored and the font rebuilt at the saved size, so the
            ' map's label keeps its own text and size.
            Dim OldMacro As String = Etiquette.T.MacroTexte
            Dim OldTexte As String = Etiquette.T.Texte
            Etiquette.T.MacroTexte = Me.Var.Nom
            Etiquette.T.Texte = Var.Nom
            S = Etiquette.T.F.Size
            ' Font(FontFamily, Single) sizes in points, so a GetHauteur of 24 gives 24-point text
            ' drawn at R's centre.
            Etiquette.F = New Font(Etiquette.T.F.FontFamily, Largeur)
            Etiquette.Draw(g, R.X + R.Width / 2, R.Y + R.Height / 2)
            Etiquette.F = New Font(Etiquette.T.F.FontFamily, CSng(S))
            Etiquette.T.MacroTexte = OldMacro
            Etiquette.T.Texte = OldTexte
        End Sub

        Public Overrides Sub DrawDesignSuite(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
            Dim i As Integer = Me.Parent.Vars.IndiceVariable(Var.Nom)
            Dim Largeur As Integer = Me.Parent.GetHauteur

            Dim Etiquette As MyEtiquette = Me.Parent.Couche.Carte.Etiquettes.FirstOrNothing(Me.Parent.Couche, Me.Parent.EtiquetteID)
            If Etiquette Is Nothing Then Exit Sub
            If Largeur <= 0 Then Exit Sub

            ' The saved size is restored after drawing so design view leaves the map's label at
            ' its own size.
            Dim s As Object = Etiquette.T.F.Size
            Etiquette.F = New Font(Etiquette.T.F.FontFamily, Largeur)
            Etiquette.Draw(g, x, y)
            Etiquette.F = New Font(Etiquette.T.F.FontFamily, CSng(s))
        End Sub

        Public Overrides Sub DrawSuite(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
            Dim Coef As Single = 1

            Dim j As Integer = Me.Parent.Vars.IndiceVariable(Var.Nom)
            Dim Largeur As Integer = CInt(Me.Parent(Me.Var) * Coef)
            ' Nothing is drawn for a zero or negative size, or when the base class's Draw has not
            ' set a layer item.
            If Largeur <= 0 Then Exit Sub
            If Me.CoucheItem Is Nothing Then Exit Sub

            Dim Etiquette As MyEtiquette = Me.CoucheItem.Etiquettes.FirstOrNothing(Me.Parent.Couche, Me.Parent.EtiquetteID)
            If Etiquette Is Nothing Then Exit Sub

            Etiquette.F = New Font(Etiquette.T.F.FontFamily, Largeur)
            Etiquette.Draw(g, x, y)
        End Sub

        Public Overrides Function Clone() As MyGraphItemFactory
            Dim O As MyGraphItemTailleEtiquettes = CType(MyBase.Clone(), MyGraphItemTailleEtiquettes)
            Return O
        End Function

        Public Overrides Function CloneSansPositions() As MyGraphItemFactory
            Dim O As MyGraphItemTailleEtiquettes = CType(MyBase.CloneSansPositions(), MyGraphItemTailleEtiquettes)
            Return O
        End Function


    End Class
End Namespace
