' Models one link of a network layer: a polyline whose geometry is read on demand from the layer's
' MSH source file, whose attributes come from the row at IndexPostionDansFichier in the layer's
' table (oRs.TaSELRAZO), and which can draw itself, its labels, its end-node names and its
' Ford-Fulkerson flow arrows. Geometry follows an open/close cycle: OpenPTS fills mPts and sets
' IsOpenPTS, ClosePTS releases it, and the Draw and DrawEtiquette methods open it only for the
' call when the caller has not. File-backed items are culled by IsDrawable against the cached
' Bounds rectangle, which OpenPTS and RecalculBounds seed. Most members read the parent layer oRs
' and the map mOc, so both must be set before drawing, hit-testing or loading attributes. Style
' and label settings round-trip through SetXML/GetXML, and the object state through Clone and
' MySerialiseur.
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Geometrie
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Parseur
Imports SELRAZO.Carte.Formats.MSH
Imports SELRAZO.Utilities

Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Carte.Couches.Traces

Imports System.Xml
Imports System.Xml.XPath
Imports System.Text

Imports SELRAZO.Carte.Serialisation
Imports System.Runtime.Serialization
Imports System.Drawing.Drawing2D

Namespace Couches.Reseaux
    <Serializable()> Partial Public Class MyReseau : Implements ICoucheItemMSH
        Implements SELRAZO.Carte.Base.Divers.IItemDiscretisable
        ''' <summary>
        ''' Row number of this link in the source file and attribute table; passed to
        ''' TaSELRAZO.Cell, RecupLigneTexte and MSH.GetPoints, and Row reports it minus one.
        ''' </summary>
        Public IndexPostionDansFichier As Integer

        ''' <summary>
        ''' Identifier read from the table by SetIDIndex; GetTexte puts it in place of "&amp;id".
        ''' </summary>
        Public ID As String
        ''' <summary>
        ''' Origin and destination node names, filled by SetNoeudOriIndex and SetNoeudDestIndex and
        ''' written by DrawSommets next to the first and last path points.
        ''' </summary>
        Public mNoeudOri As String = ""
        Public mNoeudDest As String = ""

        Public DistanceOriDest As Double = 0
        ''' <summary>
        ''' Reused by DrawSommets and by both Ford-Fulkerson methods, each of which overwrites Texte
        ''' before drawing, so these two labels hold whatever the last of those calls set.
        ''' </summary>
        Public EtiquetteA As New MyReseauxEtiquette
        Public EtiquetteB As New MyReseauxEtiquette

        ''' <summary>
        ''' Stays True until SetValeur, SetCategorie or the discretisation SetCategorie finds a
        ''' usable value for this row.
        ''' </summary>
        Public mIsMissing As Boolean = True
        Public mValeur As Double = 0
        Public mCategorie As String = ""
        ''' <summary>
        ''' Capacities and flows are kept as raw text; the flow drawing methods return at once when
        ''' both capacities are empty and show a flow only when it parses as a number above zero.
        ''' </summary>
        Public mCapaciteAversB As String = ""
        Public mCapaciteBversA As String = ""
        Public mFlotAversB As String = ""
        Public mFlotBversA As String = ""

        ''' <summary>
        ''' Line style of the link; its Tension is the curve tension for every GetPath overload, and
        ''' Draw scales it for the map before drawing.
        ''' </summary>
        Public Trait As New SELRAZO.Utilities.Dessin.MyBordReseau(False)
        ''' <summary>
        ''' Optional symbol that Draw(g, Pts) places at the centre of the part with the most
        ''' vertices.
        ''' </summary>
        Public mPuceSchema As MyPuce

        ''' <summary>
        ''' Parts of the polyline, each a MyPoint whose mOp holds the vertices; for items not drawn
        ''' by hand OpenPTS replaces it from the file and ClosePTS disposes it.
        ''' </summary>
        Public mPts As New MyPoints
        Public mEtiquettes As New MyEtiquettes
        ''' <summary>
        ''' True for links held only in memory: OpenPTS and ClosePTS then leave mPts alone,
        ''' RecalculBounds uses it directly and IsDrawable never culls the item.
        ''' </summary>
        Public IsDessine As Boolean = False

        <NonSerialized()> <NonSerialisable()> Public mIsOpenPTS As Boolean

        ''' <summary>
        ''' Backing store of Bounds and the culling rectangle of IsDrawable; a zero width or height
        ''' means it is not known yet, which lets OpenPTS fill it on first load.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public mBoundsForme As New MyRectangleF
        ''' <summary>
        ''' Parent network layer; the source file, attribute table, variables, value index and the
        ''' display flags for Dijkstra and Ford-Fulkerson are all read through it.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public oRs As MyReseaux
        Public Event BoundsChanged As System.EventHandler Implements IQuadObject.BoundsChanged

        ''' <summary>
        ''' Map that converts between real and picture-box coordinates and carries the projection,
        ''' the elevation model and the label bitmap list.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Private mOc As MyCartes

        ''' <summary>
        ''' Path cached by OpenPath; ClosePTS and Dispose release it.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public mPath As GraphicsPath
        ''' <summary>
        ''' One flag for all labels: the default property below reads and writes it whatever key is
        ''' given.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public mIsVisibleEtiquette As Boolean = True

        ''' <summary>
        ''' Runs before deserialization as well, since the serialization constructor calls Me.New.
        ''' </summary>
        Sub New()
            Trait.IsBord = True
        End Sub
        ''' <summary>
        ''' Reads a Reseau element: the first Bord child restyles Trait, and each Etiquette under
        ''' Etiquettes updates the label of the same Nom or creates it, so a repeated Nom configures
        ''' one label twice with the later values applied last.
        ''' </summary>
        Public Sub SetXML(It As XPathNodeIterator)
            Dim SubIt As XPathNodeIterator = It.Current.Select("Bord")
            If SubIt.MoveNext Then
                Trait.SetXML(SubIt)
            End If

            SubIt = It.Current.Select("Etiquettes")
            If SubIt.MoveNext Then
                'Par défaut, les etiquettes sont invisibles...
                Dim SubIt2 As XPathNodeIterator = SubIt.Current.Select("Etiquette")
                While SubIt2.MoveNext
                    Dim Nom As String = SubIt2.Current.GetAttribute("Nom", "")
                    If mEtiquettes.CleExiste(Nom) Then
                        Dim Etiquette As MyEtiquette = mEtiquettes.Item(Nom)
                        Etiquette.SetXML(SubIt2)
                    Else
                        Dim Etiquette As New MyEtiquette
                        Etiquette.mNom = Nom
                        Etiquette.SetXML(SubIt2)
                        mEtiquettes.Add(Nom, Etiquette)
                    End If
                End While
            End If
        End Sub
        ''' <summary>
        ''' Writes the Reseau element at indentation niveau, with Indice as its Index attribute; oRs
        ''' must be set because the layer decides what differs from its defaults. With niveau = 1
        ''' the Reseau tag gets one tab and each short Etiquette tag three, matching the niveau + 2
        ''' level of full labels.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal Indice As Integer) As String
            Dim sb As New System.Text.StringBuilder
            Dim tabs As String = ""

            For i As Integer = 1 To niveau
                tabs &= vbTab
            Next

            Dim tabs_ As String = tabs & vbTab

            ' The XML declaration is written only when the caller asks for a standalone document;
            ' nested calls pass False.
            If IsHeader Then
                sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
                sb.Append(vbCrLf)
                sb.Append(vbCrLf)
            End If
            sb.Append(tabs & "<Reseau Index='" & Indice.ToString & "'>" & vbCrLf)
            ' The Bord style is written only when the layer reports it changed for this link, so
            ' unchanged links inherit the layer style on reload.
            If oRs.HasBackgroundChanged(Me) Then
                sb.Append(Trait.GetXML(False, niveau + 1) & vbCrLf)
            End If
            If mEtiquettes.Count > 0 Then
                SELRAZO.Config.MyXML.SetBaliseOuvre(sb, niveau + 1, "Etiquettes")
                For Each E As DictionaryEntry In mEtiquettes
                    Dim Etiquette As MyEtiquette = E.Value
                    ' Changed labels are written in full; the others are reduced to their name,
                    ' which is enough for SetXML to find or recreate the label by Nom.
                    If oRs.HasEtiquetteChanged(E.Key, Etiquette) Then
                        sb.Append(Etiquette.GetXML(False, niveau + 2) & vbCrLf)
                    Else
                        ' Escape turns quotes, apostrophes, ampersands and angle brackets in the
                        ' name into entities, so names cannot break the single-quoted attribute.
                        sb.Append(tabs_ & vbTab & "<Etiquette Nom='" & System.Security.SecurityElement.Escape(Etiquette.mNom) & "' />" & vbCrLf)
                    End If
                Next
                SELRAZO.Config.MyXML.SetBaliseFerme(sb, niveau + 1, "Etiquettes")
            End If
            SELRAZO.Config.MyXML.SetBaliseFerme(sb, niveau, "Reseau")

            Return sb.ToString
        End Function

        Public Property Identifiant As String
            Get
                Return ID
            End Get
            Set(Value As String)
                ID = Value
            End Set
        End Property
        ''' <summary>
        ''' Same effect as setting ParentCarte; mOc must be set before hit-testing, drawing or
        ''' loading geometry, which all read the map.
        ''' </summary>
        Public Sub SetParentCarte(Cs As SELRAZO.Carte.Base.MyCartes)
            mOc = Cs
        End Sub
        Public Property ParentCarte As MyCartes
            Get
                Return mOc
            End Get
            Set(Value As MyCartes)
                mOc = Value
            End Set
        End Property
        Public Property Parent As ICoucheMSH
            Get
                Return oRs
            End Get
            Set(Value As ICoucheMSH)
                oRs = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter ignores ID and returns the shared flag; the setter acts only for a known key,
        ''' and hiding also resets that label's REtiquette to an empty rectangle so its former box
        ''' stops answering hit tests.
        ''' </summary>
        Default Property IsVisibleEtiquette(ID As String) As Boolean
            Get
                Return mIsVisibleEtiquette
            End Get
            Set(value As Boolean)
                If mEtiquettes.CleExiste(ID) Then
                    If Not value Then
                        mEtiquettes.Item(ID).REtiquette = New RectangleF
                    End If
                    mIsVisibleEtiquette = value
                End If
            End Set
        End Property

        Property IsOpenPTS As Boolean
            Get
                Return mIsOpenPTS
            End Get
            Set(Value As Boolean)
                mIsOpenPTS = Value
            End Set
        End Property
        Public Property Categorie As String
            Get
                Return mCategorie
            End Get
            Set(value As String)
                mCategorie = value
            End Set
        End Property
        Public Property Etiquettes As MyEtiquettes
            Get
                Return mEtiquettes
            End Get
            Set(Value As MyEtiquettes)
                mEtiquettes = Value
            End Set
        End Property

        ''' <summary>
        ''' Index is a zero-based attribute index while Cell columns start at 1, so Index 2 reads
        ''' column 3 of row IndexPostionDansFichier. A negative or too large index or a missing
        ''' table leaves ID unchanged, and a failing read is ignored.
        ''' </summary>
        Public Sub SetIDIndex(ByVal Index As Integer) Implements ICoucheItemMSH.SetIDIndex
            If (Index > -1) Then
                If oRs.TaSELRAZO IsNot Nothing Then
                    If Index < oRs.TaSELRAZO.VariablesAttributs.Count Then
                        Try
                            ID = oRs.TaSELRAZO.Cell(IndexPostionDansFichier, Index + 1)
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Same rules as SetIDIndex, reading the origin node name.
        ''' </summary>
        Public Sub SetNoeudOriIndex(ByVal Index As Integer)
            If (Index > -1) Then
                If oRs.TaSELRAZO IsNot Nothing Then
                    If Index < oRs.TaSELRAZO.VariablesAttributs.Count Then
                        Try
                            mNoeudOri = oRs.TaSELRAZO.Cell(IndexPostionDansFichier, Index + 1)
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Same rules as SetIDIndex, reading the destination node name.
        ''' </summary>
        Public Sub SetNoeudDestIndex(ByVal Index As Integer)
            If (Index > -1) Then
                If oRs.TaSELRAZO IsNot Nothing Then
                    If Index < oRs.TaSELRAZO.VariablesAttributs.Count Then
                        Try
                            mNoeudDest = oRs.TaSELRAZO.Cell(IndexPostionDansFichier, Index + 1)
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Calls SetValeur and drops any exception it raises, for example when oRs or its variable
        ''' list is not ready; the fields then keep their previous values.
        ''' </summary>
        Public Sub SetValeurIndex()
            Try
                SetValeur()
            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Loads the mapped value for this row from column mValeurIndex + 1. Numeric variables fill
        ''' mValeur, type C variables fill mCategorie, and any other type leaves both fields and
        ''' mIsMissing as they were. With no mapped column (-1) the value becomes 0 and missing.
        ''' </summary>
        Public Sub SetValeur()
            If (oRs.mValeurIndex = -1) Then
                mValeur = 0
                mIsMissing = True
            Else
                If SELRAZO.Parseur.MyVariable.IsTypeNumeric(oRs.Vars.Item(oRs.mValeurIndex).mType) Then

                    Dim StValeur As String = oRs.TaSELRAZO.Cell(IndexPostionDansFichier, oRs.mValeurIndex + 1)
                    ' An empty cell and a lone comma both count as missing; anything else goes
                    ' through CDbl, and text it cannot convert also gives 0 and missing.
                    If Not (StValeur = vbNullString Or StValeur = ",") Then
                        Try
                            mValeur = CDbl(StValeur)
                            mIsMissing = False
                        Catch ex As Exception
                            mValeur = 0
                            mIsMissing = True
                        End Try
                    Else
                        mValeur = 0
                        mIsMissing = True
                    End If
                ElseIf oRs.Vars.Item(oRs.mValeurIndex).mType = SELRAZO.Parseur.MyVariable.TypeDeVariable.C Then
                    ' A categorical cell is stored as text; an empty cell leaves mCategorie as it
                    ' was and only marks the row missing.
                    Dim Stcategorie As String = oRs.TaSELRAZO.Cell(IndexPostionDansFichier, oRs.mValeurIndex + 1)
                    If Stcategorie <> vbNullString Then
                        Try
                            mCategorie = Stcategorie
                            mIsMissing = False
                            If (mCategorie = "") Then
                                mIsMissing = True
                            End If
                        Catch ex As Exception
                            mIsMissing = True
                        End Try
                    Else
                        mIsMissing = True
                    End If
                End If
            End If
        End Sub

        Public Sub SetCategorieIndex()
            Try
                SetCategorie()
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Stores the cell as the category whatever the variable type, which lets numeric columns
        ''' be used as classes. With no mapped column it clears mValeur and marks the row missing
        ''' but keeps the old mCategorie.
        ''' </summary>
        Public Sub SetCategorie()
            If (oRs.mValeurIndex = -1) Then
                mValeur = 0
                mIsMissing = True
            Else
                Dim Stcategorie As String = oRs.TaSELRAZO.Cell(IndexPostionDansFichier, oRs.mValeurIndex + 1)
                If Stcategorie <> vbNullString Then
                    Try
                        mCategorie = Stcategorie
                        mIsMissing = False
                        If (mCategorie = "") Then
                            mIsMissing = True
                            Exit Sub
                        End If

                        ' On a numeric column a lone comma is an empty value: the row is marked
                        ' missing while mCategorie keeps the comma.
                        If (mCategorie = "," And SELRAZO.Parseur.MyVariable.IsTypeNumeric(oRs.Vars.Item(oRs.mValeurIndex).mType)) Then
                            mIsMissing = True
                        End If
                    Catch ex As Exception
                        mIsMissing = True
                    End Try
                Else
                    mIsMissing = True
                End If
            End If
        End Sub
        ''' <summary>
        ''' Copies the style of the given line into Trait.
        ''' </summary>
        Public Sub GetProprietesFrom(R As MyBordReseau)
            Trait.GetProprietesFromBord(R)
        End Sub
        ''' <summary>
        ''' Builds one open cardinal spline per part with at least two vertices, with Trait.Tension;
        ''' single-vertex parts are skipped and an empty path comes back when nothing qualifies. The
        ''' caller owns the result and must dispose it.
        ''' </summary>
        Public Function GetPath() As GraphicsPath
            Dim GP As New GraphicsPath

            For i As Integer = 0 To mPts.Count - 1
                Dim Points As MyPoint = mPts.Item(i)
                If Points.mOp.Length > 1 Then
                    GP.AddCurve(Points.mOp.ToTableauPointf, Trait.Tension)
                End If
            Next
            Return GP
        End Function
        ''' <summary>
        ''' Same as GetPath() but over a caller-supplied set of parts.
        ''' </summary>
        Public Function GetPath(Pts As MyPoints) As GraphicsPath
            Dim GP As New GraphicsPath

            For i As Integer = 0 To Pts.Count - 1
                Dim Points As MyPoint = Pts.Item(i)
                If Points.mOp.Length > 1 Then
                    GP.AddCurve(Points.mOp.ToTableauPointf, Trait.Tension)
                End If
            Next
            Return GP
        End Function
        ''' <summary>
        ''' Path of a single part; an index outside 0 to mPts.Count - 1 gives an empty path, as does
        ''' a part with fewer than two vertices.
        ''' </summary>
        Public Function GetPath(ByVal Index As Integer) As GraphicsPath
            Dim GP As New GraphicsPath
            If Index < mPts.Count And Index >= 0 Then
                Dim Points As MyPoint = mPts.Item(Index)
                If Points.mOp.Length > 1 Then
                    GP.AddCurve(Points.mOp.ToTableauPointf, Trait.Tension)
                End If
            End If
            Return GP
        End Function
        ''' <summary>
        ''' Spline through a raw point array; fewer than two points give an empty path.
        ''' </summary>
        Public Function GetPath(ByVal Pts As PointF()) As GraphicsPath
            Dim GP As New GraphicsPath

            If Pts.Length > 1 Then
                GP.AddCurve(Pts, Trait.Tension)
            End If

            Return GP
        End Function

        ''' <summary>
        ''' Alternates between two point arrays: even indices come from Pts1, odd ones from Pts2, so
        ''' for four points the curve runs through Pts1(0), Pts2(1), Pts1(2), Pts2(3). Pts2 must
        ''' have at least as many points as Pts1.
        ''' </summary>
        Public Function GetPathZigZag(ByVal Pts1 As PointF(), ByVal Pts2 As PointF()) As GraphicsPath
            Dim GP As New GraphicsPath
            Dim Oout(Pts1.Length - 1) As PointF
            For i As Integer = 0 To Pts1.Length - 1
                ' Evenness test: for i = 3, i / 2 is 1.5 while CInt(1.5) is 2, so the point comes
                ' from Pts2; for i = 4 both sides are 2.
                If i / 2 = CInt(i / 2) Then
                    Oout(i) = Pts1(i)
                Else
                    Oout(i) = Pts2(i)
                End If
            Next
            If Pts1.Length > 1 Then
                GP.AddCurve(Oout, Trait.Tension)
            End If
            Return GP
        End Function
        ''' <summary>
        ''' Hit test of a picture-box position against the line. The click becomes a real point, and
        ''' a 2 by 2 pixel box around it becomes a real-world tolerance width. mOc must be set and
        ''' mPts loaded.
        ''' </summary>
        Public Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean Implements ICoucheItemMSH.IsOnObject
            Dim ptClic As MyTriPoint = mOc.GetReelCoordonneesFromPTPBox(x, y)
            Dim recClic As New RectangleF(x - 1, y - 1, 2, 2)
            Dim recGeoClic As MyRectangleF = mOc.GetReelBoundsFromPTPBox(recClic)

            IsOnObject = False

            ' Parts above 100 vertices are simplified with MyDouglasPeuker on the copy from
            ' mPts.Clone, with a tolerance of one tenth of the part's larger side. A part 500 by
            ' 200 wide gets a tolerance of 50.
            Dim PointsCopy As MyPoints = mPts.Clone

            For i As Integer = 0 To PointsCopy.Count - 1
                If (PointsCopy.Item(i).mOp.Length > 100) Then
                    Dim ListeOp As New List(Of MyTriPointArray)
                    ListeOp.Add(PointsCopy.Item(i).mOp)
                    Dim BoundsGeo As MyRectangleF = PointsCopy.Item(i).mOp.Bounds
                    Dim borne As Double = System.Math.Max(BoundsGeo.Width, BoundsGeo.Height) / 10
                    Dim DPVersionX As New MyDouglasPeuker(ListeOp, borne)
                    DPVersionX.Execute()
                    PointsCopy.Item(i).mOp = DPVersionX.mArrayOpOut(0)
                End If
            Next

            ' The cached Bounds gate the test, so a link whose bounds were never set (empty
            ' rectangle) is never hit.
            If Me.Bounds.Contains(ptClic) Then
                For i As Integer = 0 To PointsCopy.Count - 1
                    If PointsCopy.Item(i).mOp.IsOnBorder(ptClic, 0.3, recGeoClic.Width) Then
                        Return True
                    End If
                Next
            End If
            Return IsOnObject
        End Function
        ''' <summary>
        ''' Bounds computed from the vertices currently in mPts, unlike Bounds, which returns the
        ''' cached rectangle.
        ''' </summary>
        Public Function GetBounds() As MyRectangleF
            Return mPts.GetBounds
        End Function
        ''' <summary>
        ''' Same bounds converted to picture-box coordinates by the map.
        ''' </summary>
        Public Function GetCarteBounds() As MyRectangleF
            Dim Br As RectangleF = mOc.GetBoundsPBoxFromReelCoordonnees(mPts.GetBounds)
            Return New MyRectangleF(Br.X, Br.Y, Br.Width, Br.Height)
        End Function
        ''' <summary>
        ''' Rewrites every vertex in place. Each case mirrors about 0.5, which maps the unit square
        ''' onto itself; Flip90 turns (0.2, 0.7) into (0.7, 0.8). Bounds is not refreshed here.
        ''' </summary>
        Public Sub Rotate(R As Fonctions.TypeRotation)
            For i As Integer = 0 To mPts.Count - 1
                Dim O As MyPoint = mPts.Item(i)
                For j As Integer = 0 To O.mOp.Length - 1
                    Select Case R
                        Case Fonctions.TypeRotation.Flip90
                            O.mOp(j) = New MyTriPoint(O.mOp(j).Y, 1 - O.mOp(j).X)
                        Case Fonctions.TypeRotation.Flip180
                            O.mOp(j) = New MyTriPoint(1 - O.mOp(j).X, 1 - O.mOp(j).Y)
                        Case Fonctions.TypeRotation.Flip270
                            O.mOp(j) = New MyTriPoint(1 - O.mOp(j).Y, O.mOp(j).X)
                        Case Fonctions.TypeRotation.ReflectionVerticale
                            O.mOp(j) = New MyTriPoint(O.mOp(j).X, 1 - O.mOp(j).Y)
                        Case Fonctions.TypeRotation.ReflectionHorizontale
                            O.mOp(j) = New MyTriPoint(1 - O.mOp(j).X, O.mOp(j).Y)
                    End Select
                Next
            Next
        End Sub
        ''' <summary>
        ''' Scales and shifts the loaded parts through MyPoints; the cached Bounds stay as they
        ''' were.
        ''' </summary>
        Public Sub ChangeRapport(ByVal R As Double)
            mPts.ChangeRapport(R)
        End Sub

        Public Sub Translate(ByVal x As Double, ByVal y As Double)
            mPts.Translate(x, y)
        End Sub
        ''' <summary>
        ''' Sets each vertex's Z from the map's elevation model; does nothing when mDem is Nothing.
        ''' Geometry is loaded first if needed and left open afterwards, so the Z values stay on the
        ''' vertices in mPts.
        ''' </summary>
        Public Sub SetZCoordFromDem()
            If (mOc.mDem IsNot Nothing) Then
                If Not Me.IsOpenPTS Then
                    Me.OpenPTS()
                End If
                For iElement As Integer = 0 To mPts.Count - 1
                    For vertice As Integer = 0 To mPts.Item(iElement).mOp.Count - 1
                        ' Each vertex goes through mOc.mP.GetLongLat before the altitude lookup,
                        ' so mDem.GetAltitude receives that converted point rather than the map
                        ' coordinate.
                        Dim pnt As MyTriPoint = mOc.mP.GetLongLat(mPts.Item(iElement).mOp.Item(vertice))
                        mPts.Item(iElement).mOp.Item(vertice).Z = (mOc.mDem.GetAltitude(pnt))
                    Next
                Next
            End If
        End Sub
        ''' <summary>
        ''' Fills Z from an online altitude lookup and returns True, or returns False when there is
        ''' no connection or the map has no projection. Geometry is loaded before the projection
        ''' check, so it can be left open even when False comes back.
        ''' </summary>
        Public Function SetAltitude() As Boolean
            If (SELRAZO.Config.MyTelechargement.IsConnected) Then
                If Not Me.IsOpenPTS Then
                    Me.OpenPTS()
                End If
                If (mOc.mProjection Is Nothing) Then Return False
                ' The target projection returned by ProjByID(1000) is switched to long/lat
                ' coordinates so each part can be reprojected once and read vertex by vertex.
                Dim oSpat As IProjection = Projections.ProjByID(1000)
                oSpat.TypeCoord = IProjection.TypeCoordonnees.LongLat
                For iElement As Integer = 0 To mPts.Count - 1
                    Dim pointReproj As MyTriPointArray = mPts.Item(iElement).mOp.GetTransfromProjection(mOc.mProjection, oSpat)
                    For vertice As Integer = 0 To mPts.Item(iElement).mOp.Count - 1
                        ' The reprojected array keeps the vertex order of the original, which is
                        ' why the same index vertice addresses both.
                        mPts.Item(iElement).mOp.Item(vertice).Z = (MyTraceGPS.getAltitude(pointReproj.Item(vertice).X, pointReproj.Item(vertice).Y))
                    Next
                Next
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Recomputes Bounds (raising BoundsChanged): from memory for hand-drawn links, otherwise
        ''' by reloading the part from the MSH file in 2D or 3D according to the layer. A missing
        ''' file or a failing read leaves Bounds unchanged, and unlike OpenPTS this does not set
        ''' IsOpenPTS.
        ''' </summary>
        Public Sub RecalculBounds()
            If IsDessine Then
                Bounds = mPts.GetBounds
            Else
                If (Not oRs Is Nothing) Then
                    If System.IO.File.Exists(oRs.FichierSourceMSH) Then
                        Try
                            Select Case oRs.mIs3D
                                Case False
                                    mPts = oRs.MSH.GetPoints(oRs.FichierSourceMSH, Me.IndexPostionDansFichier, oRs.oC.OrigineBounds, MyMSH.ShapesEnum.PolyLine, mOc.mProjection, oRs.IsReflected)
                                    Exit Select
                                Case True
                                    mPts = oRs.MSH.GetPoints(oRs.FichierSourceMSH, Me.IndexPostionDansFichier, oRs.oC.OrigineBounds, MyMSH.ShapesEnum.PolyLine3D, mOc.mProjection, oRs.IsReflected)
                                    Exit Select
                            End Select
                            Bounds = mPts.GetBounds
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Loads this row's polyline from the layer's MSH file, with the layer's origin bounds, the
        ''' map projection and the layer's reflection setting. On success IsOpenPTS becomes True; a
        ''' missing file or an exception leaves it False and mPts unchanged.
        ''' </summary>
        Public Sub OpenPTS() Implements ICoucheItemMSH.OpenPTS
            If IsDessine Then Exit Sub
            If (Not oRs Is Nothing) Then
                If System.IO.File.Exists(oRs.FichierSourceMSH) Then
                    Try
                        Select Case oRs.mIs3D
                            Case False
                                mPts = oRs.MSH.GetPoints(oRs.FichierSourceMSH, Me.IndexPostionDansFichier, oRs.oC.OrigineBounds, MyMSH.ShapesEnum.PolyLine, mOc.mProjection, oRs.IsReflected)
                                Exit Select
                            Case True
                                mPts = oRs.MSH.GetPoints(oRs.FichierSourceMSH, Me.IndexPostionDansFichier, oRs.oC.OrigineBounds, MyMSH.ShapesEnum.PolyLine3D, mOc.mProjection, oRs.IsReflected)
                                Exit Select
                        End Select
                        IsOpenPTS = True
                        ' Bounds are seeded from the geometry only while the cached rectangle has
                        ' no width or no height, so later loads keep the rectangle already set.
                        If mBoundsForme.Width = 0 Or mBoundsForme.Height = 0 Then
                            Bounds = mPts.GetBounds
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If
        End Sub
        ''' <summary>
        ''' Clears the open flag first, even for hand-drawn links, whose geometry is then kept; only
        ''' file-backed geometry is disposed, and the cached path is disposed in every case.
        ''' </summary>
        Public Sub ClosePTS() Implements ICoucheItemMSH.ClosePTS
            IsOpenPTS = False
            If IsDessine Then Exit Sub
            If (Not oRs Is Nothing) Then
                If System.IO.File.Exists(oRs.FichierSourceMSH) Then
                    If Not mPts Is Nothing Then
                        mPts.Dispose()
                    End If
                End If
            End If
            If Not mPath Is Nothing Then
                mPath.Dispose()
            End If
        End Sub
        ''' <summary>
        ''' Caches the full path in mPath; mPts must be loaded first or the path is empty.
        ''' </summary>
        Public Sub OpenPath() Implements ICoucheItemMSH.OpenPath
            mPath = GetPath()
        End Sub

        ''' <summary>
        ''' Returns the part with the most vertices; on a tie the first one wins, so lengths 3, 7, 7
        ''' give part 1. When every part is empty the first part is returned.
        ''' </summary>
        Public Function GetMajeurPoints() As MyTriPointArray
            Dim pIndex As Integer
            Dim Max As Integer = 0
            For i As Integer = 0 To mPts.Count - 1
                If mPts.Item(i).mOp.Length > Max Then
                    Max = mPts.Item(i).mOp.Length
                    pIndex = i
                End If
            Next
            Return mPts.Item(pIndex).mOp
        End Function

        ''' <summary>
        ''' Index form of GetMajeurPoints, with 0 when no part has vertices.
        ''' </summary>
        Public Function GetMajeurPointsIndex() As Integer
            Dim pIndex As Integer = 0
            Dim Max As Integer = 0
            For i As Integer = 0 To mPts.Count - 1
                If mPts.Item(i).mOp.Length > Max Then
                    Max = mPts.Item(i).mOp.Length
                    pIndex = i
                End If
            Next
            Return pIndex
        End Function
        ''' <summary>
        ''' Middle vertex of the largest part. Length / 2 is a Double rounded to even when used as
        ''' an index, so 4 vertices give index 2, 5 give 2 (2.5 rounds down) and 7 give 4 (3.5
        ''' rounds up). An empty part gives Nothing.
        ''' </summary>
        Public Function GetPointMilieu() As MyTriPoint
            Dim Pts As MyTriPointArray = GetMajeurPoints()
            If Pts.Length > 0 Then
                Return Pts.Item(Pts.Length / 2)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Expands a label macro for this row: each "&amp;name" becomes the variable's value and
        ''' each "&amp;label_name" its label, then "&amp;id" becomes ID and RemplaceFormat runs
        ''' last. The result is Nothing as soon as the text becomes empty.
        ''' </summary>
        Function GetTexte(St As String) As String Implements ICoucheItemMSH.GetTexte
            If (St = vbNullString) Then Return St
            Dim Res As String = St
            If (Not oRs Is Nothing) Then
                If (Not oRs.TaSELRAZO Is Nothing) Then
                    ' Substitution needs a table that reaches this row and a variable list;
                    ' otherwise only "&id" and the formatting are applied.
                    If (oRs.TaSELRAZO.N >= Me.IndexPostionDansFichier) Then
                        If oRs.Vars IsNot Nothing Then
                            Dim Tampon() As String = oRs.TaSELRAZO.RecupLigneTexte(Me.IndexPostionDansFichier)
                            ' Replacement is plain, case-sensitive text replacement on the
                            ' lower-cased name, so the macro must use lower case, and the order of
                            ' Vars matters when one name is the start of another.
                            Dim Vars As SELRAZO.Carte.Base.Variables.MyVariables = oRs.Vars.TriVariablesLongueur
                            Vars.SetValues(Tampon, oRs.TaSELRAZO.mVariables)
                            For i As Integer = 0 To Vars.Count - 1
                                If Res = vbNullString Then Return Nothing
                                Dim Var As SELRAZO.Carte.Base.Variables.MyVariable = Vars(i)
                                If SELRAZO.Parseur.MyVariable.IsTypeNumeric(Var.mType) Then
                                    If (Var.Valeur <> vbNullString) Then
                                        ' Numeric values are written with a dot as decimal
                                        ' separator, so "3,5" appears as "3.5"; an empty numeric
                                        ' value erases its placeholder.
                                        Res = Res.Replace("&" & Var.Nom.ToLower, Var.Valeur.ToString.Replace(",", "."))
                                    Else
                                        Res = Res.Replace("&" & Var.Nom.ToLower, "")
                                        If Res = vbNullString Then Return Nothing
                                    End If
                                    Res = Res.Replace("&label_" & Var.Nom.ToLower, Var.Label)
                                Else
                                    Res = Res.Replace("&" & Var.Nom.ToLower, Var.Valeur)
                                    If Res = vbNullString Then Return Nothing
                                    Res = Res.Replace("&label_" & Var.Nom.ToLower, Var.Label)
                                End If
                            Next
                        End If
                    End If
                End If
            End If
            Res = Res.Replace("&id", ID)
            Res = Fonctions.RemplaceFormat(Res)

            Return Res
        End Function
        ''' <summary>
        ''' Fills the layer's variable list with this row's values through SetValues and returns
        ''' that list, or Nothing when the layer, table, row or variables are unavailable.
        ''' </summary>
        Public Function GetVars() As SELRAZO.Carte.Base.Variables.MyVariables Implements ICoucheItemMSH.GetVars
            Dim Vars As SELRAZO.Carte.Base.Variables.MyVariables = Nothing
            If (Not oRs Is Nothing) Then
                If (Not oRs.TaSELRAZO Is Nothing) Then
                    If (oRs.TaSELRAZO.N >= Me.IndexPostionDansFichier) Then
                        If oRs.Vars IsNot Nothing Then
                            Dim Tampon() As String = oRs.TaSELRAZO.RecupLigneTexte(Me.IndexPostionDansFichier)
                            Vars = oRs.Vars
                            Vars.SetValues(Tampon, oRs.TaSELRAZO.mVariables)
                            Return Vars
                        End If
                    End If
                End If
            End If
            Return Vars
        End Function
        ''' <summary>
        ''' Extra variables of this row, taken from GetVars; Nothing when GetVars gives Nothing.
        ''' </summary>
        Function GetVarsSup() As SELRAZO.Carte.Base.Variables.MyVariables Implements ICoucheItemMSH.GetVarsSup
            Dim Vars2 As SELRAZO.Carte.Base.Variables.MyVariables = Nothing
            Dim Vars As SELRAZO.Carte.Base.Variables.MyVariables = GetVars()
            If (Not Vars Is Nothing) Then
                Return Vars.GetVarsSup()
            Else
                Return Vars2
            End If

        End Function
        ''' <summary>
        ''' Handler of the label's ResFiltre event: evaluates the filter expression on this row's
        ''' attribute values with ClasseParseur. A numeric result r is stored as -CInt(r) in a
        ''' Boolean, so any non-zero number gives True and 0 gives False; a non-numeric result gives
        ''' False. Without layer or table, Resultat is left as the caller set it.
        ''' </summary>
        Public Sub Etiquette_ResFiltre(ByVal Filtre As String, ByRef Resultat As Boolean)
            If (Not oRs Is Nothing) Then
                If (Not oRs.TaSELRAZO Is Nothing) Then
                    Dim Parseur As New ClasseParseur
                    Dim Tampon() As String
                    Dim Vars As SELRAZO.Parseur.MyVariables = oRs.TaSELRAZO.VariablesAttributs
                    Tampon = oRs.TaSELRAZO.RecupLigneTexte(Me.IndexPostionDansFichier)

                    Vars.SetValues(Tampon)
                    Parseur.PasseVariables(Vars, oRs.TaSELRAZO.EncodeIN)
                    Parseur.Phrase = Filtre
                    Parseur.Calcule()
                    If IsNumeric(Parseur.Resultat) Then
                        Resultat = -CInt(Parseur.Resultat)
                    Else
                        Resultat = False
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Draws a raw point array with the link style; a Nothing array draws nothing.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal mOp As PointF())
            If (IsNothing(mOp)) Then Exit Sub
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            Trait.Draw(g, mOp, False)
        End Sub
        ''' <summary>
        ''' Draws every part of mPts with Trait scaled to the map; Pts is read only for the centre
        ''' where the symbol goes, on the part with the most vertices, so it must have an item at
        ''' that index.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal Pts As MyPoints)
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            Dim TailleMITMAX As Integer = mPts.GetMajeurPointsIndex
            Dim R As Single = mOc.GetTransformRapportTrait
            ' Inflate(R) here and Inflate(1 / R) at the end must stay paired: an exit between them
            ' would leave Trait scaled for the next draw.
            Trait.Inflate(R)
            For i As Integer = 0 To mPts.Count - 1
                Dim GP As GraphicsPath = GetPath(i)
                If GP.PointCount > 1 Then
                    Trait.Draw(g, GP, False)
                    If i = TailleMITMAX Then
                        If mPuceSchema IsNot Nothing Then
                            Dim Centre As MyTriPoint = Pts(i).Center
                            mPuceSchema.Draw(g, Centre.X, Centre.Y)
                        End If
                    End If
                End If
                GP.Dispose()
            Next
            Trait.Inflate(1 / R)
        End Sub

        ''' <summary>
        ''' Same loop with a caller-supplied style T instead of Trait and without the symbol; T is
        ''' scaled and restored the same way.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal Pts As MyPoints, ByVal T As MyBordReseau)
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            Dim TailleMITMAX As Integer = mPts.GetMajeurPointsIndex
            Dim R As Single = mOc.GetTransformRapportTrait
            T.Inflate(R)


            For i As Integer = 0 To mPts.Count - 1
                Dim GP As GraphicsPath = GetPath(i)

                If GP.PointCount > 1 Then
                    T.Draw(g, GP, False)
                End If

                GP.Dispose()
            Next

            T.Inflate(1 / R)
        End Sub

        ''' <summary>
        ''' Culling test: only a file-backed link with known bounds can be rejected, and only when
        ''' its bounds and the visible real area share no width and no height. Bounds that merely
        ''' touch the area along one side give a zero-width strip with a positive height and are
        ''' still drawn.
        ''' </summary>
        Friend Function IsDrawable(ByVal ReelBounds As MyRectangleF) As Boolean
            If Not IsDessine Then
                If mBoundsForme.Width > 0 And mBoundsForme.Height > 0 Then
                    Dim RectBoundsForme As RectangleF = mBoundsForme.ToRectangleF
                    Dim RectReelBounds As RectangleF = ReelBounds.ToRectangleF
                    Dim RI As RectangleF = RectangleF.Intersect(RectBoundsForme, RectReelBounds)
                    If RI.Width = 0 And RI.Height = 0 Then
                        Return False
                    End If
                End If
            End If
            Return True
        End Function
        ''' <summary>
        ''' Draws the link only when IsDrawable accepts the visible real area.
        ''' </summary>
        Public Sub Draw(g As Graphics, ReelBounds As RectangleF)
            Dim MRB As New MyRectangleF(ReelBounds.X, ReelBounds.Y, ReelBounds.Width, ReelBounds.Height)
            If IsDrawable(MRB) Then
                Draw(g)
            End If
        End Sub
        ''' <summary>
        ''' Loads the geometry for this call only when it was not open and closes it only in that
        ''' case, so geometry the caller opened stays loaded.
        ''' </summary>
        Public Sub Draw(g As Graphics) Implements ICoucheItemMSH.Draw
            Dim IsOpen As Boolean = IsOpenPTS
            If Not IsOpen Then
                OpenPTS()
            End If

            Draw(g, mPts)

            If Not IsOpen Then
                ClosePTS()
            End If
        End Sub
        ''' <summary>
        ''' Computes the screen region a label would take without drawing it; empty when the label
        ''' has no text, is hidden or sits outside the clip, Nothing when there is no geometry. The
        ''' anchor is the midpoint of the two middle vertices of the largest part, read from mPts as
        ''' it stands.
        ''' </summary>
        Public Function GetRegionEtiquette(g As Graphics, ID As String) As Region
            If oRs Is Nothing Then Return New Region
            Dim PageClipBounds As RectangleF = g.ClipBounds
            Dim Etiquette As MyEtiquette = mEtiquettes.Item(ID)
            If Not Etiquette Is Nothing Then
                If Etiquette.MacroTexte = "" And Etiquette.Texte = "" Then
                    Return New Region
                End If
                If (Not Etiquette.IsAffiche) Then Return New Region
                Dim mGeoPts As MyTriPointArray = GetMajeurPoints()
                Dim A As Integer
                Dim B As Integer
                If Not mGeoPts Is Nothing Then
                    ' Middle pair: 6 vertices give A = 2 and B = 3; 7 vertices give A = 3 (floor
                    ' of 3.5) and B = 4 (ceiling).
                    If (mGeoPts.Count / 2 = Int(mGeoPts.Count / 2)) Then
                        A = (mGeoPts.Count / 2) - 1 : B = (mGeoPts.Count / 2)
                    Else
                        A = Math.Floor(mGeoPts.Count / 2) : B = Math.Ceiling(mGeoPts.Count / 2)
                    End If
                    Dim PT1 As MyTriPoint = mGeoPts.Item(A)
                    Dim PT2 As MyTriPoint = mGeoPts.Item(B)
                    ' Repeated points are skipped, first by moving B forward and then A back, so
                    ' the pair defines a direction for the angle.
                    While (PT2.Equals(PT1) And B < mGeoPts.Count - 1)
                        B += 1
                        PT2 = mGeoPts.Item(B)
                    End While
                    While (PT2.Equals(PT1) And A > 0)
                        A -= 1
                        PT1 = mGeoPts.Item(A)
                    End While
                    Dim PosTextInPTP As PointF = mOc.GetPTPBoxFromReelCoordonnees(New MyTriPoint((PT1.X + PT2.X) / 2, (PT1.Y + PT2.Y) / 2))
                    ' The text object is pointed at this row before GetTexte, so the macro is
                    ' filled from this link's attributes.
                    Etiquette.mT.TaSELRAZO = Me.oRs.TaSELRAZO
                    Etiquette.mT.IndexPositionDansFichier = Me.IndexPostionDansFichier
                    Etiquette.Texte = Etiquette.mT.GetTexte(Etiquette.MacroTexte)
                    Etiquette.PositionTemporaire = Point.Round(PosTextInPTP)
                    If (Etiquette.Texte <> "") Then
                        If Etiquette.PosText <> Dessin.MyTexte.TypePositionTexte.Automatique Then
                            If Etiquette.PosText = Dessin.MyTexte.TypePositionTexte.Debut Then
                                PosTextInPTP = mGeoPts(0).ToPointF
                            ElseIf Etiquette.PosText = Dessin.MyTexte.TypePositionTexte.Fin Then
                                PosTextInPTP = mGeoPts(mGeoPts.Count - 1).ToPointF
                            ElseIf Etiquette.PosText = Dessin.MyTexte.TypePositionTexte.Milieu Then
                                Etiquette.Angle = -Geometrie.MyGeometry.RadToDeg(Geometrie.MyGeometry.GetAngleDroite(PT1.ToPointF, PT2.ToPointF))
                                ' The angle is folded into -90 to 90 degrees so text never reads
                                ' upside down: 135 becomes -45 and -120 becomes 60.
                                If Etiquette.Angle > 90 Then Etiquette.Angle -= 180
                                If (Etiquette.Angle < -90) Then
                                    Etiquette.Angle += 180
                                End If
                            End If
                        End If
                        If PageClipBounds.Contains(PosTextInPTP.X, PosTextInPTP.Y) Then
                            Etiquette.SetRetiquette(g, Etiquette.Texte)
                            Return Etiquette.mT.GetRegion(g, PosTextInPTP.X, PosTextInPTP.Y)
                        Else
                            Return New Region
                        End If
                    End If
                Else
                    Return Nothing
                End If
            End If
            Return New Region
        End Function
        ''' <summary>
        ''' Entry point that culls and filters. REtiquette is cleared first so a label that ends up
        ''' not drawn leaves no hit box; the filter handler is attached only around AppliquerFiltre
        ''' so it does not pile up over repeated calls.
        ''' </summary>
        Public Sub DrawEtiquette(g As Graphics, ID As String, ReelBounds As RectangleF) Implements ICoucheItemMSH.DrawEtiquette
            If oRs Is Nothing Then Exit Sub
            Dim Etiquette As MyEtiquette = mEtiquettes.Item(ID)
            If Not Etiquette Is Nothing Then
                Etiquette.REtiquette = Nothing
                If Etiquette.MacroTexte = "" And Etiquette.Texte = "" Then
                    Exit Sub
                End If
                Dim MRB As New MyRectangleF(ReelBounds.X, ReelBounds.Y, ReelBounds.Width, ReelBounds.Height)
                If IsDrawable(MRB) Then
                    AddHandler Etiquette.mT.ResFiltre, AddressOf Etiquette_ResFiltre
                    Etiquette.mT.AppliquerFiltre()
                    RemoveHandler Etiquette.mT.ResFiltre, AddressOf Etiquette_ResFiltre
                    If Not Etiquette.IsAffiche Then Exit Sub
                    ' True tells the other overload the filter has already run, so it is not
                    ' evaluated twice.
                    DrawEtiquette(g, ID, True)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Draws one label. The geometry is opened just long enough to build the path, which stays
        ''' usable after ClosePTS. Positions come from the GDI+ path, not from mPts.
        ''' </summary>
        Public Sub DrawEtiquette(g As Graphics, ID As String, IsFiltreApplied As Boolean) Implements ICoucheItemMSH.DrawEtiquette
            If oRs Is Nothing Then Exit Sub
            Dim Etiquette As MyReseauxEtiquette = mEtiquettes.Item(ID)
            If Not Etiquette Is Nothing Then
                If Etiquette.MacroTexte = "" And Etiquette.Texte = "" Then
                    Exit Sub
                End If
                If Not IsFiltreApplied Then
                    AddHandler Etiquette.mT.ResFiltre, AddressOf Etiquette_ResFiltre
                    Etiquette.mT.AppliquerFiltre()
                    RemoveHandler Etiquette.mT.ResFiltre, AddressOf Etiquette_ResFiltre
                End If
                If Not Etiquette.IsAffiche Then Exit Sub
                Dim IsOpen As Boolean = IsOpenPTS
                If Not IsOpen Then
                    OpenPTS()
                End If
                Dim mGP As GraphicsPath = GetPath()
                If Not IsOpen Then
                    ClosePTS()
                End If
                If mGP Is Nothing Then Exit Sub
                If (IsNothing(mGP.PathPoints)) Then Exit Sub
                Dim A As Integer
                Dim B As Integer
                ' AddCurve stores Bézier segments, so PathPoints holds vertices and control points
                ' together and the middle pair chosen here can include control points.
                If (mGP.PathPoints.Length / 2 = Int(mGP.PathPoints.Length / 2)) Then
                    A = (mGP.PathPoints.Length / 2) - 1 : B = (mGP.PathPoints.Length / 2)
                Else
                    A = Math.Floor(mGP.PathPoints.Length / 2) : B = Math.Ceiling(mGP.PathPoints.Length / 2)
                End If
                Dim PT1 As PointF = mGP.PathPoints(A)
                Dim PT2 As PointF = mGP.PathPoints(B)
                While (PT2.Equals(PT1) And B < mGP.PathPoints.Length - 1)
                    B += 1
                    PT2 = mGP.PathPoints(B)
                End While
                While (PT2.Equals(PT1) And A > 0)
                    A -= 1
                    PT1 = mGP.PathPoints(A)
                End While
                Dim PosTextInPTP As PointF = mOc.GetPTPBoxFromReelCoordonnees(New MyTriPoint((PT1.X + PT2.X) / 2, (PT1.Y + PT2.Y) / 2))
                Etiquette.mT.TaSELRAZO = Me.oRs.TaSELRAZO
                Etiquette.mT.IndexPositionDansFichier = Me.IndexPostionDansFichier
                Etiquette.Texte = Etiquette.mT.GetTexte(Etiquette.MacroTexte)
                Etiquette.PositionTemporaire = Point.Round(PosTextInPTP)
                If (Etiquette.Texte <> "") Then
                    ' The label is drawn with its F passed through GetFontExport and is passed
                    ' back through GetFontDessin afterwards; both calls must stay around the Draw.
                    Etiquette.F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(Etiquette.F)
                    Etiquette.EpObjet = 0
                    If (Etiquette.PosText = Dessin.MyTexte.TypePositionTexte.Automatique) Then
                        ' In automatic mode the label is drawn along the whole path; the other
                        ' modes draw at one point, with Milieu also turning the text along the
                        ' middle pair.
                        Etiquette.Draw(g, mGP)
                    Else
                        If Etiquette.PosText = Dessin.MyTexte.TypePositionTexte.Debut Then
                            PosTextInPTP = mGP.PathPoints(0)
                        ElseIf Etiquette.PosText = Dessin.MyTexte.TypePositionTexte.Fin Then
                            PosTextInPTP = mGP.PathPoints(mGP.PathPoints.Length - 1)
                        ElseIf Etiquette.PosText = Dessin.MyTexte.TypePositionTexte.Milieu Then
                            Etiquette.Angle = -Geometrie.MyGeometry.RadToDeg(Geometrie.MyGeometry.GetAngleDroite(PT1, PT2))
                            If Etiquette.Angle > 90 Then Etiquette.Angle -= 180
                            If (Etiquette.Angle < -90) Then
                                Etiquette.Angle += 180
                            End If
                        End If
                        Etiquette.Draw(g, CInt(PosTextInPTP.X), CInt(PosTextInPTP.Y))
                    End If
                    Etiquette.F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(Etiquette.F)
                End If
            End If
        End Sub
        ''' <summary>
        ''' True when any label of the link is under the mouse, tested in dictionary order.
        ''' </summary>
        Public Function IsOnEtiquette(ByVal PositionSouris As Point) As Boolean Implements ICoucheItemMSH.IsOnEtiquette
            For Each E As DictionaryEntry In mEtiquettes
                If IsOnEtiquette(E.Key, PositionSouris) Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' A label counts as hit only if it is shown, the shared visibility flag is on, it has a
        ''' macro, the map's ListeBMP holds a visible entry under its ID, and its own box contains
        ''' the position.
        ''' </summary>
        Public Function IsOnEtiquette(ByVal ID As String, ByVal PositionSouris As Point) As Boolean
            Dim Etiquette As IEtiquettes = mEtiquettes.Item(ID)
            If Etiquette.IsAffiche Then
                If Me.IsVisibleEtiquette(Etiquette.ID) Then
                    If Etiquette.MacroTexte <> vbNullString AndAlso (mOc.ListeBMP.Item(Etiquette.ID) IsNot Nothing) Then
                        If mOc.ListeBMP.Item(Etiquette.ID).IsVisible Then
                            If Etiquette.IsOnEtiquette(PositionSouris) Then
                                Return True
                            End If
                        End If
                    End If
                End If
            End If
            Return False
        End Function
        ''' <summary>
        ''' Returns the first label under the mouse in dictionary order, or Nothing.
        ''' </summary>
        Public Function GetEtiquette(ByVal PositionSouris As Point) As IEtiquettes Implements ICoucheItemMSH.GetEtiquette
            For Each E As DictionaryEntry In mEtiquettes
                Dim Etiquette As IEtiquettes = E.Value
                If IsOnEtiquette(E.Key, PositionSouris) Then
                    Return GetEtiquette(E.Key, PositionSouris)
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Same tests as IsOnEtiquette for one key, returning the label itself.
        ''' </summary>
        Public Function GetEtiquette(ByVal ID As String, ByVal PositionSouris As Point) As IEtiquettes
            Dim Etiquette As IEtiquettes = mEtiquettes.Item(ID)
            If Etiquette.IsAffiche Then
                If Me.IsVisibleEtiquette(Etiquette.ID) Then
                    If Etiquette.MacroTexte <> vbNullString AndAlso (mOc.ListeBMP.Item(Etiquette.ID) IsNot Nothing) Then
                        If mOc.ListeBMP.Item(Etiquette.ID).IsVisible Then
                            If Etiquette.IsOnEtiquette(PositionSouris) Then
                                Return Etiquette
                            End If
                        End If
                    End If
                End If
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Draws the end-node names only when IsDrawable accepts the visible area.
        ''' </summary>
        Public Sub DrawSommets(g As Graphics, ReelBounds As MyRectangleF)
            If oRs Is Nothing Then Exit Sub
            If IsDrawable(ReelBounds) Then
                DrawSommets(g)
            End If
        End Sub
        ''' <summary>
        ''' Writes the origin name at the first path point and the destination name at the last.
        ''' Geometry is opened here and left open.
        ''' </summary>
        Public Sub DrawSommets(g As Graphics)
            If oRs Is Nothing Then Exit Sub
            OpenPTS()
            Dim mGP As GraphicsPath = GetPath()
            If mGP Is Nothing Then Exit Sub
            If (IsNothing(mGP.PathPoints)) Then Exit Sub
            Dim R As RectangleF = mGP.GetBounds

            Dim PtA As PointF = mGP.PathPoints(0)
            Dim PtB As PointF = mGP.PathPoints(mGP.PathPoints.Length - 1)
            EtiquetteA.Texte = mNoeudOri
            EtiquetteB.Texte = mNoeudDest
            If EtiquetteA.Texte <> "" Then
                EtiquetteA.IsAffiche = True
                EtiquetteA.F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(EtiquetteA.F)
                EtiquetteA.EpObjet = 0
                ' In Dijkstra mode the origin name is lifted and the destination name lowered by
                ' half the height of their last measured box, so names of neighbouring links
                ' meeting at a node do not overlap.
                If oRs.IsModeFenetreDijkstra Then
                    EtiquetteA.Draw(g, CInt(PtA.X), CInt(PtA.Y - EtiquetteA.mREtiquette.Height / 2))
                Else
                    EtiquetteA.Draw(g, CInt(PtA.X), CInt(PtA.Y))
                End If
                EtiquetteA.F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(EtiquetteA.F)
            End If

            If EtiquetteB.Texte <> "" Then
                EtiquetteB.IsAffiche = True
                EtiquetteB.F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(EtiquetteB.F)
                EtiquetteB.EpObjet = 0
                If oRs.IsModeFenetreDijkstra Then
                    EtiquetteB.Draw(g, CInt(PtB.X), CInt(PtB.Y + EtiquetteB.mREtiquette.Height / 2))
                Else
                    EtiquetteB.Draw(g, CInt(PtB.X), CInt(PtB.Y))
                End If
                EtiquetteB.F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(EtiquetteB.F)
            End If
        End Sub
        ''' <summary>
        ''' Draws the flow arrows and then their labels, only when IsDrawable accepts the visible
        ''' area.
        ''' </summary>
        Public Sub DrawFlotsFordFulkerson(g As Graphics, ReelBounds As MyRectangleF)
            If oRs Is Nothing Then Exit Sub
            If IsDrawable(ReelBounds) Then
                DrawFlechesFlotsFordFulkerson(g)
                DrawEtiquettesFlotsFordFulkerson(g)
            End If
        End Sub
        ''' <summary>
        ''' Draws one small arrow per direction that has text, across the two middle points of the
        ''' path: R1 to R2 for A to B, reversed for B to A. Needs the layer's arrow option and at
        ''' least one capacity, and leaves the geometry open.
        ''' </summary>
        Public Sub DrawFlechesFlotsFordFulkerson(g As Graphics)
            If oRs Is Nothing Then Exit Sub
            If Not oRs.IsFleches Then Exit Sub
            If mCapaciteAversB = "" And mCapaciteBversA = "" Then
                Exit Sub
            End If
            OpenPTS()
            Dim mGP As GraphicsPath = GetPath()
            If mGP Is Nothing Then Exit Sub
            If (IsNothing(mGP.PathPoints)) Then Exit Sub
            Dim R As RectangleF = mGP.GetBounds
            EtiquetteA.Texte = ""
            ' The A to B text is the flow when it is a number above zero and a capacity is set,
            ' followed by "/capacity" when capacities are shown: flow "3" and capacity "5" give
            ' "3/5", flow "0" gives "5".
            If IsNumeric(mFlotAversB) And mCapaciteAversB <> "" Then
                Dim D As Double = CDbl(mFlotAversB)
                If (D > 0) Then
                    EtiquetteA.Texte = mFlotAversB
                End If
            End If
            If (oRs.IsCapacite And mCapaciteAversB <> "") Then
                If (EtiquetteA.Texte <> "") Then
                    EtiquetteA.Texte &= "/" & mCapaciteAversB
                Else : EtiquetteA.Texte &= mCapaciteAversB
                End If
            End If

            EtiquetteB.Texte = ""
            ' In the B to A direction the flow is shown even when that capacity is empty.
            If IsNumeric(mFlotBversA) Then
                Dim D As Double = CDbl(mFlotBversA)
                If (D > 0) Then
                    EtiquetteB.Texte = mFlotBversA
                End If
            End If
            If (oRs.IsCapacite And mCapaciteBversA <> "") Then
                If (EtiquetteB.Texte <> "") Then
                    EtiquetteB.Texte &= "/" & mCapaciteBversA
                Else : EtiquetteB.Texte &= mCapaciteBversA
                End If

            End If
            Dim R1, R2 As PointF
            If mGP.PathPoints.Length / 2 = Int(mGP.PathPoints.Length / 2) Then
                R1 = mGP.PathPoints(mGP.PathPoints.Length / 2 - 1)
                R2 = mGP.PathPoints(mGP.PathPoints.Length / 2)
            Else
                R1 = mGP.PathPoints(Math.Floor(mGP.PathPoints.Length / 2))
                R2 = mGP.PathPoints(Math.Ceiling(mGP.PathPoints.Length / 2))
            End If
            ' Each arrow takes the background colour of its direction's label, so arrow and label
            ' match.
            Dim AAC As AdjustableArrowCap = GetAdjustableArrowCap
            If EtiquetteA.Texte <> "" Then
                Dim Tableau(1) As PointF
                Tableau(0) = R1 : Tableau(1) = R2
                Dim SB As New SolidBrush(EtiquetteA.BackTexte.Back.Col1)

                DrawFleche(g, 1, Tableau, AAC, SB)

                SB.Dispose()
            End If
            If EtiquetteB.Texte <> "" Then
                Dim Tableau(1) As PointF
                Tableau(0) = R2 : Tableau(1) = R1
                Dim SB As New SolidBrush(EtiquetteB.BackTexte.Back.Col1)

                DrawFleche(g, 1, Tableau, AAC, SB)

                SB.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Filled arrow head 5 by 5 with a 0.3 middle inset, used as the pen's end cap in
        ''' DrawFleche.
        ''' </summary>
        Function GetAdjustableArrowCap() As AdjustableArrowCap
            Dim AAC As New AdjustableArrowCap(5, 5)
            AAC.MiddleInset = 0.3
            AAC.Filled = True
            Return AAC
        End Function

        ''' <summary>
        ''' Draws a curve with tension 0.5 through the given points, ending in the arrow cap at the
        ''' last point; a width of 0 draws nothing.
        ''' </summary>
        Sub DrawFleche(g As Graphics, Epaisseur As Integer, oP() As PointF, AAC As AdjustableArrowCap, B As Brush)
            If (Epaisseur = 0) Then Exit Sub

            Dim GP As New GraphicsPath
            GP.AddCurve(oP, 0.5)
            Dim R As RectangleF = GP.GetBounds
            R.Inflate(Epaisseur, Epaisseur)
            R.Offset(-Epaisseur / 2, -Epaisseur / 2)
            Dim P As New Pen(B, Epaisseur)
            P.CustomEndCap = AAC
            g.DrawPath(P, GP)
            GP.Dispose()
            P.Dispose()
        End Sub

        ''' <summary>
        ''' Writes the flow labels at the midpoint R3 of the two middle path points, with the same
        ''' text rules as the arrows. MacroTexte is cleared so only the text set here is used.
        ''' </summary>
        Sub DrawEtiquettesFlotsFordFulkerson(g As Graphics)
            If oRs Is Nothing Then Exit Sub

            If mCapaciteAversB = "" And mCapaciteBversA = "" Then
                Exit Sub
            End If

            OpenPTS()
            Dim mGP As GraphicsPath = GetPath()
            If mGP Is Nothing Then Exit Sub
            Dim R As RectangleF = mGP.GetBounds
            EtiquetteA.Texte = ""
            EtiquetteA.MacroTexte = ""
            If IsNumeric(mFlotAversB) And mCapaciteAversB <> "" Then
                Dim D As Double = CDbl(mFlotAversB)
                If (D > 0) Then
                    EtiquetteA.Texte = mFlotAversB
                End If
            End If
            If (oRs.IsCapacite And mCapaciteAversB <> "") Then
                If (EtiquetteA.Texte <> "") Then
                    EtiquetteA.Texte &= "/" & mCapaciteAversB
                Else : EtiquetteA.Texte &= mCapaciteAversB
                End If
            End If
            EtiquetteB.Texte = ""
            EtiquetteB.MacroTexte = ""
            If IsNumeric(mFlotBversA) Then
                Dim D As Double = CDbl(mFlotBversA)
                If (D > 0) Then
                    EtiquetteB.Texte = mFlotBversA
                End If
            End If
            If (oRs.IsCapacite And mCapaciteBversA <> "") Then
                If (EtiquetteB.Texte <> "") Then
                    EtiquetteB.Texte &= "/" & mCapaciteBversA
                Else : EtiquetteB.Texte &= mCapaciteBversA
                End If

            End If
            Dim R1, R2, R3 As PointF
            If mGP.PathPoints.Length / 2 = Int(mGP.PathPoints.Length / 2) Then
                R1 = mGP.PathPoints(mGP.PathPoints.Length / 2 - 1)
                R2 = mGP.PathPoints(mGP.PathPoints.Length / 2)
                R3 = New PointF((R1.X + R2.X) / 2, (R1.Y + R2.Y) / 2)
            Else
                R1 = mGP.PathPoints(Math.Floor(mGP.PathPoints.Length / 2))
                R2 = mGP.PathPoints(Math.Ceiling(mGP.PathPoints.Length / 2))
                R3 = New PointF((R1.X + R2.X) / 2, (R1.Y + R2.Y) / 2)
            End If
            If EtiquetteA.Texte <> "" Then
                EtiquetteA.IsAffiche = True

                EtiquetteA.F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(EtiquetteA.F)
                EtiquetteA.EpObjet = 0
                ' In Ford-Fulkerson mode the A to B label sits above the midpoint and the B to A
                ' label below it; outside that mode only the B to A label is drawn, at the
                ' midpoint itself.
                If oRs.IsModeFenetreFordFulkerson Then
                    EtiquetteA.Draw(g, CInt(R3.X), CInt(R3.Y - EtiquetteA.mREtiquette.Height / 2))

                End If
                EtiquetteA.F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(EtiquetteA.F)
            End If
            If EtiquetteB.Texte <> "" Then
                EtiquetteB.IsAffiche = True
                EtiquetteB.F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(EtiquetteB.F)
                EtiquetteB.EpObjet = 0
                If oRs.IsModeFenetreFordFulkerson Then
                    EtiquetteB.Draw(g, CInt(R3.X), CInt(R3.Y + EtiquetteB.mREtiquette.Height / 2))
                Else
                    EtiquetteB.Draw(g, CInt(R3.X), CInt(R3.Y))
                End If
                EtiquetteB.F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(EtiquetteB.F)
            End If
        End Sub

        ''' <summary>
        ''' Field-by-field copy; the style, symbol, parts, labels and end labels are copied through
        ''' their own Clone. Parent layer, map, cached path and open flag are not copied, so the
        ''' copy needs SetParentCarte and Parent before use, and its Bounds assignment raises
        ''' BoundsChanged on the new object.
        ''' </summary>
        Public Function Clone() As Object Implements ICoucheItemMSH.Clone
            Dim T As New MyReseau
            T.IndexPostionDansFichier = Me.IndexPostionDansFichier
            T.ID = Me.ID
            T.mNoeudOri = Me.mNoeudOri
            T.mNoeudDest = Me.mNoeudDest
            T.DistanceOriDest = Me.DistanceOriDest
            T.mValeur = Me.mValeur
            T.mFlotAversB = Me.mFlotAversB
            T.mFlotBversA = Me.mFlotBversA
            T.mCapaciteAversB = Me.mCapaciteAversB
            T.mCapaciteBversA = Me.mCapaciteBversA
            T.mCategorie = Me.mCategorie
            T.mIsMissing = Me.mIsMissing
            T.Trait = CType(Me.Trait.Clone, MyBordReseau)
            If (mPuceSchema IsNot Nothing) Then
                T.mPuceSchema = CType(Me.mPuceSchema.Clone, MyPuce)
            End If
            T.mPts = CType(Me.mPts.Clone, MyPoints)
            T.IsDessine = Me.IsDessine
            T.mEtiquettes = CType(Me.mEtiquettes.Clone, MyEtiquettes)

            T.EtiquetteA = CType(Me.EtiquetteA.Clone, MyReseauxEtiquette)
            T.EtiquetteB = CType(Me.EtiquetteB.Clone, MyReseauxEtiquette)
            T.Bounds = mBoundsForme.Clone
            Return T
        End Function

        ''' <summary>
        ''' Releases the geometry, the symbol image and the cached path.
        ''' </summary>
        Sub Dispose() Implements ICoucheItemMSH.Dispose
            If Not Me.mPts Is Nothing Then
                mPts.Dispose()
            End If
            If Not Me.mPuceSchema Is Nothing Then
                If Not mPuceSchema.mSymbol Is Nothing Then
                    mPuceSchema.mSymbol.Dispose()
                End If
            End If
            If Not mPath Is Nothing Then
                mPath.Dispose()
                mPath = Nothing
            End If
        End Sub
        ''' <summary>
        ''' Rebuilds the object from serialized data: Me.New applies the constructor defaults, then
        ''' MySerialiseur.SetValues fills the fields. Fields marked NonSerialized keep their initial
        ''' values, such as an empty mBoundsForme.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()
            MySerialiseur.SetValues(Me, info)
        End Sub
        ''' <summary>
        ''' Counterpart of the constructor above: MySerialiseur.GetValues writes the object's values
        ''' into info.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MySerialiseur.GetValues(Me, info)
        End Sub
        ''' <summary>
        ''' Used when the layer is discretised: sets the category and missing flag directly, with no
        ''' table lookup.
        ''' </summary>
        Public Sub SetCategorie(ByVal Value As String, ByVal IsMissing As Boolean) Implements SELRAZO.Carte.Base.Divers.IItemDiscretisable.SetCategorie
            Me.mCategorie = Value
            Me.mIsMissing = IsMissing
        End Sub

        ''' <summary>
        ''' Cached bounds used for culling and hit tests; each assignment through this property
        ''' raises BoundsChanged, even when the value does not change.
        ''' </summary>
        Public Property Bounds As MyRectangleF Implements IQuadObject.Bounds
            Get
                Return Me.mBoundsForme
            End Get
            Set(Value As MyRectangleF)
                Me.mBoundsForme = Value
                RaiseEvent BoundsChanged(Me, New System.EventArgs)
            End Set
        End Property

        ''' <summary>
        ''' Zero-based row: IndexPostionDansFichier 5 gives Row 4.
        ''' </summary>
        Public ReadOnly Property Row As Integer
            Get
                Return IndexPostionDansFichier - 1
            End Get
        End Property
    End Class


End Namespace
