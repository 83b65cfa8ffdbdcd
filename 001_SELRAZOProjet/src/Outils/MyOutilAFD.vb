' Defines the AFD tool as a Jointurable node with no settings of its own: SetProprietes and
' CatchException do nothing, IsValide and HasSyntaxe return True, and GetSyntaxe returns an empty
' string. Link handling is left to MyOutilFactory. State is saved and restored through the same
' reflection loop over MySerialiseur.GetMembres that the other tools use, and Clone builds its
' copy from a fresh instance.
Imports SELRAZO.Config.Serialisation

Namespace Outils
    <Serializable()> _
    Public Class MyOutilAFD
        Inherits MyOutilFactory

#Region "création initialisation"
        Public Sub New()
            MyBase.New()
            Outil = TypeOutil.AFD
            Label = "AFD"
            FichierIcon = "AFD.bmp"
            Groupe = GroupeOutil.Jointurable
        End Sub

        Public Overrides Sub SetProprietes()

        End Sub

        Public Overrides Function GetSyntaxe() As String
            Return ""
        End Function

        Public Overrides Function HasSyntaxe() As Boolean
            Return True
        End Function

        Public Overrides Function IsValide() As Boolean
            Return True
        End Function

        Public Overrides Sub CatchException()

        End Sub

#End Region

#Region "Serialisation"

        ''' <summary>
        ''' Restores each field that MySerialiseur.GetMembres lists for the runtime type, after the
        ''' base has read its own data. If a field's entry is missing or cannot be converted, it is
        ''' skipped silently and keeps the value it had after construction.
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

        ''' <summary>
        ''' Writes the same GetMembres fields under their own names, so the keys match what the
        ''' deserialization constructor reads back.
        ''' </summary>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            Dim Membres As ArrayList = MySerialiseur.GetMembres(Me.GetType())
            For Each f As System.Reflection.FieldInfo In Membres
                info.AddValue(f.Name, f.GetValue(Me))
            Next
        End Sub

        ''' <summary>
        ''' The new instance's constructor sets the type, icon file and group, and Groupe and Label
        ''' are then overwritten from this instance. Fils and Peres are copied into new ArrayLists,
        ''' so adding or removing links on the copy leaves the original's lists untouched.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim o As New MyOutilAFD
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

#End Region

    End Class
End Namespace
