' Keeps the map's embedded pictures. Each picture is a graph stored in an .mmg file and drawn as a
' bitmap centred on a point. MyGraphiques holds the pictures in list order, keeps their IDs unique
' ignoring case, and reads and writes the whole set as a <Graphiques> XML block. It hands drawing
' and hit tests to each item. Loading runs SetXML and then Redraw for each item: SetXML finds or
' rebuilds the file, Redraw opens it into mGR, and Draw paints nothing until mGR exists.
' Remove(Nom) uses the parent map set through SetParentCarte to drop a cached bitmap.
Imports Selrazo.Graph
Imports Selrazo.Carte.Base
Imports Selrazo.Config

Namespace Couches.Graphiques

    Partial Public Class MyGraphiques
        Inherits System.Collections.CollectionBase
        Implements ICloneable, IDisposable

        ''' <summary>
        ''' Parent map. When it is Nothing, Remove(Nom) skips the bitmap cache step. Clone does not
        ''' copy it.
        ''' </summary>
        Public oC As MyCartes

        Public Sub New()
            MyBase.New()

        End Sub

        'Lecture dU XML
        Public Sub SetXML(ByVal It As Xml.XPath.XPathNodeIterator)
            ' Replaces the whole set rather than merging, so items held before and absent from the
            ' XML are gone afterwards.
            Clear()
            'Ajoute les graphiques a la collection
            Dim NavRequetes As Xml.XPath.XPathNodeIterator = It.Current.Select("Graphique")
            While NavRequetes.MoveNext
                Dim ID As String = NavRequetes.Current.GetAttribute("Nom", "")
                Dim g As New MyGraphique
                g.ID = ID
                g.SetXML(NavRequetes)
                ' Add ignores an ID already present ignoring case, so a later duplicate in the XML
                ' is dropped from the list, although Redraw below still runs on it.
                Add(g)
                ' Redraw must follow SetXML because it opens the file that SetXML resolved or
                ' rebuilt into mGR, and without mGR Draw paints nothing.
                g.Redraw()
            End While
        End Sub

        'Retourne le XML des couches 
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim St As New Text.StringBuilder
            Dim ESP As String = ""

            For i As Integer = 1 To niveau
                ESP &= vbTab
            Next

            Dim ESP1 As String = ESP & vbTab

            ' The declaration is wanted only when this block is written as a standalone document;
            ' nested calls pass False.
            If IsHeader Then
                St.Append("<?xml version='1.0' encoding='UTF-8'?>")
                St.Append(vbCrLf)
                St.Append(vbCrLf)
            End If

            ' With no items only the optional header is emitted, so an empty set writes no
            ' <Graphiques> element.
            If Count > 0 Then

                MyXML.SetBaliseOuvre(St, niveau, "Graphiques")

                For i As Integer = 0 To Count - 1
                    Dim g As MyGraphique = Me.Item(i)
                    ' Each item writes itself one level deeper so its tags indent inside
                    ' <Graphiques>.
                    St.Append(g.GetXML(False, niveau + 1))
                Next

                MyXML.SetBaliseFerme(St, niveau, "Graphiques")

            End If
            Return St.ToString
        End Function

        Default Public Property Item(ByVal Index As Integer) As MyGraphique
            Get
                ' An index outside the list makes List.Item throw; the exception is swallowed and
                ' the getter returns Nothing, so callers must test for Nothing.
                Try
                    Return List.Item(Index)
                Catch ex As Exception
                End Try
            End Get
            Set(ByVal Value As MyGraphique)
                List(Index) = Value
            End Set
        End Property

        Default Public Property Item(ByVal ID As String) As MyGraphique
            Get
                ' Matches by upper-casing both sides and returns Nothing when no ID matches.
                For Each g As MyGraphique In List
                    If g.ID.ToUpper = ID.ToUpper Then Return g
                Next
            End Get
            Set(ByVal Value As MyGraphique)
                ' Replaces every entry whose ID matches ignoring case and adds nothing when none
                ' matches; the new value's own ID is not checked against the others.
                For i As Integer = 0 To List.Count - 1
                    Dim g As MyGraphique = List(i)
                    If g.ID.ToUpper = ID.ToUpper Then List(i) = Value
                Next
            End Set
        End Property

        Public Sub Add(ByVal Lig As MyGraphique)
            ' Keeps IDs unique ignoring case: adding 'logo' while 'LOGO' is held is silently
            ' ignored.
            If Not GraphExiste(Lig.ID) Then
                Me.List.Add(Lig)
            End If
        End Sub

        Public Sub Remove(ByVal Index As Integer)
            ' Out-of-range indexes are ignored instead of raising.
            If Index >= 0 And Index < Me.Count Then
                Try
                    Me.List.RemoveAt(Index)
                Catch ex As Exception
                End Try
            End If
        End Sub

        Public Sub Remove(ByVal Nom As String)
            If GraphExiste(Nom) Then
                'Supprime de la liste des bmp
                If oC IsNot Nothing Then
                    ' Cached bitmaps are keyed 'GRAPHIQUE ' plus the upper-cased name, so the
                    ' entry for 'Logo' is 'GRAPHIQUE LOGO'.
                    If oC.ListeBMP.Contains("GRAPHIQUE " & Nom.ToUpper) Then
                        oC.ListeBMP.Remove("GRAPHIQUE " & Nom.ToUpper)
                    End If
                End If

                For i As Integer = 0 To List.Count - 1
                    Dim g As MyGraphique = List(i)
                    ' IDs are unique, so the loop stops at the first match.
                    If Nom.ToUpper = g.ID.ToUpper Then
                        Remove(i)
                        Exit For
                    End If
                Next
            End If
        End Sub

        Public Sub SetParentCarte(ByVal Cs As MyCartes)
            oC = Cs
        End Sub

        Public Function GraphExiste(ByVal ID As String) As Boolean
            For Each g As MyGraphique In List
                If g.ID.ToUpper = ID.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Function

        Friend Function GetFreeID(ByVal Prefix As String) As String
            Dim N As Integer = 1
            ' Counts up from 1 until Prefix plus the number is unused ignoring case: with 'G1' and
            ' 'g2' held, prefix 'G' yields 'G3'.
            Do While GraphExiste(Prefix & N.ToString)
                N += 1
            Loop
            Return Prefix & N.ToString
        End Function

        Public Sub Draw(ByVal g As Graphics)
            ' Paints in list order, so later items cover earlier ones where they overlap.
            For i As Integer = 0 To List.Count - 1
                Dim MG As MyGraphique = Me.Item(i)
                MG.Draw(g)

            Next
        End Sub

        Public Function IsOnGraph(ByVal x As Integer, ByVal y As Integer) As Boolean
            For i As Integer = 0 To List.Count - 1
                Dim MG As MyGraphique = Me.Item(i)
                If MG.IsOnGraph(x, y) Then Return True
            Next
            Return False
        End Function

        Public Function GetGraph(ByVal x As Integer, ByVal y As Integer) As MyGraphique
            ' Returns the first hit in list order, which is the bottom-most of overlapping items
            ' as Draw paints them, or Nothing when no item contains the point.
            For i As Integer = 0 To List.Count - 1
                Dim MG As MyGraphique = Me.Item(i)
                If MG.IsOnGraph(x, y) Then Return MG
            Next
            Return Nothing
        End Function

        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' The copy gets cloned items but no parent map. Each clone opens a graph of its own
            ' from the same file.
            Dim gs As New MyGraphiques
            For i As Integer = 0 To List.Count - 1
                gs.Add(Me.Item(i).Clone)
            Next
            Return gs
        End Function

        Public Sub Dispose() Implements System.IDisposable.Dispose
            ' Releases each item's graph but keeps the items in the list.
            For i As Integer = 0 To List.Count - 1
                Me.Item(i).Dispose()
            Next
        End Sub

    End Class

    ''' <summary>
    ''' One picture placed on the map: the graph in file Fichier, drawn at Size with Position as its
    ''' centre, optionally with one colour keyed out. mGR holds the loaded graph, and LastWrite
    ''' holds the file time it was loaded from.
    ''' </summary>
    Public Class MyGraphique
        Implements System.ICloneable, IDisposable        'Un Graphique représente une image integree a la carte 

        Public ID As String
        Public Fichier As String
        Public Size As Size 'Largeur Hauteur
        Public Position As Point ' Centre 
        Public CouleurTransparent As Color
        Public IsCouleurTransparent As Boolean
        Public mGR As MyGraph
        ''' <summary>
        ''' Write time of Fichier when mGR was last opened. It starts at Date.MinValue, so the first
        ''' Redraw on an existing file always opens it.
        ''' </summary>
        Public LastWrite As Date

        'Lecture dU XML
        Public Sub SetXML(ByVal It As Xml.XPath.XPathNodeIterator)

            Dim Nav As Xml.XPath.XPathNodeIterator

            ' Each element is optional; a missing one leaves the field's current value.
            Nav = It.Current.Select("IsCouleurTransparent")
            If Nav.MoveNext Then Me.IsCouleurTransparent = Boolean.Parse(Nav.Current.Value)

            Nav = It.Current.Select("CouleurTransparent")
            If Nav.MoveNext Then Me.CouleurTransparent = MyXML.GetColorFromXML(Nav)

            Nav = It.Current.Select("Position")
            If Nav.MoveNext Then Position = MyXML.GetPointFromXML(Nav.Current.Value)

            Nav = It.Current.Select("Size")
            If Nav.MoveNext Then Size = MyXML.GetSizeFromXML(Nav.Current.Value)

            Nav = It.Current.Select("Fichier")
            ' The stored name goes through RenvoiFichier with the '.mmg' extension to obtain the
            ' path tested below.
            If Nav.MoveNext Then Me.Fichier = Config.Fonctions.RenvoiFichier(Nav.Current.Value, ".mmg", False)

            'Cree le fichier a partir du XML s'il n'existe pas
            If Not IO.File.Exists(Me.Fichier) Then
                ' When the file is missing, a <Graph> element written by GetXML rebuilds the
                ' graph. It is saved under the name GetFreeFile returns for 'Graphique_' plus the
                ' ID, and Fichier then points there so Redraw can open it.
                Nav = It.Current.Select("Graph")
                If Nav.MoveNext Then
                    Me.mGR = New MyGraph
                    Me.mGR.SetXML(Nav, True)
                    ' Size is read earlier in this method, so these dimensions are known before
                    ' the save.
                    mGR.BMP_WIDTH = Me.Size.Width
                    mGR.BMP_HEIGHT = Me.Size.Height
                    Me.Fichier = Fonctions.GetFreeFile("TEMP", "Graphique_" & Me.ID, ".mmg")
                    mGR.SaveAs(Me.Fichier)
                End If
            End If
        End Sub

        'Retourne le XML des couches 
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim St As New Text.StringBuilder
            Dim ESP As String = ""

            For i As Integer = 1 To niveau
                ESP &= vbTab
            Next

            Dim ESP1 As String = ESP & vbTab

            If IsHeader Then
                St.Append("<?xml version='1.0' encoding='UTF-8'?>")
                St.Append(vbCrLf)
                St.Append(vbCrLf)
            End If

            ' The ID is escaped so quotes or angle brackets in a name keep the attribute well
            ' formed.
            St.Append(ESP & "<Graphique Nom='" & System.Security.SecurityElement.Escape(ID) & "'>" & vbCrLf)
            MyXML.SetBalise(St, niveau + 1, "IsCouleurTransparent", IsCouleurTransparent.ToString)
            MyXML.SetBaliseColor(St, niveau + 1, "CouleurTransparent", Me.CouleurTransparent)
            MyXML.SetBalise(St, niveau + 1, "Position", MyXML.GetXMLPoint(Position))
            MyXML.SetBalise(St, niveau + 1, "Size", MyXML.GetXMLSize(Size))
            ' Fichier is written through Get_Librairie_Dot_Nom_FromFile, and SetXML turns it back
            ' into a path through RenvoiFichier.
            MyXML.SetBalise(St, niveau + 1, "Fichier", Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Me.Fichier))
            ' Embedding the loaded graph lets SetXML rebuild the file when it is missing on
            ' reload.
            If mGR IsNot Nothing Then St.Append(mGR.GetXML(False, niveau + 1, True))
            MyXML.SetBaliseFerme(St, niveau, "Graphique")

            Return St.ToString
        End Function

        Public Sub Redraw()
            ' Does nothing when the file is missing, leaving any current mGR in place.
            If IO.File.Exists(Me.Fichier) Then
                Dim Fi As New IO.FileInfo(Me.Fichier)
                ' A file newer than the last load, or any file on the first call, is reopened at
                ' the current size and replaces the old graph.
                If Fi.LastWriteTime > LastWrite Then
                    LastWrite = Fi.LastWriteTime
                    If mGR IsNot Nothing Then mGR.Dispose()
                    mGR = MyGraph.Open(Me.Fichier, Me.Size.Width, Me.Size.Height, True)
                Else
                    'Cree le graph si necessaire ou si les width hauteurs ont change
                    If mGR Is Nothing Then
                        mGR = MyGraph.Open(Me.Fichier, Me.Size.Width, Me.Size.Height, True)
                    Else
                        ' A changed path, compared ignoring case, means a different file, so the
                        ' graph is reopened.
                        If mGR.Fichier.ToUpper <> Me.Fichier.ToUpper Then
                            mGR.Dispose()
                            mGR = MyGraph.Open(Me.Fichier, Me.Size.Width, Me.Size.Height, True)
                        Else
                            ' With the same file and time, only a size change needs work, and it
                            ' redraws the existing graph instead of reopening it: Size going from
                            ' 40x20 to 80x20 sets BMP_WIDTH to 80 and calls ReDraw.
                            If Not mGR.BMP_WIDTH = Me.Size.Width Or Not mGR.BMP_HEIGHT = Size.Height Then
                                mGR.BMP_WIDTH = Size.Width
                                mGR.BMP_HEIGHT = Size.Height
                                mGR.ReDraw()
                            End If
                        End If
                    End If
                End If
            End If
        End Sub

        Public Sub Draw(ByVal g As Graphics)
            If IO.File.Exists(Me.Fichier) Then
                If mGR IsNot Nothing Then
                    ' A bitmap is requested at the current size on each paint and disposed once
                    ' drawn.
                    Dim B As Bitmap = mGR.GetBitmap(Size.Width, Size.Height)
                    If B IsNot Nothing Then
                        If Me.IsCouleurTransparent Then B.MakeTransparent(CouleurTransparent)
                        ' The rectangle is centred on Position: Position (100,50) with Size 40x20
                        ' gives the area from (80,40), 40 wide and 20 high.
                        Dim RectDest As New RectangleF(Position.X - Size.Width / 2, Position.Y - Size.Height / 2, Size.Width, Size.Height)
                        g.DrawImage(B, RectDest)
                        B.Dispose()
                    End If
                End If
            End If
        End Sub

        Public Function IsOnGraph(ByVal x As Integer, ByVal y As Integer) As Boolean
            Dim RectDest As New RectangleF(Position.X - Size.Width / 2, Position.Y - Size.Height / 2, Size.Width, Size.Height)
            ' Uses the same rectangle as Draw. Left and top edges count as inside; right and
            ' bottom edges do not.
            Return RectDest.Contains(x, y)
        End Function

        ''' <summary>
        ''' Places the chart in R: its size becomes R's and its centre R's centre.
        ''' </summary>
        Public Sub SetBounds(ByVal R As Rectangle)
            Size = R.Size
            ' Width / 2 is a Double and CInt rounds half to even: R (0,0,5,5) gives Position
            ' (2,2), while R (10,20,30,40) gives (25,40).
            Position = New Point(CInt(R.X + R.Width / 2), CInt(R.Y + R.Height / 2))
        End Sub

        Public Function GetBounds() As Rectangle
            ' Inverse of SetBounds for even sizes: Position (25,40) with Size 30x40 gives back
            ' (10,20,30,40). The Double corner values are converted to Integer for the Rectangle.
            Dim R As New Rectangle(Position.X - Size.Width / 2, Position.Y - Size.Height / 2, Me.Size.Width, Size.Height)
            Return R
        End Function

        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Copies placement and transparency settings but not mGR or LastWrite; Redraw then
            ' opens a graph for the copy from the same file.
            Dim g As New MyGraphique
            g.ID = Me.ID
            g.Fichier = Me.Fichier
            g.Size = Me.Size
            g.Position = Me.Position
            g.IsCouleurTransparent = Me.IsCouleurTransparent
            g.CouleurTransparent = Me.CouleurTransparent
            g.Redraw()
            Return g
        End Function

        Public Sub Dispose() Implements System.IDisposable.Dispose
            ' Releases only the graph; the file on disk is kept.
            If mGR IsNot Nothing Then mGR.Dispose()
        End Sub

    End Class


End Namespace
