' Builds one node of a project graph that runs the ACP procedure on the table produced by a single
' upstream jointurable node, and describes its output table to downstream nodes. The node keeps
' the upstream key, the chosen variables, the identifier variable and two option flags. The dialog
' in SetProprietes edits these settings, IsValide and CatchException check them against the
' upstream variables, and GenereSyntaxe turns them into script text. GetSyntaxe uses
' IsCodeAlreadySent so that text is handed out once, while FichierSELRAZO and Variables tell
' downstream nodes what the result looks like. State is saved and restored field by field through
' reflection, and Clone copies it by hand.
Imports Selrazo.Carte.Dessin
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Carte
Imports Selrazo.Projet.Formes
Imports System.Reflection
Imports Selrazo.Projet.Interfaces
Imports System.Windows.Forms
Imports Selrazo.Projet.Formes.Introduction
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Windows.Forms
Imports Selrazo.Geocodage
Imports Selrazo.Carte.Symbologie
Imports Selrazo.Carte.Projection
Imports Selrazo.Projet.Dico
Imports Selrazo.Projet.Disp
Imports Selrazo.Utilities
Imports Selrazo.Projet.Formes.Cartographie
Imports System.Drawing
Imports Selrazo.Projet.Code
Imports Selrazo.Projet.Formes.OutilsProcedure
Imports Selrazo.Projet.Formes.Geographie
Imports Selrazo.Projet.Formes.IndicMapper
Imports Selrazo.Projet.Formes.Fichiers
Imports Selrazo.Projet.Formes.StatsVariables
Imports Selrazo.Editeur
Imports Selrazo.Data
Namespace Outils
<Serializable()> _
Public Class MyOutilACP
    Inherits MyOutilFactory
    Implements IJointurable

    'composition objet
    Dim IODonnees As String = ""
    'paramètres de sortie
    Dim mLibOut As String = "WORK"
    ''' <summary>
    ''' Output table name. When it is empty, both GenereSyntaxe and FichierSELRAZO fall back to
    ''' WORK._ACPRES.
    ''' </summary>
    Dim mFicOut As String = "_ACPRES"
    'paramètre des indicateurs
    Dim LVar As ArrayList = New ArrayList
    ''' <summary>
    ''' Name of the identifier variable. It stays Nothing until the dialog sets it, and the VB =
    ''' operator treats Nothing as equal to "", so IsValide still counts it as empty.
    ''' </summary>
    Dim LIndi As String
    'paramètre de l'ACP
    Dim IsNorme As Boolean = False
    ''' <summary>
    ''' mLibOut is not edited by the dialog, so it changes only through Clone or deserialization.
    ''' </summary>
    Dim IsClassif As Boolean = False

    ''' <summary>
    ''' Groupe Jointurable is the value SetLienIN checks on an incoming node, so one ACP node can
    ''' act as the source of another.
    ''' </summary>
    Sub New()
        Outil = TypeOutil.ACP
        Label = "ACP"
        FichierIcon = "ACP.mis"
        Groupe = GroupeOutil.Jointurable
    End Sub
    ''' <summary>
    ''' Resolves the stored key through Parent. Callers first test Parent.CleExiste, because
    ''' IODonnees is "" while no source is linked.
    ''' </summary>
    Private Function GetIODonnees() As IJointurable
        Return Parent(IODonnees)
    End Function
#Region "Interface utilisateur"

    ''' <summary>
    ''' Opens the settings dialog preloaded with the current values and writes them back only on OK.
    ''' Cancel leaves every setting as it was.
    ''' </summary>
    Public Overrides Sub SetProprietes()

        'Vérifications
        If Not Parent.CleExiste(IODonnees) Then
            MsgBox("Vérifiez le lien de la source de données", MsgBoxStyle.Information, "Statistiques descriptives")
            Exit Sub
        End If
        ' Without an upstream file name the dialog is not shown at all, and nothing tells the user
        ' why.
        If Not GetIODonnees.FichierSELRAZO = "" Then
            'Création de la form
            Dim TheForm As New Stats.ACP

            'Récupération des variables de la forme
            TheForm.Variables = GetIODonnees.Variables
            TheForm.StatACP1.TOut.Nom.Text = mFicOut
            For i As Integer = 0 To LVar.Count - 1
                TheForm.StatACP1.LVar.Items.Add(LVar(i))
            Next
            TheForm.StatACP1.Ind.Text = LIndi
            TheForm.StatACP1.Norm.Checked = IsNorme
            TheForm.StatACP1.Classif.Checked = IsClassif

            'Affichage de la forme
            If TheForm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                'Affectation 
                mFicOut = TheForm.StatACP1.TOut.Nom.Text
                ' The node's visible label follows the output table name.
                Label = mFicOut
                ' The variable list is replaced as a whole, so variables removed in the dialog
                ' disappear here too.
                LVar.Clear()
                For i As Integer = 0 To TheForm.StatACP1.LVar.Items.Count - 1
                    LVar.Add(TheForm.StatACP1.LVar.Items(i).Text)
                Next
                LIndi = TheForm.StatACP1.Ind.Text
                IsNorme = TheForm.StatACP1.Norm.Checked
                IsClassif = TheForm.StatACP1.Classif.Checked
            End If
            TheForm.Close()
            TheForm.Dispose()
        End If
    End Sub
    
#End Region

#Region "Fonctions de génération de syntaxe"

    ''' <summary>
    ''' Emits, in order: the upstream script, an optional temporary library, the ACP procedure, and
    ''' the removal of that temporary library. It returns "" when IsValide fails.
    ''' </summary>
    Function GenereSyntaxe() As String
        Dim Codes As String = ""

        If IsValide() Then
            'On déclare le lien des données
            Codes &= GetIODonnees.GetSyntaxe

            Dim tempDs As IO.FileInfo = New IO.FileInfo(GetIODonnees.FichierSELRAZO)
            Dim LibTemp As Boolean = False
            Dim DS As String
            ' If the folder of the upstream file is a declared library, its name is used.
            ' Otherwise the folder is declared as _TEMP1 for this run and erased again at the end.
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(tempDs.Directory.FullName) Then
                DS = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(tempDs.Directory.FullName)
            Else
                LibTemp = True
                DS = "_TEMP1"
                Codes &= "Proc LIB ;" & vbCrLf
                Codes &= "  Chem " & tempDs.Directory.FullName & " ;" & vbCrLf
                Codes &= "  Nom _TEMP1 ;" & vbCrLf
                Codes &= "Finproc ;" & vbCrLf & vbCrLf
            End If

            'lancement de la procédure ACP
            AddCode(Codes, "Proc ACP ;")
            ' tempDs.Name keeps the extension, e.g. a source file pop.selrazo in an unregistered
            ' folder gives "Table _TEMP1.pop.selrazo".
            AddCode(Codes, "  Table " & DS & "." & tempDs.Name & " ;")
            AddCode(Codes, "  Ind " & LIndi & " ;")
            ' Variables are joined with spaces, so for LVar = {X1, X2} this writes "  Var X1 X2
            ' ;".
            Codes &= "  Var "
            For i As Int16 = 0 To LVar.Count - 1
                Codes += LVar(i) + " "
            Next
            Codes &= ";" & vbCrLf

            If IsNorme Then AddCode(Codes, "  Normee ;")
            If IsClassif Then AddCode(Codes, "  Classif Ward ;")

            ' The output table goes into library mLibOut. With mFicOut = "RES" and mLibOut =
            ' "WORK" this gives CoordIndiv = 'WORK.RES'.
            If Not mFicOut = "" Then
                AddCode(Codes, "  Sorties CoordIndiv = '" & mLibOut & "." & mFicOut & "' ;")
            Else
                AddCode(Codes, "  Sorties CoordIndiv = 'WORK._ACPRES' ;")
            End If
            AddCode(Codes, "FinProc ;")

            If LibTemp Then
                Codes &= "Proc LIB ;" & vbCrLf
                Codes &= "  Nom _TEMP1 ;" & vbCrLf
                Codes &= "  Efface ;" & vbCrLf
                Codes &= "Finproc ;" & vbCrLf & vbCrLf
            End If
        End If

        Return Codes
    End Function

    ''' <summary>
    ''' When the text is empty the function ends without Return and yields the default False. Unlike
    ''' GetSyntaxe, it leaves IsCodeAlreadySent untouched.
    ''' </summary>
    Public Overrides Function HasSyntaxe() As Boolean
        If Not GenereSyntaxe() = "" Then Return True
    End Function

    ''' <summary>
    ''' Runs the same checks, in the same order, as CatchException, but reports the first failure as
    ''' False instead of throwing.
    ''' </summary>
    Public Overrides Function IsValide() As Boolean

        'vérifier que l'on a un IO
        If Parent.CleExiste(IODonnees) = False Then
            Return False
        End If

        'Vérifier la présence d'une variable ou d'un indicateur
        If LVar.Count = 0 Or LIndi = "" Then
            Return False
        End If

        'Vérifier l'existence des variables
        Dim Var As MyVariables = GetIODonnees.Variables
        For i As Integer = 0 To LVar.Count - 1
            If Not Var.VariableExiste(LVar(i)) Then
                Return False
            End If
        Next
        'Vérifier l'existence de l'indicateur
        If Not Var.VariableExiste(LIndi) Then
            Return False
        End If

        'Vérifier la validité de la librairie
        If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(mLibOut) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Throws a MyTransformerException carrying this node and a message for the first check that
    ''' fails. It returns normally only when IsValide would return True.
    ''' </summary>
    Public Overrides Sub CatchException()
        'vérifier que l'on a un IO
        If Parent.CleExiste(IODonnees) = False Then
            Throw New MyTransformerException("Aucune source de données n'est relié à l'objet.", Me)
        End If

        'Vérifier la présence d'une variable ou d'un indicateur
        If LVar.Count = 0 Or LIndi = "" Then
            Throw New MyTransformerException("Les propriétés de l'objet ne sont pas définies.", Me)
        End If

        'Vérifier l'existence des variables
        Dim Var As MyVariables = GetIODonnees.Variables
        For i As Integer = 0 To LVar.Count - 1
            If Not Var.VariableExiste(LVar(i)) Then
                Throw New MyTransformerException("La variable " & LVar(i) & " n'existe pas.", Me)
            End If
        Next
        'Vérifier l'existence de l'indicateur
        If Not Var.VariableExiste(LIndi) Then
            Throw New MyTransformerException("La variable " & LIndi & " n'existe pas.", Me)
        End If

        'Vérifier la validité de la librairie
        If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(mLibOut) Then
            Throw New MyTransformerException("La librairie " & mLibOut & " n'existe pas.", Me)
        End If
    End Sub

    ''' <summary>
    ''' Accepts only a jointurable source, and only while no source is linked yet. With Affecte =
    ''' False it just answers whether the link would be allowed.
    ''' </summary>
    Friend Overrides Function SetLienIN(ByVal IO As Selrazo.Projet.Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
        If IO.Groupe = GroupeOutil.Jointurable Then
            'La multiple a déjà une source de données
            If Not Parent.CleExiste(IODonnees) Then
                If Affecte Then
                    IODonnees = IO.Cle
                End If
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Any number of outgoing links is allowed.
    ''' </summary>
    Friend Overrides Function SetLienOUT(ByVal IO As Selrazo.Projet.Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Does nothing, not even the base removal, unless the node is jointurable and a source is
    ''' linked. The stored key is cleared only if it belongs to this node.
    ''' </summary>
    Friend Overrides Sub RemoveLienIn(ByVal IO As Selrazo.Projet.Interfaces.IOutil)
        If Not IO.Groupe = GroupeOutil.Jointurable OrElse Not Parent.CleExiste(IODonnees) Then Exit Sub

        'Supression du lien par la classe Mère
        MyBase.RemoveLienIn(IO)

        'Suppression du lien commun
        If IODonnees = IO.Cle Then
            IODonnees = ""
        End If
    End Sub
    ''' <summary>
    ''' The base removal runs first, unconditionally. The stored key is then cleared only under the
    ''' same conditions as in RemoveLienIn.
    ''' </summary>
    Friend Overrides Sub RemoveLienOut(ByVal IO As Selrazo.Projet.Interfaces.IOutil)
        'Supression du lien par la classe Mère
        MyBase.RemoveLienOut(IO)

        If Not IO.Groupe = GroupeOutil.Jointurable OrElse Not Parent.CleExiste(IODonnees) Then Exit Sub

        'Suppression du lien commun
        If IODonnees = IO.Cle Then
            IODonnees = ""
        End If
    End Sub

#End Region

#Region "Propriétés"
    ''' <summary>
    ''' Returns "" while the node is invalid, otherwise the file resolved from the output table,
    ''' such as WORK._ACPRES when mFicOut is empty. Assigning a value has no effect.
    ''' </summary>
    Public Property FichierSELRAZO As String Implements IJointurable.FichierSELRAZO
        Get
            Dim Ficmis As String = ""
            If IsValide() Then
                Ficmis = Config.Fonctions.RenvoiFichier(If(mFicOut <> "", mLibOut & "." & mFicOut, "WORK._ACPRES"), ".selrazo", False)
            End If
            Return Ficmis
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    ''' <summary>
    ''' The first call on a valid node returns the whole script and sets the flag. Later calls
    ''' return "", so a source shared by several downstream nodes is emitted once.
    ''' </summary>
    Public Overrides Function GetSyntaxe() As String Implements IJointurable.GetSyntaxe
        If IsValide AndAlso Not IsCodeAlreadySent Then
            IsCodeAlreadySent = True
            Return GenereSyntaxe()
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Describes the output: the identifier variable copied from the source, then one numeric axis
    ''' per selected variable. Three variables give AXE1, AXE2 and AXE3.
    ''' </summary>
    Public Property Variables() As MyVariables Implements Interfaces.IJointurable.Variables
        Get
            Dim Var As MyVariables = New MyVariables
            If IsValide() Then
                Var.Add(GetIODonnees.Variables.Variable(LIndi))
                For i As Integer = 0 To LVar.Count - 1
                    Var.Add("AXE" & (i + 1).ToString, MyVariable.TypeDeVariable.Numeric, "0.00", "Axe factoriel " & (i + 1).ToString)
                Next
            End If
            Return Var
        End Get
        Set(ByVal Value As MyVariables)
            'Il n'y a pas de variables qui arrive donc le set est inutile
        End Set
    End Property

#End Region

#Region "Serialisation"
    ''' <summary>
    ''' Field initializers run again after MyBase.New, so a field that GetMembres lists but info
    ''' does not hold keeps its default. The failure is swallowed silently.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)

        Dim Membres As ArrayList = MySerialiseur.GetMembres(Me.GetType)
        For Each ChampInfo As FieldInfo In Membres
            Try
                ChampInfo.SetValue(Me, info.GetValue(ChampInfo.Name, ChampInfo.FieldType))
            Catch ex As Exception
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Writes every field that GetMembres returns under its own name. The constructor above reads
    ''' the fields back under the same names.
    ''' </summary>
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
        Dim Membres As ArrayList = MySerialiseur.GetMembres(Me.GetType)
        For Each ChampInfo As FieldInfo In Membres
            info.AddValue(ChampInfo.Name, ChampInfo.GetValue(Me))
        Next
    End Sub
#End Region

#Region "Clonage"
    ''' <summary>
    ''' Copies each setting by hand, so a new field must also be added here.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim d As New MyOutilACP
        d.IODonnees = IODonnees
        d.mLibOut = mLibOut
        d.mFicOut = mFicOut
        ' ArrayList.Clone is shallow, but the list holds strings taken from the dialog.
        d.LVar = LVar.Clone
        d.LIndi = LIndi
        d.IsNorme = IsNorme
        d.IsClassif = IsClassif
        d.Oc = Parent
        d.Cle = Cle
        d.Fils = Fils.Clone
        d.Peres = Peres.Clone
        d.Label = Label
        d.DicoFond = DicoFond.Clone
        d.Position = Position
        d.TailleIcon = TailleIcon
        d.Opacite = Opacite
        d.Police = Police
        d.Groupe = Groupe
        ' The flag is copied, so a clone made after its script was sent also emits nothing.
        d.IsCodeAlreadySent = IsCodeAlreadySent
        Return d
    End Function
#End Region
End Class
End Namespace
