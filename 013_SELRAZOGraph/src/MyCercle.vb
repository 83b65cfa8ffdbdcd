' Represents a chart item that draws one ellipse per value of every numeric series, and manages
' named appearance styles stored as XML. A style is looked up first among the executing assembly's
' embedded resources named "<Assembly>.Graph.Cercle.<Nom>.xml", then among
' "Graph.Cercle.<Nom>.xml" files in the "COULEURS" library folder. GetXML and SetXML write and
' read either an inline definition or a reference by name. GetProprietesFromOpen copies only
' appearance, while GetProprietesFrom and Clone also copy series and data. The shared Liste and
' ImageListeImages are rebuilt together by GetListe, which must run before GetListeImages. Drawing
' translates to the plot area and sizes each ellipse by a radius times Unite.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Selrazo.Utilities
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations

<System.Serializable()> _
Partial Public Class MyCercle
    Inherits MyGraphItemSerie
    Implements ILegende

#Region "Membres"
    ''' <summary>
    ''' Radius in chart units, turned into drawing units by multiplying by Unite; a numeric bounds
    ''' value overrides it per point in DrawCercle.
    ''' </summary>
    Public mR As Single = 1
    ''' <summary>
    ''' Sorted style names shared by all instances: resource styles first, then user files not
    ''' already listed; Nothing until GetListe first runs.
    ''' </summary>
    Public Shared Liste As ArrayList
    ''' <summary>
    ''' Preview bitmaps at the same indexes as Liste, rebuilt only by DrawListe.
    ''' </summary>
    Public Shared ImageListeImages As ArrayList

#End Region

#Region "Constructeurs"
    ''' <summary>
    ''' HasInit False skips style loading; Open, OpenPath and Clone rely on it, since each style
    ''' load builds a MyCercle and a loading constructor would call Open again without end.
    ''' </summary>
    Public Sub New(ByVal HasInit As Boolean)
        MyBase.New()
        mSeries.SetDefaultSerie(Type)
        mR = 1
        mIsSchema = True
        If HasInit Then
            ' Precedence is the style named in the configuration, then the embedded "Defaut"; only
            ' if neither exists is the current state saved as the user file "Defaut".
            If NomExist(Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.Cercle) Then
                Dim C As MyCercle = Open(Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.Cercle)
                If C IsNot Nothing Then
                    Nom = C.Nom
                    GetProprietesFromOpen(C)
                End If
            ElseIf IsAssembly("Defaut") Then
                Dim C As MyCercle = Open("Defaut")
                If C IsNot Nothing Then
                    Nom = C.Nom
                    GetProprietesFromOpen(C)
                End If
            Else
                ' SaveXML returns before GetListe for this name, so the shared list is not rebuilt
                ' here.
                SaveXML("Defaut")
            End If
        End If
    End Sub
    Public Sub New()
        Me.New(True)
    End Sub
    ''' <summary>
    ''' Unlike New(Boolean), this neither sets the default serie nor forces mIsSchema, so an unknown
    ''' Nom leaves the fields as MyBase.New set them.
    ''' </summary>
    Public Sub New(ByVal Nom As String)
        MyBase.New()
        If NomExist(Nom) Then
            Dim C As MyCercle = MyCercle.Open(Nom)
            If C IsNot Nothing Then
                Me.Nom = C.Nom
                GetProprietesFromOpen(C)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses GetProprietesFrom, so series, data source and coordinates come from the bytes too; a
    ''' failed read leaves the freshly initialised defaults.
    ''' </summary>
    Public Sub New(ByVal B() As Byte, ByVal Index As Integer)
        MyBase.New()
        Dim C As MyCercle = MyCercle.Open(B, Index)
        If C IsNot Nothing Then
            GetProprietesFrom(C)
        End If
    End Sub
#End Region

#Region "Proprietes"
    ''' <summary>
    ''' Prefix shared by resource names and user file names; for example, style "Bleu" is the file
    ''' "Graph.Cercle.Bleu.xml".
    ''' </summary>
    Private Shared Function GetNameSpace() As String
        Return "Graph.Cercle."
    End Function
#End Region

#Region "Methodes"
    ''' <summary>
    ''' Copies appearance only (background, schemas, legend, fonts, label flags, radius), not Nom,
    ''' series or coordinates; each object is cloned so later edits to C do not reach this item.
    ''' </summary>
    Public Sub GetProprietesFromOpen(ByVal C As MyCercle)
        mBack = CType(C.mBack.Clone, Utilities.Dessin.MyBackground)
        mSchema = CType(C.mSchema.Clone, Schemas.MySchemaCouleur)
        mSchemaBordure = CType(C.mSchemaBordure.Clone, Schemas.MySchemaBord)
        mIsSchema = C.mIsSchema
        mLegend = CType(C.mLegend.Clone, MyLegend)
        mR = C.mR
        PoliceAbscisses = CType(C.PoliceAbscisses.Clone, Utilities.Dessin.MyTexte)
        mPoliceValeurs = CType(C.mPoliceValeurs.Clone, Utilities.Dessin.MyTexte)
        mIsAbscisseLabel = C.mIsAbscisseLabel
        mIsValuesLabel = C.mIsValuesLabel
    End Sub

    ''' <summary>
    ''' True only when a stored style of that name exists and still equals the current appearance,
    ''' so editing any compared field after loading makes it False.
    ''' </summary>
    Public Overrides Function IsNamed() As Boolean
        Dim B As Boolean = False
        If Nom <> "" AndAlso NomExist(Nom) Then
            Dim C As MyCercle = Open(Nom)
            If C.Egale(Me) Then B = True
        End If
        Return B
    End Function
    ''' <summary>
    ''' Compares the same appearance fields that GetProprietesFromOpen copies and ignores series
    ''' data, returning at the first difference.
    ''' </summary>
    Public Function Egale(ByVal B As MyCercle) As Boolean
        If mBack.Egale(B.mBack) = False Then Return False
        If Me.mR <> B.mR Then Return False
        If mIsSchema <> B.mIsSchema Then Return False
        If Not mSchema = B.mSchema Then Return False
        If mSchemaBordure.Egale(B.mSchemaBordure) = False Then Return False
        If mLegend.Egale(B.mLegend) = False Then Return False
        If mPoliceAbscisses.Egale(B.mPoliceAbscisses, True) = False Then Return False
        If mPoliceValeurs.Egale(B.mPoliceValeurs, True) = False Then Return False
        If mIsAbscisseLabel <> B.mIsAbscisseLabel Then Return False
        If mIsValuesLabel <> B.mIsValuesLabel Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Two forms: a Nom attribute refers to a stored style whose appearance is loaded, with data
    ''' read only if that style opened; otherwise Rayon, an optional Background and the series are
    ''' read from the element itself.
    ''' </summary>
    Public Overloads Overrides Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator, ByVal WithData As Boolean)
        Dim s As String

        'C'est un appel a une série prédéfinie
        'et serie contient donc le nom  de la série
        s = It.Current.GetAttribute("Nom", "")
        If s <> "" Then
            Nom = s
            Dim C As MyCercle = Open(Nom)
            If C IsNot Nothing Then
                GetProprietesFromOpen(C)
                If WithData Then SetXMLData(It)

            End If
        Else
            Dim it2 As Xml.XPath.XPathNodeIterator
            'C'est un appel a une série créée par la tâche
            'et serie contient donc la définition de la série

            it2 = It.Current.Select("Rayon")
            it2.MoveNext()
            ' Parsed with the current culture, matching the mR.ToString that GetXML writes.
            mR = Single.Parse(it2.Current.Value)

            it2 = It.Current.Select("Background")
            If it2.MoveNext Then
                mBack.SetXMLAll(it2)
            End If

            Me.SetXMLISerie(It, WithData)
        End If
    End Sub
    ''' <summary>
    ''' Every Cercle element under Root is applied in turn, so with several the last one's
    ''' appearance remains; an empty Root selects "/Cercle", the document element.
    ''' </summary>
    Public Overloads Overrides Sub SetXML(ByVal xPathDoc As System.Xml.XPath.XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)
        Me.Nom = Nom
        Dim it As Xml.XPath.XPathNodeIterator
        Dim nav As Xml.XPath.XPathNavigator

        nav = xPathDoc.CreateNavigator
        it = nav.Select(Root & "/" & "Cercle")
        Do While it.MoveNext = True
            SetXML(it, WithData)
        Loop
    End Sub
    ''' <summary>
    ''' Produces the inline form that SetXML reads back: a Cercle element holding Rayon, the
    ''' background, then the series block, each one level deeper than niveau.
    ''' </summary>
    Public Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim SB As New System.Text.StringBuilder
        If IsHeader Then
            SB.Append("<?xml version='1.0' encoding='UTF-8'?>")
            SB.Append(ControlChars.NewLine)
            SB.Append(ControlChars.NewLine)
        End If
        MyXML.SetBaliseOuvre(SB, niveau, "Cercle")

        MyXML.SetBalise(SB, niveau + 1, "Rayon", mR.ToString)

        SB.Append(mBack.GetXML(False, niveau + 1))
        SB.Append(GetXMLISerie(niveau + 1, WithData))

        MyXML.SetBaliseFerme(SB, niveau, "Cercle")

        Return SB.ToString

    End Function

    ''' <summary>
    ''' Produces the by-name form whose Nom attribute makes SetXML reload the stored style; tabs
    ''' give the indent, e.g. niveau 2 gives two tabs, and the name is XML-escaped.
    ''' </summary>
    Public Overrides Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim SB As New System.Text.StringBuilder
        Dim t As String
        t = ""
        For i As Integer = 1 To niveau
            t &= vbTab
        Next
        If WithData Then
            SB.Append(t & "<Cercle Nom=""" & System.Security.SecurityElement.Escape(Nom) & """>" & ControlChars.NewLine)
            SB.Append(GetXMLData(niveau + 1))
            MyXML.SetBaliseFerme(SB, niveau, "Cercle")
        Else
            SB.Append(t & "<Cercle Nom=""" & System.Security.SecurityElement.Escape(Nom) & """/>" & ControlChars.NewLine)
        End If

        Return SB.ToString
    End Function

    ''' <summary>
    ''' Writes header and definition without data; FileMode.Create replaces an existing file. The
    ''' list is rebuilt for every name except "defaut" in any letter case.
    ''' </summary>
    Public Overloads Sub SaveXML(ByVal Nom As String)
        Dim MyStream As System.IO.FileStream
        Dim monpath As String = Config.Fonctions.RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
        monpath &= ".xml"
        MyStream = New System.IO.FileStream(monpath, IO.FileMode.Create)
        Dim st As New IO.StreamWriter(MyStream)
        st.Write(GetXML(True, 0, False))
        st.Close()
        MyStream.Close()
        Me.Nom = Nom
        If Nom.ToLower = "defaut" Then Return
        GetListe(True)
    End Sub

    ''' <summary>
    ''' Returns Nothing when the file is absent or any exception occurs while reading it.
    ''' </summary>
    Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyCercle
        Dim Defaut As New MyCercle(False)

        If System.IO.File.Exists(Path) Then
            Dim MyStream As New System.IO.FileStream(Path, IO.FileMode.Open)

            Try
                Dim MyLecteur As New Xml.XPath.XPathDocument(MyStream)
                Defaut.SetXML(MyLecteur, "", Nom, False)
            Catch ex As Exception
                MyStream.Close()
                Return Nothing
            End Try

            MyStream.Close()
            Return Defaut
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Builds a fully initialised item first, so fields absent from the bytes keep the configured
    ''' style; any exception from GetFromBytes gives Nothing.
    ''' </summary>
    Public Overloads Shared Function Open(ByVal B() As Byte, ByVal Index As Integer) As MyCercle
        Dim UneSerie As New MyCercle

        Try
            UneSerie.GetFromBytes(B, Index)
        Catch ex As Exception
            Return Nothing
        End Try

        Return UneSerie
    End Function
    ''' <summary>
    ''' An embedded resource shadows a user file of the same name, since the folder is searched only
    ''' when no resource matches.
    ''' </summary>
    Public Overloads Shared Function Open(ByVal Nom As String) As MyCercle
        If IsAssembly(Nom) Then
            Dim MyAssembly As System.Reflection.Assembly
            MyAssembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim S As MyCercle
            Using RS As System.IO.Stream = MyAssembly.GetManifestResourceStream(GetAssemblyName(Nom))
                S = Open(RS, Nom)
            End Using
            If S IsNot Nothing Then S.Nom = Nom
            Return S
        Else
            Dim S As MyCercle
            Dim monpath As String = Config.Fonctions.RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
            monpath &= ".xml"
            S = OpenPath(monpath, Nom)
            If S IsNot Nothing Then
                S.Nom = Nom
                Return S
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' The XPathDocument is built outside the Try, so malformed XML throws to the caller, while a
    ''' failure in SetXML returns Nothing.
    ''' </summary>
    Public Overloads Shared Function Open(ByVal IOStream As System.IO.Stream, ByVal Nom As String) As MyCercle
        Dim MyLecteur As New Xml.XPath.XPathDocument(IOStream)

        Dim Defaut As New MyCercle(False)

        Try
            Defaut.SetXML(MyLecteur, "", Nom, False)
        Catch ex As Exception
            Return Nothing
        End Try

        Return Defaut
    End Function

    ''' <summary>
    ''' Both checks ignore case; a user file counts only if it can be opened.
    ''' </summary>
    Public Overloads Shared Function NomExist(ByVal Nom As String) As Boolean

        If IsAssembly(Nom) = True Then
            Return True
        End If
        If IsUserFile(Nom) = True Then
            Return True
        End If
        Return False

    End Function
    ''' <summary>
    ''' Scans the COULEURS folder rather than testing one path, so the name comparison ignores case;
    ''' the match is then opened, and an unreadable file counts as absent.
    ''' </summary>
    Public Overloads Shared Function IsUserFile(ByVal Nom As String) As Boolean

        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") = True AndAlso _
            System.IO.Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then


            Dim dirInfo As New System.IO.DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
            Dim t() As System.IO.FileInfo = dirInfo.GetFiles("*.xml")
            If t.Length <= 0 Then Return False
            Dim f1 As System.IO.FileInfo
            Dim NOMFICHIER, path As String
            Dim S As MyCercle
            For Each f1 In t
                ' For example, "Graph.Cercle.Bleu.xml" becomes "Graph.Cercle.Bleu" and then
                ' "Bleu".
                NOMFICHIER = f1.Name.Substring(0, f1.Name.LastIndexOf("."))
                If NOMFICHIER.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                    NOMFICHIER = NOMFICHIER.Substring(GetNameSpace.Length)
                    If NOMFICHIER.ToUpper = Nom.ToUpper Then
                        path = Config.Fonctions.RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "", False)
                        path &= ".xml"
                        S = OpenPath(path, Nom)
                        If S IsNot Nothing Then Return True
                    End If
                End If
            Next


        End If
        Return False
    End Function
    Public Overloads Shared Function IsAssembly(ByVal Nom As String) As Boolean
        Dim MyAssembly As System.Reflection.Assembly
        MyAssembly = System.Reflection.Assembly.GetExecutingAssembly

        Dim RessourcesNames() As String = MyAssembly.GetManifestResourceNames

        For Each NAME As String In RessourcesNames
            ' Drops the last four characters, the ".xml" extension checked on the same line.
            Dim NOMFICHIER As String = NAME.Remove(NAME.Length - 4, 4)
            ' Full names are compared in upper case, so "defaut" matches the resource
            ' "<Assembly>.Graph.Cercle.Defaut.xml".
            If NOMFICHIER.ToUpper = MyAssembly.GetName.Name.ToUpper + "." + GetNameSpace.ToUpper + Nom.ToUpper And NAME.ToUpper.EndsWith(".XML") Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same matching as IsAssembly but returns the resource name with its own casing, ready for
    ''' GetManifestResourceStream; "" when nothing matches.
    ''' </summary>
    Public Overloads Shared Function GetAssemblyName(ByVal Nom As String) As String
        Dim MyAssembly As System.Reflection.Assembly
        MyAssembly = System.Reflection.Assembly.GetExecutingAssembly

        Dim RessourcesNames() As String = MyAssembly.GetManifestResourceNames

        For Each NAME As String In RessourcesNames
            Dim NOMFICHIER As String = NAME.Remove(NAME.Length - 4, 4)
            If NOMFICHIER.ToUpper = MyAssembly.GetName.Name.ToUpper + "." + GetNameSpace.ToUpper + Nom.ToUpper And NAME.ToUpper.EndsWith(".XML") Then
                Return NAME
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Rebuilds only when Reinit is True or no list exists yet, and every rebuild also redraws all
    ''' previews; callers always receive a new List(Of String) copy.
    ''' </summary>
    Public Overloads Shared Function GetListe(ByVal Reinit As Boolean) As List(Of String)
        'Je tente avec les ressources
        If Reinit Or Liste Is Nothing Then
            Liste = New ArrayList
            Dim MyAssembly As System.Reflection.Assembly
            MyAssembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim RessourcesNames() As String = MyAssembly.GetManifestResourceNames

            For Each NAME As String In RessourcesNames
                If NAME.ToUpper.StartsWith(MyAssembly.GetName.Name.ToUpper + "." + GetNameSpace.ToUpper) And NAME.ToUpper.EndsWith(".XML") Then
                    Dim NOMFICHIER As String = NAME.Remove(NAME.Length - 4, 4)
                    ' Strips "<Assembly>." and "Graph.Cercle.", leaving the bare style name.
                    NOMFICHIER = NOMFICHIER.Remove(0, MyAssembly.GetName.Name.Length + 1 + GetNameSpace.Length)
                    Liste.Add(NOMFICHIER)
                End If
            Next

            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") = True AndAlso _
       System.IO.Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then

                Dim dirInfo As New System.IO.DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
                Dim t() As System.IO.FileInfo = dirInfo.GetFiles("*.xml")

                If t.Length > 0 Then
                    Dim Ext As String
                    For Each F As System.IO.FileInfo In t

                        Ext = F.Extension.ToUpper
                        If Ext = ".XML" Then

                            Dim NOMFICHIER As String
                            If F.Name.ToUpper.StartsWith(GetNameSpace.ToUpper) = True Then
                                NOMFICHIER = F.Name.Substring(GetNameSpace.Length, F.Name.LastIndexOf(".") - GetNameSpace.Length)
                                ' ArrayList.Contains compares strings case-sensitively, so a user
                                ' file that differs from a resource name only by case is listed as
                                ' well.
                                If Liste.Contains(NOMFICHIER) = False Then
                                    Liste.Add(F.Name.Substring(GetNameSpace.Length, F.Name.LastIndexOf(".") - GetNameSpace.Length))
                                End If
                            End If
                        End If

                    Next
                End If

            End If

            ' Sorting happens before DrawListe so the preview indexes follow the sorted names.
            Liste.Sort()
            DrawListe()
        End If
        Dim LISTE_RETOUR As New List(Of String)
        For i As Integer = 0 To Liste.Count - 1
            LISTE_RETOUR.Add(CType(Liste(i), String))
        Next
        Return LISTE_RETOUR
    End Function

    ''' <summary>
    ''' One 100 by 100 preview per style of Liste, in the same order.
    ''' </summary>
    Private Shared Sub DrawListe()
        ImageListeImages = New ArrayList
        For Each N As String In Liste
            ' Each preview reopens its style through New(Nom), from resource or file.
            ImageListeImages.Add(New MyCercle(N).GetApercu(100, 100))
        Next
    End Sub

    ''' <summary>
    ''' Needs GetListe to have filled ImageListeImages first; each bitmap is cloned so callers can
    ''' dispose theirs without affecting the cache.
    ''' </summary>
    Public Overloads Shared Function GetListeImages() As List(Of Bitmap)
        Dim LISTE_RETOUR As New List(Of Bitmap)

        For i As Integer = 0 To ImageListeImages.Count - 1
            LISTE_RETOUR.Add(ImageListeImages(i).Clone())
        Next
        Return LISTE_RETOUR
    End Function

#End Region

#Region "ProprietesPublic"
    ''' <summary>
    ''' The constructor passes this to SetDefaultSerie.
    ''' </summary>
    Public Overrides ReadOnly Property Type() As IGraphItem.TypeItem
        Get
            Return IGraphItem.TypeItem.Cercle
        End Get

    End Property


    ''' <summary>
    ''' The getter returns the item itself so the editor can show its style; the setter copies
    ''' appearance and name and ignores Nothing.
    ''' </summary>
    <System.ComponentModel.TypeConverter( _
    GetType(Graph.TypeConverters.MyCercleConverter))> _
    <System.ComponentModel.Category("Apparence")> _
    <System.ComponentModel.Editor( _
   GetType(Graph.TypeConverters.MyCercleConverterEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    <System.ComponentModel.Description("Style des cercles")> _
    Public Property Style() As MyCercle
        Get
            Return Me
        End Get
        Set(ByVal Value As MyCercle)

            If Not Value Is Nothing Then
                GetProprietesFromOpen(Value)
                Me.Nom = Value.Nom
            End If

        End Set
    End Property

    ''' <summary>
    ''' Not validated; the value is multiplied by Unite when drawing and compared against distances
    ''' in IsOnObject.
    ''' </summary>
    <System.ComponentModel.Category("Position")> _
    <System.ComponentModel.Description("Rayon du cercle")> _
    Public Property Rayon() As Single
        Get
            Return mR
        End Get
        Set(ByVal value As Single)
            mR = value
        End Set
    End Property



#End Region

#Region "Dessin"

    ''' <summary>
    ''' InitRectangle runs before OnDrawItem, so handlers see the current Rect.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics)
        g.SmoothingMode = SmoothingMode.HighQuality

        InitRectangle()
        OnDrawItem(Me)
        DrawCercle(g)

    End Sub

    ''' <summary>
    ''' Clips to the plot area and moves the origin to RectCentre's corner, so CoordX and CoordY
    ''' give positions relative to it; the saved state is restored at the end.
    ''' </summary>
    Public Sub DrawCercle(ByVal g As Graphics)

        ' Définition du Cliping
        Dim M As Drawing2D.GraphicsState = g.Save
        ExcludeMarge(g)
        Dim matx As New Drawing2D.Matrix
        matx.Translate(RectCentre.Left, RectCentre.Top)
        g.MultiplyTransform(matx)

        Dim I As Integer

        ' Copying the dictionary values into an array gives each series a fixed index for GetBack,
        ' the same order DrawLegende uses, so fills match legend colours.
        Dim Series(mSeries.mSeries.Count - 1) As MySerie
        I = 0
        For Each DE As DictionaryEntry In mSeries.mSeries

            Series(I) = CType(DE.Value, MySerie)
            I += 1
        Next


        For NumSerie As Integer = 0 To Series.Length - 1
            Dim Serie As MySerie = Series(NumSerie)
            ' Non-numeric series are skipped but still take up an index, exactly as in
            ' DrawLegende.
            If Serie.IsNumeric = True Then

                'Si la série est numerique.
                For I = 0 To Serie.Count - 1
                    Dim Val As MyValue
                    Dim V1 As MyValue = mSeries.mX(I)
                    Dim VBounds As MyValue = mSeries.mBounds(I)
                    Val = Serie(I)

                    If Not Val.mIsMissing Then

                        Dim P As PointF

                        ' String or empty X values place points by position, e.g. the third value
                        ' at CoordX(2); numeric X values use the X value, and a missing X skips
                        ' that point.
                        If mSeries.mX.IsString Or mSeries.mX.Count = 0 Then
                            P = New PointF(CoordX(I), CoordY(Val.Valeur))
                        Else
                            If V1 Is Nothing OrElse V1.mIsMissing Then Continue For
                            P = New PointF(CoordX(V1.Valeur), CoordY(Val.Valeur))
                        End If

                        Dim X As Single = P.X
                        Dim Y As Single = P.Y
                        Dim R As Double = mR

                        ' A numeric, non-missing bounds value replaces the radius for this point,
                        ' e.g. bounds 3 draws radius 3 whatever mR is.
                        If Not VBounds Is Nothing AndAlso (Not VBounds.mIsMissing And mSeries.mBounds.IsNumeric) Then
                            R = VBounds.Valeur
                        End If

                        Dim BB As Utilities.Dessin.MyBackground
                        BB = Me.GetBack(NumSerie)

                        ' Centred on the point: X=50, Y=40, R=2 and Unite=(10,10) give (30, 20,
                        ' 40, 40); unequal Unite components stretch the circle into an ellipse.
                        Dim RectSerie As New RectangleF(CSng(X - R * Unite.X), CSng(Y - R * Unite.Y), CSng(2 * R * Unite.X), CSng(2 * R * Unite.Y))

                        Dim PP As New Drawing2D.GraphicsPath
                        PP.AddEllipse(RectSerie)
                        BB.Draw(g, PP, True)
                        PP.Dispose()

                    End If
                Next

            End If

        Next
        matx.Dispose()
        g.Restore(M)

    End Sub
    Public Sub DrawLegende(ByVal g As Graphics) Implements ILegende.DrawLegende
        ' Empty series or X values draw nothing, consistent with the zero width and count below.
        If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Exit Sub
        Dim i As Integer
        Dim RBounds As Rectangle = mLegend.GetBounds(g, Me)
        mLegend.Back.Interieur.DrawRectangle(g, RBounds)

        Dim Series(mSeries.mSeries.Count - 1) As MySerie
        i = 0
        For Each DE As DictionaryEntry In mSeries.mSeries

            Series(i) = CType(DE.Value, MySerie)
            i += 1
        Next

        ' Rows start below the top margin; each numeric series advances Y by the bullet height
        ' plus spacing, e.g. 10 and 4 put rows 14 apart.
        Dim Y As Integer = mLegend.mMargeHautBas.X + RBounds.Y
        For NumSerie As Integer = 0 To Series.Length - 1
            Dim Serie As MySerie = Series(NumSerie)
            If Serie.IsNumeric = True Then
                ' The series background is cloned before DrawPuce receives it.
                Dim B As Utilities.Dessin.MyBackground = CType(GetBack(NumSerie).Clone, Utilities.Dessin.MyBackground)
                Dim RPuce As New Rectangle(RBounds.X + mLegend.mMargeGaucheDroite.X, Y, mLegend.mSizePuce.Width, mLegend.mSizePuce.Height)
                mLegend.DrawPuce(g, B, RPuce)
                ' The label box sits 10 pixels right of the bullet and extends half the spacing
                ' above and below it, so text is vertically centred on the bullet row.
                Dim RTexte As New Rectangle(RBounds.X + mLegend.mMargeGaucheDroite.X + 10 + mLegend.mSizePuce.Width, Y - (mLegend.mEspacePuce / 2), RBounds.Width - 10 - mLegend.mMargeGaucheDroite.X - mLegend.mMargeGaucheDroite.Y - mLegend.mSizePuce.Width, mLegend.mSizePuce.Height + mLegend.mEspacePuce)
                Dim t As String = Serie.Nom
                If Serie.Label <> "" Then
                    t = Serie.Label
                End If
                mLegend.mT.DrawLegende(g, t, RTexte)
                Y = Y + mLegend.mSizePuce.Height + mLegend.mEspacePuce
            End If

        Next
        ' The border is drawn last so it lies over the rows.
        mLegend.Back.Bord.DrawRectangle(g, RBounds)
    End Sub
    ''' <summary>
    ''' Returns the widest label width only; Label is preferred over Nom, and margins and bullet are
    ''' not added here.
    ''' </summary>
    Public Function GetLegendWidth(ByVal g As Graphics) As Integer Implements ILegende.GetLegendWidth
        If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Return 0
        Dim i As Integer
        Dim BoundsWidth As Integer = 0
        Dim Series(mSeries.mSeries.Count - 1) As MySerie
        i = 0
        For Each DE As DictionaryEntry In mSeries.mSeries

            Series(i) = CType(DE.Value, MySerie)
            i += 1
        Next

        For Each Serie As MySerie In Series
            If Serie.IsNumeric = True Then
                Dim t As String = Serie.Nom
                If Serie.Label <> "" Then
                    t = Serie.Label
                End If
                ' Measuring goes through Texte, so the last measured label stays set
                ' there.
                mLegend.mT.Texte = t

                Dim s As SizeF
                s = mLegend.mT.GetSize(g)
                If BoundsWidth < s.Width Then
                    BoundsWidth = s.Width
                End If
            End If

        Next
        Return BoundsWidth
    End Function

    ''' <summary>
    ''' Counts the rows DrawLegende draws, one per numeric series.
    ''' </summary>
    Public Function GetLegendNbItem() As Integer Implements ILegende.GetLegendNbItem
        If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Return 0
        Dim i As Integer
        Dim NbItem As Integer = 0

        Dim Series(mSeries.mSeries.Count - 1) As MySerie
        i = 0
        For Each DE As DictionaryEntry In mSeries.mSeries

            Series(i) = CType(DE.Value, MySerie)
            i += 1
        Next

        For Each Serie As MySerie In Series
            If Serie.IsNumeric = True Then

                NbItem = NbItem + 1

            End If

        Next
        Return NbItem
    End Function
#End Region

#Region "Interfaces"
    ''' <summary>
    ''' Full copy, including series, data source and coordinates; an It that is not a MyCercle
    ''' throws InvalidCastException at the cast.
    ''' </summary>
    Public Overrides Sub GetProprietesFrom(ByVal It As IGraphItem)
        Dim C As MyCercle = CType(It, MyCercle)

        Nom = C.Nom
        mBack = CType(C.mBack.Clone, Utilities.Dessin.MyBackground)

        Coord1 = C.Coord1
        Coord2 = C.Coord2
        Rayon = C.mR
        mSeries = CType(C.mSeries.Clone, MyGraphSerie)
        mDataSource = CType(C.mDataSource.Clone, MyDataSource)
        mSchema = CType(C.mSchema.Clone, Schemas.MySchemaCouleur)
        mIsSchema = C.mIsSchema

        mLegend = CType(C.mLegend.Clone, MyLegend)
        PoliceAbscisses = CType(C.PoliceAbscisses.Clone, Utilities.Dessin.MyTexte)
        mPoliceValeurs = CType(C.mPoliceValeurs.Clone, Utilities.Dessin.MyTexte)
        mIsAbscisseLabel = C.mIsAbscisseLabel
        mIsValuesLabel = C.mIsValuesLabel
    End Sub

    ''' <summary>
    ''' Builds the series syntax, the background line, then "Cercles Rayon = &lt;r&gt;", adding "
    ''' VarR = &lt;group name&gt;" when a group series holds values, ending with " ;".
    ''' </summary>
    Public Overrides Function GetSyntaxe() As String
        Dim S As String
        S = GetSyntaxeSerie()
        S &= vbNewLine
        S &= GetSyntaxeBackground()
        S &= vbNewLine
        S &= "Cercles Rayon = " & Rayon.ToString

        If mSeries.mGroup.Count > 0 Then
            S &= " VarR = " & mSeries.mGroup.Nom
        End If

        S &= " ;"
        Return S
    End Function

    Public Overrides Function GetSyntaxeBackground() As String
        Return "SeriesBack " & ArrierePlan.GetSyntaxeCOUCHEMSH("BORD") & " ;"
    End Function

    ''' <summary>
    ''' RectVrai is the circle's bounding box in drawing units around Coord1; Rect divides by
    ''' Rapport for pixels, e.g. centre (100, 80), mR 1, Unite (10, 10) and Rapport (2, 2) give (90,
    ''' 70, 20, 20) and (45, 35, 10, 10).
    ''' </summary>
    Public Sub InitRectangle()
        RectVrai = New RectangleF(CoordX(Coord1.X) - mR * Unite.X, CoordY(Coord1.Y) - mR * Unite.Y, 2 * mR * Unite.X, 2 * mR * Unite.Y)

        ' RECTANGLE EN PIXEL
        Rect = New Rectangle(RectVrai.X / Rapport.X, RectVrai.Y / Rapport.Y, RectVrai.Width / Rapport.X, RectVrai.Height / Rapport.Y)
    End Sub

    ''' <summary>
    ''' Hits only the outline: the pixel point is scaled by Rapport, the distance from the centre is
    ''' measured in chart units, and it must lie within 0.1 of mR, e.g. 0.9 to 1.1 for mR 1.
    ''' </summary>
    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        Dim D As Single
        If IsNothing(Rect) Then Return False

        x = x * Rapport.X
        y = y * Rapport.Y

        Dim C As PointF = New PointF(CoordX(Coord1.X) + RectCentre.X, CoordY(Coord1.Y) + RectCentre.Y)
        D = System.Math.Sqrt(((x - C.X) / Unite.X) ^ 2 + ((y - C.Y) / Unite.Y) ^ 2)


        If D > mR - 0.1 And D < mR + 0.1 Then Return True

        Return False
    End Function


    ''' <summary>
    ''' New(False) avoids loading the configured style; layout fields such as RectCentre, Unite and
    ''' Rapport are copied as well as appearance, data and Groupe.
    ''' </summary>
    Public Overrides Function Clone() As Object

        Dim C As New MyCercle(False)
        C.Nom = Nom
        C.Groupe = Groupe
        C.mBack = CType(mBack.Clone, Utilities.Dessin.MyBackground)

        C.Coord1 = Coord1
        C.Coord2 = Coord2

        C.Rayon = mR
        C.mSeries = CType(mSeries.Clone, MyGraphSerie)
        C.mDataSource = CType(mDataSource.Clone, MyDataSource)
        C.mSchema = CType(mSchema.Clone, Schemas.MySchemaCouleur)
        C.mSchemaBordure = CType(mSchemaBordure.Clone, Schemas.MySchemaBord)
        C.mIsSchema = mIsSchema
        C.mLegend = CType(mLegend.Clone, MyLegend)
        C.PoliceAbscisses = CType(PoliceAbscisses.Clone, Utilities.Dessin.MyTexte)
        C.mPoliceValeurs = CType(mPoliceValeurs.Clone, Utilities.Dessin.MyTexte)
        C.mIsAbscisseLabel = mIsAbscisseLabel
        C.mIsValuesLabel = mIsValuesLabel
        C.RectCentre = RectCentre
        C.RectBas = RectBas
        C.RectGauche = RectGauche
        C.RectTitre = RectTitre
        C.Unite = Unite
        C.Min = Min
        C.Max = Max
        C.Rapport = Rapport
        C.RapportImpression = RapportImpression
        Return C
    End Function
#End Region

End Class
