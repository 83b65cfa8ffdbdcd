' Carries a block of script text typed by the user into the generated program. SetProprietes edits
' mSyntaxe through the Code form, GenereSyntaxe returns it, and GetSyntaxe hands it out only while
' IsCodeAlreadySent is False, setting the flag as it does. IsValide returns True. As an
' IJointurable it accepts a single Jointurable input, held directly as an object in IODonnees, and
' exposes that input's Variables. FichierSELRAZO names an output file built from mLibOut and
' mFicOut.
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Projet.Interfaces

Namespace Outils

    <Serializable()> _
    Public Class MyOutilCode
        Inherits MyOutilFactory
        Implements Selrazo.Projet.Interfaces.IJointurable


#Region "Variables"

        ' 1-2- l'input est un processus ou une variable de type SELRAZO
        Private IODonnees As Selrazo.Projet.Interfaces.IJointurable

        ' en sortie, un objet de type SELRAZO dont le nom est la concaténation des mLibOut mFicOut
        Private mLibOut As String = "WORK"
        ''' <summary>
        ''' With these defaults, FichierSELRAZO resolves the name "WORK._STATRES" with the ".selrazo"
        ''' extension.
        ''' </summary>
        Private mFicOut As String = "_STATRES"

        ''' <summary>
        ''' Stays Nothing until the Code form is first confirmed with OK; GenereSyntaxe returns it
        ''' unchanged, with no line ending added.
        ''' </summary>
        Private mSyntaxe As String
#End Region

#Region "Editeur"

        Public Sub New()
            MyBase.New()
            Outil = TypeOutil.Code
            Label = "Code"
            FichierIcon = "Code.bmp"
            Groupe = GroupeOutil.Jointurable
        End Sub

        Public Overrides Sub SetProprietes()
            ' The form opens with the current text. On OK the editor's text replaces mSyntaxe, on
            ' any other result it is kept, and the form is disposed in both cases.
            Dim cod As New Selrazo.Projet.Formes.Code(mSyntaxe)
            If cod.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                mSyntaxe = cod.Editeur.Text1.Text
            End If
            cod.Dispose()
        End Sub

#End Region

#Region "interface Syntaxe"


        Public Function GenereSyntaxe() As String
            If IsValide() = True Then
                Return mSyntaxe
            Else : Return ""
            End If
        End Function

        Public Overrides Function HasSyntaxe() As Boolean
            Return True
        End Function

        Public Overrides Function IsValide() As Boolean
            Return True
        End Function

#End Region

#Region "Property"

        ''' <summary>
        ''' The setter discards its value, so only mLibOut and mFicOut decide the file passed to
        ''' RenvoiFichier.
        ''' </summary>
        Public Property FichierSELRAZO() As String Implements IJointurable.FichierSELRAZO
            Get
                If IsValide() Then
                    Return Selrazo.Config.Fonctions.RenvoiFichier(mLibOut + "." + mFicOut, ".selrazo", False)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
            End Set
        End Property

#End Region

#Region "Interface IJointurable"

        ' Interface IJointurable
        Public Overrides Function GetSyntaxe() As String Implements IJointurable.GetSyntaxe
            ' Setting the flag before generating means a second call in the same pass returns
            ' empty text instead of repeating the user's code.
            If IsValide() Then
                If IsCodeAlreadySent = False Then
                    IsCodeAlreadySent = True
                    Return GenereSyntaxe()
                Else
                    Return ""
                End If
            Else
                Return ""
            End If
        End Function

        ' Variables
        Public Property Variables() As Parseur.MyVariables Implements Interfaces.IJointurable.Variables
            Get
                ' Returns a new empty MyVariables when no input is linked, so this getter yields
                ' Nothing only if the input's own Variables is Nothing.
                Dim v As New Parseur.MyVariables
                If IsValide() = True AndAlso Not IODonnees Is Nothing Then
                    v = IODonnees.Variables
                End If
                Return v
            End Get

            Set(ByVal Value As Parseur.MyVariables)
            End Set
        End Property

#End Region

#Region "Interface ILinkable"

        ''' <summary>
        ''' Créer un lien entre un outil appelant et cet outil IO
        ''' </summary>
        ''' <param name="IO"></param>
        ''' <returns>TRUE si le lien est créée</returns>
        ''' <remarks></remarks>
        Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
            ' Only one Jointurable input is kept, and the IOutil is stored as the object itself
            ' rather than as a key in Parent. With Affecte False the call only tests whether the
            ' slot is free.
            If IO.Groupe = Declarations.GroupeOutil.Jointurable Then
                If IODonnees Is Nothing Then
                    If Affecte = True Then
                        IODonnees = IO
                    End If
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function

        Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
            ' Every outgoing link is accepted; RemoveLienOut simply defers to the base.
            Return True
        End Function

        ''' <summary>
        ''' Supprime le lien entre un outil appelant et cet outil IN
        ''' </summary>
        ''' <param name="IO"></param>
        ''' <remarks></remarks>
        Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)
            ' Any Jointurable IO clears the input; its identity is not compared with IODonnees.
            If IO.Groupe = Declarations.GroupeOutil.Jointurable Then
                If Not IODonnees Is Nothing Then
                    MyBase.RemoveLienIn(IO)
                    IODonnees = Nothing
                End If
            End If
        End Sub

        Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)
            MyBase.RemoveLienOut(IO)
        End Sub

#End Region

#Region "Serialisation"

        ''' <summary>
        ''' Each field listed by GetMembres is restored by name; an entry that is missing or cannot
        ''' be converted is skipped and keeps its value after construction.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Dim Membres As ArrayList = MySerialiseur.GetMembres(Me.GetType())
            For Each f As System.Reflection.FieldInfo In Membres
                Try
                    f.SetValue(Me, info.GetValue(f.Name, f.FieldType))
                Catch ex As Exception

                End Try
            Next
        End Sub

        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            Dim Membres As ArrayList = MySerialiseur.GetMembres(Me.GetType())
            For Each f As System.Reflection.FieldInfo In Membres
                info.AddValue(f.Name, f.GetValue(Me))
            Next
        End Sub


        ''' <summary>
        ''' Only mSyntaxe and the base state are copied from this instance; mLibOut and mFicOut take
        ''' their initializer values in the new instance.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim o As New MyOutilCode
            o.mSyntaxe = Me.mSyntaxe
            o.Oc = Me.Parent
            o.Cle = Me.Cle
            o.Fils = CType(Me.Fils.Clone, ArrayList)
            o.Peres = CType(Me.Peres.Clone, ArrayList)
            o.Label = Me.Label
            o.DicoFond = CType(Me.DicoFond.Clone, Selrazo.Projet.Dico.MyDicoFonds)
            o.Position = Me.Position
            o.TailleIcon = Me.TailleIcon
            o.Opacite = Me.Opacite
            o.Police = Me.Police
            o.Groupe = Me.Groupe
            o.IsCodeAlreadySent = Me.IsCodeAlreadySent
            Return o
        End Function


        Public Overrides Sub CatchException()

        End Sub

#End Region
    End Class

End Namespace
