' Defines one legend entry (part of a partial class) and the title of a legend. An entry works out
' its text in a fixed priority order: custom text, then missing-value text, then category, then a
' macro template whose placeholders are filled in. Its drawing methods place a swatch 10 pixels in
' from the left, centre it vertically, and draw the text to its right. DrawPuce picks how the
' swatch is drawn from the entry's layer type, and the text style is shared through mLeg. The
' title class reads and writes its XML, copies properties back from an editing dialog, and clones
' itself.
Imports SELRAZO.Carte.Couches.Diagrammes
Imports System.Xml.XPath
Imports System.Runtime.Serialization
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Serialisation
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Couches.Icones
Imports SELRAZO.Carte.Couches.Cercles
Imports System.Xml
Imports System.Text
Imports SELRAZO.Carte.Formes.Proprietes
Imports SELRAZO.Config
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Graph
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports SELRAZO.Carte.Base.Variables

Namespace Legendes
    <Serializable()> Partial Public Class MyLegend
        Implements ICloneable, IDisposable, ISerializable

        ''' <summary>
        ''' Holds the swatch background, border, margins, swatch size and text style that every
        ''' drawing and measuring method here reads. It starts from the legend settings in the map
        ''' configuration.
        ''' </summary>
        Public mLeg As New Global.SELRAZO.Graph.MyLegend(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.Legende)
        ''' <summary>
        ''' These layer objects are drawn by the matching DrawPuce* method. When one is Nothing, its
        ''' swatch draws nothing.
        ''' </summary>
        Public mReseau As MyReseau
        Public mFlu As MyFlu
        Public mPoly As MyPolygone
        Public mPoint As MyVille
        Public mCercle As MyCercle
        ''' <summary>
        ''' Used only when IsManquant is set: its properties are copied into mLeg.mBack before the
        ''' swatch is drawn.
        ''' </summary>
        Public BackManquant As New MyPathBackground(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.BackMissing)

        ''' <summary>
        ''' Left out of serialization by both attributes. When set, GetTexte(St) overwrites
        ''' LabelValeur with Var.Label, or with Var.Nom if the label is empty.
        ''' </summary>
        <NonSerialized(), NonSerialisable()> Public Var As MyVariable

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Custom text wins only when both its flag is set and it is non-empty; missing-value text
        ''' and category come next. VB compares a string with Nothing as if it were "", so an empty
        ''' MacroTexte also returns Nothing. The first and last entries of a legend use their own
        ''' template when one is given, for example FirstMacroTexte "&lt; &amp;label" on the top
        ''' entry. Otherwise MacroTexte is used.
        ''' </summary>
        Public Function GetTexte(ByVal IsFirst As Boolean, ByVal IsLast As Boolean) As String
            If IsTextePerso And TextePerso <> "" Then Return TextePerso
            If IsManquant Then Return ManquantTexte
            If Categorie <> "" Then Return Categorie
            If MacroTexte = Nothing Then Return Nothing
            If IsFirst And FirstMacroTexte <> "" Then Return GetTexte(FirstMacroTexte).Replace("|", vbCrLf)
            If IsLast And LastMacroTexte <> "" Then Return GetTexte(LastMacroTexte).Replace("|", vbCrLf)
            Return GetTexte().Replace("|", vbCrLf)
        End Function
        Public Function GetTexteOrigine() As String
            Return TexteOrigine
        End Function
        ''' <summary>
        ''' Follows the same priority as the positional overload but always expands MacroTexte. A
        ''' Nothing result from the expansion becomes "", so callers such as DrawContinueHorizontal
        ''' never get Nothing from this step.
        ''' </summary>
        Public Function GetTexte() As String
            If IsTextePerso And TextePerso <> "" Then Return TextePerso
            If IsManquant Then Return ManquantTexte
            If Categorie <> "" Then Return Categorie
            If MacroTexte = Nothing Then Return Nothing
            Dim St As String = MacroTexte
            St = GetTexte(St)
            If St = Nothing Then St = ""
            Return St.Replace("|", vbCrLf)
        End Function
        ''' <summary>
        ''' Placeholders are replaced in a fixed order: &amp;label, &amp;libelle, then
        ''' Stat.GetTexte, then &amp;categorie, then Fonctions.RemplaceFormat, and finally "|"
        ''' becomes a line break. For example, "&amp;label|&amp;categorie" with Var.Label
        ''' "Population" and Categorie "A" gives "Population", a line break, then "A", provided Stat
        ''' and RemplaceFormat leave those words unchanged.
        ''' </summary>
        Public Function GetTexte(ByVal St As String) As String
            If IsTextePerso And TextePerso <> "" Then Return TextePerso
            If IsManquant Then Return ManquantTexte.Replace("|", vbCrLf)
            ' Both Nothing and "" end here, because VB string comparison treats them alike.
            If St = Nothing Then Return ""
            Dim S As String = St
            If Var IsNot Nothing Then
                If Var.Label <> "" Then
                    LabelValeur = Var.Label
                Else
                    LabelValeur = Var.Nom
                End If
            End If
            If S <> Nothing Then S = S.Replace("&label", LabelValeur)
            If S <> Nothing Then S = S.Replace("&libelle", LibelleLegende)
            ' Stat can return Nothing, so the next line turns that back into "" before more
            ' Replace calls.
            S = Stat.GetTexte(S)
            If S = Nothing Then S = ""
            S = S.Replace("&categorie", Categorie)
            S = Fonctions.RemplaceFormat(S)
            Return S.Replace("|", vbCrLf)
        End Function

        ''' <summary>
        ''' Returns the size of the text alone plus margins: both horizontal margins are added to
        ''' the width and both vertical margins to the height. For example, text 80 wide with
        ''' margins 5 and 5 measures 90. The swatch width is not included. The value passes through
        ''' Size, so it comes back as whole numbers.
        ''' </summary>
        Public Function MeSureString(ByVal g As Graphics, ByVal IsFirst As Boolean, ByVal IsLast As Boolean) As SizeF
            Dim stF As New StringFormat
            stF.Alignment = StringAlignment.Near
            stF.LineAlignment = StringAlignment.Center
            Dim St As String = GetTexte(IsFirst, IsLast)
            Dim T As SizeF = g.MeasureString(St, mLeg.mT.F)
            T = New Size(T.Width + mLeg.mMargeGaucheDroite.X + mLeg.mMargeGaucheDroite.Y, T.Height + mLeg.mMargeHautBas.X + mLeg.mMargeHautBas.Y)
            stF.Dispose()
            Return T
        End Function


        ''' <summary>
        ''' Draws relative to PositionRelative by shifting the origin first; the shift is undone at
        ''' the end so the caller's transform is left as it was. The swatch is centred vertically:
        ''' Height 40 and swatch height 16 put it at y 12. The text is turned into a GraphicsPath,
        ''' filled with BackTexte.Back and then outlined with Bord.
        ''' </summary>
        Public Sub DrawLibre(ByVal g As Graphics, ByVal Width As Short, ByVal Height As Short, ByVal IsFirst As Boolean, ByVal IsLast As Boolean)
            g.TranslateTransform(PositionRelative.X, PositionRelative.Y)
            mHeight = Height
            mWidth = Width
            Dim R As New RectangleF(10, (Height - mLeg.mSizePuce.Height) / 2, mLeg.mSizePuce.Width, mLeg.mSizePuce.Height)
            DrawPuce(g, R)
            Dim stF As New StringFormat
            stF.Alignment = StringAlignment.Near
            stF.LineAlignment = StringAlignment.Center
            R = New RectangleF(10 + mLeg.mSizePuce.Width + mLeg.mMargeGaucheDroite.X, 0, Width, Height)
            Dim St As String = GetTexte(IsFirst, IsLast)
            ' The font is switched to the export font only while the path is built. It is switched
            ' back to the drawing font afterwards, because mLeg.mT.F is shared with MeSureString
            ' and the other Draw methods.
            mLeg.mT.F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(mLeg.mT.F)
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.TextRenderingHint = TextRenderingHint.AntiAliasGridFit
            Dim GP As New GraphicsPath
            GP.AddString(St, mLeg.mT.F.FontFamily, mLeg.mT.F.Style, mLeg.mT.F.Size, R, stF)
            ' The fill is drawn before the border, so the outline stays visible on top of it.
            mLeg.mT.BackTexte.Back.Draw(g, GP)
            mLeg.mT.BackTexte.Bord.Draw(g, GP, True)
            GP.Dispose()
            mLeg.mT.F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(mLeg.mT.F)
            stF.Dispose()
            g.TranslateTransform(-PositionRelative.X, -PositionRelative.Y)
        End Sub

        ''' <summary>
        ''' Same layout as DrawLibre, but the offset comes from Left and Top instead of a transform,
        ''' and the text goes through mLeg.mT.DrawTexte. For example, Left 0, Top 30, Height 20 and
        ''' a 12×12 swatch put the swatch at (10, 34). mLeg.mT.Texte keeps this entry's text after
        ''' the call.
        ''' </summary>
        Public Sub DrawLegende(ByVal g As Graphics, ByVal Left As Short, ByVal Top As Short, ByVal Width As Short, ByVal Height As Short, ByVal IsFirst As Boolean, ByVal IsLast As Boolean)
            Dim R As New RectangleF(Left + 10, Top + (Height - mLeg.mSizePuce.Height) / 2, mLeg.mSizePuce.Width, mLeg.mSizePuce.Height)
            mHeight = Height
            mWidth = Width
            DrawPuce(g, R)
            Dim stF As New StringFormat
            stF.Alignment = StringAlignment.Near
            stF.LineAlignment = StringAlignment.Center
            R = New RectangleF(Left + 10 + mLeg.mSizePuce.Width + mLeg.mMargeGaucheDroite.X, Top, Width, Height)
            Dim St As String = GetTexte(IsFirst, IsLast)
            mLeg.mT.Texte = St
            mLeg.mT.DrawTexte(g, Rectangle.Round(R), stF)
            stF.Dispose()
        End Sub
        ''' <summary>
        ''' Like DrawLegende, but the vertical position is always measured from y 0, so only Height
        ''' and the caller's transform decide where the row sits.
        ''' </summary>
        Public Sub DrawHorizontale(ByVal g As Graphics, ByVal Left As Short, ByVal Width As Short, ByVal Height As Short, ByVal IsFirst As Boolean, ByVal IsLast As Boolean)
            Dim R As New RectangleF(Left + 10, (Height - mLeg.mSizePuce.Height) / 2, mLeg.mSizePuce.Width, mLeg.mSizePuce.Height)
            mHeight = Height
            mWidth = Width
            DrawPuce(g, R)
            Dim stF As New StringFormat
            stF.Alignment = StringAlignment.Near
            stF.LineAlignment = StringAlignment.Center
            R = New RectangleF(Left + 10 + mLeg.mSizePuce.Width + mLeg.mMargeGaucheDroite.X, 0, Width, Height)
            Dim St As String = GetTexte(IsFirst, IsLast)
            mLeg.mT.Texte = St
            mLeg.mT.DrawTexte(g, Rectangle.Round(R), stF)
            stF.Dispose()
        End Sub

        ''' <summary>
        ''' Computes exactly what DrawLegende computes, with Left and Top both applied.
        ''' </summary>
        Public Sub DrawC3L2(ByVal g As Graphics, ByVal Left As Short, ByVal Top As Short, ByVal Width As Short, ByVal Height As Short, ByVal IsFirst As Boolean, ByVal IsLast As Boolean)
            Dim R As New RectangleF(Left + 10, Top + (Height - mLeg.mSizePuce.Height) / 2, mLeg.mSizePuce.Width, mLeg.mSizePuce.Height)
            mHeight = Height
            mWidth = Width
            DrawPuce(g, R)
            Dim stF As New StringFormat
            stF.Alignment = StringAlignment.Near
            stF.LineAlignment = StringAlignment.Center
            R = New RectangleF(Left + 10 + mLeg.mSizePuce.Width + mLeg.mMargeGaucheDroite.X, Top, Width, Height)
            Dim St As String = GetTexte(IsFirst, IsLast)
            mLeg.mT.Texte = St
            mLeg.mT.DrawTexte(g, Rectangle.Round(R), stF)
            stF.Dispose()
        End Sub

        ''' <summary>
        ''' Fills the whole rectangle with a plain rectangle swatch; the layer-specific DrawPuce is
        ''' not used. The text uses GetTexte(), so first and last templates do not apply. When
        ''' horizontal, the label is centred on Left and sits 2 pixels above Top. For example, Left
        ''' 100, Top 50 and text 40×14 give the rectangle (80, 34, 40, 14).
        ''' </summary>
        Public Sub DrawContinueHorizontal(ByVal g As Graphics, ByVal Left As Short, ByVal Top As Short, ByVal Width As Short, ByVal Height As Short, ByVal IsText As Boolean, ByVal IsHorizontal As Boolean)
            Dim R As New RectangleF(Left, Top, Width, Height)
            mHeight = Height
            mWidth = Width
            DrawPuceDegrade(g, R)
            If IsText Then
                Dim stF As New StringFormat
                stF.Alignment = StringAlignment.Near
                stF.LineAlignment = StringAlignment.Center
                Dim St As String = GetTexte()
                Dim S As SizeF = g.MeasureString(St, mLeg.mT.F)
                If IsHorizontal Then
                    R = New RectangleF(Left - S.Width / 2, Top - S.Height - 2, S.Width, S.Height)
                Else
                    R = New RectangleF(Left + 10 + mLeg.mSizePuce.Width + mLeg.mMargeGaucheDroite.X, Top, S.Width, Height)
                End If
                mLeg.mT.Texte = St
                mLeg.mT.DrawTexte(g, Rectangle.Round(R), stF)
                stF.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Each layer type uses its own layer object. Any other type draws the symbol only when
        ''' IsSymbole is set and mSymbole exists, and falls back to the normal swatch otherwise.
        ''' </summary>
        Public Sub DrawPuce(ByVal g As Graphics, ByVal R As RectangleF)
            Select Case mType
                Case MyLegends.TypeDeLegende.Reseaux : DrawPuceReseau(g, R)
                Case MyLegends.TypeDeLegende.Flux : DrawPuceFlu(g, R)
                Case MyLegends.TypeDeLegende.Polygones : DrawPucePolygone(g, R)
                Case MyLegends.TypeDeLegende.Villes : DrawPucePoint(g, R)
                Case MyLegends.TypeDeLegende.Icones : DrawPuceIcone(g, R)
                Case MyLegends.TypeDeLegende.Diagrammes : DrawPuceDiag(g, R)
                Case MyLegends.TypeDeLegende.Cercles : DrawPuceCercle(g, R)
                Case Else
                    If IsSymbole = False Then
                        DrawPuceNormale(g, R)
                    Else
                        If mSymbole IsNot Nothing Then
                            DrawPuceSymbole(g, R)
                        Else
                            DrawPuceNormale(g, R)
                        End If
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Fills the path with mLeg.Back first, then draws mLeg.Bord over it.
        ''' </summary>
        Public Sub DrawPath(ByVal g As Graphics, ByVal P As GraphicsPath)
            Dim R As RectangleF = P.GetBounds
            mLeg.Back.Draw(g, P)
            mLeg.Bord.Draw(g, P, True)
        End Sub


        ''' <summary>
        ''' The copy from BackManquant into mLeg.mBack is not undone, so later draws of this entry
        ''' keep the missing-value look.
        ''' </summary>
        Public Sub DrawPuceDegrade(ByVal g As Graphics, ByVal R As RectangleF)
            If IsManquant Then mLeg.mBack.GetProprietesFromBackground(BackManquant)
            Dim P As New GraphicsPath
            P.AddRectangle(R)
            P.CloseFigure()
            DrawPath(g, P)
            P.Dispose()
        End Sub

        ''' <summary>
        ''' The symbol is drawn at the centre of R, not from its corner.
        ''' </summary>
        Public Sub DrawPuceSymbole(ByVal g As Graphics, ByVal R As RectangleF)
            If mSymbole IsNot Nothing Then
                mSymbole.Draw(g, R.X + R.Width / 2, R.Y + R.Height / 2)
            End If
        End Sub
        ''' <summary>
        ''' Draws the swatch from mLeg.mBack, then the icon of mLeg.Back centred on the same point,
        ''' on top of it. A missing entry first takes BackManquant's properties, as in
        ''' DrawPuceDegrade.
        ''' </summary>
        Public Sub DrawPuceNormale(ByVal g As Graphics, ByVal R As RectangleF)
            If IsManquant Then mLeg.mBack.GetProprietesFromBackground(BackManquant)
            mLeg.DrawPuce(g, mLeg.mBack, Rectangle.Round(R))
            mLeg.Back.mIcone.Draw(g, R.X + R.Width / 2, R.Y + R.Height / 2, mLeg.mBack)
        End Sub
        ''' <summary>
        ''' The polygon, circle, point and icon swatches all hand R to the layer object's
        ''' DrawLegende, and each draws nothing when that object is Nothing.
        ''' </summary>
        Public Sub DrawPucePolygone(ByVal g As Graphics, ByVal R As RectangleF)
            If mPoly IsNot Nothing Then
                mPoly.DrawLegende(g, R)
            End If
        End Sub
        Public Sub DrawPuceCercle(ByVal g As Graphics, ByVal R As RectangleF)
            If mCercle IsNot Nothing Then
                mCercle.DrawLegende(g, R)
            End If
        End Sub
        Public Sub DrawPucePoint(ByVal g As Graphics, ByVal R As RectangleF)
            If mPoint IsNot Nothing Then
                mPoint.DrawLegende(g, R)
            End If
        End Sub
        Public Sub DrawPuceIcone(ByVal g As Graphics, ByVal R As RectangleF)
            If mIcone IsNot Nothing Then
                mIcone.DrawLegende(g, R)
            End If
        End Sub
        Public Sub DrawPuceDiag(ByVal g As Graphics, ByVal R As RectangleF)
            If mGraph IsNot Nothing Then mGraph.DrawLegende(g, R)
        End Sub

        ''' <summary>
        ''' mLeg, BackManquant, Stat, Var and each non-null layer object are copied through their
        ''' own Clone. After cloning, oP, oVs and oC are set back to the original's references, so
        ''' the copy and the original point to the same objects there. Stat is cloned without a null
        ''' check, so it must be set.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Leg As New MyLegend
            Leg.Index = Index
            Leg.mLeg = mLeg.Clone
            Leg.mHeight = mHeight
            Leg.mWidth = mWidth
            Leg.LabelValeur = LabelValeur
            Leg.Categorie = Categorie
            Leg.LibelleLegende = LibelleLegende
            Leg.MacroTexte = MacroTexte
            Leg.FirstMacroTexte = FirstMacroTexte
            Leg.LastMacroTexte = LastMacroTexte
            Leg.PositionRelative = PositionRelative
            Leg.IsTextePerso = IsTextePerso
            Leg.TextePerso = TextePerso
            Leg.TexteOrigine = TexteOrigine
            Leg.IsManquant = IsManquant
            Leg.BackManquant = BackManquant.Clone
            Leg.ManquantTexte = ManquantTexte
            Leg.LegendBounds = LegendBounds
            Leg.mType = mType
            Leg.Stat = Me.Stat.Clone
            Leg.IsSymbole = IsSymbole
            If mSymbole IsNot Nothing Then Leg.mSymbole = mSymbole.Clone
            If mReseau IsNot Nothing Then Leg.mReseau = mReseau.Clone
            If mFlu IsNot Nothing Then Leg.mFlu = mFlu.Clone
            If mPoly IsNot Nothing Then
                Leg.mPoly = mPoly.Clone
                Leg.mPoly.oP = mPoly.oP
            End If
            If mCercle IsNot Nothing Then
                Leg.mCercle = mCercle.Clone
                Leg.mCercle.oP = mCercle.oP
            End If
            If mPoint IsNot Nothing Then
                Leg.mPoint = mPoint.Clone
                Leg.mPoint.oVs = mPoint.oVs
            End If
            If mIcone IsNot Nothing Then Leg.mIcone = mIcone.Clone
            If mGraph IsNot Nothing Then
                Leg.mGraph = mGraph.Clone
                Leg.mGraph.oC = mGraph.oC
            End If
            If Var IsNot Nothing Then Leg.Var = Var.Clone
            Return Leg
        End Function
        ''' <summary>
        ''' Copies the same members as Clone except PositionRelative, which stays at whatever a new
        ''' instance holds.
        ''' </summary>
        Public Function CloneSansPosition() As Object
            Dim Leg As New MyLegend
            Leg.Index = Index
            Leg.mLeg = mLeg.Clone
            Leg.mHeight = mHeight
            Leg.mWidth = mWidth
            Leg.LabelValeur = LabelValeur
            Leg.Categorie = Categorie
            Leg.LibelleLegende = LibelleLegende
            Leg.MacroTexte = MacroTexte
            Leg.FirstMacroTexte = FirstMacroTexte
            Leg.LastMacroTexte = LastMacroTexte
            Leg.IsTextePerso = IsTextePerso
            Leg.TextePerso = TextePerso
            Leg.TexteOrigine = TexteOrigine
            Leg.IsManquant = IsManquant
            Leg.BackManquant = BackManquant.Clone
            Leg.ManquantTexte = ManquantTexte
            Leg.LegendBounds = LegendBounds
            Leg.mType = mType
            Leg.Stat = Me.Stat.Clone
            Leg.IsSymbole = IsSymbole
            If mSymbole IsNot Nothing Then Leg.mSymbole = mSymbole.Clone
            If mReseau IsNot Nothing Then Leg.mReseau = mReseau.Clone
            If mFlu IsNot Nothing Then Leg.mFlu = mFlu.Clone
            If mPoly IsNot Nothing Then
                Leg.mPoly = mPoly.Clone
                Leg.mPoly.oP = mPoly.oP
            End If
            If mCercle IsNot Nothing Then
                Leg.mCercle = mCercle.Clone
                Leg.mCercle.oP = mCercle.oP
            End If
            If mPoint IsNot Nothing Then
                Leg.mPoint = mPoint.Clone
                Leg.mPoint.oVs = mPoint.oVs
            End If
            If mIcone IsNot Nothing Then Leg.mIcone = mIcone.Clone
            If mGraph IsNot Nothing Then
                Leg.mGraph = mGraph.Clone
                Leg.mGraph.oC = mGraph.oC
            End If
            If Var IsNot Nothing Then Leg.Var = Var.Clone
            Return Leg
        End Function
        ''' <summary>
        ''' Disposes each non-null layer object and Stat; mSymbole, Var, mLeg and BackManquant are
        ''' not disposed here. Stat is called without a null check.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            If mReseau IsNot Nothing Then mReseau.Dispose()
            If mFlu IsNot Nothing Then mFlu.Dispose()
            If mPoly IsNot Nothing Then mPoly.Dispose()
            If mCercle IsNot Nothing Then mCercle.Dispose()
            If mPoint IsNot Nothing Then mPoint.Dispose()
            If mGraph IsNot Nothing Then mGraph.Dispose()
            If mIcone IsNot Nothing Then mIcone.Dispose()
            Stat.Dispose()
        End Sub

