' Defines a map bullet: a shape kind, a size rectangle, a fill-and-border background and an
' optional symbol that is drawn instead of the shape. A bullet is filled from a named catalogue
' entry, an XML element, a command procedure's options, a binary block or a properties dialog. It
' is written back out as XML, as bytes in the same order GetFromBytes reads them, or as a layer
' syntax fragment. Most readers centre Bounds on the origin, so Draw can translate the Graphics to
' a point and DrawPuce can pick the drawing for the shape kind. Bullets created by SetProcOptions
' are added to the shared MyPuces catalogue, which SetXMLBulk and the OUVRE option also read.
Imports Selrazo.Utilities.Symboles
Imports Selrazo.Utilities.Dessin.Layers.GlsMDId
Imports Selrazo.Utilities.Dessin.Layers
Imports Selrazo.Config

Namespace Dessin

Partial Public Class MyPuce
Inherits MyXMLObjectFactory
Implements ICloneable
 ''' <summary>
 ''' Raised only through onInfoLog, during SetProcOptions; empty strings serve as blank spacer lines
 ''' in the log.
 ''' </summary>
 Public Event InfoLog(Info As String)

 Private mPuce As TypeDePuce
 Private mBack As MyBackground
 ''' <summary>
 ''' Size of the bullet. SetXMLBulk, SetProcOptions and Inflate place its centre on the origin, so
 ''' Draw puts the bullet's centre at the given point; GetFromBytes and
 ''' ChangeRapportObjectsNonMovable keep whatever position they are given.
 ''' </summary>
 Private mBounds As RectangleF
 ''' <summary>
 ''' When True, DrawPuce draws Symbol in place of the shape; if Symbol is Nothing, nothing is drawn
 ''' at all.
 ''' </summary>
 Private mIsSymbol As Boolean
 Private mSymbol As MySymbole
 Private CBounds As RectangleF
#Region "Constructeurs"
  ''' <summary>
  ''' True copies the catalogue entry "Defaut"; False keeps the starting values, as Clone needs: an
  ''' empty fill and border.
  ''' </summary>
  Public Sub New(ByVal HasInit As Boolean)
      ' Back is created before any catalogue lookup, so a bullet whose entry is missing still has
      ' a background for the drawing and XML code.
      mBack = New MyBackground(False)
      If HasInit Then
          ' The catalogue is the one chosen by TypeObject; the Nothing check leaves the starting
          ' values when no "Defaut" entry is returned.
          Dim B As MyXMLObjectFactory = MyInstanceFactory.Instance(TypeObject).Item("Defaut")
          If B IsNot Nothing Then
              Nom = B.Nom
              GetProprietesFrom(B)
          End If
      End If
  End Sub
Public Sub New()
Me.New(False)
 
End Sub
  ''' <summary>
  ''' The catalogue entry Nom, as MyBackground(Nom) gives a named fill; an unknown name keeps the
  ''' empty starting values.
  ''' </summary>
  Public Sub New(ByVal Nom As String)
      Me.New(False)
      If MyInstanceFactory.Instance(TypeObject).ContainsKey(Nom) Then
          Dim B As MyXMLObjectFactory = MyInstanceFactory.Instance(TypeObject).Item(Nom)
          Me.Nom = B.Nom
          GetProprietesFrom(B)
      End If
  End Sub
 ''' <summary>
 ''' Compares case-insensitively against every KnownColor name: "red" matches "Red" and sets only
 ''' the fill's Col1 to Color.Red; a text such as "#FF0000" matches no name, so it returns False and
 ''' leaves the colour unchanged.
 ''' </summary>
 Public Function SetColorFromString(ByVal sColor As String) As Boolean
  Dim sColorName As String
  For Each sColorName In [Enum].GetNames(GetType(System.Drawing.KnownColor))
   If sColorName.ToUpper = sColor.ToUpper Then
    Me.Back.Interieur.Col1 = Color.FromName(sColorName)
    Return True
   End If
  Next
  Return False
 End Function
#End Region
''' <summary>
''' Values follow declaration order from 0, with Aucune fixed at 99. WriteBytes stores the value as
''' one byte and XML stores the name, so reordering members changes how existing binary data is
''' read, and renaming breaks the XML and the resource lookups in DrawPuce.
''' </summary>
Enum TypeDePuce
 Carre
 Etoile
 Disque
 Triangle
 Diamant
 Plus
 PlusSimple
 Moins
 Croix
 CroixSimple
 TriangleInverse
 Hopital
 Aeroport
 Port
 Travaux1
 Chantier1
 Chantier2
 Courrier1
 Courrier2
 Electricite
 Radioactivite
 Information
 Maison
 Pharmacie
 Video1
 Video2
 Averses
 AversesNeige
 BellesEclaircies
 Brouillard
 BrouillardGivrant
 Bruines
 Couvert
 Neige
 NeigeFaible
 Orages
 OragesIsoles
 Pluies
 Soleil
 SoleilVoile
 TresNuageux
 Variable
 VentEst
 VentNord
 VentNordEst
 VentNordOuest
 VentOuest
 VentSud
 VentSudEst
 VentSudOuest
 Verglas
 Camping
 Eglise
 ''' <summary>
 ''' No Case in DrawPuce matches Aucune, so such a bullet draws nothing.
 ''' </summary>
 Aucune = 99
End Enum
''' <summary>
''' Chooses the Puce catalogue that the String and Boolean constructors look entries up in.
''' </summary>
Public Overrides ReadOnly Property TypeObject As MyInstanceFactory.TypeXMLObject
 Get
  Return MyInstanceFactory.TypeXMLObject.Puce
 End Get
End Property
#Region "Proprietes"
 Public Property Bounds() As RectangleF
  Get
   Return mBounds
  End Get
  Set(value As RectangleF)
   mBounds = value
  End Set
 End Property
 Public Property Back() As MyBackground
  Get
   Return mBack
  End Get
  Set(value As MyBackground)
   mBack = value
  End Set
 End Property
 Public Property Symbol() As MySymbole
  Get
   Return mSymbol
  End Get
  Set(value As MySymbole)
   mSymbol = value
  End Set
 End Property
 Public Property IsSymbol() As Boolean
  Get
   Return mIsSymbol
  End Get
  Set(value As Boolean)
   mIsSymbol = value
  End Set
 End Property
 Public Property Puce() As TypeDePuce
  Get
   Return mPuce
  End Get
  Set(value As TypeDePuce)
   mPuce = value
  End Set
 End Property
#End Region
#Region "Implementation de MyXMLObjectFactory"
#Region "IsInterne"
''' <summary>
''' Names of the reserved catalogue entries; None is the sentinel for "not reserved".
''' </summary>
Private Enum InternalEnum
 Defaut
 CarteSelection
 Survol
 DefautCarte
 Selection
 Vierge
 None = 99
