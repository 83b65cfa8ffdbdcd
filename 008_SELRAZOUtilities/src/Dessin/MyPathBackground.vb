' Defines a drawable style for graphics paths made of an interior fill (Back) and a border (Bord),
' always drawn in that order. Named styles come from two places: XML resources embedded in the
' executing assembly and "Background.<name>.xml" files in the COULEURS library folder. GetListe
' merges both into shared, index-aligned caches: sorted names (Liste), embedded flags
' (ListeAssembly), loaded objects (ListeObjet) and 48x24 previews (ImageListeImages). Open,
' NomExist and IsNamed read those caches. SetProcOptions builds a style from BACKGROUND procedure
' options and saves it, and SaveXML then rebuilds the caches so the new name is visible at once.
Imports SELRAZO.Utilities.Formes.Proprietes
Imports System.Xml.XPath
Imports SELRAZO.Parseur
Imports SELRAZO.Config

Namespace Dessin
<System.Serializable()> _
Public Class MyPathBackground
    Implements System.Runtime.Serialization.ISerializable, System.ICloneable, IClipBoardable, SELRAZO.Config.IBackground

#Region "DECLARATIONS"
    ''' <summary>
    ''' Border part, drawn after the interior; copy operations below replace it with a clone of the
    ''' source's border rather than sharing it.
    ''' </summary>
    Public Bord As MyBordReseau = New MyBordReseau(False)
    ''' <summary>
    ''' Interior fill part, drawn first so the border stays on top of it.
    ''' </summary>
    Public Back As MyBackPathInterieur = New MyBackPathInterieur(False)
    ''' <summary>
    ''' Name of the catalogued background this instance matches, or empty or Nothing when unnamed;
    ''' IsNamed may fill it in as a side effect.
    ''' </summary>
    Public Nom As String
    ''' <summary>
    ''' Sorted catalogue of every known name, built lazily by GetListe; position i here is also
    ''' position i in ListeAssembly, ListeObjet and ImageListeImages.
    ''' </summary>
    Public Shared Liste As ArrayList
    ''' <summary>
    ''' One 48x24 preview bitmap per catalogue entry, drawn by GetListe in the same order as Liste.
    ''' </summary>
    Public Shared ImageListeImages As ArrayList
    ''' <summary>
    ''' Raised with progress and warning lines while SetProcOptions runs.
    ''' </summary>
    Public Event InfoLog(ByVal Info As String)
#End Region

  ''' <summary>
  ''' True at index i when Liste(i) comes from the embedded Liste.xml resource rather than from a
  ''' user file.
  ''' </summary>
  Private Shared ListeAssembly As MyBooleanArray
  ''' <summary>
  ''' Loaded instance for each catalogue name; Open returns these objects themselves, so a caller
  ''' that edits one edits the cache.
  ''' </summary>
  Private Shared ListeObjet As List(Of MyPathBackground)

#Region "CREATION - INITIALISATION"
  ''' <summary>
  ''' Création
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New(ByVal HasInit As Boolean)
    ' HasInit True starts from a clone of the "Defaut" background; False keeps the blank parts,
    ' which the internal loaders use so that building an instance does not trigger a lookup of
    ' "Defaut".
    If HasInit Then
      Dim Back As MyPathBackground = Open("Defaut")
      If Back IsNot Nothing Then
        Nom = Back.Nom
        Me.GetProprietesFromBackground(Back)
      End If
    End If
  End Sub
  ''' <summary>
  ''' Parameterless form loads the default style; the serialization constructor and Open(Byte(),
  ''' Integer) rely on it.
  ''' </summary>
  Public Sub New()
    Me.New(True)
  End Sub
  ''' <summary>
  ''' Création d'un background à partir de son nom
  ''' </summary>
  ''' <param name="Nom"></param>
  ''' <remarks></remarks>
    Public Sub New(ByVal Nom As String)
        ' Only catalogued names are loaded (the first NomExist call builds the catalogue); an
        ' unknown name leaves blank parts and Nom unset.
        If NomExist(Nom) Then
            Dim Back As MyPathBackground = Open(Nom)
            If Back IsNot Nothing Then
                Me.Nom = Back.Nom
                GetProprietesFromBackground(Back)
            End If
        End If
    End Sub

  ''' <summary>
  ''' Création d'un background à partir d'un array de bytes
  ''' </summary>
  ''' <param name="B"></param>
  ''' <remarks></remarks>
    Public Sub New(ByVal B As Byte(), ByVal Index As Integer)
        ' Only the parts are copied from the decoded background, so Nom stays unset; if decoding
        ' fails, the parts stay blank.
        Dim Back As MyPathBackground = Open(B, Index)
        If Back IsNot Nothing Then
            GetProprietesFromBackground(Back)
        End If
    End Sub
#End Region

#Region "PROC"
  ''' <summary>
  ''' Steps run in a fixed order: validate NOM and REPLACE, optionally start from the OUVRE
  ''' background, overlay the ARRIEREPLAN and BORDURE options, then save under NomFond. Any
  ''' validation failure throws before anything is written.
  ''' </summary>
  Public Sub SetProcOptions(ByVal P As MyProc)
    Dim DateHeure As Date = Now
    Dim TempsTraitement As TimeSpan
    onInfoLog("")
    onInfoLog("")
    onInfoLog("NOTE:" & vbTab & "Début de la Proc BACKGROUND" & ", " & DateHeure.ToLongDateString & " " & DateHeure.ToLongTimeString)
    onInfoLog("")

    Dim NomFond As String
    'Option "NOM"
    If Not P.Item("NOM").IsInit Then
      Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer un arrière plan")
    End If
    NomFond = P.Item("NOM").GetString("")
    If NomFond = "" Then
      Throw New MyErreurException("Vous devez définir un nom avec l'option NOM pour créer un arrière plan")
    Else
      'S'il n'y a pas l'option REPLACE 
      If Not P.Item("REPLACE").IsInit Then
        'Un arrière plan portant ce nom ne doit pas exister
        If NomExist(NomFond) Then
          Throw New MyErreurException("L'arrière plan " & NomFond & " exite déjà. Utilisez l'option REPLACE pour le remplacer.")
        End If
      Else
        If IsAssembly(NomFond) Then
          Throw New MyErreurException("L'arrière plan " & NomFond & " est un interne à Cynorel et ne peut pas être modifié.")
        End If
      End If
    End If
    ' OUVRE NOM copies an existing background as the starting point; an unknown name only logs a
    ' warning and processing continues.
    If P.Item("OUVRE").IsInit Then
      If P.Item("OUVRE").Args("NOM").IsInit Then
        If NomExist(P.Item("OUVRE").Args("NOM").GetString("")) Then
          Dim B As MyPathBackground = Open(P.Item("OUVRE").Args("NOM").GetString(""))
          If B IsNot Nothing Then
            GetProprietesFrom(B)
          End If
        Else
          onInfoLog("ATTENTION:" & vbTab & "L'arrière plan prédéfini " & P.Item("OUVRE").Args("NOM").GetString("") & " n'existe pas.")
        End If
      End If
    End If
    ' The current parts are passed as defaults, so settings the options leave out keep the values
    ' from OUVRE or from the constructor.
    Back = MyBackPathInterieur.GetBackFromOption(P.Item("ARRIEREPLAN"), "", Back)
    Bord = MyBordReseau.GetBordFromOption(P.Item("BORDURE"), "", Bord)
    ' SaveXML writes the file, sets Nom and rebuilds the catalogue, so the new name is usable by
    ' Open and NomExist straight away.
    SaveXML(NomFond)
    onInfoLog("NOTE:" & vbTab & "L'arrière plan " & NomFond & " est créé.")
    TempsTraitement = System.DateTime.Now.Subtract(DateHeure)
    onInfoLog("")
    onInfoLog("NOTE:" & vbTab & "Fin de la Proc BACKGROUND, le traitement a pris : " + Fonctions.FormatIntervalTemps(TempsTraitement))
    onInfoLog("")
  End Sub
  Protected Sub onInfoLog(ByVal Info As String)
    RaiseEvent InfoLog(Info)
  End Sub
