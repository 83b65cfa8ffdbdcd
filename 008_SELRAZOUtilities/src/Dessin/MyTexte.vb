' Holds a drawable text label: its macro text, font, alignment, margins, offset, position, text
' and box backgrounds, arrow and arc. It turns the label into pixels, bytes, XML and script
' options. Drawing runs GetTexte (table variables, clock and environment macros, number or date
' format, word wrap), then GetSize to measure, then a translate-and-rotate transform, then
' background, glyphs and border, and keeps the bounds in mRect for IsOnTexte. GetBounds,
' GetPositionTitre and GetSize() read the size cached by the last GetSize(g), so a measure must
' come first. Named presets live in the MyTextes catalogue, which SetProcOptions fills and which
' IsNamed, GetXML and the syntax writers consult to emit only a name. WriteBytes and GetFromBytes
' share one fixed binary layout and must change together.
Imports System.Drawing.Font
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Drawing.StringFormat
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.IO

Imports Selrazo.Config
Imports Selrazo.Config.Index
Imports Selrazo.Utilities.Formes.Proprietes
Imports Selrazo.Config.Formats.MSH
Imports Selrazo.Utilities.Titres

Imports Selrazo.Parseur
Imports Selrazo.Data

Namespace Dessin
<Serializable()> Partial Public Class MyTexte
  Inherits MyXMLObjectFactory
  Implements ICloneable

  Implements ITexte

