' Builds a SetRayonCercles script statement that sizes circles from one variable of the linked
' discretisable background. The background is referenced by its key IOFond in Parent, set through
' SetLienIN and cleared through the RemoveLien methods. SetProprietes needs that link and the
' background's Variables to offer a choice, and it stores the chosen name upper-cased in mVar.
' GenereSyntaxe writes only once per pass, guarded by IsCodeAlreadySent, so GetSyntaxe must be
' called first to get the background's syntax.
Imports Selrazo.Projet.Dico
Imports Selrazo.Projet.Formes
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Carte
Imports System.Xml.Serialization
Imports Selrazo.Windows.Forms

Namespace Outils

    <Serializable()> _
    Public Class MyOutilRayonCercles
        Inherits MyOutilFactory
        Implements Interfaces.ISelectionnable
#Region "Déclarations"
        ''' <summary>
        ''' Name of the variable that drives the radii. It is Nothing until a name is chosen, and
        ''' &amp; turns Nothing into an empty string in the generated Var.
        ''' </summary>
        Private mVar As String
        Private IOFond As String = ""

#End Region
#Region "Constructeur"
        Public Sub New()
            MyBase.New()
            Outil = TypeOutil.RayonCercles
            Label = "Rayons"
            FichierIcon = "Disques.mis"
            Groupe = GroupeOutil.Selectionnable
        End Sub
#End Region
#Region "Propriétés privées"
        Private Function GetIOFond() As Interfaces.IDiscretisable
            Return CType(Parent.Item(IOFond), Interfaces.IDiscretisable)
        End Function
#End Region
#Region "Méthodes publiques"

        Public Overloads Overrides Sub SetProprietes()
            ' Without a linked background that has Variables, no dialog is shown and mVar is left
            ' as it was.
            If Parent.CleExiste(IOFond) AndAlso GetIOFond.Variables IsNot Nothing Then

                Dim f_P As New ChoixRayonCercles(mVar, GetIOFond.Variables)
                ' Only OK updates mVar. The typed text is upper-cased, so 'pop' is stored as
                ' 'POP'.
                If f_P.ShowDialog = DialogResult.OK Then mVar = f_P.VPoids.Text.ToUpper
                ' The form is closed and disposed whatever the dialog result was.
                f_P.Close()
                f_P.Dispose()
            End If

        End Sub

        Public Function GenereSyntaxe() As String Implements Interfaces.ISelectionnable.GenereSyntaxe
            ' The flag is set before building, so later calls in the pass return an empty string.
            If IsValide AndAlso IsCodeAlreadySent = False Then
                IsCodeAlreadySent = True
                Dim Code As String = ""
                ' With mVar 'POP' this produces two spaces, then SetRayonCercles Var = 'POP' ; and
                ' CR LF.
                Code &= "  SetRayonCercles Var = '" & mVar & "' ;" & vbCrLf
                Return Code
            End If
            Return ""
        End Function

        Public Overrides Function HasSyntaxe() As Boolean
            ' Without a Return on the invalid path, the Boolean default False is returned.
            If IsValide Then Return True
        End Function

        Public Overrides Function IsValide() As Boolean
            ' Checks only the link and Variables; mVar is not examined here.
            If Parent.CleExiste(IOFond) AndAlso _
              GetIOFond.Variables IsNot Nothing Then
                Return True
            End If
            Return False
        End Function

        Public Overrides Sub CatchException()
            If Not Parent.CleExiste(IOFond) Then
                Throw New MyTransformerException("Aucun fond de carte n'est relié à l'objet.", Me)
            ElseIf GetIOFond.Variables Is Nothing Then
                Throw New MyTransformerException("Les propriétés de la source de données ne sont pas définies.", Me)
            ElseIf Not GetIOFond.Variables.VariableExiste(mVar) Then
                Throw New MyTransformerException("Les propriétés de l'objet ne sont pas définies.", Me)

            End If
        End Sub


#Region "Sérialisation"


        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            ' Each listed field is restored by name; any field whose read fails keeps its initial
            ' value.
            Dim membres As ArrayList = MySerialiseur.GetMembres(MyBase.GetType)
            For Each finfo As Reflection.FieldInfo In membres
                Try
                    finfo.SetValue(Me, info.GetValue(finfo.Name, finfo.FieldType))
                Catch ex As Exception

                End Try
            Next
        End Sub
        ' implémente l'interface System.Runtime.Serialization.ISerializable. 
        <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            ' Stores every listed field under its name so the protected constructor can find it.
            Dim membres As ArrayList = MySerialiseur.GetMembres(MyBase.GetType)
            For Each finfo As Reflection.FieldInfo In membres
                info.AddValue(finfo.Name, finfo.GetValue(Me))
            Next
        End Sub
#End Region
#Region "Liens"
        Friend Overrides Function SetLienIN(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
            ' Only a discretisable tool is accepted, and only while IOFond does not resolve.
            ' Affecte False tests the link without recording it.
            If IO.Groupe = GroupeOutil.Discretisable AndAlso Not Parent.CleExiste(IOFond) Then
                If Affecte Then
                    IOFond = IO.Cle
                    MyBase.SetLienIN(IO, True)
                End If
                Return True
            Else
                Return False
            End If
        End Function

        Friend Overrides Function SetLienOUT(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
            ' Outgoing links are never accepted by this tool.
            Return False
        End Function

        Friend Overrides Sub RemoveLienIn(ByVal IO As Interfaces.IOutil)
            ' Removes through the base class and then clears IOFond, but only for a discretisable
            ' tool while a background is linked.
            If IO.Groupe = GroupeOutil.Discretisable AndAlso Parent.CleExiste(IOFond) Then
                MyBase.RemoveLienIn(IO)
                IOFond = ""
            End If
        End Sub

        Friend Overrides Sub RemoveLienOut(ByVal IO As Interfaces.IOutil)
            If IO.Groupe = GroupeOutil.Discretisable AndAlso Parent.CleExiste(IOFond) Then
                MyBase.RemoveLienOut(IO)
                IOFond = ""
            End If
        End Sub
#End Region


        Public Overrides Function Clone() As Object
            ' Strings are copied directly; the lists are new instances holding the same elements,
            ' and the copy shares this Parent.
            Dim Outil As New MyOutilRayonCercles

            '-- Propriétés de MyOutilFactory --
            Outil.mVar = mVar
            Outil.IOFond = IOFond
            '-- Propriétés de MyIO --
            Outil.Oc = Parent
            Outil.Cle = Cle
            Outil.Fils = CType(Fils.Clone, ArrayList)
            Outil.Peres = CType(Peres.Clone, ArrayList)
            Outil.Label = Label
            Outil.DicoFond = CType(DicoFond.Clone, MyDicoFonds)
            Outil.Position = Position
            Outil.TailleIcon = TailleIcon
            Outil.Opacite = Opacite
            Outil.Police = Police
            Outil.Groupe = Groupe
            Outil.IsCodeAlreadySent = IsCodeAlreadySent

            Return Outil
        End Function

        ''' <summary>
        ''' Gives back the background's syntax only while valid and before GenereSyntaxe has set the
        ''' flag.
        ''' </summary>
        Public Overrides Function GetSyntaxe() As String Implements Interfaces.ISelectionnable.GetSyntaxe
            'Pour éviter une boucle infinie
            If IsValide AndAlso IsCodeAlreadySent = False Then
                Return GetIOFond.GetSyntaxe
            End If
            Return ""
        End Function

#End Region

    End Class
End Namespace