#End Region

#Region "DESSIN"
  ''' <summary>
  ''' Interior first, then border; only the border uses Closed.
  ''' </summary>
  Public Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P() As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean) Implements SELRAZO.Config.IBackground.Draw, IClipBoardable.Draw
    Back.Draw(g, P)
    Bord.Draw(g, P, Closed)
  End Sub
  Public Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean) Implements SELRAZO.Config.IBackground.Draw, IClipBoardable.Draw
    Back.Draw(g, P)
    Bord.Draw(g, P, Closed)
  End Sub
  ''' <summary>
  ''' This coordinate-based overload draws nothing.
  ''' </summary>
  Public Sub Draw(ByVal g As System.Drawing.Graphics, ByVal x As Double, ByVal y As Double) Implements IClipBoardable.Draw
  End Sub
#End Region

#Region "FONCTIONS DE LECTURE DES DONNEES"
  '################## BACKGROUND ##################
  Public Shared Function GetBackFromBytes(ByVal B() As Byte, ByVal Index As Integer) As MyBackPathInterieur
    ' Fields are read at fixed offsets relative to Index. The flag byte at Index+29 is expanded by
    ' MyConvert.GetBool, and bol(0) marks the section as present; otherwise a default interior is
    ' returned. Example: with Index = 100, the flags come from byte 129 and the first colour's RGB
    ' from bytes 169 to 171. An index past the array end throws, which Open(Byte(), Integer) turns
    ' into Nothing.
    Dim Back As New MyBackPathInterieur
    Dim bol() As Boolean

    'Option Backgroundon
    bol = MyConvert.GetBool(B(Index + 29))

    If bol(0) Then
      Back.IsBack = bol(1)
      ' Colours are stored as opaque RGB triples; the transparency flags bol(2) and bol(3) then
      ' override them.
      Back.Col1 = Color.FromArgb(CInt(B(Index + 69)), CInt(B(Index + 70)), CInt(B(Index + 71)))
      Back.Col2 = Color.FromArgb(CInt(B(Index + 72)), CInt(B(Index + 73)), CInt(B(Index + 74)))
      If bol(2) Then
        Back.Col1 = Color.Transparent
      End If
      If bol(3) Then
        Back.Col2 = Color.Transparent
      End If
      Back.IsHachure = bol(4)
      Back.IsDegrade = bol(5)
      Back.BackDegrade = CType(B(Index + 75), SELRAZO.Config.IBack.TypeDegrade)
      Back.TypeHachure = CType(B(Index + 76), System.Drawing.Drawing2D.HatchStyle)
      ' The centre is stored only for a centred radial gradient; other gradients keep the
      ' interior's default centre.
      If Back.BackDegrade = IBack.TypeDegrade.RadialCentre Then
        Back.Centre = New Point(CInt(B(Index + 67)), CInt(B(Index + 68)))
      End If
      ' Opacity is the raw byte, so it ranges from 0 to 255.
      Back.Opacite = B(Index + 77)
    End If

    Return Back
  End Function
  ''' <summary>
  ''' The border section is flagged by the byte at Index+30. Widths and spacings are two-byte
  ''' integers read by BitConverter in machine byte order. For example, with Index = 0, DWidth1
  ''' comes from bytes 86 and 87 and EspaceDot from bytes 94 and 95. The last field is at Index+99,
  ''' so the array needs at least Index+100 bytes.
  ''' </summary>
  Public Shared Function GetBordFromBytes(ByVal B() As Byte, ByVal Index As Integer) As MyBordReseau
    Dim Bord As New MyBordReseau
    Dim bol() As Boolean

    'Option BORDURE
    bol = MyConvert.GetBool(B(Index + 30))
    If bol(0) Then
      Bord.IsBord = bol(1)
      Bord.Color1 = Color.FromArgb(CInt(B(Index + 80)), CInt(B(Index + 81)), CInt(B(Index + 82)))
      Bord.Color2 = Color.FromArgb(CInt(B(Index + 83)), CInt(B(Index + 84)), CInt(B(Index + 85)))
      Bord.DWidth1 = BitConverter.ToInt16(B, Index + 86)
      Bord.DWidth2 = BitConverter.ToInt16(B, Index + 88)
      Bord.Espace1 = BitConverter.ToInt16(B, Index + 90)
      Bord.Espace2 = BitConverter.ToInt16(B, Index + 92)
      Bord.EspaceDot = BitConverter.ToInt16(B, Index + 94)
      Bord.LongueurDot = BitConverter.ToInt16(B, Index + 96)
      Bord.Pointille = CType(B(Index + 98), System.Drawing.Drawing2D.DashCap)
      Bord.mType = CType(B(Index + 99), SELRAZO.Config.IBord.TypeBordure)
    End If
    Return Bord
  End Function

  ''' <summary>
  ''' True when the "NOM" argument, or the prefixed form given to the second overload, is set on the
  ''' option.
  ''' </summary>
  Public Shared Function HasNom(ByVal Op As MyOption) As Boolean
    Return HasNom(Op, "")
  End Function
  Public Shared Function HasNom(ByVal Op As MyOption, ByVal Prefix As String) As Boolean
    If Op.Args(Prefix & "NOM").IsInit Then
      Return True
    End If
    Return False
  End Function
  Public Shared Function GetNom(ByVal Op As MyOption) As MyPathBackground
    Return GetNom(Op, "")
  End Function
  ''' <summary>
  ''' Returns whatever Open gives for the argument, which may be the shared cached instance rather
  ''' than a copy.
  ''' </summary>
  Public Shared Function GetNom(ByVal Op As MyOption, ByVal Prefix As String) As MyPathBackground
    Dim NomFond As String = Op.Args(Prefix & "NOM").GetString("")
    Return Open(NomFond)
  End Function

  ''' <summary>
  ''' Both SCHEMA and INDICESCHEMA must be set; this check ignores any prefix.
  ''' </summary>
  Public Shared Function HasSchema(ByVal Op As MyOption) As Boolean
    If Op.Args("SCHEMA").IsInit And Op.Args("INDICESCHEMA").IsInit Then
      Return True
    End If
    Return False
  End Function
  Public Shared Function GetSchema(ByVal Op As MyOption) As MyPathBackground
    Return GetSchema(Op, "")
  End Function
  ''' <summary>
  ''' Starts from the default style and replaces it with entry INDICESCHEMA of the colour schema
  ''' only when the schema opens and the index is in range. For example, an index of 3 on a
  ''' three-entry schema leaves the default. A missing schema name falls back to "Defaut" and a
  ''' missing index falls back to 0.
  ''' </summary>
  Public Shared Function GetSchema(ByVal Op As MyOption, ByVal Prefix As String) As MyPathBackground
    Dim Fond As New MyPathBackground
    If Op.Args(Prefix & "SCHEMA").IsInit And Op.Args(Prefix & "INDICESCHEMA").IsInit Then
      Dim L As SELRAZO.Utilities.Schemas.MySchemaCouleurs = Schemas.MySchemaCouleurs.Open(Op.Args(Prefix & "SCHEMA").GetString("Defaut"))
      If L IsNot Nothing Then
        Dim Ind As Integer = Op.Args(Prefix & "INDICESCHEMA").GetInteger(0)
        If Ind >= 0 And Ind < L.Count Then
          Fond.GetProprietesFromBackground(L(Ind).mBack)
        End If
      End If
    End If
    Return Fond
  End Function
  Public Shared Function GetFromOption(ByVal Op As MyOption, ByVal Defaut As MyPathBackground, ByVal WithName As Boolean) As MyPathBackground
    Return GetFromOption(Op, "", Defaut, WithName)
  End Function
  ''' <summary>
  ''' With WithName, a resolvable NOM argument wins outright and returns the catalogue object.
  ''' Otherwise the options are applied to Defaut itself, so the caller's object is modified and
  ''' returned rather than copied. Border arguments are looked up under Prefix &amp; "BORD".
  ''' </summary>
  Public Shared Function GetFromOption(ByVal Op As MyOption, ByVal Prefix As String, ByVal Defaut As MyPathBackground, ByVal WithName As Boolean) As MyPathBackground
    If WithName And HasNom(Op, Prefix) Then
      Dim Fond As MyPathBackground = GetNom(Op, Prefix)
      If Fond IsNot Nothing Then
        Return Fond
      End If
    End If

    ' Same reference as Defaut, not a clone.
    Dim New_Fond As MyPathBackground = Defaut

    '########## BACKGROUND
    New_Fond.Back = MyBackPathInterieur.GetBackFromOption(Op, Prefix, New_Fond.Back)
    '########## BORDURE RESEAU
    New_Fond.Bord = MyBordReseau.GetBordFromOption(Op, Prefix & "BORD", New_Fond.Bord)

    Return New_Fond
  End Function
  ''' <summary>
  ''' The same table row is parsed by both parts, each taking its own columns.
  ''' </summary>
  Public Sub GetProprietesFromLigneTable(ByVal St() As String, ByVal Vars As SELRAZO.Parseur.MyVariables)
    Back.GetProprietesFromLigneTable(St, Vars)
    Bord.GetProprietesFromLigneTable(St, Vars)
  End Sub
  Public Sub SetProprietesToVars(ByRef Vars As SELRAZO.Parseur.MyVariables)
    Back.SetProprietesToVars(Vars)
    Bord.SetProprietesToVars(Vars)
  End Sub
#End Region

#Region "REBRANCHEMENT DES PROPRIETES"
  ''' <summary>
  ''' Takes the name and clones of both parts, so later edits to this instance do not reach B.
  ''' </summary>
  Public Sub GetProprietesFromLegend(ByVal B As MyPathBackground)
    Nom = B.Nom
    Back = CType(B.Back.Clone(), MyBackPathInterieur)
    Bord = CType(B.Bord.Clone(), MyBordReseau)
  End Sub
  ''' <summary>
  ''' Same copy as GetProprietesFromLegend; the constructors, Open callers and dialogs use this one.
  ''' </summary>
  Public Sub GetProprietesFromBackground(ByVal B As MyPathBackground)
    Nom = B.Nom
    Bord = CType(B.Bord.Clone, MyBordReseau)
    Back = CType(B.Back.Clone, MyBackPathInterieur)
  End Sub
  ''' <summary>
  ''' A full background replaces everything; a border replaces only Bord; a bullet (MyPuce)
  ''' contributes its mBack. Any other type is ignored without error.
  ''' </summary>
  Public Sub GetProprietesFrom(ByVal Ob As IClipBoardable) Implements IClipBoardable.GetProprietesFrom
    If TypeOf Ob Is MyPathBackground Then
      Dim B As MyPathBackground = CType(Ob, MyPathBackground)
      Me.GetProprietesFromBackground(B)
    ElseIf TypeOf Ob Is MyBordReseau Then
      Dim B As MyBordReseau = CType(Ob, MyBordReseau)
      Bord = CType(B.Clone, MyBordReseau)
    ElseIf TypeOf Ob Is MyPuce Then
      Dim P As MyPuce = CType(Ob, MyPuce)
      Me.GetProprietesFromBackground(P.mBack)
    End If
  End Sub
  ''' <summary>
  ''' Compares only the two parts and never Nom. An argument of another type counts as equal.
  ''' </summary>
  Public Function Egale(ByVal Ob As IClipBoardable) As Boolean Implements IClipBoardable.Egale
    If TypeOf Ob Is MyPathBackground Then
      Dim B As MyPathBackground = CType(Ob, MyPathBackground)
      If Not Back.Egale(B.Back) Then Return False
      If Not Bord.Egale(B.Bord) Then Return False
    End If
    Return True
  End Function
