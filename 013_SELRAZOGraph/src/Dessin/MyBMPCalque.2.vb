' Keeps a named collection of bitmap layers and the order they are drawn in. MyBMPCalques stores
' each MyBMPCalque in a dictionary keyed by its name, and keeps a separate OrderDraw list of the
' same names. Add and Remove update both together, and the Insert* methods only reorder names. The
' Draw methods walk OrderDraw and ask each layer to paint itself. A layer paints from its
' in-memory bitmap when IsMemoryBMP is set, and otherwise loads the bitmap from its Fichier or
' FichierGros temp file.
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Config.Déclarations
Imports System.IO

Namespace Dessin


    ''' <summary>
    ''' Layers are reached by name through the dictionary, by draw position through OrderDraw, or by
    ''' owning graph item. Every name in OrderDraw is expected to have a dictionary entry, because
    ''' the Draw loops dereference the lookup result without a check.
    ''' </summary>
    <Serializable()> _
    Public Class MyBMPCalques
        Inherits DictionaryBase
        Implements ICloneable, IDisposable
        ''' <summary>
        ''' Names of the layers in back-to-front paint order. The Draw methods paint index 0 first,
        ''' so later layers cover earlier ones.
        ''' </summary>
        Public OrderDraw As SELRAZO.Config.MyStringArray

        ''' <summary>
        ''' Raised by Add after a new layer is stored. Listeners get no arguments and must re-read
        ''' the collection.
        ''' </summary>
        Public Delegate Sub AddCalqueEventHandler()
        Public Event AddCalque As AddCalqueEventHandler

        ''' <summary>
        ''' Raised by Remove after a layer has left both OrderDraw and the dictionary.
        ''' </summary>
        Public Delegate Sub RemoveCalqueEventHandler()
        Public Event RemoveCalque As RemoveCalqueEventHandler

        ''' <summary>
        ''' A lookup by an unknown name returns Nothing rather than throwing.
        ''' </summary>
        Default Public Property Item(ByVal NomCalque As String) As MyBMPCalque
            Get
                If Dictionary.Contains(NomCalque) Then
                    Return CType(Dictionary.Item(NomCalque), MyBMPCalque)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As MyBMPCalque)

            End Set
        End Property

        ''' <summary>
        ''' Index is a position in the draw order, not in the dictionary. For example, with
        ''' OrderDraw = [A,B], Item(1) returns layer B, and Item(2) returns Nothing.
        ''' </summary>
        Default Public Property Item(ByVal Index As Integer) As MyBMPCalque
            Get
                If Me.OrderDraw.Count > Index AndAlso Dictionary.Contains(OrderDraw.Item(Index)) Then
                    Return CType(Dictionary.Item(OrderDraw.Item(Index)), MyBMPCalque)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As MyBMPCalque)

            End Set
        End Property

        ''' <summary>
        ''' Dispatches on the runtime type of the key. An IGraphItem is matched by reference against
        ''' each layer's oB in a linear scan, and the first match wins. An Integer or String is
        ''' forwarded to the typed overloads. Any other type yields Nothing.
        ''' </summary>
        Default Public Property Item(ByVal ParentObject As Object) As MyBMPCalque
            Get
                If TypeOf ParentObject Is IGraphItem Then
                    Dim ts As Object
                    For Each ts In MyBase.Dictionary
                        Dim B As DictionaryEntry = CType(ts, DictionaryEntry)
                        Dim t As MyBMPCalque = Me.Item(CStr(B.Key))
                        If t.oB Is ParentObject Then Return CType(B.Value, MyBMPCalque)
                    Next
                ElseIf TypeOf ParentObject Is Integer Then
                    Return Me.Item(CInt(ParentObject))
                ElseIf TypeOf ParentObject Is String Then
                    Return Me.Item(CStr(ParentObject))
                End If

                Return Nothing
            End Get
            Set(ByVal Value As MyBMPCalque)
                ' For an IGraphItem, the first layer whose oB is that item has its dictionary
                ' entry replaced. The loop exits at once because the dictionary is being written
                ' to during enumeration.
                If TypeOf ParentObject Is IGraphItem Then
                    Dim ts As Object
                    For Each ts In MyBase.Dictionary
                        Dim B As DictionaryEntry = CType(ts, DictionaryEntry)
                        Dim t As MyBMPCalque = Me.Item(CStr(B.Key))
                        If t.oB Is ParentObject Then
                            Dictionary.Item(B.Key) = Value
                            Exit For
                        End If
                    Next

                ElseIf TypeOf ParentObject Is Integer Then
                    Me.Item(CInt(ParentObject)) = Value
                ElseIf TypeOf ParentObject Is String Then
                    Me.Item(CStr(ParentObject)) = Value
                End If
            End Set
        End Property

        Public Sub New()
            MyBase.New()
            Me.OrderDraw = New SELRAZO.Config.MyStringArray
        End Sub

        ''' <summary>
        ''' Collects the names that start with the enum value's name followed by a space. For
        ''' example, a value named X matches the keys "X 1" and "X fond" but not "X1". Results
        ''' follow dictionary enumeration order, not draw order.
        ''' </summary>
        Public Function GetListeCalquesGroupe(ByVal T As IGraphItem.TypeItem) As ArrayList
            Dim mArray As New ArrayList
            Dim NomGroup As String
            For Each B As DictionaryEntry In Me
                NomGroup = B.Key
                If NomGroup.StartsWith(T.ToString & " ") Then
                    mArray.Add(NomGroup)
                End If
            Next

            Return mArray
        End Function

        ''' <summary>
        ''' A duplicate name is silently ignored. A new layer is appended to the end of OrderDraw,
        ''' so it is drawn on top, and its Nom is overwritten with the key so the layer knows its
        ''' own name.
        ''' </summary>
        Public Sub Add(ByVal NomCalque As String, ByVal B As MyBMPCalque)
            If Not Me.Contains(NomCalque) Then
                Me.OrderDraw.Add(NomCalque)
                B.Nom = NomCalque
                Dictionary.Add(NomCalque, B)
                onAddCalque()
            End If
        End Sub

        ''' <summary>
        ''' Removes the name from OrderDraw before the dictionary entry, so both structures stay in
        ''' step. An unknown name does nothing and raises no event.
        ''' </summary>
        Public Sub Remove(ByVal NomCalque As String)
            If Me.Contains(NomCalque) Then
                Me.OrderDraw.RemoveAt(GetIndiceOrder(NomCalque))
                Dictionary.Remove(NomCalque)
                onRemoveCalque()
            End If
        End Sub

        Public Function Contains(ByVal Key As String) As Boolean
            Return Dictionary.Contains(Key)
        End Function

        ''' <summary>
        ''' Linear search of the draw order. Returns -1 when the name is not listed.
        ''' </summary>
        Public Function GetIndiceOrder(ByVal NomCalque As String) As Integer
            For I As Integer = 0 To Me.OrderDraw.Count - 1
                If NomCalque = OrderDraw.Item(I) Then Return I
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Moves an existing name so that it lands before the name that was at Index. Index -1
        ''' moves it to the front, and an Index past the end moves it to the back. For example, with
        ''' [A,B,C,D], moving A to 2 removes A to give [B,C,D] and then inserts at 1, giving
        ''' [B,A,C,D]. Moving D to 1 gives [A,D,B,C]. Equal positions change nothing.
        ''' </summary>
        Public Sub InsertOrder(ByVal Index As Integer, ByVal NomCalque As String)
            Dim Position As Integer = GetIndiceOrder(NomCalque)
            If Index = -1 Then
                Me.OrderDraw.RemoveAt(Position)
                Me.OrderDraw.Insert(0, NomCalque)
            ElseIf Index > Me.OrderDraw.Count - 1 Then
                Me.OrderDraw.RemoveAt(Position)
                Me.OrderDraw.Add(NomCalque)
            ElseIf Position > Index Then
                Me.OrderDraw.RemoveAt(Position)
                Me.OrderDraw.Insert(Index, NomCalque)
            ElseIf Position < Index Then
                Me.OrderDraw.RemoveAt(Position)
                Me.OrderDraw.Insert(Index - 1, NomCalque)
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the order, dropping the name's old place and emitting it just before the item
        ''' at old position Index. For example, with [A,B,C,D], InsertBefore(1,"D") gives [A,D,B,C].
        ''' If Index is not in 0..Count-1, the name is only removed.
        ''' </summary>
        Public Sub InsertBefore(ByVal Index As Integer, ByVal NomCalque As String)
            Dim newOrder As New SELRAZO.Config.MyStringArray
            For I As Integer = 0 To Me.OrderDraw.Count - 1
                If I = Index Then newOrder.Add(NomCalque)
                If OrderDraw.Item(I) <> NomCalque Then newOrder.Add(OrderDraw.Item(I))
            Next
            Me.OrderDraw = newOrder
        End Sub

        ''' <summary>
        ''' Same rebuild as InsertBefore, but the name is emitted right after the item at old
        ''' position Index. For example, with [A,B,C,D], InsertAfter(0,"D") gives [A,D,B,C].
        ''' </summary>
        Public Sub InsertAfter(ByVal Index As Integer, ByVal NomCalque As String)
            Dim newOrder As New SELRAZO.Config.MyStringArray
            For I As Integer = 0 To Me.OrderDraw.Count - 1
                If OrderDraw.Item(I) <> NomCalque Then newOrder.Add(OrderDraw.Item(I))
                If I = Index Then newOrder.Add(NomCalque)
            Next
            Me.OrderDraw = newOrder
        End Sub

        ''' <summary>
        ''' Paints every layer's large image at offset (L,T) in draw order. Each layer still checks
        ''' its own visibility.
        ''' </summary>
        Public Sub DrawGROS(ByVal g As Graphics, ByVal L As Integer, ByVal T As Integer)
            For Index As Integer = 0 To OrderDraw.Count - 1
                Me.Item(OrderDraw.Item(Index)).DrawGROS(g, L, T)
            Next
        End Sub

        ''' <summary>
        ''' Paints only the layers flagged IsMovable, keeping the same back-to-front order.
        ''' </summary>
        Public Sub DrawGROSMovable(ByVal g As Graphics, ByVal L As Integer, ByVal T As Integer)
            For Index As Integer = 0 To OrderDraw.Count - 1
                If Me.Item(OrderDraw.Item(Index)).IsMovable Then
                    Me.Item(OrderDraw.Item(Index)).DrawGROS(g, L, T)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Paints every layer's normal-size image at (L,T) in draw order.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal L As Integer, ByVal T As Integer)
            For Index As Integer = 0 To OrderDraw.Count - 1
                Me.Item(OrderDraw.Item(Index)).Draw(g, L, T)
            Next
        End Sub

        ''' <summary>
        ''' Deep-copies each layer through its own Clone. Add rebuilds OrderDraw in hash-table
        ''' enumeration order, so the original draw order is copied over it afterwards.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim NewCalques As New MyBMPCalques

            For Each B As DictionaryEntry In Me
                NewCalques.Add(B.Key, CType(CType(B.Value, MyBMPCalque).Clone, MyBMPCalque))
            Next

            NewCalques.OrderDraw = OrderDraw.Clone

            Return NewCalques
        End Function

        ''' <summary>
        ''' Deletes the temp image files of every layer. Clones share the same file names, so this
        ''' also removes the files a cloned collection points to.
        ''' </summary>
        Public Sub EffaceImageTemporaires()
            For Each B As DictionaryEntry In Me
                CType(B.Value, MyBMPCalque).EffaceImageTemporaires()
            Next
        End Sub

        ''' <summary>
        ''' Frees each layer's bitmaps, then empties the dictionary.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            For Each B As DictionaryEntry In Me
                CType(B.Value, MyBMPCalque).Dispose()
            Next
            MyBase.Clear()
        End Sub

        Private Sub onAddCalque()
            RaiseEvent AddCalque()
        End Sub

        Private Sub onRemoveCalque()
            RaiseEvent RemoveCalque()
        End Sub

    End Class

    ''' <summary>
    ''' A single drawable layer. Its image comes either from mBMP in memory or from two bitmap
    ''' files: Fichier for normal drawing and FichierGros for the large variant.
    ''' </summary>
    <Serializable()> _
    Public Class MyBMPCalque
        Implements ICloneable, IDisposable

        ''' <summary>
        ''' Dictionary key of this layer, set by MyBMPCalques.Add.
        ''' </summary>
        Public Nom As String
        Public Label As String
        Public Fichier As String
        Public FichierGros As String
        Public Thumb As Bitmap
        Public IsVisible As Boolean = True
        Public IsMovable As Boolean = True
        Public IsExpended As Boolean = False
        ''' <summary>
        ''' When True and mBMP is set, the drawing methods use mBMP and ignore the files.
        ''' </summary>
        Public IsMemoryBMP As Boolean = False
        Public mBMP As Bitmap
        ''' <summary>
        ''' The graph item that owns this layer. The collection's Item(Object) matches it by
        ''' reference.
        ''' </summary>
        Public oB As IGraphItem
        Public mBack As New MyPathBackground
        ''' <summary>
        ''' Value passed with PropertyChanged when visibility changes.
        ''' </summary>
        Public RedrawChanged As Boolean = True

        Public Event PropertyChanged(ByVal RedrawChanged As Boolean)

        ''' <summary>
        ''' Starts the background as a two-colour gradient taken from the general tool-window
        ''' colours in CONFIG.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            mBack.Back.Col1 = CONFIG.GENERAL.ToolWindowsC1
            mBack.Back.Col2 = CONFIG.GENERAL.ToolWindowsC2
            mBack.Back.IsBack = True
            mBack.Back.IsDegrade = True
            mBack.Back.BackDegrade = SELRAZO.Config.iBack.TypeDegrade.Degrade2
        End Sub

        Public Sub New(ByVal Movable As Boolean, ByVal oB As IGraphItem)
            Me.New()
            IsMovable = Movable
            Me.oB = oB
        End Sub

        Public Property Visible() As Boolean
            Get
                Return IsVisible
            End Get
            Set(ByVal Value As Boolean)
                ' Raises PropertyChanged only on a real change, so setting the same value twice
                ' does not trigger a redraw.
                If Value <> IsVisible Then
                    IsVisible = Value
                    RaiseEvent PropertyChanged(RedrawChanged)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Opens the properties dialog for this layer. On OK, it copies the edited background and
        ''' label back and forces a redraw flag of True. Any other dialog result leaves the layer
        ''' untouched and returns False.
        ''' </summary>
        Public Function SetProprietes() As Boolean
            Using mPropForm As New Formes.Proprietes.DessinCalqueProprietes(Me)
                If mPropForm.ShowDialog() = DialogResult.OK Then
                    mBack.GetProprietesFromBackground(mPropForm.mBack)
                    Me.Label = mPropForm.LabelCalque.Text
                    mPropForm.Close()
                    RaiseEvent PropertyChanged(True)
                    Return True
                End If
            End Using
            Return False
        End Function

        ''' <summary>
        ''' Keeps the current Fichier if that file exists on disk. Otherwise it gets a new name from
        ''' GetFreeFile for the TEMP area with the given suffix and a bmp extension. FichierGros is
        ''' always recomputed from Fichier.
        ''' </summary>
        Public Sub SetFichier(ByVal Suffixe As String)
            If Not IO.File.Exists(Fichier) Then Fichier = SELRAZO.Config.Fonctions.GetFreeFile("TEMP", Suffixe, "bmp")
            FichierGros = GetGrosFilename()
        End Sub

        ''' <summary>
        ''' Inserts "Gros" before the extension. For example, dir\a12.bmp becomes dir\a12Gros.bmp.
        ''' The file name must contain a dot, because LastIndexOf returns -1 otherwise and
        ''' Substring(0, -1) throws.
        ''' </summary>
        Private Function GetGrosFilename() As String
            Dim mFI As New IO.FileInfo(Fichier)
            Return mFI.DirectoryName & "\" & mFI.Name.Substring(0, mFI.Name.LastIndexOf(".")) & "Gros" & mFI.Extension
        End Function

        Public Sub EffaceImageTemporaires()
            If IO.File.Exists(Fichier) Then IO.File.Delete(Fichier)
            If IO.File.Exists(FichierGros) Then IO.File.Delete(FichierGros)

        End Sub

        ''' <summary>
        ''' Hidden layers draw nothing, and a missing file also draws nothing. The bitmap loaded
        ''' from FichierGros is disposed right after drawing, because Image.FromFile keeps the file
        ''' locked until then.
        ''' </summary>
        Public Sub DrawGROS(ByVal g As Graphics, ByVal L As Integer, ByVal T As Integer)
            If IsVisible Then
                If IsMemoryBMP And Not mBMP Is Nothing Then
                    g.DrawImage(mBMP, L, T)
                ElseIf IO.File.Exists(FichierGros) Then
                    Dim B As Bitmap
                    B = Image.FromFile(FichierGros)
                    g.DrawImage(B, L, T)
                    B.Dispose()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same sources as the plain DrawGROS, but drawn through a colour matrix that is the
        ''' identity except that alpha is scaled by Opacite/100. VB's / yields a floating result, so
        ''' 50 gives 0.5 and 100 leaves the image unchanged.
        ''' </summary>
        Public Sub DrawGROS(ByVal g As Graphics, ByVal L As Integer, ByVal T As Integer, ByVal Opacite As Integer)
            If IsVisible Then
                If IsMemoryBMP And Not mBMP Is Nothing Then
                    Dim imgAttr As New System.Drawing.Imaging.ImageAttributes()
                    Dim clrMtrx As New System.Drawing.Imaging.ColorMatrix()

                    Dim matrix As Single(,) = New Single(4, 4) {}
                    matrix(0, 0) = 1
                    matrix(0, 1) = 0
                    matrix(0, 2) = 0
                    matrix(0, 3) = 0
                    matrix(0, 4) = 0
                    matrix(1, 0) = 0
                    matrix(1, 1) = 1
                    matrix(1, 2) = 0
                    matrix(1, 3) = 0
                    matrix(1, 4) = 0
                    matrix(2, 0) = 0
                    matrix(2, 1) = 0
                    matrix(2, 2) = 1
                    matrix(2, 3) = 0
                    matrix(2, 4) = 0
                    matrix(3, 0) = 0
                    matrix(3, 1) = 0
                    matrix(3, 2) = 0
                    matrix(3, 3) = Opacite / 100
                    matrix(3, 4) = 0
                    matrix(4, 0) = 0
                    matrix(4, 1) = 0
                    matrix(4, 2) = 0
                    matrix(4, 3) = 0
                    matrix(4, 4) = 1
                    Dim j As Int16
                    For j = 0 To 4
                        clrMtrx(j, 0) = matrix(j, 0)
                        clrMtrx(j, 1) = matrix(j, 1)
                        clrMtrx(j, 2) = matrix(j, 2)
                        clrMtrx(j, 3) = matrix(j, 3)
                        clrMtrx(j, 4) = matrix(j, 4)
                    Next j
                    imgAttr.SetColorMatrix(clrMtrx)
                    ' The destination has the source's own size, so the image is not scaled, only
                    ' blended.
                    Dim rectDest As New Rectangle(L, T, mBMP.Width, mBMP.Height)
                    g.DrawImage(mBMP, rectDest, 0, 0, mBMP.Width, mBMP.Height, GraphicsUnit.Pixel, imgAttr)

                    imgAttr.Dispose()

                ElseIf IO.File.Exists(FichierGros) Then
                    Dim imgAttr As New System.Drawing.Imaging.ImageAttributes()
                    Dim clrMtrx As New System.Drawing.Imaging.ColorMatrix()

                    Dim matrix As Single(,) = New Single(4, 4) {}
                    matrix(0, 0) = 1
                    matrix(0, 1) = 0
                    matrix(0, 2) = 0
                    matrix(0, 3) = 0
                    matrix(0, 4) = 0
                    matrix(1, 0) = 0
                    matrix(1, 1) = 1
                    matrix(1, 2) = 0
                    matrix(1, 3) = 0
                    matrix(1, 4) = 0
                    matrix(2, 0) = 0
                    matrix(2, 1) = 0
                    matrix(2, 2) = 1
                    matrix(2, 3) = 0
                    matrix(2, 4) = 0
                    matrix(3, 0) = 0
                    matrix(3, 1) = 0
                    matrix(3, 2) = 0
                    matrix(3, 3) = Opacite / 100
                    matrix(3, 4) = 0
                    matrix(4, 0) = 0
                    matrix(4, 1) = 0
                    matrix(4, 2) = 0
                    matrix(4, 3) = 0
                    matrix(4, 4) = 1
                    Dim j As Int16
                    For j = 0 To 4
                        clrMtrx(j, 0) = matrix(j, 0)
                        clrMtrx(j, 1) = matrix(j, 1)
                        clrMtrx(j, 2) = matrix(j, 2)
                        clrMtrx(j, 3) = matrix(j, 3)
                        clrMtrx(j, 4) = matrix(j, 4)
                    Next j
                    imgAttr.SetColorMatrix(clrMtrx)

                    Dim B As Bitmap
                    B = Image.FromFile(FichierGros)
                    ' The rectangle takes its size from the loaded file, which may differ from
                    ' mBMP's size.
                    Dim rectDest As New Rectangle(L, T, B.Width, B.Height)
                    g.DrawImage(B, rectDest, 0, 0, B.Width, B.Height, GraphicsUnit.Pixel, imgAttr)

                    B.Dispose()
                    imgAttr.Dispose()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same logic as DrawGROS, but reads the normal-size Fichier. The loaded bitmap is disposed
        ''' at once to release the file lock.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal L As Integer, ByVal T As Integer)
            If IsVisible Then
                If IsMemoryBMP And Not mBMP Is Nothing Then
                    g.DrawImage(mBMP, L, T)
                ElseIf IO.File.Exists(Fichier) Then
                    Dim B As Bitmap
                    B = Image.FromFile(Fichier)
                    g.DrawImage(B, L, T)
                    B.Dispose()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Copies the bitmaps and background, but the file names and the oB reference are shared
        ''' with the original.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim mNew As New MyBMPCalque
            mNew.Nom = Nom
            mNew.Label = Label
            mNew.mBack = mBack.Clone
            mNew.Fichier = Fichier
            mNew.FichierGros = FichierGros
            If Not Thumb Is Nothing Then mNew.Thumb = CType(Thumb.Clone, Bitmap)
            mNew.IsVisible = IsVisible
            mNew.IsMovable = IsMovable
            mNew.IsMemoryBMP = IsMemoryBMP
            If Not Me.mBMP Is Nothing Then mNew.mBMP = CType(Me.mBMP.Clone, Bitmap)
            mNew.oB = Me.oB
            Return mNew
        End Function

        ''' <summary>
        ''' Frees only the in-memory bitmaps. Temp files stay until EffaceImageTemporaires is
        ''' called.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If Thumb IsNot Nothing Then Thumb.Dispose()
            If mBMP IsNot Nothing Then mBMP.Dispose()
        End Sub

    End Class

End Namespace
