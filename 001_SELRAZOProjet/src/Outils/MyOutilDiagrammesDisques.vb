' Diagram tool node that emits one "SetDisques" script line per variable chosen from the linked
' background's active fond, followed by the syntax of an optional linked legend. It accepts
' exactly two kinds of input link, one discretisable background and one diagram legend, stores
' them as keys in IOFond and IOLegendeDiag, and refuses every output link. SetProprietes must have
' filled Vars before IsValide, and so any syntax output, can succeed. GenereSyntaxe raises
' IsCodeAlreadySent, which also silences GetSyntaxe, so GetSyntaxe must run first to return the
' background's text.
Imports Selrazo.Projet.Interfaces
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config


Namespace Outils


    <Serializable()> _
    Public Class MyOutilDiagrammesDisques : Inherits MyOutilFactory : Implements ISelectionnable, IDiagramme

        ''' <summary>
        ''' Filled only by an accepted dialog in SetProprietes; Nothing means the tool is invalid
        ''' and CatchException throws its third message.
        ''' </summary>
        Private Vars As MyVariables
        ''' <summary>
        ''' Single background, set in the constructor to a violet vertical gradient and copied by
        ''' Clone.
        ''' </summary>
        Private mBack As New MyBackground


        Public Sub New()
            Outil = TypeOutil.Disques
            Me.Label = "Disques"
            Groupe = GroupeOutil.Selectionnable
            Me.FichierIcon = "Disques.mis"
            mBack.Interieur.Col1 = Color.Violet
            mBack.Interieur.IsDegrade = True
            mBack.Interieur.BackDegrade = IInterieur.TypeDegrade.Vertical

        End Sub

        ''' <summary>
        ''' Keys into Parent for the two linked inputs; they are reset to an empty string when the
        ''' link is removed.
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
        ''' Silent unless a background with an active fond carrying variables is linked; the dialog
        ''' receives a new container into which those variables are imported.
        ''' </summary>
        Public Overrides Sub SetProprietes()
            If Parent.CleExiste(IOFond) AndAlso GetIOFond.DicoFond.ActiveFond IsNot Nothing AndAlso GetIOFond.DicoFond.ActiveFond.Variables IsNot Nothing Then
                Dim varsFond As New MyVariables
                varsFond.AddImport(GetIOFond.DicoFond.ActiveFond.Variables)
                Using frm As New Formes.Diagramme(varsFond)


                ' Any result other than OK leaves the previous Vars in place.
                If frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    Me.Vars = frm.Vars.GetVarsSupPotentielles
                End If
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Example: three chosen variables and a linked legend give three "  SetDisques ... ;"
        ''' lines, each ending in vbNewLine, followed directly by the legend's GetSyntaxe text.
        ''' </summary>
        Public Function GenereSyntaxe() As String Implements ISelectionnable.GenereSyntaxe
            If IsValide AndAlso Not Me.IsCodeAlreadySent Then
                ' Set first, so a second call returns "" even though the tool is still valid;
                ' Clone copies this flag too.
                Me.IsCodeAlreadySent = True
                Dim str As String = ""
                For i As Integer = 0 To Vars.Count - 1
                    Dim v As MyVariable = Vars(i)
                    str &= "  SetDisques " & v.GetSyntaxeCOUCHEMSH & " ;" & vbNewLine

                Next

                ' The legend is appended only when its key still exists in Parent; otherwise the
                ' output is just the variable lines.
                If Parent.CleExiste(IOLegendeDiag) Then
                    str &= GetIOLegendeDiag.GetSyntaxe
                End If

                Return str
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Reflects IsValide only, not IsCodeAlreadySent, so it can be True while both syntax
        ''' methods return "".
        ''' </summary>
        Public Overrides Function HasSyntaxe() As Boolean
            If Me.IsValide Then
                Return True
            End If
            Return False

        End Function

        ''' <summary>
        ''' An empty but non-Nothing Vars counts as valid, and GenereSyntaxe then emits no
        ''' SetDisques line.
        ''' </summary>
        Public Overrides Function IsValide() As Boolean
            If Parent.CleExiste(IOFond) AndAlso GetIOFond.DicoFond.ActiveFond IsNot Nothing AndAlso Me.Vars IsNot Nothing Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Throws a MyTransformerException naming the first failed check, in IsValide's order: no
        ''' background, then no active fond, then no variables.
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
        ''' A key is stored and the base link is made only when Affecte is True; a False call just
        ''' reports whether the link would be accepted.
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
        ''' Returns False for every IO, so this tool cannot feed another one.
        ''' </summary>
        Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Both groups are checked separately; in each case the base link is removed before the
        ''' stored key is cleared.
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
        ''' Same pattern as RemoveLienIn, going through the base RemoveLienOut.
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
        ''' Returns the background tool's syntax only while valid and before GenereSyntaxe has
        ''' raised the flag.
        ''' </summary>
        Public Overrides Function GetSyntaxe() As String Implements ISelectionnable.GetSyntaxe
            If IsValide AndAlso Not Me.IsCodeAlreadySent Then
                Return GetIOFond().GetSyntaxe
            End If
            Return ""
        End Function

        ''' <summary>
        ''' The base restores its part first; then every member named by GetMembres is read back by
        ''' field name.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                     ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)

            ' Get serializable members
            Dim members As ArrayList
            ' Tout sauf volatile
            members = Selrazo.Config.Serialisation.MySerialiseur.GetMembres(Me.GetType)

            For Each member As System.Reflection.FieldInfo In members
                Try
                    ' Failures are swallowed per field, so one unreadable entry leaves that field
                    ' at its initialized value and does not stop the others.
                    member.SetValue(Me, info.GetValue(member.Name, member.FieldType))
                Catch ex As Exception
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Writes under field names, the same keys the deserialization constructor reads.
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
        ''' Outil and FichierIcon come from the default constructor, not from this instance; Vars is
        ''' cloned only when it exists, so a Nothing Vars stays Nothing.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim n As New MyOutilDiagrammesDisques
            If Me.Vars IsNot Nothing Then n.Vars = Me.Vars.Clone
            ' Keys are copied as strings, so the clone points at the same linked tools through
            ' Parent.
            n.IOFond = Me.IOFond
            n.IOLegendeDiag = Me.IOLegendeDiag
            n.mBack = Me.mBack.Clone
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

            n.IsCodeAlreadySent = Me.IsCodeAlreadySent
            Return n
        End Function

    End Class

End Namespace
