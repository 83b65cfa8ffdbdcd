' Describes a chart legend's layout and style and draws it as a boxed column of rows, each a
' bullet followed by a line of text. GetBounds works out the size from a row count and a text
' width, which come from an ILegende or, for the preview, from a colour scheme. It caches that
' size in mSize, which IsOnLegende, GetCenter and GetBoundsSample() then read, so one of the
' computing overloads must run first. Styles can be saved as a fixed-length binary record, as XML
' or as a command syntax. A shared cache built by GetListe gathers named styles from an embedded
' XML resource and from files in a configured folder, and keeps one thumbnail per name; Open,
' NomExist, IsNamed and GetName all depend on it.
Imports System.ComponentModel
Imports System.IO

<Serializable()> Partial Public Class MyLegend

#Region "Déclarations"
    Public Nom As String
    ''' <summary>
    ''' Owns the text style; Back and Fleche read and write this object's members, so replacing it
    ''' also replaces the background and the arrow.
    ''' </summary>
    Public mT As Utilities.Dessin.MyTexte
    ''' <summary>
    ''' Top-left corner of the legend box; GetBounds() pairs it with mSize.
    ''' </summary>
    Public mPosition As Point
    Public mSizePuce As Size
    ''' <summary>
    ''' Vertical gap between two rows; it is counted only between rows, not after the last one.
    ''' </summary>
    Public mEspacePuce As Short
    ''' <summary>
    ''' X is the top margin and Y the bottom margin, as GetBounds and the TopMarge/BottomMarge
    ''' tokens use them.
    ''' </summary>
    Public mMargeHautBas As Point
    ''' <summary>
    ''' X is the left margin and Y the right margin.
    ''' </summary>
    Public mMargeGaucheDroite As Point
    Public mIsLegende As Boolean
    ''' <summary>
    ''' Not set by the constructors, so it stays Size.Empty until a GetBounds overload with
    ''' arguments runs; Clone copies it, GetProprietesFrom does not.
    ''' </summary>
    Friend mSize As Size
    ''' <summary>
    ''' The values 0 to 8 are stored as one byte in the binary record and by name in XML; DrawPuce
    ''' converts by name, so each name must also exist in MyPuce.TypeDePuce.
    ''' </summary>
    Enum TypeDePuce
        Carre = 0
        Etoile = 1
        Disque = 2
        Triangle = 3
        Diamant = 4
        Plus = 5
        Moins = 6
        Croix = 7
        TriangleInverse = 8
    End Enum
    Public Puce As TypeDePuce
#End Region

#Region "Creators"
    ''' <summary>
    ''' Default legend: the HasInit path, which may apply the "Defaut" style, and then a text macro
    ''' of "Légende".
    ''' </summary>
    Sub New()
        Me.New(True)
        Me.mT.MacroTexte = "Légende"
    End Sub
    ''' <summary>
    ''' A legend with the default layout. HasInit also gives it the listed style named "Defaut",
    ''' when there is one.
    ''' </summary>
    Sub New(ByVal HasInit As Boolean)
        ' The text object is created first because a style applied on the next lines replaces it
        ' with a copy from Clone.
        Me.mT = New Utilities.Dessin.MyTexte(HasInit)
        Me.mSizePuce = New Size(10, 10)
        Me.mEspacePuce = 4
        Me.mMargeHautBas = New Point(5, 5)
        Me.mMargeGaucheDroite = New Point(5, 5)
        Me.mPosition = New Point(10, 10)
        If HasInit AndAlso NomExist("Defaut") AndAlso Open("Defaut") IsNot Nothing Then
            Me.GetProprietesFromOpen(Open("Defaut"))
        End If
    End Sub

    ''' <summary>
    ''' The listed style of that name, as the style editor returns it.
    ''' </summary>
    Sub New(ByVal Nom As String)
        ' New(False) keeps "Defaut" from being applied underneath the named style. An unknown name
        ' leaves the plain defaults, and Nom stays Nothing.
        Me.New(False)
        If NomExist(Nom) AndAlso Open(Nom) IsNot Nothing Then
            Me.GetProprietesFromOpen(Open(Nom))
        End If
    End Sub
#End Region