End Enum
 ''' <summary>
 ''' True only when the bullet is named and its Nom parses, case-insensitively, to an InternalEnum
 ''' member other than None: "survol" gives True, "MaPuce" gives False. A numeric name such as "1"
 ''' also parses, to CarteSelection, and so gives True.
 ''' </summary>
 Public Overrides Function IsInterne() As Boolean
  Dim I As InternalEnum
  If Me.Nom <> "" And Me.IsNamed Then
   I = InternalEnum.None
   If Not [Enum].TryParse(Of InternalEnum)(Nom, True, I) Then I = InternalEnum.None
   If I <> InternalEnum.None Then
    Return True
   End If
  End If
  Return False
 End Function
#End Region
#Region "XML"
 ''' <summary>
 ''' Always writes the full content together with a Nom attribute, indented by niveau tabs. GetXML,
 ''' by contrast, writes only a name reference for a named bullet.
 ''' </summary>
 Public Overrides Function GetXMLAll(ByVal niveau As Integer) As String
  Dim L As New System.Text.StringBuilder
  Dim Kt, Esp As String
  Esp = ""
  For I = 1 To niveau
   Esp &= vbTab
  Next
  Kt = Esp & vbTab
  L.Append(Esp & "<Puce Nom=" & """" & Me.Nom & """" & ">" & vbCrLf)
  MyXML.SetBalise(L, niveau + 1, "Puce", Me.Puce.ToString)
  MyXML.SetBalise(L, niveau + 1, "Bounds", MyXML.GetXMLSizeF(Me.Bounds.Size))
  L.Append(Back.GetXML(False, niveau + 1))
  MyXML.SetBalise(L, niveau + 1, "IsSymbol", Me.IsSymbol.ToString)
  If Me.IsSymbol AndAlso Me.Symbol IsNot Nothing Then
   ' A symbol is saved as its library-dot-name, derived from its file; otherwise an empty Symbole
   ' element is written.
   MyXML.SetBalise(L, niveau + 1, "Symbole", Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Me.Symbol.Fichier))
  Else
   L.Append(Kt & "<Symbole />" & vbCrLf)
  End If
  MyXML.SetBaliseFerme(L, niveau, "Puce")

  Return L.ToString
 End Function
 ''' <summary>
 ''' A name found in MyPuces is enough on its own: the catalogue entry is copied and the children
 ''' are not read. Otherwise an Inherits base is copied first, and each child that is present then
 ''' overrides it.
 ''' </summary>
 Public Overrides Sub SetXMLBulk(ByVal It As System.Xml.XPath.XPathNodeIterator)
  Dim n, Inh As System.Xml.XPath.XPathNodeIterator
  Dim sNom As String

  ' An element without a name holds the whole bullet: the name of the one read over is dropped, as the
  ' background and border readers drop theirs (SetXMLAll took a stale name for a colour name).
  Nom = ""
  sNom = It.Current.GetAttribute("Nom", "")
  If sNom <> "" Then
   Me.Nom = sNom
   If MyPuces.Instance.ContainsKey(Nom) Then
    GetProprietesFromPuce(CType(MyPuces.Instance.Item(Nom), MyPuce))
    Exit Sub
   End If
  End If

  Inh = It.Current.Select("Inherits")
  If Inh.MoveNext Then
   ' GetProprietesFromOpen copies every field except Nom, so the element keeps the name it was
   ' read with.
   Dim B As MyPuce = CType(MyPuces.Instance(Inh.Current.Value), MyPuce)
   If Not B Is Nothing Then
                Me.GetProprietesFromOpen(B)
    Nom = sNom
   End If
  End If

  n = It.Current.Select("Puce")
  If n.MoveNext Then
   ' Enum.Parse ignores case and also accepts numeric text; a name that is not in TypeDePuce
   ' throws.
   Me.Puce = CType([Enum].Parse(GetType(MyPuce.TypeDePuce), n.Current.Value, True), MyPuce.TypeDePuce)
  End If

  n = It.Current.Select("Bounds")
  If n.MoveNext Then
   ' The size is read first, then the rectangle is moved so its centre is on the origin: a size of
   ' 10 by 6 becomes (-5, -3, 10, 6).
   Me.Bounds = New RectangleF(Me.Bounds.Location, MyXML.GetSizeFFromXML(n.Current.Value))
   Me.Bounds = New RectangleF(New PointF(-Me.Bounds.Width / 2, -Me.Bounds.Height / 2), Me.Bounds.Size)
  End If

  n = It.Current.Select("Background")
  If n.MoveNext Then
   ' Reads into the current Back, which may already hold values from the Inherits base.
   Back.SetXMLAll(n)
  End If

  n = It.Current.Select("IsSymbol")
  If n.MoveNext Then
                Me.IsSymbol = Boolean.Parse(n.Current.Value)
  End If
  ' IsSymbol may come from this element or from the base; Symbole is read only when it is True.
  If Me.IsSymbol Then
   n = It.Current.Select("Symbole")
   If n.MoveNext Then
    Symbol = MySymbole.Open(n.Current.Value)
   End If
  End If

 End Sub
 ''' <summary>
 ''' Nom is not compared. Bounds must match exactly, position included, and symbol files are
 ''' compared only when both bullets have a Symbol.
 ''' </summary>
 Public Overloads Overrides Function Egale(ByVal Ob As IClipBoardable) As Boolean
  If TypeOf Ob Is MyPuce Then
   Dim P As MyPuce = CType(Ob, MyPuce)
   If Me.Puce <> P.Puce Then Return False
                If Not (P.Back = Me.Back) Then Return False
                If Not Bounds.Equals(P.Bounds) Then Return False
   If Me.IsSymbol <> P.IsSymbol Then Return False
   If Me.IsSymbol AndAlso (Not Me.Symbol Is Nothing And Not P.Symbol Is Nothing) AndAlso Me.Symbol.Fichier <> P.Symbol.Fichier Then Return False
  End If
  Return True
 End Function
 ''' <summary>
 ''' With IsHeader, an XML declaration is prepended and the full content is always written. Without
 ''' it, a named bullet becomes a bare reference that SetXMLBulk resolves through the catalogue. The
 ''' full element carries no Nom attribute, so reading it back takes the unnamed path.
 ''' </summary>
 Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
  Dim L As New System.Text.StringBuilder
  Dim Kt, Esp As String
  Esp = ""
  For I = 1 To niveau
   Esp &= vbTab
  Next
  Kt = Esp & vbTab
  If IsHeader Then
   L.Append("<?xml version='1.0' encoding='UTF-8'?>")
   L.Append(vbCrLf)
   L.Append(vbCrLf)
  End If
  If (Not IsHeader) And Me.IsNamed Then
   Return Me.GetXMLNamed(niveau)
  End If
  MyXML.SetBaliseOuvre(L, niveau, "Puce")
  MyXML.SetBalise(L, niveau + 1, "Puce", Me.Puce.ToString)
  MyXML.SetBalise(L, niveau + 1, "Bounds", MyXML.GetXMLSizeF(Me.Bounds.Size))
  L.Append(Back.GetXML(False, niveau + 1))
  MyXML.SetBalise(L, niveau + 1, "IsSymbol", Me.IsSymbol.ToString)
  If Me.IsSymbol AndAlso Me.Symbol IsNot Nothing Then
   MyXML.SetBalise(L, niveau + 1, "Symbole", Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Me.Symbol.Fichier))
  Else
   L.Append(Kt & "<Symbole />" & vbCrLf)
  End If
  MyXML.SetBaliseFerme(L, niveau, "Puce")

  Return L.ToString
 End Function
 ''' <summary>
 ''' Self-closing reference carrying only the name; the reader needs the catalogue entry to rebuild
 ''' the bullet.
 ''' </summary>
 Private Function GetXMLNamed(ByVal niveau As Integer) As String
  Dim Str As String = ""
  Dim Esp As String = ""
  For iEsp As Integer = 1 To niveau
   Esp &= vbTab
  Next
  Str &= Esp & "<Puce Nom=" & """" & Me.Nom & """" & "/>" & vbCrLf
  Return Str
 End Function
#End Region
 ''' <summary>
 ''' Colour changes go to the background as a whole.
 ''' </summary>
 Public Overrides Sub SetColor(c As System.Drawing.Color)
  Back.SetColor(c)
 End Sub
