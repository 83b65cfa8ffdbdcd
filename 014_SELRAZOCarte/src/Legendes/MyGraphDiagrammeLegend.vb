' Holds a dockable diagram legend: a prepared bitmap that Draw scales to SizeGraph and paints
' centred on CenterGraph, skipped when the legend is hidden or ListeValeurs is empty. Settings
' travel by three routes that must be kept in step when a field is added: GetXML and SetXML write
' and read the same element names, Clone and SetStyle copy fields one by one, and the
' ISerializable members hand the object to the shared serialiser. The IDockable members let a
' MyDockManager read Bounds, which GetBounds derives from CenterGraph and SizeGraph, and change
' the anchor through SetAncrage. Private helpers measure variable sizes, formats and formatted
' values, and draw leader lines from a source height to each label.
Namespace Legendes
<Serializable()> _
Partial Public Class MyGraphDiagrammeLegend
    Implements ICloneable : Implements IDisposable
    Implements Runtime.Serialization.ISerializable : Implements Base.Divers.IDockable

#Region "Attributs"
    <System.NonSerialized()> <Base.NonSerialisable()> Public MyGr As Graph.MyGraph                     'La référence au graphique
    ''' <summary>
    ''' Source image that Draw scales on every call; Clone gives the copy its own new Bitmap built
    ''' from this one, and Dispose releases it.
    ''' </summary>
    <System.NonSerialized()> <Base.NonSerialisable()> Public mBMPGraph As Bitmap                       'Le bitmap avec les images
    ''' <summary>
    ''' Size in pixels of the drawn area; Draw, IsOnGraph and GetBounds all use it with CenterGraph
    ''' to place the image, and DrawItem and DrawItemBatons split its height into equal label slots.
    ''' </summary>
    Public SizeGraph As Size                                'Le rapport de la taille du graphique
    ''' <summary>
    ''' Centre of the drawn area, not its top-left corner: the top-left is CenterGraph minus half of
    ''' SizeGraph.
    ''' </summary>
    Public CenterGraph As PointF                            'Position du Rapport
    Public mGraphParams As Couches.Rapports.MyRapportBoxPlot.MyParamGraph 'Paramètres du graphique
    ''' <summary>
    ''' Key passed to MyStat.GetTexte to fetch the semicolon-separated values; Draw paints nothing
    ''' while it is empty.
    ''' </summary>
    Public ListeValeurs As String
    Public IsImbrique As Boolean                            'Pour savoir si les valeurs sous-jacente sont prises en compte
    Public IsMasquer As Boolean                             'Pour savoir si le graphique est masqué ou pas
    Public mFormat As String                                'Format d'affichage
    Public mFile As String                                  'Fichier texte associé

#End Region

