' Represents a graph title label whose text, frame, margins and offset all live in one MyTexte,
' while its position is the inherited Coord1. Styles are named: each name resolves first to an XML
' resource embedded in the running assembly and otherwise to a user file "Graph.Titre.<Nom>.xml"
' in the COULEURS library folder. Open, OpenPath and the XML readers rebuild instances with the
' non-initialising constructor so that loading a style never loads the configured default again.
' Style copies through GetProprietesFromOpen keep the label's own MacroTexte, while
' GetProprietesFrom and Clone take the whole text. Drawing stores a centred Rect that IsOnObject
' repeats in scaled coordinates for hit tests.
Imports System.IO
Imports System.Xml.XPath
Imports SELRAZO.Config
Imports System.Reflection
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Graph.TypeConverters
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Dessin.TypeConverters
Imports System.ComponentModel
Imports System.Drawing.Drawing2D


<Serializable()> _
Partial Public Class MyLabelTitre : Inherits MyGraphItemFactory
    Implements ILabel
    ''' <summary>
    ''' Holds the text with all its styling. The New(Boolean) constructor replaces it, but
    ''' New(String) and New(Byte(), Integer) keep this initial instance unless a stored style is
    ''' applied.
    ''' </summary>
    Public mTexte As New MyTexte("Titre")

    ''' <summary>
    ''' With HasInit the label takes the style named by CONFIG.GRAPH.LabelTitre. If that name is
    ''' unknown it takes the embedded "Defaut" style, and if neither exists it writes its own
    ''' current state to disk as "Defaut". Passing False skips all of this; every loader in the
    ''' class does so to stay out of that lookup.
    ''' </summary>
    Public Sub New(ByVal HasInit As Boolean)
        mTexte = New MyTexte("titre")
        Me.Texte.MacroTexte = "Titre"
        If HasInit Then
            If NomExist(CONFIG.GRAPH.LabelTitre) Then
                Dim o As MyLabelTitre = MyLabelTitre.Open(CONFIG.GRAPH.LabelTitre)
                If Not IsNothing(o) Then Me.Nom = o.Nom : Me.GetProprietesFromOpen(o)
            ElseIf IsAssembly("Defaut") Then
                Dim o As MyLabelTitre = MyLabelTitre.Open("Defaut")
                If Not IsNothing(o) Then Me.Nom = o.Nom : Me.GetProprietesFromOpen(o)
            Else
                Me.SaveXML("Defaut")
            End If
        End If
    End Sub
    Public Sub New()
        Me.New(True)
    End Sub
    ''' <summary>
    ''' An unknown name leaves the defaults from the field initializer and does not fall back to the
    ''' configured style.
    ''' </summary>
    Public Sub New(ByVal Nom As String)
        If NomExist(Nom) Then
            Dim o As MyLabelTitre = MyLabelTitre.Open(Nom)
            If Not IsNothing(o) Then Me.Nom = o.Nom : Me.GetProprietesFromOpen(o)
        End If
    End Sub
    ''' <summary>
    ''' Open(Byte(), Integer) builds through the parameterless constructor, so the configured style
    ''' is loaded before the bytes are applied.
    ''' </summary>
    Public Sub New(ByVal B() As Byte, ByVal Index As Integer)
        Dim o As MyLabelTitre = MyLabelTitre.Open(B, Index)
        If Not IsNothing(o) Then Me.GetProprietesFrom(o)
    End Sub
    Private Shared Function GetNameSpace() As String
        Return "Graph.Titre."
    End Function

    ''' <summary>
    ''' Copies the style of C but keeps this label's MacroTexte. Applying a stored style therefore
    ''' never replaces the text already chosen for this title.
    ''' </summary>
    Public Sub GetProprietesFromOpen(ByVal C As MyLabelTitre)
        Dim MacroTexte As String = Me.mTexte.MacroTexte
        Me.mTexte = CType(C.mTexte.Clone, MyTexte)
        Me.mTexte.MacroTexte = MacroTexte
    End Sub
    ''' <summary>
    ''' True only when the label has a name, that name resolves to a stored style, and the stored
    ''' style compares equal to the current text. Once the text is edited, the label no longer
    ''' counts as named.
    ''' </summary>
    Public Overrides Function IsNamed() As Boolean
        Dim ret As Boolean = False
        If Not Me.Nom = "" Then
            If NomExist(Me.Nom) Then
                Dim G As MyLabelTitre = MyLabelTitre.Open(Me.Nom)
                If G.Egale(Me) Then ret = True
            End If
        End If
        Return ret
    End Function
    Public Function Egale(ByVal B As MyLabelTitre) As Boolean
        If Not Me.mTexte.Egale(B.mTexte, True) Then Return False
        Return True
    End Function


    ''' <summary>
    ''' A node that carries a Nom attribute is a bare reference, as GetXMLNamed writes without data.
    ''' Its style is loaded by name and any child elements are ignored. Otherwise Position, Texte
    ''' and MacroTexte are read from the node itself.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal It As XPathNodeIterator, ByVal WithData As Boolean)
        Dim Nom As String = It.Current.GetAttribute("Nom", "")
        If Not Nom = "" Then
            Me.Nom = Nom
            Dim d As MyLabelTitre = MyLabelTitre.Open(Me.Nom)
            If Not IsNothing(d) Then Me.GetProprietesFromOpen(d)
        Else
            Dim Iter As XPathNodeIterator = It.Current.Select("Position") : Iter.MoveNext() : Me.Coord1 = MyXML.GetPointFromXML(Iter.Current.Value)
            Iter = It.Current.Select("Texte") : If Iter.MoveNext() Then Me.mTexte.SetXML(Iter)
            Iter = It.Current.Select("MacroTexte") : Iter.MoveNext() : Me.mTexte.MacroTexte = Iter.Current.Value
        End If
    End Sub
    ''' <summary>
    ''' Root "" selects "/Titre", the document element. If several nodes match, each is applied in
    ''' turn and the last one wins.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal xPathDoc As XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)
        Me.Nom = Nom
        Dim Iter As XPathNodeIterator
        Dim Nav As XPathNavigator = xPathDoc.CreateNavigator
        Iter = Nav.Select(Root & "/Titre") : While Iter.MoveNext
            Me.SetXML(Iter, WithData)
        End While
    End Sub
    ''' <summary>
    ''' Position is written as integers via CInt, so fractional coordinates do not survive a save
    ''' and load. MyTexte always writes its data, whatever WithData holds.
    ''' </summary>
    Public Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim s As New Text.StringBuilder
        If IsHeader Then
            s.Append("<?xml version='1.0' encoding='UTF-8'?>")
            s.Append(ControlChars.CrLf)
            s.Append(ControlChars.CrLf)
        End If
        MyXML.SetBaliseOuvre(s, niveau, "Titre")
        MyXML.SetBalise(s, niveau + 1, "Position", MyXML.GetXMLPoint(New Point(CInt(Me.Coord1.X), CInt(Me.Coord1.Y))))
        MyXML.SetBalise(s, niveau + 1, "MacroTexte", MyXML.GetXMLString(Me.mTexte.MacroTexte))
        s.Append(Me.mTexte.GetXML(False, niveau + 1, True))

        MyXML.SetBaliseFerme(s, niveau, "Titre")
        Return s.ToString
    End Function
    ''' <summary>
    ''' Without data only a self-closing reference carrying the name is written, indented with one
    ''' tab per level, so niveau 2 gives two tabs. SetXML(XPathNodeIterator) resolves that reference
    ''' later.
    ''' </summary>
    Public Overrides Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim s As String = ""
        Dim par As String = ""
        For i As Integer = 1 To niveau
            par &= ControlChars.Tab
        Next
        If WithData = False Then
            s &= par & "<Titre Nom=""" & Me.Nom & """/>" & ControlChars.CrLf
        Else
            s &= Me.GetXML(False, niveau, WithData)
        End If
        Return s
    End Function
    ''' <summary>
    ''' FileMode.Create overwrites an existing style of the same name. Saving under any name other
    ''' than "defaut", in any letter case, rebuilds the shared list so the new name appears there.
    ''' </summary>
    Public Sub SaveXML(ByVal Nom As String)
        Dim F As FileStream
        Dim path As String = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "")
        path &= ".xml"
        F = New FileStream(path, FileMode.Create)
        Dim Sw As StreamWriter = New StreamWriter(F)
        Sw.Write("" & GetXML(True, 0, False))
        Sw.Close()
        F.Close()

        Me.Nom = Nom
        If Not Nom.ToLower = "defaut" Then GetListe(True)
    End Sub


    ''' <summary>
    ''' Returns Nothing when the file is missing or its content cannot be applied. An XML parse
    ''' error closes the stream and then propagates to the caller.
    ''' </summary>
    Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyLabelTitre
        Dim N As New MyLabelTitre(False)
        If IO.File.Exists(Path) Then
            Dim F As FileStream = New FileStream(Path, FileMode.Open)
            Dim d As XPathDocument = Nothing
            Try : d = New XPathDocument(F)
            Catch ex As Exception : F.Close() : Throw : End Try
            Try : N.SetXML(d, "", Nom, False)
            Catch ex As Exception : F.Close() : Return Nothing : End Try
            F.Close()
            Return N
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Any exception from GetFromBytes is turned into a Nothing result.
    ''' </summary>
    Public Shared Overloads Function Open(ByVal B() As Byte, ByVal Index As Integer) As MyLabelTitre
        Dim d As New MyLabelTitre
        Try
            d.GetFromBytes(B, Index)
        Catch ex As Exception : Return Nothing : End Try
        Return d
    End Function
    ''' <summary>
    ''' Embedded resources take precedence over a user file of the same name.
    ''' </summary>
    Public Shared Overloads Function Open(ByVal Nom As String) As MyLabelTitre
        If IsAssembly(Nom) Then
            Dim Asm As [Assembly] = [Assembly].GetExecutingAssembly()
            Dim d As MyLabelTitre = Open(Asm.GetManifestResourceStream(MyLabelTitre.GetAssemblyName(Nom)), Nom)
            d.Nom = Nom
            Return d
        Else
            Dim path As String = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "")
            path &= ".xml"
            Dim d As MyLabelTitre = OpenPath(path, Nom)
            If Not IsNothing(d) Then d.Nom = Nom : Return d
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Parse errors from the XPathDocument constructor propagate. Errors while applying the content
    ''' return Nothing.
    ''' </summary>
    Public Shared Overloads Function Open(ByVal IOStream As IO.Stream, ByVal Nom As String) As MyLabelTitre
        Dim xpathDoc As New XPathDocument(IOStream)
        Dim N As New MyLabelTitre(False)
        Try
            N.SetXML(xpathDoc, "", Nom, False)
        Catch ex As Exception : Return Nothing : End Try
        Return N
    End Function
    Public Shared Function NomExist(ByVal Nom As String) As Boolean
        If IsAssembly(Nom) Then Return True
        If IsUserFile(Nom) Then Return True
        Return False
    End Function
    ''' <summary>
    ''' A file counts only if its name, less the extension, starts with "Graph.Titre." in any case,
    ''' the rest matches Nom, and the file actually opens. For example "graph.titre.Bleu.xml"
    ''' reduces to "Bleu" and matches Nom "BLEU".
    ''' </summary>
    Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
        If CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso IO.Directory.Exists(CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
            Dim directories As DirectoryInfo = New DirectoryInfo(CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
            Dim images As FileInfo() = directories.GetFiles("*.xml")
            If images.Length > 0 Then
                For Each fi As FileInfo In images
                    Dim NomF As String = fi.Name.Substring(0, fi.Name.LastIndexOf("."))
                    If NomF.ToUpper.StartsWith(GetNameSpace().ToUpper) Then
                        NomF = NomF.Substring(GetNameSpace().Length)
                        If NomF.ToUpper = Nom.ToUpper Then
                            Dim path As String = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "")
                            path &= ".xml"
                            Dim d As MyLabelTitre = OpenPath(path, Nom)
                            If Not IsNothing(d) Then Return True
                        End If
                    End If
                Next
            End If
        End If
        Return False
    End Function
    Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
        Dim Asm As [Assembly] = [Assembly].GetExecutingAssembly()
        Dim names As String() = Asm.GetManifestResourceNames()
        For Each name As String In names
            ' Drops the last four characters, which the EndsWith test confirms are ".xml".
            ' "Defaut" matches a resource named SELRAZO.Graph.Graph.Titre.Defaut.xml in any
            ' letter case. A name shorter than four characters would throw here.
            Dim fi As String = name.Remove(name.Length - 4, 4)
            If fi.ToUpper = "SELRAZO.GRAPH." & GetNameSpace.ToUpper & Nom.ToUpper And name.ToUpper.EndsWith(".XML") Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Uses the same matching rule as IsAssembly, but returns the full resource name for
    ''' GetManifestResourceStream, or "" when nothing matches.
    ''' </summary>
    Public Shared Function GetAssemblyName(ByVal Nom As String) As String
        Dim Asm As [Assembly] = [Assembly].GetExecutingAssembly()
        Dim names As String() = Asm.GetManifestResourceNames()
        For Each name As String In names
            Dim fi As String = name.Remove(name.Length - 4, 4)
            If fi.ToUpper = "SELRAZO.GRAPH." & GetNameSpace.ToUpper & Nom.ToUpper And name.ToUpper.EndsWith(".XML") Then
                Return name
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' The shared Liste is rebuilt only on request or on first use; otherwise the cached list is
    ''' returned.
    ''' </summary>
    Public Shared Function GetListe(ByVal Reinit As Boolean) As ArrayList
        If Reinit = True Or Liste Is Nothing Then
            Liste = New ArrayList
            Dim Asm As [Assembly] = [Assembly].GetExecutingAssembly()
            Dim names As String() = Asm.GetManifestResourceNames()
            For Each name As String In names
                If name.ToUpper.StartsWith("SELRAZO.GRAPH." & GetNameSpace().ToUpper) And name.ToUpper.EndsWith(".XML") Then
                    Dim fi As String = name.Remove(name.Length - 4, 4)
                    ' Removes the 14 characters of "SELRAZO.GRAPH." plus the 12 of "Graph.Titre.".
                    ' For example "SELRAZO.Graph.Graph.Titre.Defaut.xml" becomes "Defaut".
                    fi = fi.Remove(0, 14 + GetNameSpace().Length)
                    Liste.Add(fi)
                End If
            Next
            If CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso IO.Directory.Exists(CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
                Dim directories As DirectoryInfo = New DirectoryInfo(CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                Dim images As FileInfo() = directories.GetFiles("*.xml")
                If images.Length > 0 Then
                    For Each fi As FileInfo In images
                        Dim extension As String = fi.Extension.ToUpper
                        ' A user file takes the text between the prefix and the last dot. It is
                        ' skipped when that name is already listed, and the test is
                        ' case-sensitive, so a name that differs only in letter case is added
                        ' twice.
                        If extension = ".XML" AndAlso fi.Name.ToUpper.StartsWith(GetNameSpace().ToUpper) AndAlso Not Liste.Contains(fi.Name.Substring(GetNameSpace().Length, fi.Name.LastIndexOf(".") - GetNameSpace().Length)) Then
                            Liste.Add(fi.Name.Substring(GetNameSpace().Length, fi.Name.LastIndexOf(".") - GetNameSpace().Length))
                        End If
                    Next
                End If
            End If
            Liste.Sort()
            DrawListe()
        End If
        Return Liste
    End Function

    Public Overrides ReadOnly Property Type() As IGraphItem.TypeItem
        Get
            Return IGraphItem.TypeItem.Titre
        End Get
    End Property

    ''' <summary>
    ''' Exposes the label itself so the property grid can edit it through the style converter.
    ''' Assigning a value copies that style and name but keeps the current MacroTexte.
    ''' </summary>
    <ComponentModel.Description("Style du titre"), _
    ComponentModel.Category("Apparence"), _
    Editor(GetType(MyLabelTitreConverterEditor), GetType(Drawing.Design.UITypeEditor)), _
    ComponentModel.TypeConverterAttribute(GetType(MyLabelTitreConverter))> _
    Public Overloads Property Style() As MyLabelTitre
        Get
            Return Me
        End Get
        Set(ByVal value As MyLabelTitre)
            If Not IsNothing(value) Then
                Me.GetProprietesFromOpen(value)
                Me.Nom = value.Nom
            End If
        End Set
    End Property
    <Category("Texte"), _
    Editor(GetType(MyTexteUITypeEditor), GetType(Drawing.Design.UITypeEditor)), _
    ComponentModel.TypeConverterAttribute(GetType(MyTexteConverter)), _
    Description("Texte du label")> _
    Public Property Texte() As MyTexte Implements ILabel.Texte
        Get

            Return Me.mTexte
        End Get
        Set(ByVal value As MyTexte)
            Me.mTexte = value
        End Set
    End Property

    ''' <summary>
    ''' Implements ILabel.Position with the exact PointF and is hidden from the grid. The public
    ''' Position below rounds that value.
    ''' </summary>
    <Category("Coordonnées"), _
    ComponentModel.Browsable(False), _
    Description("Position du titre en coordonnées écran")> _
    Private Property ILabel_Position() As PointF Implements ILabel.Position
        Get
            Return Me.Coord1
        End Get
        Set(ByVal value As PointF)
            Me.Coord1 = value
        End Set
    End Property

    ''' <summary>
    ''' CInt rounds halves to even, so X = 10.5 reads as 10 and X = 11.5 as 12.
    ''' </summary>
    <Category("Coordonnées"), _
    Description("Position du titre en coordonnées écran")> _
    Public Shadows Property Position() As Point
        Get
            Return New Point(CInt(Me.Coord1.X), CInt(Me.Coord1.Y))
        End Get
        Set(ByVal value As Point)
            Me.Coord1 = New PointF(value.X, value.Y)
        End Set
    End Property


    <Category("Coordonnées"), _
    ComponentModel.Description("Décalage du titre en coordonnées écran")> _
    Public Shadows Property Offset() As Point
        Get
            Return Me.mTexte.mOffset
        End Get
        Set(ByVal value As Point)
            Me.mTexte.mOffset = value
        End Set
    End Property
    <Category("Coordonnées"), _
    Description("Marge du cadre du titre en coordonnées écran")> _
    Public Shadows Property Marge() As Size
        Get
            Return Me.mTexte.mMarge
        End Get
        Set(ByVal value As Size)
            Me.mTexte.mMarge = value
        End Set
    End Property

    ''' <summary>
    ''' The setters of X, Y, Width and Height discard their value. The title moves only through
    ''' Position, ILabel.Position or Coord1.
    ''' </summary>
    <ComponentModel.Browsable(False)> _
    Overrides Property X() As Single
        Get
            Return Me.Coord1.X
        End Get
        Set(ByVal value As Single)
        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    Overrides Property Y() As Single
        Get
            Return Me.Coord1.Y
        End Get
        Set(ByVal value As Single)
        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    Overrides Property Width() As Single
        Get
            Return Me.Coord1.X
        End Get
        Set(ByVal value As Single)
        End Set
    End Property

    <ComponentModel.Browsable(False)> _
    Overrides Property Height() As Single
        Get
            Return Me.Coord1.Y
        End Get
        Set(ByVal value As Single)
        End Set
    End Property

    ''' <summary>
    ''' Back and Bord forward to the background of the text, so the title frame is saved as part of
    ''' MyTexte.
    ''' </summary>
    <Category("Apparence"), _
    ComponentModel.Description("Intérieur"), _
      ComponentModel.TypeConverterAttribute(GetType(MyBackConverter)), _
      Editor(GetType(MyBackUITypeEditor), GetType(Drawing.Design.UITypeEditor))> _
    Public Overrides Property Back() As MyBackPathInterieur
        Get
            Return Me.Texte.Back.Back
        End Get
        Set(ByVal value As MyBackPathInterieur)
            Me.Texte.Back.Back = value
        End Set
    End Property
    <Category("Apparence"), _
   ComponentModel.Description("Bordure"), _
     ComponentModel.TypeConverterAttribute(GetType(MyBordReseauConverter)), _
     Editor(GetType(MyBordReseauUITypeEditor), GetType(Drawing.Design.UITypeEditor))> _
    Public Overrides Property Bord() As MyBordReseau
        Get
            Return Me.Texte.Back.Bord
        End Get
        Set(ByVal value As MyBordReseau)
            Me.Texte.Back.Bord = value
        End Set
    End Property

    Public Overrides Sub Draw(ByVal g As Graphics)
        Me.OnDrawItem(Me)
        Me.DrawNormal(g)
    End Sub
    ''' <summary>
    ''' The text is drawn at the current Coord1 before the position is recomputed. Unless the mode
    ''' is Libre, the new position from the visible clip bounds is used for Rect and for the next
    ''' draw. The saved graphics state undoes any transform the text drawing applies.
    ''' </summary>
    Public Sub DrawNormal(ByVal g As Graphics)
        Dim st As GraphicsState = g.Save()
        Me.mTexte.DrawTitre(g, CInt(Me.Coord1.X), CInt(Me.Coord1.Y))

        Dim size As SizeF = Me.Texte.GetSize()
        If Not Me.mTexte.mPosText = MyTexte.TypePositionTexte.Libre Then
            Me.Coord1 = Me.mTexte.GetPositionTitre(Rectangle.Round(g.VisibleClipBounds))
        End If
        ' Rect is centred on Coord1 plus the offset. With Coord1 (200, 30), offset (0, 5) and a
        ' size of 120 by 20, it comes out as X 140, Y 25, 120 by 20.
        Rect = New Rectangle(CInt(Coord1.X + Me.mTexte.mOffset.X - (size.Width / 2)), CInt(Coord1.Y + Me.mTexte.mOffset.Y - (size.Height / 2)), CInt(size.Width), CInt(size.Height))
        g.Restore(st)
    End Sub


    ''' <summary>
    ''' Scales the pointer by Rapport and tests it against the same centred box, moved by the origin
    ''' of RectGraph. With Rapport (1, 1), RectGraph at (50, 40), Coord1 (200, 30), no offset and a
    ''' size of 120 by 20, RX must lie strictly between 190 and 310 and RY between 60 and 80. Points
    ''' on the edge return False.
    ''' </summary>
    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        If IsNothing(Me.Rect) Then Return False
        Dim RX As Single = x * Rapport.X
        Dim RY As Single = y * Rapport.Y
        Dim size As SizeF = Me.Texte.GetSize
        If RX > Me.RectGraph.X + Me.Coord1.X + Me.mTexte.mOffset.X - (size.Width / 2) And RX < Me.RectGraph.X + Me.Coord1.X + Me.mTexte.mOffset.X + (size.Width / 2) And _
            RY > Me.RectGraph.Y + Me.Coord1.Y + Me.mTexte.mOffset.Y - (size.Height / 2) And RY < Me.RectGraph.Y + Me.Coord1.Y + Me.mTexte.mOffset.Y + (size.Height / 2) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Unlike GetProprietesFromOpen, this takes the whole cloned text, MacroTexte included, as well
    ''' as the name. The cast fails for any item that is not a MyLabelTitre.
    ''' </summary>
    Public Overrides Sub GetProprietesFrom(ByVal It As IGraphItem)
        Dim B As MyLabelTitre = CType(It, MyLabelTitre)
        Me.Nom = B.Nom
        Me.mTexte = CType(B.mTexte.Clone, MyTexte)

    End Sub

    Public Overrides Function GetSyntaxe() As String
        Dim s As String = ""
        s &= Me.GetSyntaxeTexte() & ControlChars.CrLf
        s &= Me.GetSyntaxeBackground()
        Return s
    End Function

    Public Overrides Function GetSyntaxeBackground() As String
        Return Me.Texte.GetSyntaxeGRAPHTEXTEBACK("")
    End Function


    ''' <summary>
    ''' Single.ToString follows the current culture, so a culture that uses a decimal comma writes X
    ''' = 12,5.
    ''' </summary>
    Public Overloads Function GetSyntaxeTexte() As String
        Dim s As String = ""
        s &= "Titre X = " & Me.Coord1.X.ToString & " Y = " & Me.Coord1.Y.ToString & " " & Me.Texte.GetSyntaxeGRAPHTEXTE("", True) & " ;"
        Return s
    End Function

    ''' <summary>
    ''' Builds through New(False), so cloning never reads the configured style. The text is cloned,
    ''' while the layout fields are assigned directly from this instance.
    ''' </summary>
    Overrides Function Clone() As Object
        Dim OnC As New MyLabelTitre(False)
        OnC.Nom = Nom
        OnC.Groupe = Groupe
        OnC.mTexte = CType(Me.mTexte.Clone, MyTexte)

        OnC.RectCentre = Me.RectCentre
        OnC.RectBas = Me.RectBas
        OnC.RectGauche = Me.RectGauche
        OnC.RectTitre = Me.RectTitre
        OnC.Unite = Me.Unite
        OnC.Coord1 = Me.Coord1
        OnC.Coord2 = Me.Coord2
        OnC.Min = Me.Min
        OnC.Max = Me.Max
        OnC.Rapport = Me.Rapport
        OnC.RapportImpression = Me.RapportImpression
        Return OnC
    End Function
End Class