#Region "ProcOptions"
 ''' <summary>
 ''' The MyOption constructor builds a two-line message, each line prefixed "ERREUR:" and a tab,
 ''' naming the option and saying processing stops.
 ''' </summary>
 Private Class MyErreurException
  Inherits Exception
  Public Sub New()
   MyBase.New()
  End Sub
  Public Sub New(message As String)
   MyBase.New(message)
  End Sub
  Public Sub New(message As String, Op As MyOption)
   MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbCrLf & "ERREUR:" & vbTab & message)
  End Sub
  Public Sub New(message As String, inner As Exception)
   MyBase.New(message, inner)
  End Sub
 End Class
 ''' <summary>
 ''' Same two-line layout with the prefix "ATTENTION:", saying processing continues.
 ''' </summary>
 Private Class MyAttentionException
  Inherits Exception
  Public Sub New()
   MyBase.New()
  End Sub
  Public Sub New(message As String)
   MyBase.New(message)
  End Sub
  Public Sub New(message As String, Op As MyOption)
   MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf & "ATTENTION:" & vbTab & message)
  End Sub
  Public Sub New(message As String, inner As Exception)
   MyBase.New(message, inner)
  End Sub
 End Class
 ''' <summary>
 ''' Steps run in order: check NOM, refuse an existing name unless REPLACE is given, copy the OUVRE
 ''' base, then apply ARRIEREPLAN, BORDURE, PUCE and SYMBOLE, and finally register Me. Each option
 ''' reader falls back to the current value, so an option left out keeps what the base or the
 ''' constructor gave.
 ''' </summary>
 Public Sub SetProcOptions(ByVal P As MyProc)
  Dim w As TimeSpan
  Dim Start As DateTime = Now
  onInfoLog("")
  onInfoLog("")
  onInfoLog("NOTE:" & vbTab & "Début de la Proc PUCE, " & Start.ToLongDateString & " " & Start.ToLongTimeString)
  onInfoLog("")
  If Not P.Item("NOM").IsInit Then
   Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer une puce")
  End If
  Dim sNom As String = P.Item("NOM").GetString("")
  If sNom = "" Then
   Throw New MyErreurException("Vous devez définir un nom avec l'option NOM pour créer une puce")
  End If
  If Not P.Item("REPLACE").IsInit Then
   If MyPuces.Instance.ContainsKey(sNom) Then
    Throw New MyErreurException("La puce " & sNom & " exite déjà. Utilisez l'option REPLACE pour la remplacer.")
   End If
  End If
  Dim P1 As MyPuce
  If P.Item("OUVRE").IsInit AndAlso P.Item("OUVRE").Args("NOM").IsInit Then
   If MyPuces.Instance.ContainsKey(P.Item("OUVRE").Args("NOM").GetString("")) Then
    P1 = CType(MyPuces.Instance.Item(CType(P.Item("OUVRE").Args("NOM").GetString(""), String)), MyPuce)
                ' GetProprietesFrom copies every field of the base, Nom included, while the
                ' catalogue key stays sNom.
                If P1 IsNot Nothing Then GetProprietesFrom(P1)
   Else
    onInfoLog("ATTENTION:" & vbTab & "La puce prédéfinie " & P.Item("OUVRE").Args("NOM").GetString("") & " n'existe pas.")
   End If
  End If
  Back.Interieur = MyInterieur.GetBackFromOption(P.Item("ARRIEREPLAN"), "", Back.Interieur)
  Back.Bord = MyBord.GetBordFromOption(P.Item("BORDURE"), "", Back.Bord)
  ' The defaults are the current size rounded by CInt: a width of 12.6 gives 13 when X is absent.
  Dim Lo As Integer = CType(P.Item("PUCE").Args("X").GetInteger(CInt(Bounds.Width)), Integer)
  Dim Ho As Integer = CType(P.Item("PUCE").Args("Y").GetInteger(CInt(Bounds.Height)), Integer)
  ' A TYPE that is not a TypeDePuce name is ignored, and the current Puce stays.
  Try
   Puce = CType([Enum].Parse(GetType(TypeDePuce), P.Item("PUCE").Args("TYPE").GetString(Me.Puce.ToString)), TypeDePuce)
  Catch ex As Exception
  End Try
            ' Centres the size on the origin: Lo 11 and Ho 8 give CInt(-5.5) = -6 (round half to
            ' even) and -4, so (-6, -4, 11, 8).
            Bounds = New Rectangle(CInt(-Lo / 2), CInt(-Ho / 2), Lo, Ho)
  If P.Item("SYMBOLE").IsInit AndAlso P.Item("SYMBOLE").Args("NOM").IsInit Then
   Me.Symbol = MySymbole.Open(P.Item("SYMBOLE").Args("NOM").GetString(""), False)
   ' IsSymbol is set only when Open returns a symbol; otherwise it keeps its earlier value.
   If Not MyClass.Symbol Is Nothing Then Me.IsSymbol = True
  End If
  ' The catalogue receives this instance itself, so later changes to Me show up in the catalogue
  ' entry.
  MyPuces.Instance.Add(sNom, Me)
  onInfoLog("NOTE:" & vbTab & "La puce " & sNom & " est créée.")
  w = System.DateTime.Now.Subtract(Start)
  onInfoLog("")
  onInfoLog("NOTE:" & vbTab & "Fin de la Proc PUCE, le traitement a pris : " & Fonctions.FormatIntervalTemps(w))
  onInfoLog("")
 End Sub
 Protected Sub onInfoLog(Info As String)
  RaiseEvent InfoLog(Info)
 End Sub
#End Region
#Region "MSH"
 ''' <summary>
 ''' Reads four Int16 values in BitConverter's byte order, a type byte, a flag byte and a 100-byte
 ''' background block, then an optional length-prefixed symbol, and returns the index just past the
 ''' bullet. The stored X and Y are kept as they are, not re-centred.
 ''' </summary>
 Public Overloads Function GetFromBytes(ByVal B() As Byte, ByVal Index As Integer) As Integer
  Dim X, Y, Largeur, Hauteur As Int16
  X = BitConverter.ToInt16(B, Index)
  Y = BitConverter.ToInt16(B, Index + 2)
  Largeur = BitConverter.ToInt16(B, Index + 4)
  Hauteur = BitConverter.ToInt16(B, Index + 6)
  Bounds = New Rectangle(X, Y, Largeur, Hauteur)
  Puce = CType(B.GetValue(Index + 8), TypeDePuce)
  ' Only the first flag decoded from the byte is used, as IsSymbol.
  Dim T5() As Boolean = MyConvert.GetBool(CByte(B(Index + 9)))
  Me.IsSymbol = T5(0)
  Index += 10

  ' The fill and the border are both read from the same 100-byte block at the same offset, so
  ' Index advances only once, by 100, matching the single array that WriteBytes fills from both.
  Back.Interieur = MyBackground.GetBackFromBytes(B, Index)
  Back.Bord = MyBackground.GetBordFromBytes(B, Index)
  Index += 100
  If Me.IsSymbol Then
   Dim [Long] As Integer
   Dim T() As Byte
   Dim I As Integer
   [Long] = BitConverter.ToInt32(B, Index)
   Index += 4
   ' A negative length, or one longer than the bytes left, throws before any allocation. A length
   ' of 0 makes T an empty array, which is still handed to MySymbole.Open.
   If [Long] < 0 OrElse [Long] > B.Length - Index Then
    Throw New IndexOutOfRangeException()
   End If
   ReDim T(0 To [Long] - 1)
   For I = 0 To T.Length - 1
    T(I) = B(Index + I)
   Next
   Symbol = MySymbole.Open(T)
   Index += [Long]
  End If
  Return Index
 End Function
 ''' <summary>
 ''' The write order must stay identical to GetFromBytes: 8 bytes of bounds, 1 type byte, 1 flag
 ''' byte and a 100-byte background block, 110 bytes in all, then the symbol's length and bytes
 ''' whenever IsSymbol is set, as GetFromBytes reads them: a length of 0 when no Symbol is loaded.
 ''' </summary>
 Public Sub WriteBytes(ByVal FW As System.IO.BinaryWriter)
  ' Eight flags packed into one byte; only the first, IsSymbol, is set.
  Dim O(0 To 7) As Boolean
  ' CShort rounds half to even (a width of 10.5 is written as 10) and throws OverflowException
  ' outside -32768 to 32767.
  FW.Write(BitConverter.GetBytes(CShort(Bounds.X)))
  FW.Write(BitConverter.GetBytes(CShort(Bounds.Y)))
  FW.Write(BitConverter.GetBytes(CShort(Bounds.Width)))
  FW.Write(BitConverter.GetBytes(CShort(Bounds.Height)))
  FW.Write(CByte(Puce))
  O(0) = IsSymbol
  FW.Write(MyConvert.BoolToByte(O))
  Dim Bt() As Byte
  ReDim Bt(0 To 99)
  If Not Back.Interieur Is Nothing Then
   Back.Interieur.SetBytes(Bt)
  Else
   Bt(29) = 0
  End If
  If Not Back.Bord Is Nothing Then
   Back.Bord.SetBytes(Bt)
  Else
   Bt(30) = 0
  End If
  FW.Write(Bt)
  If Me.IsSymbol AndAlso Not MyClass.Symbol Is Nothing Then
   With MyClass.Symbol
    Dim B() As Byte = .GetBytes
    FW.Write(BitConverter.GetBytes(B.Length))
    FW.Write(B)
   End With
  ElseIf Me.IsSymbol Then
   FW.Write(BitConverter.GetBytes(0))
  End If
 End Sub
#End Region
 ''' <summary>
 ''' Only the fill is checked: a bullet with a border but no fill counts as empty.
 ''' </summary>
 Public ReadOnly Property IsEmpty() As Boolean
  Get
   Return Not Back.Interieur.IsBack
  End Get
 End Property

 ''' <summary>
 ''' The dialog edits a bullet built from Me. On OK its values are copied back, and the name is kept
 ''' only if the dialog's bullet is named; otherwise both names are cleared. Returns False on
 ''' cancel, leaving Me unchanged.
 ''' </summary>
 Public Function SetProprietes() As Boolean
  Dim f As New Selrazo.Utilities.Formes.Proprietes.Puces(Me)
  If f.ShowDialog = DialogResult.OK Then
   Nom = ""
   If f.mPuce.IsNamed Then
    Nom = f.mPuce.Nom
   Else
    f.mPuce.Nom = ""
   End If
   GetProprietesFromPuce(f.mPuce)
   Return True
  End If
  Return False
 End Function
 ''' <summary>
 ''' Scales the position as well as the size: (-5, -3, 10, 6) with R = 2 gives (-10, -6, 20, 12),
 ''' which stays centred.
 ''' </summary>
 Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double)
  With Bounds
   Bounds = New RectangleF(CSng(.X * R), CSng(.Y * R), CSng(.Width * R), CSng(.Height * R))
  End With
 End Sub
 ''' <summary>
 ''' Builds "  Points Largeur = w Hauteur = h", then either the symbol's quoted library-dot-name or
 ''' the shape name plus the border syntax. A symbol whose file RenvoiFichier cannot resolve adds
 ''' nothing after the size.
 ''' </summary>
 Public Function GetSyntaxeCOUCHEMSH() As String
  Dim Ch As String = ""
  Ch &= "  Points"
  Ch &= " " & "Largeur" & " = " & Bounds.Width.ToString
  Ch &= " " & "Hauteur" & " = " & Bounds.Height.ToString
  If Me.IsSymbol And Not Me.Symbol Is Nothing Then
   If Me.Symbol.Fichier <> "" Then
    Dim Fi As String = Selrazo.Config.Fonctions.RenvoiFichier(Me.Symbol.Fichier, ".selrazo", False)
    If Fi <> "" Then
     Ch &= " " & "Symbole" & " = " & "'" & Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Fi) & "' ;"
    End If
   End If
  Else
   Ch &= " " & "Puce" & " = " & Me.Puce.ToString
   Ch &= " " & Back.GetSyntaxeCOUCHEMSH("BORD") & " ;"
  End If
  Return Ch
 End Function

 ''' <summary>
 ''' Back and Symbol are cloned, so the source can change afterwards without affecting this bullet.
 ''' A source without a Symbol leaves this one's Symbol as it was.
 ''' </summary>
 Public Sub GetProprietesFromPuce(ByVal P As MyPuce)
  Nom = P.Nom
  Puce = P.Puce
  Back = CType(P.Back.Clone, MyBackground)
  IsSymbol = P.IsSymbol
  If P.Symbol IsNot Nothing Then Symbol = CType(P.Symbol.Clone, MySymbole)
  Bounds = P.Bounds
 End Sub
 ''' <summary>
 ''' A MyPuce replaces everything, a MyBackground replaces fill and border, and a MyBord replaces
 ''' only the border; other types are ignored.
 ''' </summary>
 Public Overrides Sub GetProprietesFrom(ByVal ob As IClipBoardable)
  If TypeOf ob Is MyPuce Then
   Dim P As MyPuce = CType(ob, MyPuce)
   GetProprietesFromPuce(P)
  ElseIf TypeOf ob Is MyBackground Then
   Back = CType(CType(ob, MyBackground).Clone, MyBackground)
  ElseIf TypeOf ob Is MyBord Then
   Back.Bord = CType(CType(ob, MyBord).Clone, MyBord)
  End If
 End Sub
 ''' <summary>
 ''' Scales the size and re-centres on the origin whatever the earlier position was: 10 by 6 with
 ''' Rapport 1.5 gives (-7.5, -4.5, 15, 9).
 ''' </summary>
 Public Sub Inflate(ByVal Rapport As Single)
  Bounds = New RectangleF(-Bounds.Width / 2 * Rapport, -Bounds.Height / 2 * Rapport, Bounds.Width * Rapport, Bounds.Height * Rapport)
 End Sub

 ''' <summary>
 ''' Same copy as GetProprietesFromPuce but leaves Nom untouched, so an inheriting element keeps its
 ''' own name.
 ''' </summary>
 Public Sub GetProprietesFromOpen(ByVal T As MyPuce)
  Bounds = T.Bounds
  Back = CType(T.Back.Clone, MyBackground)
  Puce = T.Puce
  Me.IsSymbol = T.IsSymbol
  If T.Symbol IsNot Nothing Then Symbol = CType(T.Symbol.Clone, MySymbole)
 End Sub
