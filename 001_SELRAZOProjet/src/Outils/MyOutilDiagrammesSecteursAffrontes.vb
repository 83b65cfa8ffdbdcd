' Defines a diagram tool that writes SetSecteursAffrontes commands for variables picked from a
' linked background source, with an optional linked diagram legend. SetProprietes copies the
' active background's variables into the Diagramme form and keeps the returned selection in Vars.
' IsValide then needs the source, its active background and Vars. GetSyntaxe returns only the
' source's code, while GenereSyntaxe emits this tool's lines plus the legend's code and sets
' IsCodeAlreadySent, after which both return empty. The tool takes inputs but refuses any output
' link.
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Projet.Interfaces
Imports System.Windows.Forms
Imports Selrazo.Config
Namespace Outils
    <Serializable()> Public Class MyOutilDiagrammesSecteursAffrontes : Inherits MyOutilFactory : Implements ISelectionnable, IDiagramme
        ''' <summary>
        ''' Variables chosen in the dialog; the field is Nothing until the dialog is accepted, and
        ''' until then IsValide fails.
        ''' </summary>
        Dim Vars As Selrazo.Carte.Base.Variables.MyVariables
        Dim mBack As New MyBackground
        Dim mBack2 As New MyBackground
        ''' <summary>
        ''' Keys in Parent of the linked background source and legend tools; each use checks
        ''' Parent.CleExiste, so an empty key means no link.
        ''' </summary>
        Dim IOFond As String
        Dim IOLegendeDiag As String
        Public Sub New()
            Outil = Declarations.TypeOutil.SecteursAffrontes
            Label = "Secteurs" & vbCrLf & "Affrontés"
            Groupe = Declarations.GroupeOutil.Selectionnable
            FichierIcon = "SecteursAffrontes.mis"

            ' Two vertical gradient fills, the first starting from indigo and the second ending on
            ' lavender blush; Clone copies both.
            mBack.Interieur.Col1 = Color.Indigo
            mBack.Interieur.IsDegrade = True
            mBack.Interieur.BackDegrade = IInterieur.TypeDegrade.vertical
            mBack2.Interieur.Col2 = Color.LavenderBlush
            mBack2.Interieur.IsDegrade = True
            mBack2.Interieur.BackDegrade = IInterieur.TypeDegrade.vertical
        End Sub
        Private Function GetIOFond() As IDiscretisable
            Return Parent.Item(IOFond)
        End Function
        Private Function GetIOLegendeDiag() As ILegendeDiagramme
            Return Parent.Item(IOLegendeDiag)
        End Function

#Region "Dialogue avec l'utilisateur pour définir les variables"
        Public Overrides Sub SetProprietes()
            'Si pas Parent alors pas d'objet fond de carte, alors on ouvre pas la fenetre et pas de propriété à définir 
            If Not Parent.CleExiste(IOFond) Then
                Exit Sub
            End If
            'S'il existe, on regarde si le fond actif existe
            If GetIOFond.DicoFond.ActiveFond Is Nothing Then
                Exit Sub
            End If
            'S'il existe, on regarde si la variable Variables est bien définie
            If GetIOFond.DicoFond.ActiveFond.Variables Is Nothing Then
                Exit Sub
            End If
            'Alors on crée une copie de ces variables.
            'Attention : Les variables sont celles du MyObjet et non celles de la carte
            Dim Vars As New Carte.Base.Variables.MyVariables
            Vars.AddImport(GetIOFond.DicoFond.ActiveFond.Variables)
            Dim Dial As New Formes.Diagramme(Vars)
            If Dial.ShowDialog() = DialogResult.OK Then
                ' Me is needed because the local Vars hides the field. On OK only the variables
                ' from GetVarsSupPotentielles are kept, and cancelling leaves the earlier
                ' selection.
                Me.Vars = Dial.Vars.GetVarsSupPotentielles
            End If
        End Sub
#End Region