#Region "Sérialisation"
        ''' <summary>
        ''' Chains to the parameterless constructor so the field initialisers run, then
        ''' MySerialiseur.SetValues fills the fields from info.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()
            MySerialiseur.SetValues(Me, info)
        End Sub
        ''' <summary>
        ''' Writing goes through MySerialiseur.GetValues, which pairs with the SetValues call in the
        ''' deserialization constructor.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info)
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Contient les données concernant le titre des légendes
    ''' </summary>
    <Serializable()> Public Class MyTitreLegend
        Implements ICloneable, ISerializable

        ''' <summary>
        ''' The title starts at InHaut with the text "Legende". PT, S and ParentBounds are copied by
        ''' Clone but are not written by GetXML.
        ''' </summary>
        Public mTitrePos As TitrePosition = TitrePosition.InHaut
        Public mTexte As New MyTexte("Legende")
        Public PT As New PointF
        Public S As New SizeF
        Public ParentBounds As Rectangle

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Reads the Texte, MacroTexte and TypePosition child elements; any that is missing leaves
        ''' the current value in place. TypePosition is parsed by name (a numeric string is also
        ''' accepted), and a name that is not in the enum makes Enum.Parse throw.
        ''' </summary>
        Public Sub SetXML(ByVal It As XPathNodeIterator)
            Dim It2 As XPathNodeIterator
            It2 = It.Current.Select("Texte")
            If It2.MoveNext Then
                mTexte.SetXML(It2)
            End If
            It2 = It.Current.Select("MacroTexte")
            If It2.MoveNext Then
                mTexte.MacroTexte = It2.Current.Value
            End If
            It2 = It.Current.Select("TypePosition")
            If It2.MoveNext Then
                mTitrePos = CInt([Enum].Parse(GetType(TitrePosition), It2.Current.Value))
            End If
        End Sub
        ''' <summary>
        ''' Same as SetXML but never reads MacroTexte, so applying a style keeps the title's own
        ''' macro text.
        ''' </summary>
        Public Sub SetXMLStyle(ByVal It As XPathNodeIterator)
            Dim It2 As XPathNodeIterator
            It2 = It.Current.Select("Texte")
            If It2.MoveNext Then
                mTexte.SetXML(It2)
            End If
            It2 = It.Current.Select("TypePosition")
            If It2.MoveNext Then
                mTitrePos = CInt([Enum].Parse(GetType(TitrePosition), It2.Current.Value))
            End If
        End Sub

        ''' <summary>
        ''' With IsHeader, an XML declaration and two blank lines come first. The Titre element is
        ''' written at depth Niveau, with Texte, MacroTexte and TypePosition one level deeper.
        ''' TypePosition is written as the enum name, which SetXML parses back.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal Niveau As Integer) As String
            Dim S As New StringBuilder
            Dim T As String = ""
            For i As Integer = 1 To Niveau
                T &= vbTab
            Next
            Dim U As String = T & vbTab
            If IsHeader Then
                S.Append("<?xml version='1.0' encoding='UTF-8'?>")
                S.Append(vbCrLf)
                S.Append(vbCrLf)
            End If
            MyXML.SetBaliseOuvre(S, Niveau, "Titre")
            S.Append(mTexte.GetXML(False, Niveau + 1, False))
            MyXML.SetBalise(S, Niveau + 1, "MacroTexte", MyXML.GetXMLString(mTexte.MacroTexte))
            MyXML.SetBalise(S, Niveau + 1, "TypePosition", mTitrePos.ToString)
            MyXML.SetBaliseFerme(S, Niveau, "Titre")
            Return S.ToString
        End Function

        ''' <summary>
        ''' Edits a copy in the dialog and copies it back only on OK. The return value tells the
        ''' caller whether anything changed, and the dialog is closed and disposed on both paths.
        ''' </summary>
        Public Function SetProprietes() As Boolean
            Dim T As New LegendesTitreProprietes(Me)
            If T.ShowDialog = Windows.Forms.DialogResult.OK Then
                GetProprietesFromObjets(T.mTitre)
                T.Close()
                T.Dispose()
                Return True
            Else
                T.Close()
                T.Dispose()
                Return False
            End If
        End Function
        ''' <summary>
        ''' Copies the text style, macro text, position and ParentBounds from R; this object's own S
        ''' and PT are kept.
        ''' </summary>
        Public Sub GetProprietesFromObjets(ByRef R As MyTitreLegend)
            Me.mTexte.GetProprietesFrom(R.mTexte, False)
            mTexte.MacroTexte = R.mTexte.MacroTexte
            Me.mTitrePos = R.mTitrePos
            S = S
            PT = PT
            ParentBounds = R.ParentBounds
        End Sub
        ''' <summary>
        ''' mTexte is cloned; the position, size, point and bounds are value types, so plain
        ''' assignment copies them.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim T As New MyTitreLegend
            T.mTexte = mTexte.Clone
            T.mTitrePos = mTitrePos
            T.S = S
            T.PT = PT
            T.ParentBounds = ParentBounds
            Return T
        End Function
        ''' <summary>
        ''' There is no member with value 0, so an unset TitrePosition matches no name. GetXML
        ''' stores these names as text, so renaming a member stops saved titles from parsing.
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

#Region "Sérialisation"
        ''' <summary>
        ''' Chains to the parameterless constructor so mTexte exists, then MySerialiseur.SetValues
        ''' fills the fields from info.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()
            MySerialiseur.SetValues(Me, info)
        End Sub
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info)
        End Sub

#End Region

    End Class

End Namespace
