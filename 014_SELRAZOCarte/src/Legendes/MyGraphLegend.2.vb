' Turns a set of classification intervals into a small chart (histogram, pie, radar or density
' curve), renders it to a bitmap and places it on a map as a dockable legend item. SetGraph picks
' the builder from the chart type. Each builder either reopens a graph previously saved to mFile
' or builds a fresh MyGraph from the intervals, then redraws it and caches the image in mBMPGraph
' at the configured map resolution. Draw and IsOnGraph position that image around CenterGraph
' using SizeGraph. SetXML and GetXML round-trip the settings, EditerGraphique lets the user edit
' the graph and saves it, and ReinitialiserGraphique deletes the saved file so the next build
' starts from the intervals again.
Imports SELRAZO.Graph.Formes

Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Couches.Rapports
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Graph
Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Parseur
Imports SELRAZO.Config
Imports SELRAZO.Utilities.Schemas
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports System.Xml.XPath

Namespace Legendes

    <Serializable()> _
    Partial Public Class MyGraphLegend
        Implements ICloneable, IDisposable, ISerializable, IDockable

        '-----
        '-----
        '-----
        '-----

        '-----

#Region "linked properties"
        ''' <summary>
        ''' Live graph model that the chart builders create or reopen and that EditerGraphique hands
        ''' to the editor dialog. Both this field and mBMPGraph carry the framework's NonSerialized
        ''' marker and the project's NonSerialisable marker.
        ''' </summary>
        <NonSerialized(), NonSerialisable()> _
        Public MyGr As MyGraph
        ''' <summary>
        ''' Rendered image of MyGr, replaced at the end of each completed build or edit and drawn,
        ''' rescaled, by Draw. Dispose releases it.
        ''' </summary>
        <NonSerialized(), NonSerialisable()> _
        Public mBMPGraph As Bitmap
#End Region

#Region "Diagramme"

#End Region

        ''' <summary>
        ''' Chart kinds understood by SetGraph. GetXML writes the name of the selected value under
        ''' TypeGraph, and SetXML parses it back case-insensitively.
        ''' </summary>
        Public Enum TypeGraphEnum
            Histogramme
            Camembert
            Radar
            Densite
        End Enum

        ''' <summary>
        ''' Reads settings from the children of the node the iterator is positioned on. Each child
        ''' is looked up by name and is optional, so a missing element leaves the current value and
        ''' element order does not matter. Boolean.Parse throws on text other than True or False,
        ''' while the Enum.TryParse calls set the target field to the enum's zero value when the
        ''' text matches no member.
        ''' </summary>
        Public Sub SetXML(ByVal It As XPathNodeIterator)
            Dim ItChilds As XPathNodeIterator
            '------
            ItChilds = It.Current.Select("IsMasquer")
            If ItChilds.MoveNext Then
                Me.IsMasquer = Boolean.Parse(ItChilds.Current.Value)
            End If
            '------
            ItChilds = It.Current.Select("Ancre")
            If ItChilds.MoveNext Then
                AncreEnum.TryParse(ItChilds.Current.Value, True, Me.mAncre)
            End If
            '------
            ItChilds = It.Current.Select("TypeGraph")
            If ItChilds.MoveNext Then
                TypeGraphEnum.TryParse(ItChilds.Current.Value, True, Me.mTypeGraph)
            End If
            '------
            ItChilds = It.Current.Select("Position")
            If ItChilds.MoveNext Then
                ' Position is the chart centre, not its corner; Draw and GetBounds subtract half
                ' of SizeGraph from it.
                Me.CenterGraph = MyXML.GetPointFFromXML(ItChilds.Current.Value)
            End If
            '------
            ItChilds = It.Current.Select("Size")
            If ItChilds.MoveNext Then
                Me.SizeGraph = MyXML.GetSizeFromXML(ItChilds.Current.Value)
            End If
            '------
            ItChilds = It.Current.Select("GraphParams")
            If ItChilds.MoveNext Then
                ' The iterator is passed on still positioned on the GraphParams element, so the
                ' parameter object reads its own children from there.
                Me.mGraphParams.SetXML(ItChilds)
            End If
            '------
            ItChilds = It.Current.Select("Cadre")
            If ItChilds.MoveNext Then
                Me.mCadre = ItChilds.Current.Value
            End If
            '------
            ItChilds = It.Current.Select("TexteBas")
            If ItChilds.MoveNext Then
                Me.mTexteBas = ItChilds.Current.Value
            End If
            '------
        End Sub

        ''' <summary>
        ''' Builds the XML for this legend as a GraphLegende element at nesting depth Niveau, with
        ''' each setting one level deeper. When IsHeader is True it prefixes an XML declaration and
        ''' two line breaks, so the result can stand as a whole document. The element names match
        ''' those SetXML looks up.
        ''' </summary>
        Function GetXML(ByVal IsHeader As Boolean, ByVal Niveau As Integer) As String
            Dim StrTAB1, StrTAB2 As String
            Dim SB As New Text.StringBuilder

            StrTAB1 = ""
            For i As Integer = 1 To Niveau
                StrTAB1 &= vbTab
            Next
            StrTAB2 = StrTAB1 & vbTab

            If IsHeader Then
                SB.Append("<?xml version='1.0' encoding='UTF-8'?>")
                SB.Append(vbCrLf)
                SB.Append(vbCrLf)
            End If
            '--- Définition de la Légende
            MyXML.SetBaliseOuvre(SB, Niveau, "GraphLegende")
            MyXML.SetBalise(SB, Niveau + 1, "IsMasquer", Me.IsMasquer.ToString)
            MyXML.SetBalise(SB, (Niveau + 1), "Ancre", Me.mAncre.ToString)
            MyXML.SetBalise(SB, (Niveau + 1), "TypeGraph", Me.mTypeGraph.ToString)
            '--- Définition de la position en x et en y
            MyXML.SetBalise(SB, (Niveau + 1), "Position", MyXML.GetXMLPointF(Me.CenterGraph))
            '--- Définition de la taille
            MyXML.SetBalise(SB, (Niveau + 1), "Size", MyXML.GetXMLSize(Me.SizeGraph))
            ' Cadre and TexteBas pass through GetXMLString before being written, while SetXML
            ' stores the element text as read.
            MyXML.SetBalise(SB, (Niveau + 1), "Cadre", MyXML.GetXMLString(mcadre))
            MyXML.SetBalise(SB, (Niveau + 1), "TexteBas", MyXML.GetXMLString(mTexteBas))
            '-- Définition des éléments graphiques
            SB.Append(Me.mGraphParams.GetXML(False, Niveau + 1))
            '--- Fermeture
            MyXML.SetBaliseFerme(SB, Niveau, "GraphLegende")

            Return SB.ToString

        End Function