#Region "Stockage XML et Proprietes"
    '-----------------------------------------------------------------------
    '                        Stockage XML et Proprietes
    '-----------------------------------------------------------------------
    Public Sub SetXML(ByVal It As Xml.XPath.XPathNodeIterator)
        Dim Ite As Xml.XPath.XPathNodeIterator

        ' Select is relative to the current node, so It must be positioned on the GraphLegende
        ' element written by GetXML; each child is optional and a missing one leaves the field
        ' unchanged.
        Ite = It.Current.Select("IsMasquer")
        ' Boolean.Parse throws on any text other than True or False (case-insensitive), so a
        ' malformed value stops loading at this point.
        If Ite.MoveNext Then Me.IsMasquer = Boolean.Parse(Ite.Current.Value)

        Ite = It.Current.Select("Ancre")
        ' The ignoreCase flag accepts any casing of the enum name, and an unrecognised value does
        ' not throw; the out argument then receives the enum's default value.
        If Ite.MoveNext Then [Enum].TryParse(Ite.Current.Value, True, Me.mAncre)

        Ite = It.Current.Select("IsImbrique")
        If Ite.MoveNext Then Me.IsImbrique = Boolean.Parse(Ite.Current.Value)

        Ite = It.Current.Select("Position")
        If Ite.MoveNext Then Me.CenterGraph = SELRAZO.Config.MyXML.GetPointFFromXML(Ite.Current.Value)

        Ite = It.Current.Select("Size")
        If Ite.MoveNext Then Me.SizeGraph = SELRAZO.Config.MyXML.GetSizeFromXML(Ite.Current.Value)

        Ite = It.Current.Select("ListeValeurs")
        If Ite.MoveNext Then Me.ListeValeurs = Ite.Current.Value

        Ite = It.Current.Select("Format")
        If Ite.MoveNext Then Me.mFormat = Ite.Current.Value

        Ite = It.Current.Select("GraphParams")
        ' mGraphParams must already exist, because its own SetXML is called with the iterator
        ' positioned on the GraphParams child.
        If Ite.MoveNext Then Me.mGraphParams.SetXML(Ite)

        Ite = It.Current.Select("IsCadre")
        If Ite.MoveNext Then Me.IsCadre = Boolean.Parse(Ite.Current.Value)
    End Sub

    ''' <summary>
    ''' Builds the element text with each child at Niveau + 1 so it nests inside a parent document;
    ''' SetXML reads the same child names back, in any order.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal Niveau As Integer) As String
        Dim Flux As New System.Text.StringBuilder
        Dim tab As String = ""
        For i As Integer = 1 To Niveau
            tab &= vbTab
        Next
        Dim tab1 As String = tab & vbTab

        ' Only a top-level call adds the XML declaration; nested calls pass False, as done here
        ' for mGraphParams.
        If IsHeader Then
            Flux.Append("<?xml version='1.0' encoding='UTF-8'?>")
            Flux.Append(vbCrLf)
            Flux.Append(vbCrLf)
        End If

        SELRAZO.Config.MyXML.SetBaliseOuvre(Flux, Niveau, "GraphLegende")
        SELRAZO.Config.MyXML.SetBalise(Flux, Niveau + 1, "IsMasquer", Me.IsMasquer.ToString)
        SELRAZO.Config.MyXML.SetBalise(Flux, Niveau + 1, "Ancre", Me.mAncre.ToString)
        SELRAZO.Config.MyXML.SetBalise(Flux, Niveau + 1, "IsImbrique", Me.IsImbrique.ToString)
        SELRAZO.Config.MyXML.SetBalise(Flux, Niveau + 1, "IsCadre", Me.IsCadre.ToString)
        SELRAZO.Config.MyXML.SetBalise(Flux, Niveau + 1, "Position", SELRAZO.Config.MyXML.GetXMLPointF(Me.CenterGraph))
        SELRAZO.Config.MyXML.SetBalise(Flux, Niveau + 1, "Size", SELRAZO.Config.MyXML.GetXMLSize(Me.SizeGraph))
        SELRAZO.Config.MyXML.SetBalise(Flux, Niveau + 1, "ListeValeurs", SELRAZO.Config.MyXML.GetXMLString(Me.ListeValeurs))
        SELRAZO.Config.MyXML.SetBalise(Flux, Niveau + 1, "Format", SELRAZO.Config.MyXML.GetXMLString(Me.mFormat))
        ' The parameters are serialised by their own GetXML one level deeper and without a header,
        ' inside the GraphLegende element.
        Flux.Append(Me.mGraphParams.GetXML(False, Niveau + 1))

        SELRAZO.Config.MyXML.SetBaliseFerme(Flux, Niveau, "GraphLegende")

        Return Flux.ToString
    End Function

    ''' <summary>
    ''' Affiche la fenetre de propriétés
    ''' </summary>
    Friend Function SetProprietes() As Boolean
        ' The dialog receives this legend, and only the four fields copied below are read back
        ' from its mGraph, and only when the user confirms with OK.
        Dim fProp As New Formes.Proprietes.LegendesDiagrammes(Me)
        If fProp.ShowDialog = DialogResult.OK Then
            Me.IsImbrique = fProp.mGraph.IsImbrique
            Me.ListeValeurs = fProp.mGraph.ListeValeurs
            Me.IsMasquer = fProp.mGraph.IsMasquer
            Me.mFormat = fProp.mGraph.mFormat

            fProp.Close()
            fProp.Dispose()

            ' After accepted changes the associated text file is removed; File.Exists returns
            ' False for a Nothing or empty path, so an unset mFile is simply skipped.
            If IO.File.Exists(Me.mFile) Then IO.File.Delete(Me.mFile)

            'Demande au carte de se dessiner completement pour mettre a jour les valeurs
            Return True
        Else
            fProp.Close()
            fProp.Dispose()
            Return False
        End If
    End Function


    Public Sub GetProprietesFromGroupe(g As Base.Divers.MyDockManager) Implements Base.Divers.IDockable.GetProprietesFromGroupe
        ' Takes the anchor from the dock group's manager so this legend follows the group's side.
        Me.mAncre = g.mAncre
    End Sub

    Public Sub SetAncrage(ByVal A As Base.Divers.AncreEnum) Implements Base.Divers.IDockable.SetAncrage
        ' The test uses the anchor held before the change, which is why mAncre is only overwritten
        ' after this block; for example, going from Haut to Gauche with a width of 300 computes a
        ' rectangle 100 wide.
        Select Case mAncre
            Case Base.Divers.AncreEnum.Haut, Base.Divers.AncreEnum.Bas
                If Not (A = Base.Divers.AncreEnum.Bas Or A = Base.Divers.AncreEnum.Haut) Then
                    Me.Bounds = New Rectangle(Bounds.X, Bounds.Y, CInt(Bounds.Width / 3), Bounds.Height)
                End If

            Case Base.Divers.AncreEnum.Gauche, Base.Divers.AncreEnum.Droite
                If Not (A = Base.Divers.AncreEnum.Gauche Or A = Base.Divers.AncreEnum.Droite) Then
                    Me.Bounds = New Rectangle(Bounds.X, Bounds.Y, Bounds.Width, CInt(Bounds.Height / 3))
                End If
        End Select

        mAncre = A
        ' The manager recomputes the layout after mAncre holds the new value, so it sees the
        ' updated side.
        Me.DockManager.RecalculAncrage()
    End Sub

