' Describes a chart legend: its text style, border and fill, bullet size, spacing, margins,
' position and visibility, plus its XML, binary and script-text forms. Named legends come either
' from XML resources embedded in the running assembly or from "Legende.<name>.xml" files in the
' COULEURS library folder, and Open looks in that order. SaveXML writes a user file and then
' rebuilds the shared name list and thumbnail cache kept by GetListe. A legend keeps its name only
' while IsNamedLegende finds it equal to the saved version, so GetSyntaxeCOUCHEMSH can write just
' the name instead of every setting.
Imports SELRAZO.Config
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Schemas
Imports System.IO
Imports System.Xml.XPath
Imports SELRAZO.Config.Formats.MSH
Imports System.Text

<Serializable()> Partial Public Class MyLegend
    ''' <summary>
    ''' Holds both the border (Bord) and the interior (Back), so assigning a new mBack replaces both
    ''' at once; copies always clone it.
    ''' </summary>
    Public mBack As MyPathBackground
#Region "Type de puce"
    ''' <summary>
    ''' Bullet shapes. WriteBytes stores the value as one byte and GetXML stores the member name,
    ''' which SetXML reads back with Enum.Parse, so reordering members changes saved binary data and
    ''' renaming them breaks existing XML files.
    ''' </summary>
    Public Enum TypeDePuce
        Carre
        Etoile
        Disque
        Triangle
        Diamant
        Plus
        Moins
        Croix
        TriangleInverse
    End Enum
#End Region
    ''' <summary>
    ''' The parameterless form sets the default caption text on top of the Boolean constructor.
    ''' </summary>
    Public Sub New()
        Me.New(True)
        mT.MacroTexte = "Légende"
    End Sub

    <System.ComponentModel.TypeConverter(GetType(SELRAZO.Utilities.Dessin.TypeConverters.MyTexteConverter))> _
    <System.ComponentModel.Editor(GetType(SELRAZO.Utilities.Dessin.TypeConverters.MyTexteUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <System.ComponentModel.Category("Apparence")> _
    <System.ComponentModel.Description("Police du texte")> _
    Public Overridable Property Texte() As MyTexteSimple
        Get
            Return mT
        End Get
        Set(ByVal value As MyTexteSimple)
            mT = value
        End Set
    End Property
    <System.ComponentModel.TypeConverter(GetType(SELRAZO.Utilities.Dessin.TypeConverters.MyBordReseauConverter))> _
    <System.ComponentModel.Editor(GetType(SELRAZO.Utilities.Dessin.TypeConverters.MyBordReseauUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <System.ComponentModel.Category("Apparence")> _
    <System.ComponentModel.Description("Bordure")> _
    Public Overridable Property Bord() As MyBordReseau
        Get
            ' Reads and writes go straight through to mBack, so they follow whichever background
            ' object is current.
            Return mBack.Bord
        End Get
        Set(ByVal value As MyBordReseau)
            mBack.Bord = value
        End Set
    End Property

    <System.ComponentModel.TypeConverter(GetType(SELRAZO.Utilities.Dessin.TypeConverters.MyBackConverter))> _
    <System.ComponentModel.Editor(GetType(SELRAZO.Utilities.Dessin.TypeConverters.MyBackUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <System.ComponentModel.Category("Apparence")> _
    <System.ComponentModel.Description("Intérieur")> _
    Public Overridable Property Back() As MyBackPathInterieur
        Get
            Return mBack.Back
        End Get
        Set(ByVal value As MyBackPathInterieur)
            mBack.Back = value
        End Set
    End Property
    <System.ComponentModel.Category("Apparence")> _
    <System.ComponentModel.Description("Affichage de la légende")> _
    Public Overridable Property IsLegende() As Boolean
        Get
            Return mIsLegende
        End Get
        Set(ByVal value As Boolean)
            mIsLegende = value
        End Set
    End Property

    ''' <summary>
    ''' Only the text is rescaled by the ratio; margins, bullet size and spacing stay as they are.
    ''' </summary>
    Public Sub ChangeRapportObjects(ByVal R As Double)
        mT.ChangeRapportObjects(R)
    End Sub
    ''' <summary>
    ''' Draws a preview centred on (x, y), with one bullet and one "Item n" label for each entry of
    ''' the "Pastels" colour scheme.
    ''' </summary>
    Public Sub DrawSample(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
        Dim Sc As MySchemaCouleurs = New MySchemaCouleurs("Pastels")
        Dim i As Integer
        Dim R As Rectangle = GetBoundsSample(g, Sc)
        ' The half sizes are Doubles converted back to Integer with round-half-to-even: for x =
        ' 100 and Width = 25, the left edge is 100 - 12.5 = 87.5, which becomes 88.
        R = New Rectangle(x - R.Width / 2, y - R.Height / 2, R.Width, R.Height)

        'fond
        mBack.Back.DrawRectangle(g, R)

        'place pour les puces et les textes
        Dim yi As Integer = mMargeHautBas.X + R.Y
        ' Rows start at the top margin and move down by bullet height plus mEspacePuce for each
        ' entry, so with a 10-pixel bullet and a spacing of 4 the rows begin at offsets 0, 14, 28
        ' and so on.
        For i = 0 To Sc.Count - 1
            'puce
            Dim p As MyPathBackground = CType(Sc.Item(i).mBack.Clone, MyPathBackground)
            Dim Rpuce As Rectangle = New Rectangle(R.X + mMargeGaucheDroite.X, yi, mSizePuce.Width, mSizePuce.Height)
            DrawPuce(g, p, Rpuce)

            'texte
            Dim Rtexte As Rectangle = New Rectangle(R.X + mMargeGaucheDroite.X + +10 + mSizePuce.Width, yi - mEspacePuce / 2, R.Width - 10 - mMargeGaucheDroite.X - mMargeGaucheDroite.Y - mSizePuce.Width, mSizePuce.Height + mEspacePuce)
            mT.DrawLegende(g, "Item " + i.ToString, Rtexte)

            'yi
            yi = yi + mSizePuce.Height + mEspacePuce
        Next

        ' The border is drawn last so that it stays on top of the fill and the rows.
        mBack.Bord.DrawRectangle(g, R)
    End Sub
    Public Function GetBoundsSample() As Rectangle
        ' The sample bounds keep the legend size but sit at the origin; DrawSample moves them to
        ' its own centre.
        Dim R As Rectangle = New Rectangle(New Point, mSize)
        Return R
    End Function
    Public Function GetLegendWidthSample(ByVal g As Graphics)
        Dim Rmax As Integer = 0
        ' This overwrites the caption text as a side effect, so the sample width is always
        ' measured on "Item 1".
        mT.MacroTexte = "Item 1"
        Dim s As SizeF = mT.GetSize(g)

        If Rmax < s.Width Then Rmax = s.Width
        Return Rmax
    End Function
    Public Sub Draw(ByVal g As Graphics, ByVal It As ILegende)
        ' A hidden legend draws nothing; the items themselves are drawn by the ILegende
        ' implementation.
        If Not mIsLegende Then Exit Sub
        It.DrawLegende(g)
    End Sub
    Public Function IsOnLegende(ByVal x As Integer, ByVal y As Integer) As Boolean
        ' Hidden legends cannot be hit, even when the point lies inside their stored bounds.
        If Not mIsLegende Then Return False
        If GetBounds.Contains(x, y) Then Return True
        Return False
    End Function
    Public Function GetBounds() As Rectangle
        Dim R As Rectangle = New Rectangle(mPosition, mSize)
        Return R
    End Function
    Public Function GetCenter() As Point
        ' The half sizes are Doubles and round half to even: X = 10 with Width = 25 gives 22.5,
        ' which becomes 22.
        Dim R As Point = New Point(mPosition.X + (mSize.Width / 2), mPosition.Y + (mSize.Height / 2))
        Return R
    End Function
    ''' <summary>
    ''' Record layout: four 255 marker bytes, the text block, eight Int16 values (position, bullet
    ''' size, left/right margins, top/bottom margins), the spacing, one byte for the bullet shape,
    ''' one flag byte, 100 zero reserved bytes and four closing 255 bytes. mSize and Nom are not
    ''' written.
    ''' </summary>
    Public Sub WriteBytes(ByVal FW As BinaryWriter)
        FW.Write(CByte(255))
        FW.Write(CByte(255))
        FW.Write(CByte(255))
        FW.Write(CByte(255))
        mT.WriteBytes(FW)
        ' CShort throws an OverflowException when a coordinate or margin lies outside -32768 to
        ' 32767.
        FW.Write(BitConverter.GetBytes(CShort(mPosition.X)))
        FW.Write(BitConverter.GetBytes(CShort(mPosition.Y)))
        FW.Write(BitConverter.GetBytes(CShort(mSizePuce.Width)))
        FW.Write(BitConverter.GetBytes(CShort(mSizePuce.Height)))
        FW.Write(BitConverter.GetBytes(CShort(mMargeGaucheDroite.X)))
        FW.Write(BitConverter.GetBytes(CShort(mMargeGaucheDroite.Y)))
        FW.Write(BitConverter.GetBytes(CShort(mMargeHautBas.X)))
        FW.Write(BitConverter.GetBytes(CShort(mMargeHautBas.Y)))
        FW.Write(BitConverter.GetBytes(mEspacePuce))
        FW.Write(CByte(Puce))
        ' liaison
        Dim BA(7) As Boolean
        ' Only slot 0 of the flag array is used and it holds visibility; the other seven slots
        ' stay False.
        BA(0) = mIsLegende
        FW.Write(MyConvert.BoolToByte(BA))
        ' The 100 zero bytes are written for every record so that the record length stays fixed.
        Dim B(99) As Byte
        FW.Write(B)

        FW.Write(CByte(255))
        FW.Write(CByte(255))
        FW.Write(CByte(255))
        FW.Write(CByte(255))
    End Sub

    ''' <summary>
    ''' Each string is written as an Int16 character count followed by two bytes per character, so
    ''' "Ab" takes 2 + 4 = 6 bytes.
    ''' </summary>
    Sub WriteStringBytes(ByVal FW As BinaryWriter, ByVal Str As String)
        Dim Z As Integer
        FW.Write(BitConverter.GetBytes(CShort(Str.Length)))
        For Z = 0 To Str.Length - 1
            Dim B2() As Byte = BitConverter.GetBytes(CChar(Str.Substring(Z, 1)))
            FW.Write(B2)
        Next
    End Sub
    ''' <summary>
    ''' Reads the layout WriteStringBytes produces and returns the index just past the string: a
    ''' string "Ab" read at index 10 returns 16. Str is always reset, and becomes "" when the count
    ''' is zero.
    ''' </summary>
    Private Function GetStringFromBytes(ByVal B() As Byte, ByVal Index As Integer, ByRef Str As String) As Integer
        Dim L As Short = BitConverter.ToInt16(B, Index)
        Index = Index + 2
        Str = ""
        For Z As Integer = 1 To L
            Str = Str & BitConverter.ToChar(B, Index)
            Index = Index + 2
        Next
        Return Index
    End Function

    ''' <summary>
    ''' The dialog edits its own copy (mLeg). The name survives only if that edited copy still
    ''' matches the saved legend of the same name, and nothing changes when the dialog is cancelled.
    ''' </summary>
    Public Function SetProprietes() As Boolean
        Dim frmProp As Formes.Proprietes.DessinLegendeProprietes = New Formes.Proprietes.DessinLegendeProprietes(Me)
        If frmProp.ShowDialog = DialogResult.OK Then
            Nom = ""
            If frmProp.mLeg.IsNamedLegende Then
                Nom = frmProp.mLeg.Nom
            End If
            Me.GetProprietesFrom(frmProp.mLeg)
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Copies every setting except Nom and mSize; text and background are cloned so that the two
    ''' legends do not share them.
    ''' </summary>
    Public Sub GetProprietesFrom(ByVal T As MyLegend)
        Me.mT = CType(T.mT.Clone, MyTexteSimple)
        mBack = CType(T.mBack.Clone, MyPathBackground)
        Me.IsLegende = T.IsLegende
        mMargeHautBas = T.mMargeHautBas
        mMargeGaucheDroite = T.mMargeGaucheDroite
        mSizePuce = T.mSizePuce
        mPosition = T.mPosition
        Puce = T.Puce
        mEspacePuce = T.mEspacePuce
    End Sub
    ''' <summary>
    ''' Same copy as GetProprietesFrom but also takes the name, for use after loading a named
    ''' legend.
    ''' </summary>
    Public Sub GetProprietesFromOpen(ByVal T As MyLegend)
        Nom = T.Nom
        Me.mT = CType(T.mT.Clone, MyTexteSimple)
        mBack = CType(T.mBack.Clone, MyPathBackground)
        Me.IsLegende = T.IsLegende
        mMargeHautBas = T.mMargeHautBas
        mMargeGaucheDroite = T.mMargeGaucheDroite
        mSizePuce = T.mSizePuce
        Puce = T.Puce
        mPosition = T.mPosition
        mEspacePuce = T.mEspacePuce
    End Sub
    Public Function IsNamedLegende() As Boolean
        Dim B As Boolean = False
        ' The name counts only if a stored legend exists under it and compares equal through
        ' Egale, so moving the legend does not break the link but restyling it does.
        If Nom <> "" AndAlso NomExist(Nom) Then
            Dim sf2 As MyLegend = Open(Nom)
            If sf2.Egale(Me) Then B = True
        End If
        Return B
    End Function
    ''' <summary>
    ''' A named legend is written as a single Nom clause. Otherwise the clauses cover the text style
    ''' name, the visibility flag, position, bullet size, spacing and the four margins, each
    ''' followed by a space.
    ''' </summary>
    Public Function GetSyntaxeCOUCHEMSH(ByVal Prefix As String) As String
        Dim Str As String = ""
        If Me.IsNamedLegende Then
            Str = Str & Prefix & "Nom = '" & Nom & "' "
        Else
            If mT.IsNamed Then
                Str = Str & Prefix & "TexteNom = '" & MyCodeFonctions.SetEchappement(mT.Nom) & "' "
            End If
            If IsLegende Then Str = Str & Prefix & "IsLegende "
            Str = Str & Prefix & "X = " & mPosition.X.ToString & " "
            Str = Str & Prefix & "Y = " & mPosition.Y.ToString & " "
            Str = Str & Prefix & "LargeurPuce = " & mSizePuce.Width.ToString & " "
            Str = Str & Prefix & "HauteurPuce = " & mSizePuce.Height.ToString & " "
            Str = Str & Prefix & "EspacePuce = " & mEspacePuce.ToString & " "
            Str = Str & Prefix & "LeftMarge = " & mMargeGaucheDroite.X.ToString & " "
            Str = Str & Prefix & "RightMarge = " & mMargeGaucheDroite.Y.ToString & " "
            Str = Str & Prefix & "TopMarge = " & mMargeHautBas.X.ToString & " "
            Str = Str & Prefix & "BottomMarge = " & mMargeHautBas.Y.ToString & " "
        End If
        Return Str
    End Function
    ''' <summary>
    ''' Compares appearance only: Nom, mPosition and mSize are ignored.
    ''' </summary>
    Public Function Egale(ByVal B As MyLegend) As Boolean
        If Me.IsLegende <> B.IsLegende Then Return False
        If Not mT.Egale(B.mT) Then Return False
        If Not mBack.Egale(B.mBack) Then Return False
        If mEspacePuce <> B.mEspacePuce Then Return False
        If Not mMargeGaucheDroite.Equals(B.mMargeGaucheDroite) Then Return False
        If Not mMargeHautBas.Equals(B.mMargeHautBas) Then Return False
        If Not mSizePuce.Equals(B.mSizePuce) Then Return False
        If Puce <> B.Puce Then Return False
        Return True
    End Function
    Public Sub SetXML(ByVal It As XPathNodeIterator)
        ' A non-empty Nom attribute means the element refers to a stored legend, and then the
        ' child elements are not read. If that legend cannot be opened, the current settings stay
        ' unchanged.
        Dim NomLeg As String = It.Current.GetAttribute("Nom", "")
        If NomLeg <> "" Then
            Dim l As MyLegend = MyLegend.Open(NomLeg)
            If l IsNot Nothing Then
                GetProprietesFromOpen(l)
                Nom = NomLeg
            End If
        Else
            Dim P As XPathNodeIterator
            ' IsLegende, Position, the two margins, SizePuce and EspacePuce are read without
            ' checking MoveNext, while Puce, TexteSimple and Background are read only when
            ' present.
            P = It.Current.Select("IsLegende")
            P.MoveNext()
            IsLegende = Boolean.Parse(P.Current.Value)

            P = It.Current.Select("Position")
            P.MoveNext()
            mPosition = MyXML.GetPointFromXML(P.Current.Value)

            P = It.Current.Select("MargeGaucheDroite")
            P.MoveNext()
            mMargeGaucheDroite = MyXML.GetPointFromXML(P.Current.Value)

            P = It.Current.Select("MargeHautBas")
            P.MoveNext()
            mMargeHautBas = MyXML.GetPointFromXML(P.Current.Value)

            P = It.Current.Select("SizePuce")
            P.MoveNext()
            mSizePuce = MyXML.GetSizeFromXML(P.Current.Value)

            P = It.Current.Select("Puce")
            If P.MoveNext Then
                Puce = CType([Enum].Parse(GetType(TypeDePuce), P.Current.Value), TypeDePuce)
            End If

            P = It.Current.Select("EspacePuce")
            P.MoveNext()
            mEspacePuce = Short.Parse(P.Current.Value)

            P = It.Current.Select("TexteSimple")
            If P.MoveNext Then
                mT.SetXML(P)
            End If

            'Implante l'objet background 
            P = It.Current.Select("Background")
            If P.MoveNext Then
                mBack.SetXML(P)
            End If
        End If
    End Sub
    ''' <summary>
    ''' With Root = "" the query is "/Legende", which matches the document element. Each match is
    ''' applied in turn, so when there are several the last one wins.
    ''' </summary>
    Public Sub SetXML(ByVal xPathDoc As XPathDocument, ByVal Root As String, ByVal Nom As String)
        Me.Nom = Nom
        Dim P As XPathNodeIterator
        Dim xPathNav As XPathNavigator = xPathDoc.CreateNavigator()
        P = xPathNav.Select(Root + "/Legende")
        While P.MoveNext
            SetXML(P)
        End While
    End Sub
    ''' <summary>
    ''' IsHeader adds the XML declaration for stand-alone files, and niveau sets the indentation
    ''' depth passed to the MyXML helpers. The text and background nest their own elements one level
    ''' deeper.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Dim SB As StringBuilder = New StringBuilder
        If IsHeader Then
            SB.Append("<?xml version='1.0' encoding='UTF-8'?>")
            SB.Append(vbCrLf)
            SB.Append(vbCrLf)
        End If
        MyXML.SetBaliseOuvre(SB, niveau, "Legende")
        MyXML.SetBalise(SB, niveau + 1, "IsLegende", IsLegende.ToString)
        MyXML.SetBalise(SB, niveau + 1, "Position", MyXML.GetXMLPoint(mPosition))
        MyXML.SetBalise(SB, niveau + 1, "MargeGaucheDroite", MyXML.GetXMLSize(CType(mMargeGaucheDroite, Size)))
        MyXML.SetBalise(SB, niveau + 1, "MargeHautBas", MyXML.GetXMLSize(CType(mMargeHautBas, Size)))
        MyXML.SetBalise(SB, niveau + 1, "SizePuce", MyXML.GetXMLSize(mSizePuce))
        MyXML.SetBalise(SB, niveau + 1, "Puce", Puce.ToString)
        MyXML.SetBalise(SB, niveau + 1, "EspacePuce", mEspacePuce.ToString)

        SB.Append(mT.GetXML(False, niveau + 1, False))
        SB.Append(mBack.GetXML(False, niveau + 1))

        MyXML.SetBaliseFerme(SB, niveau, "Legende")

        Return SB.ToString
    End Function
    ''' <summary>
    ''' Writes only a self-closing reference element, indented with one tab per level; SetXML
    ''' resolves it through the Nom attribute.
    ''' </summary>
    Public Function GetXMLNamed(ByVal niveau As Integer) As String
        Dim StrReturn As String = ""
        Dim TAB1, TAB2 As String
        TAB1 = "" : TAB2 = ""
        For i As Integer = 1 To niveau
            TAB1 = TAB1 & vbTab
        Next
        StrReturn = StrReturn & TAB1 & "<Legende Nom=""" & Nom & """/>" & vbCrLf
        Return StrReturn
    End Function
    Public Sub SaveXML(ByVal Nom As String)
        Dim F As FileStream
        ' RenvoiFichier resolves the library key to a path without extension, and ".xml" is then
        ' appended. FileMode.Create overwrites an existing file of the same name.
        Dim Path As String = RenvoiFichier("COULEURS.Legende." & Nom, "")
        Path = Path & ".xml"
        F = New FileStream(Path, FileMode.Create)
        Dim sw As StreamWriter = New StreamWriter(F)
        sw.Write(GetXML(True, 0))
        sw.Close()
        F.Close()
        Me.Nom = Nom

        ' The cached name list and thumbnails are rebuilt so that the newly saved legend appears
        ' in them.
        GetListe(True)
    End Sub
    ''' <summary>
    ''' Returns Nothing both when the file is missing and when it cannot be parsed; the stream is
    ''' closed on both paths.
    ''' </summary>
    Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyLegend
        Dim R As MyLegend = New MyLegend(False)
        If File.Exists(Path) Then
            Dim Fs As FileStream = New FileStream(Path, FileMode.Open)
            Try
                Dim xPathDoc As XPathDocument = New XPathDocument(Fs)
                R.SetXML(xPathDoc, "", Nom)
            Catch ex As Exception
                Fs.Close()
                Return Nothing
            End Try
            Fs.Close()
            Return R
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Any exception during reading turns into a Nothing result instead of propagating.
    ''' </summary>
    Public Shared Function Open(ByVal B() As Byte, ByVal Index As Integer) As MyLegend
        Dim L As MyLegend = New MyLegend
        Try
            L.GetFromBytes(B, Index)
        Catch ex As Exception
            Return Nothing
        End Try

        Return L
    End Function
    Public Shared Function Open(ByVal Nom As String) As MyLegend
        ' Embedded resources take priority over a user file with the same name.
        If IsAssembly(Nom) Then
            Dim _assembly As System.Reflection.Assembly
            _assembly = System.Reflection.Assembly.GetExecutingAssembly()

            Dim L As MyLegend
            Using S As Stream = _assembly.GetManifestResourceStream(GetAssemblyName(Nom))
                L = Open(S, Nom)
            End Using
            L.Nom = Nom
            Return L
        End If
        Dim Path As String = RenvoiFichier("COULEURS.Legende." & Nom, "")
        Path = Path & ".xml"
        Dim R As MyLegend = OpenPath(Path, Nom)
        If R IsNot Nothing Then
            R.Nom = Nom
            Return R
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Only errors while applying the XML return Nothing; an XPathDocument that fails to parse
    ''' raises its exception to the caller.
    ''' </summary>
    Public Shared Function Open(ByVal IOStream As Stream, ByVal Nom As String) As MyLegend
        Dim xPathDoc As XPathDocument = New XPathDocument(IOStream)
        Dim R As MyLegend = New MyLegend(False)
        Try
            R.SetXML(xPathDoc, "", Nom)
        Catch ex As Exception
            Return Nothing
        End Try

        Return R
    End Function
    Public Shared Function NomExist(ByVal Nom As String) As Boolean
        If IsAssembly(Nom) Then Return True
        If IsUserFile(Nom) Then Return True
        Return False
    End Function
    Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
        ' Files are matched on the part after "Legende." without regard to case, and a match
        ' counts only if the file actually opens. The scan stops at the first matching file.
        If CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
            If Directory.Exists(CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
                Dim dir As New DirectoryInfo(CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                Dim User() As FileInfo = dir.GetFiles("*.xml")
                If User.Length > 0 Then
                    For Each x As FileInfo In User
                        Dim Str As String = x.Name.Substring(0, x.Name.LastIndexOf("."))
                        If Str.ToUpper.StartsWith("LEGENDE.") Then
                            Str = Str.Substring(8)
                            If Str.ToUpper = Nom.ToUpper Then
                                Dim Path As String = RenvoiFichier("COULEURS.Legende." & Nom, "")
                                Path = Path & ".xml"
                                Dim O As MyLegend = OpenPath(Path, Nom)
                                If O IsNot Nothing Then Return True
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
        End If
        Return False
    End Function
    Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
        Dim _assembly As System.Reflection.Assembly
        _assembly = System.Reflection.Assembly.GetExecutingAssembly()

        'Read default properties name in resources file 
        Dim array() As String = _assembly.GetManifestResourceNames()
        For Each element In array
            ' The last four characters, the extension, are removed before a case-insensitive
            ' comparison with the "SELRAZO.GRAPH.LEGENDE." prefix plus the name.
            Dim Str As String = element.Remove(element.Length - 4, 4)
            If Str.ToUpper = "SELRAZO.GRAPH.LEGENDE." & Nom.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function
    Public Shared Function GetAssemblyName(ByVal Nom As String) As String
        Dim _assembly As System.Reflection.Assembly
        _assembly = System.Reflection.Assembly.GetExecutingAssembly()

        'Read default properties name in resources file 
        Dim array() As String = _assembly.GetManifestResourceNames()
        For Each element In array
            Dim Str As String = element.Remove(element.Length - 4, 4)
            ' Returns the full resource name, extension included, because
            ' GetManifestResourceStream needs it; an unknown name gives "".
            If Str.ToUpper = "SELRAZO.GRAPH.LEGENDE." & Nom.ToUpper Then
                Return element
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Liste and ImageListeImages are shared caches that are rebuilt only on the first call or when
    ''' Reinit is True. ImageListeImages[i] is the thumbnail for Liste[i], which holds after sorting
    ''' because the images are built afterwards.
    ''' </summary>
    Public Shared Function GetListe(ByVal Reinit As Boolean) As ArrayList
        If Reinit Or Liste Is Nothing Then
            Liste = New ArrayList
            Dim Str As String = "Legende"
            Dim _assembly As System.Reflection.Assembly
            _assembly = System.Reflection.Assembly.GetExecutingAssembly()
            'Read default properties name in resources file 
            Dim array() As String = _assembly.GetManifestResourceNames()
            For Each element In array
                ' Only resources under the legend prefix that end in .XML count; the prefix and
                ' extension are removed to leave the name.
                If element.ToUpper.StartsWith("SELRAZO.GRAPH." & Str.ToUpper & ".") And element.ToUpper.EndsWith(".XML") Then
                    Dim Str2 As String = element.Remove(element.Length - 4, 4)
                    Str2 = Str2.Remove(0, 10 + Str.Length + 1)
                    Liste.Add(Str2)
                End If
            Next

            'user files
            If CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
                If Directory.Exists(CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
                    Dim dir As New DirectoryInfo(CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                    Dim User() As FileInfo = dir.GetFiles("*.xml")
                    If User.Length > 0 Then
                        For Each x As FileInfo In User
                            Dim Ext As String = x.Extension.ToUpper
                            If Ext = ".XML" Then
                                If x.Name.ToUpper.StartsWith("LEGENDE.") Then
                                    ' "Legende.Bleu.xml" has its last dot at index 12, so
                                    ' Substring(8, 4) gives "Bleu". The Contains check is
                                    ' case-sensitive and skips names already added from resources.
                                    If Not Liste.Contains(x.Name.Substring(8, x.Name.LastIndexOf(".") - 8)) Then
                                        Liste.Add(x.Name.Substring(8, x.Name.LastIndexOf(".") - 8))
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If

            ' Sorting happens before the thumbnails are built, which keeps the two lists aligned.
            Liste.Sort()
            ImageListeImages = New System.Collections.ArrayList
            ImageListeImages.Clear()
            For i As Integer = 0 To Liste.Count - 1
                Dim img As Bitmap
                ' Each thumbnail is 150 by 32 pixels with a grey frame. The legend box at (10, 4,
                ' 130, 24) leaves equal 10-pixel and 4-pixel margins, and the name is drawn at the
                ' centre (75, 16).
                img = New Bitmap(150, 32)
                Dim g As Graphics = Graphics.FromImage(img)
                'cadre
                g.DrawRectangle(Pens.Gray, New Rectangle(0, 0, 149, 31))
                Dim L As MyLegend = Open(CStr(Liste(i)))
                L.mT.MacroTexte = CType(Liste(i), String)
                'remplissage
                L.mBack.Back.DrawRectangle(g, New Rectangle(10, 4, 130, 24))
                'texte
                L.mT.Draw(g, 75, 16)
                'contour
                L.mBack.Bord.DrawRectangle(g, New Rectangle(10, 4, 130, 24))
                g.Dispose()
                ImageListeImages.Add(img)
            Next
        End If
        Return Liste
    End Function
    ''' <summary>
    ''' Copies every field, unlike GetProprietesFrom, which leaves out mSize and Nom; text and
    ''' background are cloned.
    ''' </summary>
    Public Function Clone() As Object
        Dim R As MyLegend = New MyLegend
        R.Nom = Nom
        R.mT = CType(mT.Clone, MyTexteSimple)


        R.mBack = CType(Me.mBack.Clone, MyPathBackground)
        R.mPosition = mPosition
        R.mSize = mSize
        R.mSizePuce = mSizePuce
        R.mEspacePuce = mEspacePuce
        R.mMargeGaucheDroite = mMargeGaucheDroite
        R.mMargeHautBas = mMargeHautBas
        R.mIsLegende = mIsLegende
        R.Puce = Me.Puce
        Return R
    End Function
End Class
