' Draws a line chart item: each numeric series becomes straight segments between consecutive
' present values, optionally topped by markers, and each drawn point gets a small hit box used
' later for selection. Appearance can be saved and loaded as XML, either from resources embedded
' in the running assembly or from files in the COULEURS library folder. A shared, sorted list of
' style names with preview bitmaps is cached across instances. Loading by name goes through Open,
' which builds a bare instance and applies the XML through SetXML; GetProprietesFromOpen then
' copies only the appearance onto a chart, so its data stays. Draw must run before IsOnObject,
' which sets the selection that GetFirstPoint reads.
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Config.Déclarations

<System.Serializable()>
Partial Public Class MyLigne
   Inherits MyGraphItemSerie
   Implements IPuceable
   Implements ILegende

#Region " MyLigne "

   ''' <summary>
   ''' When True, Draw places a marker from mPuce on every plotted point after the lines are drawn;
   ''' it is saved as the IsPoint XML element.
   ''' </summary>
   Public mIsPoint As Boolean = True
   ''' <summary>
   ''' Marker style; GetProprietesFromOpen, GetProprietesFrom and Clone clone it rather than share
   ''' it.
   ''' </summary>
   Public mPuce As New MyPuce
   ''' <summary>
   ''' Hit boxes rebuilt on each Draw, as four parallel series X, Y, WIDTH and HEIGHT in coordinates
   ''' relative to RectCentre; IsOnObject and GetFirstPoint read them only when all four exist.
   ''' </summary>
   Private mSerieBounds As New MySeries
   ''' <summary>
   ''' Index into the hit-box series of the box last hit by IsOnObject, or -1 when nothing is
   ''' selected.
   ''' </summary>
   Private mSelectedIndex As Integer = -1
   ''' <summary>
   ''' Cache of style names built by GetListe, shared by every instance.
   ''' </summary>
   Private Shared Liste As List(Of String)
   ''' <summary>
   ''' Preview bitmaps, one per entry of Liste at the same index, rebuilt whenever the list is
   ''' rebuilt.
   ''' </summary>
   Private Shared ImageListeImages As List(Of System.Drawing.Bitmap)

   ''' <summary>
   ''' The "Courbes" scheme and the default series for this item type are set first, so the instance
   ''' has usable appearance and data even when no saved style is found.
   ''' </summary>
   Public Sub New(ByVal HasInit As Boolean)



      mSchema = New MySchemaCouleur("Courbes")
      mSeries.SetDefaultSerie(Type)
      ' Fallback order: the configured style name, then the embedded "Defaut", and if neither
      ' exists the current defaults are written out as "Defaut". Loading copies only appearance,
      ' so the default series set above stays in place.
      If HasInit Then

         If NomExist(Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.Ligne) Then
            Dim tmpLigne As MyLigne = MyLigne.Open(Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.Ligne)
            If tmpLigne IsNot Nothing Then
               Nom = tmpLigne.Nom
               GetProprietesFromOpen(tmpLigne)
            End If
         ElseIf IsAssembly("Defaut") Then
            Dim tmpLigne As MyLigne = MyLigne.Open("Defaut")
            If tmpLigne IsNot Nothing Then
               Nom = tmpLigne.Nom
               GetProprietesFromOpen(tmpLigne)
            End If
         Else
            ' SaveXML skips the list refresh for this name, so constructing here does not rebuild
            ' the shared previews.
            SaveXML("Defaut")
         End If
      End If
   End Sub

   ''' <summary>
   ''' Chains with HasInit True, so the configured or default style is loaded.
   ''' </summary>
   Public Sub New()
      Me.New(True)
   End Sub

   ''' <summary>
   ''' Loads the saved style named Nom when it exists; otherwise the instance keeps its field and
   ''' base defaults and gets no name. It does not chain to New(HasInit), so the Courbes scheme and
   ''' default series are not set here.
   ''' </summary>
   Public Sub New(ByVal Nom As String)
      If MyLigne.NomExist(Nom) Then
         Dim tmpLigne As MyLigne = MyLigne.Open(Nom)
         If tmpLigne IsNot Nothing Then
            Me.Nom = tmpLigne.Nom
            GetProprietesFromOpen(tmpLigne)
         End If
      End If
   End Sub

   ''' <summary>
   ''' Rebuilds from serialized bytes: Open(B, Index) decodes into a temporary instance, and
   ''' GetProprietesFrom copies name, appearance, series and data source from it. On a decode
   ''' failure the instance is left as constructed.
   ''' </summary>
   Public Sub New(ByVal B() As Byte, ByVal Index As Integer)

      Dim tmpLigne As MyLigne = MyLigne.Open(B, Index)
      If tmpLigne IsNot Nothing Then

         GetProprietesFrom(tmpLigne)

      End If
   End Sub
#End Region

