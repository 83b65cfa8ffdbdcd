' Holds and draws the look of the map frame: a background over the whole surface, an interior fill
' for the frame rectangle Oc.CadreDessin, a border around it, and an optional drop-shadow effect.
' Settings travel through XML, where SetXML reads the elements GetXML writes, including the nested
' Cadre/Back element. They also travel through a text syntax from GetSyntaxeCOUCHEMSH, through
' binary serialization, and through property dialogs whose edited copy is applied by
' GetProprietesFromBackground. The ICalque members expose three editable options, indexed 0 frame,
' 1 border and 2 background, each with a preview and a dialog.
Imports SELRAZO.Config.Constantes
Imports SELRAZO.Carte.Geographie.Projection
Imports SELRAZO.Carte.Geographie.Projection.CalculGeom
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Outils
Imports SELRAZO.Config
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Drawing.Drawing2D

Namespace Base.Divers

<Serializable()> Public Class MyCadreBackground
    Implements ICloneable
    Implements ISerializable
    Implements ICalque

    Public Oc As ICarte
    Public mBord As New MyBordReseau("Defaut")
    Public mBack As New MyBackPathInterieur(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.BackArrierePlan)
    Public BackCadre As New MyBackPathInterieur(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.BackCadre)
    Public Is3DEffect As Boolean = False
    ''' <summary>
    ''' Shadow depth in pixels: DrawEffet3D draws the shadow mask this many times, offset by 1 up to
    ''' this value.
    ''' </summary>
    Public EpEffect As Integer = 4
    Public ColEffect As Color = Color.Black
    ''' <summary>
    ''' Shadow opacity in percent, turned into an alpha factor of OpaciteEffect / 100.
    ''' </summary>
    Public OpaciteEffect As Integer = 30

    Public Sub New()
    End Sub

#Region "xml"
    ''' <summary>
    ''' Each setting is read only when its element is present, so absent elements keep their current
    ''' values; malformed boolean or integer text makes Parse throw.
    ''' </summary>
    Public Sub SetXML(ByVal It As XPath.XPathNodeIterator)
        Dim n As XPath.XPathNodeIterator
        n = It.Current.Select("Back")
        If n.MoveNext Then
            mBack.SetXML(n)
        End If
        ' The frame fill sits inside a Cadre element, matching the nesting that GetXML writes.
        n = It.Current.Select("Cadre/Back")
        If n.MoveNext Then
            BackCadre.SetXML(n)
        End If
        n = It.Current.Select("Bord")
        If n.MoveNext Then
            mBord.SetXML(n)
        End If

        n = It.Current.Select("Is3DEffect")
        If n.MoveNext Then
            Is3DEffect = Boolean.Parse(n.Current.Value)
        End If
        n = It.Current.Select("EpEffect")
        If n.MoveNext Then
            EpEffect = Integer.Parse(n.Current.Value)
        End If
        n = It.Current.Select("ColEffect")
        If n.MoveNext Then
            ColEffect = MyXML.GetColorFromXML(n)
        End If
        n = It.Current.Select("OpaciteEffect")
        If n.MoveNext Then
            OpaciteEffect = Integer.Parse(n.Current.Value)
        End If
    End Sub
    ''' <summary>
    ''' niveau sets the indentation depth passed to the MyXML helpers, with children one level
    ''' deeper; IsHeader prepends an XML declaration for a standalone document.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Dim sb As New Text.StringBuilder(), s As String = "", t As String

        For i As Integer = 1 To niveau
            s &= vbTab
        Next
        t = s & vbTab
        If IsHeader Then
            sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
            sb.Append(vbCrLf)
            sb.Append(vbCrLf)
        End If
        MyXML.SetBaliseOuvre(sb, niveau, "ArrierePlan")
        sb.Append(mBack.GetXML(False, niveau + 1))
        MyXML.SetBaliseOuvre(sb, niveau + 1, "Cadre")
        sb.Append(BackCadre.GetXML(False, niveau + 2))
        MyXML.SetBaliseFerme(sb, niveau + 1, "Cadre")
        sb.Append(mBord.GetXML(False, niveau + 1))
        MyXML.SetBalise(sb, niveau + 1, "Is3DEffect", Is3DEffect.ToString)
        MyXML.SetBalise(sb, niveau + 1, "EpEffect", EpEffect.ToString)
        MyXML.SetBaliseColor(sb, niveau + 1, "ColEffect", ColEffect)
        MyXML.SetBalise(sb, niveau + 1, "OpaciteEffect", OpaciteEffect.ToString)
        MyXML.SetBaliseFerme(sb, niveau, "ArrierePlan")
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Builds a space-separated text form; the 3D settings are added only when Is3DEffect is set,
    ''' and the colour is reduced to the nearest named colour, so an unnamed colour does not come
    ''' back exactly.
    ''' </summary>
    Public Function GetSyntaxeCOUCHEMSH() As String
        GetSyntaxeCOUCHEMSH = " "
        GetSyntaxeCOUCHEMSH &= " " & " ArrierePlan "
        GetSyntaxeCOUCHEMSH &= mBack.GetSyntaxeCOUCHEMSH("")
        GetSyntaxeCOUCHEMSH &= BackCadre.GetSyntaxeCOUCHEMSH("Cadre")
        If Is3DEffect Then
            GetSyntaxeCOUCHEMSH &= " Is3D "
            GetSyntaxeCOUCHEMSH &= "Ep3D = " & EpEffect.ToString & " "
            GetSyntaxeCOUCHEMSH &= "Col3D = " & MyColor.GetNearestNamedColor(ColEffect).Name & " "
            GetSyntaxeCOUCHEMSH &= "Opacite3D = " & OpaciteEffect.ToString
        End If
    End Function
#End Region
    ''' <summary>
    ''' Clones the sub-objects so later edits to the dialog's copy do not reach this frame; Oc is
    ''' left unchanged.
    ''' </summary>
    Friend Sub GetProprietesFromBackground(ByVal B As MyCadreBackground)
        mBack = B.mBack.Clone
        BackCadre = B.BackCadre.Clone
        mBord = B.mBord.Clone
        Is3DEffect = B.Is3DEffect
        EpEffect = B.EpEffect
        ColEffect = B.ColEffect
        OpaciteEffect = B.OpaciteEffect
    End Sub
    ''' <summary>
    ''' Returns True after applying the dialog's edited copy on OK; no redraw happens here, so the
    ''' caller must trigger it.
    ''' </summary>
    Public Function SetCadreBackGround() As Boolean
        Dim f As New Formes.Proprietes.ArrierePlan(Me)
        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
            GetProprietesFromBackground(f.mBack)
            f.Close()
            f.Dispose()
            Return True
        End If
        f.Close()
        f.Dispose()
        Return False
    End Function

    ''' <summary>
    ''' Order matters: the background covers the whole surface from 0,0 to Oc.GetWidth by
    ''' Oc.GetHeight, then the frame fill and the border are painted over it inside the frame
    ''' rectangle.
    ''' </summary>
    Public Sub Draw(ByVal g As System.Drawing.Graphics)
        mBack.DrawRectangle(g, New Rectangle(0, 0, Oc.GetWidth, Oc.GetHeight))
        BackCadre.DrawRectangle(g, Oc.CadreDessin)
        mBord.DrawRectangle(g, Oc.CadreDessin)
    End Sub
    

    Public Sub DrawEffet3D(ByVal g As Graphics)
        ' The region collects every path of every map when Oc is a MyCartes; otherwise it stays
        ' empty and the mask below stays fully transparent.
        Dim R As New System.Drawing.Region, C As MyCarte, P() As Object
        R.MakeEmpty()
        If TypeOf Oc Is MyCartes Then
            For Each C In CType(Oc, MyCartes)
                P = C.GetPath
                For m As Integer = 0 To P.Length - 1
                    R.Union(P(m))
                Next
            Next
        End If

        ' The mask is a transparent bitmap the size of the surface, with the region filled in
        ' ColEffect.
        Dim b As New Bitmap(Oc.GetWidth, Oc.GetHeight)
        b.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
        Dim Gb As Graphics = Graphics.FromImage(b), s As New SolidBrush(Me.ColEffect)
        Gb.Clear(Color.Transparent)
        Gb.FillRegion(s, R)
        s.Dispose()
        Gb.Dispose()

        ' Clips to the frame rectangle minus the maps' own region, so the shadow shows only around
        ' the shapes inside the frame and never on top of them.
        Using pth As GraphicsPath = Me.GetRoundedRectPath
            g.SetClip(pth)
        End Using
        g.ExcludeClip(R)

        Dim ImgA As New System.Drawing.Imaging.ImageAttributes()
        Dim ColorM As New System.Drawing.Imaging.ColorMatrix()
        Dim v As Single = CSng(Me.OpaciteEffect / 100)

        ' La matrice de couleurs à partir du style VBdotNet MSDN
        Dim mtrx(,) As Single = {{1, 0, 0, 0, 0}, _
                                 {0, 1, 0, 0, 0}, _
                                 {0, 0, 1, 0, 0}, _
                                 {0, 0, 0, v, 0}, _
                                 {0, 0, 0, 0, 1}}
        For y As Short = 0 To 4
            For x As Short = 0 To 4
                ColorM(y, x) = mtrx(y, x)
            Next x
        Next y

        ImgA.SetColorMatrix(ColorM)

        ' Draws the mask EpEffect times, shifted 1 to EpEffect pixels right and down; with
        ' EpEffect 4 and OpaciteEffect 30, four copies at alpha 0.3 overlap, and areas covered by
        ' more copies come out darker.
        For i As Integer = 1 To Me.EpEffect
            Dim rectF As New System.Drawing.Rectangle(i, i, b.Width, b.Height)
            g.DrawImage(b, rectF, 0, 0, b.Width, b.Height, GraphicsUnit.Pixel, ImgA)
        Next
        R.Dispose()
        ImgA.Dispose()
        b.Dispose()

    End Sub
    ''' <summary>
    ''' Returns a plain rectangle path around Oc.CadreDessin; the caller owns and disposes it, as
    ''' DrawEffet3D does with Using.
    ''' </summary>
    Public Function GetRoundedRectPath() As GraphicsPath
        Dim Path As New GraphicsPath
        Path.AddRectangle(Oc.CadreDessin)
        Return Path
    End Function
    ''' <summary>
    ''' Converts the frame rectangle through Oc.GetReelBoundsFromPTPBox and returns it as a
    ''' RectangleF.
    ''' </summary>
    Public Function GetRoundedReelRect() As RectangleF
        Dim r As MyRectangleF = Oc.GetReelBoundsFromPTPBox(Oc.CadreDessin)
        Return r.ToRectangleF

    End Function

