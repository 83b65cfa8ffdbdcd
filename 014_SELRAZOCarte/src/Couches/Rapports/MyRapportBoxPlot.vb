' Holds three statistical chart images (histogram, distribution function, box plot) for one MyStat
' sample, together with a nested MyParamGraph that carries their drawing settings. SetStat or
' Redraw hands the sample to a ClasseECH, which renders each chart into a cached Bitmap at its
' current size. Draw then scales a copy of the chosen bitmap and places it by offset from a
' caller-supplied centre, and the IsOnGraph functions hit-test the same rectangle. The bitmaps are
' not serialized, so they stay Nothing until Redraw runs again after a load.
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Variables
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Math
Imports System.Runtime.Serialization
Imports Selrazo.Carte.Formes.Dessin.Rapports
Imports Selrazo.Carte.Formes
Imports Selrazo.Carte.Serialisation
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Stat
Imports MyStat = Selrazo.Carte.Base.Variables.MyStat
Imports System.Text

Namespace Couches.Rapports
    <Serializable()> _
    Partial Public Class MyRapportBoxPlot
        Implements ICloneable
        Implements IDisposable
        Implements ISerializable


        ''' <summary>
        ''' Sample the charts are built from. While it is Nothing, Redraw does nothing and Clone
        ''' returns Nothing.
        ''' </summary>
        Private Stat As Base.Variables.MyStat

        ''' <summary>
        ''' Cached renderings owned by this instance: Dispose releases them and Clone copies them.
        ''' Nothing means the chart was never drawn, so Draw skips it and the hit-tests return
        ''' False.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public mBMPHisto, mBMPRepart, mBMPMoustache As Bitmap
        ''' <summary>
        ''' Offsets of each chart's centre from the Center point passed to Draw and to the IsOnGraph
        ''' functions, not absolute positions.
        ''' </summary>
        Public CentreHisto, CentreRepart, CentreMoustache As Point
        ''' <summary>
        ''' Used as the render size in Redraw, the scaled size in Draw and the hit-test size. A size
        ''' changed after the last Redraw only rescales the existing bitmap.
        ''' </summary>
        Public SizeHisto, SizeRepart, SizeMoustache As Size

        ''' <summary>
        ''' Drawing settings shared by the three charts. Every field must be kept in step across
        ''' SetXML, GetXML, GetProprieteFrom and Clone, which each list the fields by hand.
        ''' </summary>
        <Serializable()> _
        Public Class MyParamGraph
            Implements ICloneable
            Implements ISerializable

            ''' <summary>
            ''' Font, colour and number format start from the application configuration when the
            ''' object is constructed, so a new instance reflects the configuration at that moment.
            ''' </summary>
            Public F As Font = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRF
            Public CouleurPolice As Color = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRCouleurPolice
            Public FormatValeur As String = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRFormatValeur

            Public Barres As String = Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.Barres
            ''' <summary>
            ''' These style names start as "Defaut" rather than coming from configuration. Barres is
            ''' the only style read from CONFIG.GRAPH.
            ''' </summary>
            Public Cadre As String = "Defaut"
            Public SplineLoi As String = "Defaut"
            Public Trait As String = "Defaut"
            Public Axe As String = "Defaut"
            Public HRef As String = "Defaut"
            Public IsBordCadre As Boolean = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRIsBordCadre
            Public IsText As Boolean = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRIsText
            Public IsVerticaleBox As Boolean = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRIsVerticaleBox
            Public IsDensite As Boolean = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRIsDensite
            Public Loi As NomLoiProba = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRLoi
            Public ParamLoi1 As Double = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRParamLoi1
            Public ParamLoi2 As Double = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRParamLoi2
            Public NbClasses As Integer = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRNbClasses
            Public CouleurTransparent As Color = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRCouleurTransparent
            Public IsCouleurTransparent As Boolean = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRIsCouleurTransparent

            Public ListeHRef As String = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRListeHRef
            ''' <summary>
            ''' Leaves every field at its initializer value. SetXML and the deserialization
            ''' constructor rely on these defaults for anything they do not overwrite.
            ''' </summary>
            Public Sub New()
                MyBase.New()

            End Sub
            ''' <summary>
            ''' Reads settings from child elements of the node at It.Current, so the caller must
            ''' have positioned It on the GraphParams element. A missing element leaves the field
            ''' unchanged. A malformed Boolean, Double, Integer or enum value makes the Parse call
            ''' throw.
            ''' </summary>
            Public Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator)


                Dim Iter As System.Xml.XPath.XPathNodeIterator
                '------Propriétés-----
                Iter = It.Current.Select("IsBordCadre")

                ' MoveNext is False when the element is absent, and only then is the current value
                ' kept.
                If Iter.MoveNext Then
                    IsBordCadre = Boolean.Parse(Iter.Current.Value)
                End If

                Iter = It.Current.Select("IsText")

                If Iter.MoveNext Then
                    IsText = Boolean.Parse(Iter.Current.Value)
                End If
                Iter = It.Current.Select("IsVerticaleBox")

                If Iter.MoveNext Then
                    IsVerticaleBox = Boolean.Parse(Iter.Current.Value)
                End If
                Iter = It.Current.Select("IsDensite")

                If Iter.MoveNext Then
                    IsDensite = Boolean.Parse(Iter.Current.Value)
                End If

                Iter = It.Current.Select("IsCouleurTransparent")
                If Iter.MoveNext Then
                    IsCouleurTransparent = Boolean.Parse(Iter.Current.Value)
                End If

                Iter = It.Current.Select("CouleurTransparent")
                If Iter.MoveNext Then
                    ' Colours go through MyXML.GetColorFromXML with the iterator itself, mirroring
                    ' SetBaliseColor in GetXML.
                    CouleurTransparent = MyXML.GetColorFromXML(Iter)
                End If

                Iter = It.Current.Select("Loi")
                If Iter.MoveNext Then
                    ' Enum.Parse matches the member name written by Loi.ToString in GetXML.
                    Loi = [Enum].Parse(GetType(NomLoiProba), Iter.Current.Value)
                End If
                Iter = It.Current.Select("ParamLoi1")
                If Iter.MoveNext Then
                    ParamLoi1 = Double.Parse(Iter.Current.Value)
                End If
                Iter = It.Current.Select("ParamLoi2")
                If Iter.MoveNext Then
                    ParamLoi2 = Double.Parse(Iter.Current.Value)
                End If
                ' The element is named NClasses, not NbClasses. It must match the tag GetXML
                ' writes, or the class count is silently left at its default.
                Iter = It.Current.Select("NClasses")
                If Iter.MoveNext Then
                    NbClasses = Integer.Parse(Iter.Current.Value)
                End If

                Iter = It.Current.Select("ListeHRef")
                If Iter.MoveNext Then
                    ListeHRef = Iter.Current.Value
                End If

                'Lecture des styles
                Iter = It.Current.Select("FormatValeur") : If Iter.MoveNext Then : FormatValeur = Iter.Current.Value : End If
                ' The font is stored as text under "Police" and rebuilt by MyXML.GetFontFromXML.
                Iter = It.Current.Select("Police") : If Iter.MoveNext Then : F = MyXML.GetFontFromXML(Iter.Current.Value) : End If
                Iter = It.Current.Select("CouleurPolice") : If Iter.MoveNext Then : CouleurPolice = MyXML.GetColorFromXML(Iter) : End If
                Iter = It.Current.Select("Barres") : If Iter.MoveNext Then : Barres = Iter.Current.Value : End If
                Iter = It.Current.Select("Cadre") : If Iter.MoveNext Then : Cadre = Iter.Current.Value : End If
                Iter = It.Current.Select("Trait") : If Iter.MoveNext Then : Trait = Iter.Current.Value : End If
                Iter = It.Current.Select("Axe") : If Iter.MoveNext Then : Axe = Iter.Current.Value : End If
                Iter = It.Current.Select("HRef") : If Iter.MoveNext Then : HRef = Iter.Current.Value : End If
                Iter = It.Current.Select("SplineLoi") : If Iter.MoveNext Then : SplineLoi = Iter.Current.Value : End If

            End Sub
            ''' <summary>
            ''' Builds the GraphParams element, optionally preceded by an XML declaration and a
            ''' blank line. Niveau sets the nesting depth: with Niveau = 1 the wrapper is written at
            ''' depth 1 and each setting at depth 2.
            ''' </summary>
            Public Function GetXML(ByVal IsHeader As Boolean, ByVal Niveau As Integer) As String
                Dim SB As New StringBuilder
                Dim Esp, Esp2 As String

                Esp = ""
                For i As Integer = 1 To Niveau
                    Esp &= vbTab
                Next
                Esp2 = Esp & vbTab

                If IsHeader Then
                    SB.Append("<?xml version='1.0' encoding='UTF-8'?>")
                    SB.Append(vbNewLine)
                    SB.Append(vbNewLine)
                End If

                MyXML.SetBaliseOuvre(SB, Niveau, "GraphParams")

                'Propriétés
                MyXML.SetBalise(SB, Niveau + 1, "IsBordCadre", IsBordCadre.ToString)
                MyXML.SetBalise(SB, Niveau + 1, "IsText", IsText.ToString)
                MyXML.SetBalise(SB, Niveau + 1, "IsVerticaleBox", IsVerticaleBox.ToString)
                MyXML.SetBalise(SB, Niveau + 1, "IsDensite", IsDensite.ToString)

                MyXML.SetBalise(SB, Niveau + 1, "IsCouleurTransparent", IsCouleurTransparent.ToString)
                MyXML.SetBaliseColor(SB, Niveau + 1, "CouleurTransparent", CouleurTransparent)

                MyXML.SetBalise(SB, Niveau + 1, "Loi", Loi.ToString)
                MyXML.SetBalise(SB, Niveau + 1, "ParamLoi1", ParamLoi1.ToString)
                MyXML.SetBalise(SB, Niveau + 1, "ParamLoi2", ParamLoi2.ToString)
                MyXML.SetBalise(SB, Niveau + 1, "NClasses", NbClasses.ToString)

                ' Only ListeHRef and FormatValeur pass through GetXMLString. The other values are
                ' written exactly as their ToString or field text.
                MyXML.SetBalise(SB, Niveau + 1, "ListeHRef", MyXML.GetXMLString(ListeHRef))

                MyXML.SetBalise(SB, Niveau + 1, "FormatValeur", MyXML.GetXMLString(FormatValeur))
                MyXML.SetBaliseColor(SB, Niveau + 1, "CouleurPolice", CouleurPolice)
                MyXML.SetBalise(SB, Niveau + 1, "Barres", Barres)
                MyXML.SetBalise(SB, Niveau + 1, "Cadre", Cadre)
                MyXML.SetBalise(SB, Niveau + 1, "Trait", Trait)
                MyXML.SetBalise(SB, Niveau + 1, "Axe", Axe)
                MyXML.SetBalise(SB, Niveau + 1, "HRef", HRef)
                MyXML.SetBalise(SB, Niveau + 1, "SplineLoi", SplineLoi)

                MyXML.SetBaliseFerme(SB, Niveau, "GraphParams")

                Return SB.ToString
            End Function

            ''' <summary>
            ''' Opens the settings dialog on this object. Only an OK result copies the dialog's
            ''' edited mParams back, so Cancel leaves every setting as it was.
            ''' </summary>
            Public Sub SetGraphParam()
                Dim F As New DessinRapportGraph(Me)

                If F.ShowDialog = DialogResult.OK Then
                    GetProprieteFrom(F.mParams)
                End If
                F.Close()
            End Sub
            ''' <summary>
            ''' Copies every setting from R field by field. The Font is a reference type, so it is
            ''' shared with R rather than duplicated.
            ''' </summary>
            Private Sub GetProprieteFrom(ByVal R As MyParamGraph)
                F = R.F
                CouleurPolice = R.CouleurPolice
                FormatValeur = R.FormatValeur

                Barres = R.Barres
                Trait = R.Trait
                Axe = R.Axe
                HRef = R.HRef
                Cadre = R.Cadre
                SplineLoi = R.SplineLoi

                IsBordCadre = R.IsBordCadre
                IsText = R.IsText
                IsVerticaleBox = R.IsVerticaleBox
                NbClasses = R.NbClasses
                IsDensite = R.IsDensite
                Loi = R.Loi
                ParamLoi1 = R.ParamLoi1
                ParamLoi2 = R.ParamLoi2
                IsCouleurTransparent = R.IsCouleurTransparent
                CouleurTransparent = R.CouleurTransparent
                ListeHRef = R.ListeHRef
            End Sub
            Public Function GetSyntaxeProcRAPPORTSTAT() As String
                Dim S As String = ""

                Return S
            End Function
            ''' <summary>
            ''' Field-by-field copy. Strings, Colors and value types are independent afterwards, but
            ''' F refers to the same Font object as the source.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone

                Dim T As New MyParamGraph

                T.F = F
                T.CouleurPolice = CouleurPolice
                T.FormatValeur = FormatValeur
                T.Barres = Barres
                T.Trait = Trait
                T.Axe = Axe
                T.HRef = HRef
                T.Cadre = Cadre

                T.IsText = IsText
                T.IsBordCadre = IsBordCadre
                T.IsVerticaleBox = IsVerticaleBox

                T.NbClasses = NbClasses
                T.IsDensite = IsDensite
                T.Loi = Loi
                T.SplineLoi = SplineLoi
                T.ParamLoi1 = ParamLoi1
                T.ParamLoi2 = ParamLoi2

                T.IsCouleurTransparent = IsCouleurTransparent
                T.CouleurTransparent = CouleurTransparent
                T.ListeHRef = ListeHRef
                Return T
            End Function
            'implémenter ISerializable :
            Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                ' Me.New() runs first so that the field initializers supply defaults before
                ' MySerialiseur.SetValues overwrites them from info.
                Me.New()
                MySerialiseur.SetValues(Me, info)
            End Sub
            ' Cette méthode est appelée lors de la sérialisation de l'objet.
            Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
                MySerialiseur.GetValues(Me, info)
            End Sub

        End Class
        ''' <summary>
        ''' Settings used by Redraw for rendering and by Draw for transparency. Each constructor
        ''' creates a fresh instance.
        ''' </summary>
        Public mParams As MyParamGraph

        ''' <summary>
        ''' Each chart starts at 200 x 200, the size ClasseECH draws its own charts at.
        ''' </summary>
        Public Sub New()
            mParams = New MyParamGraph
            SizeHisto = New Size(200, 200)
            SizeRepart = New Size(200, 200)
            SizeMoustache = New Size(200, 200)
        End Sub
        ''' <summary>
        ''' Stores the sample and, when Redraw is True, renders all three charts at once. With False
        ''' the bitmaps stay Nothing until Redraw is called.
        ''' </summary>
        Public Sub New(ByVal S As Base.Variables.MyStat, ByVal Redessine As Boolean)
            Me.New()
            SetStat(S, Redessine)
        End Sub


        ''' <summary>
        ''' Replaces the sample but keeps the existing bitmaps unless Redessine is True, so with
        ''' False the cached images still show the previous sample.
        ''' </summary>
        Public Sub SetStat(ByVal S As Base.Variables.MyStat, ByVal Redessine As Boolean)
            Stat = S
            If Redessine Then Redraw()
        End Sub
        ''' <summary>
        ''' Describes the box plot's placement in a text line. With CentreMoustache (10, -20) and a
        ''' 200 x 200 size it gives "  Graphique Moustache X = 10 Y = -20 Width = 200 Height = 200
        ''' ;".
        ''' </summary>
        Public Function GetSyntaxeMoustacheProcRAPPORTSTAT() As String
            Dim S As String = ""
            S &= "  Graphique Moustache"
            S &= " X = " & CentreMoustache.X.ToString
            S &= " Y = " & CentreMoustache.Y.ToString
            S &= " Width = " & SizeMoustache.Width.ToString
            S &= " Height = " & SizeMoustache.Height.ToString
            S &= " ;"
            Return S
        End Function
        ''' <summary>
        ''' Same layout as the box-plot line, using the histogram's offset and size.
        ''' </summary>
        Public Function GetSyntaxeHistoProcRAPPORTSTAT() As String
            Dim S As String = ""
            S &= "  Graphique Histogramme"
            S &= " X = " & CentreHisto.X.ToString
            S &= " Y = " & CentreHisto.Y.ToString
            S &= " Width = " & SizeHisto.Width.ToString
            S &= " Height = " & SizeHisto.Height.ToString
            S &= " ;"
            Return S
        End Function
        ''' <summary>
        ''' Same layout, using the distribution chart's offset and size.
        ''' </summary>
        Public Function GetSyntaxeRepartProcRAPPORTSTAT() As String
            Dim S As String = ""
            S &= "  Graphique Repartition"
            S &= " X = " & CentreRepart.X.ToString
            S &= " Y = " & CentreRepart.Y.ToString
            S &= " Width = " & SizeRepart.Width.ToString
            S &= " Height = " & SizeRepart.Height.ToString
            S &= " ;"
            Return S
        End Function

        ''' <summary>
        ''' Draws only the chart named by GrType. Any other TypeGraphEchantillon value draws
        ''' nothing.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal Center As Point, ByVal GrType As Selrazo.Stat.TypeGraphEchantillon)
            Select Case GrType
                Case Selrazo.Stat.TypeGraphEchantillon.Boite_a_Moustaches

                    DrawMoustache(g, Center)
                Case Selrazo.Stat.TypeGraphEchantillon.Fonction_De_Répartition

                    DrawRepart(g, Center)
                Case Selrazo.Stat.TypeGraphEchantillon.Histogramme

                    DrawHisto(g, Center)
            End Select
        End Sub

        ''' <summary>
        ''' Scales a temporary copy of the cached bitmap to SizeHisto and makes it transparent when
        ''' asked, leaving mBMPHisto itself untouched. The copy is disposed right after drawing.
        ''' </summary>
        Private Sub DrawHisto(ByVal g As Graphics, ByVal Center As Point)
            If mBMPHisto IsNot Nothing Then
                Dim BMP As New Bitmap(mBMPHisto, SizeHisto.Width, SizeHisto.Height)
                If mParams.IsCouleurTransparent Then
                    BMP.MakeTransparent(mParams.CouleurTransparent)
                End If

                ' Converts the centre to a top-left corner. With Center (100, 50), CentreHisto
                ' (10, -20) and a 200 x 200 size, the corner is (100 + 10 - 100, 50 - 20 - 100) =
                ' (10, -70). An odd width gives a .5 value that CInt rounds to the nearest even
                ' integer.
                g.DrawImage(BMP, CInt(Center.X + CentreHisto.X - SizeHisto.Width / 2), CInt(Center.Y + CentreHisto.Y - SizeHisto.Height / 2))
                BMP.Dispose()
            End If
        End Sub
        ''' <summary>
        ''' Same scale, transparency and placement steps as DrawHisto, applied to the distribution
        ''' chart.
        ''' </summary>
        Private Sub DrawRepart(ByVal g As Graphics, ByVal Center As Point)
            If mBMPRepart IsNot Nothing Then
                Dim BMP As New Bitmap(mBMPRepart, SizeRepart.Width, SizeRepart.Height)
                If mParams.IsCouleurTransparent Then
                    BMP.MakeTransparent(mParams.CouleurTransparent)
                End If
                g.DrawImage(BMP, CInt(Center.X + CentreRepart.X - SizeRepart.Width / 2), CInt(Center.Y + CentreRepart.Y - SizeRepart.Height / 2))
                BMP.Dispose()
            End If
        End Sub
        ''' <summary>
        ''' Same steps again for the box plot, using CentreMoustache and SizeMoustache.
        ''' </summary>
        Private Sub DrawMoustache(ByVal g As Graphics, ByVal Center As Point)
            If mBMPMoustache IsNot Nothing Then
                Dim BMP As New Bitmap(mBMPMoustache, SizeMoustache.Width, SizeMoustache.Height)
                If mParams.IsCouleurTransparent Then
                    BMP.MakeTransparent(mParams.CouleurTransparent)
                End If

                g.DrawImage(BMP, CInt(Center.X + CentreMoustache.X - SizeMoustache.Width / 2), CInt(Center.Y + CentreMoustache.Y - SizeMoustache.Height / 2))
                BMP.Dispose()
            End If
        End Sub
        ''' <summary>
        ''' Re-renders all three bitmaps from Stat at their current sizes, with the class count
        ''' taken from mParams.NbClasses. RefaitHist and RefaitRepart are called on the ClasseECH
        ''' before any VBGraph call. If Stat is Nothing, the existing bitmaps are kept.
        ''' </summary>
        Public Sub Redraw()
            If Stat IsNot Nothing Then
                Dim CLE As New ClasseECH(Stat)

                CLE.RefaitHist(mParams.NbClasses)
                CLE.RefaitRepart()

                ' The new bitmaps replace the field references. Draw always reads these fields, so
                ' the next paint shows the new images.
                mBMPHisto = CLE.VBGraph(Selrazo.Stat.TypeGraphEchantillon.Histogramme, SizeHisto, mParams)
                mBMPRepart = CLE.VBGraph(Selrazo.Stat.TypeGraphEchantillon.Fonction_De_Répartition, SizeRepart, mParams)
                mBMPMoustache = CLE.VBGraph(Selrazo.Stat.TypeGraphEchantillon.Boite_a_Moustaches, SizeMoustache, mParams)

            End If
        End Sub


        ''' <summary>
        ''' Uses the same rectangle DrawHisto paints into, so a click matches what is on screen.
        ''' Without a bitmap the function ends with no Return and yields False, the Boolean default.
        ''' </summary>
        Public Function IsOnGraphHisto(ByVal Center As Point, ByVal x As Integer, ByVal y As Integer) As Boolean
            If mBMPHisto IsNot Nothing Then
                Dim R As New Rectangle(CInt(Center.X + CentreHisto.X - SizeHisto.Width / 2), CInt(Center.Y + CentreHisto.Y - SizeHisto.Height / 2), SizeHisto.Width, SizeHisto.Height)
                Return R.Contains(x, y)
            End If
        End Function
        ''' <summary>
        ''' Hit-test for the distribution chart, built on the same rectangle as DrawRepart.
        ''' </summary>
        Public Function IsOnGraphRepart(ByVal Center As Point, ByVal x As Integer, ByVal y As Integer) As Boolean
            If mBMPRepart IsNot Nothing Then
                Dim R As New Rectangle(CInt(Center.X + CentreRepart.X - SizeRepart.Width / 2), CInt(Center.Y + CentreRepart.Y - SizeRepart.Height / 2), SizeRepart.Width, SizeRepart.Height)
                Return R.Contains(x, y)
            End If
        End Function
        ''' <summary>
        ''' Hit-test for the box plot, built on the same rectangle as DrawMoustache.
        ''' </summary>
        Public Function IsOnGraphMoustache(ByVal Center As Point, ByVal x As Integer, ByVal y As Integer) As Boolean
            If mBMPMoustache IsNot Nothing Then
                Dim R As New Rectangle(CInt(Center.X + CentreMoustache.X - SizeMoustache.Width / 2), CInt(Center.Y + CentreMoustache.Y - SizeMoustache.Height / 2), SizeMoustache.Width, SizeMoustache.Height)
                Return R.Contains(x, y)
            End If

        End Function



        ''' <summary>
        ''' Returns Nothing when Stat is Nothing. Otherwise the clone shares the same Stat object
        ''' but gets its own copies of the settings and bitmaps.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim O As MyRapportBoxPlot
            If Stat IsNot Nothing Then
                ' False keeps the constructor from rendering, because the existing bitmaps are
                ' copied below instead.
                O = New MyRapportBoxPlot(Stat, False)

                O.SizeHisto = SizeHisto
                O.SizeMoustache = SizeMoustache
                O.SizeRepart = SizeRepart

                O.CentreHisto = CentreHisto
                O.CentreMoustache = CentreMoustache
                O.CentreRepart = CentreRepart

                ' mParams.Clone returns Object and is assigned without a cast, which relies on
                ' late binding.
                O.mParams = mParams.Clone

                ' New Bitmap(image) gives the clone its own pixel data, so disposing either object
                ' leaves the other's images usable.
                If mBMPHisto IsNot Nothing Then O.mBMPHisto = New Bitmap(mBMPHisto)
                If mBMPMoustache IsNot Nothing Then O.mBMPMoustache = New Bitmap(mBMPMoustache)
                If mBMPRepart IsNot Nothing Then O.mBMPRepart = New Bitmap(mBMPRepart)

                Return O

            End If
        End Function


        ''' <summary>
        ''' Releases the three cached bitmaps but leaves the fields pointing at them, so calling
        ''' Draw after Dispose would use disposed images.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If mBMPHisto IsNot Nothing Then mBMPHisto.Dispose()
            If mBMPMoustache IsNot Nothing Then mBMPMoustache.Dispose()
            If mBMPRepart IsNot Nothing Then mBMPRepart.Dispose()

        End Sub


        'implémenter ISerializable :
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Me.New() first creates mParams and the default sizes. MySerialiseur.SetValues then
            ' fills in stored values, and the bitmaps, which are marked NonSerialized, stay
            ' Nothing until Redraw.
            Me.New()
            MySerialiseur.SetValues(Me, info)
        End Sub
        ' Cette méthode est appelée lors de la sérialisation de l'objet.
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            ' Hands the whole object to MySerialiseur.GetValues. The NonSerialisable marker on the
            ' bitmap field appears intended for that serializer.
            MySerialiseur.GetValues(Me, info)

        End Sub

    End Class

End Namespace