#End Region
#Region "Draw"
#Region "Draw2"
 ''' <summary>
 ''' Saving and restoring the Graphics state keeps the translation from leaking into the caller's
 ''' later drawing.
 ''' </summary>
 Public Overrides Sub Draw(g As System.Drawing.Graphics, x As Double, y As Double)
  Dim C As System.Drawing.Drawing2D.GraphicsState = g.Save
  g.TranslateTransform(CSng(x), CSng(y))
  DrawPuce(g, Bounds)
  g.Restore(C)
 End Sub
 Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal x As Double, ByVal y As Double, ByVal oBounds As System.Drawing.RectangleF)
  Dim C As System.Drawing.Drawing2D.GraphicsState = g.Save
  g.TranslateTransform(CSng(x), CSng(y))
  DrawPuce(g, oBounds)
  g.Restore(C)
 End Sub
 ''' <summary>
 ''' Fill is drawn before border everywhere, so the outline stays on top.
 ''' </summary>
 Public Sub DrawPuce(g As System.Drawing.Graphics, R As RectangleF)
  If Me.IsSymbol Then
   If Symbol IsNot Nothing Then
    Symbol.Draw(g, R, Drawing2D.SmoothingMode.HighQuality)
   End If
  Else
   Select Case Puce
    Case TypeDePuce.Carre
     DrawCarre(g, R)
    Case TypeDePuce.Disque
     DrawDisque(g, R)
    Case TypeDePuce.Etoile
     DrawForme(g, GetEtoile(R))
    Case TypeDePuce.Triangle
     DrawForme(g, GetTriangle(R))
    Case TypeDePuce.Croix
     Dim C As System.Drawing.Drawing2D.GraphicsState = g.Save
     ' Moving the origin to R's centre and turning it by -45 degrees turns the plus outline from
     ' GetPlus into a diagonal cross.
     g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)
     g.RotateTransform(-45)
     DrawPath(g, GetPlus(R))
     g.Restore(C)
    Case TypeDePuce.CroixSimple
     DrawCroixSimple(g, R)
    Case TypeDePuce.Diamant
     Dim C As System.Drawing.Drawing2D.GraphicsState = g.Save
     g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)
     g.RotateTransform(45)
     ' The square is rebuilt around the new origin, so the 45-degree turn spins it about its own
     ' centre.
     Dim X As New RectangleF(-R.Width / 2, -R.Height / 2, R.Width, R.Height)
     DrawCarre(g, X)
     g.Restore(C)
    Case TypeDePuce.Moins
     ' Middle third of R: a height of 9 at Top 0 gives a band from 3 to 6.
     Dim o As New RectangleF(R.Left, CSng(R.Top + (1 / 3) * R.Height), R.Width, CSng((1 / 3) * R.Height))
     DrawCarre(g, o)
    Case TypeDePuce.Plus
     Dim C As System.Drawing.Drawing2D.GraphicsState = g.Save
     g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)
     DrawPath(g, GetPlus(R))
     g.Restore(C)
    Case TypeDePuce.PlusSimple
     DrawPlusSimple(g, R)
    Case TypeDePuce.TriangleInverse
     DrawForme(g, GetTriangleInverse(R))

    Case TypeDePuce.Camping
     DrawCamping(g, R)
    Case TypeDePuce.Eglise
     DrawEglise(g, R)
    Case TypeDePuce.Hopital
     DrawHopital(g, R)
    Case TypeDePuce.Aeroport
     DrawAeroport(g, R)
    Case TypeDePuce.Port
    Case TypeDePuce.Travaux1, TypeDePuce.Chantier1, TypeDePuce.Chantier2, TypeDePuce.Courrier1, TypeDePuce.Courrier2, TypeDePuce.Electricite, TypeDePuce.Radioactivite,
     TypeDePuce.Information, TypeDePuce.Maison, TypeDePuce.Pharmacie, TypeDePuce.Video1, TypeDePuce.Video2

     ' The icon is loaded from the embedded resource "Selrazo.Utilities.<type name>.ico", so the
     ' enum names must match the resource names.
     DrawIcon(g, R, Me.Puce.ToString)

    Case TypeDePuce.Averses, TypeDePuce.AversesNeige, TypeDePuce.BellesEclaircies, TypeDePuce.Brouillard, TypeDePuce.BrouillardGivrant,
     TypeDePuce.Bruines, TypeDePuce.Couvert, TypeDePuce.Neige, TypeDePuce.NeigeFaible, TypeDePuce.Orages, TypeDePuce.OragesIsoles,
      TypeDePuce.Pluies, TypeDePuce.Soleil, TypeDePuce.SoleilVoile, TypeDePuce.TresNuageux, TypeDePuce.Variable, TypeDePuce.VentEst,
      TypeDePuce.VentNord, TypeDePuce.VentNordEst, TypeDePuce.VentNordOuest, TypeDePuce.VentOuest, TypeDePuce.VentSud, TypeDePuce.VentSudEst,
      TypeDePuce.VentSudOuest, TypeDePuce.Verglas

     ' Each weather picture is the embedded "<name>.jpg", with white made transparent.
     DrawBMP(g, R, Me.Puce.ToString & ".jpg", True, Color.White)

   End Select
  End If
 End Sub
 Public Overloads Overrides Sub Draw(ByVal g As Drawing.Graphics, ByVal P() As Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean)

 End Sub
 Public Overloads Overrides Sub Draw(ByVal g As Drawing.Graphics, ByVal P As Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean)

 End Sub
#End Region
 ''' <summary>
 ''' The icon is rescaled to R's size and drawn only if R intersects the visible clip; all three
 ''' disposable objects are released afterwards.
 ''' </summary>
 Public Sub DrawIcon(ByVal g As Graphics, ByVal R As RectangleF, ByVal NomRessource As String)
  Dim A1 As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
  Dim S As IO.Stream = A1.GetManifestResourceStream("Selrazo.Utilities." & NomRessource & ".ico")
  Dim I As New Icon(S)
  Dim I1 As New Icon(I, CInt(R.Width), CInt(R.Height))
  If g.IsVisible(R) Then g.DrawIcon(I1, Rectangle.Round(R))
  I1.Dispose()
  I.Dispose()
  S.Dispose()
 End Sub
 ''' <summary>
 ''' The bitmap is scaled to R, then drawn through a colour matrix that leaves colours alone and
 ''' multiplies alpha by the fill's opacity.
 ''' </summary>
 Public Sub DrawBMP(ByVal g As Graphics, ByVal R As RectangleF, ByVal NomRessource As String, ByVal IsTransparent As Boolean, ByVal TransColor As Color)
  Dim A1 As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
  Dim S As IO.Stream = A1.GetManifestResourceStream("Selrazo.Utilities." & NomRessource)
  Dim B As New Bitmap(S)
  If IsTransparent Then
   B.MakeTransparent(TransColor)
  End If
  Dim B1 As New Bitmap(B, CInt(R.Width), CInt(R.Height))
  Dim iAtt As New Drawing.Imaging.ImageAttributes
  Dim iCMx As New Drawing.Imaging.ColorMatrix
  Dim Matrice(4, 4) As Single
  Dim iR, iC As Int16
  Matrice(0, 0) = 1
  Matrice(0, 1) = 0
  Matrice(0, 2) = 0
  Matrice(0, 3) = 0
  Matrice(0, 4) = 0
  Matrice(1, 0) = 0
  Matrice(1, 1) = 1
  Matrice(1, 2) = 0
  Matrice(1, 3) = 0
  Matrice(1, 4) = 0
  Matrice(2, 0) = 0
  Matrice(2, 1) = 0
  Matrice(2, 2) = 1
  Matrice(2, 3) = 0
  Matrice(2, 4) = 0
  Matrice(3, 0) = 0
  Matrice(3, 1) = 0
  Matrice(3, 2) = 0
  ' Opacite is a percentage: 40 gives an alpha factor of 0.4.
  Matrice(3, 3) = CSng(Me.Back.Interieur.Opacite / 100)
  Matrice(3, 4) = 0
  Matrice(4, 0) = 0
  Matrice(4, 1) = 0
  Matrice(4, 2) = 0
  Matrice(4, 3) = 0
  Matrice(4, 4) = 1
  For iR = 0 To 4
   For iC = 0 To 4
    iCMx(iR, iC) = Matrice(iR, iC)
   Next iC
  Next iR
  iAtt.SetColorMatrix(iCMx)
  If g.IsVisible(R) Then g.DrawImage(B1, Rectangle.Round(R), 0, 0, B1.Width, B1.Height, Drawing.GraphicsUnit.Pixel, iAtt)
  iAtt.Dispose()
  B1.Dispose()
  B.Dispose()
  S.Dispose()
 End Sub
 Private Sub DrawCarre(ByVal g As Drawing.Graphics, ByVal R As Rectangle)
  Dim gp As New Drawing2D.GraphicsPath
  gp.AddRectangle(R)
  Me.Back.Interieur.Draw(g, gp)
  Me.Back.Bord.Draw(g, gp, True)
  gp.Dispose()
 End Sub
 ''' <summary>
 ''' Works on a clone of Back, so forcing the fill on or off does not change this bullet's own
 ''' background.
 ''' </summary>
 Private Sub DrawCarre(ByVal g As Drawing.Graphics, ByVal R As Rectangle, ByVal IsPlein As Boolean)
  Dim B As MyBackground = CType(Me.Back.Clone, MyBackground)
  B.Interieur.IsBack = IsPlein
  Dim gp As New Drawing2D.GraphicsPath
  gp.AddRectangle(R)
  B.Interieur.Draw(g, gp)
  B.Bord.Draw(g, gp, True)
  gp.Dispose()
 End Sub
 Private Sub DrawCarre(ByVal g As Drawing.Graphics, ByVal R As RectangleF)
  Dim gp As New Drawing2D.GraphicsPath
  gp.AddRectangle(R)
  Me.Back.Interieur.Draw(g, gp)
  Me.Back.Bord.Draw(g, gp, True)
  gp.Dispose()
 End Sub
 ''' <summary>
 ''' Border lines only, the two diagonals of R; the fill is not used.
 ''' </summary>
 Private Sub DrawCroixSimple(ByVal g As Drawing.Graphics, ByVal R As RectangleF)
  Back.Bord.DrawLine(g, R.X, R.Y, R.Right, R.Bottom)
  Back.Bord.DrawLine(g, R.X, R.Bottom, R.Right, R.Y)
 End Sub
 Private Sub DrawPlusSimple(ByVal g As Drawing.Graphics, ByVal R As RectangleF)
  Back.Bord.DrawLine(g, R.X, R.Y + R.Height / 2, R.Right, R.Y + R.Height / 2)
  Back.Bord.DrawLine(g, R.X + R.Width / 2, R.Y, R.X + R.Width / 2, R.Bottom)
 End Sub
 Private Sub DrawDisque(ByVal g As Drawing.Graphics, ByVal R As RectangleF)
  Back.Interieur.DrawDisque(g, R)
  Back.Bord.DrawDisque(g, R)
 End Sub
 Private Sub DrawDisque(ByVal g As Drawing.Graphics, ByVal R As RectangleF, ByVal IsPlein As Boolean)
  Dim B As MyBackground = CType(Me.Back.Clone, MyBackground)
  B.Interieur.IsBack = IsPlein
  B.Interieur.DrawDisque(g, R)
  B.Bord.DrawDisque(g, R)
 End Sub
 Private Sub DrawForme(ByVal g As Drawing.Graphics, ByVal Op() As PointF)
  Dim gp As New Drawing2D.GraphicsPath
  gp.AddLines(Op)
  gp.CloseFigure()
  Back.Interieur.Draw(g, gp)
  Back.Bord.Draw(g, gp, True)
  gp.Dispose()
 End Sub
 Private Sub DrawForme(ByVal g As Drawing.Graphics, ByVal Op() As PointF, ByVal IsPlein As Boolean)
  Dim B As MyBackground = CType(Me.Back.Clone, MyBackground)
  B.Interieur.IsBack = IsPlein
  Dim gp As New Drawing2D.GraphicsPath
  gp.AddLines(Op)
  gp.CloseFigure()
  B.Interieur.Draw(g, gp)
  B.Bord.Draw(g, gp, True)
  gp.Dispose()
 End Sub
 Private Sub DrawPath(ByVal g As Drawing.Graphics, ByVal Op() As PointF)
  Dim gp As New Drawing2D.GraphicsPath
  gp.AddLines(Op)
  gp.CloseFigure()
  Back.Interieur.Draw(g, gp)
  Back.Bord.Draw(g, gp, True)
  gp.Dispose()
 End Sub
 ''' <summary>
 ''' Pct places the line across the width; PctWidth is the line's length as a share of the height,
 ''' centred. A height of 20 with PctWidth 50 gives Ht = 5, so the line runs from Y + 5 to Y + 15.
 ''' It is stroked as an open path.
 ''' </summary>
 Private Sub DrawVerticaleLigne(ByVal g As Drawing.Graphics, ByVal R As RectangleF, ByVal Pct As Integer, ByVal PctWidth As Integer)
  Dim Ht As Integer = CInt((R.Height - R.Height * PctWidth / 100) / 2)
  Dim P1 As New Point(CInt(R.X + R.Width * Pct / 100), CInt(R.Y + Ht))
  Dim P2 As New Point(CInt(R.X + R.Width * Pct / 100), CInt(R.Y + R.Height - Ht))
  Dim gp As New Drawing2D.GraphicsPath
  gp.AddLine(P1, P2)
  Me.Back.Bord.Draw(g, gp, False)
  gp.Dispose()
 End Sub
 ''' <summary>
 ''' Same rule turned sideways: Pct sets the height and PctWidth the share of the width.
 ''' </summary>
 Private Sub DrawHorizontaleLigne(ByVal g As Drawing.Graphics, ByVal R As RectangleF, ByVal Pct As Integer, ByVal PctWidth As Integer)
  Dim Ht As Integer = CInt((R.Width - R.Width * PctWidth / 100) / 2)
  Dim P1 As New Point(CInt(R.X + Ht), CInt(R.Y + R.Height * Pct / 100))
  Dim P2 As New Point(CInt(R.X + R.Width - Ht), CInt(R.Y + R.Height * Pct / 100))
  Dim gp As New Drawing2D.GraphicsPath
  gp.AddLine(P1, P2)
  Me.Back.Bord.Draw(g, gp, False)
  gp.Dispose()
 End Sub
