' Holds a symbol as an ordered list of ISymboleItem shapes, loads and saves it as .mis through
' MyMIS, and renders it to a Graphics or a bitmap. Each item has an ID, unique ignoring case, used
' for lookup, and an Index that sets drawing order. Add and Remove keep Index equal to the
' positions 0 to Count-1, and the drawing, hit-test and group loops find items through
' ItemByPosition on that numbering. Group methods work on each item's Groupe text, where an empty
' string means ungrouped. Scaling, centring and fitting all start from the bounds of the points
' gathered by GetAllPoints.
Imports Selrazo.Config.Formats.MIS
Imports Selrazo.Config.Geometrie
Imports System.Reflection
Imports System.Runtime.Serialization

Namespace Symboles

<Serializable()> _
Public Class MySymbole
    Inherits ArrayList
    Implements ISerializable
    Implements IDisposable
    '*********Membres
    Public Fichier As String
    ''' <summary>
    ''' Draw(g, R) passes this mode to each item; DrawMIS switches it to AntiAlias. Fichier, above,
    ''' gets the name from Get_Librairie_Dot_Nom_FromFile on file open and save, and an empty string
    ''' when loaded from a stream, embedded resources included.
    ''' </summary>
    Public Smooth As Drawing2D.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

    '*********Constructeur
    Public Sub New()
        MyBase.New()
    End Sub


    ''' <summary>
    ''' Clones of the loaded items go through Add, so they get fresh IDs Item 0, Item 1 and so on
    ''' and Index values equal to their list position; if loading fails the symbol stays empty.
    ''' </summary>
    Public Sub New(ByVal Fichier As String)
        MyBase.New()
        Dim MySymboleCopy As MySymbole = MySymbole.Open(Fichier, False)
        If MySymboleCopy IsNot Nothing Then
            Me.Fichier = MySymboleCopy.Fichier
            For i As Integer = 0 To MySymboleCopy.Count - 1
                Me.Add(DirectCast(MySymboleCopy.Item(i).Clone, ISymboleItem))
            Next
        End If
    End Sub


    ''' <summary>
    ''' Index here is the list position, not the item's drawing Index; the two can differ once items
    ''' are replaced through the setters.
    ''' </summary>
    Default Public Overloads Property Item(ByVal Index As Integer) As ISymboleItem
        Get
            Return DirectCast(MyBase.Item(Index), ISymboleItem)
        End Get
        Set(ByVal value As ISymboleItem)
            MyBase.Item(Index) = value
        End Set
    End Property

    ''' <summary>
    ''' Lookup ignores case; the getter returns the first match or Nothing, while the setter
    ''' replaces every match, does nothing when none exists, and leaves the new item's ID and Index
    ''' as given.
    ''' </summary>
    Default Public Overloads Property Item(ByVal ID As String) As ISymboleItem
        Get
            For i As Integer = 0 To Count - 1
                If Me.Item(i).ID.ToUpper = ID.ToUpper Then
                    Return Me.Item(i)
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal value As ISymboleItem)
            For i As Integer = 0 To Count - 1
                If Me.Item(i).ID.ToUpper = ID.ToUpper Then
                    MyBase.Item(i) = value
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Linear search on the drawing Index; returns Nothing when no item has that Index.
    ''' </summary>
    Public ReadOnly Property ItemByPosition(ByVal Index As Integer) As ISymboleItem
        Get
            For i As Integer = 0 To Count - 1
                If Me.Item(i).Index = Index Then
                    Return Me.Item(i)
                End If
            Next
            Return Nothing
        End Get
    End Property
    Public Shadows ReadOnly Property Length() As Integer
        Get
            Return MyBase.Count
        End Get
    End Property

    ''' <summary>
    ''' Overwrites the item's ID and Index: it gets the lowest free Item n name and is drawn last,
    ''' on top.
    ''' </summary>
    Overloads Sub Add(ByVal T As ISymboleItem)
        T.ID = GetFreeID()
        T.Index = Count
        MyBase.Add(T)
    End Sub

    ''' <summary>
    ''' Tries Item 0, Item 1 and so on until one is unused, ignoring case; i is already one past the
    ''' free number, hence i - 1. With Item 0 and Item 2 present, the loop ends after testing Item 1
    ''' with i = 2 and returns Item 1.
    ''' </summary>
    Function GetFreeID() As String
        Dim BaseName As String = "Item "
        Dim i As Integer = 0
        Dim OK As Boolean = False
        While Not OK
            OK = Not IDExiste(BaseName & i.ToString)
            i = i + 1
        End While
        Return BaseName & (i - 1).ToString
    End Function

    Function IDExiste(ByVal ID As String) As Boolean
        For i As Integer = 0 To Count - 1
            If Me.Item(i).ID.ToUpper = ID.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Searches from the end and removes only the last item with that ID; items drawn above it move
    ''' down one Index so the numbering stays gap-free, for example Indexes 0, 1, 2 minus the item
    ''' at 1 leave 0, 1. An unknown ID changes nothing.
    ''' </summary>
    Overloads Sub Remove(ByVal ID As String)
        For i As Integer = Count - 1 To 0 Step -1
            If Me.Item(i).ID.ToUpper = ID.ToUpper Then
                'Need to translate all after this..
                Dim index As Integer = Me.Item(i).Index
                For j As Integer = 0 To Count - 1
                    If Me.Item(j).Index > index Then
                        Me.Item(j).Index = Me.Item(j).Index - 1
                    End If
                Next
                Me.RemoveAt(i)
                Exit For
            End If
        Next
    End Sub


    '''''''''''''''''''''''''''''''''''''''''''SAVE LOAD SYMBOL
    Public Sub Save(ByVal Fichier As String)
        ' Fichier is updated only after SaveSymbol returns, so an exception from writing leaves it
        ' unchanged and reaches the caller.
        Dim MyMIS As New MyMIS
        Dim pMis As String = RenvoiFichier(Fichier, "mis", False)
        MyMIS.SaveSymbol(pMis, Me)
        Me.Fichier = Get_Librairie_Dot_Nom_FromFile(pMis)
    End Sub

    Public Sub SaveBMP(ByVal Fichier As String, ByVal Width As Integer, ByVal Height As Integer)
        ' Exits when both sizes are 1 or less, or when either size is 0 or less. The drawing
        ' rectangle is one pixel smaller on each axis so the right and bottom edges land inside
        ' the bitmap: 100 by 50 gives 0,0,99,49.
        If (Width <= 1 And Height <= 1) Or Width <= 0 Or Height <= 0 Then
            Exit Sub
        End If
        Dim MyBmpSymbole As New Bitmap(Width, Height, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
        Dim G As Graphics = Graphics.FromImage(MyBmpSymbole)
        G.Clear(Color.Transparent)
        Me.Draw(G, New RectangleF(0, 0, Width - 1, Height - 1))
        G.Dispose()
        MyBmpSymbole.Save(Fichier)
        MyBmpSymbole.Dispose()
    End Sub



    ''' <summary>
    ''' Starts in the last visited folder and stores the chosen folder back in the shared
    ''' configuration; returns Nothing on cancel or when loading fails.
    ''' </summary>
    Shared Function Open() As MySymbole
        Dim O As New OpenFileDialog
        O.InitialDirectory = Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        O.Filter = "Symbole Cynorel (*.mis)|*.mis"
        If O.ShowDialog() = DialogResult.OK Then
            Déclarations.CONFIG.GENERAL.LastDirectoryVisited = System.IO.Path.GetDirectoryName(O.FileName())
            Return Symboles.MySymbole.Open(O.FileName, False)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Resource names are built as Selrazo.Config.&lt;Fichier&gt;.mis. In the file branch, errors
    ''' of any kind return Nothing, so a missing file and bad content look the same to callers.
    ''' </summary>
    Shared Function Open(ByVal Fichier As String, ByVal IsAssembly As Boolean) As MySymbole
        ' The resource branch goes through the stream overload, which returns Nothing on any read
        ' failure and leaves Fichier empty.
        If IsAssembly Then
            Dim MyAssembly As System.Reflection.Assembly
            MyAssembly = System.Reflection.Assembly.GetExecutingAssembly()

            Dim s As String = "Selrazo.Config." & Fichier & ".mis"
            Dim MySymbole As MySymbole = MySymbole.Open(MyAssembly.GetManifestResourceStream(s))
            Return MySymbole
        Else
            Try
                Dim MyMIS As New MyMIS
                Dim Mis As String = RenvoiFichier(Fichier, "mis", False)
                MyMIS.Lance(Mis)
                MyMIS.Symbol.Fichier = Get_Librairie_Dot_Nom_FromFile(Mis)
                Return MyMIS.Symbol
            Catch ex As Exception
                Return Nothing
            End Try
        End If
    End Function

    ''' <summary>
    ''' Scales about the bounds centre by the smaller of the width and height ratios, so the shape
    ''' fits RF undistorted: bounds 200 by 100 into RF 50 by 50 give min(0.25, 0.5) = 0.25, a 50 by
    ''' 25 result. Only the size changes; the symbol is not moved into RF.
    ''' </summary>
    Shared Function Open(ByVal Fichier As String, ByVal RF As RectangleF) As MySymbole
        Dim MyMIS As New MyMIS
        Try
            Dim pMis As String = RenvoiFichier(Fichier, "mis", False)
            MyMIS.Lance(pMis)
            MyMIS.Symbol.Fichier = Get_Librairie_Dot_Nom_FromFile(pMis)
            Dim MyR As MyRectangleF = MyMIS.Symbol.GetBounds
            Dim fact As Double = Math.Min(RF.Width / MyR.Width, RF.Height / MyR.Height)
            MyMIS.Symbol.Inflate(fact)
            Return MyMIS.Symbol
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Any exception while parsing is swallowed and Nothing returned.
    ''' </summary>
    Shared Function Open(ByVal IOStream As System.IO.Stream) As MySymbole
        Dim MyMIS As New MyMIS
        Try
            MyMIS.Lance(IOStream)
            MyMIS.Symbol.Fichier = ""
            Return MyMIS.Symbol
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Drops the last four characters of each resource name and compares, ignoring case, with the
    ''' assembly name, a dot and Nom, also requiring a .mis ending: with assembly A, Nom B matches
    ''' resource A.B.mis.
    ''' </summary>
    Shared Function IsAssemblySymbol(ByVal Nom As String) As Boolean
        Dim MyAssembly As Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim AllResource() As String = MyAssembly.GetManifestResourceNames
        For Each MyString As String In AllResource
            Dim MyString2 As String = MyString.Remove(MyString.Length - 4, 4)
            If MyString2.ToUpper = MyAssembly.GetName.Name.ToUpper & "." & Nom.ToUpper And MyString.ToUpper.EndsWith(".MIS") Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Cuts the assembly-name prefix and the extension from each matching resource, so A.Sub.B.mis
    ''' gives Sub.B; the sorted names can be passed to Open with IsAssembly True.
    ''' </summary>
    Shared Function GetListeSymboles() As ArrayList
        Dim MyArrayList As New ArrayList
        Dim MyAssembly As Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim AllResource() As String = MyAssembly.GetManifestResourceNames
        For Each MyString As String In AllResource
            If MyString.ToUpper.StartsWith(MyAssembly.GetName.Name.ToUpper & ".") And MyString.ToUpper.EndsWith(".MIS") Then
                Dim MyItem As String = MyString.Remove(MyString.Length - 4, 4)
                MyItem = MyItem.Remove(0, MyAssembly.GetName.Name.Length + 1)
                MyArrayList.Add(MyItem)
            End If
        Next
        MyArrayList.Sort()
        Return MyArrayList
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '''''''''''''''Ajout des groupes''''''''''''''''''''''''''''''''''''
    Public Function HasGroupes() As Boolean
        Dim MyGroupes As ArrayList = Me.GetListeGroupes
        If MyGroupes.Count > 0 Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Distinct non-empty Groupe values in list order; Contains compares with case, so group names
    ''' are case-sensitive, unlike IDs.
    ''' </summary>
    Public Function GetListeGroupes() As ArrayList
        Dim oOut As New ArrayList
        For i As Integer = 0 To Me.Count - 1
            Dim MySymboleItem As ISymboleItem = Me.Item(i)
            If MySymboleItem.Groupe <> "" AndAlso oOut.Contains(MySymboleItem.Groupe) = False Then oOut.Add(MySymboleItem.Groupe)
        Next
        Return oOut
    End Function
    Public Function GroupeExiste(ByVal Gr As String) As Boolean
        Dim MyList As ArrayList = Me.GetListeGroupes()
        Return MyList.Contains(Gr)
    End Function
    ''' <summary>
    ''' Returns the first Groupe n, counting from 0, that no item uses.
    ''' </summary>
    Public Function GetFreeGroupe() As String
        Dim Base As String = "Groupe "
        Dim i As Integer = 0
        While GroupeExiste(Base & i.ToString)
            i = i + 1
        End While
        Return Base & i.ToString
    End Function
    ''' <summary>
    ''' Visits items by drawing Index from the top down; this needs every Index 0 to Count-1
    ''' present, as ItemByPosition returns Nothing for a missing one.
    ''' </summary>
    Public Sub ClearGroupe(ByVal Gr As String)
        'Met tous les groupe à "" pour qu'ils disparaissent avec
        For i As Integer = 0 To Me.Count - 1
            Dim T As ISymboleItem = Me.ItemByPosition(Me.Count - 1 - i)
            If T.Groupe = Gr Then T.Groupe = ""
        Next
    End Sub
    Public Sub ClearGroupes()
        'Met tous les groupe à "" pour qu'ils disparaissent avec
        For i As Integer = 0 To Me.Count - 1
            Dim T As ISymboleItem = Me.ItemByPosition(Me.Count - 1 - i)
            T.Groupe = ""
        Next
    End Sub
    ''' <summary>
    ''' Hit-tests from the highest Index down, so the item drawn last wins; ungrouped items are
    ''' skipped, so a grouped item beneath an ungrouped one is still found. Returns an empty string
    ''' when no grouped item is hit.
    ''' </summary>
    Public Function IsOnGroupe(ByVal x As Integer, ByVal y As Integer) As String
        For i As Integer = 0 To Me.Count - 1
            Dim IT As ISymboleItem = Me.ItemByPosition(Me.Count - 1 - i)
            If IT.Groupe <> "" AndAlso IT.IsOnItem(x, y) Then
                Return IT.Groupe
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Returns IDs, not items, in drawing order.
    ''' </summary>
    Public Function GetSelectionFromGroupe(ByVal Gr As String) As ArrayList
        Dim OutAL As New ArrayList
        For i As Integer = 0 To Me.Count - 1
            Dim IT As ISymboleItem = Me.ItemByPosition(i)
            If IT.Groupe = Gr Then OutAL.Add(IT.ID)
        Next
        Return OutAL
    End Function
    Public Function IsOnItem(ByVal x As Integer, ByVal y As Integer) As Boolean
        For i As Integer = 0 To Me.Count - 1
            Dim IT As ISymboleItem = Me.ItemByPosition(Me.Count - 1 - i)
            If IT.IsOnItem(x, y) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns the topmost item under the point, or Nothing.
    ''' </summary>
    Public Function GetItem(ByVal x As Integer, ByVal y As Integer) As ISymboleItem
        For i As Integer = 0 To Me.Count - 1
            Dim IT As ISymboleItem = Me.ItemByPosition(Me.Count - 1 - i)
            If IT.IsOnItem(x, y) Then
                Return IT
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Every item scales by R about one shared centre, that of all points' bounds, so the layout
    ''' between items is kept; with no points nothing changes.
    ''' </summary>
    Public Sub Inflate(ByVal R As Double)
        'Transforme les coordonnées par rapport au centre 
        Dim MyP2 As MyTriPointArray = GetAllPoints()
        If MyP2.Count > 0 Then
            Dim C_Symb As MyTriPoint = MyP2.Bounds.Centre
            For i As Integer = 0 To Me.Count - 1
                Me.Item(i).Inflate(R, C_Symb)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Both the centre and the affected items are limited to the group.
    ''' </summary>
    Public Sub Inflate(ByVal Groupe As String, ByVal R As Double)
        'Transforme les coordonnées par rapport au centre 
        Dim MyP2 As MyTriPointArray = GetAllPoints(Groupe)
        If MyP2.Count > 0 Then
            Dim C_Symb As MyTriPoint = MyP2.Bounds.Centre
            For i As Integer = 0 To Me.Count - 1
                If Me.Item(i).Groupe = Groupe Then
                    Me.Item(i).Inflate(R, C_Symb)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Fits the group's overall bounds onto RF, stretching each axis on its own, by giving each
    ''' item a new bounds rectangle at the same relative offset. Group bounds X 10, Y 20, W 50, H 25
    ''' into RF 0, 0, 100, 100 give scales 2 and 4, so an item at 20, 20 sized 10 by 5 becomes 20, 0
    ''' sized 20 by 20.
    ''' </summary>
    Public Sub Inflate(ByVal Groupe As String, ByVal RF As MyRectangleF)
        'Transforme les coordonnées par rapport au centre 
        Dim MyP2 As MyTriPointArray = GetAllPoints(Groupe)
        If MyP2.Count > 0 Then
            Dim MyRAllTXT As MyRectangleF = MyP2.Bounds
            Dim xT As Double = MyRAllTXT.Width
            Dim yT As Double = MyRAllTXT.Height
            ' A zero width or height would make a scale infinite, so the group is left as is.
            If xT = 0 Or yT = 0 Then Exit Sub
            Dim xScale As Double = RF.Width / xT
            Dim yScale As Double = RF.Height / yT
            Dim C_Symb As MyTriPoint = MyRAllTXT.Centre
            For i As Integer = 0 To Me.Count - 1
                If Me.Item(i).Groupe = Groupe Then
                    Dim MyRTXT As MyRectangleF = DirectCast(Me.Item(i).Bounds.Clone, MyRectangleF)
                    MyRTXT = New MyRectangleF(RF.X + (MyRTXT.X - MyRAllTXT.X) * xScale, RF.Y + (MyRTXT.Y - MyRAllTXT.Y) * yScale, MyRTXT.Width * xScale, MyRTXT.Height * yScale)
                    Me.Item(i).Inflate(MyRTXT)
                End If
            Next
        End If

    End Sub
    Public Sub Translate(ByVal x As Double, ByVal y As Double)
        For i As Integer = 0 To Me.Count - 1
            Me.Item(i).Translate(x, y)
        Next
    End Sub

    Public Sub Translate(ByVal Groupe As String, ByVal x As Double, ByVal y As Double)
        For i As Integer = 0 To Me.Count - 1
            If Me.Item(i).Groupe = Groupe Then
                Me.Item(i).Translate(x, y)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Unlike GetAllPoints, this expects every item to have Points and mOp set.
    ''' </summary>
    Public Sub CalculeBounds()
        For i As Integer = 0 To Me.Count - 1
            Me.Item(i).Points.mOp.CalculBounds()
        Next
    End Sub
    ''' <summary>
    ''' Recomputes each item's own bounds, merges the points with AddSansBounds and computes the
    ''' merged bounds once after the loop; items without Points or mOp are skipped.
    ''' </summary>
    Public Function GetAllPoints() As MyTriPointArray
        Dim MyList As New MyTriPointArray
        For i As Integer = 0 To Me.Count - 1
            If Me.Item(i).Points IsNot Nothing AndAlso Me.Item(i).Points.mOp IsNot Nothing Then
                Me.Item(i).Points.mOp.CalculBounds()
                Dim MyP As MyTriPointArray = Me.Item(i).Points.mOp
                For V As Integer = 0 To MyP.Count - 1
                    MyList.AddSansBounds(MyP.Item(V))
                Next
            End If
        Next
        MyList.CalculBounds()
        Return MyList
    End Function
    Public Function GetAllPoints(ByVal Groupe As String) As MyTriPointArray
        Dim MyList As New MyTriPointArray
        For i As Integer = 0 To Me.Count - 1
            If Me.Item(i).Groupe = Groupe AndAlso Me.Item(i).Points IsNot Nothing AndAlso Me.Item(i).Points.mOp IsNot Nothing Then
                Me.Item(i).Points.mOp.CalculBounds()
                Dim MyP As MyTriPointArray = Me.Item(i).Points.mOp
                For V As Integer = 0 To MyP.Count - 1
                    MyList.AddSansBounds(MyP.Item(V))
                Next
            End If
        Next
        MyList.CalculBounds()
        Return MyList
    End Function
    Public Function GetBounds() As MyRectangleF
        Dim MyList As MyTriPointArray = GetAllPoints()
        Return MyList.Bounds
    End Function
    Public Function GetBounds(ByVal Groupe As String) As MyRectangleF
        Dim MyList As MyTriPointArray = GetAllPoints(Groupe)
        Return MyList.Bounds
    End Function
    ''' <summary>
    ''' A group counts only when its whole bounds lie inside R.
    ''' </summary>
    Public Function GetSelectionGroupesFromRectangle(ByVal R As Rectangle) As ArrayList
        Dim MyGr As ArrayList = Me.GetListeGroupes
        Dim OutAL As New ArrayList
        For i As Integer = 0 To MyGr.Count - 1
            Dim myR As MyRectangleF = Me.GetBounds(MyGr.Item(i))
            If R.Contains(myR.ToRectangle) Then OutAL.Add(MyGr.Item(i))
        Next
        Return OutAL
    End Function
    ''' <summary>
    ''' Only ungrouped items count, since groups are picked by GetSelectionGroupesFromRectangle;
    ''' unlike GetSelectionFromGroupe this returns the items themselves.
    ''' </summary>
    Public Function GetSelectionFromRectangle(ByVal R As Rectangle) As ArrayList
        Dim OutAL As New ArrayList
        For i As Integer = 0 To Me.Count - 1
            Dim IT As ISymboleItem = Me.ItemByPosition(i)
            If IT.Groupe = "" AndAlso R.Contains(IT.Bounds.ToRectangle) Then OutAL.Add(IT)
        Next
        Return OutAL
    End Function
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '''''''''''''''''''''''''''DRAW'''''''''''''''''''''''''''''''''''''
    Shared Sub DrawMIS(ByVal g As Graphics, ByVal Fichier As String, ByVal IsAssembly As Boolean, ByVal RF As RectangleF)
        Dim Symbole As MySymbole = MySymbole.Open(Fichier, IsAssembly)
        If Symbole IsNot Nothing Then
            Symbole.Smooth = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
            Symbole.Draw(g, RF)
            Symbole.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The bitmap is sized by RF and returned even when loading fails, then left undrawn; the
    ''' symbol is drawn into RF itself, so a non-zero RF origin offsets it inside the bitmap.
    ''' </summary>
    Shared Function GetBitmap(ByVal Fichier As String, ByVal IsAssembly As Boolean, ByVal RF As RectangleF) As Bitmap
        Dim MyBMP As New Bitmap(RF.Width, RF.Height, System.Drawing.Imaging.PixelFormat.Format32bppPArgb)
        Dim Symbole As MySymbole = MySymbole.Open(Fichier, IsAssembly)
        If Symbole IsNot Nothing Then
            Dim G As Graphics = Graphics.FromImage(MyBMP)
            Symbole.Smooth = System.Drawing.Drawing2D.SmoothingMode.HighQuality
            Symbole.Draw(G, RF)
            G.Dispose()
            Symbole.Dispose()
        End If
        Return MyBMP
    End Function

    ''' <summary>
    ''' Maps the bounds of all points, MyR, onto a box RT centred in R and passes both to each item,
    ''' which converts its own points.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal R As RectangleF)
        Dim MyP2 As MyTriPointArray = GetAllPoints()
        Dim MyR As RectangleF = MyP2.Bounds.ToRectangleF

        ' For degenerate bounds, a lone single-point text item uses its text bounds measured on g,
        ' a single item whose points form a horizontal or vertical line gets its zero side set to
        ' 1 so the ratios below stay finite, and anything else draws nothing.
        If MyR.Width <= 0 Or MyR.Height <= 0 Then
            If MyP2.Count = 1 And Count = 1 Then
                If Me.Item(0).TypeItem = MyMIS.ShapesEnum.Texte Then
                    MyR = DirectCast(Me.Item(0), Symboles.MySymboleItemTexte).Bounds(g).ToRectangleF
                    If MyR.Width <= 0 Or MyR.Height <= 0 Then
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
            Else
                Dim OK As Boolean = True
                If Me.Count = 1 AndAlso (MyP2.Bounds.Width > 0 Or MyP2.Bounds.Height > 0) Then
                    If MyP2.Bounds.Width = 0 Then
                        MyR = New RectangleF(MyP2.Bounds.X, MyP2.Bounds.Y, 1, MyP2.Bounds.Height)
                    Else
                        MyR = New RectangleF(MyP2.Bounds.X, MyP2.Bounds.Y, MyP2.Bounds.Width, 1)
                    End If
                    OK = False
                End If
                If OK Then Exit Sub
            End If
        End If
        If R.Width <= 0 Or R.Height <= 0 Then Exit Sub
        Dim C As New PointF((R.X + R.Width / 2), (R.Y + R.Height / 2))
        Dim RT As RectangleF
        ' RT keeps MyR's aspect within a square of side min(R.Width, R.Height) centred in R. MyR
        ' 100 wide and 200 high in R 300 by 150: 2 >= 0.5, so ht = 150, wd = 75 and RT = 112.5, 0,
        ' 75, 150.
        If MyR.Height / MyR.Width >= R.Height / R.Width Then
            Dim ht As Single = Math.Min(R.Height, R.Width)
            Dim wd As Single = Math.Min(R.Height, R.Width) / (MyR.Height / MyR.Width)
            RT = New RectangleF(C.X - wd / 2, C.Y - ht / 2, wd, ht)
        Else
            Dim ht1 As Single = Math.Min(R.Height, R.Width) / (MyR.Width / MyR.Height)
            Dim wd As Single = Math.Min(R.Height, R.Width)
            RT = New RectangleF(C.X - wd / 2, C.Y - ht1 / 2, wd, ht1)
        End If
        ' Items draw in Index order, and an item's exception is swallowed so the rest still draw.
        ' Once any mask item has been drawn, the state saved here is restored after each later
        ' non-mask item, undoing what the mask set on g; the flag is never reset.
        Dim gs As System.Drawing.Drawing2D.GraphicsState
        gs = g.Save()
        Dim MasqueEffectue As Boolean = False
        For i As Integer = 0 To Me.Count - 1
            Dim MySymboleItem As ISymboleItem = Me.ItemByPosition(i)
            Try
                MySymboleItem.Draw(g, MyR, RT, Smooth)
            Catch ex As Exception

            End Try
            If MySymboleItem.TypeItem = MyMIS.ShapesEnum.MasqueEllipse Or MySymboleItem.TypeItem = MyMIS.ShapesEnum.MasqueRectangle Or MySymboleItem.TypeItem = MyMIS.ShapesEnum.MasquePolygon Then
                MasqueEffectue = True
            Else
                If MasqueEffectue Then g.Restore(gs)
            End If
        Next
    End Sub

    ''' <summary>
    ''' No scaling; unlike the overload above, an item's exception stops drawing and reaches the
    ''' caller.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics)
        Dim gs As System.Drawing.Drawing2D.GraphicsState
        gs = g.Save()
        Dim MasqueEffectue As Boolean = False
        For i As Integer = 0 To Me.Count - 1
            Dim MySymboleItem As ISymboleItem = Me.ItemByPosition(i)

            MySymboleItem.Draw(g)

            If MySymboleItem.TypeItem = MyMIS.ShapesEnum.MasqueEllipse Or MySymboleItem.TypeItem = MyMIS.ShapesEnum.MasqueRectangle Or MySymboleItem.TypeItem = MyMIS.ShapesEnum.MasquePolygon Then
                MasqueEffectue = True
            Else
                If MasqueEffectue Then g.Restore(gs)

            End If

        Next
    End Sub

#Region " IDisposable "

    ''' <summary>
    ''' Disposes only each item's Points, which every item must have; the items stay in the list.
    ''' </summary>
    Sub Dispose() Implements System.IDisposable.Dispose
        For i As Integer = 0 To Count - 1
            Me.Item(i).Points.Dispose()
        Next
    End Sub
#End Region

#Region " ISerializable "
    ''' <summary>
    ''' MyClass.New runs this class's parameterless constructor, then MySerialiseur.SetValues fills
    ''' fields from info, the counterpart of GetValues in GetObjectData.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyClass.New()
        With Me
            Serialisation.MySerialiseur.SetValues(Me, info)
        End With

    End Sub
    Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        Selrazo.Config.Serialisation.MySerialiseur.GetValues(Me, info)
    End Sub
#End Region

#Region " Clone "
    ''' <summary>
    ''' Shallow: the same item objects are added, and Add rewrites their ID to Item n and Index to
    ''' list position, changes the source symbol also sees.
    ''' </summary>
    Shadows Function Clone() As Object
        Dim Out As New MySymbole
        Out.Fichier = Me.Fichier
        Out.Smooth = Me.Smooth
        For i As Integer = 0 To Me.Count - 1
            Out.Add(Me.Item(i))
        Next
        Return Out
    End Function

#End Region

End Class
End Namespace