#Region "Clone/Dispose/serialisation"


    ''' <summary>
    ''' Sub-objects are cloned, while the Oc reference is shared between original and copy.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim C As New MyCadreBackground
        C.mBack = Me.mBack.Clone
        C.BackCadre = Me.BackCadre.Clone
        C.mBord = Me.mBord.Clone
        C.Is3DEffect = Me.Is3DEffect
        C.EpEffect = Me.EpEffect
        C.ColEffect = Me.ColEffect
        C.OpaciteEffect = Me.OpaciteEffect
        C.Oc = Me.Oc

        Return C
    End Function
#Region "serialisation"
    ' Il y a obligatoirement un constructeur qui déserialise
    ' Ce constructeur doit prendre deux paramètres qui seront passés par l'objet serializer
    Protected Sub New(ByVal info As SerializationInfo, _
        ByVal context As StreamingContext)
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

#End Region
#Region "interface calques"
    Public Function CalqueNbOption() As Integer Implements ICalque.CalqueNbOption
        Return 3
    End Function

    ''' <summary>
    ''' Indices 0 to 2 match the count of 3 from CalqueNbOption; any other index returns Nothing.
    ''' </summary>
    Public Function CalqueOptionName(ByVal Index As Integer) As String Implements ICalque.CalqueOptionName
        Select Case Index
            Case 0 : Return "Cadre"
            Case 1 : Return "Bordure"
            Case 2 : Return "Arrière plan"
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Each option opens its own dialog, and only when that returns True are RedrawCadreAP,
    ''' RedrawBMPFinal and Invalidate called on Oc, in that order.
    ''' </summary>
    Public Sub CalqueSetOption(ByVal Index As Integer) Implements ICalque.CalqueSetOption
        Select Case Index
            Case 0
                If Me.BackCadre.SetInterieur() Then
                    Oc.RedrawCadreAP()
                    Oc.RedrawBMPFinal()
                    Oc.Invalidate()
                End If
            Case 1
                If Me.mBord.SetBordure() Then
                    Oc.RedrawCadreAP()
                    Oc.RedrawBMPFinal()
                    Oc.Invalidate()
                End If
            Case 2
                If Me.mBack.SetInterieur() Then
                    Oc.RedrawCadreAP()
                    Oc.RedrawBMPFinal()
                    Oc.Invalidate()
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Draws a W by H preview of the chosen option on a transparent bitmap; an unknown index
    ''' returns the bitmap blank.
    ''' </summary>
    Public Function CalqueOptionVignette(ByVal Index As Integer, ByVal W As Short, ByVal H As Short) As System.Drawing.Bitmap Implements ICalque.CalqueOptionVignette
        Dim b As New Bitmap(W, H), G As Graphics = Graphics.FromImage(b), r As Rectangle, p As GraphicsPath
        G.Clear(Color.Transparent)
        Select Case Index
            Case 0
                r = New Rectangle(0, 0, W, H)
                p = New GraphicsPath()
                p.AddRectangle(r)
                BackCadre.Draw(G, p)
                p.Dispose()
            Case 1
                ' The border preview is inset 3 pixels at top and bottom; with H 20 it spans y 3
                ' to 17, a height of 14.
                r = New Rectangle(0, 3, W, H - 6)
                mBord.DrawRectangle(G, r)
            Case 2
                r = New Rectangle(0, 0, W, H)
                p = New GraphicsPath()
                p.AddRectangle(r)
                mBack.Draw(G, p)
                p.Dispose()
        End Select
        G.Dispose()
        Return b

    End Function

    Public Function CalqueHeight() As Short Implements ICalque.CalqueHeight
        Return 84
    End Function
    Public Function CalqueOptionHeight() As Short Implements ICalque.CalqueOptionHeight
        Return 84
    End Function

    ''' <summary>
    ''' Maps a horizontal position to an option index in 16-pixel steps starting at 36: x from 36 to
    ''' 51 gives 0, x 68 gives 2, and x below 36 gives a negative index.
    ''' </summary>
    Public Function CalqueIndexFromX(ByVal x As Short) As Short Implements ICalque.CalqueIndexFromX
        Return Int((x - 36) / 16)
    End Function

#End Region

End Class

End Namespace
