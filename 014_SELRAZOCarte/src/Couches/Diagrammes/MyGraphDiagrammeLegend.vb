' Draws and serializes a legend for proportional diagrams: a few statistics of the values (by
' default minimum, mean and maximum) are drawn as symbols at the sizes the diagrams give them,
' each joined by a grey leader line to its formatted number. Draw and GetBounds both rebuild the
' value list with GetArrayValeurs; SetListeSize then fills mListeSize and SetSizeGraph derives
' SizeGraph from it, so those two fields reflect the last call. The legend is placed by its centre
' CenterGraph. As an IDockable, moving it through Bounds either follows the dock manager's
' anchoring or, when floating, shifts that centre. MyGraphItemBaton is a MyGraphItemFactory that
' draws one bar of a bar diagram as a filled, bordered rectangle.
Imports System.Xml.XPath

Imports System.Text
Imports System.Drawing.Drawing2D
Imports Selrazo.Config
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Base.Divers
Namespace Couches.Diagrammes


    Partial Public Class MyGraphDiagrammeLegend
        Implements ICloneable
        Implements IDockable

        ''' <summary>
        ''' Diagram collection whose HauteurMin, HauteurMax, LargeurMax, type, variables and global
        ''' statistics drive every size and label here; exposed as Parent.
        ''' </summary>
        Private mGraphs As MyGraphs
        Private mManager As MyDockManager

        ''' <summary>
        ''' Docking side. AncreEnum.Flottant lets Bounds move the legend freely; any other value
        ''' sends moves through the dock manager.
        ''' </summary>
        Private mAncre As AncreEnum
        Private mCalque As String

        Private mIsCadre As Boolean 'Defini si on affiche un cadre

        Private mCadreDispo As Rectangle
        ''' <summary>
        ''' Centre of the legend box in drawing units; Draw, IsOnGraph and GetBounds all lay the box
        ''' out symmetrically around it.
        ''' </summary>
        Private mCenterGraph As PointF
        ''' <summary>
        ''' Padding added on each side of the symbols area, both for the frame and for GetBounds;
        ''' the constructor starts it at 5 x 5.
        ''' </summary>
        Private mMarge As Size

        ''' <summary>
        ''' Text style for the labels. Its font sizes the labels in GetHauteurTexte, its Back paints
        ''' the frame, and Draw overwrites its Texte with each label in turn.
        ''' </summary>
        Public mTexte As MyTexte

        ''' <summary>
        ''' Template handed to StatGlobale.GetTexte; the text it returns is split on semicolons into
        ''' the values shown.
        ''' </summary>
        Private mListeValeurs As String
        Private mIsImbrique As Boolean
        Private mIsMasquer As Boolean
        ''' <summary>
        ''' Number format for labels; empty means the first non-empty variable format is used, or
        ''' "0" when there is none.
        ''' </summary>
        Private mFormat As String

        ''' <summary>
        ''' One size per value, filled by SetListeSize in the order of the values it received; bars
        ''' are LargeurMax wide, other symbols are squares.
        ''' </summary>
        Private mListeSize As List(Of Size)
        Private mSizeGraph As Size

        ''' <summary>
        ''' A new legend of the diagrams G, listing their minimum, mean and maximum.
        ''' </summary>
        Public Sub New(ByVal G As MyGraphs)
            mGraphs = G
            mListeSize = New List(Of Size)
            mTexte = New MyTexte
            ' Default template; its entries are expanded by StatGlobale.GetTexte.
            mListeValeurs = "&min;&moyenne;&max"
            mMarge = New Size(5, 5)
        End Sub

        ''' <summary>
        ''' SizeGraph holds the symbols laid out as Draw places them (nested on one baseline, or
        ''' stacked with 5 px gaps, or bars side by side), the leader lines and the widest label.
        ''' SetListeSize must have run on the same values.
        ''' </summary>
        Private Sub SetSizeGraph(ByVal A As ArrayList)
            ' The label format is chosen the same way as in Draw, so the measured text matches the
            ' drawn text.
            Dim Format As String = Me.mFormat
            If Format = "" Then Format = GetFormat()
            If Format = "" Then Format = "0"
            ' Width is the widest label; height is the tallest label times the number of values.
            Dim T As Size = GetHauteurTexte(A, Format)
            Dim W, H As Integer
            ' Bars stand side by side, each LargeurMax wide, and the 41 is the 1 px start offset
            ' plus two 20 px leader segments; 3 values with LargeurMax 10 give W = 71 before the
            ' text width is added.
            If Me.Parent.TypeGraph = MyGraphs.TypeDiagramme.Batons Then
                W = A.Count * Me.Parent.LargeurMax + 41
                H = Me.Parent.HauteurMax + 5
            ElseIf Me.IsImbrique Then
                ' One symbol column HauteurMax wide, plus a 1 px offset and a 20 px horizontal
                ' leader; nested symbols share a baseline, so only the tallest counts.
                W = Me.Parent.HauteurMax + 21
                For Each S As Size In Me.mListeSize
                    H = Math.Max(H, S.Height + 5)
                Next
            Else
                ' Stacked layout: a 5 px top margin, then each height plus a 5 px gap, as HSource
                ' advances in Draw; heights 10, 20 and 30 give 5 + 15 + 25 + 35 = 80.
                W = Me.Parent.HauteurMax + 21
                H = 5
                For Each S As Size In Me.mListeSize
                    H += S.Height + 5
                    ' Facing sectors overlap by half their height, so half of each height is taken
                    ' back, as Draw does with HSource.
                    If Me.Parent.TypeGraph = MyGraphs.TypeDiagramme.SecteursAffrontes Then H -= S.Height \ 2
                Next
            End If
            ' Labels sit to the right of the symbols, and the height is whichever is taller,
            ' symbols or stacked labels. Since only sums and maxima are used, the order of A does
            ' not change the result.
            Me.SizeGraph = New Size(W + T.Width, Math.Max(H, T.Height))
        End Sub

        ''' <summary>
        ''' Reads each setting only when its child element exists, so a missing element keeps the
        ''' current value. Boolean.Parse throws on text other than True or False, while an
        ''' unreadable Ancre does not throw. Calque is neither read here nor written by GetXML.
        ''' </summary>
        Sub SetXML(ByVal It As XPathNodeIterator)

            Dim ex As XPathNodeIterator

            ex = It.Current.Select("IsMasquer")
            If ex.MoveNext Then Me.IsMasquer = Boolean.Parse(ex.Current.Value)

            ex = It.Current.Select("Texte")
            If ex.MoveNext Then Me.T.SetXMLAll(ex)

            ex = It.Current.Select("Ancre")
            If ex.MoveNext Then [Enum].TryParse(ex.Current.Value, True, Me.mAncre)

            ex = It.Current.Select("IsImbrique")
            If ex.MoveNext Then Me.IsImbrique = Boolean.Parse(ex.Current.Value)

            ex = It.Current.Select("Position")
            If ex.MoveNext Then Me.CenterGraph = MyXML.GetPointFFromXML(ex.Current.Value)

            ex = It.Current.Select("Size")
            ' The stored size is provisional, because GetBounds and Draw recompute SizeGraph from
            ' the current values.
            If ex.MoveNext Then Me.SizeGraph = MyXML.GetSizeFromXML(ex.Current.Value)

            ex = It.Current.Select("Marge")
            If ex.MoveNext Then Me.Marge = MyXML.GetSizeFromXML(ex.Current.Value)

            ex = It.Current.Select("ListeValeurs")
            If ex.MoveNext Then Me.ListeValeurs = ex.Current.Value

            ex = It.Current.Select("Format")
            If ex.MoveNext Then Me.mFormat = ex.Current.Value

            ex = It.Current.Select("IsCadre")
            If ex.MoveNext Then Me.IsCadre = Boolean.Parse(ex.Current.Value)

        End Sub

        ''' <summary>
        ''' Writes the elements SetXML reads inside a GraphLegende element at depth Niveau, with the
        ''' text style nested first; IsHeader adds an XML declaration so the string can stand alone
        ''' as a document.
        ''' </summary>
        Function GetXML(ByVal IsHeader As Boolean, ByVal Niveau As Integer) As String

            Dim sb As New Text.StringBuilder
            Dim tabs As String
            Dim n1 As String

            tabs = ""
            For i As Integer = 1 To Niveau
                tabs &= vbTab
            Next
            n1 = tabs & vbTab

            If IsHeader Then
                sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
                sb.Append(vbCrLf)
                sb.Append(vbCrLf)
            End If

            MyXML.SetBaliseOuvre(sb, Niveau, "GraphLegende")

            sb.Append(Me.T.GetXML(False, Niveau + 1, False))

            MyXML.SetBalise(sb, Niveau + 1, "IsMasquer", IsMasquer.ToString)
            MyXML.SetBalise(sb, Niveau + 1, "Ancre", mAncre.ToString)
            MyXML.SetBalise(sb, Niveau + 1, "IsImbrique", IsImbrique.ToString)
            MyXML.SetBalise(sb, Niveau + 1, "IsCadre", IsCadre.ToString)

            MyXML.SetBalise(sb, Niveau + 1, "Position", MyXML.GetXMLPointF(Me.CenterGraph))
            MyXML.SetBalise(sb, Niveau + 1, "Size", MyXML.GetXMLSize(Me.SizeGraph))
            MyXML.SetBalise(sb, Niveau + 1, "Marge", MyXML.GetXMLSize(Me.Marge))

            MyXML.SetBalise(sb, Niveau + 1, "ListeValeurs", MyXML.GetXMLString(Me.ListeValeurs))
            MyXML.SetBalise(sb, Niveau + 1, "Format", MyXML.GetXMLString(Me.mFormat))

            MyXML.SetBaliseFerme(sb, Niveau, "GraphLegende")

            Return sb.ToString

        End Function

        Property T() As MyTexte
            Get
                Return Me.mTexte
            End Get
            Set(ByVal value As MyTexte)
                Me.mTexte = value
            End Set
        End Property

        Property Back() As MyBackground
            Get
                Return Me.mTexte.Back
            End Get
            Set(ByVal value As MyBackground)
                Me.mTexte.Back = value
            End Set
        End Property

        '----------------------------------------------------------
        ' Propriétés graphiques
        '----------------------------------------------------------
        Property Format() As String
            Get
                Return Me.mFormat
            End Get
            Set(ByVal value As String)
                Me.mFormat = value
            End Set
        End Property

        Property IsMasquer() As Boolean
            Get
                Return Me.mIsMasquer
            End Get
            Set(ByVal value As Boolean)
                Me.mIsMasquer = value
            End Set
        End Property

        Property IsImbrique() As Boolean
            Get
                Return Me.mIsImbrique
            End Get
            Set(ByVal value As Boolean)
                Me.mIsImbrique = value
            End Set
        End Property

        Property ListeValeurs() As String
            Get
                Return Me.mListeValeurs
            End Get
            Set(ByVal value As String)
                Me.mListeValeurs = value
            End Set
        End Property

        Property CenterGraph() As PointF
            Get
                Return Me.mCenterGraph
            End Get
            Set(ByVal value As PointF)
                Me.mCenterGraph = value
            End Set
        End Property


        Property SizeGraph() As Size
            Get
                Return Me.mSizeGraph
            End Get
            Set(ByVal value As Size)
                Me.mSizeGraph = value
            End Set
        End Property

        Property Marge() As Size
            Get
                Return Me.mMarge
            End Get
            Set(ByVal value As Size)
                Me.mMarge = value
            End Set
        End Property

        Public Property Parent() As MyGraphs
            Get
                Return Me.mGraphs
            End Get
            Set(ByVal value As MyGraphs)
                Me.mGraphs = value
            End Set
        End Property

        ''' <summary>
        ''' Takes the dock group's anchor and a copy of its legend text style, so the legends of one
        ''' group look alike without sharing one MyTexte.
        ''' </summary>
        Sub GetProprietesFromGroupe(ByVal g As MyDockManager) Implements IDockable.GetProprietesFromGroupe

            Me.mAncre = g.mAncre

            Me.mTexte = g.mLeg.mT.Clone

        End Sub

        ''' <summary>
        ''' Bounds is reassigned while mAncre still holds the old side, so its setter goes through
        ''' the manager for that side. Only after that is the new side stored and RecalculAncrage
        ''' run. DockManager must be set, because it is called without a check.
        ''' </summary>
        Public Sub SetAncrage(ByVal A As AncreEnum) Implements IDockable.SetAncrage

            Select Case Me.mAncre
                Case AncreEnum.Haut, AncreEnum.Bas
                    If Not (A = AncreEnum.Bas Or A = AncreEnum.Haut) Then
                        Me.Bounds = New Rectangle(Bounds.X, Bounds.Y, Bounds.Width / 3, Bounds.Height)
                    End If
                Case AncreEnum.Gauche, AncreEnum.Droite
                    If Not (A = AncreEnum.Gauche Or A = AncreEnum.Droite) Then
                        Me.Bounds = New Rectangle(Bounds.X, Bounds.Y, Bounds.Width, Bounds.Height / 3)
                    End If
            End Select
            Me.mAncre = A
            Me.DockManager.RecalculAncrage()
        End Sub

        ''' <summary>
        ''' Inverse view of IsMasquer, as the docking interface expects.
        ''' </summary>
        Property IsAffiche() As Boolean Implements IDockable.IsAffiche
            Get
                Return Not (Me.IsMasquer)
            End Get
            Set(ByVal value As Boolean)
                Me.IsMasquer = Not (value)
            End Set
        End Property

        Property IsCadre() As Boolean Implements IDockable.IsCadre
            Get
                Return Me.mIsCadre
            End Get
            Set(ByVal value As Boolean)
                Me.mIsCadre = value
            End Set
        End Property

        ''' <summary>
        ''' Derived from the parent layer's map and Nothing when there is no Parent; assignments are
        ''' ignored.
        ''' </summary>
        Property Carte() As ICarte Implements IDockable.Carte
            Get
                If Parent IsNot Nothing Then
                    Return Parent.Couche.Carte
                Else : Return Nothing
                End If
            End Get
            Set(ByVal value As ICarte)
            End Set
        End Property

        Property CadreDispo() As Rectangle Implements IDockable.CadreDispo
            Get
                Return Me.mCadreDispo
            End Get
            Set(ByVal value As Rectangle)
                Me.mCadreDispo = value
            End Set
        End Property


        Property DockManager() As MyDockManager Implements IDockable.DockManager
            Get
                Return Me.mManager
            End Get
            Set(ByVal value As MyDockManager)
                Me.mManager = value
            End Set
        End Property

        Property Calque() As String Implements IDockable.Calque
            Get
                Return Me.mCalque
            End Get
            Set(ByVal value As String)
                Me.mCalque = value
            End Set
        End Property

        Property Ancre() As AncreEnum Implements IDockable.Ancre
            Get
                Return Me.mAncre
            End Get
            Set(ByVal value As AncreEnum)
                Me.mAncre = value
            End Set
        End Property

        ''' <summary>
        ''' Computed from CenterGraph and the values shown. Set, it moves the legend: anchored,
        ''' where the dock manager places it; floating, where it is put (a drag).
        ''' </summary>
        Property Bounds() As Rectangle Implements IDockable.Bounds
            Get
                Return GetBounds()
            End Get
            Set(ByVal value As Rectangle)
                ' Current box, recomputed from the values. Only the position of an assigned
                ' rectangle is used, so its width and height have no effect.
                Dim B As Rectangle = GetBounds()
                ' When anchored, the requested rectangle is replaced by the slot the manager gives
                ' for the current size.
                If mAncre <> AncreEnum.Flottant AndAlso mManager IsNot Nothing Then value = mManager.GetBoundsAncre(Me, B.Size)
                ' The centre moves by the offset between the old and new top-left corners: a box
                ' at X 55 set to X 75 moves CenterGraph.X by +20.
                CenterGraph = New PointF(CenterGraph.X + value.X - B.X, CenterGraph.Y + value.Y - B.Y)
            End Set
        End Property

        '----------------------------------------------------------
        ' Methodes standard
        '----------------------------------------------------------

        Friend Function SetProprietes() As Boolean

            ' The dialog works on its own legend, mGraph. Only nesting, value template, visibility
            ' and format are copied back, and only on OK, which is also when True is returned.
            Dim F As New Formes.Proprietes.LegendesDiagrammes(Me)

            If F.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

                Me.IsImbrique = F.mGraph.IsImbrique
                Me.ListeValeurs = F.mGraph.ListeValeurs
                Me.IsMasquer = F.mGraph.IsMasquer
                Me.mFormat = F.mGraph.mFormat

                F.Close()
                F.Dispose()
                Return True
            End If

            F.Close()
            F.Dispose()
            Return False

        End Function

        ''' <summary>
        ''' Returns the first non-empty format among Parent.Vars in their order, or empty when none
        ''' has one; callers then fall back to "0".
        ''' </summary>
        Private Function GetFormat() As String

            For i As Integer = 0 To Me.Parent.Vars.Count - 1
                If Me.Parent.Vars.Item(i).mFormat <> "" Then Return Me.Parent.Vars.Item(i).mFormat
            Next

            Return ""

        End Function

        ''' <summary>
        ''' Measures on a throwaway 200 x 200 bitmap; the bitmap only supplies a Graphics and does
        ''' not limit the measured size.
        ''' </summary>
        Private Function GetHauteurTexte(ByVal A As ArrayList, ByVal Format As String) As Size

            Dim G As Graphics
            Dim Btmp As New Bitmap(200, 200)

            G = Graphics.FromImage(Btmp)

            Dim Hmax As Single
            Dim Lmax As Single
            Dim s As SizeF

            Dim v As String
            For i As Integer = 0 To A.Count - 1
                ' Strings.Format applies the format string to the boxed Double, so the measured
                ' text is exactly the drawn label.
                v = Strings.Format(A.Item(i), Format)
                s = G.MeasureString(v, Me.mTexte.F)
                Hmax = Math.Max(s.Height, Hmax)
                Lmax = Math.Max(s.Width, Lmax)
            Next

            G.Dispose()
            Btmp.Dispose()

            ' The Single width and height are rounded to Integer by the Size constructor; an empty
            ' list gives 0 x 0.
            Return New Size(Lmax, A.Count * Hmax)

        End Function

        'Calcul les differentes valeurs devant etre affichées
        Private Function GetArrayValeurs() As ArrayList

            ' Holds Doubles only; a template that yields no text gives an empty list.
            Dim A As New ArrayList
            ' Comparing with Nothing treats both Nothing and "" as no text.
            Dim s As String = Me.Parent.StatGlobale.GetTexte(Me.ListeValeurs)
            If s <> Nothing Then
                ' For example, "12;35,5;;x" yields 12 and 35.5.
                Dim Split() As String = s.Split(";")

                Dim tmp As String
                For i As Integer = 0 To Split.Length - 1
                    If Split(i) <> Nothing Then
                        ' Dots and commas are turned into the current culture's decimal separator
                        ' before IsNumeric and CDbl, which read the text with the current culture.
                        ' Empty and non-numeric entries are dropped, and the kept values stay in
                        ' the order given.
                        tmp = Split(i).Replace(",", ".").Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                        If IsNumeric(tmp) Then A.Add(CDbl(tmp))
                    End If
                Next

            End If

            Return A

        End Function

        'Defini la taille en pixel des differents items
        Private Function SetListeSize(ByVal ArrayValeurs As ArrayList)

            ' These are read from the parent on every call, so resizing the diagrams changes the
            ' legend on the next Draw or GetBounds.
            Dim HauteurMaxAbs As Integer = Me.Parent.HauteurMax
            Dim HauteurMin As Integer = Me.Parent.HauteurMin
            Dim LargeurMax As Integer = Me.Parent.LargeurMax

            Dim hmax As Integer

            ' Cleared first so the list holds exactly one entry per value of the latest call.
            Me.mListeSize.Clear()

            For i As Integer = 0 To ArrayValeurs.Count - 1

                ' Linear scale between HauteurMin and HauteurMax by the ratio to the global
                ' maximum: min 10, max 50, statistic max 200 and value 100 give 10 + 40 × 100 /
                ' 200 = 30. The Double result is rounded into the Integer.
                hmax = HauteurMin + (HauteurMaxAbs - HauteurMin) * ArrayValeurs.Item(i) / Me.Parent.StatGlobale.Max


                ' Bars keep the full diagram width and scale only in height; every other type
                ' scales both sides equally.
                Select Case Me.Parent.TypeGraph
                    Case MyGraphs.TypeDiagramme.Batons

                        Me.mListeSize.Add(New Size(LargeurMax, hmax))

                    Case Else
                        Me.mListeSize.Add(New Size(hmax, hmax))

                End Select

            Next

        End Function

        'Dessin des items
        Private Sub DrawItem(ByVal g As Graphics, ByVal Texte As String, ByVal HSource As Integer, ByVal HMax As Integer, ByVal numItem As Integer, ByVal NbItem As Integer)

            Dim s As SizeF = g.MeasureString(Texte, Me.Parent.Legend.mLeg.mT.F)
            Dim b As New MyBord("Gris")

            ' Label rows divide SizeGraph.Height evenly: 3 values in 90 px give rows at 0, 30 and
            ' 60, each 30 high, and numItem 0 is the top row.
            Dim Y As Integer = numItem * Me.SizeGraph.Height / NbItem

            ' Labels start after the symbol column (HMax), the 1 px offset and the 20 px
            ' horizontal leader.
            Dim MargeX As Integer = HMax + 1 + 20
            Dim r As New Rectangle(MargeX, Y, Me.SizeGraph.Width - MargeX, Me.SizeGraph.Height / NbItem)

            ' The first segment runs from the top centre of the symbol, since HSource is its top,
            ' to the column's right edge at the row's middle height.
            b.DrawLine(g, CInt(1 + HMax / 2), HSource, 1 + HMax, CInt(r.Y + r.Height / 2))
            ' The second segment is a 20 px horizontal run to where the label rectangle begins.
            b.DrawLine(g, 1 + HMax, CInt(r.Y + r.Height / 2), 1 + HMax + 20, CInt(r.Y + r.Height / 2))

            Dim SF As New StringFormat

            SF.Alignment = StringAlignment.Near
            SF.LineAlignment = StringAlignment.Center

            ' The legend's own text style is reused, so its Texte ends up holding the last label
            ' drawn.
            Me.mTexte.Texte = Texte
            Me.mTexte.DrawTexte(g, r, SF)

            SF.Dispose()

        End Sub

        Private Sub DrawItemBatons(ByVal g As Graphics, ByVal Texte As String, ByVal LMax As Integer, ByVal HSource As Integer, ByVal HMax As Integer, ByVal numItem As Integer, ByVal NbItem As Integer)

            Dim s As SizeF = g.MeasureString(Texte, Me.Parent.Legend.mLeg.mT.F)
            Dim b As New MyBord("Gris")

            Dim Y As Integer = numItem * Me.SizeGraph.Height / NbItem

            ' Bar labels start 40 px after LMax, after a 20 px slanted segment and a 20 px
            ' horizontal one.
            Dim MargeX As Integer = LMax + 1 + 40
            Dim r As New Rectangle(MargeX, Y, Me.SizeGraph.Width - MargeX, Me.SizeGraph.Height / NbItem)

            ' Starts at the top right corner of the bar, because LMax is the bar's right edge and
            ' HSource its top.
            b.DrawLine(g, 1 + LMax, HSource, 1 + LMax + 20, CInt(r.Y + r.Height / 2))
            b.DrawLine(g, 1 + LMax + 20, CInt(r.Y + r.Height / 2), 1 + LMax + 40, CInt(r.Y + r.Height / 2))

            Dim SF As New StringFormat

            SF.Alignment = StringAlignment.Near
            SF.LineAlignment = StringAlignment.Center

            Me.mTexte.Texte = Texte
            Me.mTexte.DrawTexte(g, r, SF)

            SF.Dispose()

        End Sub

        ''' <summary>
        ''' Nothing is drawn when the legend is hidden, has no value template, or when HauteurMax
        ''' does not exceed HauteurMin.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics)


            If Me.IsMasquer = True Then Return
            If Me.ListeValeurs = "" Then Return

            Dim A As ArrayList
            Dim Format As String

            Dim HauteurMaxAbs As Integer = Me.Parent.HauteurMax
            Dim HauteurMax As Integer
            Dim HauteurMin As Integer = Me.Parent.HauteurMin

            Dim ecartH As Integer = HauteurMaxAbs - HauteurMin

            ' Equal minimum and maximum heights, for example 10 and 10, give 0 and stop here.
            If ecartH <= 0 Then Return

            HauteurMax = HauteurMaxAbs

            ' Every symbol column is laid out against the full HauteurMax width.
            Dim HauteurMaxFictive As Integer = HauteurMaxAbs

            '----------------------------------------------
            ' Determination du format
            '----------------------------------------------
            If Me.mFormat = "" Then
                Format = GetFormat()
                If Format = "" Then Format = "0"
            Else
                Format = Me.mFormat
            End If

            '----------------------------------------------
            ' Determination de l'ensemble des valeurs
            ' a calculer
            '----------------------------------------------
            A = GetArrayValeurs()

            ' Sorting ascending puts the smallest value at index 0. The loops below run from the
            ' last index, so the largest value is drawn first and labelled in the top row.
            Dim arr() As Object = A.ToArray
            Array.Sort(arr) ' Les valeurs dans l'ordre croissant
            A = New ArrayList(arr)

            '-----------------------------------------------
            'Determination des dimensions des images
            '-----------------------------------------------

            SetListeSize(A)
            ' SetListeSize must run before SetSizeGraph, which reads mListeSize. The translation
            ' that follows makes (0,0) the box's top left corner and is reversed at the end, so
            ' any exit added after it must also undo it.
            SetSizeGraph(A)
            '---------------------------------------------------
            ' Positionnement du CurrentContext graphique au centre du Graphe
            '---------------------------------------------------
            g.TranslateTransform(Me.CenterGraph.X - Me.SizeGraph.Width / 2, Me.CenterGraph.Y - Me.SizeGraph.Height / 2)
            g.SmoothingMode = SmoothingMode.HighQuality


            'Dessin du Cadre
            If Me.mIsCadre = True Then
                ' The background is painted first so that symbols and lines go over it; it covers
                ' the symbols area plus Marge on each side.
                Me.T.Back.Interieur.DrawRectangle(g, New RectangleF(-Me.mMarge.Width, -mMarge.Height, Me.SizeGraph.Width + 2 * Me.mMarge.Width, Me.SizeGraph.Height + 2 * Me.mMarge.Height))
            End If

            Select Case Me.IsImbrique

                Case True

                    Dim R As Rectangle
                    Dim f As String
                    Dim HItem As Integer

                    ' Largest first, so each smaller nested symbol drawn later stays visible on
                    ' top of the larger ones.
                    For i As Integer = Me.mListeSize.Count - 1 To 0 Step -1
                        HItem = Me.mListeSize.Item(i).Height

                        Select Case Me.Parent.TypeGraph
                            Case MyGraphs.TypeDiagramme.Disques, MyGraphs.TypeDiagramme.Secteurs, MyGraphs.TypeDiagramme.Symboles, _
                                    MyGraphs.TypeDiagramme.TailleEtiquettes, MyGraphs.TypeDiagramme.CouleurEtiquettes
                                ' Centred horizontally in a HauteurMax-wide column, with every
                                ' bottom on the baseline SizeGraph.Height - 3: height 90 and HItem
                                ' 30 give top 57 and bottom 87.
                                R = New Rectangle((HauteurMaxFictive - HItem) / 2 + 1, 1 + (Me.SizeGraph.Height - 4 - HItem), HItem, HItem)
                            Case MyGraphs.TypeDiagramme.SecteursAffrontes
                                ' Facing sectors are shifted down by half their height, so their
                                ' middle rather than their bottom rests on the baseline.
                                R = New Rectangle((HauteurMaxFictive - HItem) / 2 + 1, 1 + (Me.SizeGraph.Height - 4 - HItem / 2), HItem, HItem)
                            Case MyGraphs.TypeDiagramme.Batons
                                ' Nested bars all start at x = 1 with their bottoms aligned.
                                R = New Rectangle(1, 1 + (Me.SizeGraph.Height - 4 - HItem), Me.Parent.LargeurMax, HItem)
                        End Select

                        ' Symbols with zero width or height are skipped inside DrawGraphItem.
                        DrawGraphItem(g, R)


                        ' A.Item(i) pairs with mListeSize.Item(i) because SetListeSize received
                        ' this same sorted A.
                        f = Strings.Format(A.Item(i), Format)

                        Select Case Me.Parent.TypeGraph
                            Case MyGraphs.TypeDiagramme.Disques, MyGraphs.TypeDiagramme.Secteurs, MyGraphs.TypeDiagramme.Symboles, _
                                    MyGraphs.TypeDiagramme.TailleEtiquettes, MyGraphs.TypeDiagramme.CouleurEtiquettes
                                ' The leader starts at the symbol's top, the same y that was used
                                ' for R.
                                DrawItem(g, f, 1 + (Me.SizeGraph.Height - 4 - HItem), HauteurMaxFictive, A.Count - i - 1, A.Count)

                            Case MyGraphs.TypeDiagramme.SecteursAffrontes
                                DrawItem(g, f, 1 + (Me.SizeGraph.Height - 4 - HItem / 2), HauteurMaxFictive, A.Count - i - 1, A.Count)

                            Case MyGraphs.TypeDiagramme.Batons

                                ' Nested bars share their x, so every leader starts at the right
                                ' edge LargeurMax.
                                DrawItemBatons(g, f, Me.Parent.LargeurMax, 1 + (Me.SizeGraph.Height - 4 - HItem), HauteurMaxAbs, A.Count - i - 1, A.Count)

                        End Select

                    Next

                    '----------------------------------------------
                    ' Affichage non imbriquée
                    '----------------------------------------------
                Case False

                    ' Running top of the next symbol in the stack; the first one sits below a 5 px
                    ' top margin.
                    Dim HSource As Integer = 0
                    Dim R As Rectangle
                    Dim f As String
                    Dim HItem As Integer

                    For i As Integer = Me.mListeSize.Count - 1 To 0 Step -1
                        HItem = Me.mListeSize.Item(i).Height

                        Select Case Me.Parent.TypeGraph
                            Case MyGraphs.TypeDiagramme.Disques, MyGraphs.TypeDiagramme.Secteurs, MyGraphs.TypeDiagramme.Symboles, _
                                    MyGraphs.TypeDiagramme.TailleEtiquettes, MyGraphs.TypeDiagramme.CouleurEtiquettes
                                ' Stacked symbols are centred in the column and placed downward
                                ' from 5 + HSource.
                                R = New Rectangle((HauteurMaxFictive - HItem) / 2 + 1, 5 + HSource, HItem, HItem)
                            Case MyGraphs.TypeDiagramme.SecteursAffrontes
                                R = New Rectangle((HauteurMaxFictive - HItem) / 2 + 1, 5 + HSource, HItem, HItem)
                            Case MyGraphs.TypeDiagramme.Batons
                                ' Bars run left to right from largest to smallest, since (A.Count
                                ' - 1 - i) is 0 for the largest.
                                R = New Rectangle(1 + (A.Count - 1 - i) * Me.Parent.LargeurMax, 1 + (Me.SizeGraph.Height - 4 - HItem), Me.Parent.LargeurMax, HItem)
                        End Select

                        DrawGraphItem(g, R)


                        f = Strings.Format(A.Item(i), Format)

                        Select Case Me.Parent.TypeGraph
                            Case MyGraphs.TypeDiagramme.Disques, MyGraphs.TypeDiagramme.Secteurs, MyGraphs.TypeDiagramme.SecteursAffrontes, _
                                  MyGraphs.TypeDiagramme.Symboles, MyGraphs.TypeDiagramme.TailleEtiquettes, MyGraphs.TypeDiagramme.CouleurEtiquettes
                                DrawItem(g, f, 5 + HSource, HauteurMaxFictive, A.Count - i - 1, A.Count)

                                ' Advances past this symbol plus a 5 px gap. For facing sectors
                                ' only half the height is advanced, so successive ones overlap;
                                ' this matches the total computed in SetSizeGraph.
                                HSource += HItem

                                If Me.Parent.TypeGraph = MyGraphs.TypeDiagramme.SecteursAffrontes Then HSource -= HItem / 2


                                HSource += 5

                            Case MyGraphs.TypeDiagramme.Batons

                                ' LMax here is the right edge of this bar, so each leader starts
                                ' at its own bar and the labels are staggered: with LargeurMax 10
                                ' the largest bar's label starts at 51 and the next at 61.
                                DrawItemBatons(g, f, Me.Parent.LargeurMax + (A.Count - 1 - i) * Me.Parent.LargeurMax, 1 + (Me.SizeGraph.Height - 4 - HItem), HauteurMaxAbs, A.Count - i - 1, A.Count)

                        End Select


                    Next

            End Select


            '-----------------------------------------------------------------------------------------------
            ' Affichage du cadre
            '-----------------------------------------------------------------------------------------------
            If Me.mIsCadre = True Then
                ' The border is drawn last, on the same rectangle as the background, so it lies
                ' over the symbols.
                Me.mTexte.Back.bord.DrawRectangle(g, New RectangleF(-Me.mMarge.Width, -mMarge.Height, Me.SizeGraph.Width + 2 * Me.mMarge.Width, Me.SizeGraph.Height + 2 * Me.mMarge.Height))
            End If


            ' Exact inverse of the earlier translation, leaving the caller's transform as it was
            ' received.
            g.TranslateTransform(-(Me.CenterGraph.X - Me.SizeGraph.Width / 2), -(Me.CenterGraph.Y - Me.SizeGraph.Height / 2))

        End Sub

        ''' <summary>
        ''' Draws one legend symbol with the parent's first item factory; nothing is drawn when the
        ''' rectangle is empty or the parent has no factory.
        ''' </summary>
        Private Sub DrawGraphItem(ByVal g As Graphics, ByVal R As Rectangle)

            If R.Height > 0 And R.Width > 0 Then
                Dim D As MyGraphItemFactory = Me.Parent.FirstOrNothing
                If D IsNot Nothing Then
                    D.Draw(g, R)

                End If

            End If

        End Sub

        '--------------------------------------------------------------
        'Retourne si le point définie par les coordonne x et y sont 
        'sur le graphe
        '--------------------------------------------------------------
        Public Function IsOnGraph(ByVal x As Integer, ByVal y As Integer) As Boolean

            ' A hidden legend is never hit. The test uses the last computed SizeGraph without
            ' Marge, so the frame padding is not part of the hit area.
            If Me.IsMasquer = False Then
                Dim r2 As New System.Drawing.Rectangle(Me.CenterGraph.X - Me.SizeGraph.Width / 2, Me.CenterGraph.Y - Me.SizeGraph.Height / 2, Me.SizeGraph.Width, Me.SizeGraph.Height)
                Return r2.Contains(x, y)
            End If

            Return False

        End Function

        ''' <summary>
        ''' Refreshes mListeSize and SizeGraph from the current values, then returns the box with
        ''' Marge around it: centre (100,100), size 80 x 60 and margin 5 give (55, 65, 90, 70).
        ''' </summary>
        Public Function GetBounds() As Rectangle

            Dim A As ArrayList = GetArrayValeurs()

            Dim arr() As Object = A.ToArray
            Array.Sort(arr)

            ' The sizes depend only on the set of values, not on their order, so this list gives
            ' the same SizeGraph as in Draw.
            SetListeSize(A)
            SetSizeGraph(A)

            Return New Rectangle(Me.CenterGraph.X - Me.SizeGraph.Width / 2 - Me.mMarge.Width, Me.CenterGraph.Y - Me.SizeGraph.Height / 2 - Me.mMarge.Height, Me.SizeGraph.Width + 2 * Me.mMarge.Width, Me.SizeGraph.Height + 2 * Me.mMarge.Height)

        End Function

        ''' <summary>
        ''' Copies the display settings of another legend, cloning its text style; parent, manager,
        ''' anchor and layer stay as they are.
        ''' </summary>
        Sub SetStyle(ByVal G As MyGraphDiagrammeLegend)

            Me.SizeGraph = G.SizeGraph
            Me.Marge = G.Marge
            Me.CenterGraph = G.CenterGraph
            Me.mTexte = G.T.Clone
            Me.ListeValeurs = G.ListeValeurs
            Me.IsImbrique = G.IsImbrique
            Me.IsMasquer = G.IsMasquer
            Me.IsCadre = G.IsCadre
            Me.mFormat = G.mFormat

        End Sub

        ''' <summary>
        ''' Copy for the same parent: the display settings as in SetStyle, plus dock manager, anchor
        ''' and layer. The text style is cloned, so the two legends can be restyled separately.
        ''' </summary>
        Function Clone() As Object Implements System.ICloneable.Clone

            Dim G As New MyGraphDiagrammeLegend(Me.Parent)

            G.SizeGraph = Me.SizeGraph
            G.Marge = Me.Marge
            G.CenterGraph = Me.CenterGraph
            G.T = Me.mTexte.Clone
            G.ListeValeurs = Me.ListeValeurs
            G.IsImbrique = Me.IsImbrique
            G.IsMasquer = Me.IsMasquer
            G.IsCadre = Me.mIsCadre
            G.mFormat = Me.mFormat
            G.mManager = Me.mManager
            G.mAncre = Me.mAncre
            G.mCalque = Me.mCalque

            Return G

        End Function


    End Class

    '================================================================
    Public Class MyGraphItemBaton
        Inherits MyGraphItemFactory

        ''' <summary>
        ''' Identifies this factory as the one drawing bars.
        ''' </summary>
        Public Overrides ReadOnly Property TypeGraph() As MyGraphs.TypeDiagramme
            Get
                Return MyGraphs.TypeDiagramme.Batons
            End Get
        End Property


        Sub New()

        End Sub


        ''' <summary>
        ''' Fills R and then borders it with the variable's background style; the path is created
        ''' and disposed within this call.
        ''' </summary>
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.Rectangle)

            Dim gp As New System.Drawing.Drawing2D.GraphicsPath
            gp.AddRectangle(R)
            gp.CloseFigure()

            Me.Var.mBack.Interieur.Draw(g, gp)
            Me.Var.mBack.Bord.Draw(g, gp, True)
            gp.Dispose()

        End Sub

        '--------------------------------------------------------------------------
        ' Dessin du dessous de Legende
        '--------------------------------------------------------------------------
        Public Overrides Sub DrawDesignSuite(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)

            Dim index As Integer, Ecart As Integer
            Dim LargeurMax As Integer
            Dim R As Rectangle

            ' The position of this variable among the parent's variables decides which slot of the
            ' bar group it takes.
            index = Me.Parent.Vars.IndiceVariable(Me.Var.Nom)

            ' Bar height for this variable, taken from the parent's default property.
            Ecart = Me.Parent(Me.Var)
            LargeurMax = Me.LargeurMax * Me.Parent.Vars.Count
            ' The bars of all variables form a group centred on x: with 3 variables of width 10, x
            ' = 100 and index 2, the bar starts at 100 - 15 + 20 = 105.
            x = x - LargeurMax / 2 + index * Me.LargeurMax

            ' The bar rises from y upward by Ecart. Its width comes from Var.LargeurMax, while the
            ' slot spacing uses Me.LargeurMax.
            R = New Rectangle(x, y - Ecart, Me.Var.LargeurMax, Ecart)
            Me.Draw(g, R)

        End Sub

        ''' <summary>
        ''' Uses the same horizontal slot as DrawDesignSuite, but the bar hangs downward from y.
        ''' With Va at 1, the products leave every value unchanged.
        ''' </summary>
        Public Overrides Sub DrawSuite(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)

            Dim index As Integer, Ecart As Integer
            Dim LargeurMax As Integer
            Dim R As Rectangle
            Dim Va As Integer = 1

            index = Me.Parent.Vars.IndiceVariable(Me.Var.Nom)

            Ecart = Me.Parent(Me.Var)
            LargeurMax = Me.LargeurMax * Me.Parent.Vars.Count
            x = x - LargeurMax / 2 * Va + index * Me.LargeurMax * Va
            R = New Rectangle(x, y, Me.Var.LargeurMax * Va, Ecart * Va)

            Me.Draw(g, R)

        End Sub


        ''' <summary>
        ''' The base copy is narrowed to MyGraphItemBaton, which needs MyBase.Clone to return an
        ''' object of this type.
        ''' </summary>
        Public Overrides Function Clone() As MyGraphItemFactory
            Dim D As MyGraphItemBaton = MyBase.Clone
            Return D
        End Function

        ''' <summary>
        ''' Same narrowing for the copy without positions.
        ''' </summary>
        Public Overrides Function CloneSansPositions() As MyGraphItemFactory
            Dim D As MyGraphItemBaton = MyBase.CloneSansPositions

            Return D
        End Function


    End Class

End Namespace
