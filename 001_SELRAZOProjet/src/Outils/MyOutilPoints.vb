' Adds a point-marker layer to the generated script once the tool is tied to a discretisable
' map-background tool. The link is held only as the key IOFond into Parent. SetLienIN sets it,
' RemoveLienIn and RemoveLienOut clear it, and GetIOFond resolves it on demand. IsValide,
' CatchException, GetSyntaxe and GenereSyntaxe all need that key to resolve and the background to
' expose Variables. Output happens once per pass through IsCodeAlreadySent: GetSyntaxe must run
' before GenereSyntaxe, because GenereSyntaxe sets the flag and both then return an empty string.
Imports Selrazo.Projet.Dico
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Carte
Imports System.Xml.Serialization
Imports Selrazo.Windows.Forms
Imports Selrazo.Carte.Couches

Namespace Outils
    <Serializable()> _
    Public Class MyOutilPoints
        Inherits MyOutilFactory
        Implements Interfaces.ISelectionnable


#Region "Déclarations"
        ''' <summary>
        ''' Marker settings. SetProprietes edits them through mPuce and GenereSyntaxe writes their
        ''' layer syntax. Clone gives a copy the result of Puce.Clone, not this reference.
        ''' </summary>
        Private Puce As New MyPuce
        ''' <summary>
        ''' Key of the linked background inside Parent. SetLienIN writes it, the RemoveLien methods
        ''' reset it and GetIOFond resolves it.
        ''' </summary>
        Private IOFond As String = ""
        Friend Align As StringAlignment = StringAlignment.Center
        Friend ForeColor As Color = Color.Black
#End Region
#Region "Constructeur"
        Public Sub New()
            MyBase.New()
            Outil = TypeOutil.Points
            Label = "Points"
            FichierIcon = "Points.mis"
            Groupe = GroupeOutil.Selectionnable
        End Sub
#End Region
#Region "Propriétés privées"
        ''' <summary>
        ''' Looks the key up in Parent on every call and casts the result, so callers test
        ''' Parent.CleExiste(IOFond) first, as IsValide and CatchException do.
        ''' </summary>
        Private Function GetIOFond() As Interfaces.IDiscretisable
            Return CType(Parent.Item(IOFond), Interfaces.IDiscretisable)
        End Function
#End Region
#Region "Méthodes publiques"

        ''' <summary>
        ''' Editing is handed to the marker's own SetProprietes; nothing here depends on the
        ''' background link.
        ''' </summary>
        Public Overloads Overrides Sub SetProprietes()
            With Puce.mPuce
                .SetProprietes()
            End With
        End Sub

        Public Function GenereSyntaxe() As String Implements Interfaces.ISelectionnable.GenereSyntaxe
            ' The flag is set before the code is built, so a second call in the same pass returns
            ' an empty string and the layer is written once.
            If IsValide AndAlso IsCodeAlreadySent = False Then
                IsCodeAlreadySent = True
                Dim Code As String = ""

                With Puce
                    Code &= .GetSyntaxeCOUCHEMSH & vbCrLf
                End With
                Return Code
            End If
            Return ""
        End Function

        ''' <summary>
        ''' When IsValide is False the function ends without a Return and yields the Boolean
        ''' default, False.
        ''' </summary>
        Public Overrides Function HasSyntaxe() As Boolean
            If IsValide Then Return True
        End Function

        Public Overrides Function IsValide() As Boolean
            ' AndAlso keeps GetIOFond from running when the key is not in Parent, so Variables is
            ' only read on a resolved background.
            If Parent.CleExiste(IOFond) AndAlso _
                GetIOFond.Variables IsNot Nothing Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Tests the same two conditions as IsValide, in the same order, and throws a
        ''' MyTransformerException naming this tool for the first one that fails.
        ''' </summary>
        Public Overrides Sub CatchException()
            If Not Parent.CleExiste(IOFond) Then
                Throw New MyTransformerException("Aucun fond de carte n'est relié à l'objet.", Me)
            ElseIf GetIOFond.Variables Is Nothing Then
                Throw New MyTransformerException("Les propriétés de la source de données ne sont pas définies.", Me)
            End If
        End Sub


#Region "Sérialisation"


        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            ' GetType returns the runtime type even through MyBase. Each listed field is read back
            ' by its name and type, and a field that cannot be read is skipped and keeps its
            ' initial value.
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
            ' Writes each field from the same list under its own name, which is what the
            ' deserialising constructor reads back.
            Dim membres As ArrayList = MySerialiseur.GetMembres(MyBase.GetType)
            For Each finfo As Reflection.FieldInfo In membres
                info.AddValue(finfo.Name, finfo.GetValue(Me))
            Next
        End Sub
#End Region
#Region "Liens"
        Friend Overrides Function SetLienIN(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
            ' Accepts only a discretisable tool, and only while no background is linked. With
            ' Affecte False it just reports whether the link would be accepted, without storing
            ' anything.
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

        ''' <summary>
        ''' The tool takes no outgoing links, so every request is refused.
        ''' </summary>
        Friend Overrides Function SetLienOUT(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
            Return False
        End Function

        Friend Overrides Sub RemoveLienIn(ByVal IO As Interfaces.IOutil)
            ' The link is dropped only when a discretisable tool is passed and a background is
            ' currently linked. IOFond is cleared after the base call.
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
            ' State is copied field by field. Fils and Peres become new lists holding the same
            ' elements, and Oc is set to this Parent so the copy resolves IOFond in the same
            ' container.
            Dim Outil As New MyOutilPoints
            '-- Propriétés de MyOutilFactory --
            Outil.Puce = CType(Me.Puce.Clone, MyPuce)
            Outil.IOFond = Me.IOFond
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
        ''' Gives back the linked background's syntax only while this tool is valid and its own code
        ''' has not yet been sent.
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