#Region "MyErreurException"
  ' Exception d'ERREUR pour le traitement du NAFF
  Private Class MyErreurException
    Inherits Exception
    Public Sub New()
    End Sub

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal Op As MyOption)
      ' Builds a two-line message, each line prefixed with ERREUR and a tab: the first names the
      ' option Op and says processing stops, the second carries the message.
      MyBase.New("ERREUR:" + vbTab + "Option " + Op.Nom + ". Le traitement va être interrompu." + vbCrLf + "ERREUR:" + vbTab + message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
      MyBase.New(message, inner)
    End Sub
  End Class

#End Region

#Region "MyAttentionException"
  ' Exception d'ATTENTION pour le traitement du NAFF
  Private Class MyAttentionException
    Inherits Exception
    Public Sub New()
    End Sub

    Public Sub New(ByVal message As String)
      MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal Op As MyOption)
      ' Same two-line layout as the error exception, but prefixed with ATTENTION and saying
      ' processing continues.
      MyBase.New("ATTENTION:" + vbTab + "Option " + Op.Nom + ". Le traitement continue." + vbCrLf + "ATTENTION:" + vbTab + message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
      MyBase.New(message, inner)
    End Sub
  End Class

#End Region


#Region "Public Methodes"

  ''' <summary>
  ''' ********************************************************************************************************
  ''' Définie les options du processus TEXTE à partir de la commande NAFF
  ''' </summary>
  ''' <param name="P"></param>
  ''' <remarks>
  ''' </remarks>
  ''' ********************************************************************************************************
  Public Sub SetProcOptions(ByVal P As Selrazo.Config.MyProc)
    ' Builds a catalogue preset from the TEXTE procedure options in a fixed order: name checks,
    ' then OUVRE copies an existing preset, then TEXTE, BACKGROUND and FLECHE adjust this
    ' instance, and only then is it added to MyTextes. Any MyErreurException thrown before the Add
    ' leaves the catalogue untouched. D is the start time used for the closing duration note.
    Dim D As DateTime = Now

    onInfoLog("")
    onInfoLog("")
    onInfoLog("NOTE:" & vbTab & "Début de la Proc TEXTE, " + D.ToLongDateString() + " " + D.ToLongTimeString())
    onInfoLog("")

    'Les deux options suivantes NOM existent ou pas
    If Not P.Item("NOM").IsInit Then
      ' NOM is mandatory and must be non-empty, because that name is the catalogue key used by the
      ' Add at the end.
      Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer un texte prédéfini")
    End If

    Dim NameTexte As String = P.Item("NOM").GetString("")
    If NameTexte = "" Then
      Throw New MyErreurException("Vous devez définir un nom avec l'option NOM pour créer un texte prédéfini")
    End If

    ' Without REPLACE an existing key is an error; with REPLACE this check is skipped and the
    ' final Add runs with the existing name.
    If Not P.Item("REPLACE").IsInit Then
      If MyTextes.Instance.ContainsKey(NameTexte) Then
        Throw New MyErreurException("le texte prédéfini " + NameTexte + " exite déjà. Utilisez l'option REPLACE pour le remplacer.")
      End If
    End If

    'En cas d'option OUVRE on deplise la définition 
    If P.Item("OUVRE").IsInit Then
      'Modifier x et y suivant ce qui est déjà présent dans la proc
      ' mais attention, on ne modifie ni le texte, ni sa couleur, ni son alingement, ni le background
      If P.Item("OUVRE").Args("NOM").IsInit Then
        ' OUVRE copies every property of the named preset into this instance, offset and name
        ' included since CheckPos is True; an unknown name is only logged and processing goes on.
        If MyTextes.Instance.ContainsKey(P.Item("OUVRE").Args("NOM").GetString("")) Then
          Dim T As MyTexte = CType(MyTextes.Instance.Item(P.Item("OUVRE").Args("NOM").GetString("")), MyTexte)
          If Not T Is Nothing Then
            GetProprietesFrom(T, True)
          End If
        Else
          onInfoLog("ATTENTION:" & vbTab + "Le texte prédéfini " + P.Item("OUVRE").Args("NOM").GetString("") + " n'existe pas.")
        End If
      End If
    End If

    'NOTE - Le seul texte pouvant être définit par l'option TEXTE de TEXTE est TEXTE_DEFAUT
    ' Il n'a pas d'intérêt de redéfinir d'autres textes
    ' Par contre Background et/ou Fleche peuvent être modifiés !!!
    If P.Item("TEXTE").IsInit Then
      ' GetTexteFromOption is given Me as its default, so it edits this instance's macro text,
      ' font and colour in place and returns either Me or a preset named by a NOM inside the
      ' option; the copy back also takes that preset's offset.
      Dim T As MyTexte = MyTexte.GetTexteFromOption(P.Item("TEXTE"), "", Me)
      GetProprietesFrom(T, True)
    End If

    'L'option doit exister dans la collection de backgrounds
    'On le rempace dans back
    If P.Item("BACKGROUND").IsInit Then
      ' The background name must exist in MyBackgrounds, otherwise the procedure stops; a found
      ' entry is copied into the box background Back only, leaving the text style BackTexte alone.
      If MyBackgrounds.Instance.ContainsKey(P.Item("BACKGROUND").Args("NOM").GetString("")) Then
        Dim B As MyBackground = CType(MyBackgrounds.Instance.Item(P.Item("BACKGROUND").Args("NOM").GetString("")), MyBackground)
        If Not B Is Nothing Then
          Back.GetProprietesFrom(B)
        Else
          Throw New MyErreurException("l'arrière plan " + P.Item("BACKGROUND").Args("NOM").GetString("") + " n'exite pas..")
        End If
      Else
        Throw New MyErreurException("l'arrière plan " + P.Item("BACKGROUND").Args("NOM").GetString("") + " n'exite pas..")
      End If

    End If

    ' FLECHE with a NOM copies that background into the arrow's fill, with the same missing-name
    ' error; NOFLECHE clears the arrow fill's IsBack flag whether or not NOM is given.
    If P.Item("FLECHE").IsInit Then
      If P.Item("FLECHE").Args("NOM").IsInit Then
        If MyBackgrounds.Instance.ContainsKey(P.Item("FLECHE").Args("NOM").GetString("")) Then
          Dim B As MyBackground = CType(MyBackgrounds.Instance.Item(P.Item("FLECHE").Args("NOM").GetString("")), MyBackground)
          If Not B Is Nothing Then
            Fleche.Interieur.GetProprietesFrom(B)
          Else
            Throw New MyErreurException("l'arrière plan " + P.Item("FLECHE").Args("NOM").GetString("") + " n'exite pas..")
          End If
        Else
          Throw New MyErreurException("l'arrière plan " + P.Item("FLECHE").Args("NOM").GetString("") + " n'exite pas..")
        End If
      End If
      If P.Item("FLECHE").Args("NOFLECHE").IsInit Then
        Fleche.Interieur.IsBack = False
      End If

    End If

    ' Registration comes last, after every option has been applied to this instance.
    MyTextes.Instance.Add(NameTexte, Me)
    onInfoLog("NOTE:" & vbTab + "Le texte prédéfini " + NameTexte + " est créé.")

    ' Elapsed time since D, formatted by Fonctions.FormatIntervalTemps for the closing note.
    Dim duration As TimeSpan = System.DateTime.Now.Subtract(D)

    onInfoLog("")
    onInfoLog("NOTE:" & vbTab + "Fin de la Proc TEXTE, le traitement a pris : " + Fonctions.FormatIntervalTemps(duration))
    onInfoLog("")

  End Sub

#End Region
  ''' <summary>
  ''' Identifies this class to MyInstanceFactory; the constructors use it to reach the catalogue of
  ''' texts, including its Defaut entry.
  ''' </summary>
  Public Overrides ReadOnly Property TypeObject() As MyInstanceFactory.TypeXMLObject
    Get
      Return MyInstanceFactory.TypeXMLObject.Texte
    End Get
  End Property
  ''' <summary>
  ''' Where the label sits relative to its anchor. The eight compass values shift the box by half
  ''' its size plus twice the box border width; Centre and Libre apply no shift; Fusion makes
  ''' GetBounds return the rectangle set by SetBoundsFusion. The Reseaux values have no case here
  ''' and take the zero shift.
  ''' </summary>
  Public Enum TypePositionTexte
    ' Il existe quelques positions prédéfinies 
    Centre
    Bas
    Haut
    Droite
    Gauche
    BasDroite
    HautDroite
    BasGauche
    HautGauche
    Reseaux
    ReseauxDebut
    ReseauxFin
    ReseauxCentre
    Libre
    Fusion
  End Enum
  ''' <summary>
  ''' Shape of the box behind the text: Rectangle and Ellipse fit the measured text rectangle,
  ''' Cercle uses a square whose side is the larger dimension, centred on the same point.
  ''' </summary>
  Public Enum TypeBackground
    Rectangle = 0
    Ellipse = 1
    Cercle = 2
  End Enum
  ''' <summary>
  ''' Its names match the &amp;-macros that GetTexte replaces with clock and environment values.
  ''' </summary>
  Public Enum ListeMacrosVariables
    longdate = 0
    longtime = 1
    shortdate = 2
    shorttime = 3
    mois = 4
    jour = 5
    annee = 6
    heure = 7
    minute = 8
    seconde = 9
    milliseconde = 10
    version = 11
    os = 12
    user = 13
    domaine = 14
    computer = 15
  End Enum
  ''' <summary>
  ''' Catalogue names that IsInterne treats as built in; None is the fallback for names that do not
  ''' parse.
  ''' </summary>
  Private Enum InternalEnum
    Defaut = 0
    Etiquette = 5
    Vierge = 6
    None = 99
  End Enum
  Private mFleche As MyFleche
  Public Property Fleche() As MyFleche
    Get
      Return mFleche
    End Get
    Set(ByVal Value As MyFleche)
      mFleche = Value
    End Set
  End Property
  ''' <summary>
  ''' Raw text with &amp;-macros; Texte holds the result once GetTexte has expanded it.
  ''' </summary>
  Public mMacroTexte As String
  Public Property MacroTexte() As String Implements ITexte.MacroTexte
    Get
      Return mMacroTexte
    End Get
    Set(ByVal value As String)
      mMacroTexte = value
    End Set
  End Property
  ''' <summary>
  ''' Last measured size including margins, written by GetSize(g) and GetFromBytes. GetBounds and
  ''' GetPositionTitre read it, so they give a zero-size box until a measure has run.
  ''' </summary>
  Private mSize As SizeF
  ' *************************************************************************************
  ' ATTENTION : les 3 proriétés Texte, Back et BackTexte ne font pas parati d'un BACKGROUND
  ' *************************************************************************************
  Public Angle As Short
  ''' <summary>
  ''' Shape of the background; the draw methods, GetBoundsForme and IsOnTexte branch on it.
  ''' </summary>
  Public mBackType As TypeBackground

  '{1:T Coordonnées locales
  Public mOffset As Point
  ''' <summary>
  ''' Padding added on each side of the measured text, so the box grows by twice each value: a 2 by
  ''' 3 margin turns a 60 by 14 text into a 64 by 20 box.
  ''' </summary>
  Public mMarge As Size
  Public mFormat As String
  Public IsWrap As Boolean
  ''' <summary>
  ''' Maximum characters per line when IsWrap is set, passed to WordWrap.
  ''' </summary>
  Public WrapCount As Integer
  Public IsArc As Boolean
  Public Arc As MyTexteArc
  '{1:B}

  '{1:T Propriétés prédéfinies, ne peuvent être modifiées par les l'utilisateur }
  Public mPosText As TypePositionTexte ' Prédéfinis
  ''' <summary>
  ''' Filter expression sent through ResFiltre by AppliquerFiltre and written out in the script
  ''' syntax.
  ''' </summary>
  Public mFiltre As String
  '{1:B}

  '{1:T Propriétés héritées
  Public Align As StringAlignment
  ''' <summary>
  ''' Text actually drawn, after macro expansion; the Draw overloads overwrite it on each call.
  ''' </summary>
  Public Texte As String
  ''' <summary>
  ''' Acts as the display flag: IsOnTexte ignores the label when it is False, the script syntax then
  ''' writes Masquer, and AppliquerFiltre lets a ResFiltre handler set it.
  ''' </summary>
  Public IsTitre As Boolean

  ' Il peut y avoir plusieurs background
  Public Back As MyBackground
  ''' <summary>
  ''' Style of the glyphs: its Interieur gives the brush that fills the letters and its Bord gives
  ''' the halo or outline colour, width and opacity, while Back is the box behind the text.
  ''' </summary>
  Public BackTexte As MyBackground

  ''' <summary>
  ''' Current font. The draw methods swap it between the export and drawing variants returned by
  ''' CONFIG.CARTE, so which variant it holds depends on the method that ran last.
  ''' </summary>
  Public F As Font

  ''' <summary>
  ''' Rescales the font by R, keeping family and style: a 10 point font with R = 1.5 becomes 15
  ''' points.
  ''' </summary>
  Public Sub ChangeRapportObjects(ByVal R As Double)
    F = New Font(F.FontFamily, CSng(F.Size * R), F.Style)
  End Sub
  '{1:B}

  Public Event ResFiltre(ByVal Filtre As String, ByRef Resultat As Boolean)
  ''' <summary>
  ''' Progress and warning lines for the procedure log, raised through onInfoLog.
  ''' </summary>
  Public Event InfoLog(ByVal Info As String)
  Protected Sub onInfoLog(ByVal Info As String)
    RaiseEvent InfoLog(Info)
  End Sub

  ''' <summary>
  ''' Data table and row whose variables GetTexte substitutes; they are used only when the table
  ''' exists and its N is at least IndexPositionDansFichier.
  ''' </summary>
  Public TaSELRAZO As MyTable
  Public IndexPositionDansFichier As Integer
  ''' <summary>
  ''' Last filter sent through ResFiltre, so AppliquerFiltre raises the event only when mFiltre
  ''' changes.
  ''' </summary>
  Private mLastSyntaxeApplied As String

  ''' <summary>
  ''' True copies the catalogue entry "Defaut"; False keeps the starting values, as Clone needs:
  ''' empty texts, Arial 10 centred, empty fills, arrow and arc.
  ''' </summary>
  Public Sub New(ByVal HasInit As Boolean)
      ' Gives every reference field an object before any catalogue copy, so a new instance can be
      ' measured, drawn or copied even when no Defaut entry exists.
      mMacroTexte = ""
      Texte = ""
      mFormat = ""
      mFiltre = ""
      WrapCount = 15 ' characters a line when IsWrap, within the text dialog's 1 to 1000 and its starting value
      Align = StringAlignment.Center
      F = New Font("Arial", 10)
      Arc = New MyTexteArc
      Back = New MyBackground(False)
      BackTexte = New MyBackground(False)
      mFleche = New MyFleche(False)
      ' The Defaut entry is copied through GetProprietesFrom, which takes clones of its
      ' backgrounds, font, arc and arrow.
      If HasInit Then
          Dim B As MyXMLObjectFactory = MyInstanceFactory.Instance(TypeObject).Item("Defaut")
          If B IsNot Nothing Then
              Nom = B.Nom
              GetProprietesFrom(B)
          End If
      End If
  End Sub
  ''' <summary>
  ''' A catalogue name copies a clone of that entry; any other name keeps the starting values of
  ''' New(False).
  ''' </summary>
  Public Sub New(ByVal Nom As String)
    Me.New(False)
    ' An unknown name keeps the starting values and leaves Nom unset; a known entry is cloned
    ' first and then copied, name included.
    If MyInstanceFactory.Instance(TypeObject).ContainsKey(Nom) Then
      Dim B As MyXMLObjectFactory = CType(MyInstanceFactory.Instance(TypeObject).Item(Nom).Clone, MyXMLObjectFactory)
      Me.Nom = B.Nom
      GetProprietesFrom(B)
    End If
  End Sub
  ''' <summary>
  ''' The parameterless form starts from the Defaut catalogue entry.
  ''' </summary>
  Public Sub New()
    Me.New(True)
  End Sub

#Region "Public fonction Get*"

  ''' <summary>
  ''' Opens the TexteSimple dialog on this instance and, on OK, copies the edited text back; the
  ''' result tells whether the user confirmed. CheckPos decides whether the offset is copied and is
  ''' also passed to IsNamed.
  ''' </summary>
  Public Function SetProprietes(ByVal CheckPos As Boolean, ByVal NeedTexte As Boolean) As Boolean
    Dim Dlg As New TexteSimple(Me, CheckPos, NeedTexte)
    If Dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
      Nom = ""
      ' The dialog's text keeps its name only while it still matches the named preset; an edited
      ' copy loses the name, so it is saved in full rather than as a reference.
      If Dlg.mTexte.IsNamed(CheckPos) Then
        Nom = Dlg.mTexte.Nom
      Else
        Dlg.mTexte.Nom = ""
      End If
      GetProprietesFrom(Dlg.mTexte, CheckPos)
      Return True
    End If
    Return False
  End Function

  ''' <summary>
  ''' Paste entry point: a whole text is copied without its offset, while a background, border or
  ''' fill only updates the box background Back; any other type is ignored.
  ''' </summary>
  Public Overrides Sub GetProprietesFrom(ByVal Ob As IClipBoardable)
    If TypeOf Ob Is MyTexte Then
      GetProprietesFrom(CType(Ob, MyTexte), False)
    ElseIf TypeOf Ob Is MyBackground Then
      Back.GetProprietesFrom(Ob)
    ElseIf TypeOf Ob Is MyBord Then
      Back.Bord.GetProprietesFrom(Ob)
    ElseIf TypeOf Ob Is MyInterieur Then
      Back.Interieur.GetProprietesFrom(Ob)
    End If
  End Sub

  ''' <summary>
  ''' Copies every display property from T, taking clones of the backgrounds, font, arc and arrow.
  ''' The filter and the cached size are not copied, and the offset only when CheckPos is True, so a
  ''' label can take a style without moving.
  ''' </summary>
  Public Overloads Sub GetProprietesFrom(ByVal T As MyTexte, ByVal CheckPos As Boolean)
    Nom = T.Nom
    MacroTexte = T.MacroTexte
    Texte = T.Texte
    IsTitre = T.IsTitre
    Back = CType(T.Back.Clone(), MyBackground)
    BackTexte = CType(T.BackTexte.Clone(), MyBackground)
    F = CType(T.F.Clone(), Font)
    Align = T.Align
    mFormat = T.mFormat
    Angle = T.Angle
    mMarge = T.mMarge
    If CheckPos Then
      mOffset = T.mOffset
    End If
    mBackType = T.mBackType
    IsArc = T.IsArc
    Arc = CType(T.Arc.Clone(), MyTexteArc)
    Fleche = CType(T.Fleche.Clone(), MyFleche)
    IsWrap = T.IsWrap
    WrapCount = T.WrapCount
    mPosText = T.mPosText
  End Sub

  ''' <summary>
  ''' Variant used for XML inheritance: takes T's style, position and offset (always), but keeps
  ''' this instance's macro text, drawn text and number format.
  ''' </summary>
  Public Sub GetProprietesFromOpen(ByVal T As MyTexte, ByVal CheckPos As Boolean)
    Nom = T.Nom
    IsTitre = T.IsTitre
    Back = CType(T.Back.Clone(), MyBackground)
    BackTexte = CType(T.BackTexte.Clone(), MyBackground)
    F = CType(T.F.Clone(), Font)
    Align = T.Align
    Angle = T.Angle
    mMarge = T.mMarge
    mOffset = T.mOffset
    IsArc = T.IsArc
    Arc = CType(T.Arc.Clone(), MyTexteArc)
    IsWrap = T.IsWrap
    WrapCount = T.WrapCount
    Fleche = CType(T.Fleche.Clone(), MyFleche)
    mPosText = T.mPosText
    mBackType = T.mBackType
  End Sub

  ''' <summary>
  ''' Retourne le texte après remplacement des macros
  ''' </summary>
  Public Function GetTexte(ByVal St As String) As String
    ' VB's = treats an empty string as equal to Nothing, so both Nothing and an empty input return
    ' an empty string here.
    If St = Nothing Then
      Return ""
    End If
    Dim Reponse As String = St
    ' The row's values from RecupLigneTexte go into mVariables, and those into the list from
    ' VariablesAttributs().TriVariablesLongueur(), whose order drives the replacements.
    If Not TaSELRAZO Is Nothing AndAlso TaSELRAZO.N >= IndexPositionDansFichier Then
      Dim Valeurs() As String = TaSELRAZO.RecupLigneTexte(IndexPositionDansFichier)
      Dim Variables As MyVariables = TaSELRAZO.VariablesAttributs().TriVariablesLongueur()
      TaSELRAZO.mVariables.SetValues(Valeurs)
      Variables.SetValues(TaSELRAZO.mVariables)
      ' Names are lower-cased, so macros in the text must be lower case. Order matters when one
      ' name starts another: with variables ab and abc, replacing &ab first would turn &abc into
      ' the value of ab followed by c.
      For i As Integer = 0 To Variables.Count - 1
        If Reponse = Nothing Then
          Return Nothing
        End If
        Dim V As MyVariable = Variables(i)
        ' Numeric values get a point as decimal separator whatever the culture, so 3,5 is written
        ' 3.5; a missing value simply removes the macro.
        If MyVariable.IsTypeNumeric(V.mType) Then
          If V.Valeur <> Nothing Then
            Reponse = Reponse.Replace("&" & V.Nom.ToLower(), V.Valeur.ToString().Replace(",", "."))
          Else
            Reponse = Reponse.Replace("&" & V.Nom.ToLower(), "")
            If Reponse = Nothing Then
              Return Nothing
            End If
          End If
        Else
          Reponse = Reponse.Replace("&" & V.Nom.ToLower(), V.Valeur)
          If Reponse = Nothing Then
            Return Nothing
          End If
        End If
        ' &label_ followed by the variable name becomes the variable's label, or its name when the
        ' label is empty.
        If V.Label = "" Then
          Reponse = Reponse.Replace("&label_" & V.Nom.ToLower(), V.Nom)
        Else
          Reponse = Reponse.Replace("&label_" & V.Nom.ToLower(), V.Label)
        End If
      Next
    End If
    If Reponse <> Nothing Then
      ' Clock and environment macros are expanded after the table ones, each read from Now at call
      ' time; the checks skip the remaining calls once the text has become empty.
      Reponse = Reponse.Replace("&longdate", Now.ToLongDateString())
    End If
    If Reponse <> Nothing Then
      Reponse = Reponse.Replace("&longtime", Now.ToLongTimeString())
    End If
    If Reponse <> Nothing Then
      Reponse = Reponse.Replace("&shortdate", Now.ToShortDateString())
    End If
    If Reponse <> Nothing Then
      Reponse = Reponse.Replace("&shorttime", Now.ToShortTimeString())
    End If
    If Reponse <> Nothing Then
      Reponse = Reponse.Replace("&mois", Now.Month.ToString())
    End If
    If Reponse <> Nothing Then
      Reponse = Reponse.Replace("&jour", Now.Day.ToString())
    End If
    If Reponse <> Nothing Then
      Reponse = Reponse.Replace("&annee", Now.Year.ToString())
    End If
    If Reponse <> Nothing Then
      Reponse = Reponse.Replace("&heure", Now.Hour.ToString())
    End If
    If Reponse <> Nothing Then
      Reponse = Reponse.Replace("&minute", Now.Minute.ToString())
    End If
    If Reponse <> Nothing Then
      Reponse = Reponse.Replace("&seconde", Now.Second.ToString())
    End If
    If Reponse <> Nothing Then
      Reponse = Reponse.Replace("&milliseconde", Now.Millisecond.ToString())
    End If
    If Reponse <> Nothing Then
      ' &version is the runtime version as major.minor, and &os is the platform name followed by
      ' the major OS version number.
      Reponse = Reponse.Replace("&version", Environment.Version.Major.ToString() & "." & Environment.Version.Minor.ToString())
    End If
    If Reponse <> Nothing Then
      Reponse = Reponse.Replace("&os", Environment.OSVersion.Platform.ToString() & " " & Environment.OSVersion.Version.Major.ToString())
    End If
    If Reponse <> Nothing Then
      Reponse = Reponse.Replace("&user", Environment.UserName)
    End If
    If Reponse <> Nothing Then
      Reponse = Reponse.Replace("&domaine", Environment.UserDomainName)
    End If
    If Reponse <> Nothing Then
      Reponse = Reponse.Replace("&computer", Environment.MachineName)
    End If
    ' An emptied text is normalised to an empty string before the final passes.
    If Reponse = Nothing Then
      Reponse = ""
    End If
    ' Final passes in order: the two Fonctions replacements, number or date formatting of the
    ' whole text, then word wrapping at WrapCount characters.
    Reponse = Fonctions.RemplaceF(Reponse)
    Reponse = Fonctions.RemplaceFormat(Reponse)
    Reponse = FormatTexte(Reponse)
    If IsWrap Then
      Reponse = WordWrap(Reponse, WrapCount)
    End If
    Return Reponse
  End Function

  ''' <summary>
  ''' Formats Texte with mFormat. Points are turned into commas before parsing, so with a
  ''' comma-decimal culture 3.5 parses; any parse failure returns the text unchanged.
  ''' </summary>
  Public Function FormatTexte() As String
    If mFormat.Trim() = "" Then
      Return Texte
    End If
    Dim Valeur As Double
    Try
      Valeur = CDbl(Texte.Replace(".", ","))
    Catch ex As Exception
      Return Texte
    End Try
    ' A format starting with D, M or Y reads the number as an OLE Automation date, so 1.5 is noon
    ' one day after the OLE base date; any other format is numeric, so 3.14159 with 0.00 is
    ' rounded to two decimals.
    If mFormat.Trim().ToUpper().StartsWith("D") Or mFormat.Trim().ToUpper().StartsWith("M") Or mFormat.Trim().ToUpper().StartsWith("Y") Then
      Return Format(DateTime.FromOADate(Valeur), mFormat.Trim())
    End If
    If mFormat <> "" Then
      Return Format(Valeur, mFormat.Trim())
    End If
    Return Texte
  End Function

  ''' <summary>
  ''' Same rules applied to a given string; GetTexte calls it on the whole expanded text, so a text
  ''' that is not a single number passes through unchanged.
  ''' </summary>
  Public Function FormatTexte(ByVal Text As String) As String
    If mFormat.Trim() = "" Then
      Return Text
    End If
    Dim Valeur As Double
    Try
      Valeur = CDbl(Text.Replace(".", ","))
    Catch ex As Exception
      Return Text
    End Try
    If mFormat.Trim().ToUpper().StartsWith("D") Or mFormat.Trim().ToUpper().StartsWith("M") Or mFormat.Trim().ToUpper().StartsWith("Y") Then
      Return Format(DateTime.FromOADate(Valeur), mFormat.Trim())
    End If
    If mFormat <> "" Then
      Return Format(Valeur, mFormat.Trim())
    End If
    Return Text
  End Function

  ''' <summary>
  ''' Applique le filtre 
  ''' </summary>
  ''' <remarks>
  ''' </remarks>
  Public Sub AppliquerFiltre()
    '1:A
    If mFiltre <> Nothing Then
      ' The event fires only when the filter differs from the last one sent, and the handler may
      ' change IsTitre, which is passed by reference.
      If mFiltre <> mLastSyntaxeApplied Then
        RaiseEvent ResFiltre(mFiltre, IsTitre)
        mLastSyntaxeApplied = mFiltre
      End If
    Else
      ' Clearing the memory when there is no filter lets the next non-empty filter fire again,
      ' even if it equals the previous one.
      mLastSyntaxeApplied = ""
    End If
  End Sub

  ''' <summary>
  ''' The path overloads draw nothing for a text.
  ''' </summary>
  Public Overrides Sub Draw(ByVal g As Graphics, ByVal P() As GraphicsPath, ByVal Closed As Boolean)

  End Sub

  Public Overrides Sub Draw(ByVal g As Graphics, ByVal P As GraphicsPath, ByVal Closed As Boolean)

  End Sub
  ''' <summary>
  ''' Coordinates are rounded to whole pixels before the integer overload.
  ''' </summary>
  Public Overrides Sub Draw(ByVal g As Graphics, ByVal x As Double, ByVal y As Double)
    Draw(g, CInt(x), CInt(y))
  End Sub
  ''' <summary>
  ''' Expands MacroTexte into Texte and draws it at anchor x, y; an expansion that comes out empty
  ''' draws nothing, arrow and box included.
  ''' </summary>
  Public Overloads Sub Draw(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer) Implements ITexte.Draw

    Texte = GetTexte(MacroTexte)
    If Texte = "" Then
      Exit Sub
    End If
    Draw(g, Texte, x, y)
  End Sub

  ''' <summary>
  ''' Draws the given text around anchor x, y. Order: wrap, measure with the export font, build the
  ''' centred box, draw on an arc if IsArc, otherwise the arrow, then save the bounds, move the
  ''' origin, and draw background, glyphs and border before restoring the Graphics state.
  ''' </summary>
  Public Overloads Sub Draw(ByVal g As Graphics, ByVal Texte As String, ByVal x As Integer, ByVal y As Integer) Implements ITexte.Draw
    If Texte = "" Then
      Exit Sub
    End If
    Me.Texte = Texte

    If IsWrap Then
      Me.Texte = WordWrap(Me.Texte, WrapCount)
    End If

    F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(F)

    ' Box and circle are built around the origin because TranslateTransform later moves the origin
    ' onto the label's centre: an 80 by 20 size gives RText (-40, -10, 80, 20) and the circle
    ' square (-40, -40, 80, 80).
    Dim mSize As SizeF = GetSize(g)
    Dim RText As Rectangle = New Rectangle(CInt(-mSize.Width / 2), CInt(-mSize.Height / 2), CInt(mSize.Width), CInt(mSize.Height))
    ' Mini 1/2
    Dim Mini As Integer = CInt(Math.Max(mSize.Width, mSize.Height))
    ' RCercle avec le rayon MINI/2 est placé sur le 3/4 en haut à droite du centre
    Dim RCercle As Rectangle = New Rectangle(CInt(-Mini / 2), CInt(-Mini / 2), Mini, Mini)

    ' Arc drawing gets the drawing-font variant; the straight path switches back to the export
    ' font just after.
    F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(F)

    ' Arc text replaces the box, the arrow and the bounds update entirely.
    If IsArc Then
      Arc.Draw(g, Me, x, y)
      Exit Sub
    End If

    F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(F)

    ' P is the position shift without rotation, so the arrow runs from anchor + offset + shift to
    ' the anchor; a zero offset draws no arrow, as both ends would coincide.
    Dim P As Point = GetDecalagePosition(g)
    ' FLECHE : Dessine la flèche, sans décalage du cadre
    If mOffset.X <> 0 Or mOffset.Y <> 0 Then
      If Fleche.IsFleche Then
        Fleche.Draw(g, New PointF(x + mOffset.X + P.X, y + mOffset.Y + P.Y), New PointF(x, y))
      End If
    End If

    'On sauvegarde le mRect
    mRect = GetBounds(x, y)
    ' Saving and restoring the Graphics state keeps the translation and rotation from reaching the
    ' caller's later drawing.
    Dim StateSave As System.Drawing.Drawing2D.GraphicsState = g.Save()
    ' on se déplace
    TranslateTransform(g, x, y)

    'BACKGROUND
    DrawBackground(g, Rectangle.Round(RText), Rectangle.Round(RCercle))

    ' TEXTE
    DrawTexte(g, RText)

    ' Encadrement
    DrawBorder(g, Rectangle.Round(RText), Rectangle.Round(RCercle))
    g.Restore(StateSave)

  End Sub
  ''' <summary>
  ''' Bounds from the last draw or GetBoundsForme, used for hit testing by IsOnTexte and as the
  ''' fixed box when the position is Fusion.
  ''' </summary>
  Private mRect As Rectangle
  ''' <summary>
  ''' Fills the box shape chosen by mBackType; a Cercle uses the square RCercle so the disc has
  ''' equal width and height.
  ''' </summary>
  Public Sub DrawBackground(ByVal g As Graphics, ByVal RText As Rectangle, ByVal RCercle As Rectangle)
    Select Case mBackType
      Case TypeBackground.Rectangle
        Back.Interieur.DrawRectangle(g, Rectangle.Round(RText))
      Case TypeBackground.Ellipse
        Back.Interieur.DrawDisque(g, Rectangle.Round(RText))
      Case TypeBackground.Cercle
        Back.Interieur.DrawDisque(g, Rectangle.Round(RCercle))
    End Select

  End Sub
  ''' <summary>
  ''' Strokes the same shape as DrawBackground; callers run it after the glyphs so the frame lies on
  ''' top.
  ''' </summary>
  Public Sub DrawBorder(ByVal g As Graphics, ByVal RText As Rectangle, ByVal RCercle As Rectangle)
    Select Case mBackType
      Case TypeBackground.Rectangle
        Back.Bord.DrawRectangle(g, Rectangle.Round(RText))
      Case TypeBackground.Ellipse
        Back.Bord.DrawDisque(g, Rectangle.Round(RText))
      Case TypeBackground.Cercle
        Back.Bord.DrawDisque(g, Rectangle.Round(RCercle))
    End Select

  End Sub

  ''' <summary>
  ''' Title counterpart of Draw: expands MacroTexte and draws nothing when the result is empty.
  ''' </summary>
  Public Sub DrawTitre(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
    Texte = GetTexte(MacroTexte)
    If Texte = "" Then
      Exit Sub
    End If
    DrawTitre(g, Texte, x, y)
  End Sub

  ''' <summary>
  ''' Draws into a fixed rectangle as fill, glyphs and frame, always as a rectangle whatever
  ''' mBackType is, with no rotation, offset, arrow or arc. The string is stored in MacroTexte,
  ''' while DrawTexte draws the current Texte field.
  ''' </summary>
  Public Overloads Sub Draw(ByVal g As Graphics, ByVal Texte As String, ByVal RText As Rectangle)

    If Texte = "" Then
      Exit Sub
    End If

    MacroTexte = Texte

    F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(F)

    Dim mSize As SizeF = GetSize(g)
    Dim Mini As Integer = CInt(Math.Max(mSize.Width, mSize.Height))

    'BACKGROUND
    Back.Interieur.DrawRectangle(g, Rectangle.Round(RText))

    ' TEXTE
    DrawTexte(g, RText)

    ' Encadrement
    Back.Bord.DrawRectangle(g, Rectangle.Round(RText))

  End Sub

  ' **************************************************************************************
  ' DrawTitre
  ' Dessine le titre en background d'un graphe
  ' **************************************************************************************
  Public Sub DrawTitre(ByVal g As Graphics, ByVal Texte As String, ByVal x As Integer, ByVal y As Integer)

    ' Draws a title placed within the visible clip area rather than at a map point: except for
    ' Libre, the position comes from GetPositionTitre.
    If Texte = "" Then
      Exit Sub
    End If

    Me.Texte = Texte

    F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(F)

    Dim mSize As SizeF = GetSize(g)
    Dim RText As Rectangle = New Rectangle(CInt(-mSize.Width / 2), CInt(-mSize.Height / 2), CInt(mSize.Width), CInt(mSize.Height))
    ' Mini 1/2
    Dim Mini As Integer = CInt(Math.Max(mSize.Width, mSize.Height))
    ' RCercle avec le rayon MINI/2 est placé sur le 3/4 en haut à droite du centre
    Dim RCercle As Rectangle = New Rectangle(CInt(-Mini / 2), CInt(-Mini / 2), Mini, Mini)

    F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(F)

    If mPosText <> TypePositionTexte.Libre Then
      Dim P As Point = GetPositionTitre(Rectangle.Round(g.VisibleClipBounds))
      ' A computed point is used only when both coordinates are positive, so a (0, 0) answer, as
      ' for Reseaux or Fusion, keeps the given x and y.
      If P.X > 0 And P.Y > 0 Then
        x = P.X
        y = P.Y
      End If
    End If
    ' As in Draw, arc text replaces the box, arrow and bounds.
    If IsArc Then
      Arc.Draw(g, Me, x, y)
      Exit Sub
    End If

    F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(F)

    ' FLECHE : Dessine la flèche, sans décalage du cadre
    If mOffset.X <> 0 Or mOffset.Y <> 0 Then
      If Fleche.IsFleche Then
        ' Unlike Draw, the arrow starts at the anchor plus offset only, with no position shift.
        Fleche.Draw(g, New PointF(x + mOffset.X, y + mOffset.Y), New PointF(x, y))
      End If
    End If

    'On sauvegarde le mRect
    mRect = GetBounds(x, y)

    ' TranslateTransformTitre places the origin from the clip bounds again, or at x, y for Libre,
    ' then applies the offset and rotation.
    Dim StateSave As System.Drawing.Drawing2D.GraphicsState = g.Save()
    ' on se déplace
    TranslateTransformTitre(g, x, y)
    'BACKGROUND

    Select Case mBackType
      Case TypeBackground.Rectangle
        Back.Interieur.DrawRectangle(g, Rectangle.Round(RText))
      Case TypeBackground.Ellipse
        Back.Interieur.DrawDisque(g, Rectangle.Round(RText))
      Case TypeBackground.Cercle
        Back.Interieur.DrawDisque(g, Rectangle.Round(RCercle))
    End Select

    ' TEXTE
    DrawTexte(g, RText)

    ' Encadrement
    Select Case mBackType
      Case TypeBackground.Rectangle
        Back.Bord.DrawRectangle(g, Rectangle.Round(RText))
      Case TypeBackground.Ellipse
        Back.Bord.DrawDisque(g, Rectangle.Round(RText))
      Case TypeBackground.Cercle
        Back.Bord.DrawDisque(g, Rectangle.Round(RCercle))
    End Select
    g.Restore(StateSave)


  End Sub

  ''' <summary>
  ''' Legend text inside a given rectangle: glyphs only, no box; an arc is centred on the
  ''' rectangle's centre.
  ''' </summary>
  Public Sub DrawLegende(ByVal g As Graphics, ByVal Texte As String, ByVal RText As Rectangle)

    If Texte = "" Then Exit Sub

    Me.Texte = Texte

    If IsArc Then
      Arc.Draw(g, Me, CInt(RText.X + RText.Width / 2), CInt(RText.Y + RText.Height / 2))
      Exit Sub
    End If

    DrawTexte(g, RText)

  End Sub

  ''' <summary>
  ''' Table cell: rectangle fill, glyphs and frame inside RText with no transform; the horizontal
  ''' alignment still comes from Align.
  ''' </summary>
  Public Sub DrawCellule(ByVal g As Graphics, ByVal Texte As String, ByVal RText As Rectangle, ByVal alignCellule As StringAlignment)

    If Texte = "" Then Exit Sub

    Me.Texte = Texte

    If IsArc Then
      Arc.Draw(g, Me, CInt(RText.X + RText.Width / 2), CInt(RText.Y + RText.Height / 2))
      Exit Sub
    End If

    Back.Interieur.DrawRectangle(g, RText)
    DrawTexte(g, RText)
    Back.Bord.DrawRectangle(g, RText)

  End Sub

  ''' <summary>
  ''' ********************************************************************************************************
  ''' Dessine seulement le texte sans force les conditions suivante sont dans la fonction
  ''' </summary>
  ''' <param name="g">
  ''' Graphique d'affichage	
  ''' </param>
  ''' <param name="RText">
  ''' Rectangle
  ''' </param>
  ''' <remarks>
  ''' </remarks>
  ''' ********************************************************************************************************
  Public Sub DrawTexte(ByVal g As Graphics, ByVal RText As Rectangle)
    ' Builds a StringFormat from Align with vertical centring and picks the renderer: a text
    ' without b tags goes whole through DrawNormalString, a tagged one character by character
    ' through DrawTaggedString. Comparing lengths is enough, since removing tags can only shorten
    ' the text.
    If Texte = Nothing Then Exit Sub

    Dim SF As System.Drawing.StringFormat = New StringFormat
    SF.Alignment = Align
    SF.LineAlignment = StringAlignment.Center

    Dim cleanString As String = GetCleanText(Texte)
    If cleanString.Length = Texte.Length Then
      DrawNormalString(g, RText, SF)
    Else
      DrawTaggedString(g, Texte, cleanString, RText, SF)
    End If

    SF.Dispose()
  End Sub

  ''' <summary>
  ''' ********************************************************************************************************
  ''' Dessine seulement le texte sans force les conditions suivante sont dans la fonction
  ''' </summary>
  ''' <param name="g">
  ''' Graphique d'affichage	
  ''' </param>
  ''' <param name="RText">
  ''' Rectangle
  ''' </param>
  ''' <remarks>
  ''' </remarks>
  ''' ********************************************************************************************************
  Public Sub DrawTexte(ByVal g As Graphics, ByVal RText As Rectangle, ByVal SF As StringFormat)

    ' Same choice as the other overload, but with the caller's StringFormat, which the caller
    ' keeps and disposes.
    If Texte = Nothing Then Exit Sub

    Dim cleanString As String = GetCleanText(Texte)
    If cleanString.Length = Texte.Length Then
      DrawNormalString(g, RText, SF)
    Else
      DrawTaggedString(g, Texte, cleanString, RText, SF)
    End If

  End Sub

  Private Sub DrawNormalString(ByVal g As Graphics, ByVal RText As Rectangle, ByVal SF As StringFormat)
    ' Draws the whole string with the halo or outline of BackTexte.Bord; the font is switched to
    ' the export variant for drawing and back to the drawing variant at the end.
    F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(F)

    ' attention, en imprimé, ces paramètres doivent rester impérativement
    g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
    g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit

    ' Above 18 points with a border, the glyphs become a GraphicsPath that is filled and stroked,
    ' giving a true outline; smaller or borderless text goes through DrawString.
    If F.Size > 18 And BackTexte.Bord.IsBord Then
      ' Si le texte doit être encadré 
      ' et que sa taille dépasse 18° 
      ' AddString est impératif
      ' en esperant que le rendu soit meilleur
      ' En fait non IL FAUT POUVOIR LES DEUX
      Dim GP As New GraphicsPath
      GP.AddString(Texte, F.FontFamily, F.Style, F.Size, RText, SF)
      ' The MyColor Class handles transparancy preferences
      ' Le fillfragment génère l'erreur GDI+ quand oon écrit avec NotDefined...

      BackTexte.Interieur.Draw(g, GP)
      BackTexte.Bord.Draw(g, GP, True)

      GP.Dispose()
    Else
      ' on crée la couleur des ombres
      If BackTexte.Bord.IsBord Then
        ' The halo brush uses the border colour at the border opacity.
        Dim B As SolidBrush = New SolidBrush(MyColor.OpacityColor(BackTexte.Bord.Color1, CShort(BackTexte.Bord.Opacite)))
        ' Halo: for each radius i from 1 to DWidth1 the text is drawn at the eight neighbours at
        ' distance i, in the order (-i,-i), (-i,0), (-i,i), (0,i), (i,i), (i,0), (i,-i), (0,-i);
        ' with DWidth1 = 2 that makes 16 shadow passes.
        For i As Integer = 1 To BackTexte.Bord.DWidth1 Step 1
          ' le fond
          Dim RBack As RectangleF = RText
          RBack.Offset(-i, -i)
          g.DrawString(Texte, F, B, RBack, SF)

          RBack.Offset(0, i)
          g.DrawString(Texte, F, B, RBack, SF)

          RBack.Offset(0, i)
          g.DrawString(Texte, F, B, RBack, SF)

          RBack.Offset(i, 0)
          g.DrawString(Texte, F, B, RBack, SF)

          RBack.Offset(i, 0)
          g.DrawString(Texte, F, B, RBack, SF)

          RBack.Offset(0, -i)
          g.DrawString(Texte, F, B, RBack, SF)

          RBack.Offset(0, -i)
          g.DrawString(Texte, F, B, RBack, SF)

          RBack.Offset(-i, 0)
          g.DrawString(Texte, F, B, RBack, SF)

        Next
      End If

      ' The glyphs are filled last with the BackTexte interior brush, so they sit on top of the
      ' halo.
      g.DrawString(Texte, F, BackTexte.Interieur.GetBrush(RText), RText, SF)
    End If

    F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(F)
  End Sub

  ''' <summary>
  ''' Removes every lower-case opening and closing b tag; the result is what is measured and drawn
  ''' in tagged mode.
  ''' </summary>
  Private Function GetCleanText(ByVal text As String) As String
    If (text Is Nothing) Then
      Return Nothing
    End If

    Dim result As String = text.Replace(startTag, "")
    result = result.Replace(endTag, "")
    Return result
  End Function

  ''' <summary>
  ''' Tags are matched case-sensitively here, unlike DrawTexteWithBold, which searches upper-cased
  ''' text.
  ''' </summary>
  Private Shared startTag As String = "<b>"
  Private Shared endTag As String = "</b>"

  ''' <summary>
  ''' Turns each tag pair into a range over the tag-free text; c counts the tag characters already
  ''' passed, so positions shift left by it. Example a, opening tag, cd, closing tag, e: start 1,
  ''' closing tag at 6, trueStart 1 - 0 = 1, length 6 - 0 - 3 - 1 = 2, giving (1, 2), which is cd in
  ''' acde.
  ''' </summary>
  Private Function GetCharacterRanges(ByVal text As String) As List(Of CharacterRange)
    Dim index As Integer = 0
    Dim characterRanges As List(Of CharacterRange) = New List(Of CharacterRange)
    Dim c As Integer = 0
    While index < text.Length
      index = text.IndexOf(startTag, index)
      If index >= 0 Then
        ' An opening tag with no later closing tag yields no range; the scan steps on by one
        ' character.
        If text.IndexOf(endTag, index) > index Then
          Dim endIndex As Integer = text.IndexOf(endTag, index)
          Dim trueStart As Integer = index - c
          Dim trueLength As Integer = endIndex - c - startTag.Length - trueStart
          characterRanges.Add(New CharacterRange(trueStart, trueLength))
          ' c grows by 3 + 4 = 7 after each pair, since both tags are absent from the clean text.
          index = endIndex + startTag.Length
          c += startTag.Length + endTag.Length
        Else
          index += 1
        End If
      Else
        Exit While
      End If

    End While
    Return characterRanges
  End Function

  ''' <summary>
  ''' Draws each character of the clean text in its own measured box, in bold when that box overlaps
  ''' a bold range. GDI+ measures at most 32 character ranges per StringFormat, so bold ranges are
  ''' handled 32 at a time and single characters are measured in chunks of 32. Any exception ends
  ''' the drawing in the empty Catch, with nothing reported.
  ''' </summary>
  Private Sub DrawTaggedString(ByVal g As Graphics, ByVal text As String, ByVal cleanString As String, ByVal layoutRect As RectangleF, ByVal layoutFormat As StringFormat)
    Dim brush As Brush = BackTexte.Interieur.GetBrush(layoutRect)
    Dim characterRanges As List(Of CharacterRange) = GetCharacterRanges(text)

    '' We need to set a new character range for each character so that
    '' we can obtain the proper offset for each character
    Dim offsetRanges As List(Of CharacterRange) = New List(Of CharacterRange)
    ' One range per character gives each character's laid-out position within the whole string's
    ' layout.
    Dim i As Integer = 0
    While i < cleanString.Length
      offsetRanges.Add(New CharacterRange(i, 1))
      i += 1
    End While


    ' Find the total number of groups that we'll have to do.
    Dim trueCharactersRemaining As Integer = characterRanges.Count
    Dim trueCharacterOffset As Integer = 0

    '' We can only do 32 at a time!
    Dim boldFont As Font = New Font(F.FontFamily, F.Size, FontStyle.Bold)
    Try
      Do
        ' Each pass takes up to 32 bold ranges starting at trueCharacterOffset: with 40 ranges the
        ' first pass takes 32 and the second 8.
        Dim thisSetNum As Integer = Math.Min(trueCharactersRemaining, 32)
        Dim trueCharacterSet As List(Of CharacterRange) = characterRanges.GetRange(trueCharacterOffset, thisSetNum)
        Dim ThisSetCount As Integer = trueCharacterSet.Count
        layoutFormat.SetMeasurableCharacterRanges(trueCharacterSet.ToArray())
        ' Use the true region list and string to retrieve an array of location
        ' for our characters in each region
        Dim allTrueRegions As Region() = g.MeasureCharacterRanges(cleanString, F, layoutRect, layoutFormat)

        Dim finalRangeList As List(Of CharacterRange) = New List(Of CharacterRange)
        Dim allOffsetRegions As List(Of Region) = New List(Of Region)

        ' Each pass measures all characters again in chunks of up to 32, on a clone of the format,
        ' so the bold ranges set on layoutFormat stay in place.
        For y As Integer = 0 To cleanString.Length - 1 Step 32
          Dim currentCharacterRange As List(Of CharacterRange) = offsetRanges.GetRange(y, Math.Min(cleanString.Length - y, 32))
          Dim thisFormat As StringFormat = CType(layoutFormat.Clone(), StringFormat)
          thisFormat.SetMeasurableCharacterRanges(currentCharacterRange.ToArray())
          Dim noOffsetRegions As Region() = g.MeasureCharacterRanges(cleanString, F, layoutRect, thisFormat)
          'now create the final list
          For index As Integer = 0 To currentCharacterRange.Count - 1
            finalRangeList.Add(currentCharacterRange(index))
            allOffsetRegions.Add(noOffsetRegions(index))
          Next
        Next

        ' A character is bold when its box intersects any bold region of the current pass; the
        ' check stops at the first hit.
        For i1 As Integer = 0 To allOffsetRegions.Count - 1 Step 1
          Dim previousIntersection As Boolean = False
          Dim currentRegion As RectangleF = allOffsetRegions(i1).GetBounds(g)
          'if you wanted to determine the exact length of the characters you
          'could use the approach above to compare this current character
          'to the previous characters in the string
          'now we compare the region for this character to all of the laid out
          'regions verifying if the area has already been measure and something was drawn there
          For k As Integer = 0 To ThisSetCount - 1 Step 1
            Dim currentMeasurement As RectangleF = allTrueRegions(k).GetBounds(g)
            If (currentRegion.IntersectsWith(currentMeasurement)) Then
              previousIntersection = True
              Exit For
            End If
          Next

          ' The box grows on each side by two fifths of the font size, 4 units for a 10 point
          ' font, leaving room for the character drawn centred in it.
          Dim inflate As SizeF = New SizeF((2 * F.Size) / 5, (2 * F.Size) / 5)
          currentRegion.Inflate(inflate)
          Dim singleCharFormat As StringFormat = New StringFormat()
          singleCharFormat.Alignment = StringAlignment.Center
          singleCharFormat.LineAlignment = StringAlignment.Center
          Dim fnt As Font = CType(F.Clone(), Font)

          If (previousIntersection) Then
            fnt = boldFont
          End If

          ' The character is taken at trueCharacterOffset + i1 in the clean text.
          Dim car As String = cleanString.Substring(trueCharacterOffset + i1, 1)
          ' Same eight-direction halo as DrawNormalString, applied per character.
          If BackTexte.Bord.IsBord Then
            Dim B As SolidBrush = New SolidBrush(MyColor.OpacityColor(BackTexte.Bord.Color1, CShort(BackTexte.Bord.Opacite)))
            For c1 As Integer = 1 To BackTexte.Bord.DWidth1 Step 1
              ' le fond
              Dim RBack As RectangleF = currentRegion
              RBack.Offset(-c1, -c1)
              g.DrawString(car, fnt, B, RBack, singleCharFormat)

              RBack.Offset(0, c1)
              g.DrawString(car, fnt, B, RBack, singleCharFormat)

              RBack.Offset(0, c1)
              g.DrawString(car, fnt, B, RBack, singleCharFormat)

              RBack.Offset(c1, 0)
              g.DrawString(car, fnt, B, RBack, singleCharFormat)

              RBack.Offset(c1, 0)
              g.DrawString(car, fnt, B, RBack, singleCharFormat)

              RBack.Offset(0, -c1)
              g.DrawString(car, fnt, B, RBack, singleCharFormat)

              RBack.Offset(0, -c1)
              g.DrawString(car, fnt, B, RBack, singleCharFormat)

              RBack.Offset(-c1, 0)
              g.DrawString(car, fnt, B, RBack, singleCharFormat)

            Next
          End If
          ' Fill with the interior brush computed once for the whole layout rectangle.
          g.DrawString(car, fnt, brush, currentRegion, singleCharFormat)
        Next

        ' The loop ends once all bold ranges are used; with no range at all, a single pass draws
        ' every character in the regular font.
        trueCharacterOffset += thisSetNum
        trueCharactersRemaining -= thisSetNum
      Loop While trueCharactersRemaining > 0
    Catch e As System.Exception
    End Try
  End Sub

  ''' <summary>
  ''' Searches the upper-cased text for tag pairs, so tags match in any case. Without pairs, or when
  ''' the font is already bold, it draws exactly like DrawNormalString, with any tags drawn as
  ''' written.
  ''' </summary>
  Public Sub DrawTexteWithBold(ByVal g As Graphics, ByVal RText As Rectangle, ByVal SF As StringFormat)
    F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(F)

    ' attention, en imprimé, ces paramètres doivent rester impérativement
    g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
    g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit

    Dim RowIDArrayBold As New MyRowIDArray
    Dim RowIDArrayEndBold As New MyRowIDArray

    Dim pos As Integer = 0

    ' Records the start of each opening tag and of the closing tag after it; the search resumes at
    ' the closing tag and stops at the first opening tag that has none.
    While Texte.ToUpper.IndexOf("<B>", pos) > -1
      Dim p1 As Integer = Texte.ToUpper.IndexOf("<B>", pos) + 1
      If Texte.ToUpper.IndexOf("</B>", p1) > -1 Then
        RowIDArrayBold.Add(Texte.ToUpper.IndexOf("<B>", pos))
        RowIDArrayEndBold.Add(Texte.ToUpper.IndexOf("</B>", p1))
        pos = Texte.ToUpper.IndexOf("</B>", p1)
      Else
        Exit While
      End If
    End While

    If RowIDArrayBold.Count > 0 And F.Style <> FontStyle.Bold Then

      If RowIDArrayBold(0) > 0 Then

        Dim Lignes() As String = Texte.Split(ControlChars.Cr)
        Dim count As Integer = 0
        Dim decalageY As Integer = 0
        For i As Integer = 0 To Lignes.Length - 1
          Dim BoldLine As Boolean = False

          For j As Integer = 0 To RowIDArrayBold.Count - 1

            If RowIDArrayBold(j) > count And RowIDArrayBold(j) < count + Lignes(i).Length Or _
            RowIDArrayEndBold(j) > count And RowIDArrayEndBold(j) < count + Lignes(i).Length Then

            End If
          Next
          Dim rect As SizeF = g.MeasureString(Texte, F)

          Dim RTextLigne As RectangleF = New RectangleF(RText.X, RText.Y + decalageY, RText.Width, rect.Height)
          decalageY = CInt(decalageY + rect.Height)
          count = count + Lignes(i).Length

        Next


      End If
    Else

      ' Same rendering as DrawNormalString: path outline above 18 points with a border, otherwise
      ' halo and fill.
      If F.Size > 18 And BackTexte.Bord.IsBord Then
        ' Si le texte doit être encadré 
        ' et que sa taille dépasse 18° 
        ' AddString est impératif
        ' en esperant que le rendu soit meilleur
        ' En fait non IL FAUT POUVOIR LES DEUX
        Dim GP As New GraphicsPath
        GP.AddString(Texte, F.FontFamily, F.Style, F.Size, RText, SF)
        ' The MyColor Class handles transparancy preferences
        ' Le fillfragment génère l'erreur GDI+ quand oon écrit avec NotDefined...

        BackTexte.Interieur.Draw(g, GP)
        BackTexte.Bord.Draw(g, GP, True)

        GP.Dispose()
      Else
        ' on crée la couleur des ombres
        If BackTexte.Bord.IsBord Then
          Dim B As SolidBrush = New SolidBrush(MyColor.OpacityColor(BackTexte.Bord.Color1, CShort(BackTexte.Bord.Opacite)))
          For i As Integer = 1 To BackTexte.Bord.DWidth1 Step 1
            ' le fond
            Dim RBack As RectangleF = RText
            RBack.Offset(-i, -i)
            g.DrawString(Texte, F, B, RBack, SF)

            RBack.Offset(0, i)
            g.DrawString(Texte, F, B, RBack, SF)

            RBack.Offset(0, i)
            g.DrawString(Texte, F, B, RBack, SF)

            RBack.Offset(i, 0)
            g.DrawString(Texte, F, B, RBack, SF)

            RBack.Offset(i, 0)
            g.DrawString(Texte, F, B, RBack, SF)

            RBack.Offset(0, -i)
            g.DrawString(Texte, F, B, RBack, SF)

            RBack.Offset(0, -i)
            g.DrawString(Texte, F, B, RBack, SF)

            RBack.Offset(-i, 0)
            g.DrawString(Texte, F, B, RBack, SF)

          Next
        End If

        g.DrawString(Texte, F, BackTexte.Interieur.GetBrush(RText), RText, SF)
      End If

    End If

    F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(F)


  End Sub

  ''' <summary>
  ''' Returns the current font whatever index is passed.
  ''' </summary>
  Public Function GetFontChar(ByVal index As String) As Font
    Return F
  End Function
  ''' <summary>
  ''' Switches to the export font and sets anti-aliasing, then sets word trimming and clears the
  ''' measurable ranges on the caller's StringFormat, which stays modified after the call.
  ''' </summary>
  Public Sub PrintTexte(ByVal g As Graphics, ByVal RText As Rectangle, ByVal SF As StringFormat)

    F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(F)

    ' attention, en imprimé, ces paramètres doivent rester impérativement
    g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
    g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
    Dim Fh As Single = F.GetHeight(g)

    Dim St As String = Texte

    Dim brush As Brush
    Dim currentFont As Font

    Dim stringBounds As RectangleF = New RectangleF()   ' This allows us to specify the exact bounds of the string.
    stringBounds.X = RText.X
    stringBounds.Y = RText.Y
    stringBounds.Width = RText.Width
    stringBounds.Height = RText.Height

    ' We need these to specify that we are using StringTrimming.Word.
    SF.Trimming = StringTrimming.Word
    SF.SetMeasurableCharacterRanges(Nothing)
    ' Specify that we need the bounds for each region.
    brush = BackTexte.Interieur.GetBrush(RText)

    For i As Integer = 0 To St.Length - 1
      currentFont = GetFontChar(CStr(i))

    Next

    F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(F)

  End Sub

  '********************************************************************************************
  ' Getline
  ' Retourne le numéro de la ligne d'un texte multilignes, suivant l'index passé en paramètre
  ' 4/12/2008 Fonctionement correct
  Public Function GetLine(ByVal index As Integer, ByVal St As String) As Integer
    Dim Lignes() As String = St.Split(ControlChars.Cr)
    Dim count As Integer = 0
    Dim I As Integer
    For I = 0 To Lignes.Length - 1
      count += Lignes(I).Length + 2
      If index < count Then
        Return I
      End If
    Next
    Return -1
  End Function
  ''' <summary>
  ''' Hit test against the bounds of the last draw: only visible labels (IsTitre) with some text can
  ''' be hit, and the shape tested follows mBackType.
  ''' </summary>
  Public Function IsOnTexte(ByVal PositionSouris As Point) As Boolean
    '1:A
    If IsTitre Then
      If MacroTexte <> "" Or Texte <> "" Then
        ' Donc on vérifie si les coordonnées sont dans la forme en tenant compte du type de la forme
        Select Case mBackType
          Case TypeBackground.Rectangle
            If mRect.Contains(PositionSouris.X, PositionSouris.Y) Then
              Return True
            End If
          Case TypeBackground.Ellipse
            Dim GP As GraphicsPath = New GraphicsPath()
            GP.AddEllipse(mRect)
            If GP.IsVisible(PositionSouris) Then
              GP.Dispose()
              Return True
            End If
          Case TypeBackground.Cercle
            ' Mini 1/2
            Dim Mini As Integer = Math.Max(mRect.Width, mRect.Height)
            ' RCercle avec le rayon MINI/2 est placé sur le 3/4 en haut à droite du centre
            Dim RCercle As Rectangle = New Rectangle(CInt(mRect.X + mRect.Width / 2 - Mini / 2), CInt(mRect.Y + mRect.Height / 2 - Mini / 2), Mini, Mini)
            ' The circle case rebuilds the same centred square as GetBoundsForme: an 80 by 20
            ' mRect at (0, 0) gives a square of side 80 at (0, -30).
            Dim GP As GraphicsPath = New GraphicsPath()
            GP.AddEllipse(RCercle)
            If GP.IsVisible(PositionSouris) Then
              GP.Dispose()
              Return True
            End If

        End Select

      End If
    End If
    Return False
  End Function
  ''' <summary>
  ''' Measures Texte in F on g, adds the margins on both sides, keeps the result for GetSize() and
  ''' returns it.
  ''' </summary>
  Public Function GetSize(ByVal g As Graphics) As SizeF
    ' The measure uses the current F, so Draw sets the export font first to get the size used for
    ' drawing.
    Dim S As SizeF = g.MeasureString(Texte, F)
    mSize = New SizeF(S.Width + 2 * mMarge.Width, S.Height + 2 * mMarge.Height)
    Return mSize
  End Function
  ''' <summary>
  ''' Returns the cached value only, without measuring.
  ''' </summary>
  Public Function GetSize() As SizeF
    Return (mSize)
  End Function

  ' Retourne le rectangle de la forme du texte
  Public Function GetBoundsForme(ByVal x As Integer, ByVal y As Integer) As Rectangle
    ' GetBounds se débrouille pour prendre en compte la boite dans le cas d'un background
    Select Case mBackType
      ' Both box shapes share the plain bounds, which also become mRect.
      Case TypeBackground.Rectangle, TypeBackground.Ellipse
        mRect = GetBounds(x, y)
        Return mRect
      Case TypeBackground.Cercle
        ' On calcule de cercle en passant par le rectangle
        ' Mini 1/2
        mRect = GetBounds(x, y)
        Dim Mini As Integer = Math.Max(mRect.Width, mRect.Height)
        ' RCercle avec le rayon MINI/2 est placé sur le 3/4 en haut à droite du centre
        Dim RCercle As Rectangle = New Rectangle(CInt(mRect.X + mRect.Width / 2 - Mini / 2), CInt(mRect.Y + mRect.Height / 2 - Mini / 2), Mini, Mini)
        Return RCercle
    End Select
    ' Any other mBackType value gives an empty Rectangle, since Nothing is that structure's
    ' default.
    Return Nothing

  End Function

  ''' <summary>
  ''' With an arrow, widens the text bounds to include the anchor: anchor (100, 100) and bounds
  ''' (150, 50, 80, 20) give (100, 50, 130, 50).
  ''' </summary>
  Public Function GetBoundsFull(ByVal x As Integer, ByVal y As Integer) As Rectangle
    Dim RTexte As Rectangle = GetBounds(x, y)
    ' FLECHE : Si fleche
    If Fleche.IsFleche Then
      Dim XMax As Integer
      Dim XMin As Integer
      Dim YMax As Integer
      Dim YMin As Integer
      XMax = Math.Max(x, RTexte.X + RTexte.Width)
      XMin = Math.Min(x, RTexte.X)
      YMax = Math.Max(y, RTexte.Y + RTexte.Height)
      YMin = Math.Min(y, RTexte.Y)
      Dim RFull As Rectangle = New Rectangle(XMin, YMin, XMax - XMin, YMax - YMin)
      Return RFull
    End If

    Return RTexte

  End Function
  ' Retourne le Rctangle du Texte
  Public Function GetBounds(ByVal x As Integer, ByVal y As Integer) As Rectangle

    ' Screen bounds of the box from the cached mSize: centred at anchor + offset + position shift,
    ' the shift being half the size plus twice the border width. Example: size 80 by 20, border 1
    ' and Bas give a shift of (0, 12), so the box starts at (x + offset X - 40, y + offset Y + 2).
    Dim OffX As Integer
    Dim OffY As Integer
    OffY = CInt(2 * Back.Bord.DWidth1)
    OffX = CInt(2 * Back.Bord.DWidth1)

    ' Fusion returns the rectangle from SetBoundsFusion once it has a positive size; until then it
    ' falls through to the zero shift below.
    If mPosText = TypePositionTexte.Fusion Then
      If mRect.Width > 0 And mRect.Height > 0 Then

        Return mRect
      End If
    End If
    Dim P As Point = New Point(0, 0)
    Select Case mPosText
      Case TypePositionTexte.Centre, TypePositionTexte.Libre
        P = New Point(0, 0)
      Case TypePositionTexte.Bas
        P = New Point(0, CInt(mSize.Height / 2 + OffY))
      Case TypePositionTexte.Haut
        P = New Point(0, CInt(-OffY - mSize.Height / 2))
      Case TypePositionTexte.Droite
        P = New Point(CInt(OffX + mSize.Width / 2), 0)
      Case TypePositionTexte.Gauche
        P = New Point(CInt(-OffX - mSize.Width / 2), 0)
      Case TypePositionTexte.BasGauche
        P = New Point(CInt(-OffX - mSize.Width / 2), CInt(mSize.Height / 2 + OffY))
      Case TypePositionTexte.HautGauche
        P = New Point(CInt(-OffX - mSize.Width / 2), CInt(-OffY - mSize.Height / 2))
      Case TypePositionTexte.BasDroite
        P = New Point(CInt(OffX + mSize.Width / 2), CInt(mSize.Height / 2 + OffY))
      Case TypePositionTexte.HautDroite
        P = New Point(CInt(OffX + mSize.Width / 2), CInt(-OffY - mSize.Height / 2))
    End Select
    '1:A
    Dim R As Rectangle = New Rectangle( _
      CInt(x + mOffset.X - mSize.Width / 2 + P.X), _
      CInt(y + mOffset.Y - mSize.Height / 2 + P.Y), _
      CInt(mSize.Width), _
      CInt(mSize.Height))
    '1:B
    Return R
  End Function

  ''' <summary>
  ''' Stores R as the fixed bounds only when the position is Fusion; always returns Nothing.
  ''' </summary>
  Public Function SetBoundsFusion(ByVal R As Rectangle) As Object
    If mPosText = TypePositionTexte.Fusion Then
      mRect = R
    End If
    Return Nothing
  End Function
  ' Retoune le point de décalage de la forme du texte en fonction du type de texte (Haut, bas, etc.)
  ' Utilise dans l'objet titre
  Public Function GetPositionTitre(ByVal R As Rectangle) As Point

    '1:A
    ' Calcul des décalages en fonction de la position et du sizeF
    Dim S As SizeF = mSize
    ' Centre point of a title inside area R, from the cached size and a gap of twice the border
    ' width. Example: R 400 by 300, size 80 by 20, border 1: Bas gives (200, 288) and HautDroite
    ' gives (358, 12).
    Dim OffX As Integer
    Dim OffY As Integer
    OffY = CInt(2 * Back.Bord.DWidth1)
    OffX = CInt(2 * Back.Bord.DWidth1)

    Select Case mPosText
      ' Libre and the values without a case fall to (0, 0), which DrawTitre reads as no computed
      ' position.
      Case TypePositionTexte.Libre
      Case TypePositionTexte.Centre
        Return New Point(CInt(R.Width / 2), CInt(R.Height / 2))
      Case TypePositionTexte.Bas
        Return New Point(CInt(R.Width / 2), CInt(R.Height - S.Height / 2 - OffY))
      Case TypePositionTexte.Haut
        Return New Point(CInt(R.Width / 2), CInt(S.Height / 2 + OffY))
      Case TypePositionTexte.Droite
        Return New Point(CInt(R.Width - S.Width / 2 - OffX + mOffset.X), CInt(R.Height / 2))
      Case TypePositionTexte.Gauche
        Return New Point(CInt(S.Width / 2 + OffX), CInt(R.Height / 2))
        ' Pas OK pour le moment
      Case TypePositionTexte.BasGauche
        Return New Point(CInt(S.Height / 2 + OffY), CInt(R.Height - S.Height / 2 - OffY))
      Case TypePositionTexte.HautGauche
        Return New Point(CInt(S.Width / 2 + OffX), CInt(S.Height / 2 + OffY))
      Case TypePositionTexte.BasDroite
        Return New Point(CInt(R.Width - S.Width / 2 - OffX), CInt(R.Height - S.Height / 2 - OffY))
      Case TypePositionTexte.HautDroite
        Return New Point(CInt(R.Width - S.Width / 2 - OffX), CInt(S.Height / 2 + OffY))
      Case Else
    End Select
    Return New Point(0, 0)

  End Function

  ' Retoune le point de décalage de la forme du texte en fonction du type de texte (Haut, bas, etc.)
  Public Function GetDecalagePosition(ByVal g As Graphics) As Point

    '1:A
    ' Calcul des décalages en fonction de la position et du sizeF
    Dim S As SizeF = GetSize(g)
    ' Same shifts as in GetBounds, but measured afresh with GetSize(g), which also refreshes the
    ' cache; Draw uses the result for the arrow's start.
    Dim OffX As Integer
    Dim OffY As Integer
    OffY = CInt(2 * Back.Bord.DWidth1)
    OffX = CInt(2 * Back.Bord.DWidth1)
    Select Case mPosText
      Case TypePositionTexte.Centre
      Case TypePositionTexte.Bas
        Return New Point(0, CInt(S.Height / 2 + OffY))
      Case TypePositionTexte.Haut
        Return New Point(0, CInt(-OffY - S.Height / 2))
      Case TypePositionTexte.Droite
        Return New Point(CInt(OffX + S.Width / 2), 0)
      Case TypePositionTexte.Gauche
        Return New Point(CInt(-OffX - S.Width / 2), 0)
        ' Pas OK pour le moment
      Case TypePositionTexte.BasGauche
        Return New Point(CInt(-OffX - S.Width / 2), CInt(S.Height / 2 + OffY))
      Case TypePositionTexte.HautGauche
        Return New Point(CInt(-OffX - S.Width / 2), CInt(-OffY - S.Height / 2))
      Case TypePositionTexte.BasDroite
        Return New Point(CInt(OffX + S.Width / 2), CInt(S.Height / 2 + OffY))
      Case TypePositionTexte.HautDroite
        Return New Point(CInt(OffX + S.Width / 2), CInt(-OffY - S.Height / 2))
      Case Else
    End Select
    Return New Point(0, 0)

  End Function
  ' Retourne la région de la boite associée ( utilisée dans le tracé)
  Public Function GetRegion(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer) As Region
    '1:A
    Dim S As SizeF = GetSize(g)

    ' Region of the box rotated by -Angle degrees about its own centre: the rectangle is built
    ' around the origin, then the matrix rotates it and moves it onto the centre.
    Dim R As Rectangle = GetBounds(x, y)
    Dim M As Drawing2D.Matrix = New Drawing2D.Matrix()
    M.Translate(CSng(R.X + R.Width / 2), CSng(R.Y + R.Height / 2))
    M.Rotate(CShort(-Angle))

    '1:B
    Dim RR As Rectangle = New Rectangle( _
      CInt(-R.Width / 2), _
      CInt(-R.Height / 2), _
      R.Width, _
      R.Height)
    Dim RG As Region = New Region(RR)
    RG.Transform(M)
    Return RG
  End Function
  ' Retourne la région de la boite associée ( utilisée dans le tracé)
  Public Function GetRegionFull(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer) As Region
    '1:A
    Dim S As SizeF = GetSize(g)
    ' Same rotation, about the centre of the bounds widened for the arrow.
    Dim R As Rectangle = GetBoundsFull(x, y)
    Dim M As Drawing2D.Matrix = New Drawing2D.Matrix()
    M.Translate(CSng(R.X + R.Width / 2), CSng(R.Y + R.Height / 2))
    M.Rotate(CShort(-Angle))

    '1:B
    Dim RR As Rectangle = New Rectangle( _
      CInt(-R.Width / 2), _
      CInt(-R.Height / 2), _
      R.Width, _
      R.Height)
    Dim RG As Region = New Region(RR)
    RG.Transform(M)
    Return RG
  End Function
  ''' <summary>
  ''' Moves the origin to the label's centre: anchor, then offset, then rotation by -Angle, then the
  ''' position shift. Since the shift follows the rotation it uses the rotated axes, so a Bas label
  ''' with Angle 90 is moved sideways from the anchor rather than down.
  ''' </summary>
  Public Sub TranslateTransform(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
    '1:A
    ' Calcul des décalages en fonction de la position et du sizeF
    Dim S As SizeF = GetSize(g)
    Dim OffX As Integer
    Dim OffY As Integer
    OffY = CInt(2 * Back.Bord.DWidth1)
    OffX = CInt(2 * Back.Bord.DWidth1)

    Dim M As Drawing2D.Matrix = New Drawing2D.Matrix()
    M.Translate(x, y)
    M.Translate(mOffset.X, mOffset.Y)
    M.Rotate(CShort(-Angle))

    Select Case mPosText
      Case TypePositionTexte.Centre
      Case TypePositionTexte.Bas
        M.Translate(0, S.Height / 2 + OffY)
      Case TypePositionTexte.Haut
        M.Translate(0, -OffY - S.Height / 2)
      Case TypePositionTexte.Droite
        M.Translate(OffX + S.Width / 2, 0)
      Case TypePositionTexte.Gauche
        M.Translate(-OffX - S.Width / 2, 0)
      Case TypePositionTexte.BasGauche
        M.Translate(-OffX - S.Width / 2, S.Height / 2 + OffY)
      Case TypePositionTexte.HautGauche
        M.Translate(-OffX - S.Width / 2, -OffY - S.Height / 2)
      Case TypePositionTexte.BasDroite
        M.Translate(OffX + S.Width / 2, S.Height / 2 + OffY)
      Case TypePositionTexte.HautDroite
        M.Translate(OffX + S.Width / 2, -OffY - S.Height / 2)
      Case Else
    End Select
    '1:B
    g.MultiplyTransform(M)
  End Sub
  ''' <summary>
  ''' Title version: the origin is the clip-based point from GetPositionTitre, or x, y for Libre,
  ''' then offset and rotation; no separate shift follows, as GetPositionTitre already places the
  ''' centre.
  ''' </summary>
  Public Sub TranslateTransformTitre(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
    '1:A
    ' Calcul des décalages en fonction de la position et du sizeF
    Dim S As SizeF = GetSize(g)
    Dim OffX As Integer
    Dim OffY As Integer
    OffY = CInt(2 * Back.Bord.DWidth1)
    OffX = CInt(2 * Back.Bord.DWidth1)

    Dim M As Drawing2D.Matrix = New Drawing2D.Matrix()
    Dim P As Point

    If mPosText = TypePositionTexte.Libre Then
      M.Translate(x, y)
    Else
      P = GetPositionTitre(Rectangle.Round(g.VisibleClipBounds))
      M.Translate(P.X, P.Y)
    End If
    M.Translate(mOffset.X, mOffset.Y)

    M.Rotate(CShort(-Angle))

    '1:B
    g.MultiplyTransform(M)


  End Sub

#End Region


#Region "GetNom"

  ''' <summary>
  ''' Indique si un nom de texte prédéfini est présent dans l'option.
  ''' </summary>
  ''' <param name="Op"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function HasNom(ByVal Op As MyOption) As Boolean
    ' Short form with an empty prefix.
    Return HasNom(Op, "")
  End Function
  Public Shared Function HasNom(ByVal Op As MyOption, ByVal Prefix As String) As Boolean

    ' True whenever the option carries a Prefix + NOM argument, whether or not that name is in the
    ' catalogue.
    If Op.Args(Prefix & "NOM").IsInit Then
      ' Un nom prédéfini est donné
      Return True
    End If
    Return False
  End Function
  Public Shared Function GetNom(ByVal Op As MyOption) As MyTexte
    Return GetNom(Op, "")
  End Function
  Public Shared Function GetNom(ByVal Op As MyOption, ByVal Prefix As String) As MyTexte
    Dim C As MyTexte
    ' Looks the Prefix + NOM value up in MyTextes; GetTexteFromOption checks the result for
    ' Nothing before using it.
    Dim cle As String = Op.Args(Prefix & "NOM").GetString("")
    C = CType(MyTextes.Instance.Item(cle), MyTexte)
    Return C
  End Function
#End Region

#Region "public shared Specific function"

  ''' <summary>
  ''' Short form with an empty prefix.
  ''' </summary>
  Public Shared Function GetTexteFromOption(ByVal Op As MyOption, ByVal Defaut As MyTexte) As MyTexte
    ' SI la couleur est donnée en paramètre
    Return GetTexteFromOption(Op, "", Defaut)

  End Function
  ''' <summary>
  ''' The text of a script option, read as MyTexteSimple reads its own: VAR (as "&amp;var") or TEXTE
  ''' give the macro text, a NOM preset wins over the font and colour options, otherwise Defaut
  ''' itself takes NOMPOLICE, TAILLEPOLICE, STYLEPOLICE and TEXTCOLOR and is returned.
  ''' </summary>
  Public Shared Function GetTexteFromOption(ByVal Op As MyOption, ByVal Prefix As String, ByVal Defaut As MyTexte) As MyTexte
    ' VAR takes precedence over TEXTE, and a VAR name becomes a lower-case macro: VAR = 'Pop'
    ' gives &pop.
    Dim STMacroTexte As String
    If Op.Args(Prefix & "VAR").IsInit Then
      STMacroTexte = "&" & Op.Args(Prefix & "VAR").GetString("").ToLower
    ElseIf Op.Args(Prefix & "TEXTE").IsInit Then
      STMacroTexte = Op.Args(Prefix & "TEXTE").GetString("")
    Else
      STMacroTexte = Defaut.MacroTexte
    End If
    ' A found preset is returned with only its macro text changed; the font and colour arguments
    ' are then not read.
    If HasNom(Op, Prefix) Then
      Dim T2 As MyTexte = GetNom(Op, Prefix)
      If T2 IsNot Nothing Then
        T2.MacroTexte = STMacroTexte.Replace("\|", vbCrLf)
        Return T2
      End If
    End If
    ' Defaut itself is changed in place and returned, so the caller's object is the result.
    Dim T As MyTexte = Defaut
    ' A backslash followed by a bar marks a line break, so TEXTE = 'A\|B' gives two lines.
    T.MacroTexte = STMacroTexte.Replace("\|", vbCrLf)
    ' Missing font arguments keep the current font's name, size and style; the size is read as a
    ' whole number, its default being the current size rounded by CInt.
    Dim STNomPolice As String = Op.Args(Prefix & "NOMPOLICE").GetString(T.F.Name)
    Dim IntTaillePolice As Integer = Op.Args(Prefix & "TAILLEPOLICE").GetInteger(CInt(T.F.Size))
    Dim STStylePolice As FontStyle = Op.Args(Prefix & "STYLEPOLICE").GetStylePolice(T.F.Style)
    T.F = New Font(STNomPolice, IntTaillePolice, STStylePolice)
    If Op.Args(Prefix & "TEXTCOLOR").IsInit Then
      T.BackTexte.Interieur.Col1 = Op.Args(Prefix & "TEXTCOLOR").GetColor(T.BackTexte.Interieur.Col1)
    End If
    Return T
  End Function
  ''' <summary>
  ''' Applies the box background options and, under Prefix + FLECHE, the arrow fill options to
  ''' Defaut in place and returns it.
  ''' </summary>
  Public Shared Function GetTexteBackFromOption(ByVal Op As MyOption, ByVal Prefix As String, ByVal Defaut As MyTexte) As MyTexte
    Dim T As MyTexte = Defaut
    T.Back = MyBackground.GetFromOption(Op, Prefix, T.Back, True)
    T.Fleche.Interieur = MyInterieur.GetBackFromOption(Op, Prefix & "FLECHE", T.Fleche.Interieur)
    Return T
  End Function

#End Region

#Region "Public Save/Get Bytes CouchePoly"
  ''' <summary>
  ''' Binary record read back by GetFromBytes: four 255 bytes, four length-prefixed strings (macro
  ''' text, text, format, font name), the font size as an 8-byte double, eleven 2-byte shorts, one
  ''' flag byte, three 100-byte colour blocks, the arc data, 100 reserved zero bytes and four
  ''' closing 255 bytes. Any change here needs the same change in GetFromBytes' offsets.
  ''' </summary>
  Public Sub WriteBytes(ByVal FW As BinaryWriter)

    FW.Write(CByte(255))
    FW.Write(CByte(255))
    FW.Write(CByte(255))
    FW.Write(CByte(255))

    WriteStringBytes(FW, MacroTexte)
    WriteStringBytes(FW, Texte)
    WriteStringBytes(FW, mFormat)
    WriteStringBytes(FW, F.Name)

    ' Counted from the first byte after the strings: size at 0, style 8, alignment 10, angle 12,
    ' position 14, shape 16, offset 18 and 20, margin 22 and 24, size 26 and 28, flags 30.
    FW.Write(BitConverter.GetBytes(CDbl(F.Size)))
    FW.Write(BitConverter.GetBytes(CShort(F.Style)))
    FW.Write(BitConverter.GetBytes(CShort(Align)))
    FW.Write(BitConverter.GetBytes(Angle))
    FW.Write(BitConverter.GetBytes(CShort(mPosText)))
    ' Ici pourra venir s'ajouter le type de back
    FW.Write(BitConverter.GetBytes(CShort(mBackType)))
    ' Offsets, margins and size go through CShort, so values outside -32768 to 32767 raise an
    ' OverflowException, and the size is rounded to whole units.
    FW.Write(BitConverter.GetBytes(CShort(mOffset.X)))
    FW.Write(BitConverter.GetBytes(CShort(mOffset.Y)))
    FW.Write(BitConverter.GetBytes(CShort(mMarge.Width)))
    FW.Write(BitConverter.GetBytes(CShort(mMarge.Height)))
    FW.Write(BitConverter.GetBytes(CShort(mSize.Width)))
    FW.Write(BitConverter.GetBytes(CShort(mSize.Height)))

    Dim B() As Byte
    Dim Reserve() As Byte
    ' Flag bits: index 0 carries IsTitre and index 1 IsArc; the other six stay False.
    Dim ByteProp(7) As Boolean
    ByteProp(0) = IsTitre
    ByteProp(1) = IsArc

    FW.Write(MyConvert.BoolToByte(ByteProp))

    ' ******************************************************************************
    ' N° : ZZZ Les couleurs des textes
    ' Ecriture d'un tableau de 100 bytes pour les couleurs
    ReDim B(99)

    '5  Bytes
    ' Texte 
    BackTexte.Interieur.SetBytes(B)
    ' Text fill and border are both set into the same 100-byte array, which is then written once;
    ' the box background and the arrow fill follow as the next two blocks, reusing the array.
    BackTexte.Bord.SetBytes(B)
    FW.Write(B)

    ' solid background
    Back.Interieur.SetBytes(B)

    ' Encadrement pour interieur solid
    Back.Bord.SetBytes(B)
    FW.Write(B)

    ' Background de la flèche 
    Fleche.Interieur.SetBytes(B)
    FW.Write(B)

    ' The arc data's length is whatever Arc.WriteBytes writes; its reader returns the index after
    ' it, which is how GetFromBytes finds the reserve.
    Arc.WriteBytes(FW)


    ' Pour pouvoir ajouter des infos sans reprendre le format
    ' écriture en réservation de 100 bytes
    ReDim Reserve(99)
    ' Reserve of 100 zero bytes, skipped on reading.
    FW.Write(Reserve)

    FW.Write(CByte(255))
    FW.Write(CByte(255))
    FW.Write(CByte(255))
    FW.Write(CByte(255))


  End Sub

  '1:T Save/Get
  Public Sub WriteStringBytes(ByVal FW As BinaryWriter, ByVal Str As String)
    ' Length
    FW.Write(BitConverter.GetBytes(CShort(Str.Length)))
    ' Caracteras
    For i As Integer = 0 To Str.Length - 1
      ' Each character is written as its 2-byte UTF-16 code after a 2-byte length, so ab takes 2 +
      ' 4 = 6 bytes.
      Dim B() As Byte = BitConverter.GetBytes(CChar(Str.Substring(i, 1)))
      FW.Write(B)
    Next
  End Sub

  ''' <summary>
  ''' Reads back what WriteBytes writes, starting at its first 255 marker, and returns the index
  ''' just past the record.
  ''' </summary>
  Public Function GetFromBytes(ByVal B() As Byte, ByVal Index As Integer) As Integer
    ' Index must point at the first of the four opening 255 bytes; they are skipped, not checked.
    Dim NomPolice As String = ""
    Index = GetStringFromBytes(B, Index + 4, mMacroTexte)
    Index = GetStringFromBytes(B, Index, Texte)
    Index = GetStringFromBytes(B, Index, mFormat)
    Index = GetStringFromBytes(B, Index, NomPolice)
    ' Numbers are read at fixed offsets from the first byte after the font name, matching
    ' WriteBytes.
    F = New Font(NomPolice, CSng(BitConverter.ToDouble(B, Index)), CType(BitConverter.ToInt16(B, Index + 8), FontStyle))
    Align = CType(BitConverter.ToInt16(B, Index + 10), StringAlignment)
    Angle = BitConverter.ToInt16(B, Index + 12)
    mPosText = CType(BitConverter.ToInt16(B, Index + 14), TypePositionTexte)
    mBackType = CType(BitConverter.ToInt16(B, Index + 16), TypeBackground)
    mOffset = New Point(BitConverter.ToInt16(B, Index + 18), BitConverter.ToInt16(B, Index + 20))
    mMarge = New Size(BitConverter.ToInt16(B, Index + 22), BitConverter.ToInt16(B, Index + 24))
    ' Restores the cached size, so GetBounds works right after loading without a new measure.
    mSize = New SizeF(BitConverter.ToInt16(B, Index + 26), BitConverter.ToInt16(B, Index + 28))
    Dim ByteProp() As Boolean = MyConvert.GetBool(B(Index + 30))
    IsTitre = ByteProp(0)
    IsArc = ByteProp(1)
    ' 31 = 8-byte size + 11 shorts of 2 bytes + 1 flag byte.
    Index += 31
    ' Text fill and border are both read from the first 100-byte block, the box background from
    ' the second and the arrow fill from the third.
    BackTexte.Interieur = MyInterieur.GetFromBytes(B, Index)
    BackTexte.Bord = MyBord.GetFromBytes(B, Index)
    Back.Interieur = MyInterieur.GetFromBytes(B, Index + 100)
    Back.Bord = MyBord.GetFromBytes(B, Index + 100)
    Fleche.Interieur = MyInterieur.GetFromBytes(B, Index + 200)
    ' Arc data starts after the three blocks; the result then skips the 100-byte reserve and the
    ' four closing 255 bytes.
    Index = Arc.GetFromBytes(B, Index + 300)
    Return Index + 100 + 4
  End Function

  ' Retourne le nombre de byte lu donc da taille de la chaine
  Private Function GetStringFromBytes(ByVal B() As Byte, ByVal Index As Integer, ByRef Str As String) As Integer
    ' Reads a 2-byte length and that many 2-byte characters into Str and returns the index just
    ' past them; a zero length gives an empty string.
    Dim Lenght As Short = BitConverter.ToInt16(B, Index)
    Index += 2

    Str = ""
    For i As Integer = 1 To Lenght
      Str += CStr(BitConverter.ToChar(B, Index))
      Index += 2
    Next
    Return Index
  End Function

#End Region

#Region "Public fonction Get*"

  ''' <summary>
  ''' Script form for a layer option: a matching named preset gives only Nom = '...'; otherwise
  ''' every setting is written with the prefix, texts escaped by SetEchappement, then the box
  ''' background under BORD and the arrow fill's name when it has one.
  ''' </summary>
  Public Function GetSyntaxeCOUCHEMSH(ByVal Prefix As String, ByVal CheckPos As Boolean) As String
    Dim Reponse As String = ""
    ' IsNamed may set Nom as a side effect when this text matches a catalogue entry.
    If IsNamed(CheckPos) Then
      Reponse += Prefix & "Nom = '" & Nom & "' "
      Return Reponse
    Else

      Reponse += Prefix & "Texte = '" & MyCodeFonctions.SetEchappement(MacroTexte) & "' "
      If mFormat <> Nothing Then
        Reponse += Prefix & "Format = '" & MyCodeFonctions.SetEchappement(mFormat) & "' "
      End If
      If mFiltre <> "" Then
        Reponse += Prefix & "Filtre = '" & MyCodeFonctions.SetEchappement(mFiltre) & "' "
      End If
      Reponse += Prefix & "NomPolice = '" & F.Name & "' "
      Reponse += Prefix & "TaillePolice = " & F.Size.ToString() & " "
      Reponse += Prefix & "StylePolice = '" & F.Style.ToString() & "' "
      Reponse += Prefix & "Angle = " & Angle.ToString()
      Reponse += Prefix & "OffsetX = " & mOffset.X.ToString() & " "
      Reponse += Prefix & "OffsetY = " & mOffset.Y.ToString() & " "
      Reponse += Prefix & "HorizontalMarge = " & mMarge.Width.ToString() & " "
      Reponse += Prefix & "VerticalMarge = " & mMarge.Height.ToString() & " "
      Reponse += Prefix & "Position = " & mPosText.ToString() & " "
      ' A hidden label, IsTitre False, is written as the Masquer flag.
      If Not IsTitre Then
        Reponse += Prefix & "Masquer "
      End If

      Reponse += Back.GetSyntaxeCOUCHEMSH("BORD")

      ' La fléche
      If Fleche.Interieur.IsNamed() Then
        Reponse += " FlecheNom = '" & Fleche.Interieur.Nom & "'"
      End If
    End If
    Return Reponse

  End Function

  ''' <summary>
  ''' Like the layer syntax but without the Masquer flag, background and arrow;
  ''' GetSyntaxeGRAPHTEXTEBACK writes those separately.
  ''' </summary>
  Public Function GetSyntaxeGRAPHTEXTE(ByVal Prefix As String, ByVal CheckPos As Boolean) As String
    Dim Reponse As String = ""
    If IsNamed(CheckPos) Then
      Reponse += Prefix & "Nom = '" & Nom & "' "
      Return Reponse
    Else

      Reponse += Prefix & "Texte = '" & MyCodeFonctions.SetEchappement(MacroTexte) & "' "
      If mFormat <> Nothing Then
        Reponse += Prefix & "Format = '" & MyCodeFonctions.SetEchappement(mFormat) & "' "
      End If
      If mFiltre <> "" Then
        Reponse += Prefix & "Filtre = '" & MyCodeFonctions.SetEchappement(mFiltre) & "' "
      End If
      Reponse += Prefix & "NomPolice = '" & F.Name & "' "
      Reponse += Prefix & "TaillePolice = " & F.Size.ToString() & " "
      Reponse += Prefix & "StylePolice = '" & F.Style.ToString() & "' "
      Reponse += Prefix & "Angle = " & Angle.ToString()
      If mFiltre <> "" Then
        Reponse += Prefix & "Filtre = '" & MyCodeFonctions.SetEchappement(mFiltre) & "' "
      End If

      Reponse += Prefix & "OffsetX = " & mOffset.X.ToString() & " "
      Reponse += Prefix & "OffsetY = " & mOffset.Y.ToString() & " "
      Reponse += Prefix & "HorizontalMarge = " & mMarge.Width.ToString() & " "
      Reponse += Prefix & "VerticalMarge = " & mMarge.Height.ToString() & " "
      Reponse += Prefix & "Position = " & mPosText.ToString() & " "
      Return Reponse

    End If
  End Function

  ''' <summary>
  ''' Background and arrow part of the graph text syntax, closed with the statement separator ' ;'.
  ''' </summary>
  Public Function GetSyntaxeGRAPHTEXTEBACK(ByVal Prefix As String) As String
    Dim Reponse As String = "TexteBack "

    Reponse += Back.GetSyntaxeCOUCHEMSH("BORD")

    ' La fléche
    If Fleche.Interieur.IsNamed() Then
      Reponse += " FlecheNom = '" & Fleche.Interieur.Nom & "'"
    End If

    Reponse += " ;"

    Return Reponse

  End Function


  ''' <summary>
  ''' True when Nom parses, ignoring case, to one of the InternalEnum values other than None, and
  ''' the base IsNamed() also holds.
  ''' </summary>
  Public Overrides Function IsInterne() As Boolean
    If Nom <> "" And IsNamed() Then
      Dim internalEnumVal As InternalEnum = InternalEnum.None
      If Not [Enum].TryParse(Nom, True, internalEnumVal) Then internalEnumVal = InternalEnum.None
      If Not internalEnumVal = InternalEnum.None Then
        Return True
      End If
    End If
    Return False
  End Function

  ''' <summary>
  ''' ****************************************************************************************************************************************
  ''' Retourne le XML correspond à l'object sous toutes ses formes
  ''' </summary>
  ''' <param name="niveau">
  ''' </param>
  ''' <returns>
  ''' XML contenant la définition du texte.
  ''' </returns>
  ''' <remarks>
  ''' </remarks>
  ''' ****************************************************************************************************************************************
  Public Overrides Function GetXMLAll(ByVal niveau As Integer) As String
    ' Pour pouvoir effectuer les décalage de ligne en fonction du niveau donné en paramètres
    Dim Lignes As String
    Dim lignesTag As String
    Dim Reponse As New StringBuilder()
    Lignes = ""

    ' One tab per level; child elements are one level deeper.
    For I As Integer = 1 To niveau
      Lignes += ControlChars.Tab
    Next I
    lignesTag = Lignes + ControlChars.Tab

    '=================================================================
    ' Construction du XML avec les textes interne
    Reponse.Append(Lignes + "<Texte Nom=""" + Nom + """>" & ControlChars.CrLf)

    ' Same elements as GetXML, but always written in full and always with the Nom attribute, even
    ' for a named preset.
    MyXML.SetBalise(Reponse, niveau + 1, "IsTexte", IsTitre.ToString())
    MyXML.SetBalise(Reponse, niveau + 1, "Angle", Angle.ToString())
    MyXML.SetBalise(Reponse, niveau + 1, "Align", Align.ToString())
    MyXML.SetBalise(Reponse, niveau + 1, "IsWrap", IsWrap.ToString())
    MyXML.SetBalise(Reponse, niveau + 1, "WrapCount", WrapCount.ToString())

    ' Celà doit revenir à un background prédéfini
    MyXML.SetBaliseOuvre(Reponse, niveau + 1, "Texte")
    ' The text style sits inside a nested Texte element, which SetXMLBulk reads through the
    ' Texte/Background path.
    Reponse.Append(BackTexte.GetXML(False, niveau + 2))
    MyXML.SetBaliseFerme(Reponse, niveau + 1, "Texte")
    MyXML.SetBalise(Reponse, niveau + 1, "Offset", MyXML.GetXMLPoint(mOffset))
    MyXML.SetBalise(Reponse, niveau + 1, "Marge", MyXML.GetXMLSize(mMarge))
    MyXML.SetBalise(Reponse, niveau + 1, "Format", mFormat.ToString())
    MyXML.SetBalise(Reponse, niveau + 1, "PosText", mPosText.ToString())
    MyXML.SetBalise(Reponse, niveau + 1, "Police", MyXML.GetXMLFont(F))
    MyXML.SetBalise(Reponse, niveau + 1, "IsArc", IsArc.ToString())
    MyXML.SetBalise(Reponse, niveau + 1, "ArcEspace", Arc.Espace.ToString())
    MyXML.SetBalise(Reponse, niveau + 1, "ArcTension", Arc.Tension.ToString())
    MyXML.SetBalise(Reponse, niveau + 1, "ArcSigne", Arc.Signe.ToString())
    MyXML.SetBalise(Reponse, niveau + 1, "Forme", mBackType.ToString())
    ' Celà doit revenir à un background prédéfini
    Reponse.Append(Back.GetXML(False, niveau + 1))
    Reponse.Append(Fleche.GetXML(False, niveau + 1))

    MyXML.SetBaliseFerme(Reponse, niveau, "Texte")
    Return Reponse.ToString()


  End Function

  ''' <summary>
  ''' ****************************************************************************************************************************************
  ''' Crée le texte à partir de son XML
  ''' </summary>
  ''' <param name="It">
  ''' Iterator
  ''' </param>
  ''' <remarks>
  ''' </remarks>
  ''' ****************************************************************************************************************************************
  Public Overrides Sub SetXMLBulk(ByVal It As XPathNodeIterator)
    ' Reads a Texte element. A Nom naming a catalogue entry copies that entry without its offset
    ' and stops, ignoring the child elements; otherwise an Inherits child seeds the style from
    ' another preset and each child element present overrides one property.
    Dim Nav As XPathNodeIterator
    Dim NomTexte As String
    ' As for a bullet, an element without a name holds the whole text: the name read over is dropped.
    Nom = ""
    NomTexte = It.Current.GetAttribute("Nom", "")
    If NomTexte <> "" Then
      Nom = NomTexte
      If MyTextes.Instance.ContainsKey(Nom) Then
        ' Ici l'object existe déjà il faut juste le remplacer
        GetProprietesFrom(CType(MyTextes.Instance(Nom), MyTexte), False)
        Return
      End If
    End If

    Nav = It.Current.Select("Inherits")
    If Nav.MoveNext Then
      ' The inherited style comes through GetProprietesFromOpen, so it brings the parent's offset
      ' and position; Nom is then set back to this element's own name.
      Dim O As MyTexte = CType(MyTextes.Instance(Nav.Current.Value), MyTexte)
      If Not O Is Nothing Then
        GetProprietesFromOpen(O, True)
        Nom = NomTexte
      End If
    End If
    'TEXTE
    Nav = It.Current.Select("IsTexte")
    If Nav.MoveNext Then
      ' Boolean.Parse and the other Parse calls throw on a malformed value, leaving the properties
      ' read so far in place.
      IsTitre = Boolean.Parse(Nav.Current.Value)
    End If
    'ANGLE
    Nav = It.Current.Select("Angle")
    If Nav.MoveNext Then
      Angle = Short.Parse(Nav.Current.Value)
    End If
    'ALIGN
    Nav = It.Current.Select("Align")
    If Nav.MoveNext Then
      Align = CType(System.Enum.Parse(GetType(StringAlignment), Nav.Current.Value, True), StringAlignment)
    End If
    'ISWRAP
    Nav = It.Current.Select("IsWrap")
    If Nav.MoveNext Then
      IsWrap = Boolean.Parse(Nav.Current.Value)
    End If
    'WRAPCOUNT
    Nav = It.Current.Select("WrapCount")
    If Nav.MoveNext Then
      ' WrapCount is parsed as a Short, so values above 32767 throw.
      WrapCount = Short.Parse(Nav.Current.Value)
    End If
    'Texte/Background
    Nav = It.Current.Select("Texte/Background")
    If Nav.MoveNext Then
      BackTexte.SetXMLAll(Nav)
    End If
    'ForeColor
    Nav = It.Current.Select("ForeColor")
    ' ForeColor, Is3D, Epaisseur3D and Color3D are never written by GetXML but are still read, and
    ' since they come after Texte/Background they override the text fill colour and halo settings
    ' read there.
    If Nav.MoveNext Then
      BackTexte.Interieur.Col1 = MyXML.GetColorFromXML(Nav)
    End If
    'Is3D
    Nav = It.Current.Select("Is3D")
    If Nav.MoveNext Then
      BackTexte.Bord.IsBord = Boolean.Parse(Nav.Current.Value)
    End If
    'Epaisseur3D
    Nav = It.Current.Select("Epaisseur3D")
    If Nav.MoveNext Then
      BackTexte.Bord.DWidth1 = Short.Parse(Nav.Current.Value)
    End If
    'Color3D
    Nav = It.Current.Select("Color3D")
    If Nav.MoveNext Then
      BackTexte.Bord.Color1 = MyXML.GetColorFromXML(Nav)
    End If
    'Offset
    Nav = It.Current.Select("Offset")
    If Nav.MoveNext Then
      mOffset = MyXML.GetPointFromXML(Nav.Current.Value)
    End If
    'Marge
    Nav = It.Current.Select("Marge")
    If Nav.MoveNext Then
      mMarge = MyXML.GetSizeFromXML(Nav.Current.Value)
    End If
    'Format
    Nav = It.Current.Select("Format")
    If Nav.MoveNext Then
      mFormat = Nav.Current.Value
    End If
    'PosText
    Nav = It.Current.Select("PosText")
    If Nav.MoveNext Then
      mPosText = CType(System.Enum.Parse(GetType(TypePositionTexte), Nav.Current.Value, True), TypePositionTexte)
    End If
    'Police
    Nav = It.Current.Select("Police")
    If Nav.MoveNext Then
      ' The font is replaced whole from its XML form.
      F = MyXML.GetFontFromXML(Nav.Current.Value)
    End If
    'IsArc
    Nav = It.Current.Select("IsArc")
    If Nav.MoveNext Then
      IsArc = Boolean.Parse(Nav.Current.Value)
    End If
    'ArcEspace
    Nav = It.Current.Select("ArcEspace")
    If Nav.MoveNext Then
      Arc.Espace = Double.Parse(Nav.Current.Value)
    End If
    'ArcTension
    Nav = It.Current.Select("ArcTension")
    If Nav.MoveNext Then
      Arc.Tension = Single.Parse(Nav.Current.Value)
    End If
    'ArcSigne
    Nav = It.Current.Select("ArcSigne")
    If Nav.MoveNext Then
      Arc.Signe = Short.Parse(Nav.Current.Value)
    End If
    'Forme
    Nav = It.Current.Select("Forme")
    If Nav.MoveNext Then
      ' Enum names are parsed ignoring case; an unknown name throws.
      mBackType = CType([Enum].Parse(GetType(TypeBackground), Nav.Current.Value, True), TypeBackground)
    End If
    'Background
    Nav = It.Current.Select("Background")
    If Nav.MoveNext Then
      Back.SetXMLAll(Nav)
    End If
    'Fleche
    Nav = It.Current.Select("Fleche")
    If Nav.MoveNext Then
      Fleche.SetXMLAll(Nav)
    End If

  End Sub


  ''' <summary>
  ''' ****************************************************************************************************************************************
  ''' Ne doit retourner Que la couleur principale quand il y en a une et seulement une
  ''' </summary>
  ''' <param name="c">
  ''' </param>
  ''' <remarks>
  ''' </remarks>
  ''' ****************************************************************************************************************************************
  Public Overrides Sub SetColor(ByVal c As Color)
    ' Only the text colour changes; the box background and the arrow keep theirs.
    BackTexte.SetColor(c)
  End Sub

#End Region

#Region "Public Is* Egale"
  ''' <summary>
  ''' True when this text is a catalogue preset. With a Nom, the entry of that name must exist and
  ''' be Egale to this text; without one, the catalogue is searched with GetName and a found name is
  ''' stored in Nom, so the call can change the object.
  ''' </summary>
  Public Overloads Function IsNamed(ByVal CheckPos As Boolean) As Boolean
    '1:A
    Dim Reponse As Boolean = False
    If Nom <> "" Then
      If MyTextes.Instance.ContainsKey(Nom) Then
        Dim B As MyTexte = CType(MyTextes.Instance(Nom), MyTexte)
        If B.Egale(Me, CheckPos) Then
          Reponse = True
        End If
      End If
    Else
      Nom = MyTextes.Instance.GetName(Me)
      If Nom <> "" Then
        Reponse = True
      End If
    End If

    Return Reponse
  End Function

  ''' <summary>
  ''' Clipboard comparison ignores the offset.
  ''' </summary>
  Public Overrides Function Egale(ByVal B As IClipBoardable) As Boolean
    Return Egale(CType(B, MyTexte), False)
  End Function

  ''' <summary>
  ''' Compares appearance only: name, macro text, drawn text, filter and cached size are ignored,
  ''' the offset counts only with CheckPos, and the arrow is compared by its fill alone.
  ''' </summary>
  Public Overridable Overloads Function Egale(ByVal B As MyTexte, ByVal CheckPos As Boolean) As Boolean

    If IsTitre <> B.IsTitre Then Return False

    If Not Back.Egale(B.Back) Then Return False
    If Not BackTexte.Egale(B.BackTexte) Then Return False
    If IsWrap <> B.IsWrap Then Return False
    If WrapCount <> B.WrapCount Then Return False
    If Angle <> B.Angle Then Return False
    If Align <> B.Align Then Return False

    ' En fonction du CheckPos
    If Not mOffset.Equals(B.mOffset) And CheckPos Then Return False
    If Not mMarge.Equals(B.mMarge) Then Return False

    If mFormat <> B.mFormat Then Return False
    If mPosText <> B.mPosText Then Return False
    ' Fonts are compared with MyFont.Equals rather than by reference.
    If Not MyFont.Equals(F, B.F) Then Return False
    If IsArc <> B.IsArc Then Return False
    If Arc.Espace <> B.Arc.Espace Then Return False
    If Arc.Tension <> B.Arc.Tension Then Return False
    If Arc.Signe <> B.Arc.Signe Then Return False

    If Not Fleche.Interieur.Egale(B.Fleche.Interieur) Then Return False
    If mBackType <> B.mBackType Then Return False

    Return True

  End Function

  ''' <summary>
  ''' Full XML of the text, preceded by an XML declaration when IsHeader. Outside a header, a named
  ''' preset is written as a reference element holding only its name; a header always gets the full
  ''' element, opened by SetBaliseOuvre with no name passed.
  ''' </summary>
  Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal CheckPos As Boolean) As String
    Dim R As StringBuilder = New StringBuilder
    '1:A
    If IsHeader Then
      R.Append("<?xml version='1.0' encoding='UTF-8'?>")
      R.Append(ControlChars.CrLf)
      R.Append(ControlChars.CrLf)
    End If

    If Not IsHeader And IsNamed(CheckPos) Then
      ' ici, dans ce cas on ne met que le nom car le Background est NOMME et que ce n'est surement pas un entête
      R.Append(GetXMLNamed(niveau))
    Else

      MyXML.SetBaliseOuvre(R, niveau, "Texte")
      MyXML.SetBalise(R, niveau + 1, "IsTexte", IsTitre.ToString())
      MyXML.SetBalise(R, niveau + 1, "Angle", Angle.ToString())
      MyXML.SetBalise(R, niveau + 1, "Align", Align.ToString())
      MyXML.SetBalise(R, niveau + 1, "IsWrap", IsWrap.ToString())
      MyXML.SetBalise(R, niveau + 1, "WrapCount", WrapCount.ToString())


      MyXML.SetBaliseOuvre(R, niveau + 1, "Texte")
      R.Append(BackTexte.GetXML(False, niveau + 2))
      MyXML.SetBaliseFerme(R, niveau + 1, "Texte")

      MyXML.SetBalise(R, niveau + 1, "Offset", MyXML.GetXMLPoint(mOffset))
      MyXML.SetBalise(R, niveau + 1, "Marge", MyXML.GetXMLSize(mMarge))
      MyXML.SetBalise(R, niveau + 1, "Format", mFormat.ToString())
      MyXML.SetBalise(R, niveau + 1, "PosText", mPosText.ToString())
      MyXML.SetBalise(R, niveau + 1, "Police", MyXML.GetXMLFont(F))
      MyXML.SetBalise(R, niveau + 1, "IsArc", IsArc.ToString())
      MyXML.SetBalise(R, niveau + 1, "ArcEspace", Arc.Espace.ToString())
      MyXML.SetBalise(R, niveau + 1, "ArcTension", Arc.Tension.ToString())
      MyXML.SetBalise(R, niveau + 1, "ArcSigne", Arc.Signe.ToString())
      MyXML.SetBalise(R, niveau + 1, "Forme", mBackType.ToString())
      R.Append(Back.GetXML(False, niveau + 1))
      R.Append(Fleche.GetXML(False, niveau + 1))
      MyXML.SetBaliseFerme(R, niveau, "Texte")

    End If

    Return R.ToString()

  End Function
  Private Function GetXMLNamed(ByVal niveau As Integer) As String
    '1:A

    Dim Reponse As String = ""
    Dim Lignes As String = ""

    For I As Integer = 1 To niveau
      Lignes += ControlChars.Tab
    Next I

    ' Self-closing reference, the form SetXMLBulk resolves through the catalogue.
    Reponse += Lignes + "<Texte Nom=""" + Nom + """/>" + vbCrLf

    Return Reponse
    '1:B
  End Function

  ''' <summary>
  ''' The space is the only separator WordWrap splits on.
  ''' </summary>
  Private splitChars() As Char = New Char() {" "c}

  ''' <summary>
  ''' Greedy wrap at width characters. Spaces stay as separate words, so hello world with width 8
  ''' becomes hello plus its trailing space, a line break, then world. A word longer than width is
  ''' cut into pieces of width - 1 characters plus a hyphen: abcdefgh with width 5 gives abcd- then
  ''' efgh.
  ''' </summary>
  Private Function WordWrap(ByVal str As String, ByVal width As Integer) As String
    Dim words() As String = Explode(str, splitChars)

    Dim curLineLength As Integer = 0
    Dim strBuilder As New StringBuilder

    For i As Integer = 0 To words.Length - 1
      Dim word As String = words(i)

      ' If adding the new word to the current line would be too long, 
      ' then put it on a new line (and split it up if it's too long).
      If curLineLength + word.Length > width Then
        ' Only move down to a new line if we have text on the current line.
        ' Avoids situation where wrapped whitespace causes emptylines in text.
        If curLineLength > 0 Then
          strBuilder.Append(Environment.NewLine)
          curLineLength = 0
        End If
        ' The current line is blank, wrap the word.
        Do While word.Length > width
          ' When breaking, append a hyphenation "-"
          strBuilder.Append(word.Substring(0, width - 1) & "-")
          word = word.Substring(width - 1)

          strBuilder.Append(Environment.NewLine)
        Loop
        ' Remove leading whitespace from wrapped lines
        ' Keeps indentation from looking wrong on other lines due to wrapping.
        word = word.TrimStart()
      End If
      ' curLineLength counts only the current line, trailing spaces included.
      strBuilder.Append(word)
      curLineLength += word.Length
    Next i

    Return strBuilder.ToString()
  End Function

  ''' <summary>
  ''' Splits on splitChars, keeping each whitespace separator as its own element; a non-whitespace
  ''' separator stays attached to the word before it. Example: a b gives a, space, b, and two
  ''' consecutive spaces give an empty word between them.
  ''' </summary>
  Private Function Explode(ByVal str As String, ByVal splitChars() As Char) As String()
    Dim parts As New List(Of String)
    Dim startIndex As Integer = 0
    While True
      Dim index As Integer = str.IndexOfAny(splitChars, startIndex)

      If index = -1 Then
        ' No more splitChars
        parts.Add(str.Substring(startIndex))
        Return parts.ToArray()
      End If

      Dim word As String = str.Substring(startIndex, index - startIndex)
      Dim nextChar As Char = str.Substring(index, 1)(0)
      If Char.IsWhiteSpace(nextChar) Then
        parts.Add(word)
        parts.Add(nextChar.ToString())
      Else
        parts.Add(word & CStr(nextChar))
      End If

      startIndex = index + 1
    End While

  End Function
#End Region

#Region "Public Set*"
  ''' <summary>
  ''' Copies the look of T but keeps this text's name, macro text, format, offset, margins, position
  ''' and shape; the sub-objects are taken as clones.
  ''' </summary>
  Public Sub SetStyle(ByVal T As MyTexte)
    '1:A
    IsTitre = T.IsTitre

    IsWrap = T.IsWrap
    WrapCount = T.WrapCount
    Back = CType(T.Back.Clone(), MyBackground)
    BackTexte = CType(T.BackTexte.Clone(), MyBackground)
    F = CType(T.F.Clone(), Font)
    Align = T.Align
    Angle = T.Angle
    IsArc = T.IsArc
    Arc = CType(T.Arc.Clone(), MyTexteArc)
    Fleche = CType(T.Fleche.Clone(), MyFleche)
    '1:B
  End Sub
#End Region

#Region "Public Clone"
  ''' <summary>
  ''' Starts from New(False), so no catalogue lookup happens, then copies the name, filter and every
  ''' display field, with clones of the sub-objects; the cached size and last bounds are not copied.
  ''' </summary>
  Public Overrides Function Clone() As Object Implements ICloneable.Clone
    Dim B As New MyTexte(False)
    B.Nom = Nom
    B.MacroTexte = MacroTexte
    B.mFiltre = mFiltre
    B.Texte = Texte
    B.IsTitre = IsTitre
    B.IsWrap = IsWrap
    B.WrapCount = WrapCount

    B.Back = CType(Back.Clone(), MyBackground)
    B.BackTexte = CType(BackTexte.Clone(), MyBackground)
    B.F = CType(F.Clone(), Font)

    B.mOffset = mOffset
    B.mMarge = mMarge
    B.mFormat = mFormat

    B.Align = Align

    B.Angle = Angle
    B.IsArc = IsArc
    B.Arc = CType(Arc.Clone(), MyTexteArc)


    B.Fleche = CType(Fleche.Clone(), MyFleche)

    B.mPosText = mPosText
    B.mBackType = mBackType

    ' The table is not shared: the clone gets a new MyTable pointing at the same file, with the
    ' same row index.
    If Not TaSELRAZO Is Nothing Then
      B.TaSELRAZO = New MyTable
      B.TaSELRAZO.Fichier = TaSELRAZO.Fichier
      B.IndexPositionDansFichier = IndexPositionDansFichier
    End If

    Return B
  End Function
  ' Pour palier aux problèmes de fixité des intervales en cloanant les histos, les carties et les canvas
  Public Overrides Function CloneSansPositions(ByVal Ob As Object) As Object
    ' Always returns Nothing for texts.
    Return Nothing
  End Function
#End Region

#Region "ITexte"

  ''' <summary>
  ''' Exposes the box background through ITexte; setting a value that is not a MyBackground throws
  ''' InvalidCastException.
  ''' </summary>
  Public Property Background() As IBackground Implements ITexte.Background
    Get
      Return Back
    End Get
    Set(ByVal value As IBackground)
      Back = CType(value, MyBackground)
    End Set
  End Property

#End Region
End Class
End Namespace