#Region "Interface Idockable"
    '--------------------------------------------------
    '----------------INTERFACE IDockable---------------
    '--------------------------------------------------
    Public Property IsAffiche As Boolean Implements Base.Divers.IDockable.IsAffiche
        Get
            ' No separate field is stored: visibility is always the inverse of IsMasquer, so
            ' IsAffiche and IsMasquer can never disagree.
            Return Not Me.IsMasquer
        End Get
        Set(value As Boolean)
            Me.IsMasquer = Not value
        End Set
    End Property

    Public mIsCadre As Boolean
    Public Property IsCadre As Boolean Implements Base.Divers.IDockable.IsCadre
        Get
            Return mIsCadre
        End Get
        Set(value As Boolean)
            mIsCadre = value
        End Set
    End Property

    ''' <summary>
    ''' La référence à la carte
    ''' </summary>
    Public oC As Base.Divers.ICarte
    Public Property Carte As Base.Divers.ICarte Implements Base.Divers.IDockable.Carte
        Get
            Return oC
        End Get
        Set(value As Base.Divers.ICarte)
            oC = value
        End Set
    End Property

    ''' <summary>
    ''' Le Rectangle de la fenetre de carte visible : la carte pourrait être plus large, 
    ''' mais le systeme de fenetre/scroll bar masque une partie : je peux passer ces 
    ''' informations à travers la mCadreDispo!
    ''' </summary>
    Private mCadreDispo As Rectangle
    Public Property CadreDispo As Rectangle Implements Base.Divers.IDockable.CadreDispo
        Get
            Return mCadreDispo
        End Get
        Set(value As Rectangle)
            mCadreDispo = value
        End Set
    End Property

#End Region

#End Region

