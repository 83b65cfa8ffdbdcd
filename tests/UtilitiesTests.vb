Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports System.Xml.Linq
Imports Selrazo.Config
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Formats.MIS
Imports Selrazo.Utilities.Formats.Externes
Imports Selrazo.Utilities.Formes.Proprietes
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Utilities.Symboles
Imports Xunit

''' <summary>
''' The style presets are read from, and saved to, the Config folder of the program's folder
''' (AppRacine), shared state: these tests run one after another with the other Config tests.
''' </summary>
<Collection("Config")>
Public Class UtilitiesTests

    Private Shared Function DossierVide() As String
        Dim D As String = Path.Combine(Path.GetTempPath(), "SelrazoUtilities_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(D)
        Déclarations.AppRacine = D
        Déclarations.CONFIG.GENERAL.mAppRacine = D
        ' The program reads and writes its numbers in fr-FR, the built-in presets too.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        Return D
    End Function

    Private Shared Function Rectangle(x1 As Double, y1 As Double, x2 As Double, y2 As Double, C As Color) As MySymboleItemRectangle
        Dim R As New MySymboleItemRectangle
        R.Points = New MyPoint
        R.Points.AddPoint(x1, y1, False)
        R.Points.AddPoint(x2, y2, False)
        R.Points.mOp.CalculBounds()
        R.Back = New MyBackground(False)
        R.Back.Interieur.Col1 = C
        R.Back.Bord.Color1 = Color.Black
        R.Back.Bord.DWidth1 = 2
        Return R
    End Function

    <Fact>
    Public Sub SymboleEnregistreDansUneBibliothequeMisEtRelu()
        Dim D As String = DossierVide()
        Dim S As New MySymbole
        S.Add(Rectangle(10, 20, 60, 80, Color.Red))
        Dim Fichier As String = Path.Combine(D, "essai.mis")
        Dim Mis As New MyMIS
        Mis.SaveSymbol(Fichier, S)

        Dim Lu As MySymbole = MySymbole.Open(Fichier)
        Assert.NotNull(Lu)
        Assert.Equal(1, Lu.Count)
        Dim R As ISymboleItem = Lu.Item(0)
        Assert.Equal(MyMIS.ShapesEnum.Rectangle, R.TypeItem)
        Assert.Equal(New RectangleF(10, 20, 50, 60), R.Bounds.ToRectangleF)
        Assert.Equal(Color.Red.ToArgb, R.Back.Interieur.Col1.ToArgb)
        Assert.Equal(2.0F, R.Back.Bord.DWidth1)
    End Sub

    <Fact>
    Public Sub SchemaDeCouleursDonneLesCouleursDesClasses()
        DossierVide()
        ' The built-in scheme: one fill a class, light to dark.
        Dim S As MySchemaCouleur = CType(MySchemaCouleurs.Instance.Item("Defaut"), MySchemaCouleur)
        Assert.Equal(5, S.Count)
        Assert.Equal(Color.FromArgb(255, 255, 178).ToArgb, S.Item(0).Interieur.Col1.ToArgb)
        Assert.Equal(Color.FromArgb(189, 0, 38).ToArgb, S.Item(4).Interieur.Col1.ToArgb)
        ' The colour grid of the scheme dialogs shows the same colours, in order.
        Dim Grille As New Selrazo.Utilities.Dessin.Colors.MyColorCollection("Defaut")
        Assert.Equal(5, Grille.Count)
        Assert.Equal(S.Item(2).Interieur.Col1.ToArgb, Grille(2).Interieur.Col1.ToArgb)
        ' A gradient between two colours for 5 classes.
        Dim Deg As ArrayList = MyColor.ArrayDegradeColor(Color.Black, Color.White, 5)
        Assert.Equal(5, Deg.Count)
        Assert.Equal(New Integer() {0, 63, 127, 191, 255}, Deg.Cast(Of Color).Select(Function(c) CInt(c.R)).ToArray)
    End Sub

    <Fact>
    Public Sub GrilleDePucesEditeLaCouleurDUnePuce()
        DossierVide()
        ' The bullet scheme dialog's grid: EditingColor may cancel; else the picker's colour, alpha
        ' as opacity, goes to the bullet's fill and EndEditingColor hands on the edited bullet.
        Dim Schema As New MySchemaPuce(False)
        Schema.Add(New MyPuce)
        Schema.Add(New MyPuce)
        Dim Grille As New Selrazo.Utilities.Dessin.Colors.PuceGrid With {.Puces = Schema}
        Dim Fin As Selrazo.Utilities.Dessin.Colors.EditPucesColorCancelEventArgs = Nothing
        AddHandler Grille.EditingColor, Sub(s, e) e.Cancel = (e.ColorIndex = 0)
        AddHandler Grille.EndEditingColor, Sub(s, e) Fin = e
        Dim T As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler T.Tick, Sub()
                               For Each F As Form In Application.OpenForms
                                   Dim D = TryCast(F, Cyotek.Windows.Forms.ColorPickerDialog)
                                   If D IsNot Nothing Then
                                       D.Color = Color.FromArgb(128, Color.Red)
                                       D.DialogResult = DialogResult.OK
                                       Exit For
                                   End If
                               Next
                           End Sub
        T.Start()
        Grille.EditColor(0)
        Assert.Null(Fin)
        Grille.EditColor(1)
        T.Stop()
        Assert.Equal(1, Fin.ColorIndex)
        Assert.Same(Schema(1), Fin.Puce)
        Assert.Equal(Color.Red.ToArgb, Color.FromArgb(255, Fin.Puce.Back.Interieur.Col1).ToArgb)
        Assert.Equal(50, Fin.Puce.Back.Interieur.Opacite)
    End Sub

    <Fact>
    Public Sub StyleEnregistreDansLesPresetsEtRelu()
        Dim D As String = DossierVide()
        Dim B As New MyBord(False)
        B.Color1 = Color.Green
        B.DWidth1 = 3
        B.IsBord = True
        MyBords.Instance.Add("Essai", B)
        Assert.True(File.Exists(Path.Combine(D, "Config", "Bords.xml")), "file")

        ' Read back from the file, as the next start of the program does.
        MyBords.Instance.Open()
        Dim Lu As MyBord = CType(MyBords.Instance.Item("Essai"), MyBord)
        Assert.Equal("Essai", Lu.Nom)
        Assert.Equal(Color.Green.ToArgb, Lu.Color1.ToArgb)
        Assert.Equal(3.0F, Lu.DWidth1)
        Assert.True(Lu.Egale(B), "egale")
        ' Built-in presets stay, and cannot be removed.
        Assert.True(MyBords.Instance.ContainsKey("Defaut"), "defaut")
        Assert.False(MyBords.Instance.Remove("Defaut"))
        Assert.True(MyBords.Instance.Remove("Essai"), "remove")
    End Sub

    <Fact>
    Public Sub FondVideResteVideEnregistreReluEtCopie()
        DossierVide()
        ' An empty fill keeps a colour for when it is turned on again.
        Dim Vide As New MyInterieur(False)
        Vide.Col1 = Color.Red
        Vide.IsBack = False
        MyInterieurs.Instance.Add("Essai", Vide)
        MyInterieurs.Instance.Open()
        Assert.False(CType(MyInterieurs.Instance.Item("Essai"), MyInterieur).IsBack, "relu")
        ' A drawing that names the preset copies it.
        Dim It As XPath.XPathNodeIterator = New XPath.XPathDocument(New StringReader("<Back Nom=""Essai""/>")).CreateNavigator.Select("Back")
        It.MoveNext()
        Dim Nomme As New MyInterieur(False)
        Nomme.SetXMLBulk(It)
        Assert.False(Nomme.IsBack, "nom")
        ' A graph stores its fills in binary records.
        Dim Octets(99) As Byte
        Vide.SetBytes(Octets)
        Assert.False(MyInterieur.GetFromBytes(Octets, 0).IsBack, "octets")
        Assert.True(MyInterieurs.Instance.Remove("Essai"), "remove")
    End Sub

    <Fact>
    Public Sub FlecheFaiteDUnPresetEnPrendLeNom()
        DossierVide()
        Assert.Equal("Survol", New MyFleche("Survol").Nom)
    End Sub

    <Fact>
    Public Sub TableauDessineSesCellulesSurLaCarte()
        DossierVide()
        Dim T As New Selrazo.Utilities.Tableaux.MyTableau
        T.InitTableau(2, 3)
        T.Item(0).Typ = Selrazo.Parseur.MyVariable.TypeDeVariable.C
        T.Item(0).Item(2).Text = "Paris"
        T.Position = New Point(200, 150)
        Using B As New Bitmap(400, 300), g As Graphics = Graphics.FromImage(B)
            T.Draw(g)
            ' Two columns side by side, a header row then three rows, centred on Position.
            Dim Taille As Size = T.Size
            Assert.True(Taille.Width > 0 AndAlso Taille.Height > 0)
            Dim Cellule As Selrazo.Utilities.Tableaux.MyCellule = T.Item(0).Item(2)
            Assert.Equal("Paris", Cellule.TextF)
            Assert.Equal(T.Item(0).Item(1).Rect.Bottom, Cellule.Rect.Top)
            Assert.Equal(Cellule.Rect.Right, T.Item(1).Item(2).Rect.Left)
            ' A point on the cell, in map coordinates, finds it.
            Dim Centre As New Point(T.GetBounds.X + Cellule.Rect.X + Cellule.Rect.Width \ 2, T.GetBounds.Y + Cellule.Rect.Y + Cellule.Rect.Height \ 2)
            Assert.Same(Cellule, T.GetCellule(CShort(Centre.X), CShort(Centre.Y)))
        End Using
    End Sub

    <Fact>
    Public Sub ExportSvgDUnDessin()
        DossierVide()
        Dim Pts As New MyPoints
        Dim P As New MyPoint
        P.AddPoint(10, 20, False)
        P.AddPoint(30.5, 40, False)
        P.AddPoint(50, 60, False)
        Pts.Add(P)
        Dim Svg As String = MySVG.Entete(100, 80, "Essai") & Pts.GetPOLYSVG(Color.Red, Color.Blue, 2) & MySVG.EndSVG()

        Dim Lecteur As XmlReader = XmlReader.Create(New StringReader(Svg), New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore})
        Dim Doc As XDocument = XDocument.Load(Lecteur)
        Dim ns As XNamespace = "http://www.w3.org/2000/svg"
        Assert.Equal("100px", Doc.Root.Attribute("width").Value)
        Dim Poly As XElement = Doc.Root.Element(ns + "polygon")
        ' The list of points may be broken over lines, which XML reads as spaces.
        Dim Points As String() = Poly.Attribute("points").Value.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(New String() {"10,20", "30.5,40", "50,60"}, Points)
        Assert.Equal(MySVG.GetColorSTR(Color.Red), Poly.Attribute("fill").Value)
        Assert.Equal(MySVG.GetColorSTR(Color.Blue), Poly.Attribute("stroke").Value)
    End Sub

