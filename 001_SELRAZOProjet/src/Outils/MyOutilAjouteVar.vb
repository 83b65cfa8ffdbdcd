' Adds one new variable to the table of the single block linked as its input, which can be a map
' background (IOFond key) or a data table (IODonnees key), and produces the script that creates
' it. SetProprietes fills Vadd and Syntaxe from the AjouterVariable dialog, built on the input's
' variables. GenereSyntaxe then chains the input's script, an optional temporary library, the
' variable creation and, for a map input, a layer redraw. The forwarding properties answer through
' IDiscretisable and IJointurable with the input's file, layer and type, and Variables appends the
' new variable to the input's list. SetLienIN only links when no input key resolves, so one input
' is in use at a time.
Imports System.Runtime.Serialization

Imports Selrazo.Projet.Interfaces
Imports Selrazo.Carte.Fonctions
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Parseur
Imports Selrazo.Data
Imports Selrazo.Config

Namespace Outils

<Serializable()> _
Public Class MyOutilAjouteVar
  Inherits MyOutilFactory
  Implements IDiscretisable, IJointurable

  ''' <summary>
  ''' Variable chosen in the dialog; while it is Nothing, IsValide stays false and CatchException
  ''' reports that no variable was added.
  ''' </summary>
  Private Vadd As MyVariable
  ''' <summary>
  ''' Expression typed for the variable, or "" when none; GenereSyntaxe uses it to choose between a
  ''' computed Tab block and an ATTRIBUTS2 procedure with a default value.
  ''' </summary>
  Private Syntaxe As String
  ''' <summary>
  ''' Key in Parent of the map input; SetLienIN clears IODonnees when it sets this one.
  ''' </summary>
  Private IOFond As String
  ''' <summary>
  ''' Key in Parent of the data input; SetLienIN clears IOFond when it sets this one.
  ''' </summary>
  Private IODonnees As String

#Region " Construction "
  Public Sub New()
    MyBase.New()
    Me.Outil = Declarations.TypeOutil.AjouteVariable
    Me.Label = "Variable"
    Me.FichierIcon = "Selrazo.mis"
    Me.Groupe = Declarations.GroupeOutil.Discretisable
  End Sub

#End Region

#Region "Variables"

  'Fonction qui renvoie la cle unique de l'objet
  Overrides Property Cle() As String
    Get
      Return MyBase.Cle
    End Get
    Set(ByVal Value As String)
      MyBase.Cle = Value
    End Set
  End Property

  'Propriete qui va/doit detenir l'information de filiation des objets conteneurs/conteneus
  Public Property TableauCarteItems() As ArrayList Implements IDiscretisable.TableauCarteItems
    Get

    End Get
    Set(ByVal Value As ArrayList)

    End Set
  End Property

  ''' <summary>
  ''' Looks the key up in Parent and returns that block as IDiscretisable; callers test CleExiste
  ''' first.
  ''' </summary>
  Private Function GetIOFond() As IDiscretisable
    Return Me.Parent(Me.IOFond)
  End Function

  Private Function GetIODonnees() As IJointurable
    Return Me.Parent(Me.IODonnees)
  End Function

#End Region