#Region "Méthodes de Draw"
    '-----------------------------------------------------------------------
    '                       Methodes de Draws
    '-----------------------------------------------------------------------
    Public mManager As Base.Divers.MyDockManager
    Public Property DockManager As Base.Divers.MyDockManager Implements Base.Divers.IDockable.DockManager
        Get
            Return mManager
        End Get
        Set(value As Base.Divers.MyDockManager)
            mManager = value
        End Set
    End Property


    Public mID As String
    Public Property Id As String
        Get
            Return mID
        End Get
        Set(value As String)
            mID = value
        End Set
    End Property


    Public mCalque As String
    Public Property Calque As String Implements Base.Divers.IDockable.Calque
        Get
            Return mCalque
        End Get
        Set(value As String)
            mCalque = value
        End Set
    End Property

    Public mAncre As Base.Divers.AncreEnum
    Public Property Ancre As Base.Divers.AncreEnum Implements Base.Divers.IDockable.Ancre
        Get
            Return mAncre
        End Get
        Set(value As Base.Divers.AncreEnum)
            mAncre = value
        End Set
    End Property

    Public Property Bounds As Rectangle Implements Base.Divers.IDockable.Bounds
        Get
            ' Read from GetBounds, so the rectangle is always rebuilt from CenterGraph and
            ' SizeGraph.
            Return Me.GetBounds
        End Get
        Set(value As Rectangle)
        End Set
    End Property


#Region "Methodes propres de la Legende..On a besoin de certaines info pour recaluler les infos demandées!"
    '--------------------------------------------------------------------------
    '---------METHODES NECESSAIRES POUR TROUVER LES LFORMATS SIGNIFICATIFS
    '--------------------------------------------------------------------------
    Private Function GetLargeurMax(ByVal Graphs As MyGraphs, ByVal V As Base.Variables.MyVariable) As Integer
        ' Rounds the variable's maximum width to an Integer with CInt, which rounds halves to the
        ' nearest even number.
        Return CInt(V.LargeurMax)
    End Function
    ''' <summary>
    ''' Takes the largest width over all variables of Graphs, starting from 0, so an empty list
    ''' gives 0 and negative widths never win; for widths 12, 40 and 25 the result is 40.
    ''' </summary>
    Private Function GetLargeurMax(ByVal Graphs As MyGraphs) As Integer
        Dim L As Integer = 0
        Dim Lmax As Integer
        For i As Integer = 0 To Graphs.Vars.Count - 1
            Lmax = GetLargeurMax(Graphs, Graphs.Vars(i))
            If Lmax > L Then
                L = Lmax
            End If
        Next
        Return L
    End Function

    Private Function GetHauteurMax(ByVal Graphs As MyGraphs, ByVal V As Base.Variables.MyVariable) As Integer
        Return CInt(V.HauteurMax)
    End Function
    ''' <summary>
    ''' Same scan as GetLargeurMax but on heights: zero for no variables, otherwise the largest
    ''' rounded height.
    ''' </summary>
    Private Function GetHauteurMax(ByVal Graphs As MyGraphs) As Integer
        Dim L As Integer = 0
        Dim Lmax As Integer
        For i As Integer = 0 To Graphs.Vars.Count - 1
            Lmax = GetHauteurMax(Graphs, Graphs.Vars(i))
            If Lmax > L Then
                L = Lmax
            End If
        Next
        Return L
    End Function

    ''' <summary>
    ''' Returns the first non-empty format found among the variables in list order, or an empty
    ''' string when none has one.
    ''' </summary>
    Private Function GetFromat(ByVal Graphs As MyGraphs) As String
        Dim L As Integer = 0
        For i As Integer = 0 To Graphs.Vars.Count - 1
            If Graphs.Vars(i).mFormat <> "" Then Return Graphs.Vars(i).mFormat
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Formats each value with Format and measures it in the legend font on a scratch 200 by 200
    ''' bitmap, which exists only to provide a Graphics for measuring.
    ''' </summary>
    Private Function GetHauteurTexte(ByVal A As ArrayList, ByVal Format As String, ByVal Graphs As MyGraphs) As Size
        Dim bmp As New Bitmap(200, 200)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim HTexte As Single = 0

        Dim LTexte As Single = 0
        For i As Integer = 0 To A.Count - 1
            Dim s As String = Strings.Format(A.Item(i), Format)
            Dim TailleTexte As SizeF = g.MeasureString(s, Graphs.mLegend.mLeg.mT.F)
            HTexte = Math.Max(TailleTexte.Height, HTexte)
            LTexte = Math.Max(LTexte, TailleTexte.Width)
        Next
        g.Dispose()
        bmp.Dispose()

        ' Width is the widest text, height allows two line heights per value: three values with a
        ' tallest line of 12 give a height of 72; an empty list gives a size of 0 by 0.
        Return New Size(CInt(LTexte), CInt(2 * A.Count * HTexte))
    End Function
    Private Function GetArrayValeurs(ByVal Stat As Base.Variables.MyStat) As ArrayList
        Dim A As New ArrayList
        Dim Texte As String = Stat.GetTexte(Me.ListeValeurs)
        ' Comparing a String with Nothing treats Nothing as an empty string, so both Nothing and
        ' an empty text skip the split and the method returns an empty list.
        If Texte <> Nothing Then
            Dim Ele() As String = Texte.Split(";"c)
            Dim S2 As String
            For i As Integer = 0 To Ele.Length - 1
                If Ele(i) <> Nothing Then
                    ' Points and commas become the current decimal separator before IsNumeric/CDbl,
                    ' so values are read with either as decimal separator. Entries that are empty or
                    ' still not numeric are silently dropped.
                    S2 = Ele(i).Replace(",", ".").Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                    If IsNumeric(S2) Then
                        ' Values are added in their order within the text, so the list order
                        ' follows the source string; for "1,5;abc;2" the list is 1.5 and 2.
                        A.Add(CDbl(S2))
                    End If
                End If
            Next
        End If
        Return A
    End Function


