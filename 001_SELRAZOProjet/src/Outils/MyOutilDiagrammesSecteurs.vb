' Diagram tool node that turns variables chosen from a linked background's active fond into
' "SetSecteurs" script lines, optionally followed by a linked legend's syntax. Its two input slots
' hold keys resolved through Parent, and SetLienIN fills each slot once, while output links are
' always refused. The order of use is: link a background, run SetProprietes to set Vars, then call
' GetSyntaxe before GenereSyntaxe, because GenereSyntaxe raises the IsCodeAlreadySent flag that
' both methods test. CatchException names the first missing requirement in the same order that
' IsValide checks them.
Imports Selrazo.Projet.Interfaces
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config


Namespace Outils


    <Serializable()> _
    Public Class MyOutilDiagrammesSecteurs : Inherits MyOutilFactory : Implements ISelectionnable, IDiagramme

        ''' <summary>
        ''' Nothing until the dialog is accepted; IsValide, GenereSyntaxe and CatchException all
        ''' depend on it.
        ''' </summary>
        Private Vars As MyVariables

        ''' <summary>
        ''' Two backgrounds with vertical gradients: Col1 is set to violet on mBack, while on mBack2
        ''' it is Col2 that is set to green-yellow; Clone copies both.
        ''' </summary>
        Private mBack As New MyBackground
        Dim mBack2 As New MyBackground

        Public Sub New()
            Outil = TypeOutil.Secteurs
            Me.Label = "Secteurs"
            Groupe = GroupeOutil.Selectionnable
            Me.FichierIcon = "Camembert.mis"
            mBack.Interieur.Col1 = Color.Violet
            mBack.Interieur.IsDegrade = True
            mBack.Interieur.BackDegrade = IInterieur.TypeDegrade.Vertical

            mBack2.Interieur.Col2 = Color.GreenYellow
            mBack2.Interieur.IsDegrade = True
            mBack2.Interieur.BackDegrade = IInterieur.TypeDegrade.Vertical

        End Sub

        ''' <summary>
        ''' Keys of the linked background and legend within Parent, reset to an empty string by the
        ''' Remove methods.
        ''' </summary>
        Dim IOFond As String
        Dim IOLegendeDiag As String

        Private Function GetIOFond() As IDiscretisable
            Return Me.Parent.item(IOFond)
        End Function

        Private Function GetIOLegendeDiag() As ILegendeDiagramme
            Return Me.Parent.item(IOLegendeDiag)
        End Function

        ''' <summary>
        ''' Runs only when a background is linked and its active fond has variables; the dialog
        ''' edits a new MyVariables filled by AddImport.
        ''' </summary>
        Public Overrides Sub SetProprietes()
            If Parent.CleExiste(IOFond) AndAlso GetIOFond.DicoFond.ActiveFond IsNot Nothing AndAlso GetIOFond.DicoFond.ActiveFond.Variables IsNot Nothing Then
                Dim varsFond As New MyVariables
                varsFond.AddImport(GetIOFond.DicoFond.ActiveFond.Variables)
                Dim frm As New Formes.Diagramme(varsFond)


                ' Vars changes only on OK, taking GetVarsSupPotentielles of the dialog's list;
                ' cancelling keeps the earlier Vars.
                If frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    Me.Vars = frm.Vars.GetVarsSupPotentielles
                End If
            End If


        End Sub

        ''' <summary>
        ''' Produces text at most once per flag reset: for each variable, "  SetSecteurs " plus its
        ''' GetSyntaxeCOUCHEMSH and " ;" on its own line, then the legend's syntax if linked.
        ''' </summary>
        Public Function GenereSyntaxe() As String Implements ISelectionnable.GenereSyntaxe
            If IsValide AndAlso Not Me.IsCodeAlreadySent Then
                ' Raising the flag before building makes a repeated call return "" and also
                ' silences GetSyntaxe.
                Me.IsCodeAlreadySent = True
                Dim str As String = ""
                ' Example: Count = 1 gives i = 0 only, so there is one line; Count = 0 gives no
                ' line, and the result is the legend text or "".
                For i As Integer = 0 To Vars.Count - 1
                    Dim v As MyVariable = Vars(i)
                    str &= "  SetSecteurs " & v.GetSyntaxeCOUCHEMSH & " ;" & vbNewLine

                Next

                If Parent.CleExiste(IOLegendeDiag) Then
                    str &= GetIOLegendeDiag.GetSyntaxe
                End If

                Return str
            End If
            Return ""
        End Function

        ''' <summary>
        ''' True exactly when IsValide is True, even if the code has already been sent.
        ''' </summary>
        Public Overrides Function HasSyntaxe() As Boolean
            If Me.IsValide Then
                Return True
            End If
            Return False

        End Function

        ''' <summary>
        ''' Legend not required; an empty Vars is accepted.
        ''' </summary>
        Public Overrides Function IsValide() As Boolean
            If Parent.CleExiste(IOFond) AndAlso GetIOFond.DicoFond.ActiveFond IsNot Nothing AndAlso Me.Vars IsNot Nothing Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Raises the message for the first unmet condition, checked in IsValide's order; it does
        ''' nothing for a valid tool.
        ''' </summary>
        Public Overrides Sub CatchException()
            If Not Parent.CleExiste(IOFond) Then
                Throw New MyTransformerException("Aucun fond de carte n'est relié à l'objet", Me)
            ElseIf GetIOFond.DicoFond.ActiveFond Is Nothing Then
                Throw New MyTransformerException("Aucun fond de carte actif n'est relié à l'objet", Me)
            ElseIf Me.Vars Is Nothing Then

                Throw New MyTransformerException("Aucune variable n'est présente dans le fond de carte utilisé comme source de données", Me)

            End If

        End Sub

        ''' <summary>
        ''' Each slot accepts one tool of the matching group while it is empty; a second background
        ''' or legend, or any other group, gets False. Affecte False only asks, without changing
        ''' state.
        ''' </summary>
        Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
            If IO.Groupe = GroupeOutil.Discretisable AndAlso Not Parent.CleExiste(IOFond) Then
                If Affecte Then
                    Me.IOFond = IO.Cle
                    MyBase.SetLienIN(IO, True)
                End If
                Return True
            ElseIf IO.Groupe = GroupeOutil.LegendeDiagramme AndAlso Not Parent.CleExiste(IOLegendeDiag) Then
                If Affecte Then
                    Me.IOLegendeDiag = IO.Cle
                    MyBase.SetLienIN(IO, True)
                End If
                Return True

            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' No output link is ever accepted.
        ''' </summary>
        Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' The tests look at the IO's group and at the stored key's existence, not at IO.Cle, and
        ''' the two are independent.
        ''' </summary>
        Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)
            If IO.Groupe = GroupeOutil.Discretisable AndAlso Parent.CleExiste(IOFond) Then
                MyBase.RemoveLienIn(IO)
                Me.IOFond = ""
            End If
            If IO.Groupe = GroupeOutil.LegendeDiagramme AndAlso Parent.CleExiste(IOLegendeDiag) Then
                MyBase.RemoveLienIn(IO)
                Me.IOLegendeDiag = ""
            End If

        End Sub
        ''' <summary>
        ''' Same as RemoveLienIn, but it removes the base output link.
        ''' </summary>
        Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)
            If IO.Groupe = GroupeOutil.Discretisable AndAlso Parent.CleExiste(IOFond) Then
                MyBase.RemoveLienOut(IO)
                Me.IOFond = ""
            End If
            If IO.Groupe = GroupeOutil.LegendeDiagramme AndAlso Parent.CleExiste(IOLegendeDiag) Then
                MyBase.RemoveLienOut(IO)
                Me.IOLegendeDiag = ""
            End If
        End Sub

        ''' <summary>
        ''' Returns the background's own syntax under the same guard as GenereSyntaxe, without
        ''' setting the flag, so it must run first.
        ''' </summary>
        Public Overrides Function GetSyntaxe() As String Implements ISelectionnable.GetSyntaxe
            If IsValide AndAlso Not Me.IsCodeAlreadySent Then
                Return GetIOFond().GetSyntaxe
            End If
            Return ""
        End Function

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                    ByVal context As System.Runtime.Serialization.StreamingContext)
            ' After the base is restored, each member from GetMembres is set from info by name; a
            ' failure on one field is ignored and that field keeps its initializer's value.
            MyBase.New(info, context)

            ' Get serializable members
            Dim members As ArrayList
            ' Tout sauf volatile
            members = Selrazo.Config.Serialisation.MySerialiseur.GetMembres(Me.GetType)

            For Each member As System.Reflection.FieldInfo In members
                Try
                    member.SetValue(Me, info.GetValue(member.Name, member.FieldType))
                Catch ex As Exception
                End Try
            Next

        End Sub


        ''' <summary>
        ''' Stores each GetMembres field under its name after the base data; it must list the same
        ''' names the constructor reads.
        ''' </summary>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                                           ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            ' Get serializable members
            Dim members As ArrayList
            ' Tout sauf volatile
            members = Selrazo.Config.Serialisation.MySerialiseur.GetMembres(Me.GetType)
            ' Serialize it
            For Each member As System.Reflection.FieldInfo In members
                info.AddValue(member.Name, member.GetValue(Me))
            Next
        End Sub

        ''' <summary>
        ''' Built through the public constructor, so Outil, FichierIcon and Groupe start at their
        ''' defaults before being overwritten or kept.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim n As New MyOutilDiagrammesSecteurs
            If Me.Vars IsNot Nothing Then n.Vars = Me.Vars.Clone

            n.IOFond = Me.IOFond
            n.IOLegendeDiag = Me.IOLegendeDiag
            n.mBack = Me.mBack.Clone
            n.mBack2 = Me.mBack2.Clone

            ' The clone shares this tool's Parent and Cle and copies the link keys, so it resolves
            ' the same inputs.
            n.Oc = Me.Parent
            n.Cle = Me.Cle
            n.Fils = Me.Fils.Clone
            n.Peres = Me.Peres.Clone
            n.Label = Me.Label
            n.DicoFond = Me.DicoFond.Clone
            n.Position = Me.Position
            n.TailleIcon = Me.TailleIcon
            n.Opacite = Me.Opacite

            n.Police = Me.Police

            n.Groupe = Me.Groupe

            ' A clone taken after GenereSyntaxe inherits the raised flag, and its syntax methods
            ' then return "".
            n.IsCodeAlreadySent = Me.IsCodeAlreadySent
            Return n
        End Function

    End Class

End Namespace