#Region " Methodes Outils "
  'La methode qui initialise les proprietes de l'objet
  Overrides Sub SetProprietes()
    ' The dialog opens only when an input is linked, and the map input's variables are used when
    ' its key resolves.
    If Me.Parent.CleExiste(Me.IOFond) Or Me.Parent.CleExiste(Me.IODonnees) Then

      Dim Vars As MyVariables

      If Me.Parent.CleExiste(Me.IOFond) Then
        Vars = Me.GetIOFond.Variables
      Else
        Vars = Me.GetIODonnees.Variables
      End If

      ' No dialog is shown while the input has no variable list.
      If Not Vars Is Nothing Then
        Dim frm As New AjouterVariable(Vars, False)
        ' On a later opening the dialog is pre-filled with the current variable and expression.
        If Not Me.Vadd Is Nothing Then
          frm.SetVariable(Me.Vadd, Me.Syntaxe)
        End If

        ' Cancel leaves Vadd, Syntaxe and Label as they were.
        If frm.ShowDialog = DialogResult.OK Then
          Me.Vadd = frm.GetVariable
          If frm.HasSyntaxe Then
            Me.Syntaxe = frm.GetSyntaxe
          Else
            ' No expression means GenereSyntaxe will add the column with a default value instead
            ' of computing it.
            Me.Syntaxe = ""
          End If
          Me.Label = Me.Vadd.Nom
        End If
        ' The form is closed and disposed whatever the dialog result.
        frm.Close()
        frm.Dispose()

      End If

    End If
  End Sub

  ''' <summary>
  ''' For a map input, the .msh path is returned with its extension replaced, e.g.
  ''' "C:\carte\fond.msh" gives "C:\carte\fond.selrazo". A path with no "\" after position 0 gives
  ''' "", which makes IsValide false.
  ''' </summary>
  Private Function GetFichierSELRAZO() As String
    If Me.Parent.CleExiste(Me.IOFond) Then
      'on genere le code pour le dico
      If Me.FichierMSH.IndexOf("\") > 0 Then
        Dim mFile As String = Me.FichierMSH.Substring(0, Me.FichierMSH.LastIndexOf("."))
        mFile &= ".selrazo"
        Return mFile
      Else
        Return ""
      End If
    ElseIf Me.Parent.CleExiste(Me.IODonnees) Then
      ' A data input's table path is passed on unchanged; only a map path gets its extension
      ' swapped.
      If Me.FichierSELRAZO.IndexOf("\") > 0 Then
        Return Me.FichierSELRAZO
      Else
        Return ""
      End If
    Else
      Return ""
    End If
  End Function

  'Fonction qui appel le com qui genere le code
  Function GenereSyntaxe() As String
    ' Returns "" when the block is invalid or the path has no folder part; otherwise the input's
    ' script followed by this block's code.
    If Me.IsValide Then
      Dim ListeBDD As String = ""
      Dim CodeAdd As String = ""
      Dim CodeLib As String = ""
      Dim CodeLibre As String = ""
      Dim Libr As String = ""
      Dim fi As String = ""
      Dim bl As Boolean = False
      'on genere le code

      fi = Me.GetFichierSELRAZO
      ' Splits the path into folder and file name: "C:\carte\fond.selrazo" gives Dir1 "C:\carte"
      ' and fi "fond.selrazo". Without such a split the function returns "".
      Dim crochet As Integer = fi.LastIndexOf("\")
      If crochet > 0 Then
        Dim Dir1 As String = fi.Substring(0, crochet)
        fi = fi.Substring(crochet + 1)


        ' An unregistered folder is declared as library _TEMP1 before use and removed after, e.g.
        ' "C:\carte" gives the table name "_TEMP1.fond.selrazo".
        If Not Config.Déclarations.CONFIG.GENERAL.Libs.PathExist(Dir1) Then
          bl = True
          Libr = "_TEMP1"
          CodeLib = "Proc LIB ;" & vbCrLf
          CodeLib &= "  Chem " & Dir1 & " ;" & vbCrLf
          CodeLib &= "  Nom _TEMP1 ;" & vbCrLf
          CodeLib &= "Finproc ;" & vbCrLf & vbCrLf
          CodeLibre = "Proc LIB ;" & vbCrLf
          CodeLibre &= "  Nom _TEMP1 ;" & vbCrLf
          CodeLibre &= "  Efface ;" & vbCrLf
          CodeLibre &= "Finproc ;" & vbCrLf & vbCrLf
        Else
          ' A registered folder is referred to by its library name, so no library code is added.
          Libr = Config.Déclarations.CONFIG.GENERAL.Libs.Nom(Dir1)
        End If

        ' With an expression, the column is computed in a Tab block: a numeric variable gets a
        ' Length line, any other a Format line only when a format is set, then an optional Label
        ' and the assignment.
        If Me.Syntaxe <> "" Then
          CodeAdd = "Tab " & Libr & "." & fi & " ;" & vbCrLf
          CodeAdd &= "  Ouvre " & Libr & "." & fi & " ;" & vbCrLf
          If Me.Vadd.mType = MyVariable.TypeDeVariable.Numeric Then
            CodeAdd &= "  Length " & Me.Vadd.Nom & " = " & Me.Vadd.Longueur.ToString & " ;" & vbCrLf
          ElseIf Me.Vadd.mFormat <> "" Then
            CodeAdd &= "  Format " & Me.Vadd.Nom & " = '" & Config.MyCodeFonctions.SetEchappement(Me.Vadd.mFormat) & "' ;" & vbCrLf
          End If
          If Me.Vadd.Label <> "" Then
            CodeAdd &= "  Label " & Me.Vadd.Nom & " = '" & Config.MyCodeFonctions.SetEchappement(Me.Vadd.Label) & "' ;" & vbCrLf
          End If
          CodeAdd &= "  " & Me.Vadd.Nom & " = " & Me.Syntaxe & " ;" & vbCrLf
          CodeAdd &= "Fintab ;" & vbCrLf
        Else
          ' Without an expression, the column is added by the ATTRIBUTS2 procedure with its
          ' default value; numeric types carry Longueur, the others Format.
          CodeAdd = "Proc ATTRIBUTS2 ;" & vbCrLf
          CodeAdd &= "  Table '" & Libr & "." & fi & "' ;" & vbCrLf
          If Me.Vadd.mType = MyVariable.TypeDeVariable.Numeric Then
            CodeAdd &= "  Ajouter Nom = '" & Me.Vadd.Nom & "' Type = " & Me.Vadd.mType.ToString & " Longueur = " & Me.Vadd.Longueur.ToString & " Label = '" & Config.MyCodeFonctions.SetEchappement(Me.Vadd.Label) & "' ValeurDefaut = '" & Config.MyCodeFonctions.SetEchappement(Me.Vadd.Valeur) & "' ;" & vbCrLf
          Else
            ' An empty default becomes "0" before it is written, and Vadd keeps that change.
            If Me.Vadd.Valeur = "" Then
              Me.Vadd.Valeur = 0
            End If
            CodeAdd &= "  Ajouter Nom = '" & Me.Vadd.Nom & "' Type = " & Me.Vadd.mType.ToString & " Format = '" & Config.MyCodeFonctions.SetEchappement(Me.Vadd.mFormat) & "' Label = '" & Config.MyCodeFonctions.SetEchappement(Me.Vadd.Label) & "' ValeurDefaut = '" & Config.MyCodeFonctions.SetEchappement(Me.Vadd.Valeur) & "' ;" & vbCrLf
          End If
          CodeAdd &= "Finproc ;" & vbCrLf
        End If

        ' The input's script comes first so its table exists, then the library declaration, the
        ' addition and the library removal.
        If Me.Parent.CleExiste(Me.IOFond) Then
          ListeBDD &= Me.Parent(Me.IOFond).GetSyntaxe
          ListeBDD &= CodeLib
          ListeBDD &= CodeAdd
          ListeBDD &= CodeLibre
          ' For a map input a COUCHEMSH procedure follows that selects the active background: the
          ' whole map when its TP is Carte, otherwise TP = "layer name".
          ListeBDD &= "Proc COUCHEMSH ;" & vbCrLf
          ListeBDD &= "  NoRedraw ;" & vbCrLf

          If Me.GetIOFond.DicoFond.ActiveFond.TP = TypeDeParent.Carte Then
            ListeBDD &= "  Select Carte ;" & vbCrLf
          Else
            ListeBDD &= "  Select " & Me.GetIOFond.DicoFond.ActiveFond.TP.ToString & " = """ & Me.GetIOFond.DicoFond.ActiveFond.NomCouche & """ ;" & vbCrLf
          End If

          ListeBDD &= "Finproc ;" & vbCrLf

        ElseIf Me.Parent.CleExiste(Me.IODonnees) Then
          ListeBDD &= Me.Parent(Me.IODonnees).GetSyntaxe
          ListeBDD &= CodeLib
          ListeBDD &= CodeAdd
          ListeBDD &= CodeLibre

        End If

        Return ListeBDD
      End If
    End If

    Return ""
  End Function

  'Propriete qui verifie la presence de sytaxe
  Overrides Function HasSyntaxe() As Boolean
    ' Same test as IsValide, so the block has code exactly when it is valid.
    If Me.IsValide Then Return True
    Return False
  End Function

  'Fonction qui verifie la validite de l'information donnee par l'utilisateur
  Overrides Function IsValide() As Boolean
    ' A map input needs an active background with an MSH file; a data input needs a variable list;
    ' both also need a chosen variable and a non-empty table path.
    If Me.Parent.CleExiste(Me.IOFond) Then
      If Me.GetIOFond.DicoFond.ActiveFond Is Nothing Then GoTo fin
      If Me.GetIOFond.DicoFond.ActiveFond.FichierMSH = "" Then GoTo fin
      If Not Me.Vadd Is Nothing AndAlso Me.GetFichierSELRAZO <> "" Then
        Return True
      End If

    ElseIf Me.Parent.CleExiste(Me.IODonnees) Then
      If Not Me.GetIODonnees.Variables Is Nothing _
      AndAlso Not Me.Vadd Is Nothing AndAlso Me.GetFichierSELRAZO <> "" Then
        Return True
      End If
    End If
' Reached by every failed check, including when no input is linked.
fin:
    Return False
  End Function

  'Fonction qui lance la levee d'erreur 
  Overrides Sub CatchException()
    ' Throws a MyTransformerException for the first missing piece, testing the input before the
    ' variable, so an unlinked block reports the missing source first.
    If Me.Parent.CleExiste(Me.IOFond) Then

      If Me.GetIOFond.DicoFond.ActiveFond Is Nothing Then
        Throw New MyTransformerException("Aucun fond de carte actif n'est relié à l'objet", Me)
      End If

      If Me.GetIOFond.DicoFond.ActiveFond.FichierMSH = "" Then
        Throw New MyTransformerException("Le fichier msh du fond de carte de la source de données n'est pas défini.", Me)
      End If

      If Me.GetFichierSELRAZO() = "" Then
        Throw New MyTransformerException("Le fichier msh du fond de carte de la source de données n'est pas défini.", Me)
      End If

    ElseIf Me.Parent.CleExiste(Me.IODonnees) Then
      If Me.GetIODonnees.Variables Is Nothing Then
        Throw New MyTransformerException("Les propriétés de la source de données ne sont pas définies", Me)
      End If

      If Me.GetFichierSELRAZO() = "" Then
        Throw New MyTransformerException("Le fichier de la source de données n'est pas défini.", Me)
      End If

    Else
      Throw New MyTransformerException("Aucune source de données n'est définie", Me)
    End If

    If Me.Vadd Is Nothing Then
      Throw New MyTransformerException("Aucune variable n'a été ajoutée.", Me)
    End If

  End Sub

#End Region

#Region " Methodes Graphiques "
  'Function qui permet de créer un lien entre deux Outils
  Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
    'on ne peut avoir qu'un seul objet d'entree
    If Not Me.Parent.CleExiste(Me.IOFond) And Not Me.Parent.CleExiste(Me.IODonnees) Then
      ' The input's group decides which key is set, and the block takes that group as its own.
      If IO.Groupe = Declarations.GroupeOutil.Discretisable Then
        ' With Affecte False the call only reports whether the link would be accepted and changes
        ' nothing.
        If Affecte Then
          Me.IODonnees = ""
          Me.IOFond = IO.Cle
          MyBase.SetLienIN(IO, True)
          Me.Groupe = Declarations.GroupeOutil.Discretisable
        End If
        Return True
      ElseIf IO.Groupe = Declarations.GroupeOutil.Jointurable Then
        If Affecte Then
          Me.IOFond = ""
          Me.IODonnees = IO.Cle
          MyBase.SetLienIN(IO, True)
          Me.Groupe = Declarations.GroupeOutil.Jointurable
        End If
        Return True
      End If
    End If

    Return False

  End Function

  ''' <summary>
  ''' Outgoing links are always accepted.
  ''' </summary>
  Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
    Return True
  End Function

  Friend Overrides Function HasChild() As Boolean
    If Me.Fils.Count > 0 Then Return True
    Return False
  End Function

  'Fonction qui enleve un Outil 
  Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)

    'libere le lien entre les deux objets
    If IO.Groupe = Declarations.GroupeOutil.Discretisable AndAlso Me.Parent.CleExiste(Me.IOFond) Then
      ' The base link is removed whenever an input of that group is linked, but the key is cleared
      ' only when it names the removed block.
      MyBase.RemoveLienIn(IO)
      If Me.IOFond = IO.Cle Then
        Me.IOFond = ""
      End If
    End If

    If IO.Groupe = Declarations.GroupeOutil.Jointurable AndAlso Me.Parent.CleExiste(Me.IODonnees) Then
      MyBase.RemoveLienIn(IO)
      If Me.IODonnees = IO.Cle Then
        Me.IODonnees = ""
      End If
    End If

  End Sub

  'Fonction qui enleve un Outil 
  Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)

    'libere le lien entre les deux objets
    If IO.Groupe = Declarations.GroupeOutil.Discretisable AndAlso Me.Parent.CleExiste(Me.IOFond) Then
      ' Same rule as RemoveLienIn, applied to outgoing links, and it also clears this block's
      ' input key when the keys match.
      MyBase.RemoveLienOut(IO)
      If Me.IOFond = IO.Cle Then
        Me.IOFond = ""
      End If
    End If

    If IO.Groupe = Declarations.GroupeOutil.Jointurable AndAlso Me.Parent.CleExiste(Me.IODonnees) Then
      MyBase.RemoveLienOut(IO)
      If Me.IODonnees = IO.Cle Then
        Me.IODonnees = ""
      End If
    End If

  End Sub