#Region "Puces Complexes"
 ''' <summary>
 ''' The square uses the bullet's own fill, and the plus on top is always filled.
 ''' </summary>
 Private Sub DrawHopital(ByVal g As Drawing.Graphics, ByVal R As RectangleF)
  DrawCarre(g, R)
  Dim C As System.Drawing.Drawing2D.GraphicsState = g.Save
  g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)
  DrawForme(g, GetPlus(R), True)
  g.Restore(C)
 End Sub
 ''' <summary>
 ''' With R = (0, 0, 20, 20): a filled square (5, 10, 10, 10), a full-height line at x = 10 and a
 ''' line at y = 5 from x = 5 to x = 15.
 ''' </summary>
 Private Sub DrawEglise(ByVal g As Drawing.Graphics, ByVal R As RectangleF)
  Dim R1 As New Rectangle(CInt(R.X + R.Width / 4), CInt(R.Y + R.Height / 2), CInt(R.Width / 2), CInt(R.Height / 2))
  DrawCarre(g, R1, True)
  DrawVerticaleLigne(g, R, 50, 100)
  DrawHorizontaleLigne(g, R, 25, 50)
 End Sub
 Private Sub DrawAeroport(ByVal g As Drawing.Graphics, ByVal R As RectangleF)
  ' The pen uses the fill colour and opacity, with a width of R.Width / 4 rounded: 20 gives 5,
  ' then the wings use CInt(2.5) = 2. They run from the centre at one third of the height out to
  ' both edges at two thirds.
  Dim O As New Pen(MyColor.OpacityColor(Me.Back.Interieur.Col1, CShort(Me.Back.Interieur.Opacite)), CSng(CInt(R.Width / 4)))
  Dim P1, P2 As Point
  O.DashStyle = Drawing2D.DashStyle.Solid
  O.EndCap = Drawing2D.LineCap.Round
  P1 = New Point(CInt(R.X + R.Width / 2), CInt(R.Y + R.Height))
  P2 = New Point(CInt(R.X + R.Width / 2), CInt(R.Y))
  g.DrawLine(O, P1, P2)
  O.Width = CInt(O.Width / 2)
  P1 = New Point(CInt(R.X + R.Width / 2), CInt(R.Y + 1 / 3 * R.Height))
  P2 = New Point(CInt(R.X), CInt(R.Y + 2 / 3 * R.Height))
  g.DrawLine(O, P1, P2)
  P2 = New Point(CInt(R.X + R.Width), CInt(R.Y + 2 / 3 * R.Height))
  g.DrawLine(O, P1, P2)
  O.Dispose()
 End Sub
 ''' <summary>
 ''' A filled tent outline, then two 1-pixel poles from the centre at a fifth of the height up to
 ''' the top edge at 40% and 60% of the width, drawn in the border colour with the fill's opacity.
 ''' </summary>
 Private Sub DrawCamping(ByVal g As Drawing.Graphics, ByVal R As RectangleF)
  DrawForme(g, GetCamping(R), True)
  Dim O As New Pen(MyColor.OpacityColor(Me.Back.Bord.Color1, CShort(Me.Back.Interieur.Opacite)), 1)
  Dim P1, P2 As Point
  P1 = New Point(CInt(R.X + R.Width / 2), CInt(R.Top + R.Height / 5))
  P2 = New Point(CInt(R.X + 0.4 * R.Width), CInt(R.Y))
  g.DrawLine(O, P1, P2)
  P2 = New Point(CInt(R.X + 0.6 * R.Width), CInt(R.Y))
  g.DrawLine(O, P1, P2)
  O.Dispose()
 End Sub
#End Region
#End Region
 ''' <summary>
 ''' Built with False so no catalogue lookup runs. Back and Symbol are cloned, and Bounds, a
 ''' structure, is copied by value.
 ''' </summary>
 Public Overrides Function Clone() As Object Implements ICloneable.Clone
  Dim P As New MyPuce(False)
  P.Nom = Nom
  P.Puce = Puce
  P.Back = CType(Me.Back.Clone, MyBackground)
  P.Bounds = Bounds
  P.IsSymbol = IsSymbol
  If Me.Symbol IsNot Nothing Then
   P.Symbol = CType(Me.Symbol.Clone, MySymbole)
  End If
  Return P
 End Function
 Public Overloads Overrides Function CloneSansPositions(ByVal Ob As Object) As Object
  Return Nothing
 End Function
End Class

End Namespace
