' Holds the settings for a small marker drawn at a point and paints it with GDI+: one of the
' built-in shapes, an embedded .ico or .jpg resource, or an image file. Settings come in from a
' properties dialog (SetIcone), from another instance (GetProprietesFromIcone, Clone), from
' serialization, or from a row of strings whose columns are located through MyVariables
' (GetProprietesFromLigneTable). They go back out through SetProprietesToVars. Draw centres a
' Width by Height rectangle on the point and passes it to DrawPuce, which picks a routine from
' Icone. Shape routines take their fill and border from a clone of the MyBackground passed in,
' while bitmap routines apply Opacite as an alpha factor.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports Selrazo.Utilities.Formes
Imports Selrazo.Utilities.Serialisation
Imports Selrazo.Parseur
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Reflection

Namespace Dessin
    <Serializable()> Partial Public Class MyBackIcone
        Implements System.ICloneable, System.Runtime.Serialization.ISerializable

#Region "Enumerations"

        ''' <summary>
        ''' Members without explicit values are numbered from 0 in declaration order (Carre 0,
        ''' Etoile 1, up to Croix 7). SetProprietesToVars and GetProprietesFromLigneTable store and
        ''' read these numbers, so inserting or reordering members changes what stored rows mean;
        ''' Aucune is fixed at 99. Member names also serve as embedded resource names in DrawPuce.
        ''' </summary>
        Public Enum TypeIcone

            Carre
            Etoile
            Disque
            Triangle
            Diamant
            Plus
            Moins
            Croix
            TriangleInverse
            Camping
            Eglise
            Hopital
            Aeroport
            Port
            ''' <summary>
            ''' From Travaux1 to Video2, each member name followed by ".ico" must match an embedded
            ''' resource read by DrawIcon.
            ''' </summary>
            Travaux1
            Chantier1
            Chantier2
            Courrier1
            Courrier2
            Electricite
            Radioactivite
            Information
            Maison
            Pharmacie
            Video1
            Video2
            ''' <summary>
            ''' From Averses to Verglas, each member name followed by ".jpg" must match an embedded
            ''' resource drawn by DrawBMP.
            ''' </summary>
            Averses
            AversesNeige
            BellesEclaircies
            Brouillard
            BrouillardGivrant
            Bruines
            Couvert
            Neige
            NeigeFaible
            Orages
            OragesIsoles
            Pluies
            Soleil
            SoleilVoile
            TresNuageux
            Variable
            VentEst
            VentNord
            VentNordEst
            VentNordOuest
            VentOuest
            VentSud
            VentSudEst
            VentSudOuest
            Verglas

            ''' <summary>
            ''' Aucune selects no built-in icon, so DrawPuce draws the image file named by Filename
            ''' instead.
            ''' </summary>
            Aucune = 99
        End Enum

#End Region

#Region "Properties"

        ''' <summary>
        ''' Path of the image drawn when Icone is Aucune; DrawBMPFile draws nothing when no file
        ''' exists there.
        ''' </summary>
        Public Filename As String
        Public Icone As TypeIcone = TypeIcone.Aucune

        ''' <summary>
        ''' Draw paints nothing unless this is True; GetProprietesFromLigneTable sets it to False
        ''' when its column is absent.
        ''' </summary>
        Public IsIcone As Boolean = False

        ''' <summary>
        ''' Size in pixels of the rectangle the icon is fitted into, centred on the drawing point;
        ''' bitmaps and icons are rescaled to it.
        ''' </summary>
        Public Width As Integer = 16
        Public Height As Integer = 16

        ''' <summary>
        ''' Percentage from 0 to 100, used as the alpha multiplier Opacite / 100 by DrawBMP and
        ''' DrawBMPFile; GetProprietesFromLigneTable replaces values outside that range with 100.
        ''' </summary>
        Public Opacite As Integer = 100

        ''' <summary>
        ''' Only DrawBMPFile reads these two fields, because the embedded .jpg icons always pass
        ''' True and white to DrawBMP instead.
        ''' </summary>
        Public IsTransparent As Boolean = False
        Public TransColor As Color = Color.White

#End Region

#Region "Methodes"

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Opens the properties dialog on this icon and the given background. Only an OK result
        ''' copies the dialog's edited icon back, so Cancel leaves every field unchanged, and the
        ''' form is disposed either way.
        ''' </summary>
        Sub SetIcone(ByVal Back As MyBackground)
            Dim f As New Proprietes.BackIcones(Me, Back)
            If f.ShowDialog() = DialogResult.OK Then
                GetProprietesFromIcone(f.mIcone)
            End If
            f.Dispose()
        End Sub



        ''' <summary>
        ''' Copies the same eight fields that Clone copies. A new field must be added here, in Clone
        ''' and in the two variable methods to survive editing and round trips.
        ''' </summary>
        Sub GetProprietesFromIcone(ByVal P As MyBackIcone)
            Icone = P.Icone
            Filename = P.Filename
            IsIcone = P.IsIcone
            Width = P.Width
            Height = P.Height
            IsTransparent = P.IsTransparent
            TransColor = P.TransColor
            Opacite = P.Opacite
        End Sub

        ''' <summary>
        ''' Writes each field as text into the MyVariables entry at the index IndiceVariable returns
        ''' for the matching name. The locals Icone and IsIcone hide the fields of the same name,
        ''' hence the Me. prefix on the right-hand side.
        ''' </summary>
        Sub SetProprietesToVars(ByRef Vars As MyVariables)
            Dim Icone As Short = Vars.IndiceVariable("ICONEINDICE")
            Dim IconeFIle As Short = Vars.IndiceVariable("ICONEFILE")
            Dim IsIcone As Short = Vars.IndiceVariable("ISICONE")
            Dim IconeTransR As Short = Vars.IndiceVariable("ICONETRANSR")
            Dim IconeTransG As Short = Vars.IndiceVariable("ICONETRANSG")
            Dim IconeTransB As Short = Vars.IndiceVariable("ICONETRANSB")
            Dim IsIconeTransParent As Short = Vars.IndiceVariable("ISICONETRANSPARENT")
            Dim IconeWidth As Short = Vars.IndiceVariable("ICONEWIDTH")
            Dim IconeHeight As Short = Vars.IndiceVariable("ICONEHEIGHT")
            Dim IconeOpacite As Short = Vars.IndiceVariable("ICONEOPACITE")

            ' Stores the enumeration's numeric value, so Croix is written as "7" and Aucune as
            ' "99".
            Vars(Icone).Valeur = CInt(Me.Icone).ToString
            Vars(IconeFIle).Valeur = Me.Filename
            ' CInt(True) is -1 in Visual Basic, so IsIcone is stored as "-1" or "0". IsTransparent
            ' goes through Math.Abs below and is stored as "1" or "0". GetProprietesFromLigneTable
            ' reads both back with <> 0, so either form means True.
            Vars(IsIcone).Valeur = CInt(Me.IsIcone).ToString
            Vars(IconeTransR).Valeur = Me.TransColor.R.ToString
            Vars(IconeTransG).Valeur = Me.TransColor.G.ToString
            Vars(IconeTransB).Valeur = Me.TransColor.B.ToString
            Vars(IsIconeTransParent).Valeur = Math.Abs(CInt(IsTransparent)).ToString
            Vars(IconeWidth).Valeur = Me.Width.ToString
            Vars(IconeHeight).Valeur = Me.Height.ToString
            Vars(IconeOpacite).Valeur = Me.Opacite.ToString
        End Sub

        ''' <summary>
        ''' Loads the fields from one row St, using IndiceVariable to find the column that holds
        ''' each value; a negative index means the column is absent. If the icon, ISICONE or
        ''' ISICONETRANSPARENT column is absent, Icone resets to Aucune and the flags to False. Any
        ''' other absent column leaves the current value in place.
        ''' </summary>
        Sub GetProprietesFromLigneTable(ByVal St() As String, ByVal Vars As MyVariables)
            Dim iRed As Integer, iGreen As Integer, iBlue As Integer
            Dim ICONEINDICE As Short = -1
            Dim ICONEFILE As Short = -1
            Dim IndiceIsIcone As Short = -1
            Dim ICONETRANSR As Short = -1
            Dim ICONETRANSG As Short = -1
            Dim ICONETRANSB As Short = -1
            Dim ISICONETRANSPARENT As Short = -1
            Dim ICONEWIDTH As Short = -1
            Dim ICONEHEIGHT As Short = -1
            Dim ICONEOPACITE As Short = -1

            ICONEINDICE = CShort(Vars.IndiceVariable("ICONEINDICE"))
            ICONEFILE = CShort(Vars.IndiceVariable("ICONEFILE"))
            IndiceIsIcone = CShort(Vars.IndiceVariable("ISICONE"))
            ICONETRANSR = CShort(Vars.IndiceVariable("ICONETRANSR"))
            ICONETRANSG = CShort(Vars.IndiceVariable("ICONETRANSG"))
            ICONETRANSB = CShort(Vars.IndiceVariable("ICONETRANSB"))
            ISICONETRANSPARENT = CShort(Vars.IndiceVariable("ISICONETRANSPARENT"))
            ICONEWIDTH = CShort(Vars.IndiceVariable("ICONEWIDTH"))
            ICONEHEIGHT = CShort(Vars.IndiceVariable("ICONEHEIGHT"))
            ICONEOPACITE = CShort(Vars.IndiceVariable("ICONEOPACITE"))
            ' The outer Catch swallows any conversion error not handled inside and skips every
            ' assignment after the failing one. For example, a non-numeric width leaves Height and
            ' Opacite at their previous values.
            Try
                If ICONEINDICE >= 0 Then
                    Try
                        ' A number that is not a member, such as "500", is still assigned and then
                        ' matches no case in DrawPuce, so nothing is drawn. Text that does not
                        ' convert to a Short falls back to Aucune.
                        Icone = CShort(St(ICONEINDICE))
                    Catch ex As Exception
                        Icone = TypeIcone.Aucune
                    End Try
                Else
                    Icone = TypeIcone.Aucune
                End If
                If ICONEFILE >= 0 Then
                    Filename = St(ICONEFILE)
                End If
                If IndiceIsIcone >= 0 Then
                    IsIcone = CShort(St(IndiceIsIcone)) <> 0
                Else
                    IsIcone = False
                End If

                ' The colour changes only when all three channel columns exist. A channel outside
                ' 0 to 255 makes Color.FromArgb throw; the outer Catch absorbs it, leaving
                ' TransColor and every later field untouched.
                If ICONETRANSR >= 0 And ICONETRANSG >= 0 And ICONETRANSB >= 0 Then
                    iRed = CShort(St(ICONETRANSR))
                    iGreen = CShort(St(ICONETRANSG))
                    iBlue = CShort(St(ICONETRANSB))
                    TransColor = Color.FromArgb(iRed, iGreen, iBlue)
                End If
                If ISICONETRANSPARENT >= 0 Then
                    IsTransparent = CShort(St(ISICONETRANSPARENT)) <> 0
                Else
                    IsTransparent = False
                End If

                If ICONEWIDTH >= 0 Then
                    Width = CShort(St(ICONEWIDTH))
                End If
                If ICONEHEIGHT >= 0 Then
                    Height = CShort(St(ICONEHEIGHT))
                End If
                If ICONEOPACITE >= 0 Then
                    Opacite = CShort(St(ICONEOPACITE))
                    ' Out-of-range values are replaced, not saturated: both "150" and "-5" become
                    ' 100.
                    If Opacite > 100 Or Opacite < 0 Then
                        Opacite = 100
                    End If
                End If
            Catch ex As Exception

            End Try


        End Sub

        ''' <summary>
        ''' Paints the icon centred on (x, y) when IsIcone is True. With Width and Height of 16, the
        ''' rectangle is (-8, -8, 16, 16) in the translated space, so its middle falls exactly on
        ''' the point.
        ''' </summary>
        Overloads Sub Draw(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal Back As MyBackground)

            If IsIcone Then
                ' The test uses the point itself, before any translation, so an icon whose centre
                ' is clipped away is not drawn at all.
                If Not g.Clip.IsVisible(x, y) Then
                    Return

                End If
                ' Saving the state before translating lets Restore undo both the translation and
                ' the clip that DrawPuce widens.
                Dim s = g.Save
                g.TranslateTransform(CType(x, Single), CType(y, Single))
                DrawPuce(g, New Rectangle(-Width / 2, -Height / 2, Width, Height), Back)
                g.Restore(s)
            End If

        End Sub

        ''' <summary>
        ''' Chooses the drawing routine from Icone. The Union adds R to the clip region so the icon
        ''' is not cut by the existing clip. A caller other than Draw keeps this widened clip
        ''' afterwards.
        ''' </summary>
        Sub DrawPuce(ByVal g As System.Drawing.Graphics, ByVal RG As System.Drawing.Rectangle, ByVal Back As MyBackground)
            ' Returns without drawing when no part of R lies inside the current clip.
            If Not g.Clip.IsVisible(RG, g) Then
                Return
            End If
            Dim R As Rectangle = RG
            g.SetClip(R, Drawing2D.CombineMode.Union)
            Select Case Icone
                Case TypeIcone.Carre
                    DrawCarre(g, R, Back)
                Case TypeIcone.Disque
                    DrawDisque(g, R, Back)
                Case TypeIcone.Etoile
                    DrawForme(g, GetEtoile(R), Back)
                Case TypeIcone.Triangle
                    DrawForme(g, GetTriangle(R), Back)
                Case TypeIcone.Croix
                    ' Draws the same plus as the Plus case, centred on the rectangle and turned by
                    ' -45 degrees so its arms form an X.
                    Dim s = g.Save
                    g.TranslateTransform(CType(R.X + R.Width / 2, Single), CType(R.Y + R.Height / 2, Single))
                    g.RotateTransform(-45)
                    DrawPath(g, GetPlus(R), Back)
                    g.Restore(s)
                Case TypeIcone.Diamant
                    Dim s = g.Save
                    ' Rotating a square by 45 degrees about its centre turns it into a diamond. RR
                    ' is centred on the new origin so the square turns in place.
                    g.TranslateTransform((R.X + R.Width / 2), (R.Y + R.Height / 2))
                    g.RotateTransform(45)
                    Dim RR As New RectangleF(CType(-R.Width / 2, Single), CType(-R.Height / 2, Single), R.Width, R.Height)
                    DrawCarre(g, RR, Back)
                    g.Restore(s)
                Case TypeIcone.Moins
                    ' Draws a bar across the middle third of the rectangle; for R with top 0 and
                    ' height 18, it spans y 6 to 12.
                    Dim RR As New RectangleF(R.Left, CType(R.Top + 0.3333333333333333 * R.Height, Single), R.Width, CType(0.3333333333333333 * R.Height, Single))
                    DrawCarre(g, RR, Back)
                Case TypeIcone.Plus
                    ' The points from GetPlus are taken relative to the translated origin at the
                    ' rectangle's centre.
                    Dim s = g.Save
                    g.TranslateTransform(CType(R.X + R.Width / 2, Single), CType(R.Y + R.Height / 2, Single))
                    DrawPath(g, GetPlus(R), Back)
                    g.Restore(s)
                Case TypeIcone.TriangleInverse
                    DrawForme(g, GetTriangleInverse(R), Back)
                Case TypeIcone.Camping
                    DrawCamping(g, R, Back)
                Case TypeIcone.Eglise
                    DrawEglise(g, R, Back)
                Case TypeIcone.Hopital
                    DrawHopital(g, R, Back)
                Case TypeIcone.Aeroport
                    DrawAeroport(g, R, Back)
                Case TypeIcone.Port

                Case TypeIcone.Travaux1, _
                     TypeIcone.Chantier1, _
                     TypeIcone.Chantier2, _
                     TypeIcone.Courrier1, _
                     TypeIcone.Courrier2, _
                     TypeIcone.Electricite, _
                     TypeIcone.Radioactivite, _
                     TypeIcone.Information, _
                     TypeIcone.Maison, _
                     TypeIcone.Pharmacie, _
                     TypeIcone.Video1, _
                     TypeIcone.Video2
                    ' Icone.ToString yields the member name, such as "Maison", which DrawIcon
                    ' turns into the resource name "Maison.ico".
                    DrawIcon(g, R, Icone.ToString)
                Case TypeIcone.Averses, _
                     TypeIcone.AversesNeige, _
                     TypeIcone.BellesEclaircies, _
                     TypeIcone.Brouillard, _
                     TypeIcone.BrouillardGivrant, _
                     TypeIcone.Bruines, _
                     TypeIcone.Couvert, _
                     TypeIcone.Neige, _
                     TypeIcone.NeigeFaible, _
                     TypeIcone.Orages, _
                     TypeIcone.OragesIsoles, _
                     TypeIcone.Pluies, _
                     TypeIcone.Soleil, _
                     TypeIcone.SoleilVoile, _
                     TypeIcone.TresNuageux, _
                     TypeIcone.Variable, _
                     TypeIcone.VentEst, _
                     TypeIcone.VentNord, _
                     TypeIcone.VentNordEst, _
                     TypeIcone.VentNordOuest, _
                     TypeIcone.VentOuest, _
                     TypeIcone.VentSud, _
                     TypeIcone.VentSudEst, _
                     TypeIcone.VentSudOuest, _
                     TypeIcone.Verglas
                    ' Weather pictures are embedded .jpg files. White is passed as the key colour,
                    ' so the IsTransparent and TransColor fields play no part here.
                    DrawBMP(g, R, Icone.ToString & ".jpg", True, Color.White)


                Case TypeIcone.Aucune
                    ' Draws the external file named by Filename.
                    DrawBMPFile(g, R)
            End Select

        End Sub

        ''' <summary>
        ''' Reads the embedded icon, builds a copy sized R.Width by R.Height, and draws it only if R
        ''' is visible. The resized icon, the source icon and the stream are then disposed in that
        ''' order.
        ''' </summary>
        Sub DrawIcon(ByVal g As Graphics, ByVal R As Rectangle, ByVal NomRessource As String)
            Dim _myAssembly As Assembly = Assembly.GetExecutingAssembly()
            Dim fromStream As System.IO.Stream = _
                    _myAssembly.GetManifestResourceStream("" & NomRessource & ".ico")
            Dim fromic As New Icon(fromStream)
            Dim Toic As New Icon(fromic, R.Width, R.Height)
            If g.IsVisible(R) Then
                g.DrawIcon(Toic, R)
            End If
            Toic.Dispose()
            fromic.Dispose()
            fromStream.Dispose()
        End Sub

        ''' <summary>
        ''' Draws an embedded bitmap stretched to R, with the Opacite field applied as alpha. The
        ''' parameters IsTransparent and TransColor hide the fields of the same name. The Finally
        ''' block releases whatever was created, even when decoding or drawing throws.
        ''' </summary>
        Sub DrawBMP(ByVal g As Graphics, ByVal R As Rectangle, ByVal NomRessource As String, ByVal IsTransparent As Boolean, ByVal TransColor As Color)

            Dim _myAssembly As Assembly = Assembly.GetExecutingAssembly()
            Dim fromStream As System.IO.Stream = _
                    _myAssembly.GetManifestResourceStream("" & NomRessource)
            Dim fromBmp As Bitmap = Nothing
            Dim ToBmp As Bitmap = Nothing
            Dim ImageAttributes As ImageAttributes = Nothing
            Try
            fromBmp = New Bitmap(CType(fromStream, System.IO.Stream))
            If IsTransparent Then
                fromBmp.MakeTransparent(TransColor)
            End If
            ' The resize runs after MakeTransparent, so the key colour is removed at the source
            ' resolution before scaling.
            ToBmp = New Bitmap(fromBmp, R.Width, R.Height)
            ImageAttributes = New ImageAttributes
            Dim CM As New ColorMatrix
            ' This is an identity colour matrix except for the alpha scale at [3, 3]. Opacite 40
            ' gives 40 / 100 = 0.4, because / is floating-point division in Visual Basic, so each
            ' pixel keeps 40% of its alpha.
            Dim matrix As Single(,) = New Single(4, 4) {{1, 0, 0, 0, 0}, _
                                                        {0, 1, 0, 0, 0}, _
                                                        {0, 0, 1, 0, 0}, _
                                                        {0, 0, 0, Opacite / 100, 0}, _
                                                        {0, 0, 0, 0, 1}}
            ' Copies the array into the ColorMatrix one element at a time.
            For X As Short = 0 To 4
                For Y As Short = 0 To 4
                    CM(X, Y) = matrix(X, Y)
                Next
            Next
            ImageAttributes.SetColorMatrix(CM)

            If g.IsVisible(R) Then
                g.DrawImage(ToBmp, R, 0, 0, ToBmp.Width, ToBmp.Height, System.Drawing.GraphicsUnit.Pixel, ImageAttributes)
            End If
            Finally
                If ImageAttributes IsNot Nothing Then ImageAttributes.Dispose()
                If ToBmp IsNot Nothing Then ToBmp.Dispose()
                If fromBmp IsNot Nothing Then fromBmp.Dispose()
                If fromStream IsNot Nothing Then fromStream.Dispose()
            End Try
        End Sub
        ''' <summary>
        ''' Follows the same steps as DrawBMP, but reads from the Filename path and uses the
        ''' IsTransparent and TransColor fields. When no file exists at Filename, nothing is drawn.
        ''' </summary>
        Sub DrawBMPFile(ByVal g As Graphics, ByVal R As Rectangle)
            If IO.File.Exists(Filename) Then

                Dim fromBmp As New Bitmap(Filename)
                If IsTransparent Then
                    fromBmp.MakeTransparent(TransColor)
                End If
                Dim ToBmp As New Bitmap(fromBmp, R.Width, R.Height)
                Dim ImageAttributes As New ImageAttributes
                Dim CM As New ColorMatrix
                Dim matrix As Single(,) = New Single(4, 4) {{1, 0, 0, 0, 0}, _
                                                            {0, 1, 0, 0, 0}, _
                                                            {0, 0, 1, 0, 0}, _
                                                            {0, 0, 0, Opacite / 100, 0}, _
                                                            {0, 0, 0, 0, 1}}
                For X As Short = 0 To 4
                    For Y As Short = 0 To 4
                        CM(X, Y) = matrix(X, Y)
                    Next
                Next
                ImageAttributes.SetColorMatrix(CM)

                If g.IsVisible(R) Then
                    g.DrawImage(ToBmp, R, 0, 0, ToBmp.Width, ToBmp.Height, System.Drawing.GraphicsUnit.Pixel, ImageAttributes)
                End If
                ImageAttributes.Dispose()
                ToBmp.Dispose()
                fromBmp.Dispose()
            End If

        End Sub
#Region "Dessins"
        ''' <summary>
        ''' Fills and outlines R with both flags forced on. The flags are set on the object returned
        ''' by mBack.Clone, not on mBack. The interior is drawn before the border, so whatever the
        ''' border paints lands on top.
        ''' </summary>
        Private Sub DrawCarre(ByVal g As System.Drawing.Graphics, ByVal R As Rectangle, ByVal mBack As MyBackground)
            Dim B As MyBackground
            Dim P As New Drawing2D.GraphicsPath
            P.AddRectangle(R)
            B = mBack.Clone
            B.Interieur.IsBack = True
            B.Bord.IsBord = True
            B.Interieur.Draw(g, P)
            B.Bord.Draw(g, P, True)
            P.Dispose()
        End Sub
        ''' <summary>
        ''' In this variant, IsPlein decides the fill flag, and Bord.IsBord keeps whatever value the
        ''' clone carries.
        ''' </summary>
        Private Sub DrawCarre(ByVal g As System.Drawing.Graphics, ByVal R As Rectangle, ByVal IsPlein As Boolean, ByVal mBack As MyBackground)
            Dim P As New Drawing2D.GraphicsPath
            Dim B As MyBackground
            B = mBack.Clone
            B.Interieur.IsBack = IsPlein
            P.AddRectangle(R)
            B.Interieur.Draw(g, P)
            B.Bord.Draw(g, P, True)
            P.Dispose()
        End Sub
        ''' <summary>
        ''' RectangleF version, used for the rotated Diamant square and the Moins bar, whose
        ''' coordinates are fractional.
        ''' </summary>
        Private Sub DrawCarre(ByVal g As System.Drawing.Graphics, ByVal R As RectangleF, ByVal mBack As MyBackground)
            Dim P As New Drawing2D.GraphicsPath
            Dim B As MyBackground
            P.AddRectangle(R)
            B = mBack.Clone
            B.Interieur.IsBack = True
            B.Bord.IsBord = True
            B.Interieur.Draw(g, P)
            B.Bord.Draw(g, P, True)
            P.Dispose()
        End Sub
        ''' <summary>
        ''' Draws a disc in R with fill and border forced on. Interieur receives R as a RectangleF,
        ''' and Bord receives the integer Rectangle.
        ''' </summary>
        Private Sub DrawDisque(ByVal g As System.Drawing.Graphics, ByVal R As Rectangle, ByVal mBack As MyBackground)
            Dim B As MyBackground
            B = mBack.Clone
            B.Interieur.IsBack = True
            B.Bord.IsBord = True
            B.Interieur.DrawDisque(g, CType(R, RectangleF))
            B.Bord.DrawDisque(g, R)
        End Sub
        ''' <summary>
        ''' As above, but IsPlein sets the fill flag and the border flag is left as cloned.
        ''' </summary>
        Private Sub DrawDisque(ByVal g As System.Drawing.Graphics, ByVal R As Rectangle, ByVal IsPlein As Boolean, ByVal mBack As MyBackground)
            Dim B As MyBackground
            B = mBack.Clone
            B.Interieur.IsBack = IsPlein
            B.Interieur.DrawDisque(g, CType(R, RectangleF))
            B.Bord.DrawDisque(g, R)
        End Sub

        ''' <summary>
        ''' Joins the points into a closed polygon, the last point linked back to the first, then
        ''' fills and outlines it with both flags forced on.
        ''' </summary>
        Private Sub DrawForme(ByVal g As System.Drawing.Graphics, ByVal Op() As System.Drawing.PointF, ByVal mBack As MyBackground)
            Dim P As New Drawing2D.GraphicsPath
            P.AddLines(Op)
            P.CloseFigure()
            Dim B As MyBackground
            B = mBack.Clone
            B.Interieur.IsBack = True
            B.Bord.IsBord = True
            B.Interieur.Draw(g, P)
            B.Bord.Draw(g, P, True)
            P.Dispose()
        End Sub
        ''' <summary>
        ''' Polygon variant where IsPlein decides the fill flag while the border flag stays as
        ''' cloned; used for the hospital plus and the tent.
        ''' </summary>
        Private Sub DrawForme(ByVal g As System.Drawing.Graphics, ByVal Op() As System.Drawing.PointF, ByVal IsPlein As Boolean, ByVal mBack As MyBackground)
            Dim P As New Drawing2D.GraphicsPath
            Dim B As MyBackground
            B = mBack.Clone
            B.Interieur.IsBack = IsPlein
            P.AddLines(Op)
            P.CloseFigure()
            B.Interieur.Draw(g, P)
            B.Bord.Draw(g, P, True)
            P.Dispose()
        End Sub

        ''' <summary>
        ''' Performs the same steps as the three-argument DrawForme.
        ''' </summary>
        Private Sub DrawPath(ByVal g As System.Drawing.Graphics, ByVal Op() As System.Drawing.PointF, ByVal mBack As MyBackground)
            Dim P As New Drawing2D.GraphicsPath
            P.AddLines(Op)
            P.CloseFigure()
            Dim B As MyBackground
            B = mBack.Clone
            B.Interieur.IsBack = True
            B.Bord.IsBord = True
            B.Interieur.Draw(g, P)
            B.Bord.Draw(g, P, True)
            P.Dispose()
        End Sub

        ''' <summary>
        ''' Draws only the border along a vertical segment placed at Pct percent of the width,
        ''' PctWidth percent of the height long and centred vertically. With R 16 high and PctWidth
        ''' 100, Decy is 0 and the line runs the full height. The interior flag is set but the
        ''' interior is never drawn.
        ''' </summary>
        Private Sub DrawVerticaleLigne(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.Rectangle, ByVal Pct As Integer, ByVal PctWidth As Integer, ByVal mBack As MyBackground)
            Dim P As System.Drawing.Drawing2D.GraphicsPath
            Dim B As MyBackground
            Dim P1, P2 As System.Drawing.Point
            Dim Decy As Integer
            Decy = (R.Height - (R.Height * PctWidth / 100)) / 2
            P1 = New System.Drawing.Point(R.X + R.Width * Pct / 100, R.Y + Decy)
            P2 = New System.Drawing.Point(R.X + R.Width * Pct / 100, R.Y + R.Height - Decy)
            P = New System.Drawing.Drawing2D.GraphicsPath
            P.AddLine(P1, P2)
            B = mBack.Clone
            B.Interieur.IsBack = True
            B.Bord.IsBord = True
            B.Bord.Draw(g, P, False)
            P.Dispose()
        End Sub
        ''' <summary>
        ''' Horizontal counterpart, placed at Pct percent of the height, PctWidth percent of the
        ''' width long and centred. For R (0, 0, 16, 16), Pct 25 and PctWidth 50 give Decx 4 and a
        ''' line from (4, 4) to (12, 4).
        ''' </summary>
        Private Sub DrawHorizontaleLigne(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.Rectangle, ByVal Pct As Integer, ByVal PctWidth As Integer, ByVal mBack As MyBackground)
            Dim P As System.Drawing.Drawing2D.GraphicsPath
            Dim B As MyBackground
            Dim P1, P2 As System.Drawing.Point
            Dim Decx As Integer
            Decx = (R.Width - (R.Width * PctWidth / 100)) / 2
            P1 = New System.Drawing.Point(R.X + Decx, R.Y + R.Height * Pct / 100)
            P2 = New System.Drawing.Point(R.X + R.Width - Decx, R.Y + R.Height * Pct / 100)
            P = New System.Drawing.Drawing2D.GraphicsPath
            P.AddLine(P1, P2)
            B = mBack.Clone
            B.Interieur.IsBack = True
            B.Bord.IsBord = True
            B.Bord.Draw(g, P, False)
            P.Dispose()
        End Sub

        ''' <summary>
        ''' Draws a filled square with a filled plus on top, the plus centred on R as in the Plus
        ''' case of DrawPuce.
        ''' </summary>
        Private Sub DrawHopital(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.Rectangle, ByVal mBack As MyBackground)
            DrawCarre(g, R, mBack)
            Dim S As Drawing.Drawing2D.GraphicsState
            S = g.Save
            g.TranslateTransform(CType(R.X + R.Width / 2, Single), CType(R.Y + R.Height / 2, Single))
            DrawForme(g, GetPlus(R), True, mBack)
            g.Restore(S)
        End Sub

        ''' <summary>
        ''' For R (0, 0, 16, 16), the body is the rectangle (4, 8, 8, 8). A vertical line runs down
        ''' x 8 over the full height, and the crossbar from (4, 4) to (12, 4) completes the cross
        ''' above it.
        ''' </summary>
        Private Sub DrawEglise(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.Rectangle, ByVal mBack As MyBackground)
            Dim RR As System.Drawing.Rectangle
            RR = New Rectangle(CType(R.X + R.Width / 4, Integer), CType(R.Y + R.Height / 2, Integer), CType(R.Width / 2, Integer), CType(R.Height / 2, Integer))
            DrawCarre(g, RR, True, mBack)
            DrawVerticaleLigne(g, R, 50, 100, mBack)
            DrawHorizontaleLigne(g, R, 25, 50, mBack)

        End Sub

        ''' <summary>
        ''' Draws a plane with a pen in the Col1 colour of Interieur, at Interieur's opacity. For R
        ''' (0, 0, 16, 16), the fuselage pen is Ceiling(16 / 4) = 4 pixels wide and runs up the
        ''' centre line, with the round cap at the top end. The wings use half that width, 2,
        ''' running from (8, 5) out to the left and right edges at y 11.
        ''' </summary>
        Private Sub DrawAeroport(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.Rectangle, ByVal mBack As MyBackground)
            Dim P As System.Drawing.Pen
            P = New Pen(MyColor.OpacityColor(mBack.Interieur.Col1, CType(mBack.Interieur.Opacite, Short)), CType(Math.Ceiling(R.Width / 4), Single))
            P.DashStyle = Drawing2D.DashStyle.Solid
            P.EndCap = Drawing2D.LineCap.Round
            g.DrawLine(P, New System.Drawing.Point(CType(R.X + R.Width / 2, Integer), R.Y + R.Height), New System.Drawing.Point(CType(R.X + R.Width / 2, Integer), R.Y))
            P.Width = CType(Math.Ceiling(P.Width / 2), Single)
            g.DrawLine(P, New System.Drawing.Point(CType(R.X + R.Width / 2, Integer), CType(R.Y + 0.3333333333333333 * R.Height, Integer)), New System.Drawing.Point(R.X, CType(R.Y + 0.6666666666666666 * R.Height, Integer)))
            g.DrawLine(P, New System.Drawing.Point(CType(R.X + R.Width / 2, Integer), CType(R.Y + 0.3333333333333333 * R.Height, Integer)), New System.Drawing.Point(CType(R.X + R.Width, Integer), CType(R.Y + 0.6666666666666666 * R.Height, Integer)))
            P.Dispose()
        End Sub

        ''' <summary>
        ''' Fills the polygon from GetCamping, then adds two 1-pixel poles in the Color1 of Bord.
        ''' For R (0, 0, 16, 16), both poles start at (8, 3) and rise to (6, 0) and (10, 0).
        ''' </summary>
        Private Sub DrawCamping(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.Rectangle, ByVal mBack As MyBackground)
            Dim P As System.Drawing.Pen
            DrawForme(g, GetCamping(R), True, mBack)
            P = New Pen(MyColor.OpacityColor(mBack.Bord.Color1, CType(mBack.Interieur.Opacite, Short)), 1)
            g.DrawLine(P, New System.Drawing.Point(CType(R.X + R.Width / 2, Integer), CType(R.Top + R.Height / 5, Integer)), New System.Drawing.Point(CType(R.X + 0.4 * R.Width, Integer), CType(R.Y, Integer)))
            g.DrawLine(P, New System.Drawing.Point(CType(R.X + R.Width / 2, Integer), CType(R.Top + R.Height / 5, Integer)), New System.Drawing.Point(CType(R.X + 0.6 * R.Width, Integer), CType(R.Y, Integer)))
            P.Dispose()
        End Sub

#End Region

        ''' <summary>
        ''' Returns a new instance with the eight fields copied. Filename is an immutable string and
        ''' TransColor a structure, so the copy shares nothing mutable with this one.
        ''' </summary>
        Function Clone() As Object Implements System.ICloneable.Clone
            Dim I As New MyBackIcone
            I.Icone = Icone
            I.Filename = Filename
            I.IsIcone = IsIcone
            I.Width = Width
            I.Height = Height
            I.IsTransparent = IsTransparent
            I.TransColor = TransColor
            I.Opacite = Opacite
            Clone = I
        End Function

#End Region

#Region "Serialisation"

        ''' <summary>
        ''' Deserialization constructor. MyClass.New runs first so the field defaults are in place,
        ''' then MySerialiseur.SetValues is given this instance and info.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyClass.New()
            MySerialiseur.SetValues(Me, info)
        End Sub
        ''' <summary>
        ''' Writing goes through MySerialiseur.GetValues on this instance, while reading goes
        ''' through SetValues in the constructor above.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info)
        End Sub


#End Region

    End Class

End Namespace