#End Region

#Region " Serialisation "
  'Constructeur pour la serialisation
  Protected Sub New(ByVal Info As SerializationInfo, ByVal Context As StreamingContext)
    ' Each field listed by GetMembres is read back by name; a field that is missing or fails to
    ' convert is skipped and keeps its default.
    MyBase.New(Info, Context)

    Dim mType As Type = Me.GetType()
    Dim sys As ArrayList = MySerialiseur.GetMembres(mType)
    For Each m As Reflection.FieldInfo In sys
      Try
        m.SetValue(Me, Info.GetValue(m.Name, m.FieldType))
      Catch Ex As Exception
      End Try
    Next

  End Sub

  ' Je dois implementer cette methode pour la sérialisation.
  Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
    MyBase.GetObjectData(info, context)

    Dim mType As Type = Me.GetType()
    Dim sys As ArrayList = MySerialiseur.GetMembres(mType)

    For Each m As Reflection.FieldInfo In sys
      ' Each listed field is stored under its own name, matching the reading constructor.
      info.AddValue(m.Name, m.GetValue(Me))
    Next

  End Sub

#End Region

#Region " Proprietes "

  'Renvoi le dico de l'objet
  Public Overrides Property DicoFond() As Projet.Dico.MyDicoFonds
    Get
      Return MyBase.DicoFond
    End Get
    Set(ByVal Value As Projet.Dico.MyDicoFonds)
      MyBase.DicoFond = Value
    End Set
  End Property

  Public Overrides Function GetSyntaxe() As String Implements IDiscretisable.GetSyntaxe, IJointurable.GetSyntaxe
    ' Code is handed out once: the first valid call sets IsCodeAlreadySent, and later calls return
    ' "" while that flag stays set.
    If Me.IsValide AndAlso Not Me.IsCodeAlreadySent Then
      Me.IsCodeAlreadySent = True
      Return Me.GenereSyntaxe
    Else
      Return ""
    End If
  End Function

  Public Property Identifiant() As String Implements IDiscretisable.Identifiant
    Get
      ' Only a valid block with a map input has an identifier; it is the input's.
      If Me.Parent.CleExiste(Me.IOFond) AndAlso Me.IsValide Then
        Return Me.GetIOFond.Identifiant
      Else
        Return Nothing
      End If
    End Get
    Set(ByVal Value As String)

    End Set
  End Property

  ''' <summary>
  ''' The value always comes from the map input, and assignments are ignored.
  ''' </summary>
  Public Property FichierMSH() As String Implements IDiscretisable.FichierMSH
    Get
      If Me.Parent.CleExiste(Me.IOFond) Then
        Return Me.GetIOFond.FichierMSH
      Else
        Return Nothing
      End If
    End Get
    Set(ByVal Value As String)

    End Set
  End Property

  Public Property NomCouche() As String Implements IDiscretisable.NomCouche
    Get
      If Me.Parent.CleExiste(Me.IOFond) Then
        Return Me.GetIOFond.NomCouche
      Else
        Return Nothing
      End If
    End Get
    Set(ByVal Value As String)

    End Set
  End Property

  Public Property TP() As Carte.Fonctions.TypeDeParent Implements IDiscretisable.TP
    Get
      If Me.Parent.CleExiste(Me.IOFond) Then
        Return Me.GetIOFond.TP
      Else
        ' With no map input the default TypeDeParent value is returned.
        Dim TPDefaut As Carte.Fonctions.TypeDeParent = Nothing
        Return TPDefaut
      End If
    End Get
    Set(ByVal Value As Carte.Fonctions.TypeDeParent)

    End Set
  End Property

  Public Property FichierSELRAZO() As String Implements IJointurable.FichierSELRAZO
    Get
      If Me.Parent.CleExiste(Me.IODonnees) Then
        Return Me.GetIODonnees.FichierSELRAZO
      Else
        Return Nothing
      End If
    End Get
    Set(ByVal Value As String)

    End Set
  End Property

  'Propriete qui va/doit detenir les variables de la table
  Public Property Variables() As MyVariables Implements Interfaces.IJointurable.Variables, Interfaces.IDiscretisable.Variables

    Get
      ' Unlike the other members, the data input is tried first here; the new variable is added to
      ' the list the input returns, unless a variable of that name is already there, and that list
      ' is returned.
      If Me.Parent.CleExiste(Me.IODonnees) Then
        Dim Var As MyVariables = Me.GetIODonnees.Variables
        If Not Var Is Nothing AndAlso Not Me.Vadd Is Nothing Then
          If Not Var.VariableExiste(Me.Vadd.Nom) Then
            Var.Add(Me.Vadd)
          End If
          Return Var
        End If
      ElseIf Me.Parent.CleExiste(Me.IOFond) Then
        Dim Vars As MyVariables = Me.GetIOFond.Variables
        If Not Vars Is Nothing AndAlso Not Me.Vadd Is Nothing Then
          If Not Vars.VariableExiste(Me.Vadd.Nom) Then
            Vars.Add(Me.Vadd)
          End If
          Return Vars
        End If
      End If

      ' Nothing when no input is linked, the input has no list, or no variable has been chosen.
      Return Nothing
    End Get
    Set(ByVal Value As MyVariables)

    End Set
  End Property

#End Region

    ''' <summary>
    ''' The clone shares the parent and the key; its lists, links and background dictionary are
    ''' copies.
    ''' </summary>
    Public Overrides Function Clone() As Object
        ' Only Vadd is deep-copied here; the expression and input keys are plain strings, and
        ' CopieVers fills in the rest.
        Dim n As New MyOutilAjouteVar
        If Vadd IsNot Nothing Then n.Vadd = CType(Vadd.Clone, MyVariable)
        n.Syntaxe = Syntaxe
        n.IOFond = IOFond
        n.IODonnees = IODonnees
        Return CopieVers(n)
    End Function

End Class

End Namespace