#End Region

#Region "SYNTAXE COUCHEMSH"
  ''' <summary>
  ''' A style matching a catalogued one is written only as a name reference; otherwise both parts
  ''' are written in full, with border keywords prefixed by PrefixeBord. Calling IsNamed here may
  ''' set Nom.
  ''' </summary>
  Public Function GetSyntaxeCOUCHEMSH(ByVal PrefixeBord As String) As String
    Dim St As String = ""
    If IsNamed() Then
      St &= " Nom = '" & Nom & "'"
    Else
      St &= Back.GetSyntaxeCOUCHEMSH
      St &= Bord.GetSyntaxeCOUCHEMSH(PrefixeBord)
    End If
    Return St
  End Function
  ''' <summary>
  ''' The parameter Nom is used only when this style is unnamed; a matching catalogued name wins.
  ''' Both parts are always written in full, and Replace is always emitted so that rerunning the
  ''' script overwrites the saved background.
  ''' </summary>
  Public Function GetSyntaxeBackground(ByVal Nom As String) As String
    Dim St As String = "Proc BACKGROUND ;" & vbCrLf

    If IsNamed() Then
      St &= " Nom " & Me.Nom & " ;" & vbCrLf
    Else
      St &= " Nom " & Nom & " ;" & vbCrLf
    End If
    St &= "  ArrierePlan " & Back.GetSyntaxeCOUCHEMSH & " ;" & vbCrLf
    St &= "  Bordure " & Bord.GetSyntaxeCOUCHEMSH("") & " ;" & vbCrLf
    St &= "  Replace ;" & vbCrLf
    St &= "Finproc ;"

    Return St
  End Function