#End Region

    Public Sub Draw(ByVal g As Graphics)
        ' Hidden legends and legends without a value key paint nothing and leave g untouched.
        If Me.IsMasquer Then Exit Sub
        If Me.ListeValeurs = "" Then Exit Sub
        'On crée le bitmap redimensionné
        If Me.mBMPGraph IsNot Nothing Then
            'Variables necessaires
            Dim BmpResize As New Bitmap(Me.mBMPGraph, SizeGraph.Width, SizeGraph.Height)
            If Me.mGraphParams.IsCouleurTransparent Then
                ' Pixels of the chosen colour become fully transparent in the scaled copy only, so
                ' mBMPGraph keeps its original colours.
                BmpResize.MakeTransparent(Me.mGraphParams.CouleurTransparent)
            End If
            ' Converts the centre to a top-left corner: a centre of (100, 50) with a size of 80 by
            ' 40 draws from (60, 30).
            g.DrawImage(BmpResize, New PointF(CSng(CenterGraph.X - SizeGraph.Width / 2), CSng(CenterGraph.Y - SizeGraph.Height / 2)))
            BmpResize.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Draws one label in slot numItem of NbItem equal slots down the legend height, joined to the
    ''' source height HSource by a bent leader line; NbItem must not be zero.
    ''' </summary>
    Private Sub DrawItem(ByVal g As Graphics, _
                      ByVal B As Utilities.Dessin.MyBordReseau, _
                      ByVal Texte As String, _
                      ByVal T As Utilities.Dessin.MyTexteSimple, _
                      ByVal HSource As Integer, ByVal HMax As Integer, _
                      ByVal numItem As Integer, ByVal NbItem As Integer)

        Dim TSize As SizeF = g.MeasureString(Texte, T.F)      'La taille du texte
        Dim Sf As StringFormat              'Alignement du texte
        Dim Taille As RectangleF                  'Taille de la zone de texte

        ' Slot top in pixels: with a height of 120, four items and numItem 2, H is 60, each slot
        ' is 30 high and its middle is at 75.
        Dim H As Integer = CInt((numItem * Me.SizeGraph.Height) / NbItem)      'La hauteur du texte de la legende
        Dim LMax As Integer                                                         'La largeur max du texte de légende
        ' The text starts 21 pixels right of HMax: one pixel margin plus the 20 pixel horizontal
        ' leader.
        LMax = HMax + 1 + 20
        'La taille de la zone de texte : Attention ce rectangle correspond à Center et non TopLeft
        Taille = New RectangleF(CSng(LMax), CSng(H), Me.SizeGraph.Width - LMax, CSng(Me.SizeGraph.Height / NbItem))

        'Le trait de lien entre les deux
        B.DrawLine(g, CInt(1 + HMax / 2), CInt(HSource), CInt(1 + HMax), CInt(Taille.Y + Taille.Height / 2))
        B.DrawLine(g, CInt(1 + HMax), CInt(Taille.Y + Taille.Height / 2), CInt(1 + HMax + 20), CInt(Taille.Y + Taille.Height / 2))

        'On dessine le texte
        Sf = New StringFormat
        Sf.Alignment = StringAlignment.Near
        ' Vertical centring in the slot makes the text line up with the end of the horizontal
        ' leader at the slot middle.
        Sf.LineAlignment = StringAlignment.Center
        ' The shared text object is modified here, so after the call it keeps the last label
        ' drawn.
        T.Texte = Texte
        T.DrawTexte(g, Rectangle.Round(Taille), Sf)
        Sf.Dispose()
    End Sub

    ''' <summary>
    ''' Same slot layout as DrawItem, but the leader starts at the right edge LMax of the bars and
    ''' uses two 20 pixel segments, so the text begins at LMax + 41.
    ''' </summary>
    Private Sub DrawItemBatons(ByVal g As Graphics, _
                      ByVal B As Utilities.Dessin.MyBordReseau, _
                      ByVal Texte As String, _
                      ByVal T As Utilities.Dessin.MyTexteSimple, _
                      ByVal LMax As Integer, _
                      ByVal HSource As Integer, ByVal HMax As Integer, _
                      ByVal numItem As Integer, ByVal NbItem As Integer)

        Dim TSize As SizeF = g.MeasureString(Texte, T.F)      'La taille du texte
        Dim Sf As StringFormat              'Alignement du texte
        Dim Taille As RectangleF                 'Taille de la zone de texte

        Dim H As Integer = CInt((numItem * Me.SizeGraph.Height) / NbItem)      'La hauteur du texte de la legende
        Dim LeftMax As Integer                                                         'La largeur max du texte de légende
        LeftMax = LMax + 1 + 40
        'La taille de la zone de texte : Attention ce rectangle correspond à Center et non TopLeft
        Taille = New RectangleF(CSng(LeftMax), CSng(H), Me.SizeGraph.Width - LeftMax, CSng(Me.SizeGraph.Height / NbItem))

        'Le trait de lien entre les deux
        B.DrawLine(g, CInt(1 + LMax), CInt(HSource), CInt(1 + LMax + 20), CInt(Taille.Y + Taille.Height / 2))
        B.DrawLine(g, CInt(1 + LMax + 20), CInt(Taille.Y + Taille.Height / 2), CInt(1 + LMax + 40), CInt(Taille.Y + Taille.Height / 2))

        'On dessine le texte
        Sf = New StringFormat
        Sf.Alignment = StringAlignment.Near
        Sf.LineAlignment = StringAlignment.Center
        T.Texte = Texte
        T.DrawTexte(g, Rectangle.Round(Taille), Sf)
        Sf.Dispose()
    End Sub

