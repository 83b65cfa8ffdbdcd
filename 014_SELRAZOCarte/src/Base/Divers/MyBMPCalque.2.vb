' Manages one layer of an image split into tiles, where each tile's pixels sit in their own bitmap
' file whose path is kept in Fichier. IsFile is a parallel list of flags that says whether a tile
' holds real content. SetFichier sizes both lists to the tile count that MyBMPCalques.GetNbImages
' derives from oC.mWidth and oC.mHeight. EffaceImageTemporaires removes files and list entries
' together, so the two lists stay aligned by index. Draw paints one tile at its bounds from
' MyBMPCalques.GetBoundsImage, with alpha scaled by Opacite, and GetThumbnail paints all flagged
' tiles scaled into one bitmap.
Imports SELRAZO.Config
Imports SELRAZO.Config.Constantes
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Tableaux
Imports SELRAZO.Carte.Graphe.Outils
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization
Imports System.ComponentModel

Namespace Base.Divers


''' <summary>
''' Classe pour la gestion d'un calque d'un Tableau de Bit Map avec:
''' cache mémoire
''' taille illimité (la limite n'est pas gérée)
''' IsFile: Chaque image du calque peut être un fichier ou bien en mémoire
'''</summary>
'''
<Serializable()> Public Class MyBMPCalque
    Implements ICloneable
    Implements IDisposable
    Implements ISerializable
    Implements IBmpCalque

    Public mNom, mLabel As String
    ''' <summary>
    ''' One file path per tile, indexed from 0, kept the same length as IsFile by SetFichier and
    ''' EffaceImageTemporaires.
    ''' </summary>
    Public Fichier As New ArrayList
    ''' <summary>
    ''' Per-tile flag; Draw and GetThumbnail skip a tile whose flag is False even when its file
    ''' exists, and SetFichier adds each new tile as False.
    ''' </summary>
    Public IsFile As New MyBooleanArray
    Public mThumb As Bitmap
    Public mIsVisible As Boolean = True
    Public IsMovable As Boolean = True
    Public mIsExpended As Boolean = False
    Public mOpacite As Integer = 100
    Public moB As Object
    Public mBack As MyPathBackground = New MyPathBackground(False)
    Public mRedrawChanged As Boolean = True
    Public mHandled As Boolean = False
    Event PropertyChanged(ByVal RedrawChanged As Boolean) Implements IBmpCalque.PropertyChanged

#Region "Constructeur"
    ''' <summary>
    ''' Gives the layer background a vertical gradient between the two tool-window colours from the
    ''' general configuration.
    ''' </summary>
    Sub New()
        mBack.Back.Col1 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1
        mBack.Back.Col2 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC2
        mBack.Back.IsBack = True
        mBack.Back.IsDegrade = True
        mBack.Back.BackDegrade = IBack.TypeDegrade.DegradeV
    End Sub

    Sub New(ByVal Movable As Boolean, ByVal oB As Object)
        Me.New()
        IsMovable = Movable
        Me.oB = oB
    End Sub

    <DefaultValue(True)> _
    Property Visible As Boolean Implements IBmpCalque.Visible
        Get
            Return Me.IsVisible
        End Get
        Set(ByVal Value As Boolean)
            ' Returns early when the value is unchanged, so PropertyChanged is raised only on a
            ' real change, carrying the RedrawChanged flag; the IsVisible property sets the same
            ' field without raising any event.
            If Value = Me.IsVisible Then Exit Property
            Me.IsVisible = Value
            RaiseEvent PropertyChanged(Me.RedrawChanged)

        End Set
    End Property
    Property Label As String Implements IBmpCalque.Label
        Get
            Return Me.mLabel
        End Get
        Set(ByVal Value As String)
            Me.mLabel = Value
        End Set
    End Property
    Property Nom As String Implements IBmpCalque.Nom
        Get
            Return Me.mNom
        End Get
        Set(ByVal Value As String)
            Me.mNom = Value
        End Set
    End Property
    <DefaultValue(100)> _
    Property Opacite As Integer Implements IBmpCalque.Opacite
        Get
            Return Me.mOpacite
        End Get
        Set(ByVal Value As Integer)
            Me.mOpacite = Value
        End Set
    End Property
    Property Back As MyPathBackground Implements IBmpCalque.Back
        Get
            Return Me.mBack
        End Get
        Set(ByVal Value As MyPathBackground)
            Me.mBack = Value
        End Set
    End Property
    <DefaultValue(True)> _
    Property RedrawChanged As Boolean Implements IBmpCalque.RedrawChanged
        Get
            Return Me.mRedrawChanged
        End Get
        Set(ByVal Value As Boolean)
            Me.mRedrawChanged = Value
        End Set
    End Property
    <DefaultValue(True)> _
    Property IsVisible As Boolean Implements IBmpCalque.IsVisible
        Get
            Return Me.mIsVisible
        End Get
        Set(ByVal Value As Boolean)
            Me.mIsVisible = Value
        End Set
    End Property
    Property IsExpended As Boolean Implements IBmpCalque.IsExpended
        Get
            Return Me.mIsExpended
        End Get
        Set(ByVal Value As Boolean)
            Me.mIsExpended = Value
        End Set
    End Property
    Property Thumb As Bitmap
        Get
            Return Me.mThumb
        End Get
        Set(ByVal Value As Bitmap)
            Me.mThumb = Value
        End Set
    End Property
    <DefaultValue(0)> _
    Property Handled As Boolean
        Get
            Return Me.mHandled
        End Get
        Set(ByVal Value As Boolean)
            Me.mHandled = Value
        End Set
    End Property
    <Browsable(False)> _
    Property oB As Object Implements IBmpCalque.oB
        Get
            Return Me.moB
        End Get
        Set(ByVal value As Object)
            Me.moB = value
        End Set
    End Property
#End Region
#Region "Options"

    ''' <summary>
    ''' Opens the properties dialog on this layer. On OK it copies the dialog's background, label
    ''' and opacity back, raises PropertyChanged(True) and returns True; otherwise it returns False
    ''' with nothing changed.
    ''' </summary>
    Public Function SetProprietes() As Boolean
        Dim f As New Formes.Dessin.Calques.DessinCalqueProprietes(Me)

        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
            mBack.GetProprietesFromBackground(f.mBack)
            Me.Label = f.LabelCalque.Text
            Me.Opacite = f.Opacite.Value
            f.Close()
            f.Dispose()
            RaiseEvent PropertyChanged(True)
            Return True
        End If
        f.Dispose()
        Return False
    End Function
#End Region
#Region "Gestion des fichiers bitmaps"
    ''' <summary>
    ''' For each tile index below the tile count, either repairs an existing slot or appends a new
    ''' path with a 1x1 placeholder bitmap saved there; for example Suffixe "L2" and i 7 ask
    ''' GetFreeFile for a TEMP name starting "L2_007_" with extension bmp.
    ''' </summary>
    Public Sub SetFichier(ByVal Suffixe As String)
        Dim NBImages As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight), i As Integer, b As Bitmap, s As String, k As Integer
        For i = 0 To NBImages - 1
            If Fichier.Count > i Then
                ' An existing slot whose file is gone gets a new free name only; no file is
                ' written for it and its IsFile flag keeps its old value.
                If Not IO.File.Exists(Fichier(i)) Then Fichier(i) = GetFreeFile("TEMP", Suffixe & "_" & Format(i, "000") & "_", "bmp")
            Else
                s = GetFreeFile("TEMP", Suffixe & "_" & Format(i, "000") & "_", "bmp")
                Fichier.Add(s)
                b = New Bitmap(1, 1)
                b.Save(s)
                b.Dispose()
                IsFile.Add(False)
            End If
        Next
        ' Trims entries beyond the tile count, going backwards so each removal leaves lower
        ' indices in place; with 6 entries and 4 tiles, index 5 and then index 4 are deleted.
        For k = Fichier.Count - 1 To NBImages Step -1
            EffaceImageTemporaires(k)
        Next

    End Sub

    ''' <summary>
    ''' Walks from the last index down to 0 so a removal never shifts an entry still to be visited;
    ''' afterwards both lists are empty.
    ''' </summary>
    Public Sub EffaceImageTemporaires()
        For i As Integer = Fichier.Count - 1 To 0 Step -1
            EffaceImageTemporaires(i)
        Next
    End Sub
    ''' <summary>
    ''' Deletes the file if present and removes index i from Fichier and IsFile together; an index
    ''' at or past Count does nothing.
    ''' </summary>
    Public Sub EffaceImageTemporaires(ByVal i As Integer)
        If Fichier.Count > i Then
            If IO.File.Exists(Fichier(i)) Then IO.File.Delete(Fichier(i))
            Fichier.RemoveAt(i)
            CType(IsFile, ArrayList).RemoveAt(i)
        End If
    End Sub

    ''' <summary>
    ''' Deletes only the file on disk; the path and flag stay, and Draw and GetThumbnail then skip
    ''' the tile through their File.Exists check.
    ''' </summary>
    Public Sub DeleteFichier(ByVal i As Integer)
        If Fichier.Count > i Then
            If IO.File.Exists(Fichier(i)) Then IO.File.Delete(Fichier(i))
        End If
    End Sub
#End Region
#Region "Dessin"

    '   Dessine l'Arrière plan de calque 
    Public Function GetThumbnail(ByVal Width As Integer, ByVal Height As Integer) As Bitmap
        ' The larger of the two scale factors is used, so the result covers at least Width by
        ' Height; with tiles spanning 1000x500 and a request of 100x100, ratioX is 0.1, ratioY 0.2
        ' and the bitmap is 200x100.
        Dim ratioX As Double = Width / oC.mWidth
        Dim ratioY As Double = Height / oC.mHeight
        Dim Ratio As Double = Math.Max(ratioX, ratioY)
        Dim b As New Bitmap(CInt(oC.mWidth * Ratio), CInt(oC.mHeight * Ratio)), G As Graphics = Graphics.FromImage(b), BMP As Bitmap, RDest As Rectangle, RSrc As Rectangle, i As Integer

        G.Clear(Color.White)

        For i = 0 To Fichier.Count - 1
            If IsFile(i) AndAlso IO.File.Exists(Fichier(i)) Then
                ' Tile numbers given to GetBoundsImage are 1-based; the source rectangle is then
                ' moved to the origin because each file holds only its own tile.
                RSrc = MyBMPCalques.GetBoundsImage(i + 1, oC.mWidth, oC.mHeight)
                RDest = New Rectangle(CInt(RSrc.X * Ratio), CInt(RSrc.Y * Ratio), CInt(RSrc.Width * Ratio), CInt(RSrc.Height * Ratio))
                RSrc = New Rectangle(0, 0, RSrc.Width, RSrc.Height)
                BMP = Image.FromFile(Fichier(i))
                G.DrawImage(BMP, RDest, RSrc, GraphicsUnit.Pixel)
                BMP.Dispose()
            End If
        Next
        G.Dispose()
        Return b
    End Function
    Public Sub Draw(ByVal g As Graphics, ByVal NumFile As Integer, ByVal L As Integer, ByVal T As Integer)
        If IsVisible Then
            ' A tile is drawn only when the layer is visible, the index is in range, the tile is
            ' flagged and its file exists; at full opacity the image is drawn unscaled at its
            ' bounds plus L and T.
            If NumFile < Fichier.Count AndAlso IsFile(NumFile) AndAlso IO.File.Exists(Fichier(NumFile)) Then
                If Opacite = 100 Then
                    Dim R As Rectangle = MyBMPCalques.GetBoundsImage(NumFile + 1, oC.mWidth, oC.mHeight)
                    Dim BMP As Bitmap = Image.FromFile(Fichier(NumFile))
                    g.DrawImage(BMP, R.X + L, R.Y + T)
                    BMP.Dispose()
                Else
                    Draw(g, NumFile, L, T, Opacite)
                End If
            End If
        End If

    End Sub
    '   Dessine l'Arrière plan de calque doté d'une opacité
    Public Sub Draw(ByVal g As Graphics, ByVal NumFile As Integer, ByVal L As Integer, ByVal T As Integer, ByVal Opacite As Integer)


        ' Unlike the four-argument Draw, this overload makes none of the visibility, range or file
        ' checks, so callers must make them first.
        Dim recSource As Rectangle = MyBMPCalques.GetBoundsImage(NumFile + 1, oC.mWidth, oC.mHeight)

        ' Make an ImageAttributes object and set its color matrix.
        Dim image_attr As New Imaging.ImageAttributes()
        Dim color_matrix As New Imaging.ColorMatrix()
        ' Opacity 0 to 100 becomes the alpha factor in the matrix; 40 gives 0.4, so each pixel's
        ' alpha is multiplied by 0.4 while red, green and blue pass through unchanged.
        Dim value As Single = CSng(Opacite / 100)

        ' La matrice de couleurs à partir du style VBdotNet MSDN
        Dim mtrx_value(,) As Single = {{1, 0, 0, 0, 0}, _
                                       {0, 1, 0, 0, 0}, _
                                       {0, 0, 1, 0, 0}, _
                                       {0, 0, 0, value, 0}, _
                                       {0, 0, 0, 0, 1}}
        For y As Short = 0 To 4
            For x As Short = 0 To 4
                color_matrix(y, x) = mtrx_value(y, x)
            Next x
        Next y

        image_attr.SetColorMatrix(color_matrix)


        Dim Bmp As Bitmap = Image.FromFile(Fichier(NumFile))

        ' The destination uses the bitmap's own size, so the tile is placed at its bounds plus L
        ' and T without scaling.
        Dim R As New Rectangle(recSource.X + L, recSource.Y + T, Bmp.Width, Bmp.Height)
        g.DrawImage(Bmp, R, 0, 0, Bmp.Width, Bmp.Height, GraphicsUnit.Pixel, image_attr)
        Bmp.Dispose()

        image_attr.Dispose()

    End Sub
#End Region
#Region "Clone/Dispose"

    ''' <summary>
    ''' Copies the settings but not Fichier or IsFile, so the clone starts with no tiles; background
    ''' and thumbnail are cloned, while moB and oC are shared.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim C As New MyBMPCalque
        C.mNom = Me.mNom
        C.mLabel = Me.mLabel
        C.mOpacite = Me.mOpacite
        C.mBack = Me.mBack.Clone
        If Not Me.mThumb Is Nothing Then C.mThumb = Me.mThumb.Clone
        C.mIsVisible = Me.mIsVisible
        C.IsMovable = Me.IsMovable
        C.moB = Me.moB
        C.oC = Me.oC
        Return C
    End Function

    ''' <summary>
    ''' Same as Clone but also copies both lists, so the two layers list the same files on disk, and
    ''' disposing either one deletes files the other still names.
    ''' </summary>
    Public Function CloneWithFiles() As MyBMPCalque
        Dim C As New MyBMPCalque
        C.mNom = Me.mNom
        C.mLabel = Me.mLabel
        C.mOpacite = Me.mOpacite
        C.mBack = Me.mBack.Clone
        C.Fichier = Me.Fichier.Clone
        C.IsFile = Me.IsFile.Clone
        If Not Me.mThumb Is Nothing Then C.mThumb = Me.mThumb.Clone
        C.mIsVisible = Me.mIsVisible
        C.IsMovable = Me.IsMovable
        C.moB = Me.moB
        C.oC = Me.oC
        Return C
    End Function
    ''' <summary>
    ''' Disposes the thumbnail, then deletes every tile file and empties both lists.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not mThumb Is Nothing Then mThumb.Dispose()
        EffaceImageTemporaires()
    End Sub
#End Region
#Region "serialisation"
    ' Il y a obligatoirement un constructeur qui déserialise
    ' Ce constructeur doit prendre deux paramètres qui seront passés par l'objet serializer
    Protected Sub New(ByVal info As SerializationInfo, _
        ByVal context As StreamingContext)
        ' The default constructor runs first, so the background gradient defaults exist before
        ' MySerialiseur.SetValues applies the values in info.
        Me.New()
        SELRAZO.Carte.Serialisation.MySerialiseur.SetValues(Me, info)
    End Sub

    ' Seule méthode de la seule interface ISerializable
    ' Cette méthode prend deux paramètres qui seront passés par l'objet serializer
    Public Sub GetObjectData(ByVal info As SerializationInfo, _
          ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        SELRAZO.Carte.Serialisation.MySerialiseur.GetValues(Me, info)
    End Sub
#End Region

End Class
End Namespace
