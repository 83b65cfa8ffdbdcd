' Holds one raster image placed on a map: its file path, position and size, display anchor,
' opacity and optional transparent colour. Settings move in and out as XML through SetXML,
' SetXMLStyle and GetXML, and are copied between instances by GetProprietesFrom and Clone. As a
' dockable item it is registered with the map's dock manager by Redraw, which hands over
' DrawCalque as its paint callback. Drawing reloads the file from disk on every call and applies
' opacity through a colour matrix. Georeferencer and CreeTABFile write a .tab raster definition
' whose two corners come from the map's coordinate conversion.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Xml.XPath
Imports Selrazo.Utilities
Imports Selrazo.Config.Fonctions
Imports Selrazo.Config.MyXML
Imports Selrazo.Config.Déclarations
Imports MyWin = Selrazo.Windows.Forms.Librairies
Imports System.IO
Imports System.Text


Namespace Couches.Images
    <Serializable()> _
    Public Class MyImage
        Implements ICloneable
        Implements IDisposable
        Implements Base.Divers.IDockable

        Public mCalque As String
        Public mManager As Base.Divers.MyDockManager
        Public oC As Base.Divers.ICarte
        Public mAncre As Base.Divers.AncreEnum = Base.Divers.AncreEnum.Flottant
        Public mIsCadre As Boolean = True
        ''' <summary>
        ''' Reached through CadreDispo.
        ''' </summary>
        Private mCadreDispo As Rectangle    'c'est l'espace disponible pour ce mdock
        Public mIsAffiche As Boolean = True
        Public X As Integer = 0
        Public Y As Integer = 0
        Public Width As Integer = 100
        Public Height As Integer = 100
        ''' <summary>
        ''' Pixel size of the source file, set by OpenImage; Width and Height are the displayed
        ''' size.
        ''' </summary>
        Public OriWidth As Integer
        Public OriHeight As Integer
        Public FullPath As String
        Public ConserveProportion As Boolean = True
        ''' <summary>
        ''' Percentage from 0 to 100, used as the alpha factor Opacite / 100 in DrawCalque.
        ''' </summary>
        Public Opacite As Single = 100
        Public ColorTransparent As Color = Color.White
        Public IsTransparent As Boolean = False

        ''' <summary>
        ''' Excluded from serialization, so it is Nothing after deserialization until DrawCalque
        ''' runs again.
        ''' </summary>
        <NonSerialized()> _
        <Base.NonSerialisable()> _
        Public mThumb As Bitmap

        ''' <summary>
        ''' Each element is optional; an absent element leaves the current value in place. A boolean
        ''' or enum that fails to parse is reset to False or the enum's zero value, because TryParse
        ''' writes straight into the field. The Integer.Parse and Single.Parse calls throw on
        ''' malformed text.
        ''' </summary>
        Public Sub SetXML(It As XPathNodeIterator)
            Dim itt As XPathNodeIterator

            itt = It.Current.Select("IsAffiche")
            If itt.MoveNext Then
                Boolean.TryParse(itt.Current.Value, mIsAffiche)
            End If

            itt = It.Current.Select("Ancre")
            If itt.MoveNext Then
                [Enum].TryParse(itt.Current.Value, True, mAncre)
            End If

            itt = It.Current.Select("Fichier")
            If itt.MoveNext Then
                ' Resolves the stored file reference written by GetXML into a full path.
                FullPath = RenvoiFichier(itt.Current.Value, ".selrazo", False)
            End If

            itt = It.Current.Select("IsProportion")
            If itt.MoveNext Then
                Boolean.TryParse(itt.Current.Value, ConserveProportion)
            End If

            itt = It.Current.Select("BoundsX")
            If itt.MoveNext Then
                X = Integer.Parse(itt.Current.Value)
            End If
            itt = It.Current.Select("BoundsY")
            If itt.MoveNext Then
                Y = Integer.Parse(itt.Current.Value)
            End If
            itt = It.Current.Select("BoundsWidth")
            If itt.MoveNext Then
                Width = Integer.Parse(itt.Current.Value)
            End If
            itt = It.Current.Select("BoundsHeight")
            If itt.MoveNext Then
                Height = Integer.Parse(itt.Current.Value)
            End If

            itt = It.Current.Select("OrigineWidth")
            If itt.MoveNext Then
                OriWidth = Integer.Parse(itt.Current.Value)
            End If
            itt = It.Current.Select("OrigineHeight")
            If itt.MoveNext Then
                OriHeight = Integer.Parse(itt.Current.Value)
            End If

            itt = It.Current.Select("Opacite")
            If itt.MoveNext Then
                Opacite = Single.Parse(itt.Current.Value)
            End If
            itt = It.Current.Select("Transparence")
            If itt.MoveNext Then
                ColorTransparent = GetColorFromXML(itt)
            End If

            itt = It.Current.Select("IsTransparence")
            If itt.MoveNext Then
                Boolean.TryParse(itt.Current.Value, IsTransparent)
            End If


        End Sub

        ''' <summary>
        ''' Reads only the display style (visibility, anchor, opacity, transparency), leaving file,
        ''' position and size untouched. This is the same subset that GetProprietesFrom copies.
        ''' </summary>
        Public Sub SetXMLStyle(It As XPathNodeIterator)
            Dim itt As XPathNodeIterator

            itt = It.Current.Select("IsAffiche")
            If itt.MoveNext Then
                Boolean.TryParse(itt.Current.Value, mIsAffiche)
            End If

            itt = It.Current.Select("Ancre")
            If itt.MoveNext Then
                [Enum].TryParse(itt.Current.Value, True, mAncre)
            End If

            itt = It.Current.Select("Opacite")
            If itt.MoveNext Then
                Opacite = Single.Parse(itt.Current.Value)
            End If
            itt = It.Current.Select("Transparence")
            If itt.MoveNext Then
                ColorTransparent = GetColorFromXML(itt)
            End If

            itt = It.Current.Select("IsTransparence")
            If itt.MoveNext Then
                Boolean.TryParse(itt.Current.Value, IsTransparent)
            End If

        End Sub

        ''' <summary>
        ''' Writes one Image element with its children one level deeper than niveau. The XML
        ''' declaration is added only when IsHeader is True. Element names match those read by
        ''' SetXML.
        ''' </summary>
        Public Function GetXML(IsHeader As Boolean, niveau As Integer) As String
            Dim blabla As String
            Dim blablabla As String
            Dim xml As New StringBuilder

            blabla = ""
            For i = 1 To niveau
                blabla = blabla & Chr(9)
            Next
            blablabla = blabla & Chr(9)

            If IsHeader = True Then
                xml.Append("<?xml version='1.0' encoding='UTF-8'?>")
                xml.Append(vbNewLine)
                xml.Append(vbNewLine)
            End If

            SetBaliseOuvre(xml, niveau, "Image")
            SetBalise(xml, niveau + 1, "IsAffiche", mIsAffiche.ToString)
            SetBalise(xml, niveau + 1, "Ancre", Ancre.ToString)
            ' Stores the path in library form rather than as an absolute path; SetXML turns it
            ' back with RenvoiFichier.
            SetBalise(xml, niveau + 1, "Fichier", Get_Librairie_Dot_Nom_FromFile(FullPath))
            SetBalise(xml, niveau + 1, "IsProportion", ConserveProportion.ToString)
            SetBalise(xml, niveau + 1, "BoundsX", X.ToString)
            SetBalise(xml, niveau + 1, "BoundsY", Y.ToString)
            SetBalise(xml, niveau + 1, "BoundsWidth", Width.ToString)
            SetBalise(xml, niveau + 1, "BoundsHeight", Height.ToString())

            SetBalise(xml, niveau + 1, "OrigineWidth", OriWidth.ToString())
            SetBalise(xml, niveau + 1, "OrigineHeight", OriHeight.ToString())

            ' Written with the current culture's ToString, and read back with Single.Parse under
            ' the same culture.
            SetBalise(xml, niveau + 1, "Opacite", Opacite.ToString)
            SetBalise(xml, niveau + 1, "Transparence", GetXMLColor(ColorTransparent))
            SetBalise(xml, niveau + 1, "IsTransparence", IsTransparent.ToString)

            SetBaliseFerme(xml, niveau, "Image")

            Return xml.ToString

        End Function

        ''' <summary>
        ''' Copies only style settings; geometry and file path stay as they are.
        ''' </summary>
        Public Sub GetProprietesFrom(Enc As MyImage)
            mIsAffiche = Enc.mIsAffiche
            Ancre = Enc.Ancre
            Opacite = Enc.Opacite
            ColorTransparent = Enc.ColorTransparent
            IsTransparent = Enc.IsTransparent
        End Sub

        <System.ComponentModel.Category("Dimensions")> _
        <System.ComponentModel.Description("Défini lors du redimensionnement de l'image si oui ou non les proportions sont gardées")> _
        Public Property ConserverLesProportions As Boolean
            Get
                Return ConserveProportion
            End Get
            Set(value As Boolean)
                ConserveProportion = value
            End Set
        End Property

        <System.ComponentModel.Description("Coordonnée X de l'image")> _
        <System.ComponentModel.Category("Dimensions")> _
        Public Property Left As Integer
            Get
                Return X
            End Get
            Set(value As Integer)
                X = value
            End Set
        End Property

        <System.ComponentModel.Description("Coordonnée Y de l'image")> _
        <System.ComponentModel.Category("Dimensions")> _
        Public Property Top As Integer
            Get
                Return Y
            End Get
            Set(value As Integer)
                Y = value
            End Set
        End Property

        Public Sub SetParentCarte(Cs As Base.Divers.ICarte)
            oC = Cs
        End Sub

        ''' <summary>
        ''' Records the file's pixel size in OriWidth and OriHeight. With TailleReelle the displayed
        ''' size becomes the pixel size. Otherwise the current Width is kept and Height follows the
        ''' aspect ratio: a 200x100 file with Width 100 gives R = 2 and Height 50. The bitmap is
        ''' opened only to read its size and is disposed at once.
        ''' </summary>
        Public Function OpenImage(Path As String, TailleReelle As Boolean)
            Dim bmp = New Bitmap(Path)
            Dim R As Double

            R = bmp.Width / bmp.Height
            OriWidth = bmp.Width
            OriHeight = bmp.Height

            If TailleReelle = True Then
                Width = bmp.Width
                Height = bmp.Height
            Else
                'on garde les proportions
                Height = Width / R
            End If

            FullPath = Path

            bmp.Dispose()
        End Function

        ''' <summary>
        ''' Scales both displayed dimensions by R. The products are converted back to Integer by
        ''' rounding, so repeated scaling can drift by a pixel.
        ''' </summary>
        Public Function ChangeRapport(R As Single)
            Width = Width * R
            Height = Height * R
        End Function

        ''' <summary>
        ''' Moves relative to the current position; the sums are rounded back to Integer.
        ''' </summary>
        Public Sub Translate(dx As Single, dy As Single)
            X = X + dx
            Y = Y + dy
        End Sub

        Public Function GetBounds() As RectangleF
            Return New RectangleF(CSng(X), CSng(Y), CSng(Width), CSng(Height))
        End Function

        ''' <summary>
        ''' Asks for a destination restricted to the image's own extension, starting in the
        ''' configured IMAGES library folder. It copies the file there and writes a .tab file beside
        ''' the copy. It returns the chosen file name when the dialog is confirmed.
        ''' </summary>
        Public Function Georeferencer(Cs As Base.MyCartes) As String
            Dim ext = FullPath.Substring(FullPath.LastIndexOf(".") + 1)
            Dim Sav As New MyWin.SaveFile()

            Sav.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs("IMAGES")
            Sav.Filter = "Fichier Image (*." & ext & ")|*." & ext

            If Sav.ShowDialog = DialogResult.OK Then
                ' Case-insensitive comparison avoids copying a file onto itself when the user
                ' picks the source path.
                If FullPath.ToUpper <> Sav.FileName.ToUpper Then
                    File.Copy(FullPath, Sav.FileName, True)
                End If

                Me.CreeTABFile(Sav.FileName, Cs)

                Return Sav.FileName
            End If
        End Function

        ''' <summary>
        ''' Converts the image's top-left (X, Y) and bottom-right (X + Width, Y + Height) through
        ''' the map's GetReelCoordonneesFromPTPBox. It writes both corners into a raster table
        ''' definition that refers to the image by file name only, so the .tab must stay in the
        ''' image's folder. Path must contain a dot, since its extension is cut at the last one.
        ''' </summary>
        Public Function CreeTABFile(Path As String, Cs As Base.MyCartes) As String
            Dim oFC As System.IO.FileStream
            Dim BC As StreamWriter
            Dim NomFich = System.IO.Path.GetFileName(Path)
            Dim Rect = GetBounds()
            Dim Pt, Ptb As Parseur.GeoProjections.MyTriPoint

            Pt = Cs.GetReelCoordonneesFromPTPBox(X, Y)
            Ptb = Cs.GetReelCoordonneesFromPTPBox(X + Width, Y + Height)

            oFC = New System.IO.FileStream(Path.Substring(0, Path.LastIndexOf(".")) & ".tab", System.IO.FileMode.Create)
            ' ISO-8859-1 matches the WindowsLatin1 charset declared in the header.
            BC = New System.IO.StreamWriter(oFC, System.Text.Encoding.GetEncoding("iso-8859-1"))

            BC.Write("!table" & vbCrLf & "!version(300)" & vbCrLf & "!charset(WindowsLatin1)" & vbCrLf & vbCrLf & "Definition Table" & vbCrLf)
            BC.WriteLine("File """ & NomFich & """")
            BC.WriteLine("Type ""RASTER""")
            ' Commas are replaced so the coordinates always use a dot as the decimal separator,
            ' whatever the culture. For example, 2,35 becomes 2.35.
            BC.WriteLine("(" & Pt.X.ToString.Replace(",", ".") & "," & Pt.Y.ToString.Replace(",", ".").ToString & ")")
            BC.WriteLine("(" & Ptb.X.ToString.Replace(",", ".") & "," & Ptb.Y.ToString.Replace(",", ".") & ")")

            BC.Close()
            oFC.Close()

            Return Path.Substring(0, Path.LastIndexOf(".")) & ".tab"
        End Function

        ''' <summary>
        ''' Takes the anchor from the dock group this image belongs to.
        ''' </summary>
        Public Sub GetProprietesFromGroupe(g As Base.Divers.MyDockManager) Implements Base.Divers.IDockable.GetProprietesFromGroupe
            mAncre = g.mAncre
        End Sub

        ''' <summary>
        ''' When an image leaves a top or bottom anchor for a side or floating one, its width is
        ''' divided by 3. When it leaves a left or right anchor for a non-side one, its height is
        ''' divided by 3. For example, a bottom strip 300 wide becomes 100 wide on the left. Staying
        ''' on the same axis keeps the size. DockManager must be set, since relayout runs right
        ''' after the new anchor is stored.
        ''' </summary>
        Public Sub SetAncrage(A As Base.Divers.AncreEnum) Implements Base.Divers.IDockable.SetAncrage
            Select Case mAncre
                Case Base.Divers.AncreEnum.Bas, Base.Divers.AncreEnum.Haut
                    'on réadapte son Height a historique
                    If Not (A = Base.Divers.AncreEnum.Bas Or A = Base.Divers.AncreEnum.Haut) Then
                        Width = Width / 3
                    End If
                Case Base.Divers.AncreEnum.Gauche, Base.Divers.AncreEnum.Droite
                    If Not (A = Base.Divers.AncreEnum.Gauche Or A = Base.Divers.AncreEnum.Droite) Then
                        Height = Height / 3
                    End If
            End Select

            mAncre = A

            DockManager.RecalculAncrage()
        End Sub

        Public Property IsAffiche As Boolean Implements Base.Divers.IDockable.IsAffiche
            Get
                Return mIsAffiche
            End Get
            Set(value As Boolean)
                mIsAffiche = value
            End Set
        End Property

        Public Property IsCadre As Boolean Implements Base.Divers.IDockable.IsCadre
            Get
                Return mIsCadre
            End Get
            Set(value As Boolean)
                mIsCadre = value
            End Set
        End Property

        Public Property Carte As Base.Divers.ICarte Implements Base.Divers.IDockable.Carte
            Get
                Return oC
            End Get
            Set(value As Base.Divers.ICarte)
                oC = value
            End Set
        End Property
        'c'est l'espace disponible pour ce mdock
        Public Property CadreDispo As Rectangle Implements Base.Divers.IDockable.CadreDispo
            Get
                Return mCadreDispo
            End Get
            Set(ByVal value As Rectangle)
                mCadreDispo = value
            End Set
        End Property

        Public Property DockManager As Base.Divers.MyDockManager Implements Base.Divers.IDockable.DockManager
            Get
                Return mManager
            End Get
            Set(value As Base.Divers.MyDockManager)
                mManager = value
            End Set
        End Property

        Public Property Calque As String Implements Base.Divers.IDockable.Calque
            Get
                Return mCalque
            End Get
            Set(value As String)
                mCalque = value
            End Set
        End Property

        Public Property Ancre As Base.Divers.AncreEnum Implements Base.Divers.IDockable.Ancre
            Get
                Return mAncre
            End Get
            Set(value As Base.Divers.AncreEnum)
                mAncre = value
            End Set
        End Property

        ''' <summary>
        ''' The getter is exact because X, Y, Width and Height are integers. The setter bypasses the
        ''' proportion handling done in SetBounds.
        ''' </summary>
        Public Property Bounds As Rectangle Implements Base.Divers.IDockable.Bounds
            Get
                Return Rectangle.Round(GetBounds)
            End Get
            Set(value As Rectangle)
                X = value.X
                Y = value.Y
                Width = value.Width
                Height = value.Height
            End Set
        End Property

        ''' <summary>
        ''' Paint callback registered by Redraw. The file is reloaded on each call and copied into a
        ''' 32bpp RGB bitmap before the transparent colour is keyed out. The alpha row of the matrix
        ''' is scaled by Opacite / 100, so Opacite 50 draws at half opacity. Nothing is drawn when
        ''' the path is empty or the file is missing.
        ''' </summary>
        Public Sub DrawCalque(g As Graphics)
            Dim oIA As ImageAttributes
            Dim bm As Bitmap
            Dim cm As System.Drawing.Imaging.ColorMatrix

            If FullPath = Nothing Then Exit Sub

            If IO.File.Exists(FullPath) Then
                oIA = New System.Drawing.Imaging.ImageAttributes

                cm = New System.Drawing.Imaging.ColorMatrix()
                Dim obj(,) As Single = {{1, 0, 0, 0, 0},
                                    {0, 1, 0, 0, 0},
                                    {0, 0, 1, 0, 0},
                                    {0, 0, 0, Opacite / 100, 0},
                                    {0, 0, 0, 0, 1}}
                For i = 0 To 4
                    For j = 0 To 4
                        cm(i, j) = obj(i, j)
                    Next
                Next

                oIA.SetColorMatrix(cm)

                Dim destRect = New Rectangle(X, Y, Width, Height)
                Dim bmSrc As New Bitmap(FullPath)
                bm = bmSrc.Clone(New Rectangle(0, 0, bmSrc.Width, bmSrc.Height), System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                bmSrc.Dispose()
                If IsTransparent = True Then
                    bm.MakeTransparent(ColorTransparent)
                End If

                g.DrawImage(bm, destRect, 0, 0, bm.Width, bm.Height, GraphicsUnit.Pixel, oIA)

                ' The new thumbnail is built before the old one is disposed, so mThumb is never
                ' left pointing at a disposed bitmap. Thumbnail failures are ignored so painting
                ' is not interrupted.
                Try
                    Dim oldThumb = mThumb
                    mThumb = bm.GetThumbnailImage(48, 48, Nothing, Nothing)
                    If oldThumb IsNot Nothing Then oldThumb.Dispose()
                Catch ex As Exception

                End Try

                bm.Dispose()
                oIA.Dispose()
            End If
        End Sub

        Private Function GetCalqueObject()
            Return Me
        End Function

        ''' <summary>
        ''' Needs a parent map. When the image is visible, it registers DrawCalque with the map's
        ''' dock manager and triggers a redraw of this item. When hidden, it removes the cached
        ''' bitmap stored under the layer name.
        ''' </summary>
        Friend Sub Redraw()
            Dim Cly As String

            If oC Is Nothing Then Exit Sub

            Cly = Calque

            If IsAffiche Then
                oC.DockManager.Add(Me, AddressOf DrawCalque, Nothing, Nothing, AddressOf GetCalqueObject)
                oC.DockManager.Redraw(oC, Me)
            Else
                oC.BmpListe.Remove(Cly)
            End If
        End Sub

        ''' <summary>
        ''' Same drawing steps as DrawCalque, but opacity comes from the Opacity argument instead of
        ''' Opacite. It also does nothing when the image is hidden, and it does not refresh the
        ''' thumbnail.
        ''' </summary>
        Public Sub Draw(g As Graphics, Opacity As Integer)
            Dim oIA As ImageAttributes
            Dim bm As Bitmap
            Dim cm As System.Drawing.Imaging.ColorMatrix

            If FullPath = Nothing Or mIsAffiche = False Then Exit Sub

            If IO.File.Exists(FullPath) Then
                oIA = New System.Drawing.Imaging.ImageAttributes

                cm = New System.Drawing.Imaging.ColorMatrix()
                Dim obj(,) As Single = {{1, 0, 0, 0, 0},
                                    {0, 1, 0, 0, 0},
                                    {0, 0, 1, 0, 0},
                                    {0, 0, 0, Opacity / 100, 0},
                                    {0, 0, 0, 0, 1}}
                For i = 0 To 4
                    For j = 0 To 4
                        cm(i, j) = obj(i, j)
                    Next
                Next

                oIA.SetColorMatrix(cm)

                Dim destRect = New Rectangle(X, Y, Width, Height)
                Dim bmSrc As New Bitmap(FullPath)
                bm = bmSrc.Clone(New Rectangle(0, 0, bmSrc.Width, bmSrc.Height), System.Drawing.Imaging.PixelFormat.Format32bppRgb)
                bmSrc.Dispose()
                If IsTransparent = True Then
                    bm.MakeTransparent(ColorTransparent)
                End If

                g.DrawImage(bm, destRect, 0, 0, bm.Width, bm.Height, GraphicsUnit.Pixel, oIA)

                bm.Dispose()
                oIA.Dispose()

            End If
        End Sub

        Public Function IsOnImage(px As Integer, py As Integer) As Boolean
            Return Bounds.Contains(px, py)
        End Function

        ''' <summary>
        ''' Without proportion locking, the image takes R exactly. With it, the image is scaled by 1
        ''' / max(current/target ratios) so it fits inside R without distortion, then moved to R's
        ''' top-left. Example: 200x100 into 100x100 gives rw = 2, rh = 1, factor 0.5, so the result
        ''' is 100x50 at R.X, R.Y. A zero-sized R makes the ratios infinite.
        ''' </summary>
        Public Function SetBounds(R As Rectangle)
            If ConserveProportion = False Then
                X = R.X
                Y = R.Y
                Width = R.Width
                Height = R.Height
                Exit Function
            End If

            Dim Rect As New Rectangle(X, Y, Width, Height)
            Dim rw As Double = (Rect.Width + 0) / (R.Width + 0)
            Dim rh As Double = (Rect.Height + 0) / (R.Height + 0)
            Dim rt As Double

            If rw > 1 Or rh > 1 Then
                rt = 1 / (Math.Max(rw, rh))
            Else
                rt = 1 / (Math.Max(rw, rh))
            End If

            ChangeRapport(rt)
            Translate(R.X - Rect.X, R.Y - Rect.Y)
        End Function

        ''' <summary>
        ''' Copies geometry only, ignoring ConserveProportion.
        ''' </summary>
        Public Function SetBounds(Im As MyImage)
            X = Im.X
            Y = Im.Y
            Width = Im.Width
            Height = Im.Height
        End Function

        ''' <summary>
        ''' Shares the parent map reference and does not copy the thumbnail, which is rebuilt on the
        ''' next DrawCalque.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Im As New MyImage()

            Im.mAncre = mAncre

            Im.IsCadre = mIsCadre

            Im.Calque = Calque

            Im.mIsAffiche = mIsAffiche

            Im.X = X
            Im.Y = Y
            Im.Width = Width
            Im.Height = Height
            Im.FullPath = FullPath
            Im.ConserveProportion = Me.ConserveProportion

            Im.Opacite = Opacite
            Im.ColorTransparent = ColorTransparent
            Im.IsTransparent = IsTransparent

            Im.oC = oC

            Return Im
        End Function

        ''' <summary>
        ''' Releases only the thumbnail; drawing methods dispose their own bitmaps before returning.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If mThumb IsNot Nothing Then
                mThumb.Dispose()
            End If
        End Sub
    End Class
End Namespace
