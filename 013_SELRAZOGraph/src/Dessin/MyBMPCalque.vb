Imports System.IO
Imports System.Drawing
Imports System.Drawing.Bitmap
Imports System.Drawing.Imaging
Imports System.Runtime.Serialization.Formatters.Binary
Imports Selrazo.Config
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Graph.Formes
Imports Selrazo.Graph.Formes.Proprietes


Namespace Dessin
    ''' <summary>
    ''' Collection de calques. Représente plusieurs fichiers BMP 
    ''' à mettre par dessus le plan/repère sur lequel on dessine.
    ''' </summary>
    <Serializable()> _
    Public Class MyBMPCalques
        Inherits DictionaryBase
        Implements ICloneable
        Implements IDisposable


#Region "Declarations"

        'Référence sur l'ordre d'affichage des calques
        Public OrderDraw As New MyStringArray


#End Region

#Region "Events"

        Public Event AddCalque()
        Public Event RemoveCalque()

#End Region

#Region "Propriétés"

#Region "Dictionary"

        ''' <summary>
        ''' Le MyBMPCalque.
        ''' </summary>
        ''' <param name="NomCalque">Le nom du MyBMPCalque.</param>
        ''' <value>ValueType</value>
        ''' <returns>MyBMPCalque</returns>
        Public Default Property Item(ByVal NomCalque As String) As MyBMPCalque
            Get
                If Dictionary.Contains(NomCalque) Then
                    Return Dictionary(NomCalque)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As MyBMPCalque)

            End Set
        End Property

        ''' <summary>
        ''' Le MyBMPCalque.
        ''' </summary>
        ''' <param name="Index">Index du MyBMPCalque.</param>
        ''' <value>ValueType</value>
        ''' <returns>MyBMPCalque</returns>
        Public Default Property Item(ByVal Index As Integer) As MyBMPCalque
            Get
                If OrderDraw.Count > Index Then
                    If Dictionary.Contains(OrderDraw.Item(Index)) Then
                        Return Dictionary(OrderDraw.Item(Index))
                    Else
                        Return Nothing
                    End If
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As MyBMPCalque)

            End Set
        End Property

        ''' <summary>
        ''' Le MyBMPCalque.
        ''' </summary>
        ''' <param name="ParentObject">IGraphItem.</param>
        ''' <value>ValueType</value>
        ''' <returns>MyBMPCalque</returns>
        Public Default Property Item(ByVal ParentObject As Object) As MyBMPCalque
            Get
                Dim dst As MyBMPCalque

                If TypeOf (ParentObject) Is IGraphItem Then
                    Dim dicE As DictionaryEntry

                    For Each dicE In Dictionary
                        dst = Item(CStr(dicE.Key))
                        If dst.oB Is ParentObject Then
                            Return dicE.Value
                        End If
                    Next
                Else
                    If TypeOf (ParentObject) Is Integer Then
                        Return Item(CInt(ParentObject))
                    ElseIf TypeOf (ParentObject) Is String Then
                        Return Item(CStr(ParentObject))
                    End If
                End If

                Return Nothing
            End Get
            Set(ByVal value As MyBMPCalque)
                Dim dst As MyBMPCalque

                If TypeOf (ParentObject) Is IGraphItem Then
                    Dim dicE As DictionaryEntry

                    For Each dicE In Dictionary
                        dst = Item(CStr(dicE.Key))
                        If dst.oB Is ParentObject Then
                            Dictionary(dicE.Key) = value
                            Exit For
                        End If
                    Next
                Else
                    If TypeOf (ParentObject) Is Integer Then
                        Item(CInt(ParentObject)) = value
                    ElseIf TypeOf (ParentObject) Is String Then
                        Item(CStr(ParentObject)) = value
                    End If
                End If
            End Set
        End Property

#End Region

#End Region