#End Region

  ''' <summary>
  ''' Returns True only when the dialog ends with OK, and closes the form in both cases. Because
  ''' GetProprietesFromBackground copies the dialog object's Nom, blanking that Nom for unnamed
  ''' results is what leaves this instance unnamed.
  ''' </summary>
  Public Function SetBackground() As Boolean
    Dim Form As New BackZones(Me)
    If Form.ShowDialog = DialogResult.OK Then
      Nom = ""
      If Form.mBack.IsNamed Then
        Nom = Form.mBack.Nom
      Else
        Form.mBack.Nom = ""
      End If
      GetProprietesFromBackground(Form.mBack)
      Form.Close()
      Return True
    End If
    Form.Close()
    Return False
  End Function
  ''' <summary>
  ''' Same flow as SetBackground, using the BackFlux dialog.
  ''' </summary>
  Public Function SetFluxBackground() As Boolean
    Dim Form As New BackFlux(Me)
    If Form.ShowDialog = DialogResult.OK Then
      Nom = ""
      If Form.mBack.IsNamed Then
        Nom = Form.mBack.Nom
      Else
        Form.mBack.Nom = ""
      End If
      GetProprietesFromBackground(Form.mBack)
      Form.Close()
      Return True
    End If
    Form.Close()
    Return False
  End Function
  ''' <summary>
  ''' Opens the border part's own editor and returns its result.
  ''' </summary>
  Public Function SetBordures() As Boolean
    Return Bord.SetBordure
  End Function
  ''' <summary>
  ''' Opens the interior part's own editor and returns its result.
  ''' </summary>
  Public Function SetInterieur() As Boolean
    Return Back.SetInterieur
  End Function

