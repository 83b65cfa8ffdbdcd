' Draws a statistics chart (histogram, pie, radar or density curve) from a set of discretisation
' intervals into a bitmap, which a map legend then paints centred on CenterGraph at SizeGraph.
' SetGraph picks a builder from mTypeGraph. Each builder either reopens the chart saved in mFile
' or builds a fresh MyGraph from the intervals, then redraws it and keeps a bitmap at the
' configured image resolution in mBMPGraph, which Draw, Clone and Dispose then use. Settings are
' written by GetXML and read back by SetXML under the same element names, while EditerGraphique
' edits the chart in a dialog and saves it to mFile so later builds reload it instead of
' rebuilding. Placement in the dock layout goes through the IDockable members, whose bounds always
' derive from the centre and the size.
Imports System.Xml
Imports Selrazo.Carte.Base
Imports System.Drawing.Drawing2D
Imports Selrazo.Carte.Base.Legendes
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Base.Carto
Imports Selrazo.Config
Imports Selrazo.Graph.Formes.Proprietes
Imports Selrazo.Utilities
Imports Selrazo.Graph
Imports Selrazo.Parseur

Namespace Legendes
''' <summary>
''' Statistiques
''' </summary>
Public Class MyGraphLegend : Implements ICloneable
    Implements IDisposable
    Implements IDockable
    ''' <summary>
    ''' Identifier exposed through Id and copied by Clone; GetXML does not write it.
    ''' </summary>
    Public mID As String
    Public mCalque As String
    Public mManager As MyDockManager
    Public oC As ICarte
    ''' <summary>
    ''' Current dock anchor; SetAncrage compares it with the requested anchor before overwriting it,
    ''' and GetProprietesFromGroupe copies it from the manager.
    ''' </summary>
    Public mAncre As AncreEnum
    ''' <summary>
    ''' When True and the intervals' legend set has a manager, the chart builders take their
    ''' background from the manager's legend rather than from the legend set's own legend.
    ''' </summary>
    Public mIsCadre As Boolean
    Private mCadreDispo As Rectangle

    ''' <summary>
    ''' Chart model rendered into mBMPGraph; it is loaded from mFile or rebuilt from the intervals
    ''' by the Graph* methods, and edited in place by EditerGraphique.
    ''' </summary>
    Public MyGr As MyGraph
    ''' <summary>
    ''' Last rendered image of the chart; Draw paints a scaled copy of it, Clone duplicates it and
    ''' Dispose releases it.
    ''' </summary>
    Public mBMPGraph As Bitmap
    ''' <summary>
    ''' Displayed size in pixels, 200 by 100 by default; a rebuilt chart also uses it, as absolute
    ''' values, for its bitmap size.
    ''' </summary>
    Public SizeGraph As New Size(200, 100)
    ''' <summary>
    ''' Centre of the chart in drawing coordinates; GetBounds, IsOnGraph and Draw subtract half the
    ''' size to find the top-left corner.
    ''' </summary>
    Public CenterGraph As PointF
    ''' <summary>
    ''' Chart options shared with the box-plot report: bar style, vertical reference values, density
    ''' law and its parameters, and the transparency colour.
    ''' </summary>
    Public mGraphParams As New Couches.Rapports.MyRapportBoxPlot.MyParamGraph
    Public IsMasquer As Boolean
    ''' <summary>
    ''' Path of the saved chart. While this file exists, every builder reloads it and ignores the
    ''' intervals. GetXML does not persist it.
    ''' </summary>
    Public mFile As String
    ''' <summary>
    ''' Text handed to MyCadre each time a chart is built from scratch.
    ''' </summary>
    Public mCadre As String = ""
    ''' <summary>
    ''' Text of the abscissa label that only the histogram adds.
    ''' </summary>
    Public mTexteBas As String = ""
    ''' <summary>
    ''' Selects which builder SetGraph calls; SetXML parses it case-insensitively.
    ''' </summary>
    Public mTypeGraph As TypeGraphEnum
    Enum TypeGraphEnum
        Histogramme
        Camembert
        Radar
        Densite
    End Enum

    ''' <summary>
    ''' Reads the settings from the child elements of the iterator's current node. Every element is
    ''' optional, and a missing one leaves its field as it was. Boolean.Parse throws on text other
    ''' than True or False, while the two enum TryParse calls do not throw.
    ''' </summary>
    Public Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator)
        Dim itx As System.Xml.XPath.XPathNodeIterator

        itx = It.Current.Select("IsMasquer")
        If itx.MoveNext Then
            Me.IsMasquer = Boolean.Parse(itx.Current.Value)
        End If

        itx = It.Current.Select("Ancre")
        If itx.MoveNext Then
            [Enum].TryParse(itx.Current.Value, True, mAncre)
        End If

        itx = It.Current.Select("TypeGraph")
        If itx.MoveNext Then
            [Enum].TryParse(itx.Current.Value, True, mTypeGraph)
        End If

        itx = It.Current.Select("Position")
        If itx.MoveNext Then
            Me.CenterGraph = MyXML.GetPointFFromXML(itx.Current.Value)
        End If

        itx = It.Current.Select("Size")
        If itx.MoveNext Then
            Me.SizeGraph = MyXML.GetSizeFromXML(itx.Current.Value)
        End If

        itx = It.Current.Select("GraphParams")
        If itx.MoveNext Then
            ' The nested GraphParams element is handed to MyParamGraph.SetXML, with the iterator
            ' positioned on it.
            Me.mGraphParams.SetXML(itx)
        End If

        itx = It.Current.Select("Cadre")
        If itx.MoveNext Then
            Me.mCadre = itx.Current.Value
        End If

        itx = It.Current.Select("TexteBas")
        If itx.MoveNext Then
            Me.mTexteBas = itx.Current.Value
        End If
    End Sub

    ''' <summary>
    ''' Serialises the settings as a GraphLegende element at Niveau tab levels, with its children
    ''' one level deeper. The names match the ones SetXML reads, so the output can be loaded back.
    ''' With IsHeader an XML declaration and a blank line come first.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal Niveau As Integer) As String

        Dim tx As String
        Dim Sb As New System.Text.StringBuilder
        Dim tx1 As String = ""
        Dim i As Integer

        For i = 1 To Niveau
            tx1 &= vbTab
        Next
        tx = tx1 & vbTab
        If IsHeader Then
            Sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
            Sb.Append(vbCrLf)
            Sb.Append(vbCrLf)
        End If

        'LEGENDE GRAPH

        MyXML.SetBaliseOuvre(Sb, Niveau, "GraphLegende")

        MyXML.SetBalise(Sb, Niveau + 1, "IsMasquer", Me.IsMasquer.ToString)

        MyXML.SetBalise(Sb, Niveau + 1, "Ancre", Me.mAncre.ToString)

        MyXML.SetBalise(Sb, Niveau + 1, "TypeGraph", Me.mTypeGraph.ToString)

        MyXML.SetBalise(Sb, Niveau + 1, "Position", MyXML.GetXMLPointF(Me.CenterGraph))

        MyXML.SetBalise(Sb, Niveau + 1, "Size", MyXML.GetXMLSize(Me.SizeGraph))

        MyXML.SetBalise(Sb, Niveau + 1, "Cadre", MyXML.GetXMLString(mCadre))

        MyXML.SetBalise(Sb, Niveau + 1, "TexteBas", MyXML.GetXMLString(mTexteBas))

        ' The chart options come after the simple fields, from their own GetXML at the child level
        ' and without a header.
        Sb.Append(Me.mGraphParams.GetXML(False, Niveau + 1))

        MyXML.SetBaliseFerme(Sb, Niveau, "GraphLegende")

        Return Sb.ToString

    End Function


    ''' <summary>
    ''' Reinitialiser le graphique contenu dans la légende en fonction des données
    ''' actuelles de discretisation
    ''' </summary>
    Friend Function ReinitialiserGraphique(ByVal Its As Carte.Base.Discretisation.MyIntervals)

        ' Deleting the saved chart file makes SetGraph rebuild from the current intervals instead
        ' of reloading a previously edited chart.
        If IO.File.Exists(Me.mFile) Then
            IO.File.Delete(Me.mFile)
        End If

        Me.SetGraph(Its)

    End Function

    ''' <summary>
    ''' Needs MyGr to exist, as SetGraph leaves it. It shows the chart editor, and on OK it saves
    ''' the edited chart so later builds reload it, then renders it again at SizeGraph. It returns
    ''' whether the user confirmed.
    ''' </summary>
    Friend Function EditerGraphique() As Boolean

        Dim F As GraphEditeur

        F = New GraphEditeur(Me.MyGr)

        If F.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            ' Reuse the chart's own file when it exists, otherwise take a free .mmg file name
            ' under TEMP.
            If Not System.IO.File.Exists(Me.MyGr.mBmpFile) Then
                Me.mFile = Fonctions.GetFreeFile("TEMP", "DiscretisationHisto", ".mmg")
            Else
                Me.mFile = Me.MyGr.mBmpFile
                If Not System.IO.File.Exists(Me.mFile) Then
                    Me.mFile = Fonctions.GetFreeFile("TEMP", "DiscretisationHisto", ".mmg")
                End If
            End If

            Me.MyGr.SaveAs(Me.mFile)
            Me.MyGr.setGraphControl(Nothing)

            ' Resize before ReDraw so the new bitmap matches the displayed size, not the editor's
            ' size.
            Me.MyGr.BMP_WIDTH = Me.SizeGraph.Width
            Me.MyGr.BMP_HEIGHT = Me.SizeGraph.Height
            Me.MyGr.ReDraw()

            Me.mBMPGraph = Me.MyGr.GetBitmap(Me.SizeGraph.Width, Me.SizeGraph.Height)
            Me.mBMPGraph.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)

            Return True

        Else
            Return False

        End If

    End Function

#Region "IDOCKABLE"
    ''' <summary>
    ''' Utilise les propriétés du group pour implémenter les caractéristiques de placement
    ''' </summary>
    ''' <param name="g">Le Group donneur de propriétés</param>
    Public Sub GetProprietesFromGroupe(ByVal g As MyDockManager) Implements Base.Divers.IDockable.GetProprietesFromGroupe
        ' Only the anchor is taken from the manager.
        Me.mAncre = g.mAncre
    End Sub

    ''' <summary>
    ''' Applique le placement de la légende
    ''' </summary>
    ''' <param name="A">l'ancrage à appliquer</param>
    Public Sub SetAncrage(ByVal A As AncreEnum) Implements Base.Divers.IDockable.SetAncrage
        ' A third of the width is computed only when leaving a horizontal anchor (Haut, Bas) for a
        ' vertical one, and a third of the height only for the opposite move. Moves that keep the
        ' same orientation compute nothing before the new anchor is stored.
        Select Case Me.mAncre

            'ancienneement l'ancre sur lequel il est situé est horizontal
            Case AncreEnum.Haut, AncreEnum.Bas
                'nouvelle ancre horizontale
                If Not (A = AncreEnum.Bas Or A = AncreEnum.Haut) Then

                    Bounds = New Rectangle(Bounds.X, Bounds.Y, Bounds.Width / 3, Bounds.Height)
                    ''Enfin placer dans le nouvel ancre

                Else
                    'la nouvelle ancre et l'ancienne sont horizontales

                End If

                'ancienneement l'ancre sur lequel il est situé est vertical
            Case AncreEnum.Gauche, AncreEnum.Droite
                'nouvelle ancre verticale
                If Not (A = AncreEnum.Gauche Or A = AncreEnum.Droite) Then

                    Bounds = New Rectangle(Bounds.X, Bounds.Y, Bounds.Width, Bounds.Height / 3)
                    ''Enfin placer dans le nouvel ancre

                Else
                    'la nouvelle ancre et l'ancienne sont inclinées de la même façon

                End If
        End Select
        ' The new anchor must be stored before RecalculAncrage so the manager lays the legend out
        ' with it; DockManager must be set here.
        Me.mAncre = A
        Me.DockManager.RecalculAncrage()
    End Sub

    ''' <summary>
    ''' Inverse view of IsMasquer, which Draw and IsOnGraph check.
    ''' </summary>
    Public Property IsAffiche() As Boolean Implements Base.Divers.IDockable.IsAffiche
        Get
            Return Not Me.IsMasquer
        End Get
        Set(ByVal value As Boolean)
            Me.IsMasquer = Not value
        End Set
    End Property

    Public Property IsCadre() As Boolean Implements Base.Divers.IDockable.IsCadre
        Get
            Return mIsCadre
        End Get
        Set(ByVal value As Boolean)
            mIsCadre = value
        End Set
    End Property

    Public Property Carte() As ICarte Implements Base.Divers.IDockable.Carte
        Get
            Return Me.oC
        End Get
        Set(ByVal value As ICarte)
            Me.oC = value
        End Set
    End Property

    Public Property CadreDispo() As System.Drawing.Rectangle Implements Base.Divers.IDockable.CadreDispo
        Get
            Return mCadreDispo
        End Get
        Set(ByVal value As System.Drawing.Rectangle)
            mCadreDispo = value
        End Set
    End Property

    Public Property DockManager() As MyDockManager Implements Base.Divers.IDockable.DockManager
        Get
            Return Me.mManager
        End Get
        Set(ByVal value As MyDockManager)
            Me.mManager = value
        End Set

    End Property

    Public Overloads Property Id() As String
        Get
            Return Me.mID
        End Get
        Set(ByVal value As String)
            Me.mID = value
        End Set
    End Property

    Public Overloads Property Calque() As String Implements Base.Divers.IDockable.Calque
        Get
            Return Me.mCalque
        End Get
        Set(ByVal value As String)
            Me.mCalque = value
        End Set
    End Property

    Public Property Ancre() As Base.Divers.AncreEnum Implements Base.Divers.IDockable.Ancre
        Get
            Return mAncre
        End Get
        Set(value As Base.Divers.AncreEnum)
            mAncre = value
        End Set
    End Property

    ''' <summary>
    ''' The getter derives the rectangle from CenterGraph and SizeGraph through GetBounds; to move
    ''' or resize the chart, change those fields.
    ''' </summary>
    Public Property Bounds() As Rectangle Implements Base.Divers.IDockable.Bounds
        Get
            Bounds = Me.GetBounds
        End Get
        Set(ByVal value As Rectangle)
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Méthode de création et dessin du bitmap du graphique
    ''' </summary>
    ''' <param name="Its">la liste d'intervalles de discrétisation</param>
    Public Sub SetGraph(ByVal Its As Carte.Base.Discretisation.MyIntervals)

        ' When there is no saved chart file and the interval table is null or empty, every builder
        ' returns early, and mBMPGraph keeps its previous image.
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
    ''' Dessin du graphique radar
    ''' </summary>
    ''' <param name="Its">la liste d'intervalles de discrétisation</param>
    Private Sub GraphRadar(ByVal Its As Carte.Base.Discretisation.MyIntervals)
        Dim i As Integer
        Dim Ty As Double
        Dim TabY As ArrayList
        Dim TabX As ArrayList
        Dim J As Double

        ' A saved chart takes priority: it is loaded once at the current size, or the chart
        ' already in memory is only resized, and the intervals are not read at all.
        If System.IO.File.Exists(Me.mFile) Then

            If Me.MyGr Is Nothing Then
                Me.MyGr = MyGraph.Open(Me.mFile, Me.SizeGraph.Width, Me.SizeGraph.Height, False)

            Else
                Me.MyGr.BMP_WIDTH = Me.SizeGraph.Width
                Me.MyGr.BMP_HEIGHT = Me.SizeGraph.Height
            End If

        Else
            ' Without data there is nothing to plot, so no bitmap is produced.
            If Its.Tableau Is Nothing Then Exit Sub
            If Its.Tableau.Length <= 0 Then Exit Sub

            ' A negative stored size is taken as its absolute value for the new bitmap.
            Me.MyGr = New MyGraph
            Me.MyGr.BMP_WIDTH = Math.Abs(Me.SizeGraph.Width)
            Me.MyGr.BMP_HEIGHT = Math.Abs(Me.SizeGraph.Height)
            Me.MyGr.Clear()

            Dim C As New MyCadre(Me.MyGr, mCadre)

            If mIsCadre And Not Its.mLegends.mManager Is Nothing Then
                C.Back = Its.mLegends.mManager.mLeg.Back.Interieur
                C.BackGround = Its.mLegends.mManager.mLeg.Back.Interieur
            Else
                C.Back = Its.mLegends.mLeg.Back.Interieur
                C.BackGround = Its.mLegends.mLeg.Back.Interieur
            End If

            With C.Bord
                .IsBord = False
            End With

            ' The radar keeps a 10-pixel margin on every side.
            C.Marge = True

            C.MargeBas = 10
            C.MargeHaut = 10
            C.MargeGauche = 10
            C.MargeDroite = 10

            Me.MyGr.Cadre(C)

            Ty = 0

            Dim TabR As ArrayList
            Dim Rad As MyRadar

            TabR = New ArrayList
            TabY = New ArrayList
            TabX = New ArrayList

            'cas de variables réelles discrétisées
            For i = 0 To Its.Count - 1

                ' Each spoke's label is the interval's category for variables of type C, otherwise
                ' its Stat.Q1. Its value is the count Stat.N, and Ty ends as the largest count.
                With Its.Item(i)
                    If Its.mLegends.Var.mType = MyVariable.TypeDeVariable.C Then
                        TabR.Add(.Categorie)
                    Else
                        TabR.Add(.Stat.Q1)
                    End If
                    TabY.Add(.Stat.N)
                    If .Stat.N > Ty Then Ty = .Stat.N
                End With
            Next

            Dim TabW As New ArrayList
            ' Grid values at tenths of the largest count: with Ty = 50 the loop adds 0, 5, …, 50,
            ' and removing the first leaves 10 values. With Ty = 0 only 0 is added before the
            ' early exit, so the list ends empty.
            For J = 0 To Ty Step Ty / 10
                TabW.Add(J)
                If Ty <= 0 Then Exit For
            Next
            TabW.RemoveAt(0)

            ' A square of side 2·Ty with the centre at (Ty, Ty) and radius Ty, so the radar fills
            ' the whole coordinate space.
            Me.MyGr.InitMinMax(0, 0, 2 * Ty, 2 * Ty)

            Rad = New MyRadar("Defaut")
            Rad.Groupe = 1
            Rad.mSchema = New Schemas.MySchemaCouleur(Its.mSchemaCouleur)
            Rad.mSeries.Clear()
            Rad.mR = Ty
            Rad.GridValues = New MySerie("BOUNDS", MyVariable.TypeDeVariable.Numeric, "0", "", TabW)
            Rad.Coord1 = New PointF(Ty, Ty)
            Rad.IsPoint = True

            ' The label series uses the variable's own type and format, so spoke labels read like
            ' the variable's values.
            Rad.mSeries.mX = New MySerie("X", Its.mLegends.Var.mType, Its.mLegends.Var.mFormat, "", TabR)
            Rad.mSeries.mSeries.Add(New MySerie("A1", MyVariable.TypeDeVariable.Int64, "0", "", TabY))
            Rad.PoliceValeurs = Its.mLegends.mLeg.mT
            Rad.PoliceValeurs.Back.Bord.IsBord = False
            Rad.PoliceValeurs.Back.Interieur.IsBack = False
            Rad.PoliceAbscisses = Its.mLegends.mLeg.mT
            Rad.PoliceAbscisses.Back.Bord.IsBord = False
            Rad.PoliceAbscisses.Back.Interieur.IsBack = False

            Me.MyGr.AddItem(Rad)

        End If
        ' Both branches end here: redraw, then take a bitmap at the map's configured image
        ' resolution.
        Me.MyGr.ReDraw()

        Me.mBMPGraph = Me.MyGr.GetBitmap(Me.MyGr.BMP_WIDTH, Me.MyGr.BMP_HEIGHT)
        Me.mBMPGraph.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)

    End Sub

    ''' <summary>
    ''' Dessin du graphe camembert
    ''' </summary>
    ''' <param name="Its">la liste d'intervalles de discrétisation</param>
    Private Sub GraphCamembert(ByVal Its As Carte.Base.Discretisation.MyIntervals)

        Dim i As Integer
        Dim Ty As Double
        Dim TabY As ArrayList
        Dim TabX As ArrayList
        Dim TabB As ArrayList

        If System.IO.File.Exists(Me.mFile) Then
            If Me.MyGr Is Nothing Then
                Me.MyGr = MyGraph.Open(Me.mFile, Me.SizeGraph.Width, Me.SizeGraph.Height, False)

            Else
                Me.MyGr.BMP_WIDTH = Me.SizeGraph.Width
                Me.MyGr.BMP_HEIGHT = Me.SizeGraph.Height
            End If

        Else
            If Its.Tableau Is Nothing Then Exit Sub
            If Its.Tableau.Length <= 0 Then Exit Sub

            Me.MyGr = New MyGraph
            Me.MyGr.BMP_WIDTH = Math.Abs(Me.SizeGraph.Width)
            Me.MyGr.BMP_HEIGHT = Math.Abs(Me.SizeGraph.Height)
            Me.MyGr.Clear()

            Dim C As New MyCadre(Me.MyGr, mCadre)

            If mIsCadre And Not Its.mLegends.mManager Is Nothing Then
                C.Back = Its.mLegends.mManager.mLeg.Back.Interieur
                C.BackGround = Its.mLegends.mManager.mLeg.Back.Interieur
            Else
                C.Back = Its.mLegends.mLeg.Back.Interieur
                C.BackGround = Its.mLegends.mLeg.Back.Interieur
            End If

            With C.Bord
                .IsBord = False
            End With

            C.Marge = True

            C.MargeBas = 10
            C.MargeHaut = 10
            C.MargeGauche = 10
            C.MargeDroite = 10

            Me.MyGr.Cadre(C)


            ' Fixed 10 by 10 coordinate space; the pie is centred at (5, 5) with radius 4, which
            ' leaves one unit of margin.
            Me.MyGr.InitMinMax(0, 0, 10, 10)

            Ty = 0


            For i = 0 To Its.Count - 1
                ' Ty is the total count, used below as the denominator of each slice's share.
                Ty += Its.Item(i).Stat.N
            Next

            TabY = New ArrayList
            TabX = New ArrayList
            TabB = New ArrayList
            Dim P As Double = 0
            Dim Sly As MySlice
            For i = 0 To Its.Count - 1

                With Its.Item(i)
                    ' For type C, the start and end angles are the cumulative share times 360:
                    ' counts 30 and 10 out of 40 give 0–270 and 270–360. Otherwise the angles are
                    ' Stat.Q1 and Stat.Q2 times 360, and the count becomes the label.
                    If Its.mLegends.Var.mType = MyVariable.TypeDeVariable.C Then
                        TabY.Add(.Categorie)
                        TabX.Add(P / Ty * 360)
                        P += .Stat.N
                        TabB.Add(P / Ty * 360)

                    Else
                        TabY.Add(.Stat.N)
                        TabX.Add(.Stat.Q1 * 360)
                        TabB.Add(.Stat.Q2 * 360)
                    End If

                End With

            Next

            Sly = New MySlice("Defaut")
            ' After the loop i equals Its.Count, so the slice's group number is the number of
            ' intervals.
            Sly.Groupe = i
            Sly.mSchema = New Schemas.MySchemaCouleur(Its.mSchemaCouleur)
            Sly.mIsLabelPCT = True
            Sly.mIsLabelIN = True
            Sly.mSeries.Clear()
            Sly.mR = 4
            Sly.Coord1 = New PointF(5, 5)
            ' For type C the labels stay text categories; otherwise they are counts shown with the
            ' format "0".
            If Its.mLegends.Var.mType = MyVariable.TypeDeVariable.C Then
                Sly.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.C, "", "", TabY)
            Else
                Sly.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Int64, "0", "", TabY)
            End If

            Sly.mSeries.mSeries.Add(New MySerie("A1", MyVariable.TypeDeVariable.Int64, "0", "", TabX))
            Sly.mSeries.mSeries.Add(New MySerie("A2", MyVariable.TypeDeVariable.Int64, "0", "", TabB))

            Sly.PoliceValeurs = Its.mLegends.mLeg.mT
            Sly.PoliceValeurs.Back.Bord.IsBord = False
            Sly.PoliceValeurs.Back.Interieur.IsBack = False
            Sly.PoliceAbscisses = Its.mLegends.mLeg.mT
            Sly.PoliceAbscisses.Back.Bord.IsBord = False
            Sly.PoliceAbscisses.Back.Interieur.IsBack = False

            Me.MyGr.AddItem(Sly)
        End If
        Me.MyGr.ReDraw()

        Me.mBMPGraph = Me.MyGr.GetBitmap(Me.MyGr.BMP_WIDTH, Me.MyGr.BMP_HEIGHT)
        Me.mBMPGraph.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)


    End Sub

    ''' <summary>
    ''' Dessin du graphique sous la forme d'histogramme
    ''' </summary>
    ''' <param name="Its">la liste d'intervalles de discrétisation</param>
    Private Sub GraphHisto(ByVal Its As Carte.Base.Discretisation.MyIntervals)
        Dim x0 As Double
        Dim x1 As Double

        Dim k As Integer
        Dim b As Single
        Dim d As Single
        Dim Ty As Single
        Dim TabY As ArrayList
        Dim Li As MyLabelAbscisse
        Dim M As Single
        Dim Barre As MyBarre

        If System.IO.File.Exists(Me.mFile) Then
            If Me.MyGr Is Nothing Then
                Me.MyGr = MyGraph.Open(Me.mFile, Me.SizeGraph.Width, Me.SizeGraph.Height, False)

            Else
                Me.MyGr.BMP_WIDTH = Me.SizeGraph.Width
                Me.MyGr.BMP_HEIGHT = Me.SizeGraph.Height
            End If

        Else
            If Its.Tableau Is Nothing Then Exit Sub
            If Its.Tableau.Length <= 0 Then Exit Sub

            Me.MyGr = New MyGraph
            Me.MyGr.BMP_WIDTH = Math.Abs(Me.SizeGraph.Width)
            Me.MyGr.BMP_HEIGHT = Math.Abs(Me.SizeGraph.Height)
            Me.MyGr.Clear()

            Dim MyC As New MyCadre(Me.MyGr, mCadre)
            If mIsCadre And Not Its.mLegends.mManager Is Nothing Then
                MyC.Back = Its.mLegends.mManager.mLeg.Back.Interieur
                MyC.BackGround = Its.mLegends.mManager.mLeg.Back.Interieur
            Else
                MyC.Back = Its.mLegends.mLeg.Back.Interieur
                MyC.BackGround = Its.mLegends.mLeg.Back.Interieur
            End If
            With MyC.Bord
                .IsBord = False
            End With

            MyC.Marge = True

            ' The 30-pixel bottom margin leaves room for the abscissa labels placed 20 pixels down
            ' by Li.Offset.
            MyC.MargeBas = 30
            MyC.MargeHaut = 0
            MyC.MargeGauche = 0
            MyC.MargeDroite = 0

            Me.MyGr.Cadre(MyC)

            ' The x range runs from the first interval's minimum to the last interval's maximum.
            ' If it is not increasing, the empty frame is rendered and the method returns.
            x0 = Its.Item(0).Stat.Min
            x1 = Its.Item(Its.Count - 1).Stat.Max

            If x1 <= x0 Then

                Me.MyGr.ReDraw()
                Me.mBMPGraph = Me.MyGr.GetBitmap(Me.MyGr.BMP_WIDTH, Me.MyGr.BMP_HEIGHT)
                Me.mBMPGraph.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                Exit Sub
            End If

            Ty = 0

            TabY = New ArrayList
            Dim Deb As Double
            Dim Fin As Double

            'cas de variables réelles discrétisées
            For k = 0 To Its.Count - 1

                ' Each interval spans from the previous interval's maximum (the first one from its
                ' own minimum) to its own maximum, so the bars touch. The height is the share
                ' N/(Tableau.Length−1) divided by the width: N = 20, length 101 and width 5 give
                ' 0.04. Zero-width intervals are skipped, and Ty keeps the tallest bar.
                With Its.Item(k)
                    If k = 0 Then
                        Deb = .Stat.Min
                        Fin = .Stat.Max
                    Else
                        Deb = Its.Item(k - 1).Stat.Max
                        Fin = .Stat.Max
                    End If

                    If Fin > Deb Then

                        M = .Stat.N / (Its.Tableau.Length - 1)
                        M = M / (Fin - Deb)
                        If M > Ty Then Ty = M
                    End If

                End With

            Next

            ' Adds 10% headroom above the tallest bar and widens x by a tenth of the range on each
            ' side: x0 = 0 and x1 = 100 give −10 to 110.
            Ty += Ty / 10
            Me.MyGr.InitMinMax(x0 - (x1 - x0) / 10, 0, x1 + (x1 - x0) / 10, Ty)

            For k = 0 To Its.Count - 1
                With Its.Item(k)

                    If k = 0 Then
                        Deb = .Stat.Min
                        Fin = .Stat.Max
                    Else
                        Deb = Its.Item(k - 1).Stat.Max
                        Fin = .Stat.Max
                    End If

                    Dim Leg As MyLegend = Its.mLegends.Item(k)
                    ' Every interval's upper bound becomes an abscissa label, even when its bar is
                    ' skipped.
                    TabY.Add(Fin)

                    If Fin > Deb Then
                        Dim T1 As New ArrayList
                        Dim T2 As New ArrayList
                        Dim t3 As New ArrayList
                        Dim t4 As New ArrayList
                        'J'ajoute une progression arithmétique qui va définir la répartition de la variable
                        b = .Stat.N / (Its.Tableau.Length - 1)
                        d = b / (Fin - Deb)
                        T1.Add(Deb)
                        T2.Add(d)
                        t3.Add(Fin - Deb)
                        t4.Add(b)
                        ' The bar starts from the shared bar settings and then takes the fill of
                        ' the legend class at the same index k, so the bar colours match the map
                        ' legend.
                        Barre = New MyBarre(Me.mGraphParams.Barres)

                        Barre.Groupe = k
                        Barre.mTypeBarre = MyBarre.TypeDeBarre.Flat
                        Barre.mBack = Leg.mLeg.Back.Clone

                        Barre.Bord.IsBord = False
                        Barre.IsSchema = False

                        Barre.mSeries.Clear()
                        Barre.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Int64, "0", "", T1)
                        Barre.mSeries.mSeries.Add(New MySerie("Y", MyVariable.TypeDeVariable.Int64, "0.0 %", "", T2))
                        Barre.mSeries.mBounds = New MySerie("BOUNDS", MyVariable.TypeDeVariable.Int64, "0", "", t3)

                        Me.MyGr.AddItem(Barre)
                    End If
                End With

            Next

            Li = New MyLabelAbscisse(mTexteBas)
            ' Numbers the label one group above the labels already on the chart.
            Li.Groupe = Me.MyGr.mItems.CountGroupe(IGraphItem.TypeItem.LabelAbscisse) + 1
            Li.RefValue = 0
            Li.mSeries.Clear()
            If Not Its.mLegends.Var Is Nothing Then
                Li.mSeries.mX = New MySerie("X", Its.mLegends.Var.mType, Its.mLegends.Var.mFormat, "", TabY)
            Else
                Li.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Int64, "0.0", "", TabY)
            End If
            Li.PoliceValeurs = Its.mLegends.mLeg.mT
            Li.PoliceValeurs.Back.Bord.IsBord = False
            Li.PoliceValeurs.Back.Interieur.IsBack = False

            Li.PoliceAbscisses = Its.mLegends.mLeg.mT
            Li.PoliceAbscisses.Back.Bord.IsBord = False
            Li.PoliceAbscisses.Back.Interieur.IsBack = False
            Li.Offset = New Point(0, 20)

            Me.MyGr.AddItem(Li)

            Dim jj As Single = Me.GetIntervalle(Ty)
            Dim jn As Integer = Me.GetNbDecimales(Ty)

            Dim st As String = "0"
            Dim jjj As Integer
            For jjj = 0 To jn
                If jjj = 0 Then st &= ".0" Else st &= "0"
            Next

            ' Reference values are drawn first, then the optional density curve, both on the axes
            ' set by InitMinMax above.
            Me.TraitementReferencesVerticales(Me.MyGr, Its.Stat, Me.mGraphParams)
            If Me.mGraphParams.IsDensite Then
                Me.Densité(Me.MyGr, x0, x1, mGraphParams)
            End If

        End If
        Me.MyGr.ReDraw()

        Me.mBMPGraph = Me.MyGr.GetBitmap(Me.MyGr.BMP_WIDTH, Me.MyGr.BMP_HEIGHT)
        Me.mBMPGraph.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)

    End Sub

    ''' <summary>
    ''' Dessin du graphique sous la forme de loi de densité seule
    ''' </summary>
    ''' <param name="Its">la liste d'intervalles de discrétisation</param>
    Private Sub GraphDensite(ByVal Its As Carte.Base.Discretisation.MyIntervals)
        Dim x0 As Double
        Dim x1 As Double

        Dim k As Integer
        Dim Ty As Single
        Dim M As Single

        If System.IO.File.Exists(Me.mFile) Then
            If Me.MyGr Is Nothing Then
                Me.MyGr = MyGraph.Open(Me.mFile, Me.SizeGraph.Width, Me.SizeGraph.Height, False)

            Else
                Me.MyGr.BMP_WIDTH = Me.SizeGraph.Width
                Me.MyGr.BMP_HEIGHT = Me.SizeGraph.Height
            End If

        Else
            If Its.Tableau Is Nothing Then Exit Sub
            If Its.Tableau.Length <= 0 Then Exit Sub

            Me.MyGr = New MyGraph
            Me.MyGr.BMP_WIDTH = Math.Abs(Me.SizeGraph.Width)
            Me.MyGr.BMP_HEIGHT = Math.Abs(Me.SizeGraph.Height)
            Me.MyGr.Clear()

            Dim MyC As New MyCadre(Me.MyGr, mCadre)
            If mIsCadre And Not Its.mLegends.mManager Is Nothing Then
                MyC.Back = Its.mLegends.mManager.mLeg.Back.Interieur
                MyC.BackGround = Its.mLegends.mManager.mLeg.Back.Interieur
            Else
                MyC.Back = Its.mLegends.mLeg.Back.Interieur
                MyC.BackGround = Its.mLegends.mLeg.Back.Interieur
            End If

            With MyC.Bord
                .IsBord = False
            End With

            MyC.Marge = True

            ' 20-pixel bottom margin for the density view, which adds no abscissa label item.
            MyC.MargeBas = 20
            MyC.MargeHaut = 0
            MyC.MargeGauche = 0
            MyC.MargeDroite = 0

            Me.MyGr.Cadre(MyC)


            x0 = Its.Item(0).Stat.Min
            x1 = Its.Item(Its.Count - 1).Stat.Max

            If x1 <= x0 Then

                Me.MyGr.ReDraw()
                Me.mBMPGraph = Me.MyGr.GetBitmap(Me.MyGr.BMP_WIDTH, Me.MyGr.BMP_HEIGHT)
                Me.mBMPGraph.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                Exit Sub

            End If

            Ty = 0


            Dim Deb As Double
            Dim Fin As Double

            For k = 0 To Its.Count - 1


                With Its.Item(k)

                    If k = 0 Then
                        Deb = .Stat.Min
                        Fin = .Stat.Max
                    Else
                        Deb = Its.Item(k - 1).Stat.Max
                        Fin = .Stat.Max
                    End If

                    If Fin > Deb Then

                        ' The vertical scale is the tallest histogram bar plus 10%, computed as in
                        ' GraphHisto, though no bars are drawn here.
                        M = .Stat.N / (Its.Tableau.Length - 1)
                        M = M / (Fin - Deb)
                        If M > Ty Then Ty = M
                    End If


                End With

            Next

            Ty += Ty / 10
            Me.MyGr.InitMinMax(x0 - (x1 - x0) / 10, 0, x1 + (x1 - x0) / 10, Ty)
            Me.Densité(Me.MyGr, x0, x1, mGraphParams)
        End If

        Me.MyGr.ReDraw()

        Me.mBMPGraph = Me.MyGr.GetBitmap(Me.MyGr.BMP_WIDTH, Me.MyGr.BMP_HEIGHT)
        Me.mBMPGraph.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
    End Sub

    ''' <summary>
    ''' Counts how many times a value below 1 in magnitude must be multiplied by 10 to reach 1:
    ''' 0.045 gives 2. Zero and values of magnitude 1 or more give 0.
    ''' </summary>
    Private Function GetNbDecimales(ByVal Nb As Double) As Integer
        'combien y a-t-il de décimales à l'intervalle à calculer
        Dim nb_decimales As Integer = 0
        Do While Math.Abs(Nb) < 1 And Nb <> 0
            Nb = Nb * 10
            nb_decimales += 1
        Loop
        Return nb_decimales
    End Function


    ''' <summary>
    ''' About a fifth of Nombre, kept at the same decimal scale. For 0.045: two decimals, floor(4.5)
    ''' = 4, 4/5 = 0.8, then 0.8/100 = 0.008. For 45.04 the result is round(9.008, 1) = 9.
    ''' </summary>
    Private Function GetIntervalle(ByVal Nombre As Double) As Single
        'quel intervalle choisir entre chaque étiquette sur l'axe Y pour ne pas avoir
        'plus de 5/6 marques verticales
        Dim nb_decimales As Integer = GetNbDecimales(Nombre)
        Dim interv As Single = 0
        'ex : 0.0450
        If nb_decimales > 0 Then
            Dim rounded As Integer = Math.Floor(Nombre * 10 ^ nb_decimales)
            interv = Math.Round(rounded / 5, 1)
            interv = interv / 10 ^ nb_decimales

        Else
            'cas 45.04
            interv = Math.Round(Nombre / 5, 1)

        End If

        Return interv

    End Function

    ''' <summary>
    ''' ListeHRef is expanded through Stat.GetTexte and split on ';'. Each value that converts is
    ''' drawn with MyGr.AxeY and, when IsText is set, labelled at (value, 0) with FormatValeur and
    ''' the parameters' font and colour.
    ''' </summary>
    Private Function TraitementReferencesVerticales(ByVal MyGr As MyGraph, ByVal Stat As Carte.Base.Variables.MyStat, ByVal GRParams As Couches.Rapports.MyRapportBoxPlot.MyParamGraph)
        If GRParams.ListeHRef <> "" Then
            Dim tx As String = Stat.GetTexte(GRParams.ListeHRef)
            ' In Visual Basic a string compared with Nothing is compared as an empty string, so
            ' this skips both null and empty text.
            If tx <> Nothing Then

                For Each tx1 As String In tx.Split(";")
                    If tx1 <> Nothing Then
                        ' Dots become the current culture's decimal mark before CDbl, which reads the
                        ' current culture. Entries that still fail to convert are skipped by the empty Catch.
                        tx1 = tx1.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                        Try

                            Dim d1 As Double = CDbl(tx1)

                            MyGr.AxeY(0, d1)
                            If GRParams.IsText Then MyGr.AddLabel(d1, 0, Format(d1, GRParams.FormatValeur), "", GRParams.CouleurPolice, 2, GRParams.F.Name, GRParams.F.Size, CShort(GRParams.F.Bold), CShort(GRParams.F.Italic), Color.Transparent, 0)

                        Catch ex As Exception

                        End Try
                    End If
                Next
            End If

        End If

    End Function

    ''' <summary>
    ''' Samples the density law at 1001 evenly spaced points from mDeb to mFin (step = range/1000,
    ''' so 0 to 100 gives 0.1) and adds them as a polygon in group 2. Because x adds up in Single,
    ''' the last point can end slightly away from mFin.
    ''' </summary>
    Public Sub Densité(ByVal MyGr As MyGraph, ByVal mDeb As Single, ByVal mFin As Single, ByVal GrParams As Couches.Rapports.MyRapportBoxPlot.MyParamGraph)


        Dim Deriv As New MySpline(GrParams.SplineLoi)
        Deriv.TypeCourbe = MySpline.TypeDeCourbeEnum.Polygone
        Dim TX As ArrayList
        Dim TY As ArrayList
        Dim xi As Single
        Dim i As Integer

        xi = (mFin - mDeb) / 1000 'en 1000 points/
        Dim x As Single = mDeb

        Dim df As Single
        Deriv.Groupe = 2
        Deriv.mIsSchema = False

        Deriv.mIsPoint = False

        TX = New ArrayList
        TY = New ArrayList

        For i = 0 To 1000


            df = CSng(fx(x, GrParams))
            TX.Add(x)
            TY.Add(df)
            x += xi
        Next

        Deriv.mSeries.Clear()

        Deriv.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Int64, "0", "", TX)
        Deriv.mSeries.mSeries.Add(New MySerie("Y", MyVariable.TypeDeVariable.Int64, "0", "", TY))

        MyGr.AddItem(Deriv)

    End Sub

    ''' <summary>
    ''' Delegates to the parser's density function with the chosen law and its two parameters.
    ''' </summary>
    Private Function fx(ByVal xi As Object, ByVal GrParams As Couches.Rapports.MyRapportBoxPlot.MyParamGraph) As Double

        fx = Parseur.Fonctions.FonctionsDivers.FonctionsDensité(xi, GrParams.Loi, GrParams.ParamLoi1, GrParams.ParamLoi2)

    End Function

    ''' <summary>
    ''' Paints nothing when hidden or not yet rendered. Otherwise a copy of the bitmap is scaled to
    ''' SizeGraph, made transparent on the chosen colour if that option is on (the copy only, so
    ''' mBMPGraph is unchanged), drawn with its top-left at the centre minus half the size, and then
    ''' disposed.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics)
        Dim B As Bitmap

        If Me.IsMasquer Then Exit Sub
        If Me.mBMPGraph Is Nothing Then

        Else

            B = New Bitmap(Me.mBMPGraph, Me.SizeGraph.Width, Me.SizeGraph.Height)

            If Me.mGraphParams.IsCouleurTransparent Then
                B.MakeTransparent(Me.mGraphParams.CouleurTransparent)
            End If

            g.DrawImage(B, New PointF(Me.CenterGraph.X - Me.SizeGraph.Width / 2, Me.CenterGraph.Y - Me.SizeGraph.Height / 2))
            B.Dispose()
        End If

    End Sub
    ''' <summary>
    ''' Hit test on the same rectangle as GetBounds; a hidden chart never matches.
    ''' Rectangle.Contains includes the left and top edges but excludes the right and bottom ones.
    ''' </summary>
    Public Function IsOnGraph(ByVal x As Integer, ByVal y As Integer) As Boolean

        Dim R As Rectangle

        If Me.IsMasquer Then Return False

        R = New Rectangle(New Point(Me.CenterGraph.X - Me.SizeGraph.Width / 2, Me.CenterGraph.Y - Me.SizeGraph.Height / 2), Me.SizeGraph)
        Return R.Contains(x, y)

    End Function

    ''' <summary>
    ''' Example: centre (300, 200) with size 200 by 100 gives a rectangle from (200, 150) to (400,
    ''' 250).
    ''' </summary>
    Public Function GetBounds() As Rectangle
        Dim R As Rectangle
        R = New Rectangle(New Point(Me.CenterGraph.X - Me.SizeGraph.Width / 2, Me.CenterGraph.Y - Me.SizeGraph.Height / 2), Me.SizeGraph)
        Return R

    End Function

    ''' <summary>
    ''' Copies the options, layout, visibility, chart type and frame flag from another legend. The
    ''' file, bitmap, texts and identity stay as they were, so the current image is kept until
    ''' SetGraph runs again.
    ''' </summary>
    Public Sub SetStyle(ByVal G As MyGraphLegend)
        Me.mGraphParams = G.mGraphParams.Clone
        Me.SizeGraph = G.SizeGraph
        Me.CenterGraph = G.CenterGraph
        Me.IsMasquer = G.IsMasquer

        Me.mTypeGraph = G.mTypeGraph

        Me.IsCadre = G.mIsCadre
    End Sub

    ''' <summary>
    ''' The bitmap is duplicated, so disposing either legend leaves the other's image intact. MyGr
    ''' is not copied, so the clone reloads mFile or rebuilds on its next SetGraph. The dock manager
    ''' is shared, while the map and CadreDispo are not copied.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim G As New MyGraphLegend
        If Me.mBMPGraph IsNot Nothing Then G.mBMPGraph = New Bitmap(Me.mBMPGraph)

        G.mGraphParams = Me.mGraphParams.Clone
        G.SizeGraph = Me.SizeGraph
        G.CenterGraph = Me.CenterGraph
        G.mFile = Me.mFile

        G.mTypeGraph = Me.mTypeGraph

        G.IsMasquer = Me.IsMasquer

        G.mCadre = Me.mCadre
        G.mTexteBas = Me.mTexteBas
        G.mID = Me.Id
        G.mAncre = Me.mAncre
        G.mCalque = Me.mCalque
        G.mManager = Me.DockManager

        G.IsCadre = Me.mIsCadre

        Return G
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only the rendered bitmap is released; MyGr and the saved file are left as they are.
        If Me.mBMPGraph IsNot Nothing Then Me.mBMPGraph.Dispose()
    End Sub

End Class
End Namespace
