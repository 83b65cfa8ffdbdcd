' Keeps one raster layer of a map whose picture is split into tile bitmaps stored as temporary
' files. Each tile has a path in Fichier and a matching flag in IsFile. SetFichier sizes both
' lists to the tile count that MyBMPCalques.GetNbImages gives for the size of the map in oC. Draw
' paints one tile at the bounds that MyBMPCalques.GetBoundsImage gives it, applying opacity
' through a colour matrix, and GetThumbnail scales every flagged tile into one image. Clone copies
' settings only, CloneWithFiles also duplicates the tile files, and Dispose deletes them.
#Region "Imports"

Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config

Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Xml.XPath
Imports System.IO
Imports System.Windows.Forms
Imports Selrazo.Carte.Serialisation
Imports Selrazo.Carte.Formes.Dessin.Calques
Imports System.Runtime.Serialization

#End Region

Namespace Base.Divers

    ''' <summary>
    ''' Contient les parametres d'un objet cartographique
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> <VBA(False)> Partial Public Class MyBMPCalque
        Implements System.ICloneable, IDisposable, ISerializable, Utilities.Tableaux.IBmpCalque

#Region "propriétés de classe"
        Public mNom As String
        ''' <summary>
        ''' Map whose mWidth and mHeight set the tile count and the tile bounds; SetFichier,
        ''' GetThumbnail and both Draw overloads read it, so it must be set before any of them runs.
        ''' </summary>
        Public oC As MyCartes
        Public mLabel As String
        ''' <summary>
        ''' Path of each tile's temporary bitmap, indexed by tile number from 0; it keeps the same
        ''' length as IsFile, and entries are always removed from both lists together.
        ''' </summary>
        Public Fichier As New ArrayList
        ''' <summary>
        ''' True for a tile whose file holds content to draw; Draw and GetThumbnail skip a tile
        ''' flagged False even when its file exists.
        ''' </summary>
        Public IsFile As New MyBooleanArray
        Public mThumb As System.Drawing.Bitmap
        Public mIsVisible As Boolean = True
        Public mIsMovable As Boolean = True ' L'objet est deplacable
        Public mIsExpended As Boolean = False ' le groupe d'objet est deplié afficher ces sous objets'
        ''' <summary>
        ''' Percentage from 0 to 100; at 100 tiles are drawn directly, and any other value goes
        ''' through the colour matrix in the second Draw overload.
        ''' </summary>
        Public mOpacite As Integer = 100
        Public moB As Object
        Public mBack As MyBackground = New MyBackground(False)
        Public mRedrawChanged As Boolean = True
        Public mHandled As Boolean = False ' le calque est traité
#End Region

