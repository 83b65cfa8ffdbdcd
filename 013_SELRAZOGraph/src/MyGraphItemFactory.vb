' Base for every graph element. It holds the item's two logical corner points, its group number,
' its visibility and its background. It also holds the layout rectangles, scale and axis range
' that the owning graph assigns before drawing. The coordinate functions turn logical values into
' pixels inside the centre area, and back again, using Unite, Min and Max, so those must be set
' before any drawing or hit test. Subclasses supply drawing, cloning and XML. This class adds a
' property dialog per item type, a small preview bitmap, clipping helpers for the margins, and a
' binary record that WriteBytes writes and GetFromBytes reads back in the same order.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config.Formats.MSH
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Xml.XPath

<Serializable()> Partial Public MustInherit Class MyGraphItemFactory
    Implements IGraphItem


#Region "Interface IGraphItem"
    ''' <summary>
    ''' Layout rectangles of the graph, title, left, bottom and centre areas. They are only stored
    ''' here and are not serialized, so the owning graph must assign them again before the
    ''' coordinate and clipping helpers give sensible results.
    ''' </summary>
    <NonSerialized()> Private mRectGraph As RectangleF
    <NonSerialized()> Private mRectTitre As RectangleF
    <NonSerialized()> Private mRectGauche As RectangleF
    <NonSerialized()> Private mRectBas As RectangleF
    <NonSerialized()> Private mRectCentre As RectangleF
    <NonSerialized()> Private mRectVrai As RectangleF

    'Rectangle de la fenetre à l'intérieur duquel dessiner
    <NonSerialized()> Private mRect As Rectangle
    ''' <summary>
    ''' Print scale factor. Like the other NonSerialized fields, it is lost when the item is
    ''' serialized and must be set again afterwards.
    ''' </summary>
    <NonSerialized()> Private mRapportImpression As Single
    'Unite graphique (par rapport à l'ecran)
    <NonSerialized()> Private mUnite As PointF
    'Valeurs mini visibles sur l'axe
    <NonSerialized()> Private mMin As PointF
    'Valeurs maxi visibles sur l'axe
    <NonSerialized()> Private mMax As PointF
    ''' <summary>
    ''' Ratio between window pixels and graph pixels. IsOnObject divides RectCentre by it and
    ''' GetCoordFromPetitGraph multiplies mouse coordinates by it, so a zero component gives
    ''' infinite or NaN results.
    ''' </summary>
    <NonSerialized()> Private mRapport As PointF

    'Coordonnées logiques
    Private mCoord1 As PointF
    ''' <summary>
    ''' The two corners of the item in logical units. Coord2 minus Coord1 gives Width and Height,
    ''' and these two points are what the non-series branch of WriteBytes stores.
    ''' </summary>
    Private mCoord2 As PointF

    'Nom de l'objet
    Private mName As String = ""

    'Numéro du groupe
    Private mGroupe As Integer = 0
    'Visibilité
    Private mIsVisible As Boolean = True

    ''' <summary>
    ''' Shared by ArrierePlan, Bord and Back. Bord and Back read and write parts of this object, so
    ''' replacing it through ArrierePlan replaces both at once, and setting it to Nothing makes Bord
    ''' and Back throw.
    ''' </summary>
    Public mBack As New Selrazo.Utilities.Dessin.MyBackground
#End Region

#Region "Interface IGraphItem"
#Region "Evènements"
    ''' <summary>
    ''' These events are raised only through the protected On methods at the end of the class.
    ''' DrawItem is the only one not bound to the interface.
    ''' </summary>
    Event AffichePanel(ByVal Index As Short, ByVal Info As String) Implements IGraphItem.AffichePanel
    Event Infolog(ByVal Info As String) Implements IGraphItem.Infolog
    Event DrawItem(ByVal It As IGraphItem)
    Event VisibleChange(ByVal Sender As IGraphItem, ByVal Visible As Boolean) Implements IGraphItem.VisibleChange
#End Region

#Region "Propriétés dessin"
    <System.ComponentModel.Browsable(False)> _
    Public Property ArrierePlan() As Selrazo.Utilities.Dessin.MyBackground Implements IGraphItem.ArrierePlan
        Get
            Return mBack
        End Get
        Set(ByVal Value As Selrazo.Utilities.Dessin.MyBackground)
            mBack = Value
        End Set
    End Property

    ''' <summary>
    ''' Shown in the property grid with a custom converter and editor. The value lives inside mBack
    ''' rather than in a field of its own.
    ''' </summary>
    <TypeConverter(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyBordReseauConverter)), _
  System.ComponentModel.Category("Apparence"), System.ComponentModel.Description("Bordure"), _
  Editor(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyBordReseauUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Overridable Property Bord() As Selrazo.Utilities.Dessin.MyBord Implements IGraphItem.Bord
        Get
            Return mBack.Bord
        End Get
        Set(ByVal Value As Selrazo.Utilities.Dessin.MyBord)
            mBack.Bord = Value
        End Set
    End Property

    <System.ComponentModel.Category("Apparence"), Editor(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyBackUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), _
     TypeConverter(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyBackConverter)), System.ComponentModel.Description("Intérieur")> _
        Public Overridable Property Back() As MyInterieur Implements IGraphItem.Back
        Get
            Return mBack.Interieur
        End Get
        Set(ByVal Value As Selrazo.Utilities.Dessin.MyInterieur)
            mBack.Interieur = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public Overridable Property Pts() As PointF() Implements IGraphItem.Pts
        Get
            ' Builds a new two-element array on each call, so changing an element of the result
            ' leaves Coord1 and Coord2 unchanged.
            Dim P(1) As PointF
            P(0) = mCoord1
            P(1) = mCoord2
            Return P
        End Get
        Set(ByVal Value As PointF())

        End Set
    End Property
#End Region

#Region "Infos Item"
    <System.ComponentModel.Description("Nom de l'objet"), System.ComponentModel.Category("Description")> Public ReadOnly Property Name() As String Implements IGraphItem.Name
        Get
            ' The displayed name is the enum name of Type followed by the group, such as Barre 3.
            ' It is separate from Nom and mName.
            Return Type.ToString & " " & Groupe.ToString
        End Get
    End Property
    ''' <summary>
    ''' The group number also appears in Name, and WriteBytes stores it as an Int32 at offsets 4 to
    ''' 7.
    ''' </summary>
    <System.ComponentModel.Description("Numéro de groupe de l'objet dans l'ordre d'affichage à l'écran"), System.ComponentModel.Category("Description")> Public Property Groupe() As Integer Implements IGraphItem.Groupe
        Get
            Return mGroupe
        End Get
        Set(ByVal Value As Integer)
            mGroupe = Value
        End Set
    End Property
    <System.ComponentModel.Description("Visibilité de l'objet"), System.ComponentModel.Category("Description")> Public Property IsVisible() As Boolean Implements IGraphItem.IsVisible
        Get
            Return mIsVisible
        End Get
        Set(ByVal Value As Boolean)
            mIsVisible = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> Public Property Coord1() As PointF Implements IGraphItem.Coord1
        Get
            Return mCoord1
        End Get
        Set(ByVal Value As PointF)
            mCoord1 = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> Public Property Coord2() As PointF Implements IGraphItem.Coord2
        Get
            Return mCoord2
        End Get
        Set(ByVal Value As PointF)
            mCoord2 = Value
        End Set
    End Property
    <System.ComponentModel.Description("X"), System.ComponentModel.Category("Position")> Public Overridable Property X() As Single Implements IGraphItem.X
        Get
            Return mCoord1.X
        End Get
        Set(ByVal Value As Single)
            ' Coord2 moves by the same amount so the width is kept. With Coord1.X at 2 and
            ' Coord2.X at 7, setting X to 5 puts Coord2.X at 10.
            mCoord2.X = mCoord2.X + (Value - mCoord1.X)
            mCoord1.X = Value
        End Set
    End Property
    <System.ComponentModel.Description("Y"), System.ComponentModel.Category("Position")> Public Overridable Property Y() As Single Implements IGraphItem.Y
        Get
            Return mCoord1.Y
        End Get
        Set(ByVal Value As Single)
            ' Same shift as X: Coord2.Y moves by the change in Coord1.Y so the height stays the
            ' same.
            mCoord2.Y = mCoord2.Y + (Value - Coord1.Y)
            mCoord1.Y = Value
        End Set
    End Property
    <System.ComponentModel.Description("Hauteur"), System.ComponentModel.Category("Position")> Public Overridable Property Height() As Single Implements IGraphItem.Height
        Get
            Return mCoord2.Y - mCoord1.Y
        End Get
        Set(ByVal Value As Single)
            ' Accepts any value, including zero or a negative one, which puts Coord2 above Coord1.
            mCoord2.Y = mCoord1.Y + Value
        End Set
    End Property
    <System.ComponentModel.Description("Largeur"), System.ComponentModel.Category("Position")> Public Overridable Property Width() As Single Implements IGraphItem.Width
        Get
            Return mCoord2.X - mCoord1.X
        End Get
        Set(ByVal Value As Single)
            ' Zero and negative widths are ignored and leave Coord2 where it was.
            If Value > 0 Then
                mCoord2.X = mCoord1.X + Value
            End If
        End Set
    End Property
#End Region

#Region "Proprietes graphiques"

    'Coordonnées maxi
    <System.ComponentModel.Browsable(False)> Public Property Max() As PointF Implements IGraphItem.Max
        Get
            Return mMax
        End Get
        Set(ByVal Value As PointF)
            mMax = Value
        End Set
    End Property
    'Coordonnées mini
    <System.ComponentModel.Browsable(False)> Public Property Min() As PointF Implements IGraphItem.Min
        Get
            Return mMin
        End Get
        Set(ByVal Value As PointF)
            mMin = Value
        End Set
    End Property
    'Rapport d'impression
    <System.ComponentModel.Browsable(False)> Public Property RapportImpression() As Single Implements IGraphItem.RapportImpression
        Get
            Return mRapportImpression
        End Get
        Set(ByVal Value As Single)
            mRapportImpression = Value
        End Set
    End Property
    'Rectangle à l'interieur duquel dessiner
    <System.ComponentModel.Browsable(False)> Public Property Rect() As Rectangle Implements IGraphItem.Rect
        Get
            Return mRect
        End Get
        Set(ByVal Value As Rectangle)
            mRect = Value
        End Set
    End Property
    'Rapport à l'écran (dessin à l'échelle)
    <System.ComponentModel.Browsable(False)> Public Property Rapport() As PointF Implements IGraphItem.Rapport
        Get
            Return mRapport
        End Get
        Set(ByVal Value As PointF)
            mRapport = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> Public Property RectBas() As RectangleF Implements IGraphItem.RectBas
        Get
            Return mRectBas
        End Get
        Set(ByVal Value As RectangleF)
            mRectBas = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> Public Property RectCentre() As RectangleF Implements IGraphItem.RectCentre
        Get
            Return mRectCentre
        End Get
        Set(ByVal Value As RectangleF)
            mRectCentre = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> Public Property RectGauche() As RectangleF Implements IGraphItem.RectGauche
        Get
            Return mRectGauche
        End Get
        Set(ByVal Value As RectangleF)
            mRectGauche = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> Public Property RectTitre() As RectangleF Implements IGraphItem.RectTitre
        Get
            Return mRectTitre
        End Get
        Set(ByVal Value As RectangleF)
            mRectTitre = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> Public Property RectVrai() As RectangleF Implements IGraphItem.RectVrai
        Get
            Return mRectVrai
        End Get
        Set(ByVal Value As RectangleF)
            mRectVrai = Value
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> Public Property RectGraph() As RectangleF Implements IGraphItem.RectGraph
        Get
            Return mRectGraph
        End Get
        Set(ByVal Value As RectangleF)
            mRectGraph = Value
        End Set
    End Property
    'Unitée
    <System.ComponentModel.Browsable(False)> Public Property Unite() As PointF Implements IGraphItem.Unite
        Get
            Return mUnite
        End Get
        Set(ByVal Value As PointF)
            mUnite = Value
        End Set
    End Property
#End Region

#Region "Proprietes graphiques NON SERIALISABLES"

    ''' <summary>
    ''' A free name kept in mName, independent of the computed Name property.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public Property Nom() As String Implements IGraphItem.Nom
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property
#End Region
#Region "Fonctions de coordonnées"
    ''' <summary>
    ''' V is passed ByRef but never assigned, so the caller's variable keeps its value. The same
    ''' holds for the three functions below.
    ''' </summary>
    Function CoordX(ByRef V As Single) As Single
        Dim R As Single
        ' Maps a logical X to a pixel offset from the plot's left edge. With Min.X at 0 and
        ' Unite.X at 10, the value 3 maps to 30.
        R = mUnite.X * (V - mMin.X)
        Return R
    End Function
    Function CoordY(ByRef V As Single) As Single
        Dim R As Single
        ' Y is flipped because pixel rows grow downward. With Max.Y at 100 and Unite.Y at 2, the
        ' value 40 maps to 120 and the value 100 maps to 0.
        R = mUnite.Y * (mMax.Y - V)
        Return R
    End Function
    Function CoordInvX(ByRef V As Single) As Single
        Dim R As Single
        ' Inverse of CoordX: with Min.X at 0 and Unite.X at 10, pixel 30 gives back 3. A zero
        ' Unite.X yields infinity, since the division is done in Single.
        R = mMin.X + V / mUnite.X
        Return R
    End Function
    Function CoordInvY(ByRef V As Single) As Single
        Dim R As Single
        ' Inverse of CoordY: with Max.Y at 100 and Unite.Y at 2, pixel 120 gives back 40.
        R = mMax.Y - V / mUnite.Y
        Return R
    End Function
    Function OpacityColor(ByVal Col As Color, ByVal PctOpacity As Short) As Color
        ' Turns a percentage into an alpha value. 50 gives 127.5, which the implicit conversion to
        ' Integer rounds to 128. Percentages above 100 give an alpha above 255, which
        ' Color.FromArgb rejects with an ArgumentException.
        Return Color.FromArgb(255 * PctOpacity / 100, Col)
    End Function
#End Region

#Region "Coordonnées controle Item"
    Public Overridable Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        'Si le rectangle n'a pas encore été défini :
        If IsNothing(mRect) Then Return False
        ' Hit test in window pixels. The centre area's origin is scaled back by Rapport and offset
        ' by the window rectangle's origin, and the box takes the window rectangle's size. The
        ' comparisons are strict, so a point exactly on an edge counts as outside.
        If x > (mRectCentre.X / mRapport.X + mRect.X) And x < (mRectCentre.X / mRapport.X + mRect.X + mRect.Width) Then
            If y > (mRectCentre.Y / mRapport.Y + mRect.Y) And y < (mRectCentre.Y / mRapport.Y + mRect.Y + mRect.Height) Then
                Return True
            End If
        End If
        Return False
    End Function

    Public Function GetCoordFromPetitGraph(ByVal x As Single, ByVal y As Single) As PointF
        ' Undoes the scaling and centre offset that IsOnObject applies, leaving a pixel offset
        ' inside the plot. CoordInvX and CoordInvY then turn that offset into logical values.
        Dim X1 As Single = x * mRapport.X - mRectCentre.X
        Dim Y1 As Single = y * mRapport.Y - mRectCentre.Y
        Dim pt As New PointF(CoordInvX(X1), CoordInvY(Y1))
        Return pt
    End Function

    Public Overridable Sub Translate(ByVal Trans As PointF) Implements IGraphItem.Translate
        ' Both corners move by the same amount, so width and height are kept.
        Coord1 = New PointF(Coord1.X + Trans.X, Coord1.Y + Trans.Y)
        Coord2 = New PointF(Coord2.X + Trans.X, Coord2.Y + Trans.Y)
    End Sub
#End Region

#Region "Exclusions des marges"
    Sub ExcludeMarge(ByVal g As Graphics)
        ' Builds the visible area minus the centre area and removes that from the clip, so only
        ' the centre stays drawable. The region is disposed afterwards because it holds a GDI+
        ' handle.
        Dim RectGra As RectangleF = g.VisibleClipBounds
        Dim Reg As New Drawing.Region
        Reg.MakeEmpty()
        Reg.Union(RectGra)
        Reg.Exclude(mRectCentre)
        g.ExcludeClip(Reg)
        Reg.Dispose()
    End Sub
    Sub ExcludeMargeHaut(ByVal g As Graphics)
        ' Skipped when there is no top margin. The rectangle spans from the centre's top to the
        ' bottom, so the region left after excluding it is the top strip, and that strip is
        ' removed from the clip.
        If mRectCentre.Y > 0 Then
            Dim RectGra As RectangleF = g.VisibleClipBounds
            ' The Single values are converted to whole pixels when passed to the Integer Rectangle
            ' constructor.
            Dim RectExtHaut As New Rectangle(0, mRectCentre.Y, RectGra.Width, RectGra.Height - mRectCentre.Y)
            Dim Reg As New Drawing.Region
            Reg.MakeEmpty()
            Reg.Union(RectGra)
            Reg.Exclude(RectExtHaut)
            g.ExcludeClip(Reg)
            Reg.Dispose()
        End If
    End Sub
    Sub ExcludeMargeBas(ByVal g As Graphics)
        Dim RectGra As RectangleF = g.VisibleClipBounds
        ' Runs only when the centre ends above the visible bottom. The rectangle covers everything
        ' down to the centre's bottom, so the leftover region is the bottom strip.
        If mRectCentre.Y + mRectCentre.Height < RectGra.Height Then
            Dim RectExtBas As New Rectangle(0, 0, RectGra.Width, mRectCentre.Y + mRectCentre.Height)
            Dim Reg As New Drawing.Region
            Reg.MakeEmpty()
            Reg.Union(RectGra)
            Reg.Exclude(RectExtBas)
            g.ExcludeClip(Reg)
            Reg.Dispose()
        End If
    End Sub
    Sub ExcludeMargeGauche(ByVal g As Graphics)
        ' Same pattern for the strip left of the centre, skipped when the centre starts at the
        ' left edge.
        If mRectCentre.X > 0 Then
            Dim RectGra As RectangleF = g.VisibleClipBounds
            Dim RectExtGauche As New Rectangle(mRectCentre.X, 0, RectGra.Width - mRectCentre.X, RectGra.Height)
            Dim Reg As New Drawing.Region
            Reg.MakeEmpty()
            Reg.Union(RectGra)
            Reg.Exclude(RectExtGauche)
            g.ExcludeClip(Reg)
            Reg.Dispose()
        End If
    End Sub
    Sub ExcludeMargeDroite(ByVal g As Graphics)
        Dim RectGra As RectangleF = g.VisibleClipBounds
        ' Same pattern for the strip right of the centre, skipped when the centre reaches the
        ' visible right edge.
        If mRectCentre.X + mRectCentre.Width < RectGra.Width Then
            Dim RectExtDroite As New Rectangle(0, 0, mRectCentre.X + mRectCentre.Width, RectGra.Height)
            Dim Reg As New Drawing.Region
            Reg.MakeEmpty()
            Reg.Union(RectGra)
            Reg.Exclude(RectExtDroite)
            g.ExcludeClip(Reg)
            Reg.Dispose()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Type picks the branch in SetProprietes, WriteBytes and GetFromBytes. Each subclass must
    ''' therefore return the value that matches its concrete class, or the casts in those methods
    ''' fail.
    ''' </summary>
    MustOverride ReadOnly Property Type() As IGraphItem.TypeItem Implements IGraphItem.Type
    MustOverride Sub GetProprietesFrom(ByVal It As IGraphItem) Implements IGraphItem.GetProprietesFrom
    MustOverride Sub Draw(ByVal g As System.Drawing.Graphics) Implements IGraphItem.Draw
    MustOverride Function GetSyntaxe() As String Implements IGraphItem.GetSyntaxe
    MustOverride Function GetSyntaxeBackground() As String Implements IGraphItem.GetSyntaxeBackground

    ''' <summary>
    ''' Opens the property dialog for the item's type on the item itself. When the user confirms, it
    ''' copies the dialog's edited object back with GetProprietesFrom. It returns False on cancel
    ''' and for types with no case here, such as GradX and GradY.
    ''' </summary>
    Function SetProprietes() As Boolean
        Select Case Type
            Case IGraphItem.TypeItem.Cadre
                Dim PropCad As New Selrazo.Graph.Formes.Proprietes.MyCadreProprietes(CType(Me, MyCadre))
                If PropCad.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    GetProprietesFrom(PropCad.mCadre)
                    ' Only the frame asks its parent graph to redraw here; the other types leave
                    ' redrawing to the caller.
                    CType(Me, MyCadre).oParent.ReDraw()
                    Return True
                End If
            Case IGraphItem.TypeItem.Label
                Dim PropCad As New Selrazo.Graph.Formes.Proprietes.MyLabelProprietes(CType(Me, MyLabel))
                If PropCad.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    GetProprietesFrom(PropCad.mLabel)
                    Return True
                End If
            Case IGraphItem.TypeItem.LabelAbscisse
                Dim PropCad As New Selrazo.Graph.Formes.Proprietes.MyLabelAbscisseProprietes(CType(Me, MyLabelAbscisse))
                If PropCad.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    GetProprietesFrom(PropCad.mAbscisse)
                    Return True
                End If
            Case IGraphItem.TypeItem.LabelOrdonnee
                Dim PropCad As New Selrazo.Graph.Formes.Proprietes.MyLabelOrdonneeProprietes(CType(Me, MyLabelOrdonnee))
                If PropCad.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    GetProprietesFrom(PropCad.mOrdonnee)
                    Return True
                End If
            Case IGraphItem.TypeItem.Titre
                Dim PropCad As New Selrazo.Graph.Formes.Proprietes.MyLabelTitreProprietes(CType(Me, MyLabelTitre))
                If PropCad.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    GetProprietesFrom(PropCad.mTitre)
                    Return True
                End If
            Case IGraphItem.TypeItem.Pie
                Dim PropCad As New Selrazo.Graph.Formes.Proprietes.MyPieProprietes(CType(Me, MyPie))
                If PropCad.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    GetProprietesFrom(PropCad.mPie)
                    Return True
                End If
            Case IGraphItem.TypeItem.Slice
                Dim PropCad As New Selrazo.Graph.Formes.Proprietes.MySliceProprietes(CType(Me, MySlice))
                If PropCad.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    GetProprietesFrom(PropCad.mSlice)
                    Return True
                End If
            Case IGraphItem.TypeItem.Barre
                Dim PropCad As New Selrazo.Graph.Formes.Proprietes.MyBarreProprietes(CType(Me, MyBarre))
                If PropCad.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    GetProprietesFrom(PropCad.mBarre)
                    Return True
                End If
            Case IGraphItem.TypeItem.Radar
                Dim PropCad As New Selrazo.Graph.Formes.Proprietes.MyRadarProprietes(CType(Me, MyRadar))
                If PropCad.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    GetProprietesFrom(PropCad.mRadar)
                    Return True
                End If
            Case IGraphItem.TypeItem.Spline
                Dim PropCad As New Selrazo.Graph.Formes.Proprietes.MySplineProprietes(CType(Me, MySpline))
                If PropCad.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    GetProprietesFrom(PropCad.mSpline)
                    Return True
                End If
            Case IGraphItem.TypeItem.Cercle
                Dim PropCad As New Selrazo.Graph.Formes.Proprietes.MyCercleProprietes(CType(Me, MyCercle))
                If PropCad.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    GetProprietesFrom(PropCad.mCercle)
                    Return True
                End If
            Case IGraphItem.TypeItem.Ligne
                Dim PropCad As New Selrazo.Graph.Formes.Proprietes.MyLigneProprietes(CType(Me, MyLigne))
                If PropCad.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    GetProprietesFrom(PropCad.mLigne)
                    Return True
                End If
            Case IGraphItem.TypeItem.Point
                Dim PropCad As New Selrazo.Graph.Formes.Proprietes.MyPointProprietes(CType(Me, MyPoint))
                If PropCad.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    GetProprietesFrom(PropCad.mPoint)
                    Return True
                End If
            Case IGraphItem.TypeItem.Abscisse
                Dim PropCad As New Selrazo.Graph.Formes.Proprietes.MyAbscisseProprietes(CType(Me, MyAbscisse))
                If PropCad.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    GetProprietesFrom(PropCad.mAbscisse)
                    Return True
                End If
            Case IGraphItem.TypeItem.Ordonnee
                Dim PropCad As New Selrazo.Graph.Formes.Proprietes.MyOrdonneeProprietes(CType(Me, MyOrdonnee))
                If PropCad.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    GetProprietesFrom(PropCad.mOrdonnee)
                    Return True
                End If

        End Select
        Return False
    End Function

    ''' <summary>
    ''' Preview of the item's style, as MyCadre draws its list: a copy of the item, with the
    ''' sample series of its type when it holds no values, alone in a W by H graph without margins
    ''' and fitted to its values. A frame is previewed as the frame of that graph.
    ''' </summary>
    Public Function GetApercu(ByVal W As Integer, ByVal H As Integer) As Bitmap
        ' Bitmap rejects a zero size with an ArgumentException, so each side is made at least one
        ' pixel.
        Dim Bmp As New Bitmap(Math.Max(W, 1), Math.Max(H, 1))
        Dim G As Graphics = Graphics.FromImage(Bmp)
        Dim GrAPH As New MyGraph
        GrAPH.HasMarge = False
        If Type = IGraphItem.TypeItem.Cadre Then
            ' A frame is not added as a new item. Its properties are copied onto the frame the new
            ' graph already holds.
            GrAPH.mItems.GetGraphItem(IGraphItem.TypeItem.Cadre).GetProprietesFrom(Me)
        Else
            ' Works on a clone, so filling in sample values and adding the item to the preview
            ' graph leave the item itself untouched.
            Dim It As MyGraphItemFactory = CType(Clone(), MyGraphItemFactory)
            If TypeOf It Is MyGraphItemSerie Then
                Dim S As MyGraphItemSerie = CType(It, MyGraphItemSerie)
                If S.mSeries.mX.Count = 0 And S.mSeries.mSeries.Count = 0 Then S.mSeries.SetDefaultSerie(Type)
                Dim R As RectangleF = S.GetBoundsSeries
                ' Pads the data bounds by a tenth on each side, and is skipped when either side is
                ' zero. Bounds from 0 to 50 on X give a range from -5 to 55.
                If R.Width > 0 And R.Height > 0 Then GrAPH.InitMinMax(R.Left - R.Width / 10, R.Top - R.Height / 10, R.Right + R.Width / 10, R.Bottom + R.Height / 10)
            End If
            GrAPH.AddItem(It)
        End If
        GrAPH.ReDraw(Bmp.Width, Bmp.Height)
        GrAPH.Draw(G)
        ' DrawRectangle covers Width plus one pixels, so the border is drawn one pixel short to
        ' stay inside the bitmap.
        G.DrawRectangle(Pens.Gray, 0, 0, Bmp.Width - 1, Bmp.Height - 1)
        G.Dispose()
        ' Clears the temporary images the preview graph created while drawing.
        GrAPH.ListeBMP.EffaceImageTemporaires()
        Return Bmp
    End Function