#End Region

#Region "Methodes simples : IsOnGraph, CenterGraph"
    '-----------------------------------------------------------------------
    '                       Methodes de gestion d'un Item
    '-----------------------------------------------------------------------

    'Est ce que le point est sur ce Graphique ?
    Public Function IsOnGraph(ByVal x As Integer, ByVal y As Integer) As Boolean
        ' A hidden legend is never hit, even when the point falls inside its area.
        If Me.IsMasquer Then Return False

        ' Built the same way as GetBounds; Contains includes the left and top edges but excludes
        ' the right and bottom ones.
        Dim RGraph As New Rectangle(CInt(CenterGraph.X - SizeGraph.Width / 2), _
                CInt(CenterGraph.Y - SizeGraph.Height / 2), _
                SizeGraph.Width, SizeGraph.Height)

        'Voir s'il est toujours sur le centre
        Return RGraph.Contains(x, y)
    End Function

    'Donne l'emprise globale de cet objet
    Public Function GetBounds() As Rectangle
        ' CInt rounds each corner coordinate: a centre X of 100.5 with a width of 81 gives a left
        ' edge of 60.
        Dim RGraph As New Rectangle(CInt(CenterGraph.X - SizeGraph.Width / 2), _
                               CInt(CenterGraph.Y - SizeGraph.Height / 2), _
                               SizeGraph.Width, SizeGraph.Height)
        Return RGraph
    End Function

    Public Sub SetStyle(ByVal G As MyGraphDiagrammeLegend)
        ' The parameters are cloned so the two legends do not share one parameter object; the
        ' bitmap, file, identifier, anchor, layer and manager of this legend are kept.
        Me.mGraphParams = CType(G.mGraphParams.Clone, Couches.Rapports.MyRapportBoxPlot.MyParamGraph)
        Me.SizeGraph = G.SizeGraph
        Me.CenterGraph = G.CenterGraph
        Me.ListeValeurs = G.ListeValeurs
        Me.IsImbrique = G.IsImbrique
        Me.IsMasquer = G.IsMasquer
        Me.IsCadre = G.IsCadre
        Me.mFormat = G.mFormat
    End Sub