End Class

''' <summary>
''' The symbol editor driven as its drawing raises its mouse events.
''' </summary>
<Collection("Config")>
Public Class SymboleEditeurTests

    Private Shared Sub Souris(P As Control, Methode As String, B As MouseButtons, x As Integer, y As Integer)
        GetType(Control).GetMethod(Methode, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(P, {New MouseEventArgs(B, 1, x, y, 0)})
    End Sub

    Private Shared Function Champ(F As Object, Nom As String) As Object
        Return F.GetType().GetField(Nom, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(F)
    End Function

    <Fact>
    Public Sub RectangleDeSelectionPuisDeplacement()
        Dim S As New MySymbole
        Dim R As New MySymboleItemRectangle
        R.Points = New MyPoint
        R.Points.AddPoint(100, 100, False)
        R.Points.AddPoint(150, 150, False)
        R.Points.mOp.CalculBounds()
        R.Back = New MyBackground(False)
        S.Add(R)
        Using F As New SymboleProprietes(S)
            Dim P As Control = CType(Champ(F, "_P"), Control)
            ' The editor opens in drawing mode; the selection tool switches to Normal.
            Dim Outil As Control = CType(Champ(F, "_HBBand1"), Control).Controls.Cast(Of Control).First(Function(c) CStr(c.Tag) = "C_NORMAL")
            GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Outil, {EventArgs.Empty})

            ' A press on an empty place starts a rubber band; dragged over the item, it selects it.
            Souris(P, "OnMouseDown", MouseButtons.Left, 50, 50)
            Souris(P, "OnMouseMove", MouseButtons.Left, 200, 200)
            Souris(P, "OnMouseUp", MouseButtons.Left, 200, 200)
            Dim Selection As ArrayList = CType(Champ(F, "mSelItems"), ArrayList)
            Assert.Equal(1, Selection.Count)

            ' A press inside the selection then a drag moves it, its centre following the mouse.
            Souris(P, "OnMouseDown", MouseButtons.Left, 125, 125)
            Souris(P, "OnMouseMove", MouseButtons.Left, 225, 205)
            Souris(P, "OnMouseUp", MouseButtons.Left, 225, 205)
            Dim Item As ISymboleItem = F.mS.Item(0)
            Assert.Equal(New RectangleF(200, 180, 50, 50), Item.Bounds.ToRectangleF)
        End Using
    End Sub

End Class
