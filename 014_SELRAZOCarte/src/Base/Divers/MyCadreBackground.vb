' Holds the background settings of a map page: the fill of the whole page (Back), the fill of the
' drawing frame (BackCadre), the frame border (Bord) and a drop-shadow effect with a thickness,
' colour and opacity. Oc supplies the page size and the drawing frame, so it must be set before
' any drawing method runs. Draw paints the page fill outside the frame and then the border,
' DrawCadre fills the frame, and DrawEffet3D casts the shadow of the map shapes. The settings
' round-trip through XML with GetXML and SetXML, are edited through dialogs, and are exposed as
' three layer options through ICalque.
#Region "Imports"

Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Serialisation
Imports Selrazo.Carte.UtilityAlgo.GestTriangle


Imports System.Xml
Imports System.Xml.XPath
Imports System.Text

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms

Imports System.Runtime.Serialization
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config


#End Region
Namespace Base.Divers
    ''' <summary>
    ''' Represente les caracteristiques d'arriere plan d'une carte
    ''' : Couleur, bordure...
    ''' Represente egalement l'ensemble des traitements de calques pour les objets carte
    ''' ainsi que les options utilisateurs.....
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public Class MyCadreBackground
        Implements System.ICloneable, ISerializable, ICalque


#Region "Proprietes de classes"
        ''' <summary>
        ''' Page that this background belongs to; it supplies the width, height and drawing frame,
        ''' and it receives the redraw calls from CalqueSetOption.
        ''' </summary>
        Public Oc As ICarte
        Private mBord As MyBord
        Private mBack As MyInterieur
        Private mBackCadre As MyInterieur
        Public Is3DEffect As Boolean = False
        ''' <summary>
        ''' Shadow settings: EpEffect is the number of copies offset one pixel further each time,
        ''' and OpaciteEffect is a percentage from 0 to 100 applied to ColEffect.
        ''' </summary>
        Public EpEffect As Integer = 4
        Public ColEffect As Color = Color.Black
        Public OpaciteEffect As Integer = 30
#End Region

#Region "Proprietes de classe"

        ''' <summary>
        ''' Starts from the page and frame fills in the map configuration and a border named Defaut.
        ''' </summary>
        Sub New()
            mBack = New MyInterieur(Déclarations.CONFIG.CARTE.BackArrierePlan)
            mBackCadre = New MyInterieur(Déclarations.CONFIG.CARTE.BackCadre)
            mBord = New MyBord("Defaut")

        End Sub




        ''' <summary>
        ''' La bordure
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Bord() As MyBord
            Get
                Return mBord
            End Get
            Set(ByVal value As MyBord)
                mBord = value
            End Set
        End Property
        ''' <summary>
        ''' Conteneur de couleur de back de la totalité du fond
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Back() As MyInterieur
            Get
                Return mBack
            End Get
            Set(ByVal value As MyInterieur)
                mBack = value
            End Set
        End Property



        ''' <summary>
        ''' Conteneur de couleur de back de la cadre de dessin
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property BackCadre() As MyInterieur
            Get
                Return mBackCadre
            End Get
            Set(ByVal value As MyInterieur)
                mBackCadre = value
            End Set
        End Property
#End Region