#Region "Methods"

        ''' <summary>
        ''' Retourne la liste de tous les calques d'une slice 
        ''' </summary>
        Public Function GetListeCalquesGroupe(ByVal T As IGraphItem.TypeItem) As ArrayList
            Dim ar As New ArrayList
            Dim dicE As DictionaryEntry
            Dim Nom As String

            For Each dicE In Me
                Nom = dicE.Key
                If Nom.StartsWith(T.ToString & " ") Then
                    ar.Add(Nom)
                End If
            Next

            Return ar
        End Function

        ''' <summary>
        ''' Ajoute un MyBMPCalque à la collection.
        ''' </summary>
        ''' <param name="NomCalque">Le nom.</param>
        ''' <param name="b">MyBMPCalque.</param>
        Public Overloads Sub Add(ByVal NomCalque As String, ByVal B As MyBMPCalque)
            ' A duplicate name is ignored silently, and AddCalque is not raised.
            If Contains(NomCalque) Then Exit Sub
            '1) Ordre de dessin
            OrderDraw.Add(NomCalque)
            '2) MyBMPCalque
            B.Nom = NomCalque
            Dictionary.Add(NomCalque, B)
            onAddCalque()
        End Sub

        ''' <summary>
        ''' Enleve un MyBMPCalque de la Collection.
        ''' </summary>
        ''' <param name="NomCalque">Le nom.</param>
        Public Overloads Sub Remove(ByVal NomCalque As String)
            ' An unknown name is ignored, and RemoveCalque is not raised.
            If Not Contains(NomCalque) Then Exit Sub

            ' The order entry is found by name before the dictionary entry goes.
            OrderDraw.RemoveAt(GetIndiceOrder(NomCalque))
            Dictionary.Remove(NomCalque)

            onRemoveCalque()
        End Sub

        ''' <summary>
        ''' Cherche un MyBMPCalque par son nom.
        ''' </summary>
        ''' <param name="Key">Le nom du MyBMPCalque.</param>
        ''' <returns>True si trouvé.</returns>
        Public Overloads Function Contains(ByVal Key As String) As Boolean
            Return Dictionary.Contains(Key)
        End Function

        ''' <summary>
        ''' Retourne l'index de l'ordre de dessin d'un calque 
        ''' </summary>
        Public Function GetIndiceOrder(ByVal NomCalque As String) As Integer
            Dim V As Integer

            For V = 0 To OrderDraw.Count - 1
                If NomCalque = OrderDraw.Item(V) Then Return V
            Next

            Return -1
        End Function
        Public Sub InsertOrder(ByVal Index As Integer, ByVal NomCalque As String)
            Dim I As Integer
            I = GetIndiceOrder(NomCalque)
            If Index = -1 Then
                OrderDraw.RemoveAt(I)
                OrderDraw.Insert(0, NomCalque)
            ElseIf Index > OrderDraw.Count - 1 Then
                OrderDraw.RemoveAt(I)
                OrderDraw.Add(NomCalque)
            ElseIf I > Index Then
                OrderDraw.RemoveAt(I)
                OrderDraw.Insert(Index, NomCalque)
            ElseIf I < Index Then
                OrderDraw.RemoveAt(I)
                OrderDraw.Insert(Index - 1, NomCalque)
            End If
        End Sub
        ''' <summary>
        ''' Rebuilds the order with NomCalque placed before the item at Index and its old position
        ''' dropped. Example: A,B,C,D with (1, "D") gives A,D,B,C. A new list is assigned, so any
        ''' reference kept to the old OrderDraw still shows the old order.
        ''' </summary>
        Public Sub InsertBefore(ByVal Index As Integer, ByVal NomCalque As String)
            Dim ar As New MyStringArray
            Dim v As Integer

            For v = 0 To OrderDraw.Count - 1
                If v = Index Then ar.Add(NomCalque)
                If OrderDraw.Item(v) <> NomCalque Then ar.Add(OrderDraw.Item(v))
            Next

            OrderDraw = ar
        End Sub
        ''' <summary>
        ''' Like InsertBefore, but the name goes after the item at Index. Example: A,B,C,D with (1,
        ''' "A") gives B,A,C,D.
        ''' </summary>
        Public Sub InsertAfter(ByVal Index As Integer, ByVal NomCalque As String)
            Dim ar As New MyStringArray
            Dim v As Integer

            For v = 0 To OrderDraw.Count - 1
                If OrderDraw.Item(v) <> NomCalque Then ar.Add(OrderDraw.Item(v))
                If v = Index Then ar.Add(NomCalque)
            Next

            OrderDraw = ar
        End Sub

        ''' <summary>
        ''' Layers are drawn in OrderDraw order, so later entries end up on top. Every name in
        ''' OrderDraw must exist in the dictionary.
        ''' </summary>
        Public Sub DrawGROS(ByVal g As Graphics, ByVal L As Integer, ByVal T As Integer)
            Dim I As Integer

            For I = 0 To OrderDraw.Count - 1
                Item(OrderDraw.Item(I)).DrawGROS(g, L, T)
            Next
        End Sub
        ''' <summary>
        ''' Only movable layers are drawn, still in draw order. Each layer's own IsVisible check
        ''' still applies.
        ''' </summary>
        Public Sub DrawGROSMovable(ByVal g As Graphics, ByVal L As Integer, ByVal T As Integer)
            Dim I As Integer

            For I = 0 To OrderDraw.Count - 1
                If Item(OrderDraw.Item(I)).IsMovable Then
                    Item(OrderDraw.Item(I)).DrawGROS(g, L, T)
                End If
            Next
        End Sub
        Public Sub Draw(ByVal g As Graphics, ByVal L As Integer, ByVal T As Integer)
            Dim I As Integer

            For I = 0 To OrderDraw.Count - 1
                Item(OrderDraw.Item(I)).Draw(g, L, T)
            Next
        End Sub

        ''' <summary>
        ''' Clone
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim dst As New MyBMPCalques
            Dim dicE As DictionaryEntry

            ' Add appends in hash-table enumeration order, which is not the draw order. That is
            ' why the order list is copied afterwards.
            For Each dicE In Me
                dst.Add(dicE.Key, CType(CType(dicE.Value, MyBMPCalque).Clone, MyBMPCalque))
            Next
            ' This replaces the order built by Add with a copy of the source's real draw order.
            dst.OrderDraw = OrderDraw.Clone

            Return dst
        End Function

        ''' <summary>
        ''' Efface tout les fichiers temporaires.
        ''' </summary>
        Public Sub EffaceImageTemporaires()
            Dim dicE As DictionaryEntry

            ' Deletes files on disk. Clones copy the path strings, so their files go too.
            For Each dicE In Me
                CType(dicE.Value, MyBMPCalque).EffaceImageTemporaires()
            Next
        End Sub

        ''' <summary>
        ''' Dispose toutes les images, etc...
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            Dim dicE As DictionaryEntry

            For Each dicE In Me
                CType(dicE.Value, MyBMPCalque).Dispose()
            Next

            Me.Clear()
        End Sub

        Private Sub onAddCalque()
            RaiseEvent AddCalque()
        End Sub

        Private Sub onRemoveCalque()
            RaiseEvent RemoveCalque()
        End Sub

        Protected Overrides Sub OnClearComplete()
            OrderDraw = New MyStringArray
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Représente un calque / fichier BMP
    ''' à mettre par dessus le plan/repère sur lequel on dessine.
    ''' </summary>
    <Serializable()> _
    Public Class MyBMPCalque
        Implements ICloneable
        Implements IDisposable


