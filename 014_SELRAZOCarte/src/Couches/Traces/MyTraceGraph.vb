' Renders a chart of two attribute series from a GPS trace (oP) into a bitmap and shows it as a
' docked panel on the map. SetParent fixes the data ranges through SetReelsBounds,
' InitialiseBounds and SetMinMax, then builds a first image. SetGraph and GetGraph build a fresh
' MyGraph on every call, drawing either a spline of Y against X (Normal) or one bar per X interval
' (Intervalle). Redraw registers the chart with the map's dock manager under a layer key and
' renders mTempBmp, which Draw then paints into mBoundsGraph. Style names, ranges, steps and scale
' are plain fields that Clone, GetProprietesFrom and CloneGetProprietesFrom copy between charts.
Imports System.Drawing
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Graph
Imports Selrazo.Carte.Base.Divers

Namespace Couches.Traces
Public Class MyTraceGraph
    Implements ICloneable
    Implements IDisposable
    Implements IDockable
    ''' <summary>
    ''' Image built by SetGraph. When Draw regenerates, it copies this image into mTempBmp.
    ''' </summary>
    Public mBMPGraph As Bitmap
    ''' <summary>
    ''' Image that Draw paints on the map. Redraw renders it at the chart size with mRapportPolice
    ''' applied; until then Draw paints nothing.
    ''' </summary>
    Private mTempBmp As Bitmap
    ''' <summary>
    ''' Chart engine. GetGraphNormal and GetGraphIntervalle dispose it and build a new one on each
    ''' call, so GetReelleCoordonnesFromGraph works with the margins and ranges of the last image
    ''' built.
    ''' </summary>
    Public mGr As New MyGraph
    ' A new chart has the size the chart editor (GraphTraceGPS) previews it at.
    Private mBoundsGraph As New Rectangle(0, 0, 764, 229)

    'bounds reels en coordonnes du graph
    Public mBoundsReel As MyRectangleF
    ''' <summary>
    ''' Owning trace: it supplies the series by name (mAttributeSeries), the interval values, and
    ''' the map, reached through oParent.oC.
    ''' </summary>
    Public oP As MyTraceGPS
    ''' <summary>
    ''' Normal draws a spline of Y against X; Intervalle draws one bar per X interval.
    ''' </summary>
    Public Enum TypeGraph
        Normal
        Intervalle
    End Enum

    ''' <summary>
    ''' Scale factor for margins and fonts in non-edition renders. ChangeRapportObjectsNonMovable
    ''' multiplies it, so two calls with 2 leave 4.
    ''' </summary>
    Public mRapportPolice As Double = 1
    ''' <summary>
    ''' Part of the layer key that Redraw builds; it must not be Nothing there, because it is
    ''' upper-cased.
    ''' </summary>
    Public mID As String

    ''' <summary>
    ''' Wanted tick step per axis. Manual axes never step by less than a twentieth of the range or
    ''' 1, and automatic axes cap the step at 20.
    ''' </summary>
    Public mPasX As Double
    Public mPasY As Double
    ''' <summary>
    ''' Displayed ranges. GetGraphNormal uses all four, while GetGraphIntervalle takes X from the
    ''' data and only Y from here.
    ''' </summary>
    Public mMinX As Double
    Public mMinY As Double
    Public mMaxX As Double
    Public mMaxY As Double
    ''' <summary>
    ''' Which per-interval value an Intervalle chart plots; oP.GetValueIntervalle turns it into
    ''' numbers.
    ''' </summary>
    Public mIntervalleType As GraphIntervalleType

    'Les VarX et Y si graph type normal
    Public mVarX As String
    ''' <summary>
    ''' Keys into oP.mAttributeSeries. Both must exist for any chart to be built, even an Intervalle
    ''' chart whose Y values come from the intervals.
    ''' </summary>
    Public mVarY As String

    ' A new chart draws with the built-in presets of the Graph part (Defaut of each kind).
    Public mCadre As String = "Defaut"
    Public mSpline As String = "Defaut"
    Public mBarre As String = "Defaut"
    Public mBord As String = "Defaut"
    Public mTexteGauche As String = "Defaut"
    Public mTexteBas As String = "Defaut"
    Public mTitreGauche As String = "Defaut"
    Public mTitreBas As String = "Defaut"
    Public mAncre As AncreEnum
    Public mCadreDispo As Rectangle
    Public mIsAffiche As Boolean
    Public mIsCadre As Boolean
    Public mManager As MyDockManager

    ''' <summary>
    ''' Layer key, rewritten by each Redraw.
    ''' </summary>
    Public mCalque As String
    ''' <summary>
    ''' Reverse of GetLibelleIntervalleType by exact match on the French label, so "Pente moyenne"
    ''' gives PenteMoyenne. An unmatched label returns the enum's zero value rather than raising an
    ''' error.
    ''' </summary>
    Public Shared Function GetIntervalleTypeFromLibelle(ByVal libelle As String) As GraphIntervalleType
        For Each h As GraphIntervalleType In GetType(GraphIntervalleType).GetEnumValues
            If GetLibelleIntervalleType(h) = libelle Then
                Return h
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Display label for each interval type; a value not listed in the Select returns Nothing.
    ''' GetIntervalleTypeFromLibelle relies on these strings staying distinct.
    ''' </summary>
    Public Shared Function GetLibelleIntervalleType(ByVal Inter As GraphIntervalleType) As String
        Select Case Inter
            Case GraphIntervalleType.AltitudeMaximum
                Return "Altitude maximum"
            Case GraphIntervalleType.AltitudeMinimum
                Return "Altitude minimum"
            Case GraphIntervalleType.AltitudeMoyenne
                Return "Altitude moyenne"
            Case GraphIntervalleType.Distance
                Return "Distance"
            Case GraphIntervalleType.FrequenceMaximum
                Return "Fréquence maximum"
            Case GraphIntervalleType.FrequenceMinimum
                Return "Fréquence minimum"
            Case GraphIntervalleType.FrequenceMoyenne
                Return "Fréquence moyenne"
            Case GraphIntervalleType.PenteMaximum
                Return "Pente maximum"
            Case GraphIntervalleType.PenteMinimum
                Return "Pente minimum"
            Case GraphIntervalleType.PenteMoyenne
                Return "Pente moyenne"
            Case GraphIntervalleType.Temps
                Return "Temps"
            Case GraphIntervalleType.VitesseMaximum
                Return "Vitesse maximum"
            Case GraphIntervalleType.VitesseMinimum
                Return "Vitesse minimum"
            Case GraphIntervalleType.VitesseMoyenne
                Return "Vitesse moyenne"
        End Select

    End Function
    ''' <summary>
    ''' Caption for the chart. With mVarX "Distance" and interval type PenteMoyenne it gives
    ''' "Distance / Pente moyenne"; a Normal chart joins the two series names.
    ''' </summary>
    Public ReadOnly Property Libelle()
        Get
            Select Case mTypeGraph
                Case TypeGraph.Intervalle
                    Return mVarX & " / " & GetLibelleIntervalleType(mIntervalleType)
                Case TypeGraph.Normal
                    Return mVarX & " / " & mVarY
            End Select

        End Get
    End Property
    ''' <summary>
    ''' Reads or replaces the trace's own series under mVarX, so setting it changes the trace's data
    ''' rather than a copy held here.
    ''' </summary>
    Public Property SerieX() As Selrazo.Utilities.MySerie
        Get
            Return oP.mAttributeSeries(mVarX)
        End Get
        Set(ByVal value As Selrazo.Utilities.MySerie)
            oP.mAttributeSeries(mVarX) = value
        End Set
    End Property
    Public Property SerieY() As Selrazo.Utilities.MySerie
        Get
            Return oP.mAttributeSeries(mVarY)
        End Get
        Set(ByVal value As Selrazo.Utilities.MySerie)
            oP.mAttributeSeries(mVarY) = value
        End Set
    End Property

    ''' <summary>
    ''' Only the anchor is taken from the group.
    ''' </summary>
    Public Sub GetProprietesFromGroupe(ByVal g As MyDockManager) Implements IDockable.GetProprietesFromGroupe
        mAncre = g.mAncre
    End Sub
    Public Property IsAffiche() As Boolean Implements IDockable.IsAffiche
        Get
            Return mIsAffiche
        End Get
        Set(ByVal value As Boolean)
            mIsAffiche = value
        End Set
    End Property
    Public Property IsCadre() As Boolean Implements IDockable.IsCadre
        Get
            Return mIsCadre
        End Get
        Set(value As Boolean)
            mIsCadre = value
        End Set
    End Property

    ''' <summary>
    ''' The map of the trace's parent; both getting and setting need oP and oP.oParent to be set.
    ''' </summary>
    Public Property Carte() As ICarte Implements IDockable.Carte
        Get
            Return oP.oParent.oC
        End Get
        Set(ByVal value As ICarte)
            oP.oParent.oC = value
        End Set
    End Property
    Public Property CadreDispo() As Rectangle Implements IDockable.CadreDispo
        Get
            Return mCadreDispo
        End Get
        Set(ByVal value As Rectangle)
            mCadreDispo = value
        End Set
    End Property
    Public Property DockManager() As MyDockManager Implements IDockable.DockManager
        Get
            Return mManager
        End Get
        Set(ByVal value As MyDockManager)
            mManager = value
        End Set
    End Property

    Public Property Id() As String
        Get
            Return mID
        End Get
        Set(ByVal value As String)
            mID = value
        End Set
    End Property

    Public Property Calque() As String Implements IDockable.Calque
        Get
            Return mCalque
        End Get
        Set(ByVal value As String)
            mCalque = value
        End Set
    End Property
    ''' <summary>
    ''' Leaving the top or bottom edge for another anchor cuts the width to a third, leaving a side
    ''' edge cuts the height to a third (as for the titles); the dock manager then lays the anchors
    ''' out again.
    ''' </summary>
    Public Sub SetAncrage(ByVal A As AncreEnum) Implements IDockable.SetAncrage
        ' The test compares the old anchor in mAncre with the new one in A, so moving between Haut
        ' and Bas, or between Gauche and Droite, keeps the size. A 764 by 229 chart moving from
        ' Haut to Gauche becomes 255 by 229, since 764 / 3 is rounded on conversion to Integer.
        ' DockManager must be set before this call.
        Select Case mAncre
            Case AncreEnum.Haut, AncreEnum.Bas
                If Not (A = AncreEnum.Bas Or A = AncreEnum.Haut) Then Bounds = New Rectangle(Bounds.X, Bounds.Y, Bounds.Width / 3, Bounds.Height)
            Case AncreEnum.Gauche, AncreEnum.Droite
                If Not (A = AncreEnum.Gauche Or A = AncreEnum.Droite) Then Bounds = New Rectangle(Bounds.X, Bounds.Y, Bounds.Width, Bounds.Height / 3)
        End Select
        mAncre = A
        DockManager.RecalculAncrage()
    End Sub

    Public Property Ancre() As AncreEnum Implements IDockable.Ancre
        Get
            Return mAncre
        End Get
        Set(ByVal value As AncreEnum)
            mAncre = value
        End Set
    End Property
    Public Property Bounds() As Rectangle Implements IDockable.Bounds
        Get
            Return mBoundsGraph
        End Get
        Set(ByVal value As Rectangle)
            mBoundsGraph = value
        End Set
    End Property

    ''' <summary>
    ''' Scales position and size by R and compounds R into mRapportPolice, so later non-edition
    ''' renders also grow margins and fonts. With R 1.5 the default 764 by 229 becomes 1146 by 344,
    ''' because 343.5 rounds to even on conversion.
    ''' </summary>
    Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double)
        Bounds = New Rectangle(mBoundsGraph.X * R,
                               mBoundsGraph.Y * R,
                                mBoundsGraph.Width * R,
                                mBoundsGraph.Height * R)
        mRapportPolice *= R
    End Sub
    ''' <summary>
    ''' Moves or resizes the graph to R; Redessine redraws the trace's graphs.
    ''' </summary>
    Public Sub ChangeBounds(ByVal R As Rectangle, ByVal Redessine As Boolean)
        Bounds = R
        If Redessine AndAlso oP IsNot Nothing Then oP.RedrawGraphs()
    End Sub
    Public Sub ChangeSize(ByVal s As Size)
        Bounds = New Rectangle(mBoundsGraph.X, mBoundsGraph.Y, s.Width, s.Height)
    End Sub
    Public Sub ChangeLocation(ByVal pt As Point)
        Bounds = New Rectangle(pt.X, pt.Y, mBoundsGraph.Width, mBoundsGraph.Height)
    End Sub
    ''' <summary>
    ''' FromClone True leaves the ranges and image alone, because a clone already carries the copied
    ''' min/max and mBoundsReel. Otherwise the ranges are set from the data and a first image is
    ''' built with mRapportPolice applied.
    ''' </summary>
    Public Sub SetParent(ByVal T As MyTraceGPS, ByVal FromClone As Boolean)
        oP = T
        If FromClone = False Then
            SetReelsBounds()
            SetGraph()
        End If
    End Sub
    Public Sub InitialiseBounds()
        ' A missing series leaves mBoundsReel Nothing, which makes SetReelsBounds skip SetMinMax.
        Dim serieX As Utilities.MySerie = oP.mAttributeSeries(mVarX)
        Dim serieY As Utilities.MySerie = oP.mAttributeSeries(mVarY)
        If serieY Is Nothing Or serieX Is Nothing Then Exit Sub
        Dim xMin As Double = serieX.GetMinValue
        Dim yMin As Double = serieY.GetMinValue
        Dim xMax As Double = serieX.GetMaxValue
        Dim yMax As Double = serieY.GetMaxValue
        ' For Intervalle charts the Y range covers the per-interval values instead of the raw Y
        ' values, using the same bucket walk as GetGraphIntervalle, so the bars fit.
        If Me.mTypeGraph = TypeGraph.Intervalle Then
            ' Bucket width is the distance interval, or the time interval when X holds dates.
            Dim inter As Double = mIntervalleDistance
            If serieX.IsDate Then inter = mIntervalleTemps
            Dim previous As Integer = 0
            yMax = Double.MinValue
            yMin = Double.MaxValue
            ' Bucket ends are xMin + inter, xMin + 2·inter and so on, up to xMax. With X from 0 to
            ' 2500 and inter 1000 the ends are 1000 and 2000, and points past 2000 fall in no
            ' bucket.
            For xb As Double = xMin + inter To xMax Step inter
                Dim index As Integer
                ' Scans forward from the previous boundary to the first point at or past xb. The
                ' loop bound keeps index at most Count - 1, and the points from previous to index
                ' form the bucket passed to GetValueIntervalle.
                For index = previous To serieX.Count - 2
                    If serieX.Item(index).Valeur >= xb Then Exit For
                Next
                Dim y As Double = oP.GetValueIntervalle(mIntervalleType, previous, index)
                If y > yMax Then
                    yMax = y
                End If
                If y < yMin Then
                    yMin = y
                End If
                ' The next bucket starts where this one ended, so each point is scanned once
                ' across all buckets.
                previous = index
            Next
        End If
        mBoundsReel = New MyRectangleF(New MyTriPoint(xMin, yMin), New MyTriPoint(xMax, yMax))
        SetMinMax(mBoundsReel.X, mBoundsReel.Right, mBoundsReel.Y, mBoundsReel.Bottom, False)
    End Sub

    Public Sub SetReelsBounds()
        ' Extents are computed only once. While mBoundsReel is set, each call restores the stored
        ' ranges and overwrites any range set since through SetMinMax.
        If mBoundsReel Is Nothing Then
            InitialiseBounds()
        End If
        If mBoundsReel IsNot Nothing Then
            SetMinMax(mBoundsReel.X, mBoundsReel.Right, mBoundsReel.Y, mBoundsReel.Bottom, False)
        End If
    End Sub
    ''' <summary>
    ''' Redraw True rebuilds mBMPGraph in edition mode, without mRapportPolice scaling.
    ''' </summary>
    Public Sub SetPas(ByVal x As Double, ByVal y As Double, ByVal Redraw As Boolean)
        mPasX = x
        mPasY = y
        If Redraw Then SetGraph(True)
    End Sub
    ''' <summary>
    ''' Values are stored as given; nothing here checks that a minimum is below its maximum.
    ''' </summary>
    Public Sub SetMinMax(ByVal minx As Double, ByVal maxx As Double, ByVal miny As Double, ByVal maxy As Double, ByVal Redraw As Boolean)
        mMinX = minx
        mMaxX = maxx
        mMinY = miny
        mMaxY = maxy
        If Redraw Then SetGraph(True)
    End Sub

    ''' <summary>
    ''' Converts a pixel of the chart image to data coordinates by removing the left and top margins
    ''' and inverting mGr's scaling. It is valid only for the mGr of the last image built.
    ''' </summary>
    Public Function GetReelleCoordonnesFromGraph(ByVal x As Single, ByVal y As Single) As PointF
        Return New PointF(mGr.CoordInvX(x - mGr.MargeGaucheDroite.X), mGr.CoordInvY(y - mGr.MargeHautBas.Y))
    End Function

    ''' <summary>
    ''' Paints only after Redraw has produced mTempBmp. When mIsBoundsChanged is set, it first
    ''' rebuilds mBMPGraph through SetGraph and paints a copy of that image instead.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics)
        If mTempBmp IsNot Nothing Then
            If mIsBoundsChanged Then
                SetGraph()
                mTempBmp = mBMPGraph.Clone
                mIsBoundsChanged = False
            End If
            g.DrawImage(mTempBmp, mBoundsGraph)
        End If
    End Sub


    ''' <summary>
    ''' Handed to the dock manager as the layer's object; it is the chart itself.
    ''' </summary>
    Private Function GetCalqueObject() As Object
        Return Me
    End Function


    ''' <summary>
    ''' Needs the trace, its parent and its map; if any is missing, the method does nothing.
    ''' </summary>
    Public Sub Redraw()
        If oP Is Nothing Then Exit Sub
        If oP.oParent Is Nothing Then Exit Sub
        If oP.oParent.oC Is Nothing Then Exit Sub

        Dim parid As String = oP.mID.ToUpper
        ' With Id "g1" and trace ID "t7" the key is "TRACES G1 T7". The same key removes the chart
        ' in the Else branch.
        Dim key As String = ("TRACES").ToUpper & " " & Id.ToUpper & " " & parid
        Calque = key
        ' The chart is shown only when the trace has entries in mOp and IsAffiche is True;
        ' otherwise it leaves the dock manager.
        If oP.mOp.Count > 0 And IsAffiche Then
            oP.oParent.oC.DockManager.Add(Me, AddressOf Draw, AddressOf GetCalqueObject)
            ' Rendered with IsEdition False, so mRapportPolice scales margins and fonts here,
            ' unlike edition renders.
            mTempBmp = GetGraph(mBoundsGraph.Width, mBoundsGraph.Height, False)
            oP.oParent.oC.DockManager.Redraw(oP.oParent.oC, Me)
        Else
            oP.oParent.oC.DockManager.Remove(key)
        End If
    End Sub
    ''' <summary>
    ''' After rebuilding, the trace's InvalidateSub, when set, lets its view repaint.
    ''' </summary>
    Public Sub SetGraph(Optional ByVal IsEdition As Boolean = False)

        If oP Is Nothing Then Exit Sub
        mBMPGraph = GetGraph(mBoundsGraph.Width, mBoundsGraph.Height, IsEdition)
        If oP.InvalidateSub IsNot Nothing Then oP.InvalidateSub.Invoke()
    End Sub
    ''' <summary>
    ''' Dispatches on mTypeGraph. Each builder returns Nothing when oP or either series is missing.
    ''' </summary>
    Public Function GetGraph(ByVal Width As Integer, ByVal Height As Integer, ByVal IsEdition As Boolean) As System.Drawing.Bitmap
        If mTypeGraph = TypeGraph.Normal Then
            Return GetGraphNormal(Width, Height, IsEdition)
        ElseIf mTypeGraph = TypeGraph.Intervalle Then
            Return GetGraphIntervalle(Width, Height, IsEdition)
        End If
    End Function
    Private Function GetGraphNormal(ByVal Width As Integer, ByVal Height As Integer, ByVal IsEdition As Boolean) As System.Drawing.Bitmap
        If oP Is Nothing Then Return Nothing
        If Not oP.mAttributeSeries.mSeries.ContainsKey(mVarX) Or Not oP.mAttributeSeries.mSeries.ContainsKey(mVarY) Then Exit Function
        ' A new MyGraph per call drops the items of the previous render; the old one is disposed
        ' first.
        mGr.Dispose()
        mGr = New MyGraph
        ' Negative sizes are taken as their absolute value.
        mGr.BMP_WIDTH = Math.Abs(Width)
        mGr.BMP_HEIGHT = Math.Abs(Height)
        'Ajout  l'objet mGr.oCadre du catalogue de formes du cadre
        Dim C As New MyCadre(mGr, mCadre)
        ' Edition renders keep the preset margins; map renders scale them by mRapportPolice.
        If IsEdition = False Then
            C.MargeBas *= mRapportPolice
            C.MargeHaut *= mRapportPolice
            C.MargeGauche *= mRapportPolice
            C.MargeDroite *= mRapportPolice
        End If
        mGr.Cadre(C)

        'Ajout manuel de l'objet mGr.mItems Objet Spline de la Oop
        With mGr
            ' Axis scaling comes from the stored ranges, not from the data.
            .InitMinMax(mMinX, mMinY, mMaxX, mMaxY)
        End With
        Dim S As New MySpline(mSpline)
        ' The group number follows the splines already in this new graph, so the first spline gets
        ' 1.
        S.Groupe = mGr.mItems.CountGroupe(IGraphItem.TypeItem.Spline) + 1
        Dim serieX As Utilities.MySerie = oP.mAttributeSeries.mSeries(mVarX)
        Dim serieY As Utilities.MySerie = oP.mAttributeSeries.mSeries(mVarY)
        S.mSeries.Clear()
        S.mSeries.mX = serieX
        S.mSeries.mSeries.Add(serieY)
        mGr.AddItem(S)

        ' Manual axes list their tick values here; the automatic branch gives mGr a step instead.
        If mIsAutoAxe = False Then
            'Ajout manuel de l'objet mGr.mItems.mobjet 3DGraphReal de l'axe des abscisses
            Dim fin As Double = serieX(serieX.Count - 1).Valeur
            Dim tt As New ArrayList
            ' The tick step is at least a twentieth of the X range, so the axis carries about 21
            ' ticks at most. With a range of 0 to 1000 and mPasX 10, the step is 50. The loop
            ' variable is an Integer, so ticks fall on whole values, one apart at least (a step under 1
            ' rounded to 0 and never ended). They stop at the last X value
            ' of the series, not at mMaxX.
            For i As Integer = mMinX To fin Step Math.Max(Math.Max((mMaxX - mMinX) / 20, mPasX), 1)
                tt.Add(i)
            Next
            Dim axeX As New MyOrdonnee(mBord)
            axeX.Groupe = 1
            axeX.IsSchema = False
            axeX.mSeries.Clear()
            axeX.mSeries.mX = New Utilities.MySerie("X", serieX.mT, serieX.mFormat, "", tt)
            mGr.AddItem(axeX)

            'Ajout  l'objet mGr.mItems libelles du catalogue de formes de la abscisse
            Dim LA As New MyLabelAbscisse(mTexteBas)
            LA.Groupe = mGr.mItems.CountGroupe(IGraphItem.TypeItem.LabelAbscisse) + 1
            ' X labels sit at the bottom of the Y range, and Y labels (RefValue mMinX) at the left
            ' of the X range, shifted 25 pixels down and 30 pixels left respectively.
            LA.RefValue = mMinY
            LA.mSeries.Clear()
            LA.mSeries.mX = New Utilities.MySerie("X", serieX.mT, serieX.mFormat, "", tt)
            LA.Offset = New Point(0, 25)
            If IsEdition = False Then LA.PoliceValeurs.ChangeRapportObjects(mRapportPolice)
            If IsEdition = False Then LA.PoliceAbscisses.ChangeRapportObjects(mRapportPolice)
            mGr.AddItem(LA)


            'Ajout  l'objet mGr.mItems libelles du catalogue de formes de la ordonnee
            Dim LO As New MyLabelOrdonnee(mTexteGauche)
            LO.Groupe = mGr.mItems.CountGroupe(IGraphItem.TypeItem.labelOrdonnee) + 1
            LO.RefValue = mMinX
            LO.Offset = New Point(-30, 0)
            If IsEdition = False Then LO.PoliceValeurs.ChangeRapportObjects(mRapportPolice)
            If IsEdition = False Then LO.PoliceAbscisses.ChangeRapportObjects(mRapportPolice)


            'Ajout manuel de l'objet mGr.mItems.mobjet 3DGraphReal de l'axe des ordonnes
            Dim fin2 As Double = serieY.GetMaxValue
            Dim tt2 As New ArrayList
            For i As Integer = mMinY To fin2 Step Math.Max(Math.Max((mMaxY - mMinY) / 20, mPasY), 1)
                tt2.Add(i)
            Next
            Dim axeY As New MyAbscisse(mBord)
            axeY.Groupe = 1
            axeY.IsSchema = False
            axeY.mSeries.Clear()
            axeY.mSeries.mX = New Utilities.MySerie("X", serieY.mT, serieY.mFormat, "", tt2)
            mGr.AddItem(axeY)

            ' LO receives the Y ticks only now, after tt2 is built, and is added after the Y axis.
            LO.mSeries.Clear()
            LO.mSeries.mX = New Utilities.MySerie("X", serieY.mT, serieY.mFormat, "", tt2)
            mGr.AddItem(LO)
        Else

            ' The step is capped at 20 and the capped value stays in mPasX, so later renders and
            ' clones see 20. Math.Max below keeps it at least 1.
            If mPasX > 20 Then mPasX = 20
            'Ajout  l'objet mGr.mItems libelles du catalogue de formes de la abscisse
            Dim LA As New MyLabelAbscisse(mTexteBas)
            LA.Groupe = mGr.mItems.CountGroupe(IGraphItem.TypeItem.LabelAbscisse) + 1
            If IsEdition = False Then LA.PoliceValeurs.ChangeRapportObjects(mRapportPolice)
            If IsEdition = False Then LA.PoliceAbscisses.ChangeRapportObjects(mRapportPolice)
            mGr.SetAutomatiqueLabelAbscisses(LA, Math.Max(1, mPasX), mMinY, mBord, serieX.mT)


            'Ajout  l'objet mGr.mItems libelles du catalogue de formes de la ordonnee
            If mPasY > 20 Then mPasY = 20
            Dim LO As New MyLabelOrdonnee(mTexteGauche)
            LO.Groupe = mGr.mItems.CountGroupe(IGraphItem.TypeItem.labelOrdonnee) + 1
            If IsEdition = False Then LO.PoliceValeurs.ChangeRapportObjects(mRapportPolice)
            If IsEdition = False Then LO.PoliceAbscisses.ChangeRapportObjects(mRapportPolice)
            mGr.SetAutomatiqueLabelOrdonnees(LO, Math.Max(1, mPasY), mMinX, mBord, serieY.mT, serieY.mFormat)
        End If
        'Ajout  l'objet mGr.mItems.mobjet 3DGraphReal de l'axe des abscisses
        Dim LT As New MyLabelTitre(mTitreBas)
        ' The bottom title is centred 10 pixels above the lower edge and the left title sits 10
        ' pixels from the left edge. Each shows the series Label, or its Nom when Label is empty.
        LT.Coord1 = New PointF(Width / 2, Height - 10)
        LT.Texte.MacroTexte = IIf(serieX.Label = "", serieX.Nom, serieX.Label)
        If IsEdition = False Then LT.Texte.ChangeRapportObjects(mRapportPolice)
        mGr.AddItem(LT)


        'Ajout  l'objet mGr.mItems.mobjet 3DGraphReal de l'axe des ordonnes
        Dim LT2 As New MyLabelTitre(mTitreGauche)
        LT2.Coord1 = New PointF(10, Height / 2)
        LT2.Texte.MacroTexte = IIf(serieY.Label = "", serieY.Nom, serieY.Label)
        If IsEdition = False Then LT2.Texte.ChangeRapportObjects(mRapportPolice)
        mGr.AddItem(LT2)

        ' Optional top title, 15 pixels from the top, styled by mTexteTitre and showing mTitre.
        If mIsTitre Then
            Dim LT3 As New MyLabelTitre(mTexteTitre)
            LT3.Coord1 = New PointF(Width / 2, 15)
            LT3.Texte.MacroTexte = mTitre
            If IsEdition = False Then LT3.Texte.ChangeRapportObjects(mRapportPolice)
            mGr.AddItem(LT3)
        End If
        mGr.ReDraw()


        ' The image is taken at the engine's size and stamped with the configured map image
        ' resolution.
        Dim Bt As Bitmap = mGr.GetBitmap(mGr.BMP_WIDTH, mGr.BMP_HEIGHT)
        Bt.SetResolution(Config.Déclarations.CONFIG.CARTE.ImageResolution, Config.Déclarations.CONFIG.CARTE.ImageResolution)
        Return Bt

    End Function
    Private Function GetGraphIntervalle(ByVal Width As Integer, ByVal Height As Integer, ByVal IsEdition As Boolean) As System.Drawing.Bitmap
        If oP Is Nothing Then Return Nothing
        ' mVarY must exist even though the Y values come from the intervals.
        If Not oP.mAttributeSeries.mSeries.ContainsKey(mVarX) Or Not oP.mAttributeSeries.mSeries.ContainsKey(mVarY) Then Exit Function

        mGr.Dispose()
        mGr = New MyGraph
        mGr.BMP_WIDTH = Math.Abs(Width)
        mGr.BMP_HEIGHT = Math.Abs(Height)
        'Ajout  l'objet mGr.oCadre du catalogue de formes du cadre
        Dim C As New MyCadre(mGr, mCadre)
        If IsEdition = False Then
            C.MargeBas *= mRapportPolice
            C.MargeHaut *= mRapportPolice
            C.MargeGauche *= mRapportPolice
            C.MargeDroite *= mRapportPolice
        End If
        mGr.Cadre(C)

        Dim serieX As Utilities.MySerie = oP.mAttributeSeries.mSeries(mVarX)
        ' Reference series for the interval type, used only for the type and format of the bar
        ' values.
        Dim serieY As Utilities.MySerie = oP.GetIntervalleSerieReference(mIntervalleType)
        ' The names are swapped: xmin gets the largest X and xmax the smallest, so InitMinMax
        ' below still receives min then max. The X range follows the data, while Y uses mMinY and
        ' mMaxY.
        Dim xmin As Double = serieX.GetMaxValue
        Dim xmax As Double = serieX.GetMinValue
        'Ajout manuel de l'objet mGr.mItems Objet Spline de la Oop
        With mGr
            .InitMinMax(xmax, mMinY, xmin, mMaxY)
        End With
        Dim S2 As New MyBarre(mBarre)
        S2.Groupe = mGr.mItems.CountGroupe(IGraphItem.TypeItem.bARRE) + 1
        Dim Inter As Double = mIntervalleDistance
        If serieX.IsDate Then Inter = mIntervalleTemps
        Dim xabs As New ArrayList
        Dim xlab As New ArrayList
        Dim yab As New ArrayList
        Dim previous As Integer = 0
        Dim index As Integer
        ' Each bucket gives a bar centred half a bucket back from its end, a label at the end, and
        ' a value from GetValueIntervalle. With X from 0 to 2500 and Inter 1000, bars are centred
        ' at 500 and 1500 and labelled 1000 and 2000.
        For xb As Double = xmax + Inter To xmin Step Inter
            xabs.Add(xb - Inter / 2)
            xlab.Add(xb)
            For index = previous To serieX.Count - 2
                If serieX.Item(index).Valeur >= xb Then Exit For
            Next
            Dim y As Double = oP.GetValueIntervalle(mIntervalleType, previous, index)
            yab.Add(y)
            previous = index
        Next
        Dim yserie As New Utilities.MySerie("Y", serieY.mT, serieY.mFormat, "", yab)


        ' Bar width is set to the bucket width Inter.
        S2.Largeur = Inter
        S2.mSeries.Clear()
        S2.mSeries.mX = New Utilities.MySerie("X", serieX.mT, serieX.mFormat, "", xabs)
        S2.mSeries.mSeries.Add(yserie)
        mGr.AddItem(S2)

        'Ajout  l'objet mGr.mItems libelles du catalogue de formes de la abscisse
        Dim LA As New MyLabelAbscisse(mTexteBas)
        LA.Groupe = mGr.mItems.CountGroupe(IGraphItem.TypeItem.LabelAbscisse) + 1
        ' Labels mark bucket ends; unlike GetGraphNormal, they are always placed by hand, whatever
        ' mIsAutoAxe says.
        LA.RefValue = mMinY
        LA.mSeries.Clear()
        LA.mSeries.mX = New Utilities.MySerie("X", serieX.mT, serieX.mFormat, "", xlab)
        LA.Offset = New Point(0, 25)
        If IsEdition = False Then LA.PoliceValeurs.ChangeRapportObjects(mRapportPolice)
        If IsEdition = False Then LA.PoliceAbscisses.ChangeRapportObjects(mRapportPolice)
        mGr.AddItem(LA)

        If mIsAutoAxe = False Then
            'Ajout  l'objet mGr.mItems libelles du catalogue de formes de la ordonnee
            Dim LO As New MyLabelOrdonnee(mTexteGauche)
            LO.Groupe = mGr.mItems.CountGroupe(IGraphItem.TypeItem.labelOrdonnee) + 1
            LO.RefValue = mMinX
            LO.Offset = New Point(-30, 0)
            'Ajout manuel de l'objet mGr.mItems.mobjet 3DGraphReal de l'axe des ordonnes
            Dim fin2 As Double = yserie.GetMaxValue
            Dim yabs As New ArrayList
            For i As Integer = mMinY To fin2 Step Math.Max(Math.Max((mMaxY - mMinY) / 20, mPasY), 1)
                yabs.Add(i)
            Next
            Dim axeY As New MyAbscisse(mBord)
            axeY.Groupe = 1
            axeY.IsSchema = False
            axeY.mSeries.Clear()
            axeY.mSeries.mX = New Utilities.MySerie("X", yserie.mT, yserie.mFormat, "", yabs)
            mGr.AddItem(axeY)

            LO.mSeries.Clear()
            LO.mSeries.mX = New Utilities.MySerie("X", yserie.mT, yserie.mFormat, "", yabs)
            If IsEdition = False Then LO.PoliceValeurs.ChangeRapportObjects(mRapportPolice)
            If IsEdition = False Then LO.PoliceAbscisses.ChangeRapportObjects(mRapportPolice)
            mGr.AddItem(LO)
        Else
            If mPasY > 20 Then mPasY = 20

            'Ajout  l'objet mGr.mItems libelles du catalogue de formes de la ordonnee
            Dim LO As New MyLabelOrdonnee(mTexteGauche)
            LO.Groupe = mGr.mItems.CountGroupe(IGraphItem.TypeItem.labelOrdonnee) + 1
            If IsEdition = False Then LO.PoliceValeurs.ChangeRapportObjects(mRapportPolice)
            If IsEdition = False Then LO.PoliceAbscisses.ChangeRapportObjects(mRapportPolice)
            mGr.SetAutomatiqueLabelOrdonnees(LO, Math.Max(1, mPasY), mMinX, mBord, yserie.mT, yserie.mFormat)
        End If

        'Ajout  l'objet mGr.mItems.mobjet 3DGraphReal de l'axe des abscisses
        Dim LT As New MyLabelTitre(mTitreBas)
        LT.Coord1 = New PointF(Width / 2, Height - 10)
        LT.Texte.MacroTexte = IIf(serieX.Label = "", serieX.Nom, serieX.Label)
        If IsEdition = False Then LT.Texte.ChangeRapportObjects(mRapportPolice)
        mGr.AddItem(LT)


        'Ajout  l'objet mGr.mItems.mobjet 3DGraphReal de l'axe des ordonnes
        Dim LT2 As New MyLabelTitre(mTitreGauche)
        LT2.Coord1 = New PointF(10, Height / 2)
        ' The left title names the interval type instead of the Y series.
        LT2.Texte.MacroTexte = GetLibelleIntervalleType(mIntervalleType)
        If IsEdition = False Then LT2.Texte.ChangeRapportObjects(mRapportPolice)
        mGr.AddItem(LT2)


        If mIsTitre Then
            Dim LT3 As New MyLabelTitre(mTexteTitre)
            LT3.Coord1 = New PointF(Width / 2, 15)
            LT3.Texte.MacroTexte = mTitre
            If IsEdition = False Then LT3.Texte.ChangeRapportObjects(mRapportPolice)
            mGr.AddItem(LT3)
        End If
        mGr.ReDraw()


        Dim Bt As Bitmap = mGr.GetBitmap(mGr.BMP_WIDTH, mGr.BMP_HEIGHT)
        Bt.SetResolution(Config.Déclarations.CONFIG.CARTE.ImageResolution, Config.Déclarations.CONFIG.CARTE.ImageResolution)
        Return Bt
    End Function

    ''' <summary>
    ''' Returns Nothing unless this is an Intervalle chart with both series present. The trace
    ''' builds the series with the same bucket width as the bars.
    ''' </summary>
    Public Function GetSeriesIntervalle() As Utilities.MySeries
        If mTypeGraph <> TypeGraph.Intervalle Then Return Nothing
        If oP Is Nothing Then Return Nothing
        If Not oP.mAttributeSeries.mSeries.ContainsKey(mVarX) Or Not oP.mAttributeSeries.mSeries.ContainsKey(mVarY) Then Return Nothing
        Dim serieX As Utilities.MySerie = oP.mAttributeSeries.mSeries(mVarX)
        Dim Inter As Double = mIntervalleDistance
        If serieX.IsDate Then Inter = mIntervalleTemps
        Return oP.GetSeriesIntervalle(Inter, mVarX, mVarY)
    End Function
    ''' <summary>
    ''' Passes the same bucket width as the drawing to the trace, which shows the intervals.
    ''' </summary>
    Public Sub ViewIntervalles()
        If mTypeGraph <> TypeGraph.Intervalle Then Exit Sub
        Dim serieX As Utilities.MySerie = oP.mAttributeSeries.mSeries(mVarX)
        Dim Inter As Double = mIntervalleDistance
        If serieX.IsDate Then Inter = mIntervalleTemps
        oP.ViewIntervalles(Inter, mVarX, mVarY)
    End Sub
    ''' <summary>
    ''' Copies only the style names, auto-axis flag, anchor and bounds. Data keys, ranges, steps,
    ''' scale and title text stay as they were, so a chart can take another's look without its data.
    ''' </summary>
    Public Sub GetProprietesFrom(ByVal it As MyTraceGraph)
        mTitreGauche = it.mTitreGauche
        mTitreBas = it.mTitreBas
        mTexteGauche = it.mTexteGauche
        mTexteBas = it.mTexteBas
        mSpline = it.mSpline
        mBarre = it.mBarre
        mBord = it.mBord
        mCadre = it.mCadre
        mIsAutoAxe = it.mIsAutoAxe
        mTexteTitre = it.mTexteTitre
        mAncre = it.mAncre
        Bounds = it.mBoundsGraph
    End Sub
    ''' <summary>
    ''' Copies the drawing state, ranges, data keys and interval settings of it, but keeps this
    ''' chart's trace, ID, layer key, dock manager and frame flag.
    ''' </summary>
    Public Sub CloneGetProprietesFrom(ByVal it As MyTraceGraph)
        mIsTitre = it.mIsTitre
        mTitre = it.mTitre
        mTexteTitre = it.mTexteTitre
        mRapportPolice = it.mRapportPolice
        mTitreGauche = it.mTitreGauche
        mTitreBas = it.mTitreBas
        mTexteGauche = it.mTexteGauche
        mTexteBas = it.mTexteBas
        mSpline = it.mSpline
        mBord = it.mBord
        mCadre = it.mCadre
        mBarre = it.mBarre

        mPasX = it.mPasX
        mPasY = it.mPasY
        mMinX = it.mMinX
        mMinY = it.mMinY
        mMaxX = it.mMaxX
        mMaxY = it.mMaxY

        mAncre = it.mAncre
        mIsAffiche = it.mIsAffiche
        mBoundsGraph = it.mBoundsGraph
        If it.mBoundsReel IsNot Nothing Then
            mBoundsReel = it.mBoundsReel.Clone
        End If
        mVarX = it.mVarX
        mVarY = it.mVarY
        mTypeGraph = it.mTypeGraph
        mIntervalleDistance = it.mIntervalleDistance
        mIntervalleTemps = it.mIntervalleTemps
        mIntervalleType = it.mIntervalleType
        mIsAutoAxe = it.mIsAutoAxe

    End Sub
    ''' <summary>
    ''' The new chart shares this one's trace and dock manager, and its mBoundsReel comes from
    ''' mBoundsReel.Clone. No bitmap or MyGraph is carried over, so Draw paints nothing until Redraw
    ''' runs on the clone.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

        Dim My As New MyTraceGraph

        My.oP = oP
        My.mIsTitre = mIsTitre
        My.mTitre = mTitre
        My.mTexteTitre = mTexteTitre
        My.mID = mID
        My.mRapportPolice = mRapportPolice
        My.mTitreGauche = mTitreGauche
        My.mTitreBas = mTitreBas
        My.mTexteGauche = mTexteGauche
        My.mTexteBas = mTexteBas
        My.mSpline = mSpline
        My.mBord = mBord
        My.mCadre = mCadre
        My.mBarre = mBarre

        My.mPasX = mPasX
        My.mPasY = mPasY
        My.mMinX = mMinX
        My.mMinY = mMinY
        My.mMaxX = mMaxX
        My.mMaxY = mMaxY
        My.mCalque = mCalque
        My.mAncre = mAncre
        My.mManager = mManager
        My.IsCadre = mIsCadre
        My.mIsAffiche = mIsAffiche
        My.mBoundsGraph = mBoundsGraph
        If mBoundsReel IsNot Nothing Then
            My.mBoundsReel = mBoundsReel.Clone
        End If
        My.mVarX = mVarX
        My.mVarY = mVarY
        My.mTypeGraph = mTypeGraph
        My.mIntervalleDistance = mIntervalleDistance
        My.mIntervalleTemps = mIntervalleTemps
        My.mIntervalleType = mIntervalleType
        My.mIsAutoAxe = mIsAutoAxe
        Return My
    End Function


    ''' <summary>
    ''' Set by the first Dispose, which makes later calls release nothing.
    ''' </summary>
    Private disposedValue As Boolean
    ''' <summary>
    ''' True lets mGr place axis ticks and labels from mPasX and mPasY; False lists them by hand.
    ''' </summary>
    Public mIsAutoAxe As Boolean
    Public mTypeGraph As TypeGraph
    Public mTexteTitre As String = "Defaut"
    Public mTitre As String
    Public mIsTitre As Boolean
    ''' <summary>
    ''' Bucket width used when X holds dates; mIntervalleDistance is used otherwise.
    ''' </summary>
    Public mIntervalleTemps As Double
    Public mIntervalleDistance As Double
    ''' <summary>
    ''' When set, Draw rebuilds the image before painting and then clears the flag.
    ''' </summary>
    Private mIsBoundsChanged As Boolean


    ''' <summary>
    ''' mGr is disposed only together with mBMPGraph, so only after SetGraph has produced an image.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If mTempBmp IsNot Nothing Then mTempBmp.Dispose()
            If mBMPGraph IsNot Nothing Then
                mBMPGraph.Dispose()
                mGr.Dispose()
            End If

        End If
        Me.disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
End Namespace
