' Implements a map bitmap layer whose image is split into tiles, each kept as a temporary BMP file
' whose path sits in Fichier, with a matching IsFile flag telling whether that tile holds content.
' SetFichier sizes the tile list to the count MyBMPCalques.GetNbImages gives for oC's width and
' height. Draw and GetThumbnail load tiles from disk on demand and place them with
' MyBMPCalques.GetBoundsImage, which takes a 1-based tile number. oC must be assigned before those
' calls, because each reads oC.mWidth and oC.mHeight. Dispose deletes the tile files, and
' serialization is handed to MySerialiseur.
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Formes.Dessin.Calques
Imports Selrazo.Carte.Serialisation
Imports Selrazo.Utilities.Tableaux
Imports Selrazo.Utilities.Dessin
Imports System.Runtime.Serialization
Imports System.IO
Imports System.Drawing.Imaging
Imports Selrazo.Config

Imports Selrazo.Windows.Forms

Namespace Couches.Traces
    <Serializable()> _
<VBA(False)> Public Class MyBMPCalque

        Implements ICloneable
        Implements IDisposable
        Implements ISerializable
        Implements IBmpCalque


        Public mNom, mLabel As String
        ''' <summary>
        ''' Temporary file paths, one per tile, kept index-aligned with IsFile;
        ''' EffaceImageTemporaires removes an entry from both lists together so the two stay the
        ''' same length.
        ''' </summary>
        Public Fichier As New ArrayList
        ''' <summary>
        ''' A False entry makes Draw and GetThumbnail skip the tile; tiles created by SetFichier
        ''' start False.
        ''' </summary>
        Public IsFile As New MyBooleanArray
        Public mThumb As Bitmap
        Public mIsVisible As Boolean = True
        Public IsMovable As Boolean = True
        Public mIsExpended As Boolean = False
        Public mOpacite As Integer = 100
        Public moB As Object
        ''' <summary>
        ''' Neither constructor sets this, so a caller must assign it before SetFichier,
        ''' GetThumbnail or Draw dereference its dimensions.
        ''' </summary>
        Public oC As MyCarteGPS
        Public mBack As New Selrazo.Utilities.Dessin.MyBackground(False)
        Public Event PropertyChanged(ByVal RedrawChanged As Boolean) Implements IBmpCalque.PropertyChanged
        ''' <summary>
        ''' Passed as the event argument when Visible changes, letting the owner decide whether to
        ''' redraw.
        ''' </summary>
        Public mRedrawChanged As Boolean = True
        Public mHandled As Boolean = False


        Public Sub New()
            ' The default background is a horizontal gradient between the two configured
            ' tool-window colours.
            mBack.Interieur.Col1 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1
            mBack.Interieur.Col2 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC2
            mBack.Interieur.IsBack = True
            mBack.Interieur.IsDegrade = True
            mBack.Interieur.BackDegrade = IInterieur.TypeDegrade.Horizontal
        End Sub

        Public Sub New(ByVal Movable As Boolean, ByVal oB As Object)
            Me.New()
            Me.IsMovable = Movable
            ' Goes through the oB property setter, so the value lands in moB.
            Me.oB = oB
        End Sub

        Public Property Label() As String Implements IBmpCalque.Label
            Get
                Return mLabel
            End Get
            Set(ByVal Value As String)
                mLabel = Value
            End Set
        End Property

        Public Property Nom() As String Implements IBmpCalque.Nom
            Get
                Return mNom
            End Get
            Set(ByVal Value As String)
                mNom = Value
            End Set
        End Property

        Public Property Opacite() As Integer Implements IBmpCalque.Opacite
            Get
                Return mOpacite
            End Get
            Set(ByVal Value As Integer)
                mOpacite = Value
            End Set
        End Property

        Public Property Back() As Utilities.Dessin.MyBackground Implements IBmpCalque.Back
            Get
                Return mBack
            End Get
            Set(ByVal value As Utilities.Dessin.MyBackground)
                mBack = value
            End Set
        End Property

        Public Property RedrawChanged() As Boolean Implements IBmpCalque.RedrawChanged
            Get
                Return mRedrawChanged
            End Get
            Set(ByVal value As Boolean)
                mRedrawChanged = value
            End Set
        End Property

        Public Property IsVisible() As Boolean Implements IBmpCalque.IsVisible
            Get
                Return mIsVisible
            End Get
            Set(ByVal value As Boolean)
                mIsVisible = value
            End Set
        End Property

        Public Property IsExpended() As Boolean Implements IBmpCalque.IsExpended
            Get
                Return mIsExpended
            End Get
            Set(ByVal value As Boolean)
                mIsExpended = value
            End Set
        End Property

        Public Property Handled() As Boolean Implements IBmpCalque.Handled
            Get
                Return mHandled
            End Get
            Set(ByVal value As Boolean)
                mHandled = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike IsVisible, this setter raises PropertyChanged, and only when the value actually
        ''' changes, so setting the same value twice fires nothing.
        ''' </summary>
        Public Property Visible() As Boolean Implements IBmpCalque.Visible
            Get
                Return Me.IsVisible
            End Get
            Set(ByVal Value As Boolean)
                If Value <> Me.IsVisible Then
                    Me.IsVisible = Value
                    RaiseEvent PropertyChanged(Me.RedrawChanged)
                End If
            End Set
        End Property

        Public Property oB() As Object Implements IBmpCalque.oB
            Get
                Return moB
            End Get
            Set(ByVal value As Object)
                moB = value
            End Set
        End Property

        Public Property Thumb() As Bitmap Implements IBmpCalque.Thumb
            Get
                Return mThumb
            End Get
            Set(ByVal value As Bitmap)
                mThumb = value
            End Set
        End Property


        ''' <summary>
        ''' Modal dialog: only on OK are background, label and opacity copied back and
        ''' PropertyChanged(True) raised; on Cancel the layer is untouched and False is returned.
        ''' Using disposes the dialog either way.
        ''' </summary>
        Public Function SetProprietes() As Boolean Implements Selrazo.Utilities.Tableaux.IBmpCalque.SetProprietes
            Using fBMP As New DessinCalqueProprietes(Me)
                If fBMP.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Me.mBack.GetProprietesFromBackground(fBMP.mBack)
                    Me.Label = fBMP.LabelCalque.Text
                    Me.Opacite = fBMP.Opacite.Value
                    fBMP.Close()
                    RaiseEvent PropertyChanged(True)
                    Return True
                Else
                    Return False
                End If
            End Using
        End Function

        ''' <summary>
        ''' Makes Fichier hold exactly one entry per tile. If GetNbImages gives 4 and Fichier has 2
        ''' entries, indices 2 and 3 get new 1x1 placeholder files with IsFile False; if it has 6,
        ''' indices 0 to 3 are checked and 5 then 4 are deleted.
        ''' </summary>
        Public Sub SetFichier(ByVal Suffixe As String)
            Dim num As Integer = MyBMPCalques.GetNbImages(Me.oC.mWidth, Me.oC.mHeight)
            Dim nBmp As Integer
            For nBmp = 0 To num - 1
                If Fichier.Count > nBmp Then
                    If Not System.IO.File.Exists(Fichier(nBmp)) Then
                        ' Only the path is replaced here; no file is written and the IsFile flag
                        ' keeps its value, so Draw skips the slot until a file appears at that
                        ' path.
                        Fichier(nBmp) = GetFreeFile("TEMP", Suffixe & "_" & Format(nBmp, "000") & "_", "bmp")
                    End If
                Else
                    Dim fic As String = GetFreeFile("TEMP", Suffixe & "_" & Format(nBmp, "000") & "_", "bmp")
                    Fichier.Add(fic)
                    Dim newBMP As Bitmap = New Bitmap(1, 1)
                    newBMP.Save(fic)
                    newBMP.Dispose()
                    IsFile.Add(False)
                End If
            Next
            ' Runs from the end so RemoveAt never shifts an index still to be visited; it runs
            ' zero times when Fichier.Count is not above num.
            For i As Integer = Fichier.Count - 1 To num Step -1
                EffaceImageTemporaires(i)
            Next
        End Sub

        ''' <summary>
        ''' Deletes every tile file and empties both lists, going backwards for the same index-shift
        ''' reason.
        ''' </summary>
        Public Sub EffaceImageTemporaires()
            For i As Integer = Fichier.Count - 1 To 0 Step -1
                EffaceImageTemporaires(i)
            Next
        End Sub

        ''' <summary>
        ''' An index past the end is ignored rather than throwing.
        ''' </summary>
        Public Sub EffaceImageTemporaires(ByVal i As Integer)
            If Fichier.Count > i Then
                If IO.File.Exists(Fichier(i)) Then
                    IO.File.Delete(Fichier(i))
                End If
                Fichier.RemoveAt(i)
                IsFile.RemoveAt(i)
            End If
        End Sub

        ''' <summary>
        ''' Deletes only the disk file and keeps the path and IsFile entry, so later tile indices do
        ''' not move; Draw then skips the slot through its File.Exists check.
        ''' </summary>
        Public Sub DeleteFichier(ByVal i As Integer)
            If Fichier.Count > i Then
                If IO.File.Exists(Fichier(i)) Then
                    IO.File.Delete(Fichier(i))
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds a white-backed picture of all flagged tiles at a uniform scale that keeps the
        ''' layer's aspect ratio.
        ''' </summary>
        Public Function GetThumbnail(ByVal Width As Integer, ByVal Height As Integer) As Bitmap
            Dim bmp As Bitmap
            Dim Rcible, Rsource As Rectangle
            Dim hCalques As Bitmap

            Dim Rx As Double = Width / Me.oC.mWidth
            Dim Ry As Double = Height / Me.oC.mHeight
            ' The larger ratio makes the result at least Width by Height. For a 2000x1000 layer
            ' and a 100x100 request, Rx is 0.05 and Ry is 0.1, so R is 0.1 and the thumbnail is
            ' 200x100.
            Dim R As Double = Math.Max(Rx, Ry)
            bmp = New Bitmap(CInt(Me.oC.mWidth * R), CInt(Me.oC.mHeight * R))
            Dim Graph As Graphics = Graphics.FromImage(bmp)
            Graph.Clear(Color.White)
            For nBmp As Integer = 0 To Fichier.Count - 1
                If IsFile(nBmp) Then
                    If System.IO.File.Exists(Fichier(nBmp)) Then
                        Dim Rs As Rectangle = MyBMPCalques.GetBoundsImage(nBmp + 1, Me.oC.mWidth, Me.oC.mHeight)
                        Rcible = New Rectangle(Rs.X * R, Rs.Y * R, Rs.Width * R, Rs.Height * R)
                        ' Reads from the tile's own origin at the size of its bounds, so each tile
                        ' file is expected to be as large as its bounds.
                        Rsource = New Rectangle(0, 0, Rs.Width, Rs.Height)
                        ' Bitmap.FromFile keeps the file locked until the image is disposed, which
                        ' is why the tile is disposed right after drawing.
                        hCalques = System.Drawing.Bitmap.FromFile(Fichier(nBmp))
                        Graph.DrawImage(hCalques, Rcible, Rsource, GraphicsUnit.Pixel)

                        hCalques.Dispose()
                    End If

                End If


            Next

            Graph.Dispose()

            Return bmp
        End Function

        ''' <summary>
        ''' Draws one tile at its bounds offset by L and T, at native size with no scaling; hidden
        ''' layers, out-of-range indices, unflagged tiles and missing files draw nothing.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal NumFile As Integer, ByVal L As Integer, ByVal T As Integer)
            If Not Me.IsVisible Then Return
            If NumFile >= Fichier.Count Then Return
            If IsFile(NumFile) = False Then Return
            If Not System.IO.File.Exists(Fichier(NumFile)) Then Return
            If Me.Opacite = 100 Then

                Dim Rs As Rectangle = MyBMPCalques.GetBoundsImage(NumFile + 1, Me.oC.mWidth, Me.oC.mHeight)
                Dim hCalques As Bitmap = System.Drawing.Bitmap.FromFile(Fichier(NumFile))
                g.DrawImage(hCalques, Rs.X + L, Rs.Y + T)
                hCalques.Dispose()

                Return

            Else
                ' Any opacity other than 100 goes through the colour-matrix overload.
                Me.Draw(g, NumFile, L, T, Me.Opacite)
            End If

        End Sub


        ''' <summary>
        ''' Performs none of the visibility or file checks of the other overload, so callers must
        ''' ensure the tile exists.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal NumFile As Integer, ByVal L As Integer, ByVal T As Integer, ByVal Opacite As Integer)
            Dim Rs As Rectangle = MyBMPCalques.GetBoundsImage(NumFile + 1, Me.oC.mWidth, Me.oC.mHeight)
            Dim imgAttributes As ImageAttributes = New ImageAttributes()
            Dim colormatrix As ColorMatrix = New ColorMatrix()
            colormatrix.Matrix00 = 1
            colormatrix.Matrix11 = 1
            colormatrix.Matrix22 = 1
            ' Only the alpha scale differs from identity; VB's / is floating division, so an
            ' opacity of 40 gives 0.4 rather than 0, multiplying each pixel's alpha.
            colormatrix.Matrix33 = Opacite / 100
            colormatrix.Matrix44 = 1
            imgAttributes.SetColorMatrix(colormatrix)
            Dim hCalques As Bitmap = System.Drawing.Bitmap.FromFile(Fichier(NumFile))
            Dim Rcible As Rectangle = New Rectangle(Rs.X + L, Rs.Y + T, hCalques.Width, hCalques.Height)
            g.DrawImage(hCalques, Rcible, 0, 0, hCalques.Width, hCalques.Height, GraphicsUnit.Pixel, imgAttributes)
            hCalques.Dispose()
            imgAttributes.Dispose()


        End Sub


        ''' <summary>
        ''' Copies settings but no tiles: the new instance keeps the empty Fichier and IsFile lists
        ''' from its field initialisers, while oC and moB are the same references as this layer's.
        ''' mIsExpended, mHandled and mRedrawChanged keep their defaults.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim B As New MyBMPCalque
            B.mNom = Me.mNom
            B.mLabel = Me.mLabel
            B.mOpacite = Me.mOpacite
            B.mBack = Me.mBack.Clone
            If Me.mThumb IsNot Nothing Then
                B.mThumb = Me.mThumb.Clone
            End If
            B.mIsVisible = Me.mIsVisible
            B.IsMovable = Me.IsMovable
            B.moB = Me.moB
            B.oC = Me.oC
            Return B
        End Function


        Public Function CloneWithFiles() As MyBMPCalque
            Dim B As New MyBMPCalque
            B.mNom = Me.mNom
            B.mLabel = Me.mLabel
            B.mOpacite = Me.mOpacite
            B.mBack = Me.mBack.Clone
            ' Each tile file is copied under a new name, so disposing either layer leaves the
            ' other's files in place.
            B.Fichier = New ArrayList
            For i As Integer = 0 To Me.Fichier.Count - 1
                ' The new name uses only the index, without the Suffixe prefix that SetFichier
                ' adds.
                Dim fic As String = GetFreeFile("TEMP", Format(i, "000") & "_", "bmp")
                ' The path is added even when the source file is missing, so B.Fichier stays
                ' index-aligned with the copied IsFile.
                If IO.File.Exists(Me.Fichier(i)) Then IO.File.Copy(Me.Fichier(i), fic, True)
                B.Fichier.Add(fic)
            Next
            B.IsFile = Me.IsFile.Clone
            If Me.mThumb IsNot Nothing Then
                B.mThumb = Me.mThumb.Clone
            End If
            B.mIsVisible = Me.mIsVisible
            B.IsMovable = Me.IsMovable
            B.moB = Me.moB
            B.oC = Me.oC
            Return B
        End Function

        ''' <summary>
        ''' Frees the thumbnail, then deletes every tile file and empties both lists, leaving the
        ''' layer with no tiles.
        ''' </summary>
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            If Me.mThumb IsNot Nothing Then
                Me.mThumb.Dispose()
            End If

            Call EffaceImageTemporaires()
        End Sub
        ''' <summary>
        ''' Runs the default constructor first so the background defaults exist, then MySerialiseur
        ''' fills the fields from info.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()
            Dim objectToSerialize As Object = Me
            MySerialiseur.SetValues(objectToSerialize, info)
        End Sub


        ''' <summary>
        ''' Field writing is handed to MySerialiseur, the counterpart of the SetValues call in the
        ''' deserialization constructor.
        ''' </summary>
        Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info)
        End Sub

    End Class

End Namespace