#Region "Declarations"

        ''' <summary>
        ''' Nom is the dictionary key, and MyBMPCalques.Add keeps the two equal.
        ''' </summary>
        Public Nom As String 'Le nom du calque (slice machine,etc et numéro)
        Public Label As String 'Le label du calque (c'est le nom du calque mais personalisé, après Nom)

        Public Fichier As String 'Le MyBMPCalque normal
        Public FichierGros As String 'Le MyBMPCalque Gros
        Public Thumb As Bitmap 'Le Thumb de taille 64x64 (à charger en mémoire du fichier normal)

        Public IsVisible As Boolean = True 'Le MyBMPCalque est visible ?
        Public IsMovable As Boolean = True 'Le MyBMPCalque est Movable (déplaçable indépendament)
        Public IsExpended As Boolean = False 'Le MyBMPCalque est Expanded (visible dans l'explorer)
        Public IsMemoryBMP As Boolean = False 'Le MyBMPCalque md'est pas dans un fichier mais dans la mémoire
        ''' <summary>
        ''' mBMP is used for drawing only when IsMemoryBMP is set. The layer owns it and releases it
        ''' in Dispose.
        ''' </summary>
        Public mBMP As Bitmap 'Le MyBMPCalque temporaire (synchrone avec le fichier)

        Public oB As IGraphItem 'Référence sur l'IGraphItem ParentObject

        Public mBack As New MyBackground
        Public RedrawChanged As Boolean = True



#End Region

#Region "Events"

        Public Event PropertyChanged(ByVal RedrawChanged As Boolean)

#End Region

#Region "Constructeurs"

        ''' <summary>
        ''' Constructeur.
        ''' </summary>
        Public Sub New()
            ' The background defaults to a vertical gradient between the tool window colours from
            ' the configuration.
            mBack.Interieur.Col1 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1
            mBack.Interieur.Col2 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC2
            mBack.Interieur.IsBack = True
            mBack.Interieur.IsDegrade = True
            mBack.Interieur.BackDegrade = IInterieur.TypeDegrade.Vertical
        End Sub

        ''' <summary>
        ''' Constructeur
        ''' </summary>
        Public Sub New(ByVal Movable As Boolean, ByVal oB As IGraphItem)
            Me.New()
            Me.IsMovable = Movable
            Me.oB = oB
        End Sub

#End Region

#Region "Propriétés"

        ''' <summary>
        ''' visibilité.
        ''' </summary>
        Public Property Visible() As Boolean
            Get
                Return IsVisible
            End Get
            Set(ByVal value As Boolean)
                ' The event is raised only on a real change, and it passes the current
                ' RedrawChanged field.
                If value <> IsVisible Then
                    IsVisible = value
                    RaiseEvent PropertyChanged(RedrawChanged)
                End If
            End Set
        End Property

