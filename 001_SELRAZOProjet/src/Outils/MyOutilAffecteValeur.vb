' Assigns a value to one variable of a linked fond. A single Discretisable input is accepted, and
' its key is kept in IOFond and resolved through Parent on every use. SetProprietes lets the user
' pick the variable and value from that input's Variables, and GenereSyntaxe writes one
' AffecterValeur statement. GetSyntaxe forwards the input's own syntax, but only GenereSyntaxe
' sets IsCodeAlreadySent, after which both return empty text, so the input's code must be
' requested before the statement. IsValide, HasSyntaxe and CatchException test the same three
' conditions.
Imports Selrazo.Carte.Couches
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Projet.Interfaces

Namespace Outils
    <Serializable()> _
    Public Class MyOutilAffecteValeur
        Inherits MyOutilFactory
        Implements Selrazo.Projet.Interfaces.ISelectionnable

#Region "Variables"


        ' Un seul liens est acceptable en entrée
        Private IOFond As String = ""

        ' in attribut une valeur à une variable

        Private mVar As String
        ''' <summary>
        ''' mVar is written bare into the statement and mValeur between double quotes; both change
        ''' only when the SetProprietes dialog ends with OK.
        ''' </summary>
        Private mValeur As String

#End Region


#Region "Création Initialisation paramétrage"

        Public Sub New()
            MyBase.New()
            Groupe = GroupeOutil.Selectionnable
            Outil = TypeOutil.AffecteValeur
            Label = "X = 2"
            FichierIcon = "ValeurSelection.mis"
        End Sub

        ''' <summary>
        ''' Callers check Parent.CleExiste(IOFond) first; the item is used for its Variables and its
        ''' GetSyntaxe.
        ''' </summary>
        Private Function GetIOFond() As IDiscretisable
            Return Parent.Item(IOFond)
        End Function

        ''' <summary>
        ''' Does nothing unless the input key exists and has Variables. On any result other than OK,
        ''' the previous mVar and mValeur are kept, and the dialog is closed and disposed in every
        ''' case.
        ''' </summary>
        Public Overrides Sub SetProprietes()
            If Parent.CleExiste(IOFond) Then
                If Not GetIOFond.Variables Is Nothing Then
                    Dim mc As New Selrazo.Data.ValeurVariable(GetIOFond.Variables)
                    If mc.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        mVar = mc.mV.Nom
                        mValeur = mc.mV.Valeur
                    End If
                    mc.Close()
                    mc.Dispose()
                End If
            End If
        End Sub


#End Region

#Region "Interface Syntaxe "

        Public Function GenereSyntaxe() As String Implements ISelectionnable.GenereSyntaxe
            If Me.IsValide() Then
                ' Setting the flag before returning makes every later call return an empty string
                ' while the flag stays True, so the statement is emitted once.
                If IsCodeAlreadySent = False Then
                    IsCodeAlreadySent = True
                    Dim lIgne As String = ""
                    ' With mVar X and mValeur 2 this yields '  AffecterValeur Var = X Valeur = "2"
                    ' ;' followed by a carriage return and line feed.
                    lIgne &= "  AffecterValeur Var = " + mVar + " Valeur = """ + mValeur + """ ;" & Chr(13) & Chr(10)
                    Return lIgne
                Else
                    Return ""
                End If
            Else
                Return ""
            End If
        End Function

        Public Overrides Function HasSyntaxe() As Boolean
            If Me.IsValide Then
                Return True
            Else
                Return False
            End If
        End Function

        Public Overrides Function IsValide() As Boolean
            If Parent.CleExiste(IOFond) Then
                If Not GetIOFond.Variables Is Nothing Then
                    ' An unset mVar is Nothing, which VB string comparison treats as equal to "",
                    ' so a tool whose dialog was never confirmed counts as invalid.
                    If mVar <> "" Then
                        Return True
                    End If
                End If
            End If
            Return False
        End Function


#End Region


#Region "Interface ISelectionnable"

        ' Interface ISelectionnable
        Public Overrides Function GetSyntaxe() As String Implements ISelectionnable.GetSyntaxe
            If Me.IsValide() Then
                If Not IsCodeAlreadySent Then
                    ' Returns the input's syntax without touching IsCodeAlreadySent; the flag is
                    ' left for GenereSyntaxe to set.
                    Return GetIOFond.GetSyntaxe
                Else : Return ""
                End If
            Else
                Return ""
            End If
        End Function

#End Region

#Region "Interface MyLinkableCode"

        ''' <summary>
        ''' Créer un lien entre un outil appelant et cet outil
        ''' </summary>
        ''' <param name="IO"></param>
        ''' <returns>TRUE si le lien est créée</returns>
        ''' <remarks></remarks>
        Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
            ' Only Discretisable tools can feed this tool, and only while no existing key is
            ' stored. With Affecte False the call only reports whether the link would be accepted
            ' and changes nothing.
            If IO.Groupe = GroupeOutil.Discretisable Then

                If Parent.CleExiste(IOFond) = False Then
                    If Affecte = True Then
                        IOFond = IO.Cle
                        Call MyBase.SetLienIN(IO, True)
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
            ' No tool can be linked downstream of this one.
            Return False
        End Function

        ''' <summary>
        ''' Supprime le lien entre un outil IO et cet outil IN
        ''' </summary>
        ''' <param name="IO"></param>
        ''' <remarks></remarks>
        Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)
            ' The key of IO is not compared with IOFond: any Discretisable tool clears the link as
            ' long as the stored key still exists in Parent.
            If IO.Groupe = GroupeOutil.Discretisable Then
                If Parent.CleExiste(IOFond) = True Then
                    MyBase.RemoveLienIn(IO)
                    IOFond = ""
                End If
            End If
        End Sub

        Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)
            If IO.Groupe = GroupeOutil.Discretisable Then
                If Parent.CleExiste(IOFond) = True Then
                    MyBase.RemoveLienOut(IO)
                    IOFond = ""
                End If
            End If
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
        ''' Copies the input key and the chosen variable and value along with the base state, so the
        ''' copy refers to the same input in Parent.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim o As New MyOutilAffecteValeur

            o.IOFond = Me.IOFond
            o.mVar = Me.mVar
            o.mValeur = Me.mValeur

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
            ' Checks run in the same order as IsValide, so GetIOFond is reached only once the key
            ' is known to exist; the first failing condition becomes the MyTransformerException
            ' message.
            If Parent.CleExiste(IOFond) = False Then
                Throw New MyTransformerException("Aucun fond de carte n'est relié à l'objet.", Me)
            End If
            If GetIOFond.Variables Is Nothing Then
                Throw New MyTransformerException("Les propriétés de la source de données ne sont pas définies.", Me)
            End If
            If mVar = "" Then
                Throw New MyTransformerException("La variable pour affecter une valuer n'est pas définie.", Me)
            End If
        End Sub

#End Region

    End Class
End Namespace
