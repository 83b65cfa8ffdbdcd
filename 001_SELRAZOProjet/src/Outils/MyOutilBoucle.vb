' Emits the opening %For line of a loop in the generated script. Two input links are kept as keys,
' the first accepted input in IODebut and the second in IOFin, and the tool is valid only when
' both resolve through Parent. GetSyntaxe hands out the line only while IsCodeAlreadySent is
' False, setting it on the way. The loop variable and bounds come from fields that SetProprietes
' leaves untouched, and that serialization and Clone carry over.
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Projet.Interfaces

Namespace Outils

    <Serializable()> _
    Public Class MyOutilBoucle
        Inherits MyOutilFactory


#Region "Declarations"

        ' deux entrees IODebut et IOFin
        Public IODebut As String
        ''' <summary>
        ''' Both keys start as Nothing. SetLienIN fills IODebut first and IOFin second, and
        ''' RemoveLienIn sets the matching one back to Nothing so that slot can be filled again.
        ''' </summary>
        Public IOFin As String

        ''' <summary>
        ''' Loop bounds and variable name written into the %For line; none of the shown code changes
        ''' them after construction except deserialization.
        ''' </summary>
        Private debLoop As Integer = 1
        Private finLoop As Integer = 10
        Private LoopVariable As String = "i"

#End Region

#Region "Initialisation modification"

        Public Sub New()
            MyBase.New()
            Outil = TypeOutil.Boucle
            Label = "Boucle"
            FichierIcon = "Code.bmp"
            Groupe = GroupeOutil.Code
        End Sub

        Public Function GetIODebut() As IOutil
            Return Parent.Item(IODebut)
        End Function

        Public Function GetIOFin() As IOutil
            Return Parent.Item(IOFin)
        End Function

        Public Overrides Sub SetProprietes()

        End Sub

#End Region

#Region "Interface Syntaxe"

        Public Function GenereSyntaxe() As String
            If Me.IsValide Then
                ' With the defaults this builds '%For i = 1 %To 10 ;' followed by a carriage
                ' return and line feed.
                Dim lsyntaxe As String = "%For " + LoopVariable + " = " + debLoop.ToString + " %To " + finLoop.ToString + " ;" + Chr(13) + Chr(10)
                Return lsyntaxe
            Else
                Return ""
            End If
        End Function

        Public Overrides Function HasSyntaxe() As Boolean
            Return True
        End Function

        Public Overrides Function IsValide() As Boolean
            ' Both inputs must resolve to an existing tool in Parent; HasSyntaxe still returns
            ' True when this returns False.
            If Me.GetIODebut Is Nothing Or Me.GetIOFin Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Function

        Public Overrides Sub CatchException()
            ' The start input is checked before the end input, so when both are missing the
            ' message names the start.
            If Me.GetIODebut Is Nothing Then
                Throw New MyTransformerException("Aucun objet de début de boucle n'est spécifié", Me)
            End If
            If Me.GetIOFin Is Nothing Then
                Throw New MyTransformerException("Aucun objet de fin de boucle n'est spécifié", Me)
            End If
        End Sub

#End Region

#Region "Interface IJointurable"

        Public Overrides Function GetSyntaxe() As String
            If IsValide() Then
                ' The flag is set before generation, so later calls return empty text until it is
                ' cleared.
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

#End Region

#Region "Interface Linkable"

        Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
            ' Accepts inputs from the Discretisable, CarteItem, Jointurable and Selectionnable
            ' groups only. For example, after two accepted links a third returns False; once the
            ' start tool is removed, IODebut is Nothing and the next link goes there even though
            ' IOFin is set. With Affecte False nothing is stored.
            If IO.Groupe = GroupeOutil.Discretisable Or IO.Groupe = GroupeOutil.CarteItem Or IO.Groupe = GroupeOutil.Jointurable Or IO.Groupe = GroupeOutil.Selectionnable Then
                If Me.IODebut Is Nothing Then
                    If Affecte = True Then
                        IODebut = IO.Cle
                        MyBase.SetLienIN(IO, Affecte)
                    End If
                    Return True
                Else
                    If Me.IOFin Is Nothing Then
                        If Affecte = True Then
                            Me.IOFin = IO.Cle
                            MyBase.SetLienIN(IO, Affecte)
                        End If
                        Return True
                    Else
                        ' pas creer de lien
                        Return False
                    End If
                End If
            Else
                Return False
            End If
        End Function

        Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
            ' Any outgoing link is accepted, and RemoveLienOut keeps no state to clear.
            Return True
        End Function

        Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)
            ' The end slot is checked before the start slot. Clearing a slot needs both that its
            ' stored key still resolves and that it equals IO.Cle.
            If GetIOFin IsNot Nothing AndAlso IO.Cle = IOFin Then
                MyBase.RemoveLienIn(IO)
                IOFin = Nothing
            End If
            If GetIODebut IsNot Nothing AndAlso IO.Cle = IODebut Then
                MyBase.RemoveLienIn(IO)
                IODebut = Nothing
            End If
        End Sub

        Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)

        End Sub

#End Region

#Region "Serialisation"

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
        ''' Copies the loop bounds, variable name and both input keys with the base state, so the
        ''' copy points at the same start and end tools in Parent.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim o As New MyOutilBoucle
            o.debLoop = Me.debLoop
            o.finLoop = Me.finLoop
            o.LoopVariable = Me.LoopVariable
            o.IODebut = Me.IODebut
            o.IOFin = Me.IOFin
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