#End Region

#Region "Proprietes"

        ''' <summary>
        ''' Montre la fenêtre des proprietes
        ''' </summary>
        Public Function SetProprietes() As Boolean
            ' On OK, the background and label are copied back and a redraw is always requested. On
            ' cancel, nothing changes and False is returned.
            Dim f As New DessinCalqueProprietes(Me)

            If f.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Me.mBack.GetProprietesFromBackground(f.mBack)
                Me.Label = f.LabelCalque.Text
                f.Close()
                f.Dispose()

                RaiseEvent PropertyChanged(True)

                Return True
            End If

            f.Dispose()
            Return False
        End Function

#End Region

#Region "Methods"

        ''' <summary>
        ''' Retourne le fichier du calque.
        ''' </summary>
        ''' <param name="Suffixe"></param>
        Public Sub SetFichier(ByVal Suffixe As String)
            ' An existing file is kept. Otherwise a new free temporary .bmp name is taken.
            If Not File.Exists(Fichier) Then
                Fichier = GetFreeFile("TEMP", Suffixe, "bmp")
            End If

            ' FichierGros is always derived again from Fichier, so the two names stay paired.
            FichierGros = GetGrosFilename()
        End Sub

        ''' <summary>
        ''' Retourne le fichier Gros du calque.
        ''' </summary>
        Private Function GetGrosFilename() As String
            ' Example: C:\tmp\calque3.bmp becomes C:\tmp\calque3Gros.bmp. The file name must
            ' contain a dot, or Substring throws.
            Dim fi As New System.IO.FileInfo(Fichier)

            Return System.IO.Path.Combine(fi.DirectoryName, fi.Name.Substring(0, fi.Name.LastIndexOf(".")) & "Gros" & fi.Extension)
        End Function

        ''' <summary>
        ''' Efface les images bmp temporaires crées par ces calques.
        ''' </summary>
        Public Sub EffaceImageTemporaires()
            ' File.Exists returns False for Nothing or missing paths, so unset paths are skipped.
            If File.Exists(Fichier) Then
                File.Delete(Fichier)
            End If
            If File.Exists(FichierGros) Then
                File.Delete(FichierGros)
            End If
        End Sub

        ''' <summary>
        ''' Dessin du calque BMP.
        ''' Récupère un BMP et le dessine (draw) au point Left,Top du plan, si les dimensions du BMP ne sont pas conformes 
        ''' à celles du IGraphItem, il seront adaptés (stretch).
        ''' </summary>
        ''' <param name="g">Objet Graphics du control qui dessine.</param>
        ''' <param name="L">Left du draw.</param>
        ''' <param name="T">Top du draw.</param>
        Public Overloads Sub DrawGROS(ByVal g As Graphics, ByVal L As Integer, ByVal T As Integer)
            If Not IsVisible Then Exit Sub

            ' An in-memory bitmap takes precedence over the file.
            If IsMemoryBMP And mBMP IsNot Nothing Then
                g.DrawImage(mBMP, L, T)
            ElseIf File.Exists(FichierGros) Then
                Dim BMP As Bitmap

                ' The file is loaded and disposed on every draw. GDI+ locks a file opened by
                ' FromFile until the Bitmap is disposed, so this leaves the file free between
                ' draws.
                BMP = Bitmap.FromFile(FichierGros)
                g.DrawImage(BMP, L, T)
                BMP.Dispose()
            End If
        End Sub
        ''' <summary>
        ''' Opacite is a percentage. It scales each pixel's alpha through the matrix cell at row 3,
        ''' column 3.
        ''' </summary>
        Public Overloads Sub DrawGROS(ByVal g As Graphics, ByVal L As Integer, ByVal T As Integer, ByVal Opacite As Integer)
            If Not IsVisible Then Exit Sub

            If IsMemoryBMP And mBMP IsNot Nothing Then
                Dim attr As ImageAttributes = New ImageAttributes()
                Dim cm As ColorMatrix = New ColorMatrix()
                Dim mat As Single(,)
                Dim rect As Rectangle
                Dim x, y As Short

                ' VB's / is floating division, so Opacite = 40 gives an alpha factor of 0.4, not
                ' 0. The other cells form the identity, so colours are left unchanged.
                mat = {{1, 0, 0, 0, 0},
                       {0, 1, 0, 0, 0},
                       {0, 0, 1, 0, 0},
                       {0, 0, 0, CSng(Opacite / 100), 0},
                       {0, 0, 0, 0, 1}}
                For x = 0 To 4
                    For y = 0 To 4
                        cm(x, y) = mat(x, y)
                    Next
                Next

                attr.SetColorMatrix(cm)
                ' The rectangle uses the bitmap's pixel size, so the image is drawn 1:1 in pixels.
                rect = New Rectangle(L, T, mBMP.Width, mBMP.Height)
                g.DrawImage(mBMP, rect, 0, 0, mBMP.Width, mBMP.Height, GraphicsUnit.Pixel, attr)
                ' Only the attributes are disposed here, because mBMP belongs to the layer.
                attr.Dispose()
            ElseIf File.Exists(FichierGros) Then
                Dim attr As ImageAttributes = New ImageAttributes()
                Dim BMP As Bitmap
                Dim cm As ColorMatrix = New ColorMatrix()
                Dim mat As Single(,)
                Dim rect As Rectangle
                Dim x, y As Short

                mat = {{1, 0, 0, 0, 0},
                       {0, 1, 0, 0, 0},
                       {0, 0, 1, 0, 0},
                       {0, 0, 0, CSng(Opacite / 100), 0},
                       {0, 0, 0, 0, 1}}
                For x = 0 To 4
                    For y = 0 To 4
                        cm(x, y) = mat(x, y)
                    Next
                Next

                attr.SetColorMatrix(cm)
                BMP = Bitmap.FromFile(FichierGros)
                rect = New Rectangle(L, T, BMP.Width, BMP.Height)
                g.DrawImage(BMP, rect, 0, 0, BMP.Width, BMP.Height, GraphicsUnit.Pixel, attr)
                BMP.Dispose()
                attr.Dispose()
            End If
        End Sub
        ''' <summary>
        ''' Dessin du calque BMP positionné sur les doigts au point Left,Top.
        ''' Récupère un BMP et le dessine (draw) au point Left,Top du plan, si les dimensions du BMP ne sont pas conformes 
        ''' à celles du IGraphItem, il seront adaptés (stretch).
        ''' </summary>
        ''' <param name="g">Objet Graphics du control qui dessine.</param>
        ''' <param name="L">Left du draw (relatif au point de base du sujet).</param>
        ''' <param name="T">Top du draw (relatif au point de base du sujet).</param>
        Public Sub Draw(ByVal g As Graphics, ByVal L As Integer, ByVal T As Integer)
            ' Same as DrawGROS, but it uses the normal-size file Fichier.
            If Not IsVisible Then Exit Sub

            If IsMemoryBMP And mBMP IsNot Nothing Then
                g.DrawImage(mBMP, L, T)
            ElseIf File.Exists(Fichier) Then
                Dim BMP As Bitmap

                BMP = BMP.FromFile(Fichier)
                g.DrawImage(BMP, L, T)
                BMP.Dispose()
            End If
        End Sub


        ''' <summary>
        ''' Clone.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Thumb and mBMP are deep-copied. The file paths and the oB reference are shared.
            ' IsExpended and RedrawChanged start at their defaults in the copy.
            Dim appel As New MyBMPCalque

            appel.Nom = Nom
            appel.Label = Label
            appel.mBack = mBack.Clone
            appel.Fichier = Fichier
            appel.FichierGros = FichierGros
            If Not Thumb Is Nothing Then appel.Thumb = CType(Thumb.Clone, Bitmap)
            appel.IsVisible = IsVisible
            appel.IsMovable = IsMovable
            appel.IsMemoryBMP = IsMemoryBMP
            If Not mBMP Is Nothing Then appel.mBMP = CType(mBMP.Clone, Bitmap)
            appel.oB = oB

            Return appel
        End Function

        ''' <summary>
        ''' Dispose
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            ' The temporary files are not deleted here; EffaceImageTemporaires does that.
            If Not Thumb Is Nothing Then Thumb.Dispose()
            If Not mBMP Is Nothing Then mBMP.Dispose()
        End Sub

#End Region

    End Class


End Namespace
