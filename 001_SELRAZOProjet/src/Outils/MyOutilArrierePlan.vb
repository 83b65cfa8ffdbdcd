' Background tool of the Selectionnable group that links to one discretisable source, held as a
' key into Parent, and produces script code for a background frame. SetLienIN records that key,
' with Affecte deciding whether to store it or only report that the link is allowed, and
' RemoveLienIn/Out clear it. IsValide only checks that the key still exists in Parent, and
' HasSyntaxe, GenereSyntaxe and GetSyntaxe all depend on it. GenereSyntaxe uses IsCodeAlreadySent
' so the frame code comes out once while the flag stays set. Fields are saved and restored by
' reflection.
Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports Selrazo.Config

Namespace Outils
<Serializable()> _
Public Class MyOutilArrierePlan
    Inherits MyOutilFactory

    Implements Interfaces.ISelectionnable

    ''' <summary>
    ''' Key of the linked discretisable source in Parent. SetLienIN sets it, and removing the link
    ''' empties it.
    ''' </summary>
    Private IOFond As String = ""
    ''' <summary>
    ''' Background frame whose properties SetProprietes edits and whose COUCHEMSH code GenereSyntaxe
    ''' returns.
    ''' </summary>
    Private mBack As New Carte.Base.Divers.MyCadreBackground

#Region "Constructor"
    Sub New()
        MyBase.New()
        Me.Outil = TypeOutil.ArrierePlan
        Me.Groupe = GroupeOutil.Selectionnable
        Me.Label = "Arriere Plan"
        Me.FichierIcon = "MiseEnPage.mis"
    End Sub

#End Region

#Region "methodes privees"


    Private Function GetIOFond() As Interfaces.IDiscretisable
        ' Looks up the entry stored under IOFond and casts it to IDiscretisable; callers check
        ' IsValide first.
        Return CType(Me.Parent(IOFond), Interfaces.IDiscretisable)
    End Function

#End Region

#Region "methodes publiques"

    Public Overrides Sub SetProprietes()
        ' selectionne le cadre et affiche ses propriétés
        ' dans la fenetre de propriété du processus
        mBack.SetCadreBackGround()
    End Sub

    Public Function GenereSyntaxe() As String Implements Interfaces.ISelectionnable.GenereSyntaxe
        ' retourne le code du cadre de fond
        If IsValide() AndAlso Not IsCodeAlreadySent Then
            ' The flag is set before returning, so a later call returns an empty string and the
            ' frame code is not emitted twice.
            IsCodeAlreadySent = True
            Return CType(Me.mBack.GetSyntaxeCOUCHEMSH & " ;" & vbCrLf, String)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' When the tool is not valid, execution falls past the If and returns the function's default
    ''' False.
    ''' </summary>
    Public Overrides Function HasSyntaxe() As Boolean
        ' retourne True si le code n'existe pas déjà
        ' et si les propriétés de l'objet sont correctement définies
        If IsValide() Then Return True
    End Function

    Public Overrides Function IsValide() As Boolean
        ' retourne true si la source de fond existe
        If Parent.CleExiste(IOFond) Then Return True
    End Function

    Public Overrides Sub CatchException()

        ' déclenche une exception si aucune source n'est reliée

        If Not Parent.CleExiste(IOFond) Then
            Throw New MyTransformerException("Aucune source de données n'est reliée à l'objet.", Me)
        End If
    End Sub
#End Region