#Region "proprietes IbmpCalque"
        Public Event PropertyChanged As Utilities.Tableaux.IBmpCalque.PropertyChangedEventHandler Implements Utilities.Tableaux.IBmpCalque.PropertyChanged

        ''' <summary>
        ''' Gives the layer background a horizontal gradient between the two tool-window colours
        ''' from the configuration; the other constructors and the serialization constructor all
        ''' start here.
        ''' </summary>
        Sub New()

            mBack.Interieur.Col1 = Déclarations.CONFIG.GENERAL.ToolWindowsC1
            mBack.Interieur.Col2 = Déclarations.CONFIG.GENERAL.ToolWindowsC2
            mBack.Interieur.IsBack = True
            mBack.Interieur.IsDegrade = True
            mBack.Interieur.BackDegrade = IInterieur.TypeDegrade.Horizontal
        End Sub

        Sub New(Movable As Boolean, oB As Object)
            Me.New
            mIsMovable = Movable
            Me.oB = oB
        End Sub

        Sub New(Movable As Boolean, oB As Object, Opacite As Integer)
            Me.New
            mIsMovable = Movable
            Me.oB = oB
            Me.mOpacite = Opacite
        End Sub
        Property Visible As Boolean Implements Utilities.Tableaux.IBmpCalque.Visible
            Get
                Visible = IsVisible
            End Get
            Set(Value As Boolean)
                ' Only a real change raises PropertyChanged, and the event carries the current
                ' RedrawChanged value rather than a constant.
                If Value <> IsVisible Then
                    IsVisible = Value
                    RaiseEvent PropertyChanged(RedrawChanged)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Le calque est deplacable ou non
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property IsMovable() As Boolean
            Get
                Return mIsMovable
            End Get
            Set(ByVal Value As Boolean)
                mIsMovable = Value
            End Set
        End Property

        ''' <summary>
        ''' Le label servant de reference utilisateur
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property Label As String Implements Utilities.Tableaux.IBmpCalque.Label
            Get
                Return mLabel
            End Get
            Set(ByVal value As String)
                mLabel = value
            End Set
        End Property
        ''' <summary>
        ''' Le nom du calque, servant de reference interne objet
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property Nom As String Implements Utilities.Tableaux.IBmpCalque.Nom
            Get
                Return mNom
            End Get
            Set(ByVal value As String)
                mNom = value
            End Set
        End Property
        ''' <summary>
        ''' L'opacite de 0 à 100 %
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property Opacite As Integer Implements Utilities.Tableaux.IBmpCalque.Opacite
            Get
                Return mOpacite
            End Get
            Set(ByVal value As Integer)
                mOpacite = value
            End Set
        End Property
        ''' <summary>
        ''' Background de l'objet de taille12x32 ( pour pouvoir utiliser la vignette
        ''' dans les listes deroulantes)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property Back As MyBackground Implements Utilities.Tableaux.IBmpCalque.Back
            Get
                Return mBack
            End Get
            Set(ByVal value As MyBackground)
                mBack = value
            End Set
        End Property
        ''' <summary>
        ''' represente si le calque doit etre redessiner
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property RedrawChanged() As Boolean Implements Utilities.Tableaux.IBmpCalque.RedrawChanged
            Get
                Return mRedrawChanged
            End Get
            Set(ByVal value As Boolean)
                mRedrawChanged = value
            End Set
        End Property
        ''' <summary>
        ''' Represente si le calque est visible ou nom
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property IsVisible As Boolean Implements Utilities.Tableaux.IBmpCalque.IsVisible
            Get
                Return mIsVisible
            End Get
            Set(ByVal value As Boolean)
                mIsVisible = value
            End Set
        End Property
        ''' <summary>
        ''' Represente la table des calques est depliee ou non
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property IsExpended As Boolean Implements Utilities.Tableaux.IBmpCalque.IsExpended
            Get
                Return mIsExpended
            End Get
            Set(ByVal value As Boolean)
                mIsExpended = value
            End Set
        End Property
        ''' <summary>
        ''' vignette miniature de la carte
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Property Thumb As System.Drawing.Bitmap Implements Utilities.Tableaux.IBmpCalque.Thumb
            Get
                Return mThumb
            End Get
            Set(ByVal value As System.Drawing.Bitmap)
                mThumb = value
            End Set
        End Property
        ' représente si le calque est traité
        Property Handled() As Boolean Implements Utilities.Tableaux.IBmpCalque.Handled
            Get
                Return mHandled
            End Get
            Set(ByVal value As Boolean)
                mHandled = value
            End Set
        End Property
        Property oB As Object Implements Utilities.Tableaux.IBmpCalque.oB
            Get
                Return moB
            End Get
            Set(value As Object)
                Me.moB = value
            End Set
        End Property

#End Region