#Region "ReinitialiserGraphique"

        ''' <summary>
        ''' Deleting the saved graph file makes the builder called by SetGraph take its rebuild
        ''' path. The chart is then recreated from the current intervals, and any edits stored in
        ''' the file are dropped.
        ''' </summary>
        Friend Function ReinitialiserGraphique(ByVal Its As MyIntervals)

            If IO.File.Exists(Me.mFile) Then
                IO.File.Delete(Me.mFile)
            End If
            Me.SetGraph(Its)

        End Function
        ''' <summary>
        ''' Shows the graph editor on MyGr and returns True when the user confirms. On confirmation
        ''' the edited graph is saved to a file, either the graph's own mBmpFile when that exists or
        ''' a fresh temporary name. mFile then points to it, so later SetGraph calls reopen this
        ''' edited graph instead of rebuilding it. The graph is sized to SizeGraph and rendered into
        ''' mBMPGraph. On cancel nothing changes and False is returned.
        ''' </summary>
        Friend Function EditerGraphique() As Boolean
            Dim MyG As New Formes.Proprietes.GraphEditeur(Me.MyGr)

            If MyG.ShowDialog() = DialogResult.OK Then
                If Not IO.File.Exists(Me.MyGr.mBmpFile) Then
                    ' A fresh name from GetFreeFile is used when the graph has no existing file of
                    ' its own.
                    Me.mFile = Fonctions.GetFreeFile("TEMP", "DiscretisationHisto", ".mmg")
                Else
                    Me.mFile = Me.MyGr.mBmpFile
                    If Not IO.File.Exists(Me.mFile) Then
                        Me.mFile = Fonctions.GetFreeFile("TEMP", "DiscretisationHisto", ".mmg")
                    End If
                End If
                Me.MyGr.SaveAs(Me.mFile)
                ' Clears the graph's control reference before the off-screen redraw and bitmap
                ' capture below.
                Me.MyGr.setGraphControl(Nothing)
                Me.MyGr.BMP_WIDTH = Me.SizeGraph.Width
                Me.MyGr.BMP_HEIGHT = Me.SizeGraph.Height
                Me.MyGr.ReDraw()
                Me.mBMPGraph = Me.MyGr.GetBitmap(Me.SizeGraph.Width, Me.SizeGraph.Height)
                Me.mBMPGraph.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, _
                                             Déclarations.CONFIG.CARTE.ImageResolution)

                ' The dialog is disposed on both branches once its result has been used.
                MyG.Dispose()
                Return True
            Else
                MyG.Dispose()
                Return False
            End If

        End Function

#End Region

        ''' <summary>
        ''' Takes the anchor side from the dock manager group, so the item follows its group's
        ''' placement.
        ''' </summary>
        Public Sub GetProprietesFromGroupe(ByVal g As MyDockManager) Implements IDockable.GetProprietesFromGroupe
            Me.mAncre = g.mAncre
        End Sub

        ''' <summary>
        ''' Changes the anchor side. The Select works on the previous anchor. Moving between the
        ''' top/bottom pair and the left/right pair computes a rectangle with one third of the width
        ''' or height and assigns it to Bounds; moves within a pair skip that step. The new anchor
        ''' is stored before RecalculAncrage is called.
        ''' </summary>
        Public Sub SetAncrage(ByVal A As AncreEnum) Implements IDockable.SetAncrage

            Select Case Me.mAncre
                Case AncreEnum.Haut, AncreEnum.Bas
                    If Not (A = AncreEnum.Bas Or A = AncreEnum.Haut) Then
                        Me.Bounds = New Rectangle(Me.Bounds.X, Me.Bounds.Y, CInt(Me.Bounds.Width / 3), Me.Bounds.Height)
                    End If
                Case AncreEnum.Gauche, AncreEnum.Droite
                    If Not (A = AncreEnum.Gauche Or A = AncreEnum.Droite) Then
                        Me.Bounds = New Rectangle(Me.Bounds.X, Me.Bounds.Y, Me.Bounds.Width, CInt(Me.Bounds.Height / 3))
                    End If
            End Select
            Me.mAncre = A
            Me.DockManager.RecalculAncrage()
        End Sub