#Region " Public "


   ''' <summary>
   ''' Prefix for resource names, user file names and the file key. For example, the style "Defaut"
   ''' maps to the resource "&lt;assembly name&gt;.Graph.Ligne.Defaut.xml".
   ''' </summary>
   Private Shared Function GetNameSpace() As String
      Return "Graph.Ligne."
   End Function

   ''' <summary>
   ''' Copies only appearance from C, cloning each object-valued setting. Nom, series data and data
   ''' source stay as they are, which lets a named style be applied to a chart without replacing its
   ''' data.
   ''' </summary>
   Public Sub GetProprietesFromOpen(ByVal C As MyLigne)
      mBack = C.mBack.Clone()
      mSchema = C.mSchema.Clone()
      mSchemaBordure = C.mSchemaBordure.Clone()
      mIsSchema = C.mIsSchema
      mLegend = C.mLegend.Clone()
      mIsPoint = C.mIsPoint
      mPuce = C.mPuce.Clone()
      PoliceAbscisses = C.PoliceAbscisses.Clone()
      mPoliceValeurs = C.mPoliceValeurs.Clone()
      mIsAbscisseLabel = C.mIsAbscisseLabel
      mIsValuesLabel = C.mIsValuesLabel
   End Sub

   ''' <summary>
   ''' True only when Nom names an existing saved style whose appearance equals this instance
   ''' according to Egale, so an edited but unsaved style reports False. An empty Nom gives False
   ''' without any lookup.
   ''' </summary>
   Public Overrides Function IsNamed() As Boolean
      Dim B As Boolean = False
      If Me.Nom <> "" AndAlso MyLigne.NomExist(Me.Nom) Then
         Dim C As MyLigne = MyLigne.Open(Me.Nom)
         If C.Egale(Me) Then
            B = True
         End If
      End If
      Return B
   End Function

   ''' <summary>
   ''' Compares appearance fields only and stops at the first difference; series, data source and
   ''' Nom are ignored. The colour scheme is compared with the = operator, while the other settings
   ''' use their own Egale.
   ''' </summary>
   Public Function Egale(ByVal B As MyLigne) As Boolean

      If Not mBack.Egale(B.mBack) Then Return False

      If mIsPoint <> B.mIsPoint Then Return False

      If Not mPuce.Egale(B.mPuce) Then Return False

      If mIsSchema <> B.mIsSchema Then Return False

      If Not mSchema = B.mSchema Then Return False

      If Not mSchemaBordure.Egale(B.mSchemaBordure) Then Return False

      If Not mLegend.Egale(B.mLegend) Then Return False

      If Not mPoliceAbscisses.Egale(B.mPoliceAbscisses, True) Then Return False

      If Not mPoliceValeurs.Egale(B.mPoliceValeurs, True) Then Return False

      If mIsAbscisseLabel <> B.mIsAbscisseLabel Then Return False

      If mIsValuesLabel <> B.mIsValuesLabel Then Return False

      Return True
   End Function


   ''' <summary>
   ''' Handles one Ligne node. A Nom attribute makes the node a reference: the named style is loaded
   ''' and applied, and data is read only when WithData is set and the style was found. Without that
   ''' attribute, the node holds the full style inline.
   ''' </summary>
   Public Overrides Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator, ByVal WithData As Boolean)
      Dim ss As String = It.Current.GetAttribute("Nom", "")
      If ss <> "" Then
         Me.Nom = ss
         Dim tmpLigne As MyLigne = MyLigne.Open(Me.Nom)
         If tmpLigne IsNot Nothing Then
            GetProprietesFromOpen(tmpLigne)
            If WithData Then SetXMLData(It)
         End If
      Else
         Dim C As System.Xml.XPath.XPathNodeIterator

         ' IsPoint is read unconditionally with Boolean.Parse, so inline nodes must carry True or
         ' False, which is what GetXML writes through ToString.
         C = It.Current.Select("IsPoint")
         C.MoveNext()
         Me.IsPoint = Boolean.Parse(C.Current.Value)

         ' Puce and Background are optional; when they are absent, the current values are kept.
         C = It.Current.Select("Puce")
         If C.MoveNext Then
            mPuce.SetXMLAll(C)
         End If


         C = It.Current.Select("Background")
         If C.MoveNext Then
            mBack.SetXMLAll(C)
         End If

         ' Reads the shared series settings block that GetXMLISerie writes.
         SetXMLISerie(It, WithData)
      End If
   End Sub

   ''' <summary>
   ''' Sets Nom first, then applies every node matching Root + "/Ligne" in document order, so with
   ''' several matches the later ones overwrite the earlier ones. With Root "" the path is "/Ligne",
   ''' which is the document element.
   ''' </summary>
   Public Overrides Sub SetXML(ByVal xPathDoc As System.Xml.XPath.XPathDocument, ByVal Root As String, ByVal Nom As String, ByVal WithData As Boolean)

      Me.Nom = Nom

      Dim It As System.Xml.XPath.XPathNodeIterator
      Dim Nav As System.Xml.XPath.XPathNavigator

      Nav = xPathDoc.CreateNavigator()
      It = Nav.Select(Root + "/Ligne")
      Do While It.MoveNext
         SetXML(It, WithData)
      Loop

   End Sub

   ''' <summary>
   ''' Writes the inline form that SetXML reads back: IsPoint, marker, background, then the shared
   ''' series block, each child one level deeper than the Ligne element. IsHeader adds the XML
   ''' declaration and a blank line, for when the output is a whole file.
   ''' </summary>
   Public Overrides Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
      Dim S As New System.Text.StringBuilder

      If IsHeader Then
         S.Append("<?xml version='1.0' encoding='UTF-8'?>")
         S.Append(vbCrLf)
         S.Append(vbCrLf)
      End If

      Selrazo.Config.MyXML.SetBaliseOuvre(S, niveau, "Ligne")

      Selrazo.Config.MyXML.SetBalise(S, niveau + 1, "IsPoint", Me.IsPoint.ToString)

      S.Append(mPuce.GetXML(False, niveau + 1))

      S.Append(mBack.GetXML(False, niveau + 1))

      S.Append(GetXMLISerie(niveau + 1, WithData))

      Selrazo.Config.MyXML.SetBaliseFerme(S, niveau, "Ligne")

      Return S.ToString
   End Function

   ''' <summary>
   ''' Writes the reference form: a Ligne element with only an escaped Nom attribute. It is
   ''' self-closing unless WithData is set, in which case the data follows inside. SetXML resolves
   ''' the name back through Open. For example, niveau 2 puts two tabs before the element.
   ''' </summary>
   Public Overrides Function GetXMLNamed(ByVal niveau As Integer, ByVal WithData As Boolean) As String
      Dim S As New System.Text.StringBuilder
      Dim tab As String = ""
      For i As Integer = 1 To niveau
         tab &= vbTab
      Next


      If WithData Then
         S.Append(tab + "<Ligne Nom=""" + System.Security.SecurityElement.Escape(Nom) + """>" + vbCrLf)

         S.Append(GetXMLData(niveau + 1))

         Selrazo.Config.MyXML.SetBaliseFerme(S, niveau, "Ligne")
      Else
         S.Append(tab + "<Ligne Nom=""" + System.Security.SecurityElement.Escape(Nom) + """/>" + vbCrLf)
      End If
      Return S.ToString
   End Function


   ''' <summary>
   ''' Writes the full style, without data, to the file derived from Nom, truncating any existing
   ''' file, and takes Nom as this instance's name. For any name other than "defaut" (in any case),
   ''' the shared list and previews are rebuilt so the new style appears in GetListe.
   ''' </summary>
   Public Sub SaveXML(ByVal Nom As String)

      Dim fFluxVersXML As System.IO.FileStream

      Dim SFichier As String = Selrazo.Config.Fonctions.RenvoiFichier("COULEURS." + MyLigne.GetNameSpace + Nom, "", False)

      SFichier &= ".xml"

      fFluxVersXML = New System.IO.FileStream(SFichier, System.IO.FileMode.Create)

      Dim sw As New System.IO.StreamWriter(fFluxVersXML)

      sw.Write(Me.GetXML(True, 0, False))

      sw.Close()

      fFluxVersXML.Close()

      Me.Nom = Nom

      If Nom.ToLower = "defaut" Then
         Return
      End If

      MyLigne.GetListe(True)

   End Sub

   ''' <summary>
   ''' Returns Nothing when the file is missing or the XML cannot be applied; the stream is closed
   ''' on both paths. The result is built with New(False), so no saved style is loaded into it
   ''' before the file is applied.
   ''' </summary>
   Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyLigne

      Dim Schema As New MyLigne(False)
      If System.IO.File.Exists(Path) Then

         Dim reader As New System.IO.FileStream(Path, System.IO.FileMode.Open)
         Try
            Dim Doc As New System.Xml.XPath.XPathDocument(reader)
            Schema.SetXML(Doc, "", Nom, False)

         Catch ex As Exception
            reader.Close()
            Return Nothing
         End Try

         reader.Close()
         Return Schema
      End If
      Return Nothing
   End Function

   ''' <summary>
   ''' Decodes through GetFromBytes into a new instance, and any exception gives Nothing. That
   ''' instance is first built with the parameterless constructor, so it starts from the configured
   ''' style.
   ''' </summary>
   Public Shared Function Open(ByVal B() As Byte, ByVal Index As Integer) As MyLigne
      Dim tmpPoints As New MyLigne
      Try
         tmpPoints.GetFromBytes(B, Index)
      Catch ex As Exception
         Return Nothing
      End Try
      Return tmpPoints
   End Function

   ''' <summary>
   ''' Embedded resources take priority over user files of the same name. In both branches the
   ''' result gets Nom as its name; the file branch returns Nothing when OpenPath fails.
   ''' </summary>
   Public Shared Function Open(ByVal Nom As String) As MyLigne

      Dim truc As System.Reflection.Assembly

      If MyLigne.IsAssembly(Nom) Then
         truc = System.Reflection.Assembly.GetExecutingAssembly()
         ' Using disposes the resource stream after parsing; the returned instance does not hold
         ' on to it.
         Using res As System.IO.Stream = truc.GetManifestResourceStream(GetAssemblyName(Nom))
            Dim tmp As MyLigne = Open(res, Nom)
            tmp.Nom = Nom
            Return tmp
         End Using
      Else

         Dim SFichier As String = Selrazo.Config.Fonctions.RenvoiFichier("COULEURS." + MyLigne.GetNameSpace + Nom, "", False)

         SFichier &= ".xml"
         Dim tmp As MyLigne = MyLigne.OpenPath(SFichier, Nom)
         If tmp IsNot Nothing Then
            tmp.Nom = Nom
            Return tmp
         End If

         Return Nothing
      End If
   End Function

   ''' <summary>
   ''' Parses the stream into an XPath document before the Try, then applies it; failures while
   ''' applying give Nothing. New(False) matters here, because a constructor with HasInit True would
   ''' call Open again for the configured style.
   ''' </summary>
   Public Shared Function Open(ByVal IOStream As System.IO.Stream, ByVal Nom As String) As MyLigne

      Dim Doc As New System.Xml.XPath.XPathDocument(IOStream)
      Dim Schema As New MyLigne(False)
      Try
         Schema.SetXML(Doc, "", Nom, False)

      Catch ex As Exception
         Return Nothing
      End Try
      Return Schema
   End Function

   ''' <summary>
   ''' A name exists when it is an embedded resource or a user file that opens; the resource check
   ''' comes first.
   ''' </summary>
   Public Shared Function NomExist(ByVal Nom As String) As Boolean
      If IsAssembly(Nom) Then
         Return True
      End If
      If IsUserFile(Nom) Then
         Return True
      End If
      Return False
   End Function

   ''' <summary>
   ''' Scans the COULEURS library folder for xml files whose names start with the prefix, ignoring
   ''' case. For example, "graph.ligne.MonStyle.xml" is cut to "graph.ligne.MonStyle" and then to
   ''' "MonStyle", which matches the Nom "monstyle". A match counts only if OpenPath can read the
   ''' file from the path RenvoiFichier gives. A missing library entry or folder gives False.
   ''' </summary>
   Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
      Dim SDir As String

      If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso System.IO.Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
         Dim DI As New System.IO.DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
         Dim FI() As System.IO.FileInfo = DI.GetFiles("*.xml")
         If FI.Length > 0 Then

            For Each fi1 As System.IO.FileInfo In FI

               SDir = fi1.Name.Substring(0, fi1.Name.LastIndexOf("."))

               If SDir.ToUpper.StartsWith(MyLigne.GetNameSpace.ToUpper) Then

                  SDir = (SDir.Substring(MyLigne.GetNameSpace.Length))

                  If SDir.ToUpper = Nom.ToUpper Then

                     Dim SFichier As String = Selrazo.Config.Fonctions.RenvoiFichier("COULEURS." + MyLigne.GetNameSpace + Nom, "", False)
                     SFichier &= ".xml"

                     Dim tmp As MyLigne = MyLigne.OpenPath(SFichier, Nom)
                     If tmp IsNot Nothing Then
                        Return True
                     End If
                  End If
               End If
            Next
         End If
      End If


      Return False
   End Function

   ''' <summary>
   ''' Matches resource names of the form "&lt;assembly name&gt;.Graph.Ligne.&lt;Nom&gt;.xml",
   ''' ignoring case: the last four characters are cut off and the rest compared, while the .XML
   ''' ending is checked separately.
   ''' </summary>
   Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
      Dim truc As System.Reflection.Assembly
      Dim S1 As String, S2 As String

      truc = System.Reflection.Assembly.GetExecutingAssembly()
      Dim tb() As String = truc.GetManifestResourceNames
      For Each S1 In tb
         S2 = S1.Remove(S1.Length - 4, 4)

         If S2.ToUpper = truc.GetName.Name.ToUpper & "." & MyLigne.GetNameSpace.ToUpper & Nom.ToUpper And S1.ToUpper.EndsWith(".XML") Then
            Return True
         End If
      Next


      Return False
   End Function
   ''' <summary>
   ''' Uses the same match as IsAssembly but returns the resource name with its original casing, as
   ''' GetManifestResourceStream needs; returns an empty string when nothing matches.
   ''' </summary>
   Public Shared Function GetAssemblyName(ByVal Nom As String) As String
      Dim truc As System.Reflection.Assembly
      Dim S1 As String, S2 As String

      truc = System.Reflection.Assembly.GetExecutingAssembly()
      Dim tb() As String = truc.GetManifestResourceNames
      For Each S1 In tb
         S2 = S1.Remove(S1.Length - 4, 4)

         If S2.ToUpper = truc.GetName.Name.ToUpper & "." & MyLigne.GetNameSpace.ToUpper & Nom.ToUpper And S1.ToUpper.EndsWith(".XML") Then
            Return S1
         End If
      Next


      Return ""
   End Function

   ''' <summary>
   ''' Rebuilds the cache when Reinit is True or on first use; otherwise the cache is reused.
   ''' Embedded styles come first, then user files under COULEURS whose names are not yet listed;
   ''' the list is then sorted and the previews redrawn in the same order. The caller gets a copy,
   ''' so changing it leaves the cache untouched.
   ''' </summary>
   Public Shared Function GetListe(ByVal Reinit As Boolean) As List(Of String)

      If Reinit Or Liste Is Nothing Then

         Liste = New List(Of String)

         Dim truc As System.Reflection.Assembly
         Dim S1 As String, S2 As String
         truc = System.Reflection.Assembly.GetExecutingAssembly()
         Dim tb() As String = truc.GetManifestResourceNames

         For Each S1 In tb
            If S1.ToUpper.StartsWith(truc.GetName.Name.ToUpper & "." & MyLigne.GetNameSpace.ToUpper) And _
                   S1.ToUpper.EndsWith(".XML") Then
               S2 = S1.Remove(S1.Length - 4, 4)

               ' Strips the assembly name, its dot and the prefix; for example, "<assembly
               ' name>.Graph.Ligne.Defaut" becomes "Defaut".
               S2 = S2.Remove(0, truc.GetName.Name.Length + 1 + MyLigne.GetNameSpace.Length)

               Liste.Add(S2)
            End If
         Next

         If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso System.IO.Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
            Dim DI As New System.IO.DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
            Dim FI() As System.IO.FileInfo = DI.GetFiles("*.xml")
            If FI.Length > 0 Then
               Dim SS As String
               For Each fi1 As System.IO.FileInfo In FI

                  SS = fi1.Extension.ToUpper

                  If SS = ".XML" AndAlso fi1.Name.ToUpper.StartsWith(MyLigne.GetNameSpace.ToUpper) Then
                     ' The style name is the part between the prefix and the last dot, e.g.
                     ' "Graph.Ligne.MonStyle.xml" gives "MonStyle"; names already taken from
                     ' resources are not added again.
                     If Not Liste.Contains(fi1.Name.Substring(MyLigne.GetNameSpace.Length, fi1.Name.LastIndexOf(".") - MyLigne.GetNameSpace.Length)) Then
                        Liste.Add(fi1.Name.Substring(MyLigne.GetNameSpace.Length, fi1.Name.LastIndexOf(".") - MyLigne.GetNameSpace.Length))
                     End If
                  End If
               Next
            End If
         End If

         Liste.Sort()
         DrawListe()


      End If
      Dim T As New List(Of String)
      For i As Integer = 0 To Liste.Count - 1
         T.Add(Liste.Item(i))

      Next
      Return T
   End Function

   ''' <summary>
   ''' One 100 by 100 preview per style of Liste, in the same order.
   ''' </summary>
   Private Shared Sub DrawListe()
       ' Each preview constructs a MyLigne by name, which opens that style from its resource or
       ' file, so this costs one load per listed style.
       ImageListeImages = New List(Of Bitmap)
       For Each N As String In Liste
           ImageListeImages.Add(New MyLigne(N).GetApercu(100, 100))
       Next
   End Sub

   ''' <summary>
   ''' Returns clones, so callers can dispose or alter their bitmaps without touching the cache.
   ''' GetListe must have built the previews first.
   ''' </summary>
   Public Shared Function GetListeImages() As List(Of System.Drawing.Bitmap)
      Dim T As New List(Of System.Drawing.Bitmap)
      For i As Integer = 0 To ImageListeImages.Count - 1
         T.Add(CType(ImageListeImages.Item(i).Clone, System.Drawing.Bitmap))
      Next
      Return T
   End Function

   ''' <summary>
   ''' Identifies the item kind; the constructor passes it to SetDefaultSerie to choose the default
   ''' series.
   ''' </summary>
   Public Overrides ReadOnly Property Type() As Graph.IGraphItem.TypeItem
      Get
         Return Graph.IGraphItem.TypeItem.Ligne
      End Get
   End Property

#End Region

#Region " Proprietes "

   ''' <summary>
   ''' The getter returns the instance itself, so the editor and converter work on it as a whole.
   ''' The setter applies only the chosen style's appearance and adopts its name, keeping the data;
   ''' Nothing is ignored.
   ''' </summary>
   <System.ComponentModel.Description("Style des lignes"), _
         System.ComponentModel.Category("Apparence"), _
         System.ComponentModel.Editor(GetType(Selrazo.Graph.TypeConverters.MyLigneConverterEditor), GetType(System.Drawing.Design.UITypeEditor)), _
         System.ComponentModel.TypeConverter(GetType(Selrazo.Graph.TypeConverters.MyLigneConverter))> _
   Public Property Style() As MyLigne
      Get
         Return Me
      End Get
      Set(ByVal value As MyLigne)
         If value IsNot Nothing Then
            GetProprietesFromOpen(value)
            Nom = value.Nom

         End If
      End Set
   End Property

   ''' <summary>
   ''' Exposes the hit boxes filled by Draw; it is hidden from the property grid.
   ''' </summary>
   <System.ComponentModel.Browsable(False), _
  System.ComponentModel.Category("Données"), _
  System.ComponentModel.Editor(GetType(Selrazo.Utilities.TypeConverters.MySerieUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), _
 System.ComponentModel.TypeConverter(GetType(Selrazo.Utilities.TypeConverters.MySeriesConverter)), _
 System.ComponentModel.Description("Bounds des labels")> _
Public Property BoundsLabels() As MySeries
      Get
         Return mSerieBounds
      End Get
      Set(ByVal value As MySeries)
         mSerieBounds = value
      End Set
   End Property


   ''' <summary>
   ''' Maps to the interior layer of mBack, not to mBack itself.
   ''' </summary>
   <System.ComponentModel.Browsable(False)> _
   Public Overrides Property Back() As MyInterieur
      Get
         Return mBack.Interieur
      End Get
      Set(ByVal value As MyInterieur)
         mBack.Interieur = value
      End Set
   End Property

   <System.ComponentModel.Browsable(False)> _
   Public Overrides Property Schema() As Schemas.MySchemaCouleur
      Get
         Return mSchema
      End Get
      Set(ByVal value As Schemas.MySchemaCouleur)
         mSchema = value
      End Set
   End Property

   ''' <summary>
   ''' The setter stores the given marker as is, without cloning it.
   ''' </summary>
   <System.ComponentModel.Description("Puce"), _
   System.ComponentModel.Category("Apparence"), _
   System.ComponentModel.Editor(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyPuceUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), _
   System.ComponentModel.TypeConverter(GetType(Selrazo.Utilities.Dessin.TypeConverters.MyPuceConverter))> _
   Public Property Puce() As MyPuce Implements IPuceable.Puce
      Get
         Return mPuce
      End Get
      Set(ByVal value As MyPuce)
         mPuce = value
      End Set
   End Property


   <System.ComponentModel.Category("Apparence"), _
         System.ComponentModel.Description("Affichage des points")> _
   Property IsPoint() As Boolean Implements IPuceable.IsPoint
      Get
         Return mIsPoint
      End Get
      Set(ByVal value As Boolean)
         mIsPoint = value
      End Set
   End Property


#End Region

#Region " Temp "

   ''' <summary>
   ''' Draws in coordinates relative to RectCentre: after the margins are excluded, a translation
   ''' moves the origin to RectCentre's top-left corner. The saved graphics state is restored at the
   ''' end, so callers see no change. Lines are drawn first and markers second, so markers sit on
   ''' top.
   ''' </summary>
   Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)

      OnDrawItem(Me)

      Dim sauveg As System.Drawing.Drawing2D.GraphicsState = g.Save

      ExcludeMarge(g)

      Dim Matrice As New System.Drawing.Drawing2D.Matrix

      Matrice.Translate(RectCentre.Left, RectCentre.Top)

      g.MultiplyTransform(Matrice)

      ' Series are taken in the dictionary's enumeration order. The index j picks the line's
      ' border through GetBord here, and DrawLegende uses the same index with GetBack. Non-numeric
      ' series keep their index but are not drawn.
      Dim TSerie(mSeries.mSeries.Count - 1) As MySerie
      Dim i As Integer = 0
      For Each pair As System.Collections.DictionaryEntry In mSeries.mSeries
         TSerie(i) = pair.Value
         i += 1
      Next


      ' Earlier boxes are dropped so that selection reflects only this drawing.
      mSerieBounds.Clear()
      ' Mise en place des variables

      Dim tbX As New ArrayList
      Dim tbY As New ArrayList
      Dim tbW As New ArrayList
      Dim tbH As New ArrayList

      For j As Integer = 0 To TSerie.Length - 1
         Dim S As MySerie = TSerie(j)
         If S.IsNumeric Then
            For k As Integer = 1 To S.Count - 1

               Dim Xprec As MyValue = mSeries.mX(k - 1)
               Dim X As MyValue = mSeries.mX(k)
               Dim PointPrec As MyValue = S(k - 1)
               Dim Point As MyValue = S(k)
               ' A segment needs both of its ends; a missing value breaks the line instead of
               ' joining its neighbours.
               If PointPrec.mIsMissing Or Point.mIsMissing Then Continue For

               Dim p1 As PointF
               Dim p2 As PointF


               ' When X values are text or absent, points are placed by 1-based position: value k
               ' sits at CoordX(k + 1), so the segment from k - 1 to k spans CoordX(k) to CoordX(k
               ' + 1). Otherwise the X values themselves are projected, and segments with a
               ' missing X are skipped.
               If mSeries.mX.IsString Or mSeries.mX.Count = 0 Then
                  p1 = New PointF(CoordX(k), CoordY(CSng(PointPrec.Valeur)))
                  p2 = New PointF(CoordX(k + 1), CoordY(CSng(Point.Valeur)))
               Else
                  If Xprec Is Nothing Or X Is Nothing OrElse (Xprec.mIsMissing Or X.mIsMissing) Then Continue For
                  p1 = New PointF(CoordX(CSng(Xprec.Valeur)), CoordY(CSng(PointPrec.Valeur)))
                  p2 = New PointF(CoordX(CSng(X.Valeur)), CoordY(CSng(Point.Valeur)))
               End If

               Dim x1 As Single = p1.X
               Dim y1 As Single = p1.Y
               Dim x2 As Single = p2.X
               Dim y2 As Single = p2.Y

               Dim bord As MyBord = GetBord(j)
               bord.DrawLine(g, x1, y1, x2, y2)

               ' Each segment after the first records only its end point, so a point's hit box
               ' appears once even though it ends one segment and starts the next.
               If k = 1 Then
                  ' Each box is 4 by 4 and centred on its point, so a point at (50, 20) gives a
                  ' box at (48, 18). Coordinates are still relative to RectCentre at this stage.
                  tbX.Add(x1 - 2)
                  tbY.Add(y1 - 2)
                  tbW.Add(4)
                  tbH.Add(4)
               End If
               tbX.Add(x2 - 2)
               tbY.Add(y2 - 2)
               tbW.Add(4)
               tbH.Add(4)

            Next
         End If

      Next
      ' The four series run in parallel: index i in each describes the same box, in the order the
      ' points were drawn, series by series.
      mSerieBounds.Add(New MySerie("X", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", tbX))
      mSerieBounds.Add(New MySerie("Y", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", tbY))
      mSerieBounds.Add(New MySerie("WIDTH", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", tbW))
      mSerieBounds.Add(New MySerie("HEIGHT", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", tbH))


      ' Dessin des puces

      If mIsPoint Then
         ' Markers use the same positioning as the lines, including the first value, and skip only
         ' missing values.
         For j As Integer = 0 To TSerie.Length - 1

            Dim S As MySerie = TSerie(j)
            If S.IsNumeric Then
               For k As Integer = 0 To S.Count - 1

                  Dim X As MyValue = mSeries.mX(k)
                  Dim Point As MyValue = S(k)
                  If Point.mIsMissing Then Continue For

                  Dim p As PointF
                  If mSeries.mX.IsString Or mSeries.mX.Count = 0 Then
                     p = New PointF(CoordX(k + 1), CoordY(CSng(Point.Valeur)))
                  Else
                     If X Is Nothing OrElse X.mIsMissing Then Continue For
                     p = New PointF(CoordX(CSng(X.Valeur)), CoordY(CSng(Point.Valeur)))
                  End If

                  Dim x1 As Single = p.X
                  Dim y1 As Single = p.Y


                  mPuce.Draw(g, x1, y1)

               Next
            End If

         Next
      End If

      ' Restoring undoes the translation and the margin exclusion before the matrix is released.
      g.Restore(sauveg)

      Matrice.Dispose()

   End Sub

   ''' <summary>
   ''' Draws nothing when there are no series or no X values. Otherwise it fills the legend box,
   ''' draws one swatch and label per numeric series from top to bottom, and draws the border last
   ''' so it sits over the contents.
   ''' </summary>
   Public Sub DrawLegende(ByVal g As System.Drawing.Graphics) Implements ILegende.DrawLegende
      If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Return

      Dim RectLabels As System.Drawing.Rectangle = mLegend.GetBounds(g, Me)

      mLegend.Back.Interieur.DrawRectangle(g, RectLabels)

      Dim TSerie(mSeries.mSeries.Count - 1) As MySerie
      Dim i As Integer = 0
      For Each pair As System.Collections.DictionaryEntry In mSeries.mSeries
         TSerie(i) = pair.Value
         i += 1
      Next
      ' mMargeHautBas.X serves as the top margin where the first row starts.
      Dim y As Integer = mLegend.mMargeHautBas.X + RectLabels.Y


      For j As Integer = 0 To TSerie.Length - 1
         Dim S As MySerie = TSerie(j)
         If S.IsNumeric Then

            ' The swatch is drawn from a clone of the background that index j selects.
            Dim back As MyBackground = CType(GetBack(j).Clone, MyBackground)
            Dim r As New Rectangle(RectLabels.X + mLegend.mMargeGaucheDroite.X, y, mLegend.mSizePuce.Width, mLegend.mSizePuce.Height)
            mLegend.DrawPuce(g, back, r)

            ' The text box starts 10 pixels right of the swatch. It is taller by mEspacePuce and
            ' raised by half of it, which centres the label on the swatch row. For example,
            ' RectLabels.X 100, a left margin of 5 and a swatch width of 12 put the swatch at x
            ' 105 and the text at 127, with a width of RectLabels.Width minus 10, both margins and
            ' 12.
            Dim rTexte As New Rectangle(RectLabels.X + mLegend.mMargeGaucheDroite.X + 10 + mLegend.mSizePuce.Width, _
                                        CInt(y - mLegend.mEspacePuce / 2), RectLabels.Width - 10 - mLegend.mMargeGaucheDroite.X - mLegend.mMargeGaucheDroite.Y - mLegend.mSizePuce.Width, _
                                        mLegend.mSizePuce.Height + mLegend.mEspacePuce)

            Dim ss As String = S.Nom
            ' A non-empty Label replaces the series name, here and in GetLegendWidth.
            If S.Label <> "" Then ss = S.Label
            mLegend.mT.DrawLegende(g, ss, rTexte)
            ' Each row advances by the swatch height plus the spacing; GetLegendNbItem counts the
            ' same rows.
            y += mLegend.mSizePuce.Height + mLegend.mEspacePuce
         End If
      Next
      mLegend.Back.Bord.DrawRectangle(g, RectLabels)

   End Sub

   ''' <summary>
   ''' Returns the widest label in pixels among the numeric series, or 0 when there are no series or
   ''' no X values; CInt rounds each measured width.
   ''' </summary>
   Public Function GetLegendWidth(ByVal g As System.Drawing.Graphics) As Integer Implements ILegende.GetLegendWidth
      If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Return 0

      Dim lw As Integer = 0

      Dim TSerie(mSeries.mSeries.Count - 1) As MySerie
      Dim i As Integer = 0
      For Each pair As System.Collections.DictionaryEntry In mSeries.mSeries
         TSerie(i) = pair.Value
         i += 1
      Next

      For j As Integer = 0 To TSerie.Length - 1
         Dim S As MySerie = TSerie(j)
         If S.IsNumeric Then


            Dim ss As String = S.Nom
            If S.Label <> "" Then ss = S.Label

            ' Measuring sets Texte, so the last measured label stays on mT.
            mLegend.mT.Texte = ss
            Dim sz As SizeF = mLegend.mT.GetSize(g)

            If lw < sz.Width Then lw = CInt(sz.Width)
         End If
      Next


      Return lw
   End Function

   ''' <summary>
   ''' Counts the numeric series, matching the rows DrawLegende draws, with the same zero result
   ''' when series or X values are empty.
   ''' </summary>
   Public Function GetLegendNbItem() As Integer Implements ILegende.GetLegendNbItem
      If mSeries.mSeries.Count = 0 Or mSeries.mX.Count = 0 Then Return 0

      Dim ii As Integer = 0

      Dim TSerie(mSeries.mSeries.Count - 1) As MySerie
      Dim i As Integer = 0
      For Each pair As System.Collections.DictionaryEntry In mSeries.mSeries
         TSerie(i) = pair.Value
         i += 1
      Next

      For j As Integer = 0 To TSerie.Length - 1

         Dim S As MySerie = TSerie(j)
         If S.IsNumeric Then
            ii += 1
         End If

      Next


      Return ii
   End Function

   ''' <summary>
   ''' Full copy from another item, which must be a MyLigne or the cast fails: the name is taken,
   ''' and appearance, series and data source are cloned. Unlike Clone, layout fields such as
   ''' RectCentre are not copied.
   ''' </summary>
   Public Overrides Sub GetProprietesFrom(ByVal It As IGraphItem)
      Dim C As MyLigne = CType(It, MyLigne)

      Nom = C.Nom

      mBack = C.mBack.Clone
      mSeries = CType(C.mSeries.Clone, MyGraphSerie)
      mDataSource = C.mDataSource.Clone
      mSchema = C.mSchema.Clone
      mSchemaBordure = C.mSchemaBordure.Clone
      mIsSchema = C.mIsSchema
      mLegend = C.mLegend.Clone
      mIsPoint = C.mIsPoint
      mPuce = C.mPuce.Clone
      PoliceAbscisses = C.PoliceAbscisses.Clone
      mPoliceValeurs = C.mPoliceValeurs.Clone
      mIsAbscisseLabel = C.mIsAbscisseLabel
      mIsValuesLabel = C.mIsValuesLabel

   End Sub

   ''' <summary>
   ''' Series syntax, then background syntax, each ending with a line break.
   ''' </summary>
   Public Overrides Function GetSyntaxe() As String
      Dim s As String

      s = GetSyntaxeSerie() + vbCrLf

      s &= GetSyntaxeBackground() + vbCrLf

      Return s
   End Function

   ''' <summary>
   ''' Builds the marker part of the syntax, e.g. "Puces Largeur = 8 Hauteur = 8", followed by
   ''' either the symbol file in quotes or the marker kind with its border layer, and ending with "
   ''' ;".
   ''' </summary>
   Public Function GetSyntaxePuce() As String Implements IPuceable.GetSyntaxePuce
      Dim s As String

      s = "Puces "
      s &= "Largeur = " & Puce.Bounds.Width & " Hauteur = " & Puce.Bounds.Height

      If puce.IsSymbol Then
         s &= " Symbol = '" + puce.Symbol.Fichier + "' "
      Else
         s &= " Puce = " + puce.Puce.ToString + " " + puce.Back.GetSyntaxeCOUCHEMSH("BORD")
      End If

      s &= " ;"

      Return s

   End Function

   ''' <summary>
   ''' Background syntax taken from ArrierePlan, written as a BORD layer and ended with " ;".
   ''' </summary>
   Public Overrides Function GetSyntaxeBackground() As String
      Return "SeriesBack " + ArrierePlan.GetSyntaxeCOUCHEMSH("BORD") + " ;"
   End Function

   ''' <summary>
   ''' Computes bounds from the same point positions Draw uses for markers. AddCurve with tension 0
   ''' draws straight segments, so the path bounds are those of the points. The assignment sits
   ''' inside the series loop, so RectVrai and Rect end up with the bounds of the last series
   ''' enumerated; with no series they are left unchanged.
   ''' </summary>
   Public Sub InitRectangle()

      If mSeries.mSeries.Count > 0 Then
         For Each pair As System.Collections.DictionaryEntry In mSeries.mSeries

            Dim s As MySerie = CType(pair.Value, MySerie)

            Dim tpa As New Parseur.GeoProjections.MyTriPointArray


            For k As Integer = 0 To s.Count - 1

               Dim X As MyValue = mSeries.mX(k)
               Dim Point As MyValue = s(k)
               If Point.mIsMissing Then Continue For

               If mSeries.mX.IsString Or mSeries.mX.Count = 0 Then
                  tpa.AddSansBounds(New Parseur.GeoProjections.MyTriPoint(CoordX(k + 1), CoordY(CSng(Point.Valeur))))

               Else
                  If X Is Nothing OrElse X.mIsMissing Then Continue For
                  tpa.AddSansBounds(New Parseur.GeoProjections.MyTriPoint(CoordX(CSng(X.Valeur)), CoordY(CSng(Point.Valeur))))
               End If

            Next

            Dim tab() As PointF = tpa.ToTableauPointf
            Dim g As System.Drawing.Drawing2D.GraphicsPath

            g = New System.Drawing.Drawing2D.GraphicsPath

            g.AddCurve(tab, 0.0!)
            RectVrai = g.GetBounds
            ' Ceiling rounds each value up, so (10.2, 5.7, 30.1, 4.0) becomes (11, 6, 31, 4).
            Rect = Rectangle.Ceiling(RectVrai)
            g.Dispose()
         Next


      End If
   End Sub

   ''' <summary>
   ''' Tests the point against the boxes from the last Draw and returns on the first hit in drawing
   ''' order. The input is scaled by Rapport, and each box is shifted by RectCentre to match. For
   ''' example, Rapport (2, 2) and input (30, 15) give (60, 30); a stored box at (48, 18) with
   ''' RectCentre at (10, 10) becomes (58, 28, 4, 4), which contains that point.
   ''' </summary>
   Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean

      If mSerieBounds.Count = 4 Then

         Dim px As Single = x * Rapport.X
         Dim py As Single = y * Rapport.Y

         For i As Integer = 0 To mSerieBounds("X").Count - 1

            Dim X1 As Integer = CInt(mSerieBounds("X")(i).Valeur)
            Dim Y1 As Integer = CInt(mSerieBounds("Y")(i).Valeur)
            Dim W1 As Integer = CInt(mSerieBounds("WIDTH")(i).Valeur)
            Dim H1 As Integer = CInt(mSerieBounds("HEIGHT")(i).Valeur)

            Rect = New Rectangle(X1 + RectCentre.X, Y1 + RectCentre.Y, W1, H1)
            If Rect.Contains(CInt(px), CInt(py)) Then

               ' The hit index is kept for GetFirstPoint, and Rect is left as the hit box shifted
               ' back to coordinates relative to RectCentre.
               mSelectedIndex = i
               Rect = New Rectangle(CInt(Rect.X - RectCentre.X), CInt(Rect.Y - RectCentre.Y), Rect.Width, Rect.Height)
               Return True
            End If
         Next
      End If
      ' A miss, or the absence of boxes, clears the selection.
      mSelectedIndex = -1
      Return False
   End Function


   ''' <summary>
   ''' Returns the centre of the selected box in the same shifted coordinates that IsOnObject tests,
   ''' converted by GetCoordFromPetitGraph, or an empty PointF when nothing valid is selected. For
   ''' example, a box (48, 18, 4, 4) with RectCentre (10, 10) gives (52, 22) before conversion.
   ''' </summary>
   Public Overrides Function GetFirstPoint() As System.Drawing.PointF
      If mSerieBounds.Count() = 4 AndAlso mSelectedIndex >= 0 AndAlso mSerieBounds("X").Count > mSelectedIndex Then
         Dim X1 As Integer = CInt(mSerieBounds("X")(mSelectedIndex).Valeur)
         Dim Y1 As Integer = CInt(mSerieBounds("Y")(mSelectedIndex).Valeur)
         Dim W1 As Integer = CInt(mSerieBounds("WIDTH")(mSelectedIndex).Valeur)
         Dim H1 As Integer = CInt(mSerieBounds("HEIGHT")(mSelectedIndex).Valeur)

         Dim PC As New PointF(CSng(X1 + W1 / 2 + RectCentre.X), CSng(Y1 + H1 / 2 + RectCentre.Y))
         PC = GetCoordFromPetitGraph(PC.X, PC.Y)
         Return PC
      End If
      Return New PointF
   End Function


#End Region


#Region " Clone "
   ''' <summary>
   ''' Built with New(False) so no saved style is loaded into it. Appearance and data are cloned,
   ''' layout and scaling fields are copied by assignment, and mSerieBounds and mSelectedIndex start
   ''' fresh from their initializers.
   ''' </summary>
   Public Overrides Function Clone() As Object
      Dim Copie As New MyLigne(False)

      Copie.Nom = Nom
      Copie.mIsPoint = mIsPoint
      Copie.mPuce = CType(mPuce.Clone, MyPuce)
      Copie.Groupe = Groupe

      Copie.mBack = CType(mBack.Clone, MyBackground)
      Copie.mSeries = CType(mSeries.Clone, MyGraphSerie)
      Copie.mDataSource = CType(mDataSource.Clone, MyDataSource)

      Copie.mSchema = CType(mSchema.Clone, MySchemaCouleur)
      Copie.mSchemaBordure = CType(mSchemaBordure.Clone, MySchemaBord)
      Copie.mIsSchema = mIsSchema

      Copie.mLegend = CType(mLegend.Clone, MyLegend)
      Copie.PoliceAbscisses = PoliceAbscisses.Clone()
      Copie.mPoliceValeurs = mPoliceValeurs.Clone()
      Copie.mIsAbscisseLabel = mIsAbscisseLabel
      Copie.mIsValuesLabel = mIsValuesLabel

      Copie.RectCentre = Me.RectCentre
      Copie.RectBas = Me.RectBas
      Copie.RectGauche = Me.RectGauche
      Copie.RectTitre = Me.RectTitre
      Copie.Unite = Me.Unite
      Copie.Coord1 = Me.Coord1
      Copie.Coord2 = Me.Coord2
      Copie.Min = Me.Min
      Copie.Max = Me.Max
      Copie.Rapport = Me.Rapport
      Copie.RapportImpression = Me.RapportImpression

      Return Copie
   End Function

#End Region

End Class