#Region "SAUVEGARDE ET CHARGEMENT XML"
  ''' <summary>
  ''' Reads the embedded Liste.xml resource and builds one instance per Backgrounds/Background node.
  ''' Each one is created with HasInit False, so no default lookup happens during catalogue
  ''' building.
  ''' </summary>
  Public Shared Function GetXMLAssembly() As List(Of MyPathBackground)
    Dim Ass As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
    Dim S As IO.Stream = Ass.GetManifestResourceStream("SELRAZO.Utilities.Backgrounds.Liste.xml")
    Dim XPDoc As New XPathDocument(S)
    Dim XPNav As XPathNavigator = XPDoc.CreateNavigator
    Dim It As XPathNodeIterator = XPNav.Select("Backgrounds/Background")
    Dim lCouleur As New List(Of MyPathBackground)
    While It.MoveNext
      Dim Background As New MyPathBackground(False)
      Background.SetXMLAll(It)
      lCouleur.Add(Background)
    End While
    Return lCouleur
  End Function
  ''' <summary>
  ''' Writes every embedded entry of the cache to a file located by RenvoiFichier. It relies on
  ''' GetListe having already filled Liste, ListeAssembly and ListeObjet, whose indices must line
  ''' up.
  ''' </summary>
  Public Shared Sub CreateAssemblyFile()
    Dim FileScreen As IO.FileStream
    Dim FileSW As IO.StreamWriter
    Dim FileConfig As String = SELRAZO.Config.Fonctions.RenvoiFichier("COULEURS.Backgrounds.Liste.xml")
    Dim St As New System.Text.StringBuilder
    St.Append("<?xml version='1.0' encoding='UTF-8'?>")
    St.Append(vbCrLf)
    St.Append(vbCrLf)
    Dim niveau As Integer = 0
    FileScreen = New IO.FileStream(FileConfig, IO.FileMode.Create)
    FileSW = New System.IO.StreamWriter(FileScreen)
    'Print les infos annexes
    MyXML.SetBaliseOuvre(St, niveau, "Backgrounds")
    For i As Integer = 0 To Liste.Count - 1
      If ListeAssembly.Item(i) Then
        St.Append(ListeObjet.Item(i).GetXMLAll(1))
      End If
    Next
    MyXML.SetBaliseFerme(St, niveau, "Backgrounds")
    FileSW.Write(St)
    FileSW.Close()
    FileScreen.Close()
  End Sub
  ''Assembly
  Public Function GetXMLAll(ByVal niveau As Integer) As String
    Dim i As Integer
    Dim St As New System.Text.StringBuilder
    Dim tab As String = ""
    Dim tab1 As String
    For i = 1 To niveau : tab &= vbTab : Next i : tab1 = tab & vbTab
    St.Append(tab & "<Background Nom=""" & Nom & """>" & vbCrLf)
    St.Append(Back.GetXML(False, niveau + 1))
    St.Append(Bord.GetXML(False, niveau + 1))
    MyXML.SetBaliseFerme(St, niveau, "Background")
    Return St.ToString
  End Function
  ''' <summary>
  ''' Reads the Nom attribute and the first Back and Bord children; a missing child leaves that part
  ''' unchanged.
  ''' </summary>
  Public Sub SetXMLAll(ByVal It As XPathNodeIterator)
    Dim ItTemp As XPathNodeIterator
    Dim Na As String = It.Current.GetAttribute("Nom", "")
    If Na <> "" Then Nom = Na
    ItTemp = It.Current.Select("Back")
    If ItTemp.MoveNext Then
      Back.SetXML(ItTemp)
    End If
    ItTemp = It.Current.Select("Bord")
    If ItTemp.MoveNext Then
      Bord.SetXML(ItTemp)
    End If
  End Sub
  ''Named
  Public Function IsNamed() As Boolean
    Dim OK As Boolean = False
    If Nom <> "" Then
      If NomExist(Nom) Then
        Dim B As MyPathBackground = Open(Nom)
        If B.Egale(Me) Then OK = True
      End If
    Else
      Nom = GetName(Me)
      If Nom <> "" Then
        OK = True
      End If
    End If
    Return OK
  End Function
  ''' <summary>
  ''' Returns the first equal entry in sorted catalogue order, or "" if none matches. ListeObjet
  ''' must already have been built by GetListe.
  ''' </summary>
  Public Shared Function GetName(ByVal B As MyPathBackground) As String
    For i As Integer = 0 To ListeObjet.Count - 1
      If B.Egale(ListeObjet.Item(i)) Then
        Return ListeObjet.Item(i).Nom
      End If
    Next
    Return ""
  End Function
  ''' <summary>
  ''' Reverse of GetXML: a Nom attribute is a reference resolved through Open, and an unknown name
  ''' leaves this instance unchanged. Without the attribute, the inline Back and Bord children are
  ''' read.
  ''' </summary>
  Public Sub SetXML(ByVal It As XPathNodeIterator)
    Dim n As String = It.Current.GetAttribute("Nom", "")
    If n <> "" Then
      Dim C1 As MyPathBackground = Open(n)
      If C1 IsNot Nothing Then
        GetProprietesFromBackground(C1)
        Nom = n
      End If
    Else
      Dim ItTemp As XPathNodeIterator = It.Current.Select("Back")
      If ItTemp.MoveNext Then
        Back.SetXML(ItTemp)
      End If
      ItTemp = It.Current.Select("Bord")
      If ItTemp.MoveNext Then
        Bord.SetXML(ItTemp)
      End If
    End If
  End Sub
  ''' <summary>
  ''' Nom is set first and each Root/Background node is then applied in document order, so a named
  ''' node can overwrite it. With Root = "" the path is "/Background", the document's root element.
  ''' </summary>
  Public Sub SetXML(ByVal xPathDoc As XPathDocument, ByVal Root As String, ByVal Nom As String)
    Me.Nom = Nom

    Dim root_nav As XPathNavigator = xPathDoc.CreateNavigator()
    Dim nodes As XPathNodeIterator = root_nav.Select(Root & "/Background")
    While nodes.MoveNext
      SetXML(nodes)
    End While
  End Sub
  ''' <summary>
  ''' Self-closing reference element carrying only the name.
  ''' </summary>
  Private Function GetXMLNamed(ByVal niveau As Integer) As String
    Dim St As String = ""
    Dim tab As String = ""
    Dim tab1 As String = ""
    For i As Integer = 1 To niveau : tab &= vbTab : Next i
    St &= tab & "<Background Nom=""" & Nom & """/>" & vbCrLf
    Return St
  End Function
  ''' <summary>
  ''' With IsHeader, the full content is always written, even for a named style, so saved files
  ''' stand alone. Embedded output (IsHeader False) shrinks to a name reference when IsNamed
  ''' succeeds.
  ''' </summary>
  Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
    Dim i As Integer
    Dim St As New System.Text.StringBuilder
    Dim tab As String = ""
    Dim tab1 As String
    For i = 1 To niveau : tab &= vbTab : Next i : tab1 = tab & vbTab
    If IsHeader Then
      St.Append("<?xml version='1.0' encoding='UTF-8'?>")
      St.Append(vbCrLf)
      St.Append(vbCrLf)
    End If
    If Not IsHeader And IsNamed() Then
      St.Append(GetXMLNamed(niveau))
    Else
      MyXML.SetBaliseOuvre(St, niveau, "Background")
      St.Append(Back.GetXML(False, niveau + 1))
      St.Append(Bord.GetXML(False, niveau + 1))
      MyXML.SetBaliseFerme(St, niveau, "Background")
    End If
    Return St.ToString
  End Function
  ''' <summary>
  ''' FileMode.Create overwrites any existing file of that name. Nom is assigned only after the file
  ''' is written, then the catalogue is rebuilt so the name resolves.
  ''' </summary>
  Public Sub SaveXML(ByVal Nom As String)
    Dim FileScreen As IO.FileStream
    Dim FileSW As IO.StreamWriter
    Dim FileBack As String = SELRAZO.Config.Fonctions.RenvoiFichier("COULEURS.Background." & Nom, "")
    FileBack &= ".xml"
    FileScreen = New IO.FileStream(FileBack, IO.FileMode.Create)
    FileSW = New System.IO.StreamWriter(FileScreen)
    FileSW.Write(GetXML(True, 0))
    FileSW.Close()
    FileScreen.Close()
    Me.Nom = Nom
    GetListe(True)
  End Sub
  ''' <summary>
  ''' Returns Nothing when the file is absent, cannot be parsed or fails in SetXML; otherwise
  ''' returns a fresh instance.
  ''' </summary>
  Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyPathBackground
    Dim Background As New MyPathBackground(False)
    If IO.File.Exists(Path) Then
      ' The document is parsed inside the Try, so parse errors and errors raised by SetXML become
      ' Nothing. The stream is closed on both paths.
      Dim S As New IO.FileStream(Path, IO.FileMode.Open, IO.FileAccess.Read)
      Try
        Dim XPDoc As New XPathDocument(S)
        Background.SetXML(XPDoc, "", Nom)
      Catch ex As Exception
        S.Close()
        Return Nothing
      End Try
      S.Close()
      Return Background
    End If
    Return Nothing
  End Function
  ''' <summary>
  ''' Any exception while reading, such as an Index too close to the end of B, yields Nothing. Nom
  ''' keeps whatever the default constructor loaded.
  ''' </summary>
  Public Shared Function Open(ByVal B() As Byte, ByVal Index As Integer) As MyPathBackground
    Dim FPath As New MyPathBackground
    Try
      FPath.Back = GetBackFromBytes(B, Index)
      FPath.Bord = GetBordFromBytes(B, Index)
    Catch ex As Exception
      Return Nothing
    End Try
    Return FPath
  End Function
  ''' <summary>
  ''' Embedded styles are read from the "SELRAZO.Utilities.Background.&lt;Nom&gt;.xml" resource. For
  ''' a user style, a missing or unreadable file falls back to a new instance built by name from
  ''' "Defaut".
  ''' </summary>
  Public Shared Function Open(ByVal Nom As String, ByVal IsAssembly As Boolean) As MyPathBackground
    If IsAssembly Then
      Dim Ass As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
      Dim B As MyPathBackground = Open(Ass.GetManifestResourceStream("SELRAZO.Utilities.Background." & Nom & ".xml"), Nom)
      B.Nom = Nom
      Return B
    Else
      Dim FileBack As String = SELRAZO.Config.Fonctions.RenvoiFichier("COULEURS.Background." & Nom, "")
      FileBack &= ".xml"
      Dim Back As MyPathBackground = OpenPath(FileBack, Nom)
      If Back IsNot Nothing Then
        Back.Nom = Nom
        Return Back
      Else
        ' Retourne un fond par défaut
        Return New MyPathBackground("Defaut")
      End If
    End If
  End Function
  ''' <summary>
  ''' Checks the cache first, case-insensitively, and returns the cached object itself. On a miss,
  ''' IsAssemblyListe builds the catalogue if needed and selects the resource or file source.
  ''' </summary>
  Public Shared Function Open(ByVal Nom As String) As MyPathBackground
    Dim Ia As Boolean
    If ListeObjet IsNot Nothing Then
      For i As Integer = 0 To ListeObjet.Count - 1
        If ListeObjet.Item(i).Nom.ToUpper = Nom.ToUpper Then
          Return ListeObjet.Item(i)
        End If
      Next
    End If
    Ia = IsAssemblyListe(Nom)
    Return Open(Nom, Ia)
  End Function
  ''' <summary>
  ''' The document is parsed outside the Try, so parse errors reach the caller; only SetXML failures
  ''' become Nothing.
  ''' </summary>
  Public Shared Function Open(ByVal IOStream As System.IO.Stream, ByVal Nom As String) As MyPathBackground
    Dim XPDoc As New XPathDocument(IOStream)
    Dim Back As New MyPathBackground(False)
    Try
      Back.SetXML(XPDoc, "", Nom)
    Catch ex As Exception
      Return Nothing
    End Try
    Return Back
  End Function
  ''' <summary>
  ''' Case-insensitive search of the catalogue, which is built on the first call.
  ''' </summary>
  Public Shared Function NomExist(ByVal Nom As String) As Boolean
    Dim L As ArrayList = GetListe(False)
    For i As Integer = 0 To L.Count - 1
      If Nom.ToUpper = CStr(L.Item(i)).ToUpper Then
        Return True
      End If
    Next
    Return False
  End Function
  ''' <summary>
  ''' Embedded backgrounds are never deleted. A user file is removed only if IsUserFile confirms
  ''' that it exists and loads, after which the catalogue is rebuilt so the name disappears.
  ''' </summary>
  Public Shared Function Delete(ByVal Nom As String) As Boolean
    If IsAssembly(Nom) Then Return False
    If IsUserFile(Nom) Then
      Dim FileBack As String = SELRAZO.Config.Fonctions.RenvoiFichier("COULEURS.Background." & Nom, "")
      FileBack &= ".xml"
      IO.File.Delete(FileBack)
      GetListe(True)
      Return True
    End If
    Return False
  End Function
  ''FILE
  Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
    If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
      If IO.Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
        Dim mDirInfo As New System.IO.DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
        Dim mFilesInfo() As IO.FileInfo = mDirInfo.GetFiles("*.xml")
        If mFilesInfo.Length > 0 Then
          For Each Fi As IO.FileInfo In mFilesInfo
            ' Drops the last extension, so "BACKGROUND.Bleu.xml" becomes "BACKGROUND.Bleu";
            ' removing the 11-character prefix below then leaves "Bleu".
            Dim St As String = Fi.Name.Substring(0, Fi.Name.LastIndexOf("."))

            'on vérifie si le fichier commence par "BACKGROUND." = 11 caractères
            If St.ToUpper.StartsWith("BACKGROUND.") Then
              St = St.Substring(11)
              'si le nom rentré par l'utilisateur existe
              If St.ToUpper = Nom.ToUpper Then
                Dim FileBack As String = SELRAZO.Config.Fonctions.RenvoiFichier("COULEURS.Background." & Nom, "")
                FileBack &= ".xml"
                Dim Background As MyPathBackground = OpenPath(FileBack, Nom)
                If Background IsNot Nothing Then
                  Return True
                End If
              End If
            End If
          Next
        End If
      End If
    End If
    Return False
  End Function
  ''ASSEMBLY
  Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
    Dim Ass As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
    For Each st2 As String In Ass.GetManifestResourceNames
      Dim St As String = st2.Remove(st2.Length - 4, 4)
      If St.ToUpper = "SELRAZO.UTILITIES.BACKGROUND." & Nom.ToUpper Then
        Return True
      End If
    Next
    Return False
  End Function
  ''' <summary>
  ''' Returns the embedded flag at the same catalogue index, or False for a name not in the
  ''' catalogue.
  ''' </summary>
  Private Shared Function IsAssemblyListe(ByVal Nom As String) As Boolean
    Dim L As ArrayList = GetListe(False)
    For i As Integer = 0 To L.Count - 1
      If Nom.ToUpper = CStr(L.Item(i)).ToUpper Then
        Return ListeAssembly(i)
      End If
    Next

    Return False
  End Function
  ''' <summary>
  ''' Builds the resource name using the catalogue's spelling of the name; returns "" for user or
  ''' unknown names.
  ''' </summary>
  Public Shared Function GetAssemblyName(ByVal Nom As String) As String
    Dim L As ArrayList = GetListe(False)
    For i As Integer = 0 To L.Count - 1
      If ListeAssembly(i) AndAlso Nom.ToUpper = CStr(L.Item(i)).ToUpper Then
        Return "SELRAZO.Utilities.Background." & CStr(L.Item(i)) & ".xml"
      End If
    Next
    Return ""
  End Function
  ''BOTH
  Public Shared Function GetListe(ByVal Reinit As Boolean) As ArrayList
    If Reinit Or Liste Is Nothing Then
      Liste = New ArrayList
      Dim Root As String = "Background"
      Dim lCouleur As List(Of MyPathBackground) = GetXMLAssembly()
      Dim lCouleurNom As New List(Of String)
      For i As Integer = 0 To lCouleur.Count - 1
        Liste.Add(lCouleur(i).Nom)
        lCouleurNom.Add(lCouleur(i).Nom)
      Next

      If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
        If IO.Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
          Dim mDirInfo As New System.IO.DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
          Dim mFilesInfo() As IO.FileInfo = mDirInfo.GetFiles("*.xml")
          If mFilesInfo.Length > 0 Then
            For Each Fi2 As IO.FileInfo In mFilesInfo
              Dim Ext As String = Fi2.Extension.ToUpper
              'on vérifie si c'est un fichier xml
              If Ext = ".XML" Then
                'on vérifie si le fichier commence par "BACKGROUND." = 11 caractères
                'et vérifie si c'est un background
                If Fi2.Name.ToUpper.StartsWith("BACKGROUND.") Then
                  'on ne continue que si ce n'est pas un background de l'assembly
                  If Not IsAssembly(Fi2.Name.Substring(11, Fi2.Name.LastIndexOf(".") - 11)) Then
                    ' For "Background.Vert.xml", LastIndexOf(".") is 15, so Substring(11, 4) gives
                    ' "Vert".
                    Liste.Add(Fi2.Name.Substring(11, Fi2.Name.LastIndexOf(".") - 11))
                  End If
                End If
              End If
            Next
          End If
        End If
      End If
      Liste.Sort()

      ' Preview shape, the same 48x24 size as each bitmap.
      Dim GrPath As New System.Drawing.Drawing2D.GraphicsPath
      GrPath.AddRectangle(New Rectangle(0, 0, 48, 24))

      ListeObjet = New List(Of MyPathBackground)
      ImageListeImages = New ArrayList
      'on vide au cas ou des images sont chargés
      ImageListeImages.Clear()
      ListeAssembly = New MyBooleanArray
      For i As Integer = 0 To Liste.Count - 1
        ' Contains is case-sensitive, matching the exact names read from Liste.xml.
        If lCouleurNom.Contains(CStr(Liste(i))) Then
          ListeAssembly.Add(True)
        Else
          ListeAssembly.Add(False)
        End If
      Next

      For i As Integer = 0 To Liste.Count - 1
        Dim BM As New Bitmap(48, 24)
        Dim g As Graphics = Graphics.FromImage(BM)
        Dim bg As MyPathBackground = Nothing
        ' Embedded entries reuse the objects already parsed from Liste.xml. User entries are
        ' loaded from their file, which falls back to a "Defaut" instance if the file is
        ' unreadable.
        If ListeAssembly.Item(i) Then
          bg = lCouleur.Item(lCouleurNom.IndexOf(CStr(Liste(i))))
        Else
          bg = Open(CStr(Liste(i)), ListeAssembly.Item(i))
        End If
        ListeObjet.Add(bg)
        ' Each preview is drawn as a closed path; the Graphics is disposed but the bitmap is kept
        ' in ImageListeImages.
        bg.Draw(g, GrPath, True)
        g.Dispose()
        ImageListeImages.Add(BM)
      Next
      GrPath.Dispose()
    End If
    Return Liste
  End Function
#End Region

#Region "CLONAGE"
  ''' <summary>
  ''' Built with HasInit False to skip the default lookup; name copied, both parts cloned.
  ''' </summary>
  Public Function Clone() As Object Implements System.ICloneable.Clone, IClipBoardable.Clone

    Dim Fond As New MyPathBackground(False)
    Fond.Nom = Nom
    Fond.Bord = CType(Bord.Clone(), MyBordReseau)
    Fond.Back = CType(Back.Clone(), MyBackPathInterieur)

    Return Fond
  End Function
  ''' <summary>
  ''' Always returns Nothing.
  ''' </summary>
  Public Function CloneSansPositions(ByVal Ob As Object) As Object Implements IClipBoardable.CloneSansPositions
    Return Nothing
  End Function
#End Region

#Region "SERIALISATION"
  ''' <summary>
  ''' Loads the default style first; MySerialiseur then overwrites values from info.
  ''' </summary>
  Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
    Me.New()
    MySerialiseur.SetValues(Me, info)
  End Sub

  Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
    MySerialiseur.GetValues(Me, info)
  End Sub
#End Region

#Region "IMPLEMENTATION DE L'INTERFACE IBACKGROUND"
  ''' <summary>
  ''' The setter casts, so assigning an IInterieur that is not a MyBackPathInterieur throws
  ''' InvalidCastException.
  ''' </summary>
  Property Background() As SELRAZO.Config.IInterieur Implements SELRAZO.Config.IBackground.Background
    Get
      Return Back
    End Get
    Set(ByVal value As SELRAZO.Config.IInterieur)
      Back = CType(value, MyBackPathInterieur)
    End Set
  End Property
  ''' <summary>
  ''' The setter casts, so assigning an IBord that is not a MyBordReseau throws
  ''' InvalidCastException.
  ''' </summary>
  Property Bordure() As SELRAZO.Config.IBord Implements SELRAZO.Config.IBackground.Bordure
    Get
      Return Bord
    End Get
    Set(ByVal value As SELRAZO.Config.IBord)
      Bord = CType(value, MyBordReseau)
    End Set
  End Property
#End Region

  ''' <summary>
  ''' Error raised by SetProcOptions. The overload taking an option formats two "ERREUR:" lines
  ''' stating that processing stops; this file uses only the message overload.
  ''' </summary>
  Private Class MyErreurException : Inherits Exception
    Public Sub New()
      MyBase.New()
    End Sub
    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub
    Public Sub New(ByVal message As String, ByVal Op As SELRAZO.Config.MyOption)
      MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbCrLf & "ERREUR:" & vbTab & message)
    End Sub
    Public Sub New(ByVal message As String, ByVal inner As System.Exception)
      MyBase.New(message, inner)
    End Sub
  End Class
  ''' <summary>
  ''' Warning counterpart of MyErreurException: the option overload formats two "ATTENTION:" lines
  ''' stating that processing continues.
  ''' </summary>
  Private Class MyAttentionException : Inherits Exception
    Public Sub New()
      MyBase.New()
    End Sub
    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub
    Public Sub New(ByVal message As String, ByVal Op As SELRAZO.Config.MyOption)
      MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf & "ATTENTION:" & vbTab & message)
    End Sub
    Public Sub New(ByVal message As String, ByVal inner As System.Exception)
      MyBase.New(message, inner)
    End Sub
  End Class

End Class
End Namespace
