Imports System.Runtime.Serialization

Imports Selrazo.Projet.Interfaces
Imports Selrazo.Carte.Fonctions
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Parseur
Imports Selrazo.Data

Namespace Outils

''' <summary>
''' Block that derives attributes from its single Jointurable input through the AssistMMT dialog. It
''' keeps the produced code, the output table file and the resulting variables.
''' </summary>
<Serializable()> _
Public Class MyOutilAttributs
  Inherits MyOutilFactory
  Implements IJointurable

  Private Syntaxe As String = ""
  Private mFichierOUT As String
  Private mVars As Parseur.MyVariables

  Private IODonnees As String

#Region " Construction "
  Public Sub New()
    MyBase.New()
    Me.Outil = Declarations.TypeOutil.Attributs
    Me.Label = "Attributs"
    Me.FichierIcon = "Selrazo.mis"
    Me.Groupe = Declarations.GroupeOutil.Jointurable
  End Sub
#End Region

#Region "Variables"

  Private Function GetIODonnees() As IJointurable
    Return Me.Parent(Me.IODonnees)
  End Function

#End Region

#Region " Methodes Outils "
  Overrides Sub SetProprietes()
    If Me.Parent.CleExiste(Me.IODonnees) Then
      ' The dialog opens only when the input has a file. Cancelling keeps the previous settings.
      If Me.GetIODonnees.FichierSELRAZO <> "" Then
        Dim frm As New AssistMMT(Me.GetIODonnees.FichierSELRAZO, Me.GetIODonnees.Variables)
        If frm.ShowDialog = DialogResult.OK Then
          Syntaxe = frm.GetSyntaxe
          ' The output file is resolved from the table name typed in the dialog, with the
          ' ".selrazo" extension.
          Me.mFichierOUT = Config.Fonctions.RenvoiFichier(frm.TableMMT1.Nom.Text, ".selrazo", False)
          Me.mVars = frm.GetNewVariables(Me.GetIODonnees.Variables)
          Me.Label = frm.TableMMT1.Nom.Text
        End If
        frm.Close()
        frm.Dispose()
      End If
    End If
  End Sub

  'Propriete qui renvoi la syntaxe
  Public Overrides Function GetSyntaxe() As String Implements IJointurable.GetSyntaxe
    ' The stored syntax is returned on every call, whether or not it was already sent. It is ""
    ' until the dialog has been confirmed.
    Me.IsCodeAlreadySent = True
    Return Syntaxe
  End Function

  'Propriete qui verifie la presence de sytaxe
  Overrides Function HasSyntaxe() As Boolean
    If Syntaxe.Length > 0 Then Return True
    Return False
  End Function

  'Propriete qui verifie la validite de l'information donnee par l'utilisateur
  Overrides Function IsValide() As Boolean
    ' Validity depends only on stored syntax, not on whether the input is still linked.
    If Syntaxe.Length > 0 Then Return True
    Return False
  End Function

  'Fonction qui lance la levee d'erreur 
  Overrides Sub CatchException()
    If Syntaxe.Length = 0 Then
      Throw New MyTransformerException("Les propriétés de l'objet ne sont pas définies.", Me)
    End If
  End Sub

#End Region

#Region " Methodes Graphiques "
  'Function qui permet de créer un lien entre deux Outils
  Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
    'on ne peut avoir qu'un seul objet d'entree
    If IO.Groupe = Declarations.GroupeOutil.Jointurable AndAlso Not Me.Parent.CleExiste(Me.IODonnees) Then
      If Affecte Then
        Me.IODonnees = IO.Cle
        MyBase.SetLienIN(IO, True)
      End If
      Return True
    End If

    Return False

  End Function

  Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
    Return True
  End Function

  Friend Overrides Function HasChild() As Boolean
    If Me.Fils.Count > 0 Then Return True
    Return False
  End Function

  'Fonction qui enleve un Outil 
  Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)

    'libere le lien entre deux de nos objets
    If IO.Groupe = Declarations.GroupeOutil.Jointurable AndAlso Me.Parent.CleExiste(Me.IODonnees) Then
      MyBase.RemoveLienIn(IO)
      If Me.IODonnees = IO.Cle Then
        Me.IODonnees = ""
      End If
    End If

  End Sub

  'Fonction qui enleve un Outil 
  Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)

    'libere le lien entre deux de nos objets
    MyBase.RemoveLienOut(IO)
    If IO.Groupe = Declarations.GroupeOutil.Jointurable AndAlso Me.Parent.CleExiste(Me.IODonnees) Then
      If Me.IODonnees = IO.Cle Then
        Me.IODonnees = ""
      End If
    End If

  End Sub

#End Region

#Region "Propriétés"

  Public Property FichierSELRAZO() As String Implements IJointurable.FichierSELRAZO
    Get
      Return Me.mFichierOUT
    End Get
    Set(ByVal Value As String)
      Me.mFichierOUT = Value
    End Set
  End Property

  'Propriete qui va/doit detenir les variables de la table
  Public Property Variables() As Parseur.MyVariables Implements Interfaces.IJointurable.Variables
    Get
      Return Me.mVars
    End Get
    Set(ByVal Value As Parseur.MyVariables)
      Me.mVars = Value
    End Set
  End Property

#End Region

#Region " Serialisation "
  'Constructeur pour la serialisation
  Protected Sub New(ByVal Info As SerializationInfo, ByVal Context As StreamingContext)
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
      info.AddValue(m.Name, m.GetValue(Me))
    Next

  End Sub


#End Region

#Region "  Methode de Clonage  "
  ''' <summary>
  ''' The clone shares the same parent and key and copies the sent flag. Variables, child and parent
  ''' lists and the dico are cloned.
  ''' </summary>
  Public Overrides Function Clone() As Object
    Dim cIO1 As New MyOutilAttributs

    'on clone les variables
    If Not Me.mVars Is Nothing Then cIO1.mVars = Me.mVars.Clone
    cIO1.Syntaxe = Me.Syntaxe
    cIO1.mFichierOUT = Me.mFichierOUT
    cIO1.IODonnees = Me.IODonnees
    'on clone le parent
    cIO1.Oc = Me.Parent
    'on clone les proprietes du composant
    cIO1.Cle = Me.Cle
    cIO1.Fils = Me.Fils.Clone
    cIO1.Peres = Me.Peres.Clone
    cIO1.Label = Me.Label
    cIO1.DicoFond = Me.DicoFond.Clone
    cIO1.Position = Me.Position
    cIO1.TailleIcon = Me.TailleIcon
    cIO1.Opacite = Me.Opacite
    cIO1.Police = Me.Police
    cIO1.Groupe = Me.Groupe
    cIO1.IsCodeAlreadySent = Me.IsCodeAlreadySent

    Return cIO1
  End Function
#End Region

End Class

End Namespace