#Region "properties"

    <System.ComponentModel.Category("Apparence")> _
    <System.ComponentModel.Editor(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyTexteUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <System.ComponentModel.TypeConverter(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyTexteConverter))> _
    <System.ComponentModel.Description("Police du texte")> _
    Public Overridable Property Texte() As Utilities.Dessin.MyTexte
        Get
            Return Me.mT
        End Get
        Set(ByVal value As Utilities.Dessin.MyTexte)
            Me.mT = value
        End Set
    End Property

    <Category("Apparence")> _
    <TypeConverter(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyPathBackConverter))> _
    <Editor(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyPathBackUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <Description("Arrière plan")> _
    Public Overridable Property Back() As Utilities.Dessin.MyBackground
        Get
            ' Back has no storage of its own; it is the text object's background.
            Return Me.mT.Back
        End Get
        Set(ByVal value As Utilities.Dessin.MyBackground)
            Me.mT.Back = value
        End Set
    End Property

    Public Overridable Property Fleche() As Utilities.Dessin.MyFleche
        Get
            Return Me.mT.Fleche
        End Get
        Set(ByVal value As Utilities.Dessin.MyFleche)
            Me.mT.Fleche = value
        End Set
    End Property

    <Category("Apparence")> _
    <Description("Affichage de la légende")> _
    Public Overridable Property IsLegende() As Boolean
        Get
            Return Me.mIsLegende
        End Get
        Set(ByVal value As Boolean)
            Me.mIsLegende = value
        End Set
    End Property


#End Region


#Region "Fonctions"
    ''' <summary>
    ''' Draws a preview legend centred on (x, y), with one row per colour of the "Pastels" scheme,
    ''' each labelled "Item i".
    ''' </summary>
    Public Sub DrawSample(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
        Dim sch As New Utilities.Schemas.MySchemaCouleur("Pastels")
        Dim yCourant As Integer
        Dim rS As Rectangle
        ' This call also stores the size in mSize, and through GetLegendWidthSample it sets
        ' mT.Texte.
        rS = GetBoundsSample(g, sch)

        ' Moves the box so that (x, y) is its centre; for example, a 70×48 box centred on (100,
        ' 100) starts at (65, 76).
        rS = New Rectangle(x - rS.Width / 2, y - rS.Height / 2, rS.Width, rS.Height)

        ' The fill is drawn before the rows and the border after them, so the border stays on top
        ' of the bullets and text.
        Me.Back.Interieur.DrawRectangle(g, rS)
        ' The first row starts one top margin below the box's top edge.
        yCourant = Me.mMargeHautBas.X + rS.Y
        Dim Item As Utilities.Dessin.MyBackground
        For i As Integer = 0 To sch.Count() - 1
            ' Each scheme colour is cloned before it is handed to DrawPuce as a bullet background.
            Item = DirectCast(sch(i).Clone, Global.Selrazo.Utilities.Dessin.MyBackground)
            Dim rp As New Rectangle(rS.X + Me.mMargeGaucheDroite.X, yCourant, Me.mSizePuce.Width, Me.mSizePuce.Height)
            Me.DrawPuce(g, Item, rp)
            ' The text box starts 10 pixels right of the bullet and extends half a gap above and
            ' below the row, so the text stays centred on the bullet. Its width works out to
            ' exactly the text width that GetBounds added.
            Dim rLeg As New Rectangle(rS.X + Me.mMargeGaucheDroite.X + 10 + Me.mSizePuce.Width, yCourant - Me.mEspacePuce / 2, rS.Width - 10 - Me.mMargeGaucheDroite.X - Me.mMargeGaucheDroite.Y - Me.mSizePuce.Width, Me.mSizePuce.Height + Me.mEspacePuce)
            Me.mT.DrawLegende(g, "Item " & i.ToString, rLeg)
            ' Moves down by one bullet height plus one gap; with the defaults, that is 14 pixels
            ' per row.
            yCourant += Me.mSizePuce.Height + Me.mEspacePuce
        Next
        Me.Back.Bord.DrawRectangle(g, rS)
    End Sub

    ''' <summary>
    ''' Box of a legend of NbItem rows whose longest text is LargeurTexte wide: margins, then one
    ''' bullet and its text per row, rows mEspacePuce apart. Its size is kept in mSize.
    ''' </summary>
    Private Function GetBounds(ByVal NbItem As Integer, ByVal LargeurTexte As Integer) As Rectangle
        ' Width: left margin + bullet + 10 + text + right margin. With the defaults and a 40-pixel
        ' text, that is 5+10+10+40+5 = 70. Height: top margin + rows × (bullet height + gap) − one
        ' gap + bottom margin; 3 rows give 5+3×14−4+5 = 48, and 0 rows give 6.
        Me.mSize = New Size(Me.mMargeGaucheDroite.X + Me.mSizePuce.Width + 10 + LargeurTexte + Me.mMargeGaucheDroite.Y,
                            Me.mMargeHautBas.X + NbItem * (Me.mSizePuce.Height + Me.mEspacePuce) - Me.mEspacePuce + Me.mMargeHautBas.Y)
        ' Calls the overload without arguments, which pairs the new mSize with mPosition; mSize
        ' has to be assigned before this call.
        Return Me.GetBounds
    End Function

    ''' <summary>
    ''' Box of the legend of It, at mPosition.
    ''' </summary>
    Public Function GetBounds(ByVal g As Graphics, ByVal It As ILegende) As Rectangle
        ' The ILegende supplies the row count and the widest text. Running this refreshes mSize
        ' before hit tests and GetCenter read it.
        Return GetBounds(It.GetLegendNbItem, It.GetLegendWidth(g))
    End Function

    ''' <summary>
    ''' Box of the sample legend, one row per colour of the scheme.
    ''' </summary>
    Public Function GetBoundsSample(ByVal g As Graphics, ByVal sch As Utilities.Schemas.MySchemaCouleur) As Rectangle
        ' GetLegendWidthSample has no declared return type, so its result arrives as Object and
        ' CInt turns it into an Integer.
        Return GetBounds(sch.Count, CInt(Me.GetLegendWidthSample(g)))
    End Function

    ''' <summary>
    ''' The bullet of one row, in the shape of Puce, filled and outlined with B.
    ''' </summary>
    Public Sub DrawPuce(ByVal g As Graphics, ByVal B As Utilities.Dessin.MyBackground, ByVal R As Rectangle)
        Dim P As New Utilities.Dessin.MyPuce(False)
        ' The two enums are converted by name, not by value; Enum.Parse throws if the name has no
        ' counterpart in MyPuce.TypeDePuce.
        P.Puce = CType([Enum].Parse(GetType(Utilities.Dessin.MyPuce.TypeDePuce), Me.Puce.ToString), Utilities.Dessin.MyPuce.TypeDePuce)
        P.Back = B
        P.DrawPuce(g, R)
    End Sub
    ''' <summary>
    ''' Same size as the last computed box, but placed at the origin instead of mPosition.
    ''' </summary>
    Public Function GetBoundsSample() As Rectangle
        Dim r As Rectangle
        r = New Rectangle(Point.Empty, Me.mSize)
        Return r
    End Function
    ''' <summary>
    ''' This leaves mT.Texte set to "Item 1" after it returns.
    ''' </summary>
    Public Function GetLegendWidthSample(ByVal g As Graphics)
        Dim w As Integer = 0
        Dim s As SizeF
        ' One sample text is measured, and its width is used for every row of the preview.
        Me.mT.Texte = "Item 1"
        s = Me.mT.GetSize(g)
        If w < s.Width Then
            ' The Single width is converted to Integer by rounding, not by truncation.
            w = s.Width
        End If

        Return w
    End Function
    Public Sub Draw(ByVal g As Graphics, ByVal It As ILegende)
        ' Drawing is left to the ILegende, and only happens when display is switched on.
        If Me.mIsLegende Then
            It.DrawLegende(g)
        End If
    End Sub


    ''' <summary>
    ''' Hit test against the last computed box; Rectangle.Contains includes the left and top edges
    ''' but not the right and bottom ones, and it always fails while the legend is hidden.
    ''' </summary>
    Public Function IsOnLegende(ByVal x As Integer, ByVal y As Integer) As Boolean
        If Me.mIsLegende Then
            If Me.GetBounds.Contains(x, y) Then
                Return True
            End If
        End If
        Return False
    End Function

    Public Function GetBounds() As Rectangle
        Dim r As New Rectangle(Me.mPosition, Me.mSize)

        Return r
    End Function
    Public Function GetCenter() As Point
        ' For example, a box at (10, 10) of size 70×48 has its centre at (45, 34).
        Return New Point(Me.mPosition.X + Me.mSize.Width / 2, Me.mPosition.Y + Me.mSize.Height / 2)
    End Function
#End Region

#Region "Formats"

#Region "MSH"
    ''' <summary>
    ''' Record layout: 4 bytes of 255, the text record, nine 2-byte values, one bullet byte, one
    ''' flags byte, 100 reserved bytes and 4 bytes of 255 again. GetFromBytes walks the same order.
    ''' </summary>
    Public Sub WriteBytes(ByVal FW As System.IO.BinaryWriter)
        FW.Write(CByte(255))
        FW.Write(CByte(255))
        FW.Write(CByte(255))
        FW.Write(CByte(255))
        Me.mT.WriteBytes(FW)
        ' CShort throws OverflowException for values outside −32768..32767; BitConverter writes in
        ' the machine's byte order.
        FW.Write(BitConverter.GetBytes(CShort(Me.mPosition.X)))
        FW.Write(BitConverter.GetBytes(CShort(Me.mPosition.Y)))
        FW.Write(BitConverter.GetBytes(CShort(Me.mSizePuce.Width)))
        FW.Write(BitConverter.GetBytes(CShort(Me.mSizePuce.Height)))
        FW.Write(BitConverter.GetBytes(CShort(Me.mMargeGaucheDroite.X)))
        FW.Write(BitConverter.GetBytes(CShort(Me.mMargeGaucheDroite.Y)))
        FW.Write(BitConverter.GetBytes(CShort(Me.mMargeHautBas.X)))
        FW.Write(BitConverter.GetBytes(CShort(Me.mMargeHautBas.Y)))
        FW.Write(BitConverter.GetBytes(CShort(Me.mEspacePuce)))
        FW.Write(CByte(Me.Puce))
        ' An array of eight flags; only the first entry is used and it holds mIsLegende.
        ' GetFromBytes reads this back as a single byte.
        Dim Temp(7) As Boolean
        Temp(0) = Me.mIsLegende
        FW.Write(Config.Formats.MSH.MyConvert.BoolToByte(Temp))
        ' 100 zero bytes that the reader skips over without reading them.
        Dim buffer(99) As Byte
        FW.Write(buffer)
        FW.Write(CByte(255))
        FW.Write(CByte(255))
        FW.Write(CByte(255))
        FW.Write(CByte(255))
    End Sub

    ''' <summary>
    ''' Reads back what WriteBytes writes and returns the index just past the record.
    ''' </summary>
    Public Function GetFromBytes(ByVal B As Byte(), ByVal Index As Integer) As Integer
        ' Skips the 4 leading bytes without checking them; the text record reports the index where
        ' it ends.
        Index = Me.mT.GetFromBytes(B, Index + 4)
        Me.mPosition = New Point(BitConverter.ToInt16(B, Index), BitConverter.ToInt16(B, Index + 2))
        Me.mSizePuce = New Size(BitConverter.ToInt16(B, Index + 4), BitConverter.ToInt16(B, Index + 6))
        Me.mMargeGaucheDroite = New Point(BitConverter.ToInt16(B, Index + 8), BitConverter.ToInt16(B, Index + 10))
        Me.mMargeHautBas = New Point(BitConverter.ToInt16(B, Index + 12), BitConverter.ToInt16(B, Index + 14))
        Me.mEspacePuce = BitConverter.ToInt16(B, Index + 16)
        ' The byte is cast to the enum without a range check.
        Me.Puce = CType(B(Index + 18), TypeDePuce)
        Me.mIsLegende = Config.Formats.MSH.MyConvert.GetBool(B(Index + 19))(0)
        ' 20 = 18 bytes of short values + the bullet byte + the flags byte, followed by the 100
        ' reserved bytes and the 4 closing bytes; a text record ending at 50 gives 174.
        Return Index + 20 + 100 + 4
    End Function

    ''' <summary>
    ''' Writes a 2-byte length and then each character as its 2-byte UTF-16 code unit; "Ab" takes 6
    ''' bytes. GetStringFromBytes reads this layout back.
    ''' </summary>
    Public Sub WriteStringBytes(ByVal FW As System.IO.BinaryWriter, ByVal Str As String)
        FW.Write(BitConverter.GetBytes(CShort(Str.Length)))
        For i As Integer = 0 To Str.Length - 1
            Dim dataBytes As Byte() = BitConverter.GetBytes(CChar(Str.Substring(i, 1)))
            FW.Write(dataBytes)
        Next
    End Sub

    Private Function GetStringFromBytes(ByVal B As Byte(), ByVal Index As Integer, ByRef Str As String) As Integer
        Dim qt As Short = BitConverter.ToInt16(B, Index)
        Index += 2
        Str = ""
        ' With a length of zero, the loop does not run and the string stays empty.
        For i As Integer = 1 To qt
            Str &= BitConverter.ToChar(B, Index)
            Index += 2
        Next
        Return Index
    End Function

#End Region

    ''' <summary>
    ''' Opens the properties dialog on this legend. Only on OK does it copy the edited legend back,
    ''' keeping a name only when the edited style still matches a listed one; the result tells
    ''' whether anything changed.
    ''' </summary>
    Public Function SetProprietes() As Boolean
        Dim D As New Selrazo.Graph.Formes.Proprietes.DessinLegendeProprietes(Me)
        If D.ShowDialog() = DialogResult.OK Then
            Me.Nom = ""
            If D.mLeg.IsNamed Then
                Me.Nom = D.mLeg.Nom
            End If
            ' GetProprietesFrom does not copy Nom, which is why the name is settled on the lines
            ' before this one.
            Me.GetProprietesFrom(D.mLeg)
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Copies the style and the position but not Nom or mSize; the text is cloned so that the two
    ''' legends do not share it.
    ''' </summary>
    Public Sub GetProprietesFrom(ByVal T As MyLegend)
        Me.mT = DirectCast(T.mT.Clone(), Utilities.Dessin.MyTexte)
        Me.IsLegende = T.IsLegende
        Me.mMargeHautBas = T.mMargeHautBas
        Me.mMargeGaucheDroite = T.mMargeGaucheDroite
        Me.mSizePuce = T.mSizePuce
        Me.mPosition = T.mPosition
        Me.Puce = T.Puce
        Me.mEspacePuce = T.mEspacePuce
    End Sub
    ''' <summary>
    ''' Same as GetProprietesFrom, but it also takes the source's name; it is used when a stored
    ''' style is applied.
    ''' </summary>
    Public Sub GetProprietesFromOpen(ByVal T As MyLegend)
        Me.Nom = T.Nom
        Me.mT = DirectCast(T.mT.Clone(), Utilities.Dessin.MyTexte)
        Me.IsLegende = T.IsLegende
        Me.mMargeHautBas = T.mMargeHautBas
        Me.mMargeGaucheDroite = T.mMargeGaucheDroite
        Me.mSizePuce = T.mSizePuce
        Me.Puce = T.Puce
        Me.mPosition = T.mPosition
        Me.mEspacePuce = T.mEspacePuce
    End Sub


#Region "Client"
    ''' <summary>
    ''' A named style is written as its name alone. Otherwise every value is written as a
    ''' "Prefix+key = value " token, so a Prefix of "L" gives "LX = 10 LY = 10 ...".
    ''' </summary>
    Public Function GetSyntaxeCOUCHEMSH(ByVal Prefix As String) As String
        Dim s As String = ""
        If Me.IsNamed Then
            s &= Prefix & "Nom = '" & Config.MyCodeFonctions.SetEchappement(Me.Nom) & "' "
        Else
            If Me.mT.IsNamed(False) Then
                s &= Prefix & "TexteNom = '" & Config.MyCodeFonctions.SetEchappement(Me.mT.Nom) & "' "
            End If
            If Me.IsLegende Then
                s &= Prefix & "IsLegende "
            End If
            s &= Prefix & "X = " & Me.mPosition.X.ToString & " "
            s &= Prefix & "Y = " & Me.mPosition.Y.ToString & " "
            s &= Prefix & "LargeurPuce = " & Me.mSizePuce.Width.ToString & " "
            s &= Prefix & "HauteurPuce = " & Me.mSizePuce.Height.ToString & " "
            s &= Prefix & "EspacePuce = " & Me.mEspacePuce.ToString & " "
            s &= Prefix & "LeftMarge = " & Me.mMargeGaucheDroite.X.ToString & " "
            s &= Prefix & "RightMarge = " & Me.mMargeGaucheDroite.Y.ToString & " "
            s &= Prefix & "TopMarge = " & Me.mMargeHautBas.X.ToString & " "
            s &= Prefix & "BottomMarge = " & Me.mMargeHautBas.Y.ToString & " "
        End If
        Return s

    End Function

    ''' <summary>
    ''' Compares only the style fields; Nom and mSize take no part. The tests stop at the first
    ''' difference.
    ''' </summary>
    Public Function Egale(ByVal B As MyLegend) As Boolean
        If Me.IsLegende <> B.IsLegende Then
            Return False
        End If


        If Not Me.mT.Egale(B.mT, False) Then
            Return False
        End If
        If Me.mEspacePuce <> B.mEspacePuce Then
            Return False
        End If
        If Not Me.mMargeGaucheDroite.Equals(B.mMargeGaucheDroite) Then
            Return False
        End If
        If Not Me.mMargeHautBas.Equals(B.mMargeHautBas) Then
            Return False
        End If
        If Not Me.mSizePuce.Equals(B.mSizePuce) Then
            Return False
        End If
        If Me.Puce <> B.Puce Then
            Return False
        End If

        Return True
    End Function

#End Region


#Region "XML"

   ''' <summary>
   ''' Builds one legend for each Legendes/Legende element of the embedded resource, in document
   ''' order, and returns them as a list.
   ''' </summary>
   Public Shared Function GetXMLAssembly() As List(Of MyLegend)
        Dim a As Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim xpathDoc As Xml.XPath.XPathDocument
        Using flux As Stream = a.GetManifestResourceStream("Selrazo.Graph.Legendes.Liste.xml")
            xpathDoc = New Xml.XPath.XPathDocument(flux)
        End Using
        Dim xPathNav As Xml.XPath.XPathNavigator = xpathDoc.CreateNavigator
        Dim It As Xml.XPath.XPathNodeIterator = xPathNav.Select("Legendes/Legende")

        Dim DicOLeg As New Generic.Dictionary(Of String, MyLegend)
        Dim t As MyLegend
        While It.MoveNext()
            ' New(False) starts from a bare default without looking up the style list, which is
            ' still being built here.
            t = New MyLegend(False)
            ' The dictionary is passed in so that an Inherits element can start from a style
            ' already read; a parent must come earlier in the resource.
            t.SetXMLAll(It, DicOLeg)
            ' Dictionary.Add throws on a name that is already present.
            DicOLeg.Add(t.Nom, t)
        End While

        Dim ListeO As New Generic.List(Of MyLegend)
        For Each kvp As Generic.KeyValuePair(Of String, MyLegend) In DicOLeg
            ListeO.Add(kvp.Value)
        Next

        Return ListeO
    End Function

    ''' <summary>
    ''' Loads one resource element: first the inherited style, if any, then each child element
    ''' present overrides it. Absent children keep the inherited or default value, and a value that
    ''' cannot be parsed throws.
    ''' </summary>
    Public Sub SetXMLAll(ByVal It As System.Xml.XPath.XPathNodeIterator, ByVal L As Generic.Dictionary(Of String, MyLegend))
        Dim itIn As Xml.XPath.XPathNodeIterator

        Dim Nom As String = It.Current.GetAttribute("Nom", "")

        If Nom <> "" Then
            Me.Nom = Nom
        End If

        itIn = It.Current.Select("Inherits")
        If itIn.MoveNext Then
            ' Item throws KeyNotFoundException for a name that is not yet in L.
            Dim oLeg As MyLegend = L.Item(itIn.Current.Value)
            If oLeg IsNot Nothing Then
                Me.GetProprietesFromOpen(oLeg)
                ' GetProprietesFromOpen has copied the parent's name, so the element's own name is
                ' put back.
                Me.Nom = Nom
            End If
        End If


        itIn = It.Current.Select("IsLegende")
        If itIn.MoveNext Then
            Me.IsLegende = Boolean.Parse(itIn.Current.Value)
        End If

        itIn = It.Current.Select("Position")
        If itIn.MoveNext Then
            Me.mPosition = Config.MyXML.GetPointFromXML(itIn.Current.Value)
        End If

        itIn = It.Current.Select("MargeGaucheDroite")
        If itIn.MoveNext Then
            Me.mMargeGaucheDroite = Config.MyXML.GetPointFromXML(itIn.Current.Value)
        End If

        itIn = It.Current.Select("MargeHautBas")
        If itIn.MoveNext Then
            Me.mMargeHautBas = Config.MyXML.GetPointFromXML(itIn.Current.Value)
        End If

        itIn = It.Current.Select("SizePuce")
        If itIn.MoveNext Then
            Me.mSizePuce = Config.MyXML.GetSizeFromXML(itIn.Current.Value)
        End If

        itIn = It.Current.Select("Puce")
        If itIn.MoveNext Then
            Me.Puce = [Enum].Parse(GetType(TypeDePuce), itIn.Current.Value)
        End If


        itIn = It.Current.Select("EspacePuce")
        If itIn.MoveNext Then
            Me.mEspacePuce = Short.Parse(itIn.Current.Value)
        End If

        itIn = It.Current.Select("Texte")
        If itIn.MoveNext Then
            ' The Texte element is read by the text object itself.
            Me.mT.SetXMLAll(itIn)
        End If
    End Sub
    ''' <summary>
    ''' Same reading as SetXMLAll, but a Nom attribute is resolved through Open against the shared
    ''' list and files rather than a local dictionary.
    ''' </summary>
    Public Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator)
        Dim itIn As Xml.XPath.XPathNodeIterator

        Dim Nom As String = It.Current.GetAttribute("Nom", "")

        If Nom <> "" Then
            Dim OLeg As MyLegend = Open(Nom)
            If OLeg IsNot Nothing Then
                Me.GetProprietesFromOpen(OLeg)
                ' Keeps the element's spelling of the name instead of the one stored with the
                ' opened style.
                Me.Nom = Nom
            End If
        End If


        itIn = It.Current.Select("IsLegende")
        If itIn.MoveNext Then
            Me.IsLegende = Boolean.Parse(itIn.Current.Value)
        End If


        itIn = It.Current.Select("Position")
        If itIn.MoveNext Then
            Me.mPosition = Config.MyXML.GetPointFromXML(itIn.Current.Value)
        End If

        itIn = It.Current.Select("MargeGaucheDroite")
        If itIn.MoveNext Then
            Me.mMargeGaucheDroite = Config.MyXML.GetPointFromXML(itIn.Current.Value)
        End If

        itIn = It.Current.Select("MargeHautBas")
        If itIn.MoveNext Then
            Me.mMargeHautBas = Config.MyXML.GetPointFromXML(itIn.Current.Value)
        End If

        itIn = It.Current.Select("SizePuce")
        If itIn.MoveNext Then
            Me.mSizePuce = Config.MyXML.GetSizeFromXML(itIn.Current.Value)
        End If

        itIn = It.Current.Select("Puce")
        If itIn.MoveNext Then
            Me.Puce = [Enum].Parse(GetType(TypeDePuce), itIn.Current.Value)
        End If


        itIn = It.Current.Select("EspacePuce")
        If itIn.MoveNext Then
            Me.mEspacePuce = Short.Parse(itIn.Current.Value)
        End If

        itIn = It.Current.Select("Texte")
        If itIn.MoveNext Then
            Me.mT.SetXMLAll(itIn)
        End If

    End Sub
    ''' <summary>
    ''' Nom is set first, but a Nom attribute read by SetXML can replace it. With an empty Root the
    ''' path is "/Legende", the document element, and each match is applied in turn.
    ''' </summary>
    Public Sub SetXML(ByVal xPathDoc As Xml.XPath.XPathDocument, ByVal Root As String, ByVal Nom As String)
        Me.Nom = Nom
        Dim xPathNav As Xml.XPath.XPathNavigator = xPathDoc.CreateNavigator
        Dim It As Xml.XPath.XPathNodeIterator = xPathNav.Select(Root & "/Legende")
        While It.MoveNext()
            Me.SetXML(It)
        End While
    End Sub
    ''' <summary>
    ''' When IsHeader is False and the style matches a listed one, only a reference is written;
    ''' otherwise every value is written out. SaveXML passes True, so a saved file always holds the
    ''' full values.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Dim Str As New Text.StringBuilder
        If IsHeader Then
            Str.Append("<?xml version='1.0' encoding='UTF-8'?>" & vbCrLf & vbCrLf)
        End If
        ' And evaluates both sides, so IsNamed runs, and may set Nom, even when IsHeader is True.
        If (Not IsHeader) And Me.IsNamed Then
            Str.Append(Me.GetXMLNamed(niveau))
        Else
            Config.MyXML.SetBaliseOuvre(Str, niveau, "Legende")
            Config.MyXML.SetBalise(Str, niveau + 1, "IsLegende", Me.IsLegende.ToString)
            Config.MyXML.SetBalise(Str, niveau + 1, "Position", Config.MyXML.GetXMLPoint(Me.mPosition))
            Config.MyXML.SetBalise(Str, niveau + 1, "MargeGaucheDroite", Config.MyXML.GetXMLSize(Me.mMargeGaucheDroite))
            Config.MyXML.SetBalise(Str, niveau + 1, "MargeHautBas", Config.MyXML.GetXMLSize(Me.mMargeHautBas))
            Config.MyXML.SetBalise(Str, niveau + 1, "SizePuce", Config.MyXML.GetXMLSize(Me.mSizePuce))
            Config.MyXML.SetBalise(Str, niveau + 1, "Puce", Me.Puce.ToString)
            Config.MyXML.SetBalise(Str, niveau + 1, "EspacePuce", Me.mEspacePuce.ToString)
            Str.Append(Me.mT.GetXML(False, niveau + 1, False))
            Config.MyXML.SetBaliseFerme(Str, niveau, "Legende")
        End If
        Return Str.ToString
    End Function

    ''' <summary>
    ''' niveau sets the indentation in tabs: 2 gives two tabs before the element. The position,
    ''' which is not part of the style (Egale leaves it out), is written inside the element, and
    ''' SetXML reads it after the style.
    ''' </summary>
    Public Function GetXMLNamed(ByVal niveau As Integer) As String
        Dim r As String = ""
        Dim s As String = ""
        Dim SP As String = ""

        For i As Integer = 1 To niveau
            SP &= vbTab
        Next

        ' SecurityElement.Escape replaces the XML special characters in the name.
        r &= SP & "<Legende Nom=" & """" & System.Security.SecurityElement.Escape(Me.Nom) & """" & ">" & vbCrLf
        r &= SP & vbTab & "<Position>" & Config.MyXML.GetXMLPoint(Me.mPosition) & "</Position>" & vbCrLf
        r &= SP & "</Legende>" & vbCrLf
        Return r
    End Function
    ''' <summary>
    ''' With a name, the result is True only when that name is listed and its stored style Egale
    ''' this one. Without a name, it searches the cache and adopts the name of the first equal
    ''' style.
    ''' </summary>
    Public Function IsNamed() As Boolean
        Dim Exist As Boolean = False
        If Me.Nom <> "" Then
            If MyLegend.NomExist(Me.Nom) Then
                Dim L As MyLegend = Open(Me.Nom)
                If L.Egale(Me) Then
                    Return True
                End If
            End If
        Else
            ' This assigns the field Nom, so a plain test for a name changes the object.
            Nom = GetName(Me)
            If Nom <> "" Then
                Return True
            End If
        End If
        Return Exist
    End Function

    ''' <summary>
    ''' Reads ListeObjet, which GetListe fills, so GetListe must have run before this. The first
    ''' equal style found gives its name.
    ''' </summary>
    Public Shared Function GetName(ByVal B As MyLegend) As String
        For Each kvp As Generic.KeyValuePair(Of String, MyLegend) In ListeObjet
            If B.Egale(kvp.Value) Then
                Return kvp.Value.Nom
            End If
        Next
        Return ""
    End Function

    Public Sub SaveXML(ByVal Nom As String)
        Dim Path As String = Config.Fonctions.RenvoiFichier("COULEURS.Legende." & Nom, "", False)
        Path &= ".xml"
        ' FileMode.Create replaces any existing file with the same path.
        Dim fs = New FileStream(Path, FileMode.Create)
        Dim sw = New StreamWriter(fs)
        sw.Write(Me.GetXML(True, 0))
        sw.Close()
        fs.Close()
        Me.Nom = Nom
        ' Rebuilds the list so that the new name and its thumbnail are included.
        MyLegend.GetListe(True)
    End Sub
    ''' <summary>
    ''' Returns Nothing when the file is missing, cannot be parsed or SetXML fails. The Try covers
    ''' both the parsing of the document and SetXML.
    ''' </summary>
    Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyLegend
        Dim T As New MyLegend(False)
        If System.IO.File.Exists(Path) Then
            Dim fs = New FileStream(Path, FileMode.Open)
            Dim settings As New Xml.XmlReaderSettings
            ' DTDs are ignored and no resolver is set, so the reader loads no external entities.
            settings.DtdProcessing = Xml.DtdProcessing.Ignore
            settings.XmlResolver = Nothing
            Try
                Dim r As New Xml.XPath.XPathDocument(Xml.XmlReader.Create(fs, settings))
                T.SetXML(r, "", Nom)
            Catch ex As Exception
                fs.Close()
                Return Nothing
            End Try
            fs.Close()
            Return T
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Starts from a default legend and overwrites it from the record. Any exception, such as a
    ''' buffer that is too short, gives Nothing, and the end index is not passed on.
    ''' </summary>
    Public Shared Function Open(ByVal B As Byte(), ByVal Index As Integer) As MyLegend
        Dim T As New MyLegend
        Try
            T.GetFromBytes(B, Index)
        Catch ex As Exception
            Return Nothing
        End Try
        Return T
    End Function
    Public Shared Function Open(ByVal Nom As String) As MyLegend
        If ListeObjet IsNot Nothing Then
            ' Keys are stored in upper case, so the lookup ignores case. The cached object itself
            ' is returned, not a copy.
            If ListeObjet.ContainsKey(Nom.ToUpper) Then
                Return ListeObjet.Item(Nom.ToUpper)
            End If
        End If

        ' Names missing from the cache are read from their file; the result gets the requested
        ' spelling of the name.
        Dim Path As String = Config.Fonctions.RenvoiFichier("COULEURS.Legende." & Nom, "", False)
        Path &= ".xml"
        Dim T As MyLegend = OpenPath(Path, Nom)
        If T IsNot Nothing Then
            T.Nom = Nom
            Return T
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Parsing happens before the Try, so a malformed stream throws; only failures in SetXML give
    ''' Nothing. The stream is not closed here.
    ''' </summary>
    Public Shared Function Open(ByVal IOStream As Stream, ByVal Nom As String) As MyLegend
        Dim settings As New Xml.XmlReaderSettings
        settings.DtdProcessing = Xml.DtdProcessing.Ignore
        settings.XmlResolver = Nothing
        Dim R As Xml.XPath.XPathDocument = New Xml.XPath.XPathDocument(Xml.XmlReader.Create(IOStream, settings))
        Dim t As New MyLegend(False)
        Try
            t.SetXML(R, "", Nom)
        Catch ex As Exception
            Return Nothing
        End Try

        Return t
    End Function
    ''' <summary>
    ''' The comparison ignores case; the first call builds the list.
    ''' </summary>
    Public Shared Function NomExist(ByVal Nom As String) As Boolean
        Dim L As List(Of String) = GetListe(False)
        For i As Integer = 0 To L.Count - 1
            If Nom.ToUpper = L(i).ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Shared ListeAssembly As Config.MyBooleanArray
    ''' <summary>
    ''' ListeAssembly runs parallel to Liste in the same sorted order, so one index serves both.
    ''' </summary>
    Private Shared Function IsAssemblyListe(ByVal Nom As String) As Boolean
        Dim L As List(Of String) = GetListe(False)
        For i As Integer = 0 To L.Count - 1
            If Nom.ToUpper = L(i).ToUpper Then
                Return ListeAssembly(i)
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Sorted style names; ImageListeImages holds one thumbnail per entry, at the same index.
    ''' </summary>
    Public Shared Liste As List(Of String)
    Public Shared ImageListeImages As List(Of Bitmap)
    ''' <summary>
    ''' Copies of the styles, keyed by their upper-case names.
    ''' </summary>
    Private Shared ListeObjet As Generic.Dictionary(Of String, MyLegend)

    Public Shared Function GetListe(ByVal Reinit As Boolean) As List(Of String)
        ' The list is rebuilt when asked or on first use; otherwise the cached one is reused.
        If Reinit Or Liste Is Nothing Then
            Liste = New List(Of String)
            Dim Répertoire As String = "Legende"
            Dim ListeO As Generic.List(Of MyLegend) = GetXMLAssembly()
            Dim ListeStr As New Generic.List(Of String)
            For i As Integer = 0 To ListeO.Count - 1
                Liste.Add(ListeO.Item(i).Nom)
                ListeStr.Add(ListeO.Item(i).Nom)
            Next
            If Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
                If System.IO.Directory.Exists(Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
                    Dim dir As New System.IO.DirectoryInfo(Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
                    Dim fi() As System.IO.FileInfo
                    ' A three-letter extension in the pattern can also match longer extensions, so
                    ' the extension is checked again below.
                    fi = dir.GetFiles("*.xml")

                    If fi.Length > 0 Then
                        Dim Ext As String
                        For Each x As System.IO.FileInfo In fi
                            Ext = x.Extension.ToUpper
                            If Ext = ".XML" Then
                                If x.Name.ToUpper.StartsWith("LEGENDE.") Then
                                    ' For example, "Legende.Bleu.xml" has its last dot at index
                                    ' 12, so Substring(8, 4) gives "Bleu". Names already present
                                    ' are not added again.
                                    If Not Liste.Contains(x.Name.Substring(8, x.Name.LastIndexOf(".") - 8)) Then
                                        Liste.Add(x.Name.Substring(8, x.Name.LastIndexOf(".") - 8))
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
            Liste.Sort()
            ListeObjet = New Generic.Dictionary(Of String, MyLegend)
            ImageListeImages = New List(Of Bitmap)
            ImageListeImages.Clear()
            ' Built after the sort so that each flag sits at the index of its name; True marks
            ' names from the resource.
            ListeAssembly = New Config.MyBooleanArray
            For i As Integer = 0 To Liste.Count - 1
                If ListeStr.Contains(Liste.Item(i)) Then
                    ListeAssembly.Add(True)
                Else
                    ListeAssembly.Add(False)
                End If
            Next


            For i As Integer = 0 To Liste.Count - 1
                ' A 150×32 thumbnail with a gray frame, an inner box of 130×24 at (10, 4), and the
                ' name drawn at the middle, (75, 16).
                Dim ImageSource As New Bitmap(150, 32)
                Dim gr As Graphics = Graphics.FromImage(ImageSource)
                gr.DrawRectangle(Pens.Gray, New Rectangle(0, 0, 149, 31))
                Dim t As MyLegend
                If ListeAssembly(i) = True Then
                    t = ListeO.Item(ListeStr.IndexOf(Liste.Item(i)))
                Else
                    ' ListeObjet was just emptied, so Open reads this style from its file.
                    t = Open(Liste.Item(i))
                End If
                If t IsNot Nothing Then
                    ' The cache takes its copy before MacroTexte is set to the name, so only the
                    ' thumbnail shows it.
                    ListeObjet.Add(Liste.Item(i).ToUpper, DirectCast(t.Clone(), MyLegend))
                    t.mT.MacroTexte = Liste.Item(i)
                    t.Back.Interieur.DrawRectangle(gr, New Rectangle(10, 4, 130, 24))
                    t.mT.Draw(gr, 75, 16)
                    t.Back.Bord.DrawRectangle(gr, New Rectangle(10, 4, 130, 24))
                End If
                gr.Dispose()
                ' The thumbnail is added even when the style failed to open, which keeps the
                ' images aligned with Liste.
                ImageListeImages.Add(ImageSource)

            Next
        End If

        ' Returns a copy, so callers cannot change the shared list.
        Dim L As New List(Of String)
        For i As Integer = 0 To Liste.Count - 1
            L.Add(Liste.Item(i))
        Next

        Return L
    End Function
    ''' <summary>
    ''' Each bitmap is cloned; GetListe must have run first so that the thumbnails exist.
    ''' </summary>
    Public Shared Function GetListeImages() As List(Of Bitmap)
        Dim L As New List(Of Bitmap)
        For i As Integer = 0 To ImageListeImages.Count - 1
            L.Add(DirectCast(ImageListeImages.Item(i).Clone(), Bitmap))
        Next

        Return L
    End Function

#End Region

    Public Function Clone() As Object
        ' The new legend goes through the default constructor first, then every field is
        ' overwritten, including mSize.
        Dim T As New MyLegend
        T.Nom = Me.Nom
        T.mT = DirectCast(Me.mT.Clone, Utilities.Dessin.MyTexte)
        T.mPosition = Me.mPosition
        T.mSize = Me.mSize
        T.mSizePuce = Me.mSizePuce
        T.mEspacePuce = Me.mEspacePuce
        T.mMargeGaucheDroite = Me.mMargeGaucheDroite
        T.mMargeHautBas = Me.mMargeHautBas
        T.mIsLegende = Me.mIsLegende
        T.Puce = Me.Puce
        Return T
    End Function

#End Region


End Class
