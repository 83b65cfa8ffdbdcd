' Defines a line-chart graph item whose series are drawn as connected segments, with optional
' point markers, a legend and per-point hit boxes. Named styles come from two places: XML
' resources embedded in the executing assembly and user XML files in the configured "COULEURS"
' library folder. Loading goes Open, then OpenPath or Open(Stream), then SetXML, then
' GetProprietesFromOpen, which copies only appearance fields onto the target. Draw fills
' mSerieBounds with point boxes that IsOnObject and GetFirstPoint read later, so hit testing only
' works after a draw. The shared Liste caches the known style names until GetListe is called with
' Reinit.
Imports SELRAZO.Config
Imports SELRAZO.Utilities
Imports System.IO
Imports System.ComponentModel
Imports SELRAZO.Utilities.Schemas
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Parseur
Imports System.Drawing.Drawing2D
Imports SELRAZO.Utilities.schemas.couleurs
Imports SELRAZO.Utilities.TypeConverters
Imports SELRAZO.Utilities.Dessin.TypeConverters

<System.Serializable()> Partial Public Class MyLigne
    Inherits MyGraphItemSerie
    Implements ILegende, IPuceable



    ''' <summary>
    ''' With HasInit, the style applied is the one named in CONFIG.GRAPH.Ligne if it exists, else
    ''' the embedded "Defaut" style; if neither exists, the current defaults are written out as a
    ''' "Defaut" user file. Loaders pass False so that opening a style does not re-enter this
    ''' lookup, which would otherwise recurse through Open.
    ''' </summary>
    Public Sub New(ByVal HasInit As Boolean)
        ' Schema and default series are set before any stored style is applied, so a loaded
        ' style's schema replaces this one.
        mSchema = New MySchemaCouleurs("Courbes")
        ' The default series layout is chosen from Type, which always reports Ligne for this
        ' class.
        mSeries.SetDefaultSerie(Type)

        If HasInit Then
            If NomExist(CONFIG.GRAPH.Ligne) Then
                Dim L As MyLigne = MyLigne.Open(CONFIG.GRAPH.Ligne)
                If L IsNot Nothing Then
                    Nom = L.Nom
                    ' Only appearance fields are copied, so the default series set up above are
                    ' kept.
                    GetProprietesFromOpen(L)
                End If
            Else
                If IsAssembly("Defaut") Then
                    Dim L As MyLigne = MyLigne.Open("Defaut")
                    If L IsNot Nothing Then
                        Nom = L.Nom
                        GetProprietesFromOpen(L)
                    End If
                Else
                    ' SaveXML also sets Nom to "Defaut", and it skips refreshing the name list for
                    ' that name.
                    SaveXML("Defaut")
                End If
            End If
        End If
    End Sub
    Public Sub New()
        Me.New(True)
    End Sub
    ''' <summary>
    ''' This overload does not chain to New(Boolean), so the "Courbes" schema and default series are
    ''' not set here; only the named style, if found, is applied.
    ''' </summary>
    Public Sub New(ByVal Nom As String)
        If NomExist(Nom) Then
            Dim L As MyLigne = MyLigne.Open(Nom)
            If L IsNot Nothing Then
                Me.Nom = L.Nom
                GetProprietesFromOpen(L)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Data comes from a byte buffer through Open(B, Index), whose temporary instance runs the full
    ''' New() lookup. Then every property, including series, data source and name, is copied through
    ''' GetProprietesFrom.
    ''' </summary>
    Public Sub New(ByVal B() As Byte, ByVal Index As Integer)
        Dim L As MyLigne = MyLigne.Open(B, Index)
        If L IsNot Nothing Then
            GetProprietesFrom(DirectCast(L, IGraphItem))
        End If
    End Sub


    ''' <summary>
    ''' The prefix is "Graph.Ligne.", 12 characters, used in user file names after the "COULEURS."
    ''' key and in resource names after "SELRAZO.GRAPH.".
    ''' </summary>
    Private Shared Function GetNameSpace() As String
        Return "Graph.Ligne."
    End Function
    ''' <summary>
    ''' Copies appearance only, as deep copies through Clone so that the source style and this item
    ''' share no mutable objects. Nom, series, data source and layout rectangles are left untouched.
    ''' </summary>
    Public Sub GetProprietesFromOpen(ByVal C As MyLigne)
        mBack = DirectCast(C.mBack.Clone, MyPathBackground)
        mSchema = DirectCast(C.mSchema.Clone, MySchemaCouleurs)
        mSchemaBordure = DirectCast(C.mSchemaBordure.Clone, MySchemaBordures)
        mIsSchema = C.mIsSchema
        mLegend = DirectCast(C.mLegend.Clone, MyLegend)

        mIsPoint = C.mIsPoint
        mPuce = DirectCast(C.mPuce.Clone, MyPuce)
        PoliceAbscisses = DirectCast(C.PoliceAbscisses.Clone, MyTexte)
        mPoliceValeurs = DirectCast(C.mPoliceValeurs.Clone, MyTexte)
        mIsAbscisseLabel = C.mIsAbscisseLabel
        mIsValuesLabel = C.mIsValuesLabel
    End Sub

    ''' <summary>
    ''' True only when the current name refers to a stored style whose appearance equals this item's
    ''' appearance, as compared by Egale; an empty name gives False without any lookup.
    ''' </summary>
    Public Overrides Function IsNamed() As Boolean
        Dim Result As Boolean = False
        If Nom <> "" AndAlso NomExist(Nom) Then
            Dim C As MyLigne = MyLigne.Open(Nom)
            If C.Egale(Me) = True Then
                Result = True
            End If
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Compares appearance fields only; series and data are ignored, so two lines with different
    ''' data but the same look compare equal. The two fonts are compared with the extra True flag.
    ''' </summary>
    Public Overloads Function Egale(ByVal B As MyLigne) As Boolean
        If mBack.Egale(B.mBack) = False Then Return False
        If mIsPoint <> B.mIsPoint Then Return False
        If mPuce.Egale(B.mPuce) = False Then Return False
        If mIsSchema <> B.mIsSchema Then Return False
        If mSchema.Egale(B.mSchema) = False Then Return False
        If mSchemaBordure.Egale(B.mSchemaBordure) = False Then Return False
        If mLegend.Egale(B.mLegend) = False Then Return False
        If mPoliceAbscisses.Egale(B.mPoliceAbscisses, True) = False Then Return False
        If mPoliceValeurs.Egale(B.mPoliceValeurs, True) = False Then Return False
        If mIsAbscisseLabel <> B.mIsAbscisseLabel Then Return False
        If mIsValuesLabel <> B.mIsValuesLabel Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Handles two element forms. One form carries a Nom attribute and refers to a stored style,
    ''' which is reopened, with only data read inline. The other form stores IsPoint, Puce,
    ''' Background and the series section inline, in the order GetXML writes them.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator, ByVal WithData As Boolean)
        Dim Att As String = It.Current.GetAttribute("Nom", "")
        If Att <> "" Then
            Nom = Att
            ' If the referenced style cannot be opened, only Nom is changed and no inline content,
            ' data included, is read.
            Dim L As MyLigne = MyLigne.Open(Nom)
            If L IsNot Nothing Then 'son nom appartient à une liste d'objet nommé
                GetProprietesFromOpen(L)
                If WithData Then SetXMLData(It)
            End If
        Else
            Dim I As System.Xml.XPath.XPathNodeIterator
            I = It.Current.Select("IsPoint")
            ' The MoveNext result is not checked, so a missing or non-boolean IsPoint makes
            ' Boolean.Parse throw; Open and OpenPath catch that and return Nothing.
            I.MoveNext()
            IsPoint = Boolean.Parse(I.Current.Value)

            I = It.Current.Select("Puce")
            ' Puce and Background are optional; when absent, the current values are kept.
            If I.MoveNext() Then mPuce.SetXML(I)

            I = It.Current.Select("Background")
            If I.MoveNext Then mBack.SetXML(I)

            SetXMLISerie(It, WithData)
        End If
    End Sub
    ''' <summary>
    ''' The caller's Nom overrides any Nom attribute read later only when the element lacks one.
    ''' With Root = "", as the Open paths use, the query "/Ligne" matches a root element named
    ''' Ligne.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal xPathDoc As System.Xml.XPath.XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)
        Me.Nom = Nom

        Dim I As System.Xml.XPath.XPathNodeIterator
        Dim N As System.Xml.XPath.XPathNavigator = xPathDoc.CreateNavigator
        I = N.Select(Root & "/Ligne")

        ' Each matching element is applied in turn, so later elements overwrite the values set by
        ' earlier ones.
        While I.MoveNext()
            SetXML(I, WithData)
        End While
    End Sub
    ''' <summary>
    ''' Writes the inline form that the attribute-less branch of SetXML reads back; the header is
    ''' only emitted for a standalone file, as SaveXML requests with niveau 0.
    ''' </summary>
    Public Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim S As New Text.StringBuilder

        If IsHeader Then
            S.Append("<?xml version='1.0' encoding='UTF-8'?>")
            S.Append(vbCrLf)
            S.Append(vbCrLf)
        End If

        MyXML.SetBaliseOuvre(S, niveau, "Ligne")
        MyXML.SetBalise(S, niveau + 1, "IsPoint", IsPoint.ToString)
        S.Append(mPuce.GetXML(False, niveau + 1))
        S.Append(mBack.GetXML(False, niveau + 1))
        S.Append(GetXMLISerie(niveau + 1, WithData))
        MyXML.SetBaliseFerme(S, niveau, "Ligne")

        Return S.ToString
    End Function
    ''' <summary>
    ''' Writes the reference form that SetXML resolves by name. Indentation is one tab per level, so
    ''' niveau 2 prefixes "&lt;Ligne" with two tabs. With data the element is closed after the data
    ''' block; without data it is self-closing.
    ''' </summary>
    Public Overrides Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim St As String
        Dim S As New Text.StringBuilder
        St = ""
        For i As Integer = 1 To niveau
            St += vbTab
        Next
        If WithData Then
            S.Append(St & "<Ligne Nom=" & Chr(34) & Nom & Chr(34) & ">" & vbCrLf)
            S.Append(GetXMLData(niveau + 1))
            MyXML.SetBaliseFerme(S, niveau, "Ligne")
        Else : S.Append(St & "<Ligne Nom=" & Chr(34) & Nom & Chr(34) & "/>" & vbCrLf)
        End If
        Return S.ToString
    End Function
    ''' <summary>
    ''' FileMode.Create overwrites an existing file of the same name. Data is not saved (WithData
    ''' False), so a style file holds appearance and series layout only.
    ''' </summary>
    Public Sub SaveXML(ByVal Nom As String)
        Dim S As FileStream
        Dim Path As String = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "")
        Path &= ".xml"
        S = New FileStream(Path, FileMode.Create)
        Dim SW As New StreamWriter(S)
        SW.Write(GetXML(True, 0, False))
        SW.Close()
        S.Close()

        Me.Nom = Nom
        ' The "defaut" check ignores case; for any other name, the cached list is rebuilt so the
        ' new file appears in it.
        If Nom.ToLower = "defaut" Then Exit Sub
        GetListe(True)
    End Sub

    ''' <summary>
    ''' Returns Nothing when the file does not exist or when its content cannot be applied. The
    ''' instance is built with New(False), so reading a file never triggers the configured-style
    ''' lookup.
    ''' </summary>
    Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyLigne
        Dim T As New MyLigne(False)
        If System.IO.File.Exists(Path) Then
            Dim S As New FileStream(Path, FileMode.Open)
            Dim xpDoc As Xml.XPath.XPathDocument
            Try
                xpDoc = New Xml.XPath.XPathDocument(S)
            Catch ex As Exception
                S.Close()
                Throw
            End Try
            ' Only errors raised while applying the XML are caught here and return Nothing. Errors
            ' from the XPathDocument constructor above still propagate.
            Try
                T.SetXML(xpDoc, "", Nom, False)
            Catch ex As Exception
                S.Close()
                Return Nothing
            End Try
            S.Close()
            Return T
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' New() runs the full HasInit lookup before GetFromBytes overwrites the item; any exception
    ''' from GetFromBytes yields Nothing.
    ''' </summary>
    Public Shared Function Open(ByVal B() As Byte, ByVal Index As Integer) As MyLigne
        Dim M As New MyLigne
        Try
            M.GetFromBytes(B, Index)
        Catch ex As Exception
            Return Nothing
        End Try
        Return M
    End Function
    ''' <summary>
    ''' Embedded resources take priority over user files of the same name. For a user file, the path
    ''' is RenvoiFichier's result for "COULEURS.Graph.Ligne." plus the name, followed by ".xml".
    ''' </summary>
    Public Shared Function Open(ByVal Nom As String) As MyLigne
        If IsAssembly(Nom) Then
            Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim M As MyLigne
            ' The resource name comes from GetAssemblyName, which applies the same match
            ' IsAssembly just confirmed.
            Using RS As System.IO.Stream = asm.GetManifestResourceStream(GetAssemblyName(Nom))
                M = Open(RS, Nom)
            End Using
            M.Nom = Nom
            Return M
        Else
            Dim Ch As String = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "")
            Ch &= ".xml"
            Dim T As MyLigne = OpenPath(Ch, Nom)
            If T IsNot Nothing Then
                T.Nom = Nom
                Return T
            Else
                Return Nothing
            End If
        End If
    End Function
    ''' <summary>
    ''' Exceptions from the XPathDocument constructor propagate to the caller; only failures while
    ''' applying the XML return Nothing.
    ''' </summary>
    Public Shared Function Open(ByVal IOStream As System.IO.Stream, ByVal Nom As String) As MyLigne
        Dim xpDoc As New Xml.XPath.XPathDocument(IOStream)
        Dim T As MyLigne

        T = New MyLigne(False)
        Try
            T.SetXML(xpDoc, "", Nom, False)
        Catch ex As Exception
            Return Nothing
        End Try
        Return T
    End Function

    ''' <summary>
    ''' A name exists if it is embedded or if a user file with that name both exists and opens
    ''' successfully.
    ''' </summary>
    Public Shared Function NomExist(ByVal Nom As String) As Boolean
        If IsAssembly(Nom) Then Return True
        If IsUserFile(Nom) Then Return True
        Return False
    End Function
    ''' <summary>
    ''' File names are stripped of their extension and of a case-insensitive "Graph.Ligne." prefix,
    ''' then compared to Nom ignoring case. For example "graph.ligne.Bleu.xml" matches "BLEU", and
    ''' it only counts if OpenPath can load it.
    ''' </summary>
    Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
        If CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso Directory.Exists(CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
            Dim D As New DirectoryInfo(CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
            Dim Fichiers() As FileInfo = D.GetFiles("*.xml")
            If Fichiers.Length > 0 Then
                For Each F As FileInfo In Fichiers
                    Dim S As String = F.Name.Substring(0, F.Name.LastIndexOf("."))
                    If S.ToUpper.StartsWith(GetNameSpace.ToUpper) Then
                        S = S.Substring(GetNameSpace.Length)
                        If S.ToUpper = Nom.ToUpper Then
                            Dim Path As String = RenvoiFichier("COULEURS." & GetNameSpace() & Nom, "")
                            Path &= ".xml"
                            Dim M As MyLigne = OpenPath(Path, Nom)
                            If M IsNot Nothing Then Return True
                        End If
                    End If
                Next
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' A resource matches when its name minus the last four characters equals
    ''' "SELRAZO.GRAPH.GRAPH.LIGNE." plus Nom, ignoring case, and it ends in ".XML". For example
    ''' "SELRAZO.Graph.Graph.Ligne.Bleu.xml" matches "bleu".
    ''' </summary>
    Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim ress() As String = asm.GetManifestResourceNames
        Dim S As String
        For Each r As String In ress
            S = r.Remove(r.Length - 4, 4)
            If S.ToUpper = ("SELRAZO.GRAPH." & GetNameSpace.ToUpper & Nom.ToUpper) _
                And r.ToUpper.EndsWith(".XML") Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Uses the same match as IsAssembly but returns the exact resource name needed by
    ''' GetManifestResourceStream, or "" when nothing matches.
    ''' </summary>
    Public Shared Function GetAssemblyName(ByVal Nom As String) As String
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim ress() As String = asm.GetManifestResourceNames
        Dim S As String
        For Each r As String In ress
            S = r.Remove(r.Length - 4, 4)
            If S.ToUpper = ("SELRAZO.GRAPH." & GetNameSpace.ToUpper & Nom.ToUpper) _
                And r.ToUpper.EndsWith(".XML") Then
                Return r
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Rebuilds the cached shared list when asked or when it is not yet built; otherwise the cached
    ''' list is returned unchanged.
    ''' </summary>
    Public Shared Shadows Function GetListe(ByVal Reinit As Boolean) As ArrayList
        If Reinit Or Liste Is Nothing Then
            Liste = New ArrayList
            Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim ress() As String = asm.GetManifestResourceNames
            For Each r As String In ress
                If r.ToUpper.StartsWith("SELRAZO.GRAPH." & GetNameSpace.ToUpper) _
                    And r.ToUpper.EndsWith(".XML") Then
                    Dim S As String = r.Remove(r.Length - 4, 4)
                    ' Removes 14 characters for "SELRAZO.GRAPH." plus 12 for the prefix. For
                    ' example "SELRAZO.Graph.Graph.Ligne.Bleu.xml" becomes "Bleu" once ".xml" is
                    ' cut.
                    S = S.Remove(0, 14 + GetNameSpace.Length)
                    Liste.Add(S)
                End If
            Next


            If CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso Directory.Exists(CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
                Dim D As New DirectoryInfo(CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                Dim Fichiers() As FileInfo = D.GetFiles("*.xml")
                If Fichiers.Length > 0 Then
                    For Each F As FileInfo In Fichiers
                        Dim S As String = F.Extension.ToUpper
                        ' User files are added only if their name is not already listed.
                        ' ArrayList.Contains compares strings exactly, so a file whose name
                        ' differs from a resource name only in case is listed as well.
                        If S = ".XML" AndAlso F.Name.ToUpper.StartsWith(GetNameSpace.ToUpper) _
                            AndAlso Liste.Contains(F.Name.Substring(GetNameSpace.Length, F.Name.LastIndexOf(".") - GetNameSpace.Length)) = False Then
                            Liste.Add(F.Name.Substring(GetNameSpace.Length, F.Name.LastIndexOf(".") - GetNameSpace.Length))
                        End If
                    Next
                End If
            End If

            ' Sorting happens before DrawListe, which runs on every rebuild.
            Liste.Sort()
            DrawListe()
        End If
        Return Liste
    End Function

    Public Overrides ReadOnly Property Type() As IGraphItem.TypeItem
        Get
            Return IGraphItem.TypeItem.Ligne
        End Get
    End Property
    ''' <summary>
    ''' The getter returns the item itself for the property grid editor and converter. The setter
    ''' applies another style's appearance and name while keeping this item's series and data.
    ''' </summary>
    <Description("Style des lignes"), _
    Category("Apparence"), _
    Editor(GetType(SELRAZO.Graph.TypeConverters.MyLigneConverterEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    TypeConverter(GetType(SELRAZO.Graph.TypeConverters.MyLigneConverter))> _
    Public Shadows Property Style() As MyLigne
        Get
            Return Me
        End Get
        Set(ByVal value As MyLigne)
            If value Is Nothing = False Then
                GetProprietesFromOpen(value)
                Nom = value.Nom
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the four parallel hit-box series X, Y, WIDTH and HEIGHT that Draw rebuilds on every
    ''' call.
    ''' </summary>
    <Category("Données"), _
    Editor(GetType(MySerieUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), _
    TypeConverter(GetType(MySeriesConverter)), _
    Description("Bounds des labels"), _
    Browsable(False)> _
    Public Property BoundsLabels() As MySeries
        Get
            Return mSerieBounds
        End Get
        Set(ByVal value As MySeries)
            mSerieBounds = value
        End Set
    End Property
    ''' <summary>
    ''' Exposes the inner background of mBack rather than the whole path background.
    ''' </summary>
    <Browsable(False)> _
    Public Overrides Property Back() As MyBackPathInterieur
        Get
            Return mBack.Back
        End Get
        Set(ByVal v As MyBackPathInterieur)
            mBack.Back = v
        End Set
    End Property
    <Browsable(False)> _
    Public Overrides Property Schema() As MySchemaCouleurs
        Get
            Return mSchema
        End Get
        Set(ByVal Value As MySchemaCouleurs)
            mSchema = Value
        End Set
    End Property

    <Editor(GetType(MyPuceUITypeEditor), _
            GetType(System.Drawing.Design.UITypeEditor)), _
            TypeConverter(GetType(MyPuceConverter)), _
            Description("Puce"), Category("Apparence")> _
    Public Property Puce() As MyPuce Implements IPuceable.Puce
        Get
            Return mPuce
        End Get
        Set(ByVal value As MyPuce)
            mPuce = value
        End Set
    End Property

    <Description("Affichage des points"), Category("Apparence")> _
    Public Property IsPoint() As Boolean
        Get
            Return mIsPoint
        End Get
        Set(ByVal value As Boolean)
            mIsPoint = value
        End Set
    End Property

    ''' <summary>
    ''' Coordinates come from CoordX and CoordY and are drawn in a space translated to RectCentre's
    ''' top-left corner, so the stored hit boxes are relative to the plot area. The graphics state
    ''' is saved first and restored at the end, so the clip and transform changes do not leak to
    ''' later drawing.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        OnDrawItem(Me)
        Dim gs As GraphicsState
        gs = g.Save

        ExcludeMarge(g)

        Dim M As New Matrix
        M.Translate(RectCentre.Left, RectCentre.Top)
        g.MultiplyTransform(M)

        ' The dictionary values are copied to an array so that the series index i can select the
        ' border (GetBord) and the legend background (GetBack) consistently.
        Dim S(mSeries.mSeries.Count - 1) As MySerie
        Dim i, j As Integer
        i = 0
        For Each DE As DictionaryEntry In mSeries.mSeries
            S(i) = DirectCast(DE.Value, MySerie)
            i += 1
        Next

        mSerieBounds.Clear()
        Dim Xb, Yb, Wb, Hb As New ArrayList

        ' Non-numeric series are skipped everywhere: in drawing, markers and the legend.
        For i = 0 To S.Length - 1
            If S(i).IsNumeric Then
                ' Each pass draws the segment from point j-1 to point j; a missing value at either
                ' end drops that segment, which leaves a gap in the line.
                For j = 1 To S(i).Count - 1
                    Dim VX1 As MyValue = mSeries.mX(j - 1)
                    Dim VX2 As MyValue = mSeries.mX(j)
                    Dim V1 As MyValue = S(i).Item(j - 1)
                    Dim V2 As MyValue = S(i).Item(j)

                    If V1.mIsMissing = False AndAlso V2.mIsMissing = False Then
                        Dim Pt1, Pt2 As PointF
                        ' Text or empty X values place points at category positions j and j+1,
                        ' which are 1-based. Numeric X values are used as coordinates instead, and
                        ' a missing X skips the segment.
                        If mSeries.mX.IsString OrElse mSeries.mX.Count = 0 Then
                            Pt1 = New PointF(CoordX(j), CoordY(CSng(V1.Valeur)))
                            Pt2 = New PointF(CoordX(j + 1), CoordY(CSng(V2.Valeur)))
                        Else
                            If VX1 Is Nothing Or VX2 Is Nothing _
                                OrElse VX1.mIsMissing OrElse VX2.mIsMissing Then Continue For
                            Pt1 = New PointF(CoordX(CSng(VX1.Valeur)), CoordY(CSng(V1.Valeur)))
                            Pt2 = New PointF(CoordX(CSng(VX2.Valeur)), CoordY(CSng(V2.Valeur)))

                        End If
                        Dim X1, Y1, X2, Y2 As Single
                        X1 = Pt1.X : Y1 = Pt1.Y
                        X2 = Pt2.X : Y2 = Pt2.Y

                        Dim B As MyBordReseau
                        B = GetBord(i)
                        B.DrawLine(g, X1, Y1, X2, Y2)
                        ' A box is recorded for the series' first point only when segment 1 is
                        ' drawn, and for the end point of every drawn segment. Each box is a 4x4
                        ' square centred on the point, so a point at (50, 30) gets the box (48,
                        ' 28, 4, 4).
                        If j = 1 Then
                            Xb.Add(X1 - 2.0!)
                            Yb.Add(Y1 - 2.0!)
                            Wb.Add(4)
                            Hb.Add(4)
                        End If
                        Xb.Add(X2 - 2.0!)
                        Yb.Add(Y2 - 2.0!)
                        Wb.Add(4)
                        Hb.Add(4)
                    End If
                Next
            End If
        Next
        ' All boxes from all series go into one flat set of four series, which IsOnObject indexes
        ' in parallel.
        mSerieBounds.Add(New MySerie("X", MyVariable.TypeDeVariable.VariableDouble, "0", "", Xb))
        mSerieBounds.Add(New MySerie("Y", MyVariable.TypeDeVariable.VariableDouble, "0", "", Yb))
        mSerieBounds.Add(New MySerie("WIDTH", MyVariable.TypeDeVariable.VariableDouble, "0", "", Wb))
        mSerieBounds.Add(New MySerie("HEIGHT", MyVariable.TypeDeVariable.VariableDouble, "0", "", Hb))

        ' Markers are drawn after all lines so they sit on top, one at every non-missing value,
        ' using the same X rule as the segments.
        If mIsPoint Then
            For i = 0 To S.Length - 1
                If S(i).IsNumeric Then
                    For j = 0 To S(i).Count - 1
                        Dim VX As MyValue = mSeries.mX(j)
                        Dim V As MyValue = S(i).Item(j)

                        If V.mIsMissing = False Then
                            Dim Pt As PointF
                            If mSeries.mX.IsString OrElse mSeries.mX.Count = 0 Then
                                Pt = New PointF(CoordX(j + 1), CoordY(CSng(V.Valeur)))
                            Else
                                If VX Is Nothing OrElse VX.mIsMissing Then Continue For
                                Pt = New PointF(CoordX(CSng(VX.Valeur)), CoordY(CSng(V.Valeur)))
                            End If
                            Dim X, Y As Single
                            X = Pt.X : Y = Pt.Y

                            mPuce.Draw(g, X, Y)
                        End If
                    Next
                End If
            Next
        End If

        g.Restore(gs)
        M.Dispose()
    End Sub

    ''' <summary>
    ''' Draws nothing when there are no series or no X values. Each numeric series gets one row: a
    ''' swatch from a clone of its background, then its label, or its name when the label is empty.
    ''' </summary>
    Public Sub DrawLegende(ByVal g As System.Drawing.Graphics) Implements ILegende.DrawLegende
        If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Exit Sub
        Dim B As Rectangle = mLegend.GetBounds(g, Me)
        mLegend.mBack.Back.DrawRectangle(g, B)

        Dim i As Integer
        Dim S(mSeries.mSeries.Count - 1) As MySerie
        i = 0
        For Each DE As DictionaryEntry In mSeries.mSeries
            S(i) = DirectCast(DE.Value, MySerie)
            i += 1
        Next

        ' Rows start at the legend's top plus the first vertical margin and advance by swatch
        ' height plus spacing. With B.Y = 100, margin 5, height 12 and spacing 4, rows fall at
        ' 105, 121, 137.
        Dim HauteurDeTexte As Integer = mLegend.mMargeHautBas.X + B.Y
        For i = 0 To S.Length - 1
            If S(i).IsNumeric Then
                Dim M As MyPathBackground
                M = DirectCast(GetBack(i).Clone, MyPathBackground)

                Dim RectPuce As New Rectangle(B.X + mLegend.mMargeGaucheDroite.X, HauteurDeTexte, mLegend.mSizePuce.Width, mLegend.mSizePuce.Height)
                mLegend.DrawPuce(g, M, RectPuce)
                ' Text sits 10 pixels right of the swatch. It begins half the spacing above the
                ' row and is swatch height plus spacing tall, so it is centred on the swatch.
                Dim RectTexte As New Rectangle(B.X + mLegend.mMargeGaucheDroite.X + 10 + mLegend.mSizePuce.Width, _
                                                CInt(HauteurDeTexte - mLegend.mEspacePuce * 0.5), _
                                                B.Width - 10 - mLegend.mMargeGaucheDroite.X - mLegend.mMargeGaucheDroite.Y - mLegend.mSizePuce.Width, _
                                                mLegend.mSizePuce.Height + mLegend.mEspacePuce)

                Dim S2 As String = S(i).Nom
                If S(i).Label <> "" Then S2 = S(i).Label

                mLegend.mT.DrawLegende(g, S2, RectTexte)

                HauteurDeTexte += mLegend.mSizePuce.Height + mLegend.mEspacePuce
            End If
        Next
        ' The border is drawn last so it stays on top of the rows.
        mLegend.mBack.Bord.DrawRectangle(g, B)
    End Sub
    ''' <summary>
    ''' Returns the widest label text only, without swatch or margins, and 0 in the same empty cases
    ''' where DrawLegende draws nothing. It sets MacroTexte on the shared legend text object as a
    ''' side effect.
    ''' </summary>
    Public Function GetLegendWidth(ByVal g As System.Drawing.Graphics) As Integer Implements ILegende.GetLegendWidth
        If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Return 0
        Dim TailleMaximumDesTextes As Integer = 0
        Dim i As Integer
        Dim S(mSeries.mSeries.Count - 1) As MySerie
        i = 0
        For Each DE As DictionaryEntry In mSeries.mSeries
            S(i) = DirectCast(DE.Value, MySerie)
            i += 1
        Next

        For i = 0 To S.Length - 1
            If S(i).IsNumeric Then
                Dim S2 As String = S(i).Nom
                If S(i).Label <> "" Then S2 = S(i).Label

                mLegend.mT.MacroTexte = S2
                Dim TailleTexte As SizeF
                TailleTexte = mLegend.mT.GetSize(g)
                If TailleMaximumDesTextes < TailleTexte.Width Then TailleMaximumDesTextes = CInt(TailleTexte.Width)
            End If
        Next

        Return TailleMaximumDesTextes
    End Function
    ''' <summary>
    ''' Counts numeric series, which matches the number of rows DrawLegende draws.
    ''' </summary>
    Public Function GetLegendNbItem() As Integer Implements ILegende.GetLegendNbItem
        If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Return 0
        Dim Item As Integer = 0
        Dim i As Integer
        Dim S(mSeries.mSeries.Count - 1) As MySerie
        i = 0
        For Each DE As DictionaryEntry In mSeries.mSeries
            S(i) = DirectCast(DE.Value, MySerie)
            i += 1
        Next

        For i = 0 To S.Length - 1
            If S(i).IsNumeric Then
                Item += 1
            End If
        Next

        Return Item
    End Function

    ''' <summary>
    ''' Unlike GetProprietesFromOpen, this also copies name, series and data source, so the item
    ''' becomes a full deep copy of the source. The cast fails if It is not a MyLigne.
    ''' </summary>
    Public Overrides Sub GetProprietesFrom(ByVal It As IGraphItem)
        Dim G As MyLigne = DirectCast(It, MyLigne)
        Nom = G.Nom
        Me.mBack = DirectCast(G.mBack.Clone, MyPathBackground)
        mSeries = DirectCast(G.mSeries.Clone, MyGraphSerie)
        mDataSource = DirectCast(G.mDataSource.Clone, MyDataSource)
        mSchema = DirectCast(G.mSchema.Clone, MySchemaCouleurs)
        mSchemaBordure = DirectCast(G.mSchemaBordure.Clone, MySchemaBordures)
        mIsSchema = G.mIsSchema
        mLegend = DirectCast(G.mLegend.Clone, MyLegend)
        mIsPoint = G.mIsPoint
        mPuce = DirectCast(G.mPuce.Clone, MyPuce)
        PoliceAbscisses = DirectCast(G.PoliceAbscisses.Clone, MyTexte)
        mPoliceValeurs = DirectCast(G.mPoliceValeurs.Clone, MyTexte)
        mIsAbscisseLabel = G.mIsAbscisseLabel
        mIsValuesLabel = G.mIsValuesLabel
    End Sub
    ''' <summary>
    ''' Produces the series syntax line followed by the background line; the marker syntax is
    ''' available separately through GetSyntaxePuce.
    ''' </summary>
    Public Overrides Function GetSyntaxe() As String
        Dim S As String = GetSyntaxeSerie() & vbCrLf
        S &= GetSyntaxeBackground() & vbCrLf

        Return S
    End Function
    ''' <summary>
    ''' For a marker 6 by 6 that is not a symbol, the text is "Puces Largeur = 6 Hauteur = 6 Puce =
    ''' " followed by the marker kind and its border syntax, then " ;".
    ''' </summary>
    Public Function GetSyntaxePuce() As String
        Dim S As String = "Puces "
        S += "Largeur = " & Me.Puce.Bounds.Width & " Hauteur = " & Me.Puce.Bounds.Height
        If Puce.IsSymbol Then
            S &= " Symbol = '" & Puce.mSymbol.Fichier & "' "
        Else
            S &= " Puce = " & Puce.Puce.ToString & " " & Puce.mBack.GetSyntaxeCOUCHEMSH("BORD")
        End If
        S &= " ;"
        Return S
    End Function
    Public Overrides Function GetSyntaxeBackground() As String
        Return "SeriesBack " & ArrierePlan.GetSyntaxeCOUCHEMSH("BORD") & " ;"
    End Function
    ''' <summary>
    ''' Applies the same point placement as Draw and fits a curve with tension 0, which gives
    ''' straight segments, to get bounds. RectVrai and Rect are overwritten on each series, so they
    ''' end up holding the bounds of the last series enumerated.
    ''' </summary>
    Public Sub InitRectangle()
        If mSeries.mSeries.Count > 0 Then
            Dim DE As DictionaryEntry
            For Each DE In mSeries.mSeries

                Dim S As MySerie = DirectCast(DE.Value, MySerie)
                Dim T As New GeoProjections.MyTriPointArray
                Dim j As Integer
                For j = 0 To S.Count - 1
                    Dim VX As MyValue = mSeries.mX(j)
                    Dim V As MyValue = S(j)
                    If V.mIsMissing = False Then
                        If mSeries.mX.IsString OrElse mSeries.mX.Count = 0 Then
                            T.AddSansBounds(New GeoProjections.MyTriPoint(CoordX(j + 1), CoordY(CSng(V.Valeur))))
                        Else
                            If VX Is Nothing OrElse VX.mIsMissing Then Continue For
                            T.AddSansBounds(New GeoProjections.MyTriPoint(CoordX(CSng(VX.Valeur)), CoordY(CSng(V.Valeur))))
                        End If
                    End If
                Next
                Dim P As PointF() = T.ToTableauPointf

                Dim GP As New System.Drawing.Drawing2D.GraphicsPath
                GP.AddCurve(P, 0.0F)
                RectVrai = GP.GetBounds
                Rect = Rectangle.Ceiling(RectVrai)
                GP.Dispose()
            Next
        End If
    End Sub
    ''' <summary>
    ''' Works only after Draw has filled the four bound series. The mouse position is scaled by
    ''' Rapport, and each stored box is shifted back by RectCentre. The first box containing the
    ''' point wins, and its index goes to mSelectedIndex.
    ''' </summary>
    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        If mSerieBounds.Count = 4 Then
            Dim XTrue As Single = x * Rapport.X
            Dim yTrue As Single = y * Rapport.Y

            For i As Integer = 0 To mSerieBounds.Item("X").Count - 1
                Dim X2 As Integer = CType(mSerieBounds.Item("X").Item(i).Valeur, Integer)
                Dim Y2 As Integer = CType(mSerieBounds.Item("Y").Item(i).Valeur, Integer)
                Dim WI2 As Integer = CType(mSerieBounds.Item("WIDTH").Item(i).Valeur, Integer)
                Dim HE2 As Integer = CType(mSerieBounds.Item("HEIGHT").Item(i).Valeur, Integer)
                Rect = New Rectangle(CInt(X2 + RectCentre.X), CInt(Y2 + RectCentre.Y), WI2, HE2)
                If Rect.Contains(CInt(XTrue), CInt(yTrue)) Then
                    mSelectedIndex = i
                    ' On a hit, Rect is stored relative to the plot area again, the same frame
                    ' Draw used.
                    Rect = New Rectangle(CInt(Rect.X - RectCentre.X), CInt((Rect.Y - RectCentre.Y)), Rect.Width, Rect.Height)
                    Return True
                End If
            Next
        End If
        ' A miss, or bounds that are not yet filled, clears the selection to -1.
        mSelectedIndex = -1
        Return False
    End Function
    ''' <summary>
    ''' Returns the centre of the selected box mapped through GetCoordFromPetitGraph. A box (48, 28,
    ''' 4, 4) with RectCentre at (10, 20) gives (60, 50) before mapping. Without bounds it returns
    ''' an empty PointF.
    ''' </summary>
    Public Overrides Function GetFirstPoint() As System.Drawing.PointF
        If mSerieBounds.Count = 4 AndAlso mSerieBounds.Item("X").Count > mSelectedIndex Then
            Dim X As Integer = CType(mSerieBounds.Item("X").Item(mSelectedIndex).Valeur, Integer)
            Dim Y As Integer = CType(mSerieBounds.Item("Y").Item(mSelectedIndex).Valeur, Integer)
            Dim WI As Integer = CType(mSerieBounds.Item("WIDTH").Item(mSelectedIndex).Valeur, Integer)
            Dim HE As Integer = CType(mSerieBounds.Item("HEIGHT").Item(mSelectedIndex).Valeur, Integer)
            Dim P As PointF = New PointF(CSng(X + WI * 0.5 + RectCentre.X), CSng(Y + HE * 0.5 + RectCentre.Y))
            P = GetCoordFromPetitGraph(P.X, P.Y)
            Return P
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' New(False) avoids the configured-style lookup and any file write. Appearance, data and
    ''' layout or scaling fields are copied, with reference types deep-copied through Clone.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim L As New MyLigne(False)
        L.Nom = Nom
        L.mIsPoint = mIsPoint
        L.mPuce = DirectCast(mPuce.Clone, MyPuce)
        L.Groupe = Groupe
        L.mBack = DirectCast(mBack.Clone, MyPathBackground)
        L.mSeries = DirectCast(mSeries.Clone, MyGraphSerie)
        L.mDataSource = DirectCast(mDataSource.Clone, MyDataSource)
        L.mSchema = DirectCast(mSchema.Clone, MySchemaCouleurs)
        L.mSchemaBordure = DirectCast(mSchemaBordure.Clone, MySchemaBordures)
        L.mIsSchema = mIsSchema
        L.mLegend = DirectCast(mLegend.Clone, MyLegend)
        L.RectCentre = RectCentre
        L.RectBas = RectBas
        L.RectGauche = RectGauche
        L.RectTitre = RectTitre
        L.Unite = Unite
        L.Coord1 = Coord1
        L.Coord2 = Coord2
        L.Min = Min
        L.Max = Max
        L.Rapport = Rapport
        L.RapportImpression = RapportImpression

        Return L
    End Function
End Class