#Region "Events"
    Protected Sub onAffichePanel(ByVal Index As Short, ByVal Info As String) Implements IGraphItem.onAffichePanel
        RaiseEvent AffichePanel(Index, Info)
    End Sub

    Protected Sub onInfolog(ByVal Info As String) Implements IGraphItem.onInfolog
        RaiseEvent Infolog(Info)
    End Sub

    Protected Sub OnDrawItem(ByVal It As IGraphItem)
        RaiseEvent DrawItem(It)
    End Sub

    ''' <summary>
    ''' Passes the current visibility. The IsVisible setter does not call this, so raising the event
    ''' is left to subclasses or callers.
    ''' </summary>
    Protected Sub OnVisibleChange()
        RaiseEvent VisibleChange(Me, mIsVisible)
    End Sub

#End Region

#Region "Serialisation"

    ''' <summary>
    ''' Writes a fixed 100-byte block holding type, group, type-specific fields, interior and
    ''' border. Variable parts follow in a fixed order: series data or points, legend, bullet, title
    ''' text, axis reference value, then a per-type tail. GetFromBytes reads them in the same order,
    ''' so any change here must be mirrored there.
    ''' </summary>
    Public Overridable Sub WriteBytes(ByVal FW As System.IO.BinaryWriter) Implements IGraphItem.WriteBytes
        Dim B(99), Z() As Byte
        ' Offsets 0 to 3 hold the type and offsets 4 to 7 hold the group, each as an Int32.
        Z = System.BitConverter.GetBytes(Type)
        For i As Integer = 0 To Z.Length - 1
            B(0 + i) = Z(i)
        Next
        Z = System.BitConverter.GetBytes(Groupe)
        For i As Integer = 0 To Z.Length - 1
            B(4 + i) = Z(i)
        Next
        Select Case Type
            Case IGraphItem.TypeItem.Barre
                ' Bar layout: an Int16 bar kind at 8, a Single width at 10 to 13, and a flags byte
                ' at 14 whose first bit is the stacked flag.
                Z = System.BitConverter.GetBytes(CShort(CType(Me, MyBarre).mTypeBarre))
                For i As Integer = 0 To Z.Length - 1
                    B(8 + i) = Z(i)
                Next
                Z = System.BitConverter.GetBytes(CSng(CType(Me, MyBarre).mWidth))
                For i As Integer = 0 To Z.Length - 1
                    B(10 + i) = Z(i)
                Next
                Dim Z2(7) As Boolean
                Z2(0) = CType(Me, MyBarre).IsEmpile

                B(14) = MyConvert.BoolToByte(Z2)
            Case IGraphItem.TypeItem.Radar
                ' Radar layout: the radius as a Double at 8 to 15 and the radar kind as a single
                ' byte at 16.
                Z = System.BitConverter.GetBytes(CDbl(CType(Me, MyRadar).mR))
                For i As Integer = 0 To Z.Length - 1
                    B(8 + i) = Z(i)
                Next
                B(16) = CType(Me, MyRadar).mTypeRadar
            Case IGraphItem.TypeItem.Cercle
                Z = System.BitConverter.GetBytes(CDbl(CType(Me, MyCercle).mR))
                For i As Integer = 0 To Z.Length - 1
                    B(8 + i) = Z(i)
                Next
            Case IGraphItem.TypeItem.Pie
                Z = System.BitConverter.GetBytes(CDbl(CType(Me, MyPie).mR))
                For i As Integer = 0 To Z.Length - 1
                    B(8 + i) = Z(i)
                Next
                ' GetFromBytes reads these three values as Int16 at offsets 16, 18 and 20. The
                ' flags byte at 22 holds 3D, label inside and percent label in its first three
                ' bits.
                Z = System.BitConverter.GetBytes(CType(Me, MyPie).mEpaisseur3D)
                For i As Integer = 0 To Z.Length - 1
                    B(16 + i) = Z(i)
                Next
                Z = System.BitConverter.GetBytes(CType(Me, MyPie).mExtrusion)
                For i As Integer = 0 To Z.Length - 1
                    B(18 + i) = Z(i)
                Next
                Z = System.BitConverter.GetBytes(CType(Me, MyPie).mInclinaison3D)
                For i As Integer = 0 To Z.Length - 1
                    B(20 + i) = Z(i)
                Next
                Dim Z2(7) As Boolean
                Z2(0) = CType(Me, MyPie).Is3D
                Z2(1) = CType(Me, MyPie).IsLabelIN
                Z2(2) = CType(Me, MyPie).IsLabelPCT

                B(22) = MyConvert.BoolToByte(Z2)
            Case IGraphItem.TypeItem.Slice
                Z = System.BitConverter.GetBytes(CDbl(CType(Me, MySlice).mR))
                For i As Integer = 0 To Z.Length - 1
                    B(8 + i) = Z(i)
                Next
                Z = System.BitConverter.GetBytes(CType(Me, MySlice).mEpaisseur3D)
                For i As Integer = 0 To Z.Length - 1
                    B(16 + i) = Z(i)
                Next
                Z = System.BitConverter.GetBytes(CType(Me, MySlice).mExtrusion)
                For i As Integer = 0 To Z.Length - 1
                    B(18 + i) = Z(i)
                Next
                Z = System.BitConverter.GetBytes(CType(Me, MySlice).mInclinaison3D)
                For i As Integer = 0 To Z.Length - 1
                    B(20 + i) = Z(i)
                Next
                Dim Z2(7) As Boolean
                Z2(0) = CType(Me, MySlice).Is3D
                Z2(1) = CType(Me, MySlice).IsLabelIN
                Z2(2) = CType(Me, MySlice).IsLabelPCT

                B(22) = MyConvert.BoolToByte(Z2)
            Case IGraphItem.TypeItem.Cadre
                ' Frame layout: the parent's left/right and top/bottom margins as four Int16 at
                ' offsets 8, 10, 12 and 14. CShort throws OverflowException for values outside the
                ' Int16 range.
                Z = System.BitConverter.GetBytes(CShort(CType(Me, MyCadre).oParent.MargeGaucheDroite.X))
                For i As Integer = 0 To Z.Length - 1
                    B(8 + i) = Z(i)
                Next
                Z = System.BitConverter.GetBytes(CShort(CType(Me, MyCadre).oParent.MargeGaucheDroite.Y))
                For i As Integer = 0 To Z.Length - 1
                    B(10 + i) = Z(i)
                Next
                Z = System.BitConverter.GetBytes(CShort(CType(Me, MyCadre).oParent.MargeHautBas.X))
                For i As Integer = 0 To Z.Length - 1
                    B(12 + i) = Z(i)
                Next
                Z = System.BitConverter.GetBytes(CShort(CType(Me, MyCadre).oParent.MargeHautBas.Y))
                For i As Integer = 0 To Z.Length - 1
                    B(14 + i) = Z(i)
                Next
            Case IGraphItem.TypeItem.Point
            Case IGraphItem.TypeItem.Spline
                ' Tension is stored in hundredths as an Int32. 0.5 is written as 50 and read back
                ' as 0.5, while 0.333 becomes 33 and returns as 0.33.
                Z = System.BitConverter.GetBytes(CInt(CType(Me, MySpline).Tension * 100))
                For i As Integer = 0 To Z.Length - 1
                    B(8 + i) = Z(i)
                Next
            Case Else
        End Select
        ' Back and Bord write into this same block, and GetFromBytes hands the block's start to
        ' MyInterieur.GetFromBytes and MyBord.GetFromBytes to read them. When a part is missing,
        ' byte 29 or byte 30 is set to zero instead.
        If Not Back Is Nothing Then
            Back.SetBytes(B)
        Else
            B(29) = 0
        End If
        If Not Bord Is Nothing Then
            Bord.SetBytes(B)
        Else
            B(30) = 0
        End If

        ' The block is always 100 bytes whatever the type, which is why GetFromBytes always
        ' advances by exactly 100.
        FW.Write(B)
        ' Series items write their data, the two fonts, the colour scheme and a flags byte. All
        ' other items write a point count followed by each point as two Doubles.
        If TypeOf Me Is ISerie Then
            CType(Me, ISerie).Series.WriteBytes(FW)
            CType(Me, ISerie).PoliceAbscisses.WriteBytes(FW)
            CType(Me, ISerie).PoliceValeurs.WriteBytes(FW)
            ' The schema name is written as an Int16 length, then two bytes per character. A
            ' scheme that no preset names (PROC GRAPH's, a read .mmg's) is written whole, as its
            ' XML, in the same place.
            Dim Sc As Schemas.MySchemaCouleur = CType(Me, ISerie).Schema
            WriteStringBytes(FW, If(Sc.IsNamed, Sc.Nom, Sc.GetXMLAll(0)))
            Dim B1(7) As Boolean
            B1(0) = CType(Me, ISerie).IsAbscisseLabel
            B1(1) = CType(Me, ISerie).IsValuesLabel
            B1(2) = CType(Me, ISerie).IsSchema
            FW.Write(MyConvert.BoolToByte(B1))
        Else
            ' Pts always has two entries, so the count is 2 and 32 bytes of points follow.
            Dim N As Integer = Pts.Length
            FW.Write(System.BitConverter.GetBytes(N))
            For i As Integer = 0 To Pts.Length - 1
                FW.Write(System.BitConverter.GetBytes(CDbl(Pts(i).X)))
                FW.Write(System.BitConverter.GetBytes(CDbl(Pts(i).Y)))
            Next
        End If
        If TypeOf Me Is ILegende Then
            ' The legend is reached through ISerie, so an ILegende item must also implement ISerie
            ' for this cast to succeed.
            CType(Me, ISerie).Legende.WriteBytes(FW)
        End If
        If TypeOf Me Is IPuceable Then
            Dim B1(7) As Boolean
            ' One flags byte with the bullet switch in its first bit, followed by the bullet's own
            ' bytes.
            B1(0) = CType(Me, IPuceable).IsPoint
            FW.Write(MyConvert.BoolToByte(B1))
            CType(Me, IPuceable).Puce.WriteBytes(FW)
        End If
        If TypeOf Me Is MyLabelTitre Then
            CType(Me, MyLabelTitre).Texte.WriteBytes(FW)
        End If

        If TypeOf Me Is ILabelAxe Then
            ' The reference value of axis labels, as an 8-byte Double.
            FW.Write(System.BitConverter.GetBytes(CDbl(CType(Me, ILabelAxe).RefValue)))
        End If
        Select Case Type
            Case IGraphItem.TypeItem.Point
            Case IGraphItem.TypeItem.Barre
            Case IGraphItem.TypeItem.Radar
                ' Radar tail: the centre as two Doubles, then a second 100-byte block for the
                ' radar's own interior and border, 116 bytes in all.
                FW.Write(System.BitConverter.GetBytes(CDbl(Coord1.X)))
                FW.Write(System.BitConverter.GetBytes(CDbl(Coord1.Y)))
                Dim Z4(99) As Byte
                If Not CType(Me, MyRadar).BackRadar Is Nothing Then
                    CType(Me, MyRadar).BackRadar.SetBytes(Z4)
                Else
                    Z4(29) = 0
                End If
                If Not CType(Me, MyRadar).BordRadar Is Nothing Then
                    CType(Me, MyRadar).BordRadar.SetBytes(Z4)
                Else
                    Z4(30) = 0
                End If
                FW.Write(Z4)
            Case IGraphItem.TypeItem.Ligne
            Case IGraphItem.TypeItem.Cercle
            Case IGraphItem.TypeItem.Slice, IGraphItem.TypeItem.Pie
                ' Pie and slice tail: Coord1 as two Doubles, 16 bytes.
                FW.Write(System.BitConverter.GetBytes(CDbl(Coord1.X)))
                FW.Write(System.BitConverter.GetBytes(CDbl(Coord1.Y)))

            Case IGraphItem.TypeItem.Spline
            Case IGraphItem.TypeItem.Cadre
                Dim Z3(7) As Boolean
                ' Frame tail: one flags byte with the margin switch, then a 100-byte block for the
                ' frame's background, 101 bytes in all.
                Z3(0) = CType(Me, MyCadre).Marge
                FW.Write(MyConvert.BoolToByte(Z3))
                Dim ZX(99) As Byte
                If Not CType(Me, MyCadre).mBackGround Is Nothing Then
                    CType(Me, MyCadre).mBackGround.Interieur.SetBytes(ZX)
                Else
                    ZX(29) = 0
                End If
                If Not CType(Me, MyCadre).mBackGround Is Nothing Then
                    CType(Me, MyCadre).mBackGround.Bord.SetBytes(ZX)
                Else
                    ZX(30) = 0
                End If
                FW.Write(ZX)
            Case IGraphItem.TypeItem.Label
            Case IGraphItem.TypeItem.LabelAbscisse
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Reads back what WriteBytes writes, from the 100-byte block at Index, and returns the index
    ''' just past the record.
    ''' </summary>
    Public Function GetFromBytes(ByVal B() As Byte, ByVal Index As Integer) As Integer Implements IGraphItem.GetFromBytes
        ' The type bytes at offset 0 are not read. The instance's own Type already decides which
        ' layout applies, so the record must be read into an object of the matching class.
        Dim I0 As Integer = Index
        Groupe = BitConverter.ToInt32(B, I0 + 4)
        Select Case Type
            Case IGraphItem.TypeItem.Barre
                CType(Me, MyBarre).mTypeBarre = BitConverter.ToInt16(B, I0 + 8)
                CType(Me, MyBarre).mWidth = BitConverter.ToSingle(B, I0 + 10)
                ' GetBool unpacks the flags byte; element 0 is the first flag packed by
                ' BoolToByte.
                CType(Me, MyBarre).IsEmpile = MyConvert.GetBool(B(I0 + 14))(0)
            Case IGraphItem.TypeItem.Radar
                CType(Me, MyRadar).mR = CSng(BitConverter.ToDouble(B, I0 + 8))
                CType(Me, MyRadar).mTypeRadar = B(I0 + 16)
            Case IGraphItem.TypeItem.Cercle
                CType(Me, MyCercle).mR = CSng(BitConverter.ToDouble(B, I0 + 8))
            Case IGraphItem.TypeItem.Pie
                Dim F() As Boolean = MyConvert.GetBool(B(I0 + 22))
                With CType(Me, MyPie)
                    .mR = CSng(BitConverter.ToDouble(B, I0 + 8))
                    .mEpaisseur3D = BitConverter.ToInt16(B, I0 + 16)
                    .mExtrusion = BitConverter.ToInt16(B, I0 + 18)
                    .mInclinaison3D = BitConverter.ToInt16(B, I0 + 20)
                    .Is3D = F(0)
                    .IsLabelIN = F(1)
                    .IsLabelPCT = F(2)
                End With
            Case IGraphItem.TypeItem.Slice
                Dim F() As Boolean = MyConvert.GetBool(B(I0 + 22))
                With CType(Me, MySlice)
                    .mR = CSng(BitConverter.ToDouble(B, I0 + 8))
                    .mEpaisseur3D = BitConverter.ToInt16(B, I0 + 16)
                    .mExtrusion = BitConverter.ToInt16(B, I0 + 18)
                    .mInclinaison3D = BitConverter.ToInt16(B, I0 + 20)
                    .Is3D = F(0)
                    .IsLabelIN = F(1)
                    .IsLabelPCT = F(2)
                End With
            Case IGraphItem.TypeItem.Cadre
                CType(Me, MyCadre).oParent.MargeGaucheDroite = New Point(BitConverter.ToInt16(B, I0 + 8), BitConverter.ToInt16(B, I0 + 10))
                CType(Me, MyCadre).oParent.MargeHautBas = New Point(BitConverter.ToInt16(B, I0 + 12), BitConverter.ToInt16(B, I0 + 14))
            Case IGraphItem.TypeItem.Spline
                ' Divides the stored hundredths by 100, reversing the scaling done in WriteBytes.
                CType(Me, MySpline).Tension = CSng(BitConverter.ToInt32(B, I0 + 8) / 100)
        End Select
        ' Interior and border are decoded from the same 100-byte block, which is why both calls
        ' start at I0.
        Back = MyInterieur.GetFromBytes(B, I0)
        Bord = MyBord.GetFromBytes(B, I0)
        ' Moves to the end of the fixed block, whatever the type.
        Index = I0 + 100
        If TypeOf Me Is ISerie Then
            Dim S As ISerie = CType(Me, ISerie)
            Index = S.Series.GetFromBytes(B, Index)
            Index = S.PoliceAbscisses.GetFromBytes(B, Index)
            Index = S.PoliceValeurs.GetFromBytes(B, Index)
            Dim NomSchema As String = ""
            Index = GetStringFromBytes(B, Index, NomSchema)
            ' A text starting with < is taken as the XML of an unnamed scheme and loaded from its
            ' Schema element. Any other text is passed to the constructor as a preset name.
            If NomSchema.StartsWith("<") Then
                S.Schema = New Schemas.MySchemaCouleur(False)
                Dim It As XPathNodeIterator = New XPathDocument(New IO.StringReader(NomSchema)).CreateNavigator.Select("Schema")
                It.MoveNext()
                S.Schema.SetXMLAll(It)
            Else
                S.Schema = New Schemas.MySchemaCouleur(NomSchema)
            End If
            ' One flags byte with abscissa labels, value labels and the scheme switch in its first
            ' three bits, hence the extra single-byte step.
            Dim F() As Boolean = MyConvert.GetBool(B(Index))
            S.IsAbscisseLabel = F(0)
            S.IsValuesLabel = F(1)
            S.IsSchema = F(2)
            Index += 1
        Else
            ' Reads every stored point so that Index moves past them all, but keeps only the first
            ' two as Coord1 and Coord2. A count of zero leaves both corners unchanged.
            Dim N As Integer = BitConverter.ToInt32(B, Index)
            Index += 4
            For i As Integer = 0 To N - 1
                Dim Pt As New PointF(CSng(BitConverter.ToDouble(B, Index)), CSng(BitConverter.ToDouble(B, Index + 8)))
                If i = 0 Then Coord1 = Pt
                If i = 1 Then Coord2 = Pt
                Index += 16
            Next
        End If
        If TypeOf Me Is ILegende Then
            Index = CType(Me, ISerie).Legende.GetFromBytes(B, Index)
        End If
        If TypeOf Me Is IPuceable Then
            CType(Me, IPuceable).IsPoint = MyConvert.GetBool(B(Index))(0)
            ' The bullet's bytes start one byte further on, after its flags byte.
            Index = CType(Me, IPuceable).Puce.GetFromBytes(B, Index + 1)
        End If
        If TypeOf Me Is MyLabelTitre Then
            Index = CType(Me, MyLabelTitre).Texte.GetFromBytes(B, Index)
        End If
        If TypeOf Me Is ILabelAxe Then
            CType(Me, ILabelAxe).RefValue = BitConverter.ToDouble(B, Index)
            Index += 8
        End If
        Select Case Type
            Case IGraphItem.TypeItem.Radar
                Coord1 = New PointF(CSng(BitConverter.ToDouble(B, Index)), CSng(BitConverter.ToDouble(B, Index + 8)))
                CType(Me, MyRadar).BackRadar = MyInterieur.GetFromBytes(B, Index + 16)
                CType(Me, MyRadar).BordRadar = MyBord.GetFromBytes(B, Index + 16)
                ' Skips 16 bytes of centre plus the 100-byte block.
                Index += 116
            Case IGraphItem.TypeItem.Slice, IGraphItem.TypeItem.Pie
                Coord1 = New PointF(CSng(BitConverter.ToDouble(B, Index)), CSng(BitConverter.ToDouble(B, Index + 8)))
                Index += 16
            Case IGraphItem.TypeItem.Cadre
                CType(Me, MyCadre).Marge = MyConvert.GetBool(B(Index))(0)
                CType(Me, MyCadre).mBackGround.Interieur = MyInterieur.GetFromBytes(B, Index + 1)
                CType(Me, MyCadre).mBackGround.Bord = MyBord.GetFromBytes(B, Index + 1)
                ' Skips one flags byte plus the 100-byte block.
                Index += 101
        End Select
        ' The returned index is where the next record starts.
        Return Index
    End Function

    ''' <summary>
    ''' Strings are an Int16 character count followed by two bytes per character. "Ab" is stored as
    ''' 02 00 41 00 62 00 on a little-endian machine, and a zero count gives an empty string. Index
    ''' is ByVal, so the caller must use the returned position.
    ''' </summary>
    Private Function GetStringFromBytes(ByVal B() As Byte, ByVal Index As Integer, ByRef Str As String) As Integer
        Dim N As Short
        N = System.BitConverter.ToInt16(B, Index)
        Index += 2
        Str = ""
        For i As Integer = 1 To N
            Str += System.BitConverter.ToChar(B, Index)
            Index += 2
        Next
        Return Index
    End Function

    Public Sub WriteStringBytes(ByVal FW As System.IO.BinaryWriter, ByVal Str As String)
        Dim Z() As Byte
        ' CShort throws OverflowException for strings longer than 32767 characters, which is the
        ' longest string this format can hold.
        FW.Write(System.BitConverter.GetBytes(CShort(Str.Length)))
        For i As Integer = 0 To Str.Length - 1
            ' Each character becomes its two UTF-16 bytes, matching BitConverter.ToChar in
            ' GetStringFromBytes.
            Z = System.BitConverter.GetBytes(CChar(Str.Substring(i, 1)))
            FW.Write(Z)
        Next
    End Sub

    ''' <summary>
    ''' Reads a font placed 102 bytes past Index: the style byte at +102, the size at +103, the
    ''' name's byte count at +104, and the name as two-byte characters from +105.
    ''' </summary>
    Private Function GetFont(ByVal B() As Byte, ByVal Index As Integer) As Font
        Dim St As FontStyle
        Dim Tb As Byte
        Dim N As Byte
        Dim NBYTES As Integer
        Dim Police As String
        St = B(Index + 102)
        Tb = B(Index + 103)
        N = B(Index + 104)
        NBYTES = 0
        Police = ""
        ' N counts bytes, not characters, since the loop steps by two. An N of 6 yields a
        ' three-character name.
        While (NBYTES < N)
            Dim C As Char = System.BitConverter.ToChar(B, Index + 105 + NBYTES)
            Police += C
            NBYTES += 2
        End While

        Return New Font(Police, Tb, St)
    End Function
#End Region

#Region "Indexes NameSpace"
    ''' <summary>
    ''' Maps each item type to a text prefix. Abscisse, Ordonnee, GradX and GradY share Graph.Axe.,
    ''' both axis labels share Graph.LabelAxe., and Pie shares Graph.Slice. with Slice. Any other
    ''' type gets an empty prefix.
    ''' </summary>
    Private Shared Function GetNameSpace(ByVal T As IGraphItem.TypeItem) As String
        Select Case T
            Case IGraphItem.TypeItem.Barre : Return "Graph.Barre."

            Case IGraphItem.TypeItem.Cadre : Return "Graph.Cadre."


            Case IGraphItem.TypeItem.Cercle : Return "Graph.Cercle."

            Case IGraphItem.TypeItem.GradX : Return "Graph.Axe."

            Case IGraphItem.TypeItem.GradY : Return "Graph.Axe."

            Case IGraphItem.TypeItem.Label : Return "Graph.Label."

            Case IGraphItem.TypeItem.LabelAbscisse : Return "Graph.LabelAxe."

            Case IGraphItem.TypeItem.LabelOrdonnee : Return "Graph.LabelAxe."

            Case IGraphItem.TypeItem.Titre : Return "Graph.Titre."

            Case IGraphItem.TypeItem.Abscisse : Return "Graph.Axe."

            Case IGraphItem.TypeItem.Ligne : Return "Graph.Ligne."

            Case IGraphItem.TypeItem.Ordonnee : Return "Graph.Axe."

            Case IGraphItem.TypeItem.Point : Return "Graph.Point."

            Case IGraphItem.TypeItem.Slice : Return "Graph.Slice."

            Case IGraphItem.TypeItem.Spline : Return "Graph.Spline."

            Case IGraphItem.TypeItem.Radar : Return "Graph.Radar."
            Case IGraphItem.TypeItem.Pie : Return "Graph.Slice."
            Case Else : Return ""
        End Select
    End Function

#End Region
#End Region
    ''' <summary>
    ''' GetApercu relies on Clone to preview an item without changing it, and casts the result back
    ''' to this class.
    ''' </summary>
    MustOverride Function Clone() As Object Implements IGraphItem.Clone
    MustOverride Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String

    MustOverride Sub SetXML(ByVal xPathDoc As XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)
    MustOverride Sub SetXML(ByVal It As XPathNodeIterator, ByVal WithData As Boolean)

    MustOverride Function IsNamed() As Boolean
    MustOverride Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
End Class
