' Builds and draws the entries of a map legend and the legend's title. A MyLegend entry makes its
' text from a macro template and draws a marker and that text in one of several layouts. The text
' passes through GetTexte(IsFirst, IsLast), then GetTexte(St), which fills the placeholders, then
' Stat.GetTexte and Fonctions.RemplaceFormat. Each Draw method places the marker through DrawPuce,
' which picks a style from mType or else from the parent layer's type. All entries and the title
' share the formatting objects held in mLeg and mTexte. MyTitreLegend reads and writes its
' settings as XML, edits them through a dialog and draws itself around the legend frame.
Imports System.Xml.XPath
Imports System.Text
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Proprietes
Imports Selrazo.Carte.Couches.Icones
Imports Selrazo.Carte.Couches.Diagrammes
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Config
Imports Selrazo.Config.MyXML
Imports Selrazo.Carte.Formes
Imports Selrazo.Carte.Formes.Proprietes

Namespace Legendes
''' <summary>
''' One legend entry: which marker to draw, the text template with its custom and missing-value
''' overrides, and the rectangle data its owner uses for layout.
''' </summary>
Public Class MyLegend
    Implements ICloneable, IDisposable
    ''' <summary>
    ''' DrawPuce reaches the parent layer through oParent.oIL, so entries of the default type need
    ''' this set before they are drawn.
    ''' </summary>
    Public oParent As MyLegends
    ''' <summary>
    ''' Chooses the marker drawer in DrawPuce; the default Classes value falls through to the
    ''' parent-type check.
    ''' </summary>
    Public mType As MyLegends.TypeDeLegende = MyLegends.TypeDeLegende.Classes
    ''' <summary>
    ''' Holds the text style (mT), the margins, the marker size and the Back and Fleche styles that
    ''' all marker drawers use.
    ''' </summary>
    Public mLeg As New Graph.MyLegend(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.Legende)
    Public Stat As New MyStat
    Public mCoucheItem As MyCoucheItemFactory
    Public mIcone As MyIcone
    Public mGraph As MyGraphItemFactory
    ''' <summary>
    ''' When set, the text becomes ManquantTexte and the markers are drawn after BackManquant and
    ''' FlecheManquant are passed to mLeg's styles.
    ''' </summary>
    Public IsManquant As Boolean = False
    Public BackManquant As MyBackground = New MyBackground(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.BackMissing)
    Public FlecheManquant As MyFleche = New MyFleche(True)
    Public ManquantTexte As String = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.mAPTEXTManquant
    ''' <summary>
    ''' Refilled from Var on each GetTexte(St) call; if Var is Nothing it keeps its previous value.
    ''' </summary>
    Public LabelValeur As String
    ''' <summary>
    ''' In VB an empty string equals Nothing, so an empty MacroTexte also makes both GetTexte
    ''' overloads without a template argument return Nothing.
    ''' </summary>
    Public MacroTexte As String = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegMacroTexte
    ''' <summary>
    ''' Used in place of MacroTexte for the first entry, and LastMacroTexte for the last one, only
    ''' when it is not empty.
    ''' </summary>
    Public FirstMacroTexte As String = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegFirstMacroTexte
    Public LastMacroTexte As String = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegLastMacroTexte
    ''' <summary>
    ''' Custom text wins over every other rule, but only when TextePerso is not empty.
    ''' </summary>
    Public IsTextePerso As Boolean = False
    Public TextePerso As String = ""
    Public TexteOrigine As String = ""
    Public mSymbole As Utilities.Dessin.MyPuce
    Public IsSymbole As Boolean = False
    Public LegendBounds As New Rectangle
    ''' <summary>
    ''' Offset applied only by DrawLibre, which shifts the Graphics by it.
    ''' </summary>
    Public PositionRelative As New Point

    ''' <summary>
    ''' Priority: non-empty custom text, then missing text, then the first or the last template,
    ''' then MacroTexte. If an entry is both first and last and both templates are set, the first
    ''' template is used.
    ''' </summary>
    Public Function GetTexte(ByVal IsFirst As Boolean, ByVal IsLast As Boolean) As String
        ' Not binds more loosely than =, so this reads Not (TextePerso = "").
        If IsTextePerso And Not TextePerso = "" Then Return TextePerso
        If IsManquant Then Return ManquantTexte
        If MacroTexte = Nothing Then Return Nothing
        If IsFirst And Not FirstMacroTexte = "" Then Return GetTexte(FirstMacroTexte).Replace("|", vbCrLf)
        If IsLast And Not LastMacroTexte = "" Then Return GetTexte(LastMacroTexte).Replace("|", vbCrLf)
        Return GetTexte().Replace("|", vbCrLf)
    End Function

    Public Function GetTexteOrigine() As String
        Return TexteOrigine
    End Function

    Public Function GetTexte() As String
        If IsTextePerso And Not TextePerso = "" Then Return TextePerso
        If IsManquant Then Return ManquantTexte
        If MacroTexte = Nothing Then Return Nothing
        Dim _St = MacroTexte
        _St = GetTexte(_St)
        If _St = Nothing Then _St = ""
        Return _St.Replace("|", vbCrLf)
    End Function

    ''' <summary>
    ''' Fills the template St. With St "&amp;label: &amp;categorie", Var.Label "", Var.Nom "POP" and
    ''' Categorie "A", the result is "POP: A" before Stat and RemplaceFormat run.
    ''' </summary>
    Public Function GetTexte(ByVal St As String) As String
        If IsTextePerso And Not TextePerso = "" Then Return TextePerso
        If IsManquant Then Return ManquantTexte.Replace("|", vbCrLf)
        If St = Nothing Then Return ""

        Dim _St As String = St
        ' A variable with a label shows that label; without one it shows its name.
        If Not Var Is Nothing Then
            If Not Var.Label = "" Then
                LabelValeur = Var.Label
            Else
                LabelValeur = Var.Nom
            End If
        End If
        ' String.Replace with a Nothing value removes the placeholder, so an unset Categorie or
        ' LibelleLegende erases it.
        If Not _St = Nothing Then _St = _St.Replace("&categorie", Categorie)
        If Not _St = Nothing Then _St = _St.Replace("&label", LabelValeur)
        If Not _St = Nothing Then _St = _St.Replace("&libelle", LibelleLegende)
        ' Stat gets its own chance to fill the values it knows after the entry's placeholders are
        ' filled.
        _St = Stat.GetTexte(_St)
        If _St = Nothing Then _St = ""
        ' Replaced again so that an &categorie produced by Stat.GetTexte is also filled.
        _St = _St.Replace("&categorie", Categorie)
        _St = Fonctions.RemplaceFormat(_St)

        Return _St.Replace("|", vbCrLf)
    End Function

    ''' <summary>
    ''' Size of the entry's text plus the left, right, top and bottom margins; the marker width is
    ''' not counted. The sum is turned into a whole-pixel Size, so 53.4 wide text with margins 4 and
    ''' 6 gives 63.
    ''' </summary>
    Public Function MeSureString(ByVal g As Graphics, ByVal IsFirst As Boolean, ByVal IsLast As Boolean) As SizeF
        'MATNODE     PUCE    MARGE   TEXTE   MARGE
        Dim t As New StringFormat
        t.Alignment = StringAlignment.Near
        t.LineAlignment = StringAlignment.Center
        Dim _Texte = GetTexte(IsFirst, IsLast)
        Dim _t As SizeF = g.MeasureString(_Texte, mLeg.mT.F)
        Dim _S As Size = New Size(_t.Width + mLeg.mMargeGaucheDroite.X + mLeg.mMargeGaucheDroite.Y, _
                                  _t.Height + mLeg.mMargeHautBas.X + mLeg.mMargeHautBas.Y)
        t.Dispose()
        Return _S
    End Function

    Public mHeight As Int16
    Public mWidth As Int16
    Public LibelleLegende As String
    Public Categorie As String
    Public Index As Integer
    Public Var As MyVariable

    ''' <summary>
    ''' Draws the entry at PositionRelative, outside any row layout, and turns the text into a path
    ''' so it can be filled and outlined.
    ''' </summary>
    Public Sub DrawLibre(ByVal g As Graphics, ByVal Width As Int16, ByVal Height As Int16, ByVal IsFirst As Boolean, ByVal IsLast As Boolean)
        ' Undone at the end of the method, so later drawing on g is not shifted.
        g.TranslateTransform(PositionRelative.X, PositionRelative.Y)

        mHeight = Height
        mWidth = Width
        'MATNODE     PUCE    MARGE   TEXTE   MARGE
        Dim _R As New RectangleF(10, (Height - mLeg.mSizePuce.Height) / 2, mLeg.mSizePuce.Width, mLeg.mSizePuce.Height)
        DrawPuce(g, _R)

        Dim t As New StringFormat
        t.Alignment = StringAlignment.Near
        t.LineAlignment = StringAlignment.Center
        ' Text starts right after the marker and its left margin, but keeps the full Width, so it
        ' can run past the given cell.
        _R = New RectangleF(10 + mLeg.mSizePuce.Width + mLeg.mMargeGaucheDroite.X, 0, Width, Height)
        Dim _Texte = GetTexte(IsFirst, IsLast)
        ' The export font is used only to build the path and is swapped back to the drawing font
        ' below; both swaps are needed to leave mLeg.mT.F as it was.
        mLeg.mT.F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(mLeg.mT.F)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
        Dim _P As New Drawing2D.GraphicsPath
        _P.AddString(_Texte, mLeg.mT.F.FontFamily, mLeg.mT.F.Style, mLeg.mT.F.Size, _R, t)
        ' Fill goes first so the outline drawn next lies on top of it.
        mLeg.mT.BackTexte.Interieur.Draw(g, _P)
        mLeg.mT.BackTexte.Bord.Draw(g, _P, True)
        _P.Dispose()
        mLeg.mT.F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(mLeg.mT.F)
        t.Dispose()

        g.TranslateTransform(-PositionRelative.X, -PositionRelative.Y)
    End Sub

    ''' <summary>
    ''' Same marker and text layout as DrawLibre, placed at Left and Top instead of through a
    ''' transform, with text drawn by mLeg.mT.
    ''' </summary>
    Public Sub DrawLegende(ByVal g As Graphics, ByVal Left As Int16, ByVal Top As Int16, ByVal Width As Int16, ByVal Height As Int16, ByVal IsFirst As Boolean, ByVal IsLast As Boolean)
        'MATNODE     PUCE    MARGE   TEXTE   MARGE
        Dim _R As New RectangleF(Left + 10, Top + (Height - mLeg.mSizePuce.Height) / 2, mLeg.mSizePuce.Width, mLeg.mSizePuce.Height)
        mHeight = Height
        mWidth = Width
        DrawPuce(g, _R)

        Dim t As New StringFormat
        t.Alignment = StringAlignment.Near
        t.LineAlignment = StringAlignment.Center
        _R = New RectangleF(Left + 10 + mLeg.mSizePuce.Width + mLeg.mMargeGaucheDroite.X, Top, Width, Height)
        Dim _Texte = GetTexte(IsFirst, IsLast)
        ' mT is shared by the entries that use this mLeg, so its text is set just before each
        ' draw.
        mLeg.mT.Texte = _Texte
        mLeg.mT.DrawTexte(g, Rectangle.Round(_R), t)
        t.Dispose()
    End Sub


    ''' <summary>
    ''' Ignores any top offset: the marker and text are placed from y 0, so the caller must already
    ''' have moved g to the row.
    ''' </summary>
    Public Sub DrawHorizontale(ByVal g As Graphics, ByVal Left As Int16, ByVal Width As Int16, ByVal Height As Int16, ByVal IsFirst As Boolean, ByVal IsLast As Boolean)
        'MATNODE     PUCE    MARGE   TEXTE   MARGE
        Dim _R As New RectangleF(Left + 10, (Height - mLeg.mSizePuce.Height) / 2, mLeg.mSizePuce.Width, mLeg.mSizePuce.Height)
        mHeight = Height
        mWidth = Width
        DrawPuce(g, _R)

        Dim t As New StringFormat
        t.Alignment = StringAlignment.Near
        t.LineAlignment = StringAlignment.Center
        _R = New RectangleF(Left + 10 + mLeg.mSizePuce.Width + mLeg.mMargeGaucheDroite.X, 0, Width, Height)
        Dim _Texte = GetTexte(IsFirst, IsLast)
        mLeg.mT.Texte = _Texte
        mLeg.mT.DrawTexte(g, Rectangle.Round(_R), t)
        t.Dispose()
    End Sub

    ''' <summary>
    ''' Draws with the same layout as DrawLegende.
    ''' </summary>
    Public Sub DrawC3L2(ByVal g As Graphics, ByVal Left As Int16, ByVal Top As Int16, ByVal Width As Int16, ByVal Height As Int16, ByVal IsFirst As Boolean, ByVal IsLast As Boolean)
        'MATNODE     PUCE    MARGE   TEXTE   MARGE
        Dim _R As New RectangleF(Left + 10, Top + (Height - mLeg.mSizePuce.Height) / 2, mLeg.mSizePuce.Width, mLeg.mSizePuce.Height)
        mHeight = Height
        mWidth = Width
        DrawPuce(g, _R)

        Dim t As New StringFormat
        t.Alignment = StringAlignment.Near
        t.LineAlignment = StringAlignment.Center
        _R = New RectangleF(Left + 10 + mLeg.mSizePuce.Width + mLeg.mMargeGaucheDroite.X, Top, Width, Height)
        Dim _Texte = GetTexte(IsFirst, IsLast)
        mLeg.mT.Texte = _Texte
        mLeg.mT.DrawTexte(g, Rectangle.Round(_R), t)
        t.Dispose()
    End Sub

    ''' <summary>
    ''' Draws a swatch of a continuous scale: the marker fills the whole rectangle, and the label,
    ''' built from MacroTexte only, is optional.
    ''' </summary>
    Public Sub DrawContinueHorizontal(ByVal g As Graphics, ByVal Left As Int16, ByVal Top As Int16, ByVal Width As Int16, ByVal Height As Int16, ByVal IsText As Boolean, ByVal IsHorizontal As Boolean)
        Dim _R As New RectangleF(Left, Top, Width, Height)
        mHeight = Height
        mWidth = Width
        DrawPuceDegrade(g, _R)
        If IsText Then
            Dim t As New StringFormat
            t.Alignment = StringAlignment.Near
            t.LineAlignment = StringAlignment.Center
            Dim _Texte = GetTexte()
            Dim _S = g.MeasureString(_Texte, mLeg.mT.F)
            If IsHorizontal Then
                ' Horizontal scales centre the label on Left just above the swatch: Left 100, Top
                ' 50 and a 40 by 14 label give the box (80, 34, 40, 14).
                _R = New RectangleF(Left - _S.Width / 2, Top - _S.Height - 2, _S.Width, _S.Height)
            Else
                ' Vertical scales put the label to the right of the marker, as in the row layouts.
                _R = New RectangleF(Left + 10 + mLeg.mSizePuce.Width + mLeg.mMargeGaucheDroite.X, Top, _S.Width, Height)
            End If

            mLeg.mT.Texte = _Texte
            mLeg.mT.DrawTexte(g, Rectangle.Round(_R), t)
            t.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Explicit legend types pick their own drawer; any other type draws according to the parent
    ''' layer's type: an arrow for flows, a line for networks, otherwise a symbol or the normal box.
    ''' </summary>
    Public Sub DrawPuce(ByVal g As Graphics, ByVal R As RectangleF)
        Select Case mType
            Case MyLegends.TypeDeLegende.Couches
                DrawPuceCouche(g, R)
            Case MyLegends.TypeDeLegende.Icones
                DrawPuceIcone(g, R)
            Case MyLegends.TypeDeLegende.Diagrammes
                DrawPuceDiag(g, R)
            Case MyLegends.TypeDeLegende.Flux
                DrawPuceFlux(g, R)
            Case MyLegends.TypeDeLegende.Reseaux
                DrawPuceBord(g, R)
            Case Else
                ' DirectCast throws if oIL is not a MyCoucheFactory, and a Nothing oParent throws
                ' as well.
                Select Case DirectCast(oParent.oIL, MyCoucheFactory).TypeParent
                    Case Fonctions.TypeDeParent.Flux
                        DrawPuceFlux(g, R)
                    Case Fonctions.TypeDeParent.Reseau
                        DrawPuceBord(g, R)
                    Case Else
                        If Not IsSymbole Then
                            DrawPuceNormale(g, R)
                        Else
                            ' A symbol is drawn only when IsSymbole is set and mSymbole exists;
                            ' otherwise the normal box is used.
                            If Not mSymbole Is Nothing Then
                                DrawPuceSymbole(g, R)
                            Else
                                DrawPuceNormale(g, R)
                            End If
                        End If
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Fills the path with the background interior, then strokes its border on top.
    ''' </summary>
    Public Sub DrawPath(ByVal g As Graphics, ByVal P As Drawing2D.GraphicsPath)
        Dim _R = P.GetBounds
        mLeg.Back.Interieur.Draw(g, P)
        mLeg.Back.Bord.Draw(g, P, True)
    End Sub

    ''' <summary>
    ''' Fills the whole rectangle R with the background style, as the swatch of a continuous scale.
    ''' </summary>
    Public Sub DrawPuceDegrade(ByVal g As Graphics, ByVal R As RectangleF)
        If IsManquant Then mLeg.Back.GetProprietesFromBackground(BackManquant) : mLeg.Fleche.GetProprietesFromFleche(FlecheManquant)
        Dim P As New Drawing2D.GraphicsPath
        P.AddRectangle(R)
        P.CloseFigure()
        DrawPath(g, P)
        P.Dispose()
    End Sub

    Public Sub DrawPuceSymbole(ByVal g As Graphics, ByVal R As RectangleF)
        If mSymbole Is Nothing Then Exit Sub
        ' The symbol is drawn centred in the marker rectangle.
        mSymbole.Draw(g, R.X + R.Width / 2, R.Y + R.Height / 2)
    End Sub

    Public Sub DrawPuceFlux(ByVal g As Graphics, ByVal R As RectangleF)
        If IsManquant Then mLeg.Back.GetProprietesFromBackground(BackManquant) : mLeg.Fleche.GetProprietesFromFleche(FlecheManquant)
        ' The arrow runs from the left edge to the horizontal middle at mid-height, no thicker
        ' than R: for R (10, 9, 24, 12) it goes from (10, 15) to (22, 15).
        mLeg.Fleche.DrawFleche(g, Math.Min(mLeg.Fleche.Width, R.Height), New PointF() {New PointF(R.X, R.Y + R.Height / 2), _
                                                          New PointF(R.X + R.Width / 2, R.Y + R.Height / 2)})
    End Sub

    ''' <summary>
    ''' Network marker: a half-width line at mid-height in the border style.
    ''' </summary>
    Public Sub DrawPuceBord(ByVal g As Graphics, ByVal R As RectangleF)
        If IsManquant Then mLeg.Back.GetProprietesFromBackground(BackManquant)
        Dim _W = mLeg.Back.Bord.DWidth1
        ' The border width is capped at the marker height for this line only and restored after
        ' it, so mLeg's own width is unchanged.
        mLeg.Back.Bord.DWidth1 = Math.Min(mLeg.Back.Bord.DWidth1, R.Height)
        mLeg.Back.Bord.DrawLine(g, R.X, R.Y + R.Height / 2, R.X + R.Width / 2, R.Y + R.Height / 2)
        mLeg.Back.Bord.DWidth1 = _W
    End Sub

    ''' <summary>
    ''' Draws the box from mLeg.Back, then the interior's icon centred over it.
    ''' </summary>
    Public Sub DrawPuceNormale(ByVal g As Graphics, ByVal R As RectangleF)
        If IsManquant Then mLeg.Back.GetProprietesFromBackground(BackManquant) : mLeg.Fleche.GetProprietesFromFleche(FlecheManquant)
        mLeg.DrawPuce(g, mLeg.Back, Rectangle.Round(R))
        mLeg.Back.Interieur.mIcone.Draw(g, R.X + R.Width / 2, R.Y + R.Height / 2, mLeg.Back)
    End Sub

    ''' <summary>
    ''' Layer, icon and chart entries draw their own marker; nothing is drawn when the item is
    ''' Nothing.
    ''' </summary>
    Public Sub DrawPuceCouche(ByVal g As Graphics, ByVal R As RectangleF)
        If Not mCoucheItem Is Nothing Then mCoucheItem.DrawLegende(g, R)
    End Sub

    Public Sub DrawPuceIcone(ByVal g As Graphics, ByVal R As RectangleF)
        If Not mIcone Is Nothing Then mIcone.DrawLegende(g, R)
    End Sub

    Public Sub DrawPuceDiag(ByVal g As Graphics, ByVal R As RectangleF)
        If Not mGraph Is Nothing Then mGraph.DrawLegende(g, R)
    End Sub

    ''' <summary>
    ''' oParent is shared with the copy, not cloned, and the cloned layer item keeps the original
    ''' item's Parent. The styles, Stat, symbol, items and Var are cloned where set.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim nLeg As New MyLegend
        nLeg.Index = Index
        nLeg.oParent = oParent
        nLeg.mLeg = mLeg.Clone
        nLeg.mHeight = mHeight
        nLeg.mWidth = mWidth
        nLeg.LabelValeur = LabelValeur
        nLeg.Categorie = Categorie
        nLeg.LibelleLegende = LibelleLegende
        nLeg.MacroTexte = MacroTexte
        nLeg.FirstMacroTexte = FirstMacroTexte
        nLeg.LastMacroTexte = LastMacroTexte
        nLeg.PositionRelative = PositionRelative
        nLeg.IsTextePerso = IsTextePerso
        nLeg.TextePerso = TextePerso
        nLeg.TexteOrigine = TexteOrigine
        nLeg.IsManquant = IsManquant
        nLeg.BackManquant = BackManquant.Clone
        nLeg.FlecheManquant = FlecheManquant.Clone
        nLeg.ManquantTexte = ManquantTexte

        nLeg.LegendBounds = LegendBounds
        nLeg.mType = mType
        nLeg.Stat = Stat.Clone
        nLeg.IsSymbole = IsSymbole
        If Not mSymbole Is Nothing Then
            nLeg.mSymbole = mSymbole.Clone
        End If
        If Not mCoucheItem Is Nothing Then nLeg.mCoucheItem = mCoucheItem.Clone : nLeg.mCoucheItem.Parent = mCoucheItem.Parent
        If Not mIcone Is Nothing Then nLeg.mIcone = mIcone.Clone
        If Not mGraph Is Nothing Then nLeg.mGraph = mGraph.Clone
        If Not Var Is Nothing Then nLeg.Var = Var.Clone
        Return nLeg
    End Function
    ''' <summary>
    ''' Like Clone, except that PositionRelative keeps its default (0, 0) and BackManquant and
    ''' FlecheManquant are assigned directly instead of being cloned.
    ''' </summary>
    Public Function CloneSansPosition() As Object
        Dim nLeg As New MyLegend
        nLeg.Index = Index
        nLeg.mLeg = mLeg.Clone
        nLeg.oParent = oParent
        nLeg.mHeight = mHeight
        nLeg.mWidth = mWidth
        nLeg.LabelValeur = LabelValeur
        nLeg.Categorie = Categorie
        nLeg.LibelleLegende = LibelleLegende
        nLeg.MacroTexte = MacroTexte
        nLeg.FirstMacroTexte = FirstMacroTexte
        nLeg.LastMacroTexte = LastMacroTexte
        nLeg.IsTextePerso = IsTextePerso
        nLeg.TextePerso = TextePerso
        nLeg.TexteOrigine = TexteOrigine
        nLeg.IsManquant = IsManquant
        nLeg.BackManquant = BackManquant
        nLeg.FlecheManquant = FlecheManquant
        nLeg.ManquantTexte = ManquantTexte

        nLeg.LegendBounds = LegendBounds
        nLeg.mType = mType
        nLeg.Stat = Stat.Clone
        nLeg.IsSymbole = IsSymbole
        If Not mSymbole Is Nothing Then
            nLeg.mSymbole = mSymbole.Clone
        End If
        If Not mCoucheItem Is Nothing Then nLeg.mCoucheItem = mCoucheItem.Clone : nLeg.mCoucheItem.Parent = mCoucheItem.Parent
        If Not mIcone Is Nothing Then nLeg.mIcone = mIcone.Clone
        If Not mGraph Is Nothing Then nLeg.mGraph = mGraph.Clone
        If Not Var Is Nothing Then nLeg.Var = Var.Clone
        Return nLeg
    End Function

    ''' <summary>
    ''' Disposes the layer, chart and icon items when set, and Stat.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not mCoucheItem Is Nothing Then mCoucheItem.Dispose()
        If Not mGraph Is Nothing Then mGraph.Dispose()
        If Not mIcone Is Nothing Then mIcone.Dispose()
        Stat.Dispose()
    End Sub
End Class
''' <summary>
''' Title of a legend: its text style and template, where it sits relative to the legend frame, and
''' its last drawn size and position.
''' </summary>
Public Class MyTitreLegend
    Implements ICloneable
    ''' <summary>
    ''' Written to XML by name and read back with Enum.Parse, which throws on a name it does not
    ''' know.
    ''' </summary>
    Public Enum TitrePosition
        InHaut = 1
        InBas = 2
        OutHaut = 3
        OutBas = 4
        OnHaut = 5
        OnBas = 6
        InVerticalGauche = 7
        OutVerticalGauche = 8
    End Enum
    Public mTitrePos As TitrePosition = TitrePosition.InHaut
    Public mTexte As New MyTexte("Legende")
    Public PT As New PointF
    Public S As New SizeF
    Public ParentBounds As Rectangle
    ''' <summary>
    ''' Each child node is optional; a missing one leaves the current value in place.
    ''' </summary>
    Public Sub SetXML(ByVal It As XPathNodeIterator)
        Dim _It = It.Current.Select("Texte")
        If _It.MoveNext Then DirectCast(mTexte, MyXMLObjectFactory).SetXMLAll(_It)
        _It = It.Current.Select("MacroTexte")
        If _It.MoveNext Then mTexte.MacroTexte = _It.Current.Value
        _It = It.Current.Select("TypePosition")
        If _It.MoveNext Then mTitrePos = DirectCast(System.Enum.Parse(GetType(TitrePosition), _It.Current.Value), TitrePosition)
    End Sub
    ''' <summary>
    ''' Same as SetXML but skips MacroTexte, so applying a style keeps the title's wording.
    ''' </summary>
    Public Sub SetXMLStyle(ByVal It As XPathNodeIterator)
        Dim _It = It.Current.Select("Texte")
        If _It.MoveNext Then DirectCast(mTexte, MyXMLObjectFactory).SetXMLAll(_It)
        _It = It.Current.Select("TypePosition")
        If _It.MoveNext Then mTitrePos = DirectCast(System.Enum.Parse(GetType(TitrePosition), _It.Current.Value), TitrePosition)
    End Sub
    ''' <summary>
    ''' Writes a Titre element indented by Niveau tabs (Niveau 2 gives two), holding the text's XML
    ''' and the MacroTexte and TypePosition children that SetXML reads.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal Niveau As Integer) As String
        Dim _Sb As New StringBuilder
        Dim _Espace As String = "" : For i = 1 To Niveau : _Espace &= vbTab : Next : Dim _Espace2 As String = _Espace & vbTab
        If IsHeader Then _Sb.Append("<?xml version='1.0' encoding='UTF-8'?>") : _Sb.Append(vbCrLf) : _Sb.Append(vbCrLf)
        SetBaliseOuvre(_Sb, Niveau, "Titre")
        _Sb.Append(mTexte.GetXML(False, Niveau + 1, False))
        SetBalise(_Sb, Niveau + 1, "MacroTexte", GetXMLString(mTexte.MacroTexte))
        SetBalise(_Sb, Niveau + 1, "TypePosition", mTitrePos.ToString)
        SetBaliseFerme(_Sb, Niveau, "Titre")
        Return _Sb.ToString
    End Function
    ''' <summary>
    ''' Opens the title dialog on this title; on OK the dialog's title settings are copied back and
    ''' True is returned. The form is closed and disposed in both branches.
    ''' </summary>
    Public Function SetProprietes() As Boolean
        Dim _F As New LegendesTitreProprietes(Me)
        If _F.ShowDialog = DialogResult.OK Then
            GetProprietesFromObjets(_F.mTitre)
            _F.Close()
            _F.Dispose()
            Return True
        Else
            _F.Close()
            _F.Dispose()
            Return False
        End If
    End Function
    ''' <summary>
    ''' Copies the text style, template, position and frame bounds from R, while S and PT keep their
    ''' own values.
    ''' </summary>
    Public Sub GetProprietesFromObjets(ByRef R As MyTitreLegend)
        mTexte.GetProprietesFrom(R.mTexte, False)
        mTexte.MacroTexte = R.mTexte.MacroTexte
        mTitrePos = R.mTitrePos
        S = S
        PT = PT
        ParentBounds = R.ParentBounds
    End Sub
    ''' <summary>
    ''' The text is cloned; the point, size and rectangle are structures and are copied by value.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim n As New MyTitreLegend
        n.mTexte = mTexte.Clone
        n.mTitrePos = mTitrePos
        n.S = S
        n.PT = PT
        n.ParentBounds = ParentBounds
        Return n
    End Function

    ''' <summary>
    ''' Draws the title for the legend frame R: centred inside, outside or on its top or bottom
    ''' edge, or turned along its left edge, as mTitrePos says. S keeps the title's size (the
    ''' legend's layout reads it), PT where it was drawn and ParentBounds the frame.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal R As Rectangle)
        ParentBounds = R
        ' The text is rebuilt from its template on each draw; when it comes out empty nothing is
        ' drawn and S and PT keep their earlier values.
        mTexte.Texte = mTexte.GetTexte(mTexte.MacroTexte)
        If mTexte.Texte = "" Then Exit Sub
        S = mTexte.GetSize(g)
        ' Rounded up so the text box never cuts the measured text.
        Dim W As Integer = CInt(Math.Ceiling(S.Width))
        Dim H As Integer = CInt(Math.Ceiling(S.Height))
        ' Centred on the frame with integer division: a frame at X 0 with width 200 and a title 61
        ' wide gives X 69.
        Dim X As Integer = R.X + (R.Width - W) \ 2
        Dim Y As Integer
        Select Case mTitrePos
            Case TitrePosition.InBas : Y = R.Bottom - H - 5
            Case TitrePosition.OutHaut : Y = R.Y - H - 5
            Case TitrePosition.OutBas : Y = R.Bottom + 5
            ' On-edge positions straddle the line: frame top 100 and height 20 give Y 90.
            Case TitrePosition.OnHaut : Y = R.Y - H \ 2
            Case TitrePosition.OnBas : Y = R.Bottom - H \ 2
            Case TitrePosition.InVerticalGauche, TitrePosition.OutVerticalGauche
                ' Read from bottom to top, along the left edge.
                X = If(mTitrePos = TitrePosition.InVerticalGauche, R.X + 5, R.X - H - 5)
                ' Y is the bottom of the turned text, centring it on the frame: frame Y 0, height
                ' 200 and width 60 give Y 130, so the text spans 70 to 130.
                Y = R.Y + (R.Height + W) \ 2
                PT = New PointF(X, Y)
                ' The saved state undoes the translation and rotation, so later drawing on g is
                ' not turned.
                Dim Gs As Drawing2D.GraphicsState = g.Save()
                g.TranslateTransform(X, Y)
                g.RotateTransform(-90)
                mTexte.DrawTexte(g, New Rectangle(0, 0, W, H))
                g.Restore(Gs)
                Exit Sub
            ' InHaut and any other value put the title 5 px inside the top edge.
            Case Else : Y = R.Y + 5
        End Select
        PT = New PointF(X, Y)
        mTexte.DrawTexte(g, New Rectangle(X, Y, W, H))
    End Sub
End Class
End Namespace