#Region "Méthodes dédiées à la création du code coucheMSH"

        ''' <summary>
        ''' Writes one command per selected variable, so two variables give two "
        ''' SetSecteursAffrontes ... ;" lines, followed by the legend's code when a legend is
        ''' linked. The flag is set first, so later calls return an empty string while it stays set.
        ''' </summary>
        Public Function GenereSyntaxe() As String Implements ISelectionnable.GenereSyntaxe
            If IsValide() Then
                If Not IsCodeAlreadySent Then
                    IsCodeAlreadySent = True
                    Dim DefinitSyntaxe As String = ""
                    Dim i As Integer
                    Dim mVar As Carte.Base.Variables.MyVariable
                    For i = 0 To Vars.Count - 1
                        mVar = Vars.Item(i)
                        DefinitSyntaxe += "  SetSecteursAffrontes " & mVar.GetSyntaxeCOUCHEMSH & " ;" + vbCrLf
                    Next
                    If Parent.CleExiste(IOLegendeDiag) Then
                        DefinitSyntaxe += GetIOLegendeDiag.GetSyntaxe
                    End If
                    Return DefinitSyntaxe
                End If
            End If
            Return ""
        End Function
        Public Overrides Function HasSyntaxe() As Boolean
            If IsValide() Then
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' A selection that was accepted but is empty still passes, and GenereSyntaxe then writes
        ''' only the legend part.
        ''' </summary>
        Public Overrides Function IsValide() As Boolean
            If Not Parent.CleExiste(IOFond) Then
                Return False
            End If
            If GetIOFond.DicoFond.ActiveFond Is Nothing Then
                Return False
            End If
            If Vars Is Nothing Then Return False
            Return True
        End Function
        ''' <summary>
        ''' Mirrors IsValide's checks in the same order and raises the matching message for the
        ''' first one that fails.
        ''' </summary>
        Public Overrides Sub CatchException()
            If Not Parent.CleExiste(IOFond) Then
                Throw New MyTransformerException("Aucun fond de carte n'est relié à l'objet", Me)
            End If
            If GetIOFond.DicoFond.ActiveFond Is Nothing Then
                Throw New MyTransformerException("Aucun fond de carte actif n'est relié à l'objet", Me)
            End If
            If Vars Is Nothing Then
                Throw New MyTransformerException("Aucune variable n'est présente dans le fond de carte utilisé comme source de données", Me)
            End If
        End Sub
#End Region

#Region "IO"
        ''' <summary>
        ''' A Discretisable tool becomes the source and a LegendeDiagramme tool the legend, each
        ''' only while that slot is empty; Affecte False just tests. Any other input, or a filled
        ''' slot, ends without Return and gives False.
        ''' </summary>
        Friend Overrides Function SetLienIN(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
            If IO.Groupe = Declarations.GroupeOutil.Discretisable Then
                If Not Parent.CleExiste(IOFond) Then
                    If Affecte Then
                        IOFond = IO.Cle
                        MyBase.SetLienIN(IO, True)
                    End If
                    Return True
                End If
            End If
            If IO.Groupe = Declarations.GroupeOutil.LegendeDiagramme Then
                If Not Parent.CleExiste(IOLegendeDiag) Then
                    If Affecte Then
                        IOLegendeDiag = IO.Cle
                        MyBase.SetLienIN(IO, True)
                    End If
                    Return True
                End If
            End If
        End Function
        ''' <summary>
        ''' This tool ends a chain: no output link is accepted.
        ''' </summary>
        Friend Overrides Function SetLienOUT(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' When the slot for the tool's group is linked, the base link is removed and the key is
        ''' cleared without comparing it with IO.Cle. An empty slot leaves everything unchanged.
        ''' </summary>
        Friend Overrides Sub RemoveLienIn(ByVal IO As Interfaces.IOutil)
            If IO.Groupe = Declarations.GroupeOutil.Discretisable Then
                If Not Parent.CleExiste(IOFond) Then
                    Exit Sub
                End If
                MyBase.RemoveLienIn(IO)
                IOFond = ""
            End If
            If IO.Groupe = Declarations.GroupeOutil.LegendeDiagramme Then
                If Not Parent.CleExiste(IOLegendeDiag) Then
                    Exit Sub
                End If
                MyBase.RemoveLienIn(IO)
                IOLegendeDiag = ""
            End If
        End Sub
        ''' <summary>
        ''' Handles the slots the same way as RemoveLienIn, but uses the base output removal.
        ''' </summary>
        Friend Overrides Sub RemoveLienOut(ByVal IO As Interfaces.IOutil)
            If IO.Groupe = Declarations.GroupeOutil.Discretisable Then
                If Not Parent.CleExiste(IOFond) Then
                    Exit Sub
                End If
                MyBase.RemoveLienOut(IO)
                IOFond = ""
            End If
            If IO.Groupe = Declarations.GroupeOutil.LegendeDiagramme Then
                If Not Parent.CleExiste(IOLegendeDiag) Then
                    Exit Sub
                End If
                MyBase.RemoveLienOut(IO)
                IOLegendeDiag = ""
            End If
        End Sub


#End Region

        ''' <summary>
        ''' Returns the source's code rather than this tool's and leaves IsCodeAlreadySent
        ''' untouched. Once GenereSyntaxe has set the flag, it returns an empty string, so call it
        ''' first to get the source's code.
        ''' </summary>
        Public Overrides Function GetSyntaxe() As System.String Implements ISelectionnable.GetSyntaxe
            If IsValide() Then
                If Not IsCodeAlreadySent Then
                    Return GetIOFond.GetSyntaxe
                End If
            End If
            Return ""
        End Function

#Region "Serialisation"
        ''' <summary>
        ''' Restores each field listed by MySerialiseur.GetMembres; an entry that is missing or
        ''' cannot be read is skipped, leaving the constructor's value.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)

            Dim TypeDeOutil As Type = Me.GetType
            Dim ListeDesMembres As ArrayList = Config.Serialisation.MySerialiseur.GetMembres(TypeDeOutil)
            Dim mField As System.Reflection.FieldInfo
            For Each mField In ListeDesMembres
                Try
                    mField.SetValue(Me, info.GetValue(mField.Name, mField.FieldType))
                Catch ex As Exception
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Stores the same field list under each field's name for the constructor above.
        ''' </summary>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)

            Dim TypeDeOutil As Type = Me.GetType
            Dim ListeDesMembres As ArrayList = Config.Serialisation.MySerialiseur.GetMembres(TypeDeOutil)
            Dim mField As System.Reflection.FieldInfo
            For Each mField In ListeDesMembres
                info.AddValue(mField.Name, mField.GetValue(Me))
            Next
        End Sub
        ''' <summary>
        ''' Copies the fields by hand, including the base state. Vars and both fills are cloned, the
        ''' keys and Parent are shared, Fils and Peres become new lists with the same entries,
        ''' DicoFond is cloned and IsCodeAlreadySent carries over.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim Objet As New MyOutilDiagrammesSecteursAffrontes

            If Vars IsNot Nothing Then
                Objet.Vars = DirectCast(Vars.Clone, Carte.Base.Variables.MyVariables)
            End If
            Objet.IOFond = IOFond
            Objet.IOLegendeDiag = IOLegendeDiag
            Objet.mBack = mBack.Clone
            Objet.mBack2 = mBack2.Clone

            Objet.Oc = Me.Parent
            Objet.Cle = Me.Cle
            Objet.Fils = DirectCast(Me.Fils.Clone, ArrayList)
            Objet.Peres = DirectCast(Me.Peres.Clone, ArrayList)
            Objet.Label = Me.Label
            Objet.DicoFond = DirectCast(Me.DicoFond.Clone, Dico.MyDicoFonds)
            Objet.Position = Me.Position
            Objet.TailleIcon = Me.TailleIcon
            Objet.Opacite = Me.Opacite
            Objet.Police = Me.Police
            Objet.Groupe = Me.Groupe
            Objet.IsCodeAlreadySent = Me.IsCodeAlreadySent

            Return Objet

        End Function

#End Region

    End Class
End Namespace