#Region " Implémente IXMLizable"
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' routine de dé-sérialisation

        MyBase.New(info, context)
        ' Each field listed by GetMembres is read back by its name. A field missing from the
        ' stream throws and is skipped, so it keeps its initializer value.
        Dim Ret As ArrayList = Config.Serialisation.MySerialiseur.GetMembres(Me.GetType())
        For Each champ As System.Reflection.FieldInfo In Ret
            Try
                champ.SetValue(Me, info.GetValue(champ.Name, champ.FieldType))
            Catch ex As Exception
            End Try
        Next

    End Sub

    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' routine de sérialisation
        MyBase.GetObjectData(info, context)

        Dim Ret As ArrayList = Config.Serialisation.MySerialiseur.GetMembres(Me.GetType())
        For Each champ As System.Reflection.FieldInfo In Ret
            ' Mirrors the constructor's loop by writing every listed field under its own name.
            info.AddValue(champ.Name, champ.GetValue(Me))
        Next
    End Sub

#End Region

#Region "Methodes Surchargées"
    Public Overrides Function Clone() As Object
        Dim Cloned As New MyOutilArrierePlan

        Cloned.IOFond = IOFond
        ' mBack is copied through its own Clone. Fils and Peres below are ArrayList.Clone shallow
        ' copies, so the copy holds the same link entries.
        Cloned.mBack = CType(Me.mBack.Clone, Carte.Base.Divers.MyCadreBackground)

#Region "Core"
        Cloned.Oc = Me.Parent
        ' The copy keeps the original's Cle.
        Cloned.Cle = Me.Cle
        Cloned.Fils = CType(Fils.Clone(), System.Collections.ArrayList)
        Cloned.Peres = CType(Peres.Clone(), System.Collections.ArrayList)
        Cloned.Label = Me.Label
        Cloned.DicoFond = CType(Me.DicoFond.Clone(), Projet.Dico.MyDicoFonds)
        Cloned.Position = Me.Position
        Cloned.TailleIcon = Me.TailleIcon
        Cloned.Opacite = Me.Opacite
        Cloned.Police = Me.Police
        Cloned.Groupe = Me.Groupe
        Cloned.IsCodeAlreadySent = Me.IsCodeAlreadySent
#End Region

        Return Cloned
    End Function
    Friend Overrides Function SetLienIN(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
        ' Only Discretisable tools are considered. Any other group falls past the If and returns
        ' the default False.
        If IO.Groupe = GroupeOutil.Discretisable Then
            ' le carte ne peut être relié qu'à un seul objet discrétisable
            If Not Parent.CleExiste(IOFond) Then
                ' si la demande de connection provient d'une cycle de sauvegarde
                ' je relie l'objet
                If Affecte Then
                    ' With Affecte True the key is stored. With False the call only answers
                    ' whether the link would be accepted.
                    IOFond = IO.Cle
                    MyBase.SetLienIN(IO, True)
                End If
                ' je retourne notifie que les objets sont reliés
                Return True
            Else
                ' je n'accepte pas la connexion si un objet est déjà relié
                Return False
            End If
        End If
    End Function

    Friend Overrides Function SetLienOUT(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
        ' This tool accepts no outgoing link.
        Return False
    End Function


    Friend Overrides Sub RemoveLienIn(ByVal IO As Interfaces.IOutil)
        If IO.Groupe = GroupeOutil.Discretisable Then
            ' The key is cleared only while the stored source still exists in Parent.
            If Parent.CleExiste(IOFond) Then
                MyBase.RemoveLienIn(IO)
                IOFond = ""
            End If
        End If

    End Sub

    Friend Overrides Sub RemoveLienOut(ByVal IO As Interfaces.IOutil)
        If IO.Groupe = GroupeOutil.Discretisable Then
            If Parent.CleExiste(IOFond) Then
                MyBase.RemoveLienOut(IO)
                IOFond = ""
            End If
        End If

    End Sub


    Public Overrides Function GetSyntaxe() As String Implements Interfaces.ISelectionnable.GetSyntaxe
        If IsValide() AndAlso Not IsCodeAlreadySent Then
            ' Returns the linked source's own code. Unlike GenereSyntaxe, this path reads
            ' IsCodeAlreadySent but never sets it.
            Return Me.GetIOFond.GetSyntaxe
        End If
        Return ""
    End Function
#End Region

End Class
End Namespace