#Region "Methodes"

        ''' <summary>
        ''' Opens the properties dialog on this layer; on OK it copies back the background, label
        ''' and opacity, raises PropertyChanged with True and returns True, while Cancel leaves the
        ''' layer untouched and returns False.
        ''' </summary>
        Public Function SetProprietes() As Boolean Implements Utilities.Tableaux.IBmpCalque.SetProprietes
            ' Dessin
            Dim F As New DessinCalqueProprietes(Me)
            If F.ShowDialog() = DialogResult.OK Then
                Me.mBack.GetProprietesFromBackground(F.mBack)
                Me.Label = F.LabelCalque.Text
                Me.Opacite = F.Opacite.Value

                F.Close()
                F.Dispose()
                RaiseEvent PropertyChanged(True)
                Return True
            End If
            F.Dispose()
            Return False
        End Function
        ''' <summary>
        ''' Cree le fichier temporaire contenant l'image
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SetFichier(Suffixe As String)
            ' Tile count for the map size; the lists below are grown or trimmed to exactly this
            ' many entries.
            Dim NbImages As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
            Dim s As String, b As Bitmap
            For i As Integer = 0 To NbImages - 1
                ' An existing entry keeps its path unless its file has vanished, in which case
                ' only a new name is taken; no file is written for it and its IsFile flag is kept.
                If Fichier.Count > i Then
                    'Surcharge'
                    If Not File.Exists(Fichier(i)) Then Fichier(i) = GetFreeFile("TEMP", Suffixe & "_" & Format(i, "000") & "_", "bmp")
                Else
                    ' A new tile gets a fresh name and a 1x1 placeholder bitmap so its file exists
                    ' at once, with IsFile False until real content is written.
                    s = GetFreeFile("TEMP", Suffixe & "_" & Format(i, "000") & "_", "bmp")
                    Fichier.Add(s)
                    b = New Bitmap(1, 1)
                    b.Save(s)
                    b.Dispose()
                    Me.IsFile.Add(False)
                End If
            Next
            ' Surplus tiles are removed from the end backwards so that each RemoveAt leaves lower
            ' indices unchanged; for example, 6 entries with 4 tiles removes index 5 and then
            ' index 4.
            For k As Integer = Fichier.Count - 1 To NbImages Step -1
                Me.EffaceImageTemporaires(k)
            Next
        End Sub

        ''' <summary>
        ''' Efface l'ensemble des fichiers temporaires
        ''' </summary>
        ''' <remarks></remarks>
        Sub EffaceImageTemporaires()
            ' Going from the last index down keeps each remaining index valid while entries are
            ' removed, and it leaves both lists empty.
            For i As Integer = Fichier.Count - 1 To 0 Step -1
                Me.EffaceImageTemporaires(i)
            Next
        End Sub
        ''' <summary>
        ''' Supprimer un fichier temporaire
        ''' </summary>
        ''' <remarks></remarks>
        Sub EffaceImageTemporaires(i As Integer)
            ' An index past the end is ignored; otherwise the file is deleted and the entry is
            ' removed from Fichier and IsFile together, which shifts later tiles down by one.
            If Fichier.Count > i Then
                If File.Exists(Fichier(i)) Then
                    File.Delete(Fichier(i))
                End If
                Fichier.RemoveAt(i)
                IsFile.RemoveAt(i)
            End If
        End Sub
        ''' <summary>
        ''' Deletes only the file; the path and its IsFile flag stay in the lists, so a later
        ''' SetFichier gives that entry a new name because the file no longer exists.
        ''' </summary>
        Sub DeleteFichier(i As Integer)
            If Fichier.Count > i Then
                If File.Exists(Fichier(i)) Then
                    File.Delete(Fichier(i))
                End If
            End If
        End Sub
        ''' <summary>
        ''' Puisque cette couche de calque s'etend sur plusieurs images il 
        ''' faut redimentionner l'ensemble pour pouvoir mettre une miniature.
        ''' </summary>
        ''' <param name="Width"></param>
        ''' <param name="Height"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetThumbnail(ByVal Width As Integer, Height As Integer) As Bitmap
            Dim ThumbW As Integer = oC.mWidth, ThumbH As Integer = oC.mHeight
            Dim TW As Single = Width / ThumbW
            Dim TH As Single = Height / ThumbH
            Dim T As Single
            ' The larger scale factor is used so that the result keeps the map's aspect ratio and
            ' is at least Width by Height; a 2000x1000 map asked for 100x100 gives TW 0.05, TH
            ' 0.1, T 0.1 and a 200x100 bitmap.
            T = Math.Max(TW, TH)
            Dim I As New Bitmap(CInt(ThumbW * T), CInt(ThumbH * T))
            Dim gT As Graphics = Graphics.FromImage(I)
            ' Areas of tiles that are not flagged, or whose file is missing, stay white.
            gT.Clear(Color.White)
            For i2 As Integer = 0 To Fichier.Count - 1
                If IsFile(i2) AndAlso File.Exists(Fichier(i2)) Then
                    Dim BDF = MyBMPCalques.GetBoundsImage(i2 + 1, oC.mWidth, oC.mHeight)
                    ' The tile bounds are scaled by T for the destination, while the source
                    ' rectangle is the whole tile taken from its own origin.
                    Dim Cadre As New Rectangle(CInt(BDF.X * T), CInt(BDF.Y * T), CInt(BDF.Width * T), CInt(BDF.Height * T))
                    BDF = New Rectangle(0, 0, BDF.Width, BDF.Height)
                    ' Bitmap.FromFile keeps the file locked until the image is disposed, so each
                    ' tile is released straight after it is drawn.
                    Dim img As Bitmap = Bitmap.FromFile((Fichier(i2)))
                    gT.DrawImage(img, Cadre, BDF, GraphicsUnit.Pixel)
                    img.Dispose()
                End If
            Next
            gT.Dispose()
            GetThumbnail = I
        End Function

        ''' <summary>
        ''' Draws one tile, by 0-based index, at its bounds shifted by L and T; GetBoundsImage takes
        ''' the index plus one. Nothing is drawn when the layer is hidden, the index is out of
        ''' range, the tile is not flagged or its file is gone.
        ''' </summary>
        Public Sub Draw(g As Graphics, NumFile As Int32, L As Integer, T As Integer)
            If IsVisible AndAlso NumFile < Fichier.Count AndAlso IsFile(NumFile) AndAlso File.Exists(Fichier(NumFile)) Then
                If Opacite = 100 Then


                    Dim BD = MyBMPCalques.GetBoundsImage(NumFile + 1, oC.mWidth, oC.mHeight)
                    Dim img As Bitmap = Bitmap.FromFile((Fichier(NumFile)))
                    g.DrawImage(img, BD.X + L, BD.Y + T)
                    img.Dispose()
                Else
                    ' Any opacity other than 100 goes through the colour-matrix overload, which
                    ' does not repeat these checks.
                    Draw(g, NumFile, L, T, Opacite)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Dessine le contenu d'un fichier file sur le Graphics
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Draw(g As Graphics, NumFile As Int32, L As Integer, T As Integer, Opacite As Integer)
            Dim BD = MyBMPCalques.GetBoundsImage(NumFile + 1, oC.mWidth, oC.mHeight)
            Dim ImgAttr As New ImageAttributes()
            Dim cm As New ColorMatrix
            ' Identity matrix except the alpha row, which scales each pixel's alpha by
            ' Opacite/100; at 40 an opaque pixel's alpha of 255 becomes 102.
            Dim ComponentMatrix = New Single(4, 4) {{1.0F, 0, 0, 0, 0}, _
                                                     {0, 1.0F, 0, 0, 0}, _
                                                     {0, 0, 1.0F, 0, 0}, _
                                                     {0, 0, 0, CSng(Opacite / 100), 0}, _
                                                     {0, 0, 0, 0, 1}}

            For i As Int16 = 0 To 4
                For j As Int16 = 0 To 4
                    cm(i, j) = ComponentMatrix(i, j)
                Next
            Next
            ImgAttr.SetColorMatrix(cm)

            Dim img As Bitmap = Bitmap.FromFile((Fichier(NumFile)))
            ' The destination rectangle has the image's own size, so the tile is drawn unscaled.
            Dim df As New Rectangle(BD.X + L, BD.Y + T, img.Width, img.Height)
            g.DrawImage(img, df, 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, ImgAttr)
            img.Dispose()
            ImgAttr.Dispose()
        End Sub
        ''' <summary>
        ''' Reprend l'ensemble des informations de la classe-
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Copies the settings only: the clone starts with empty Fichier and IsFile lists, so
            ' it has no tiles, and mIsExpended, mRedrawChanged and mHandled keep their defaults.
            ' The background and thumbnail are cloned, while oB and oC are shared with this layer.
            Clone = New MyBMPCalque
            CType(Clone, MyBMPCalque).mNom = mNom
            CType(Clone, MyBMPCalque).mLabel = mLabel
            CType(Clone, MyBMPCalque).mOpacite = mOpacite

            CType(Clone, MyBMPCalque).mBack = mBack.Clone
            If mThumb IsNot Nothing Then CType(Clone, MyBMPCalque).mThumb = CType(mThumb.Clone, System.Drawing.Bitmap)
            CType(Clone, MyBMPCalque).mIsVisible = mIsVisible
            CType(Clone, MyBMPCalque).IsMovable = mIsMovable

            CType(Clone, MyBMPCalque).moB = moB
            CType(Clone, MyBMPCalque).oC = oC
        End Function
        ''' <summary>
        ''' Reprend l'ensemble des informations de la classe-
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CloneWithFiles() As MyBMPCalque
            ' Each tile file is copied under a new name, so disposing either layer leaves the other's
            ' files in place.
            CloneWithFiles = New MyBMPCalque
            CloneWithFiles.mNom = mNom
            CloneWithFiles.mLabel = mLabel
            CloneWithFiles.mOpacite = mOpacite

            CloneWithFiles.mBack = mBack.Clone
            CloneWithFiles.Fichier = New ArrayList
            For i As Integer = 0 To Fichier.Count - 1
                ' New names carry no suffix; an entry whose source file is missing still gets a
                ' name in the copy, but no file is written for it.
                Dim fic As String = GetFreeFile("TEMP", Format(i, "000") & "_", "bmp")
                If File.Exists(Fichier(i)) Then File.Copy(Fichier(i), fic, True)
                CloneWithFiles.Fichier.Add(fic)
            Next
            CloneWithFiles.IsFile = IsFile.Clone
            If mThumb IsNot Nothing Then CloneWithFiles.mThumb = CType(mThumb.Clone, System.Drawing.Bitmap)
            CloneWithFiles.mIsVisible = mIsVisible
            CloneWithFiles.IsMovable = mIsMovable

            CloneWithFiles.moB = moB
            CloneWithFiles.oC = oC
        End Function


        ''' <summary>
        ''' Deleting the temporary files also empties Fichier and IsFile; a layer made by Clone has
        ''' no tile files, so disposing either one leaves the other's tiles alone.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            If mThumb IsNot Nothing Then mThumb.Dispose()
            Me.EffaceImageTemporaires()
        End Sub
        ''' <summary>
        ''' Runs the parameterless constructor first so the background has its default gradient
        ''' before MySerialiseur applies the stored values.
        ''' </summary>
        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            Me.New()
            MySerialiseur.SetValues(Me, info)
        End Sub

        Public Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info)
        End Sub
#End Region

    End Class

End Namespace