#Region " INTERFACE IDockable"

        ''' <summary>
        ''' Visible state for the dock manager, always the inverse of IsMasquer; setting it writes
        ''' IsMasquer.
        ''' </summary>
        Public Property IsAffiche() As Boolean Implements IDockable.IsAffiche
            Get
                Return Not Me.IsMasquer
            End Get
            Set(ByVal value As Boolean)
                Me.IsMasquer = Not value
            End Set
        End Property
        ''' <summary>
        ''' When True and the intervals' legend set has a manager, the chart builders take their
        ''' frame background from the manager's legend instead of the intervals' own legend.
        ''' </summary>
        Public Property IsCadre() As Boolean Implements IDockable.IsCadre
            Get
                Return mIsCadre
            End Get
            Set(ByVal value As Boolean)
                mIsCadre = value
            End Set
        End Property
        Public Property Carte() As ICarte Implements IDockable.Carte
            Get
                Return oC
            End Get
            Set(ByVal value As ICarte)
                oC = value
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
                mManager = Value
            End Set
        End Property

        ''' <summary>
        ''' Identifier copied by Clone; unlike the other properties here, it is not part of
        ''' IDockable.
        ''' </summary>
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
        Public Property Ancre() As AncreEnum Implements IDockable.Ancre
            Get
                Return Me.mAncre
            End Get
            Set(ByVal value As AncreEnum)
                Me.mAncre = Value
            End Set
        End Property
        ''' <summary>
        ''' Reported bounds are always derived from CenterGraph and SizeGraph through GetBounds.
        ''' </summary>
        Public Property Bounds() As Rectangle Implements IDockable.Bounds
            Get
                Return GetBounds()
            End Get
            Set(ByVal value As Rectangle)
            End Set
        End Property
#End Region


#Region "Set GraphDiscretisation"
        ''' <summary>
        ''' Dispatches on the stored chart type to the matching builder. Unless a builder returns
        ''' early for lack of data, it ends with MyGr redrawn and mBMPGraph replaced. A type value
        ''' matching no case does nothing.
        ''' </summary>
        Public Sub SetGraph(ByVal Its As MyIntervals)
            Select Case Me.mTypeGraph
                Case TypeGraphEnum.Histogramme
                    Me.GraphHisto(Its)
                Case TypeGraphEnum.Camembert
                    Me.GraphCamembert(Its)
                Case TypeGraphEnum.Radar
                    Me.GraphRadar(Its)
                Case TypeGraphEnum.Densite
                    Me.GraphDensite(Its)
            End Select
        End Sub

        ''' <summary>
        ''' Builds a radar of interval counts with one spoke per interval. Each spoke is labelled
        ''' with its category for a categorical variable, or with its Q1 statistic otherwise, and
        ''' takes the interval's N as its value.
        ''' </summary>
        Private Sub GraphRadar(ByVal Its As MyIntervals)
            Dim MyRad As MyRadar
            Dim MyCad As MyCadre
            Dim Mr As Double
            Dim i As Integer
            Dim Val, Cat As ArrayList

            ' A saved graph file takes priority: it is opened into MyGr when none exists yet,
            ' otherwise the existing MyGr is only resized. On this path the intervals are not read
            ' at all.
            If IO.File.Exists(Me.mFile) Then
                If Me.MyGr Is Nothing Then
                    Me.MyGr = MyGraph.Open(Me.mFile, Me.SizeGraph.Width, Me.SizeGraph.Height, False)

                Else
                    Me.MyGr.BMP_WIDTH = Me.SizeGraph.Width
                    Me.MyGr.BMP_HEIGHT = Me.SizeGraph.Height
                End If
            Else
                ' With no underlying data the builder returns before touching MyGr or mBMPGraph,
                ' so the previous image, if any, stays in place.
                If Its.Tableau Is Nothing OrElse Its.Tableau.Length <= 0 Then
                    Exit Sub
                End If
                Me.MyGr = New MyGraph
                Me.MyGr.BMP_WIDTH = Math.Abs(Me.SizeGraph.Width)
                Me.MyGr.BMP_HEIGHT = Math.Abs(Me.SizeGraph.Height)
                Me.MyGr.Clear()
                MyCad = New MyCadre(Me.MyGr, Me.mCadre)
                ' The frame background is the manager legend's background when IsCadre is set and
                ' a manager exists; otherwise it is the background of the intervals' own legend.
                If Me.mIsCadre And Not Its.mLegends.mManager Is Nothing Then
                    MyCad.Back = Its.mLegends.mManager.mLeg.mBack.Back
                    MyCad.BackGround = Its.mLegends.mManager.mLeg.mBack.Back
                Else
                    MyCad.Back = Its.mLegends.mLeg.mBack.Back
                    MyCad.BackGround = Its.mLegends.mLeg.mBack.Back
                End If

                MyCad.Bord.IsBord = False
                MyCad.Marge = True
                MyCad.MargeBas = 10
                MyCad.MargeHaut = 10
                MyCad.MargeGauche = 10
                MyCad.MargeDroite = 10
                Me.MyGr.Cadre(MyCad)

                ' Mr ends as the largest interval count. It starts at 0, so it is never negative.
                Mr = 0
                Cat = New ArrayList
                Val = New ArrayList
                For i = 0 To Its.Count - 1
                    With Its(i)
                        If Its.mLegends.Var.mType = MyVariable.TypeDeVariable.C Then
                            Cat.Add(.Categorie)
                        Else
                            Cat.Add(.Stat.Q1)
                        End If
                        Val.Add(.Stat.N)
                        If .Stat.N > Mr Then
                            Mr = .Stat.N
                        End If
                    End With
                Next
                Dim Bounds As New ArrayList
                Dim v As Double

                ' Grid rings go from 0 in steps of Mr/10 while not above Mr, and the leading 0 is
                ' then removed. For Mr = 40 the steps are 4, 8 and so on up to at most 40. When Mr
                ' is 0 the loop adds only 0 and exits, leaving an empty grid list.
                v = 0
                While v <= Mr
                    Bounds.Add(v)
                    If Mr <= 0 Then Exit While
                    v += Mr / 10
                End While
                Bounds.RemoveAt(0)

                ' The drawing space runs from 0 to 2·Mr on both axes, and the radar is centred at
                ' (Mr, Mr) with radius Mr, so the largest count reaches the edge of that space.
                Me.MyGr.InitMinMax(0, 0, 2 * Mr, 2 * Mr)

                MyRad = New MyRadar("Defaut")
                MyRad.Groupe = 1
                ' Colours come from a new schema object built from the intervals' colour scheme.
                MyRad.mSchema = New MySchemaCouleurs(Its.mSchemaCouleur)
                MyRad.mSeries.Clear()
                MyRad.mR = Mr
                MyRad.GridValues = New MySerie("BOUNDS", MyVariable.TypeDeVariable.Numeric, "0", "", Bounds)
                MyRad.Coord1 = New PointF(Mr, Mr)
                MyRad.IsPoint = True
                MyRad.mSeries.mX = New MySerie("X", Its.mLegends.Var.mType, Its.mLegends.Var.mFormat, "", Cat)
                MyRad.mSeries.mSeries.Add(New MySerie("A1", MyVariable.TypeDeVariable.Numeric, "0", "", Val))
                ' Value and axis label styles both come from the legend's text through GetMyTexte,
                ' with border and background switched off on each.
                MyRad.PoliceValeurs = Its.mLegends.mLeg.mT.GetMyTexte
                MyRad.PoliceValeurs.Back.Bord.IsBord = False
                MyRad.PoliceValeurs.Back.Back.IsBack = False
                MyRad.PoliceAbscisses = Its.mLegends.mLeg.mT.GetMyTexte
                MyRad.PoliceAbscisses.Back.Bord.IsBord = False
                MyRad.PoliceAbscisses.Back.Back.IsBack = False
                Me.MyGr.AddItem(MyRad)
            End If
            ' Redraw and capture happen on both the reopened and the rebuilt path. The previous
            ' bitmap is disposed before the new one replaces it.
            Me.MyGr.ReDraw()
            If Not Me.mBMPGraph Is Nothing Then Me.mBMPGraph.Dispose()
            Me.mBMPGraph = Me.MyGr.GetBitmap(Me.MyGr.BMP_WIDTH, _
                                             Me.MyGr.BMP_HEIGHT)
            Me.mBMPGraph.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, _
                                             Déclarations.CONFIG.CARTE.ImageResolution)
        End Sub

        ''' <summary>
        ''' Builds a pie chart. For a categorical variable each slice's angles are the running share
        ''' of the total count: counts 10, 30 and 60 give a total of 100 and slices of 0 to 36, 36
        ''' to 144 and 144 to 360 degrees, each labelled with its category. For other variables a
        ''' slice runs from Q1·360 to Q2·360 degrees and is labelled with the count N.
        ''' </summary>
        Private Sub GraphCamembert(ByVal Its As MyIntervals)
            Dim MySlc As MySlice
            Dim MyC As MyCadre
            Dim i As Integer
            Dim Mx, Mn As Double
            Dim Ang1, Ang2, Cat As ArrayList

            If IO.File.Exists(Me.mFile) Then
                If Me.MyGr Is Nothing Then
                    Me.MyGr = MyGraph.Open(Me.mFile, Me.SizeGraph.Width, Me.SizeGraph.Height, False)

                Else
                    Me.MyGr.BMP_WIDTH = Me.SizeGraph.Width
                    Me.MyGr.BMP_HEIGHT = Me.SizeGraph.Height
                End If
            Else
                If Its.Tableau Is Nothing OrElse Its.Tableau.Length <= 0 Then
                    Exit Sub
                End If
                Me.MyGr = New MyGraph
                Me.MyGr.BMP_WIDTH = Math.Abs(Me.SizeGraph.Width)
                Me.MyGr.BMP_HEIGHT = Math.Abs(Me.SizeGraph.Height)
                Me.MyGr.Clear()
                MyC = New MyCadre(Me.MyGr, Me.mCadre)
                If Me.mIsCadre And Not Its.mLegends.mManager Is Nothing Then
                    MyC.Back = Its.mLegends.mManager.mLeg.mBack.Back
                    MyC.BackGround = Its.mLegends.mManager.mLeg.mBack.Back
                Else
                    MyC.Back = Its.mLegends.mLeg.mBack.Back
                    MyC.BackGround = Its.mLegends.mLeg.mBack.Back
                End If

                MyC.Bord.IsBord = False
                MyC.Marge = True
                MyC.MargeBas = 10
                MyC.MargeHaut = 10
                MyC.MargeGauche = 10
                MyC.MargeDroite = 10
                Me.MyGr.Cadre(MyC)
                ' The pie lives in a 0 to 10 square. The centre (5, 5) and radius 4 set below
                ' leave one unit free on every side.
                Me.MyGr.InitMinMax(0, 0, 10, 10)
                ' Mx is the total count over all intervals and serves as the denominator of the
                ' cumulative angles.
                Mx = 0
                For i = 0 To Its.Count - 1
                    With Its(i)
                        Mx += .Stat.N
                    End With
                Next
                Cat = New ArrayList
                Ang1 = New ArrayList
                Ang2 = New ArrayList
                Mn = 0
                For i = 0 To Its.Count - 1
                    With Its(i)
                        If Its.mLegends.Var.mType = MyVariable.TypeDeVariable.C Then
                            Cat.Add(.Categorie)
                            Ang1.Add(Mn / (Mx) * 360)
                            Mn += .Stat.N
                            Ang2.Add(Mn / (Mx) * 360)
                        Else

                            Cat.Add(.Stat.N)
                            Ang1.Add(.Stat.Q1 * 360)
                            Ang2.Add(.Stat.Q2 * 360)
                        End If

                    End With
                Next

                MySlc = New MySlice("Defaut")
                ' After the For loop the counter i is one past the last index, so the group number
                ' equals Its.Count.
                MySlc.Groupe = i
                MySlc.mSchema = New MySchemaCouleurs(Its.mSchemaCouleur)
                MySlc.mIsLabelPCT = True
                MySlc.mIsLabelIN = True
                MySlc.mSeries.Clear()
                MySlc.mR = 4
                MySlc.Coord1 = New PointF(5, 5)
                ' The X series type follows the labels chosen above: categories keep the C type,
                ' and counts are numeric.
                If Its.mLegends.Var.mType = MyVariable.TypeDeVariable.C Then
                    MySlc.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.C, "", "", Cat)
                Else
                    MySlc.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Numeric, "0", "", Cat)
                End If
                MySlc.mSeries.mSeries.Add(New MySerie("A1", MyVariable.TypeDeVariable.Numeric, "0", "", Ang1))
                MySlc.mSeries.mSeries.Add(New MySerie("A2", MyVariable.TypeDeVariable.Numeric, "0", "", Ang2))
                MySlc.PoliceValeurs = Its.mLegends.mLeg.mT.GetMyTexte
                MySlc.PoliceValeurs.Back.Bord.IsBord = False
                MySlc.PoliceValeurs.Back.Back.IsBack = False
                MySlc.PoliceAbscisses = Its.mLegends.mLeg.mT.GetMyTexte
                MySlc.PoliceAbscisses.Back.Bord.IsBord = False
                MySlc.PoliceAbscisses.Back.Back.IsBack = False
                Me.MyGr.AddItem(MySlc)
            End If
            Me.MyGr.ReDraw()

            Me.mBMPGraph = Me.MyGr.GetBitmap(Me.MyGr.BMP_WIDTH, _
                                             Me.MyGr.BMP_HEIGHT)
            Me.mBMPGraph.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, _
                                             Déclarations.CONFIG.CARTE.ImageResolution)

        End Sub

        ''' <summary>
        ''' Builds a density histogram in which each interval becomes one bar whose area stands for
        ''' its share of the observations. A row of boundary labels is added, along with optional
        ''' vertical reference lines and an optional fitted density curve.
        ''' </summary>
        Private Sub GraphHisto(ByVal Its As MyIntervals)
            Dim Bars As ArrayList
            Dim Mn, Mx As Double

            Dim MyCad As MyCadre

            Dim Int As Single
            Dim MyI As MyInterval

            If IO.File.Exists(Me.mFile) Then
                If Me.MyGr Is Nothing Then
                    Me.MyGr = MyGraph.Open(Me.mFile, Me.SizeGraph.Width, Me.SizeGraph.Height, False)
                Else
                    Me.MyGr.BMP_WIDTH = Me.SizeGraph.Width
                    Me.MyGr.BMP_HEIGHT = Me.SizeGraph.Height
                End If
            Else
                If Its.Tableau Is Nothing OrElse Its.Tableau.Length <= 0 Then
                    Exit Sub
                End If
                Me.MyGr = New MyGraph
                Me.MyGr.BMP_WIDTH = Math.Abs(Me.SizeGraph.Width)
                Me.MyGr.BMP_HEIGHT = Math.Abs(Me.SizeGraph.Height)
                Me.MyGr.Clear()
                MyCad = New MyCadre(Me.MyGr, Me.mCadre)
                If Me.mIsCadre And Not Its.mLegends.mManager Is Nothing Then
                    MyCad.Back = Its.mLegends.mManager.mLeg.mBack.Back
                    MyCad.BackGround = Its.mLegends.mManager.mLeg.mBack.Back
                Else
                    MyCad.Back = Its.mLegends.mLeg.mBack.Back
                    MyCad.BackGround = Its.mLegends.mLeg.mBack.Back
                End If

                MyCad.Bord.IsBord = False
                MyCad.Marge = True
                ' The bottom margin of 30 leaves room for the boundary labels, which are placed
                ' with an offset of 20.
                MyCad.MargeBas = 30
                MyCad.MargeHaut = 0
                MyCad.MargeGauche = 0
                MyCad.MargeDroite = 0
                Me.MyGr.Cadre(MyCad)

                ' The X range runs from the first interval's minimum to the last interval's
                ' maximum, which requires the intervals to be in ascending order. When that range
                ' is empty or reversed, only the frame is drawn and captured.
                Mn = Its(0).Stat.Min
                Mx = Its(Its.Count - 1).Stat.Max
                If Mx <= Mn Then
                    Me.MyGr.ReDraw()
                    Me.mBMPGraph = Me.MyGr.GetBitmap(Me.MyGr.BMP_WIDTH, _
                                                     Me.MyGr.BMP_HEIGHT)
                    Me.mBMPGraph.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, _
                                                 Déclarations.CONFIG.CARTE.ImageResolution)

                    Exit Sub
                End If
                ' The first pass finds the tallest bar. The first interval runs from its own
                ' minimum; each later one runs from the previous interval's maximum. Every
                ' interval ends at its own maximum, and its height is N / (Tableau.Length − 1)
                ' divided by that width. With 101 values, N = 20 and bounds 0 to 10, the height is
                ' 20 / 100 / 10 = 0.02. Zero-width intervals are skipped.
                Int = 0
                For c As Integer = 0 To Its.Count - 1
                    Dim b1, b2 As Double
                    Dim Interval As Single
                    MyI = Its(c)
                    If c = 0 Then
                        b1 = MyI.Stat.Min
                        b2 = MyI.Stat.Max
                    Else
                        b1 = Its(c - 1).Stat.Max
                        b2 = MyI.Stat.Max
                    End If
                    If b2 > b1 Then
                        Interval = (MyI.Stat.N / (Its.Tableau.Length - 1))
                        Interval = Interval / (b2 - b1)
                        If Interval > Int Then
                            Int = Interval
                        End If
                    End If
                Next
                ' Adds ten percent headroom above the tallest bar and ten percent of the X range
                ' on each side. Mn = 0, Mx = 50 and a tallest bar of 0.02 give X from −5 to 55 and
                ' Y from 0 to 0.022.
                Int = Int + Int / 10
                Me.MyGr.InitMinMax(Mn - ((Mx - Mn) / 10), 0, Mx + ((Mx - Mn) / 10), Int)

                Dim Valeurs, Categories, Bound, BackColors As ArrayList
                Dim MyBar As MyBarre

                Dim MyL As MyLegend
                ' The second pass repeats the same bounds to create the bars. Valeurs collects
                ' every interval's upper bound, zero-width ones included, for the abscissa labels.
                Valeurs = New ArrayList
                For c As Integer = 0 To Its.Count - 1
                    Dim b1, b2 As Double
                    MyI = Its(c)
                    If c = 0 Then
                        b1 = MyI.Stat.Min
                        b2 = MyI.Stat.Max
                    Else
                        b1 = Its(c - 1).Stat.Max
                        b2 = MyI.Stat.Max
                    End If
                    MyL = Its.mLegends(c)
                    Valeurs.Add(b2)
                    If b2 > b1 Then
                        Bound = New ArrayList
                        BackColors = New ArrayList
                        Categories = New ArrayList
                        Bars = New ArrayList
                        Dim Interval As Single

                        ' Uses the same height formula as the first pass, so the tallest bar
                        ' matches the Y maximum before headroom.
                        Interval = (MyI.Stat.N / (Its.Tableau.Length - 1))
                        Dim Hauteur As Single
                        Hauteur = (Interval / (b2 - b1))
                        ' Bound holds the bar's left edge, BackColors its height and Categories
                        ' its width. Each bar gets its own one-point series and the group number
                        ' c.
                        Bound.Add(b1)
                        BackColors.Add(Hauteur)
                        Categories.Add(b2 - b1)
                        Bars.Add(Interval)
                        MyBar = New MyBarre(Me.mGraphParams.Barres)
                        MyBar.Groupe = c
                        MyBar.mTypeBarre = MyBarre.TypeDeBarre.Histo
                        ' The bar fill is taken from a Clone of the matching legend entry's
                        ' background, alongside IsSchema = False and no border.
                        MyBar.mBack = CType(MyL.mLeg.mBack.Clone, MyPathBackground)
                        MyBar.Bord.IsBord = False
                        MyBar.IsSchema = False
                        MyBar.mSeries.Clear()
                        MyBar.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Numeric, "0", "", Bound)
                        MyBar.mSeries.mSeries.Add(New MySerie("Y", MyVariable.TypeDeVariable.Numeric, "0.0 %", "", BackColors))
                        MyBar.mSeries.mBounds = New MySerie("BOUNDS", MyVariable.TypeDeVariable.Numeric, "0", "", Categories)

                        Me.MyGr.AddItem(MyBar)
                    End If

                Next
                Dim MyLab As New MyLabelAbscisse(Me.mTexteBas)
                ' The label item gets the next group number after the abscissa labels already in
                ' the graph.
                MyLab.Groupe = Me.MyGr.mItems.CountGroupe(IGraphItem.TypeItem.LabelAbscisse) + 1
                MyLab.RefValue = 0
                MyLab.mSeries.Clear()
                ' Boundary labels use the legend variable's type and format when a variable is
                ' set, otherwise a one-decimal number format.
                If Not Its.mLegends.Var Is Nothing Then
                    MyLab.mSeries.mX = New MySerie("X", Its.mLegends.Var.mType, Its.mLegends.Var.mFormat, "", Valeurs)
                Else
                    MyLab.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Numeric, "0.0", "", Valeurs)
                End If
                MyLab.PoliceValeurs = Its.mLegends.mLeg.mT.GetMyTexte
                MyLab.PoliceValeurs.Back.Bord.IsBord = False
                MyLab.PoliceValeurs.Back.Back.IsBack = False
                MyLab.PoliceAbscisses = Its.mLegends.mLeg.mT.GetMyTexte
                MyLab.PoliceAbscisses.Back.Bord.IsBord = False
                MyLab.PoliceAbscisses.Back.Back.IsBack = False
                MyLab.Offset = New Point(0, 20)
                Me.MyGr.AddItem(MyLab)
                Dim Inter As Single
                Inter = Me.GetIntervalle(Int)
                Dim Decimales As Integer
                Decimales = Me.GetNbDecimales(Int)
                Dim Format As String
                Format = "0"
                For dec As Integer = 0 To Decimales
                    If dec = 0 Then
                        Format &= ".0"
                    Else
                        Format &= "0"
                    End If
                Next

                ' Vertical reference lines from the graph parameters are added next. The density
                ' curve over the data range Mn to Mx is added only when IsDensite is set.
                Me.TraitementReferencesVerticales(Me.MyGr, Its.Stat, Me.mGraphParams)
                If Me.mGraphParams.IsDensite Then
                    Me.Densité(Me.MyGr, Mn, Mx, Me.mGraphParams)
                End If
            End If
            Me.MyGr.ReDraw()

            Me.mBMPGraph = Me.MyGr.GetBitmap(Me.MyGr.BMP_WIDTH, _
                                             Me.MyGr.BMP_HEIGHT)
            Me.mBMPGraph.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, _
                                             Déclarations.CONFIG.CARTE.ImageResolution)

        End Sub
        ''' <summary>
        ''' Builds a chart holding only the fitted density curve, over the axes the histogram would
        ''' use. The Y maximum is still derived from the interval bar heights plus ten percent, so
        ''' curve and histogram share a scale.
        ''' </summary>
        Private Sub GraphDensite(ByVal Its As MyIntervals)
            Dim Mx, Mn As Double
            Dim MyC As MyCadre

            Dim Int As Single
            Dim MyI As MyInterval

            If IO.File.Exists(Me.mFile) Then
                If Me.MyGr Is Nothing Then
                    Me.MyGr = MyGraph.Open(Me.mFile, Me.SizeGraph.Width, Me.SizeGraph.Height, False)
                Else
                    Me.MyGr.BMP_WIDTH = Me.SizeGraph.Width
                    Me.MyGr.BMP_HEIGHT = Me.SizeGraph.Height
                End If
            Else
                If Its.Tableau Is Nothing OrElse Its.Tableau.Length <= 0 Then
                    Exit Sub
                End If
                Me.MyGr = New MyGraph
                Me.MyGr.BMP_WIDTH = Math.Abs(Me.SizeGraph.Width)
                Me.MyGr.BMP_HEIGHT = Math.Abs(Me.SizeGraph.Height)
                Me.MyGr.Clear()
                MyC = New MyCadre(Me.MyGr, Me.mCadre)
                If Me.mIsCadre And Not Its.mLegends.mManager Is Nothing Then
                    MyC.Back = Its.mLegends.mManager.mLeg.mBack.Back
                    MyC.BackGround = Its.mLegends.mManager.mLeg.mBack.Back
                Else
                    MyC.Back = Its.mLegends.mLeg.mBack.Back
                    MyC.BackGround = Its.mLegends.mLeg.mBack.Back
                End If

                MyC.Bord.IsBord = False
                MyC.Marge = True
                ' The bottom margin is 20 here, against 30 for the histogram, and no boundary
                ' labels are added in this builder.
                MyC.MargeBas = 20
                MyC.MargeHaut = 0
                MyC.MargeGauche = 0
                MyC.MargeDroite = 0
                Me.MyGr.Cadre(MyC)


                Mn = Its(0).Stat.Min
                Mx = Its(Its.Count - 1).Stat.Max
                If Mx <= Mn Then
                    Me.MyGr.ReDraw()
                    Me.mBMPGraph = Me.MyGr.GetBitmap(Me.MyGr.BMP_WIDTH, _
                                                     Me.MyGr.BMP_HEIGHT)
                    Me.mBMPGraph.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, _
                                                 Déclarations.CONFIG.CARTE.ImageResolution)

                    Exit Sub
                End If
                ' Uses the same tallest-bar search and ten percent headroom as GraphHisto.
                Int = 0
                For c As Integer = 0 To Its.Count - 1
                    Dim b1, b2 As Double
                    Dim Interval As Single
                    MyI = Its(c)
                    If c = 0 Then
                        b1 = MyI.Stat.Min
                        b2 = MyI.Stat.Max
                    Else
                        b1 = Its(c - 1).Stat.Max
                        b2 = MyI.Stat.Max
                    End If
                    If b2 > b1 Then
                        Interval = (MyI.Stat.N / (Its.Tableau.Length - 1))
                        Interval = Interval / (b2 - b1)
                        If Interval > Int Then
                            Int = Interval
                        End If
                    End If
                Next
                Int = Int + Int / 10
                Me.MyGr.InitMinMax(Mn - ((Mx - Mn) / 10), 0, Mx + ((Mx - Mn) / 10), Int)

                ' The curve spans Mn to Mx, not the padded X range.
                Me.Densité(Me.MyGr, Mn, Mx, Me.mGraphParams)


            End If
            Me.MyGr.ReDraw()

            Me.mBMPGraph = Me.MyGr.GetBitmap(Me.MyGr.BMP_WIDTH, _
                                             Me.MyGr.BMP_HEIGHT)
            Me.mBMPGraph.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, _
                                             Déclarations.CONFIG.CARTE.ImageResolution)

        End Sub
        ''' <summary>
        ''' Counts how many times Nb must be multiplied by 10 before its absolute value reaches 1:
        ''' 0.022 becomes 0.22 and then 2.2, so the result is 2. Values of magnitude 1 or more, and
        ''' 0, give 0.
        ''' </summary>
        Private Function GetNbDecimales(ByVal Nb As Double) As Integer
            Dim i As Integer
            i = 0
            While Math.Abs(Nb) < 1 And Nb <> 0
                Nb = Nb * 10
                i += 1
            End While
            Return i
        End Function

        ''' <summary>
        ''' Returns about a fifth of Nombre, rounded at one decimal of its leading digits. For 0.022
        ''' the decimals count is 2, Floor(2.2) = 2, Round(2 / 5, 1) = 0.4, and dividing by 100
        ''' gives 0.004. For 7.5 the result is Round(1.5, 1) = 1.5.
        ''' </summary>
        Private Function GetIntervalle(ByVal Nombre As Double) As Single
            Dim Decimales, Nb As Integer
            Dim Interval As Single
            Decimales = GetNbDecimales(Nombre)
            Interval = 0
            If Decimales > 0 Then
                ' Math.Floor gives a Double, which is converted here to the Integer Nb, dropping
                ' the scaled fraction.
                Nb = Math.Floor(Nombre * (10 ^ Decimales))
                Interval = Math.Round(Nb / 5, 1)
                Interval = Interval / (10 ^ Decimales)
            Else
                Interval = Math.Round(Nombre / 5, 1)
            End If
            Return Interval
        End Function
        ''' <summary>
        ''' Draws vertical reference lines. Stat.GetTexte resolves ListeHRef against the statistics
        ''' into a semicolon-separated list of values; an empty setting, or an empty or Nothing
        ''' result, draws nothing. Each value gets a line through AxeY(0, value). When IsText is
        ''' set, it also gets a centred label at (value, 0), formatted with FormatValeur in the
        ''' configured font and colour on a transparent background.
        ''' </summary>
        Private Function TraitementReferencesVerticales(ByVal MyGr As MyGraph, ByVal Stat As Base.Variables.MyStat, ByVal GRParams As MyRapportBoxPlot.MyParamGraph)
            If GRParams.ListeHRef = "" Then
                Exit Function
            End If
            Dim Refs As String
            Refs = Stat.GetTexte(GRParams.ListeHRef)
            If Refs = Nothing Then
                Exit Function
            End If
            ' Empty pieces, such as those from doubled or trailing semicolons, are skipped because
            ' VB compares an empty string as equal to Nothing.
            For Each Chaine As String In Refs.Split(";")
                If Not Chaine = Nothing Then
                    Dim Ref As String
                    Dim Valeur As Double
                    ' Dots become the current culture's decimal separator before CDbl, which follows
                    ' that culture. Entries that still don't parse are skipped silently by the empty
                    ' Catch, and the remaining ones are still drawn.
                    Ref = Chaine.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                    Try
                        Valeur = CDbl(Ref)
                        MyGr.AxeY(0, Valeur)
                        If GRParams.IsText Then
                            MyGr.AddLabel(Valeur, 0, Format(Valeur, GRParams.FormatValeur), "", GRParams.CouleurPolice, Graph.MyGraph.PointReference.Center, _
                                          GRParams.F.Name, GRParams.F.Size, GRParams.F.Bold, GRParams.F.Italic, Color.Transparent, 0)
                        End If
                    Catch ex As Exception

                    End Try
                End If
            Next
        End Function

        ''' <summary>
        ''' Adds the density curve as a B-spline in group 2, without points or schema colours. It
        ''' takes 1001 samples from mDeb to mFin in steps of (mFin − mDeb) / 1000 and evaluates each
        ''' through fx; for mDeb = 0 and mFin = 50 the step is 0.05.
        ''' </summary>
        Public Sub Densité(ByVal MyGr As MyGraph, ByVal mDeb As Single, ByVal mFin As Single, ByVal GrParams As MyRapportBoxPlot.MyParamGraph)
            Dim xs, Ys As ArrayList
            Dim MySpl As New MySpline(GrParams.SplineLoi)
            MySpl.TypeCourbe = MySpline.TypeDeCourbeEnum.BSpline
            Dim Pas As Single
            Pas = (mFin - mDeb) / 1000
            Dim mX As Single
            mX = mDeb
            MySpl.Groupe = 2
            MySpl.mIsSchema = False
            MySpl.mIsPoint = False
            xs = New ArrayList
            Ys = New ArrayList
            For d As Integer = 0 To 1000
                Dim d1 As Single
                d1 = Me.fx(mX, GrParams)
                xs.Add(mX)
                Ys.Add(d1)
                mX += Pas
            Next
            MySpl.mSeries.Clear()
            MySpl.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Numeric, "0", "", xs)
            MySpl.mSeries.mSeries.Add(New MySerie("Y", MyVariable.TypeDeVariable.Numeric, "0", "", Ys))
            MyGr.AddItem(MySpl)
        End Sub

        ''' <summary>
        ''' Evaluates the chosen distribution at xi, using the law and its two parameters from the
        ''' graph parameters, through Fonctions.FonctionsDensité.
        ''' </summary>
        Private Function fx(ByVal xi As Object, ByVal GrParams As MyRapportBoxPlot.MyParamGraph) As Double
            Dim D As Double
            D = Fonctions.FonctionsDensité(xi, GrParams.Loi, GrParams.ParamLoi1, GrParams.ParamLoi2)
            Return D
        End Function
#End Region

#Region "IDraw"
        ''' <summary>
        ''' Draws nothing while hidden or before any image has been built. The cached image is
        ''' rescaled to SizeGraph into a temporary bitmap, optionally keyed transparent on
        ''' CouleurTransparent. It is drawn with its top-left corner at CenterGraph minus half the
        ''' size, so centre (200, 150) and size 100 × 80 place it at (150, 110). Keying the copy
        ''' leaves mBMPGraph itself untouched.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics)
            If Me.IsMasquer Then
                Exit Sub
            End If
            If Not Me.mBMPGraph Is Nothing Then
                Dim Bmp As New Bitmap(Me.mBMPGraph, Me.SizeGraph.Width, Me.SizeGraph.Height)
                If Me.mGraphParams.IsCouleurTransparent Then
                    Bmp.MakeTransparent(Me.mGraphParams.CouleurTransparent)
                End If
                g.DrawImage(Bmp, New PointF(Me.CenterGraph.X - (Me.SizeGraph.Width / 2), Me.CenterGraph.Y - (SizeGraph.Height / 2)))
                Bmp.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Hit test against the same rectangle Draw uses. A hidden legend reaches the end with no
        ''' Return, so the function yields False. The corner coordinates are converted to Integer
        ''' implicitly.
        ''' </summary>
        Public Function IsOnGraph(ByVal x As Integer, ByVal y As Integer) As Boolean
            If Not Me.IsMasquer Then
                Dim x1, y1 As Integer
                Dim r0 As Rectangle
                x1 = Me.CenterGraph.X - (Me.SizeGraph.Width / 2)
                y1 = Me.CenterGraph.Y - (Me.SizeGraph.Height / 2)
                r0 = New Rectangle(x1, y1, Me.SizeGraph.Width, Me.SizeGraph.Height)
                Return r0.Contains(x, y)
            End If

        End Function

        ''' <summary>
        ''' Same rectangle as Draw and IsOnGraph, with the corner rounded by CInt; Bounds returns
        ''' this.
        ''' </summary>
        Public Function GetBounds() As Rectangle
            Return New Rectangle(CInt(Me.CenterGraph.X - (Me.SizeGraph.Width / 2)), _
                                 CInt(Me.CenterGraph.Y - (Me.SizeGraph.Height / 2)), _
                                 Me.SizeGraph.Width, Me.SizeGraph.Height)
        End Function

        ''' <summary>
        ''' Copies the presentation of another legend: a Clone of its graph parameters, plus its
        ''' size, position, visibility, chart type and frame flag. File, texts, identifier, anchor
        ''' and image stay as they are, so the current image remains until SetGraph is called again.
        ''' </summary>
        Public Sub SetStyle(ByVal G As MyGraphLegend)
            Me.mGraphParams = CType(G.mGraphParams.Clone, MyRapportBoxPlot.MyParamGraph)
            Me.SizeGraph = G.SizeGraph
            Me.CenterGraph = G.CenterGraph
            Me.IsMasquer = G.IsMasquer
            Me.mTypeGraph = G.mTypeGraph
            Me.IsCadre = G.mIsCadre
        End Sub
#End Region


#Region "cloner"
        ''' <summary>
        ''' Copies the legend with its own copy of the image and a Clone of the parameter object.
        ''' The dock manager reference is shared, and both legends point to the same saved file
        ''' path. MyGr is not assigned here, so the copy reopens or rebuilds its graph on its next
        ''' SetGraph call.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim MyG As New MyGraphLegend

            If Not Me.mBMPGraph Is Nothing Then
                MyG.mBMPGraph = New Bitmap(Me.mBMPGraph)
            End If
            MyG.mGraphParams = CType(Me.mGraphParams.Clone, MyRapportBoxPlot.MyParamGraph)
            MyG.SizeGraph = Me.SizeGraph
            MyG.CenterGraph = Me.CenterGraph
            MyG.mFile = Me.mFile
            MyG.mTypeGraph = Me.mTypeGraph
            MyG.IsMasquer = Me.IsMasquer
            MyG.mCadre = Me.mCadre
            MyG.mTexteBas = Me.mTexteBas
            MyG.mID = Me.mID
            MyG.mAncre = Me.mAncre
            MyG.mCalque = Me.mCalque
            MyG.mManager = Me.mManager
            MyG.IsCadre = Me.mIsCadre

            Return MyG
        End Function
#End Region

#Region "dispose"
        ''' <summary>
        ''' Releases the cached image; the graph model is left as it is.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not Me.mBMPGraph Is Nothing Then
                Me.mBMPGraph.Dispose()
            End If
        End Sub
#End Region

#Region "ISerializable"
        ''' <summary>
        ''' Deserialisation constructor. It runs the parameterless constructor for defaults, then
        ''' lets MySerialiseur fill the fields from info.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()
            Serialisation.MySerialiseur.SetValues(Me, info)
        End Sub
        ''' <summary>
        ''' Serialisation is delegated to MySerialiseur, which writes the field values into info.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            Serialisation.MySerialiseur.GetValues(Me, info)
        End Sub

#End Region
    End Class
End Namespace