#End Region

#Region "Clonage"
    '-----------------------------------------------------------------------
    '                            Clonage
    '-----------------------------------------------------------------------
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Starts from a new empty legend and copies fields one by one; a field left out here keeps
        ' its default in the copy.
        Dim tmp As New MyGraphDiagrammeLegend
        'Les bitmap
        If Me.mBMPGraph IsNot Nothing Then
            ' A new Bitmap is built so the copy owns its image and disposing one legend does not
            ' affect the other.
            tmp.mBMPGraph = New Bitmap(mBMPGraph)
        End If

        tmp.mGraphParams = CType(Me.mGraphParams.Clone, Couches.Rapports.MyRapportBoxPlot.MyParamGraph)
        tmp.SizeGraph = Me.SizeGraph
        tmp.CenterGraph = Me.CenterGraph
        tmp.mFile = Me.mFile
        tmp.ListeValeurs = Me.ListeValeurs
        tmp.IsImbrique = Me.IsImbrique
        tmp.IsMasquer = Me.IsMasquer
        tmp.mFormat = Me.mFormat
        'Legende
        tmp.mID = Me.mID
        ' The dock manager is shared by reference, while the map reference, CadreDispo and MyGr
        ' are not copied.
        tmp.mManager = Me.mManager
        tmp.mAncre = Me.mAncre
        tmp.mCalque = mCalque
        tmp.IsCadre = Me.mIsCadre
        Return tmp
    End Function
#End Region

#Region "Dispose"
    '-----------------------------------------------------------------------
    '                            Dispose
    '-----------------------------------------------------------------------
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Only the bitmap holds unmanaged resources here; the parameters and other references are
        ' left to their owners.
        If Me.mBMPGraph IsNot Nothing Then
            mBMPGraph.Dispose()
        End If
    End Sub
#End Region

#Region "Serialisation"
    '-----------------------------------------------------------------------
    '                       SERIALISATION
    '-----------------------------------------------------------------------

    'Constructeur special pour la désérialisation
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Runs the parameterless constructor first so fields get their defaults before the
        ' serialiser fills in the stored values.
        Me.New()
        Serialisation.MySerialiseur.SetValues(Me, info)
    End Sub

    'Pour la serialisation
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' Field capture is delegated to the shared serialiser, the counterpart of SetValues in the
        ' constructor above.
        Serialisation.MySerialiseur.GetValues(Me, info)
    End Sub

#End Region

End Class
End Namespace
