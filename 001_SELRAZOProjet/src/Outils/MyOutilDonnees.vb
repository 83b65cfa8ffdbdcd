Imports System.Runtime.Serialization

Imports Selrazo.Projet.Interfaces
Imports Selrazo.Carte.Fonctions
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Parseur
Imports Selrazo.Data

Namespace Outils

''' <summary>
''' Source block that points at an existing .selrazo table. It takes no input links and generates no
''' code.
''' </summary>
<Serializable()> _
Public Class MyOutilDonnees
  Inherits MyOutilFactory
  Implements IJointurable

  Private mFic As String 'info sur le fichier lie à la couche donnees
  Friend mLibr As String 'info sur la libr lie  à la couche données
  Friend Vars As MyVariables

#Region " Construction "
  Public Sub New()
    MyBase.New()
    Me.Outil = Declarations.TypeOutil.FichierDonnees
    Me.Label = "Données"
    Me.FichierIcon = "Selrazo.mis"
    Me.Groupe = Declarations.GroupeOutil.Jointurable
  End Sub

#End Region

#Region " Methodes Outils "
  'La methode qui initialise les proprietes de l'objet
  Overrides Sub SetProprietes()
    Dim frm As New Selrazo.Windows.Forms.Librairies.OpenFile
    frm.InitialDirectory = Config.Déclarations.CONFIG.GENERAL.mLibs.Item("WORK")
    frm.Filter = "Table Cynorel (*.selrazo)|*.selrazo"
    If frm.ShowDialog() = DialogResult.OK Then
      mFic = frm.FileName
      Dim myFI As IO.FileInfo = New System.IO.FileInfo(mFic)
      ' For a registered library folder, the library name and bare file name are stored, e.g.
      ' "WORK" and "x.selrazo" with label "WORK.x.selrazo". Otherwise the full path is kept and
      ' the library is "".
      If Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(myFI.Directory.FullName) Then
        mLibr = Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(myFI.Directory.FullName)
        mFic = myFI.Name
      Else
        mLibr = ""
      End If
      Dim myTable As New MyTable
      myTable.Fichier = Me.FichierSELRAZO
      Vars = myTable.VariablesAttributs
      If mLibr <> "" Then
        Me.Label = mLibr & "." & mFic
      Else
        Me.Label = myFI.Name
      End If
    End If
  End Sub

  'Propriete qui renvoi la syntaxe
  Public Overrides Function GetSyntaxe() As String Implements IJointurable.GetSyntaxe
    ' Always "": the table already exists on disk, and downstream blocks reference its file.
    Return ""
  End Function

  'Propriete qui verifie la presence de sytaxe
  Overrides Function HasSyntaxe() As Boolean
    ' Existence is rechecked on each call, so a deleted or moved file makes the block invalid.
    If IO.File.Exists(Me.FichierSELRAZO) Then Return True
    Return False
  End Function

  Overrides Function IsValide() As Boolean
    If IO.File.Exists(Me.FichierSELRAZO) Then Return True
    Return False
  End Function

  Overrides Sub CatchException()
    If Not IO.File.Exists(Me.FichierSELRAZO) Then
      Throw New MyTransformerException("Les propriétés de l'objet ne sont pas définies.", Me)
    End If
  End Sub

  Public Sub VisualiserDonnees()
    If IO.File.Exists(Me.FichierSELRAZO) Then
      Dim newForm As Selrazo.Data.Formes.Donnees
      Dim newTable As New Selrazo.Data.MyTable
      newTable.Fichier = Config.Fonctions.RenvoiFichier(Me.FichierSELRAZO, ".selrazo", False)
      newForm = New Selrazo.Data.Formes.Donnees(newTable, "Etape Données")
      ' The viewer is widened to the application window minus 100 only when that window is wider
      ' than 400.
      If Not Me.Parent.Appliform Is Nothing AndAlso Me.Parent.Appliform.Width > 400 Then
        newForm.Width = Me.Parent.Appliform.Width - 100
      End If
      newForm.ShowDialog()
    End If
  End Sub

#End Region

#Region " Methodes Graphiques "
  Friend Overrides Function HasChild() As Boolean
    If Me.Fils.Count > 0 Then Return True
    Return False
  End Function

#End Region

#Region "Propriétés"

  Public Property FichierSELRAZO() As String Implements IJointurable.FichierSELRAZO
    Get
      ' A library reference "lib.file" is resolved through the configuration. If the library is no
      ' longer registered, "" is returned and the block becomes invalid.
      If mLibr <> "" Then
        If Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(mLibr) Then
          Return Config.Fonctions.RenvoiFichier(mLibr & "." & mFic, ".selrazo", False)
        Else
          Return ""
        End If
      Else
        Return mFic
      End If
    End Get
    Set(ByVal Value As String)
      ' Only mFic is written. While mLibr is set, the value is read as a file name inside that
      ' library.
      mFic = Value
    End Set
  End Property

  'Propriete qui va/doit detenir les variables de la table
  Public Property Variables() As Parseur.MyVariables Implements Interfaces.IJointurable.Variables
    Get
      Return Vars
    End Get
    Set(ByVal Value As Parseur.MyVariables)
      Vars = Value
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
  ''' The clone shares the same parent and key. The variables, child and parent lists and the dico
  ''' are cloned.
  ''' </summary>
  Public Overrides Function Clone() As Object
    Dim cIO1 As New MyOutilDonnees

    cIO1.mFic = Me.mFic
    cIO1.mLibr = Me.mLibr
    'on clone les variables
    If Not Me.Vars Is Nothing Then cIO1.Vars = Me.Vars.Clone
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