#Region "Xml Serialization"
        ''' <summary>
        ''' Every child element is optional, and a missing one keeps the current value. Paths are
        ''' relative to the iterator's current node, matching the children that GetXML writes inside
        ''' ArrierePlan, including the frame fill under Cadre/Back.
        ''' </summary>
        Public Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator)
            Dim I As XPathNodeIterator
            I = It.Current.Select("Back")
            If I.MoveNext Then Me.Back.SetXMLAll(I)

            I = It.Current.Select("Cadre/Back")
            If I.MoveNext Then Me.BackCadre.SetXMLAll(I)

            I = It.Current.Select("Bord")
            If I.MoveNext Then Bord.SetXMLAll(I)

            I = It.Current.Select("Is3DEffect")
            ' Boolean.Parse and Integer.Parse throw on malformed text, so a bad value stops the
            ' load part way, with the fields read before it already applied.
            If I.MoveNext Then Me.Is3DEffect = Boolean.Parse(I.Current.Value)

            I = It.Current.Select("EpEffect")
            If I.MoveNext Then Me.EpEffect = Integer.Parse(I.Current.Value)
            I = It.Current.Select("ColEffect")
            If I.MoveNext Then Me.ColEffect = MyXML.GetColorFromXML(I)
            I = It.Current.Select("OpaciteEffect")
            If I.MoveNext Then Me.OpaciteEffect = Integer.Parse(I.Current.Value)
        End Sub


        ''' <summary>
        ''' niveau sets the indentation depth passed to MyXML. With IsHeader True, an XML
        ''' declaration and a blank line come first; otherwise the output is a fragment to embed in
        ''' a larger document.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim sb As New StringBuilder
            Dim niveauInterne As String
            Dim s As String = ""
            For i As Integer = 1 To niveau
                s += vbTab
            Next
            niveauInterne = s + vbTab
            If IsHeader Then
                sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
                sb.Append(vbCrLf)
                sb.Append(vbCrLf)
            End If

            ' Back
            MyXML.SetBaliseOuvre(sb, niveau, "ArrierePlan")
            sb.Append(Me.Back.GetXML(False, niveau + 1))

            ' Cadre de Dessin
            MyXML.SetBaliseOuvre(sb, niveau + 1, "Cadre")
            sb.Append(Me.BackCadre.GetXML(False, niveau + 2))
            MyXML.SetBaliseFerme(sb, niveau + 1, "Cadre")
            ' Bord
            sb.Append(Bord.GetXML(False, niveau + 1))

            'Effet 3D
            MyXML.SetBalise(sb, niveau + 1, "Is3DEffect", Me.Is3DEffect.ToString)
            MyXML.SetBalise(sb, niveau + 1, "EpEffect", Me.EpEffect.ToString)
            MyXML.SetBaliseColor(sb, niveau + 1, "ColEffect", Me.ColEffect)
            MyXML.SetBalise(sb, niveau + 1, "OpaciteEffect", Me.OpaciteEffect.ToString)
            MyXML.SetBaliseFerme(sb, niveau, "ArrierePlan")

            Return sb.ToString
        End Function

        ''' <summary>
        ''' Text form of the settings: the page fill, then the frame fill tagged Cadre, then the
        ''' shadow only when Is3DEffect is on; the border is not written. The colour is reduced to
        ''' its nearest named colour, so an exact colour does not survive, and with default values
        ''' the shadow part reads Ep3D = 4 and Opacite3D = 30.
        ''' </summary>
        Public Function GetSyntaxeCOUCHEMSH() As String
            Dim S As String = " "
            ' Back
            S += "  ArrierePlan "
            S += Me.Back.GetSyntaxeCOUCHEMSH("")
            S = S + Me.BackCadre.GetSyntaxeCOUCHEMSH("Cadre")

            If Me.Is3DEffect Then
                S += " Is3D "
                S += "Ep3D = " & Me.EpEffect.ToString & " "
                S += "Col3D = " & MyColor.GetNearestNamedColor(Me.ColEffect).Name & " "
                S += "Opacite3D = " & Me.OpaciteEffect.ToString

            End If
            Return S
        End Function
#End Region

#Region "Methodes diverses"
        ''' <summary>
        ''' Takes clones so that this object shares no fill or border instance with B; Oc is not
        ''' copied.
        ''' </summary>
        Friend Sub GetProprietesFromBackground(B As MyCadreBackground)
            Me.Back = B.Back.Clone
            Me.BackCadre = B.BackCadre.Clone
            Me.Bord = B.Bord.Clone
            Me.Is3DEffect = B.Is3DEffect
            Me.EpEffect = B.EpEffect
            Me.ColEffect = B.ColEffect
            Me.OpaciteEffect = B.OpaciteEffect

        End Sub

        ''' <summary>
        ''' On OK the dialog's edited copy is applied through GetProprietesFromBackground and True
        ''' is returned; Cancel changes nothing.
        ''' </summary>
        Public Function SetCadreBackGround() As Boolean
            Dim F As New Carte.Formes.Proprietes.ArrierePlan(Me)
            If F.ShowDialog() = DialogResult.OK Then
                'Application du Background de la feuille'

                GetProprietesFromBackground(F.mBack)
                F.Dispose()
                Return True
            Else
                F.Dispose()
                Return False

            End If

        End Function
#End Region

#Region "Methodes de dessin"

        Sub Draw(g As Graphics)
            ' The frame is excluded from the clip while the page fill is drawn, so the fill covers
            ' only the margin around the frame; restoring the saved state brings back the caller's
            ' clip.
            Dim RestoreClip As System.Drawing.Drawing2D.GraphicsState = g.Save
            g.ExcludeClip(Oc.CadreDessin)
            Back.DrawRectangle(g, New RectangleF(0, 0, Oc.GetWidth, Oc.GetHeight))
            g.Restore(RestoreClip)
            ' Si le rectangle dessin est differents de la taille de la feuille on dessine un cadre
            If Not Oc.CadreDessin.Equals(New Rectangle(0, 0, Oc.GetWidth, Oc.GetHeight)) Then
                ' For an 800x600 page whose frame is (0, 0, 800, 600), the rectangles are equal
                ' and no border is drawn.
                Bord.DrawRectangle(g, Oc.CadreDessin)
            End If
        End Sub
        ''' <summary>
        ''' Dessins du cadre de dessin (apres couleur d'arriere plan)
        ''' </summary>
        ''' <param name="g"></param>
        ''' <remarks></remarks>
        Sub DrawCadre(g As Graphics)
            BackCadre.DrawRectangle(g, Oc.CadreDessin)
        End Sub
        ''' <summary>
        ''' L'effet 3D somme toue tres pompe sur la classe Calque....
        ''' </summary>
        ''' <param name="g"></param>
        ''' <remarks></remarks>
        Public Sub DrawEffet3D(g As System.Drawing.Graphics)

            ' 1. Dessin de l'ombre
            Dim rgn As New Region()
            ' The shadow shape is the union of every path of every map; when Oc is not a MyCartes
            ' the region stays empty and nothing visible is drawn.
            rgn.MakeEmpty()

            ' là ça devient classiquement laid......
            If TypeOf Me.Oc Is MyCartes Then
                For Each LaCarte As MyCarte In CType(Oc, MyCartes)
                    For i As Integer = 0 To LaCarte.GetPath.Length - 1
                        rgn.Union(LaCarte.GetPath(i))
                    Next
                Next
            End If
            ' The shapes are painted once in ColEffect onto a transparent bitmap the size of the
            ' page, and that bitmap is then stamped several times.
            Dim b As New Bitmap(Oc.GetWidth, Oc.GetHeight)
            b.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
            Dim bg As Graphics = Graphics.FromImage(b)

            bg.Clear(Color.Transparent)

            Dim aBrush As New SolidBrush(Me.ColEffect)
            bg.FillRegion(aBrush, rgn)
            aBrush.Dispose()

            bg.Dispose()

            ' 2. Redimentionnement/Transparence


            Dim EtatClip As System.Drawing.Drawing2D.GraphicsState = g.Save
            ' Clipping to the frame and then excluding the shapes keeps the shadow outside the
            ' shapes and inside the drawing frame.
            Using Chemin As Drawing2D.GraphicsPath = Me.GetRoundedRectPath
                g.SetClip(Chemin)
            End Using

            g.ExcludeClip(rgn)

            Dim Attrib = New ImageAttributes()
            Dim cm As New ColorMatrix
            ' Identity matrix except the alpha row, which scales alpha by OpaciteEffect/100.
            Dim ComponentMatrix = New Single(4, 4) {{1.0F, 0, 0, 0, 0}, _
                                                     {0, 1.0F, 0, 0, 0}, _
                                                     {0, 0, 1.0F, 0, 0}, _
                                                     {0, 0, 0, CSng(Me.OpaciteEffect / 100), 0}, _
                                                     {0, 0, 0, 0, 1}}

            For i As Int16 = 0 To 4
                For j As Int16 = 0 To 4
                    cm(i, j) = ComponentMatrix(i, j)
                Next
            Next
            Attrib.SetColorMatrix(cm)

            ' ------------
            For i As Integer = 1 To Me.EpEffect
                Dim cadre As New Rectangle(i, i, b.Width, b.Height)
                g.DrawImage(b, cadre, 0, 0, b.Width, b.Height, GraphicsUnit.Pixel, Attrib)
            Next
            ' Restoring the saved state undoes both clip changes.
            g.Restore(EtatClip)
            rgn.Dispose()
            Attrib.Dispose()
            b.Dispose()

        End Sub

        ''' <summary>
        ''' Preview of the 3D effect in a W x H box: a sample zone on the map background, with its
        ''' shadow drawn EpEffect times one pixel further, in ColEffect at OpaciteEffect percent.
        ''' </summary>
        Public Sub DrawApercuEffet3D(ByVal g As Graphics, ByVal W As Integer, ByVal H As Integer)
            Dim Zone As New Rectangle(W \ 4, H \ 4, W \ 2, H \ 2)
            g.Clear(Color.White)
            If Is3DEffect Then
                ' Alpha is converted from the percentage to the 0-255 range; the default of 30
                ' gives 255*30/100 = 76.5, which CInt rounds to 76. Overlapping offset ellipses
                ' build up darker where they stack.
                Using Ombre As New SolidBrush(Color.FromArgb(CInt(255 * OpaciteEffect / 100), ColEffect))
                    For i As Integer = 1 To EpEffect
                        g.FillEllipse(Ombre, New Rectangle(Zone.X + i, Zone.Y + i, Zone.Width, Zone.Height))
                    Next
                End Using
            End If
            ' The sample zone is drawn last so that it covers the inner part of the shadow.
            g.FillEllipse(Brushes.LightGray, Zone)
            g.DrawEllipse(Pens.Black, Zone)
        End Sub

        ''' <summary>
        ''' The path holds only the plain frame rectangle, with no rounded corners; the caller owns
        ''' it and must dispose it, as DrawEffet3D does with Using.
        ''' </summary>
        Public Function GetRoundedRectPath() As Drawing2D.GraphicsPath
            Dim Chemin As New Drawing2D.GraphicsPath
            Chemin.AddRectangle(Oc.CadreDessin)

            GetRoundedRectPath = Chemin
        End Function
        Public Function GetRoundedReelRect() As RectangleF
            ' Converts the frame from page coordinates to real coordinates through
            ' Oc.GetReelBoundsFromPTPBox.
            Dim BD = Me.Oc.GetReelBoundsFromPTPBox(Oc.CadreDessin)
            Return BD.ToRectangleF
        End Function
#End Region

#Region "clone"
        ''' <summary>
        ''' Fills and border are cloned, while Oc is shared with the source.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim B As New MyCadreBackground
            With B

                .Back = Me.Back.Clone
                .BackCadre = Me.BackCadre.Clone
                .Bord = Me.Bord.Clone
                .Is3DEffect = Me.Is3DEffect
                .EpEffect = Me.EpEffect
                .ColEffect = Me.ColEffect
                .OpaciteEffect = Me.OpaciteEffect
                .Oc = Me.Oc
            End With
            Return B
        End Function
#End Region
#Region "Serialisation"
        ''' <summary>
        ''' The parameterless constructor sets the configuration defaults before MySerialiseur
        ''' applies the stored values.
        ''' </summary>
        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            Me.New()
            MySerialiseur.SetValues(Me, info)
        End Sub

        Public Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info)
        End Sub
#End Region

#Region "Couches"
        ''' <summary>
        ''' The three options are indexed 0 to 2 in the same order in CalqueOptionName,
        ''' CalqueSetOption and CalqueOptionVignette.
        ''' </summary>
        Public Function CalqueNbOption() As Integer Implements ICalque.CalqueNbOption
            Return 3
        End Function

        ''' <summary>
        ''' Any other index falls through and returns Nothing.
        ''' </summary>
        Public Function CalqueOptionName(Index As Integer) As String Implements ICalque.CalqueOptionName
            Select Case Index
                Case 0 : Return "Cadre"
                Case 1 : Return "Bordure"
                Case 2 : Return "Arrière plan"
            End Select
        End Function

        ''' <summary>
        ''' Each option opens its simple editor. Only when the editor reports a change are the frame
        ''' and background redrawn, then the final bitmap, and then the page invalidated so it
        ''' repaints. An unknown index does nothing.
        ''' </summary>
        Public Sub CalqueSetOption(Index As Integer) Implements ICalque.CalqueSetOption
            Select Case Index
                Case 0
                    If Me.BackCadre.SetInterieurSimple Then
                        Oc.RedrawCadreAP()
                        Oc.RedrawBMPFinal()
                        Oc.Invalidate()

                    End If
                Case 1
                    If Me.Bord.SetBordureSimple Then
                        ' Par ce que cela met a jour le rectangle de delimitation du dessin.
                        Oc.RedrawCadreAP()
                        Oc.RedrawBMPFinal()
                        Oc.Invalidate()

                    End If
                Case 2
                    If Me.Back.SetInterieurSimple Then
                        Oc.RedrawCadreAP()
                        Oc.RedrawBMPFinal()
                        Oc.Invalidate()
                    End If

            End Select

        End Sub

        Public Function CalqueOptionVignette(Index As Integer, W As Short, H As Short) As Bitmap Implements ICalque.CalqueOptionVignette

            ' Returns a new transparent bitmap of W by H that the caller owns; an unknown index
            ' leaves it blank.
            Dim bP As New Bitmap(W, H)
            Dim g As Graphics = Graphics.FromImage(bP)
            g.Clear(Drawing.Color.Transparent)
            Select Case Index
                Case 0
                    Dim b = New Rectangle(0, 0, W, H)
                    Dim p As New GraphicsPath
                    p.AddRectangle(b)
                    BackCadre.Draw(g, p)
                    p.Dispose()

                Case 1

                    ' The border sample is inset 3 pixels at the top and bottom, so H = 20 gives
                    ' the rectangle (0, 3, W, 14).
                    Dim b = New Rectangle(0, 3, W, H - 6)
                    Me.Bord.DrawRectangle(g, b)
                Case 2

                    Dim b = New Rectangle(0, 0, W, H)

                    Dim p As New GraphicsPath
                    p.AddRectangle(b)
                    Back.Draw(g, p)
                    p.Dispose()

            End Select
            g.Dispose()
            Return bP


        End Function

        Public Function CalqueHeight() As Short Implements ICalque.CalqueHeight
            Return 84

        End Function

        Public Function CalqueOptionHeight() As Short Implements ICalque.CalqueOptionHeight
            Return 84
        End Function

        Public Function CalqueIndexFromX(x As Short) As Short Implements ICalque.CalqueIndexFromX
            ' Int floors the quotient, so x from 36 to 51 gives 0, x = 68 gives 2, and any x below
            ' 36 gives a negative value, for example x = 35 gives -1.
            Return CShort(Int((x - 36) / 16))
        End Function
#End Region

    End Class
End Namespace
