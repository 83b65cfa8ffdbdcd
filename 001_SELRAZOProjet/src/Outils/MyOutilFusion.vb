' Combines two incoming background tools into one node for the script generator. The first two
' Discretisable links fill two key slots, in order, and map-item links are collected in a list.
' GenereSyntaxe writes the syntax of both inputs followed by that of the map items. Every
' IDiscretisable property reads from the first input's active background, and every setter is
' ignored. Each of these paths is gated by IsValide.
#Region "Imports"
Imports System
Imports SELRAZO.Config.Serialisation
Imports System.Windows.Forms
Imports System.Runtime.Serialization
Imports System.Collections
Imports Selrazo.Projet.Interfaces
Imports Selrazo.Config
Imports Selrazo.Carte
Imports Selrazo.Parseur
Imports Selrazo.Data
Imports Selrazo.Editeur
#End Region

Namespace Outils

<Serializable()> Public Class MyOutilFusion
    Inherits MyOutilFactory
    Implements IDiscretisable

#Region "Déclarations"
    ''' <summary>
    ''' Keys of the two input tools; an empty key, or one that Parent no longer holds, means the
    ''' slot is free.
    ''' </summary>
    Private IOFond1 As String = ""
    Private IOFond2 As String = ""
    Private mArrayCarteItems As New ArrayList
    Public Overrides Property Cle() As String
        Get
            Return MyBase.Cle
        End Get
        Set(ByVal Value As String)
            MyBase.Cle = Value
        End Set
    End Property

    Public Property TableauCarteItems() As ArrayList Implements Interfaces.IDiscretisable.TableauCarteItems
        Get
            Return mArrayCarteItems
        End Get
        Set(ByVal Value As ArrayList)
            mArrayCarteItems = Value
        End Set
    End Property
#End Region

#Region "Méthodes supplémentaire"

    ''' <summary>
    ''' These helpers resolve the slot keys through Parent.Item; callers check IsValide or CleExiste
    ''' first.
    ''' </summary>
    Private Function GetIOFond1() As IDiscretisable
        Return Me.Parent.Item(IOFond1)
    End Function

    Private Function GetIOFond2() As IDiscretisable
        Return Me.Parent.Item(IOFond2)
    End Function
    Private Function GetIOCarteItem(ByVal Cle As String) As ICarteItem
        Return Me.Parent.Item(Cle)
    End Function

#End Region

#Region "Constructeur"
    Public Sub New()
        Outil = TypeOutil.Fusion
        Label = "Fusion"
        FichierIcon = "Fusion.mis"
        Groupe = GroupeOutil.Discretisable
    End Sub
#End Region

#Region "Méthode public"
    ''' <summary>
    ''' This tool has no dialog, so there is nothing to set.
    ''' </summary>
    Public Overrides Sub SetProprietes()

    End Sub

    Public Function GenereSyntaxe() As String
        If Me.IsValide Then
            Dim lstr As String = ""
            ' The inputs' GetSyntaxe returns "" once they have already emitted, so a background
            ' shared with other tools is written only once.
            lstr &= Me.GetIOFond1.GetSyntaxe
            lstr &= Me.GetIOFond2.GetSyntaxe
            Dim iii As Integer
            Dim ltmpcarte As ICarteItem
            For iii = 0 To Me.mArrayCarteItems.Count - 1
                ltmpcarte = Me.GetIOCarteItem(CType(Me.mArrayCarteItems.Item(iii), IOutil).Cle)
                lstr &= ltmpcarte.GetSyntaxe()
            Next
            Return lstr
        End If
        Return ""
    End Function

    Public Overrides Function HasSyntaxe() As Boolean
        If Me.IsValide Then
            Return True
        End If
        Return False
    End Function


    Public Overrides Function IsValide() As Boolean
        ' Both slots must resolve, and the first input must have an active background with a
        ' non-empty file; the second input's background is not examined here.
        If Me.Parent.CleExiste(IOFond1) AndAlso Me.Parent.CleExiste(IOFond2) AndAlso Me.GetIOFond1.DicoFond.ActiveFond IsNot Nothing AndAlso GetIOFond1.DicoFond.ActiveFond.FichierMSH <> "" Then Return True
        Return False
    End Function

    Public Overrides Sub CatchException()
        ' The checks run in the same order as IsValide, so the message reports the first condition
        ' that fails.
        If Me.Parent.CleExiste(IOFond1) = False Then Throw New MyTransformerException("2 fond de cartes (ou couche msh) doivent être reliées à l'objet.", Me)
        If Me.Parent.CleExiste(IOFond2) = False Then Throw New MyTransformerException("2 fond de cartes (ou couche msh) doivent être reliées à l'objet.", Me)
        If Me.GetIOFond1.DicoFond.ActiveFond Is Nothing Then Throw New MyTransformerException("Vérifiez les propriétés des sources de données.", Me)
        If Me.GetIOFond1.DicoFond.ActiveFond.FichierMSH = "" Then Throw New MyTransformerException("Vérifiez les propriétés des sources de données.", Me)
    End Sub

    ''' <summary>
    ''' The first Discretisable link fills slot 1 and the second fills slot 2; a third is refused
    ''' until a slot's key stops resolving. When Affecte is False, acceptance is only reported and
    ''' nothing is stored.
    ''' </summary>
    Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
        If IO.Groupe = GroupeOutil.Discretisable Then
            If Me.Parent.CleExiste(IOFond1) = False Then
                If Affecte = True Then
                    Me.IOFond1 = IO.Cle
                    MyBase.SetLienIN(IO, Affecte)
                End If
                Return True
            Else
                If Me.Parent.CleExiste(IOFond2) = False Then
                    If Affecte = True Then
                        Me.IOFond2 = IO.Cle
                        MyBase.SetLienIN(IO, Affecte)
                    End If
                    Return True
                End If
            End If
            Return False
        End If

        If IO.Groupe = GroupeOutil.CarteItem Then
            If Not Me.mArrayCarteItems.Contains(IO) Then
                If Affecte = True Then
                    mArrayCarteItems.Add(IO)
                    MyBase.SetLienIN(IO, Affecte)
                End If
                Return True
            End If
        End If
        Return False
    End Function


    ''' <summary>
    ''' Only Discretisable outputs are accepted, and nothing is recorded or passed to the base
    ''' class.
    ''' </summary>
    Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
        If IO.Groupe = GroupeOutil.Discretisable Then
            Return True
        End If
        Return False
    End Function
    Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)
        If IO.Groupe = GroupeOutil.Discretisable Then
            ' The removed tool is matched to a slot by key, checking slot 1 first; freeing slot 1
            ' leaves slot 2 in place, and the next new input refills slot 1.
            If Me.IOFond1 = IO.Cle Then
                MyBase.RemoveLienIn(IO)
                Me.IOFond1 = ""
            ElseIf Me.IOFond2 = IO.Cle Then
                MyBase.RemoveLienIn(IO)
                Me.IOFond2 = ""
            End If
        End If
        If IO.Groupe = GroupeOutil.CarteItem Then
            If Me.mArrayCarteItems.Contains(IO) Then
                MyBase.RemoveLienIn(IO)
                Me.mArrayCarteItems.Remove(IO)
            End If
        End If
    End Sub
    Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)
        If IO.Groupe = GroupeOutil.Discretisable Then
            If Me.IOFond1 = IO.Cle Then
                ' Mirrors RemoveLienIn, clearing the matching slot or map item for an outgoing
                ' link.
                MyBase.RemoveLienOut(IO)
                Me.IOFond1 = ""
            ElseIf Me.IOFond2 = IO.Cle Then
                MyBase.RemoveLienOut(IO)
                Me.IOFond2 = ""
            End If
        End If
        If IO.Groupe = GroupeOutil.CarteItem Then
            If Me.mArrayCarteItems.Contains(IO) Then
                MyBase.RemoveLienOut(IO)
                Me.mArrayCarteItems.Remove(IO)
            End If
        End If
    End Sub
#End Region

#Region "Sérialisation"

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' The base state is read first, then each field from MySerialiseur.GetMembres is read by
        ' name; a missing or unconvertible field keeps its initial value.
        MyBase.New(info, context)

        Dim ListField As ArrayList = MySerialiseur.GetMembres(Me.GetType)

        For Each lField As System.Reflection.FieldInfo In ListField
            Try
                lField.SetValue(Me, info.GetValue(lField.Name, lField.FieldType))
            Catch ex As Exception
            End Try
        Next

    End Sub

    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)

        ' Writes the same field list that the serialization constructor reads back.
        Dim ListField As ArrayList = MySerialiseur.GetMembres(Me.GetType)
        For Each lField As System.Reflection.FieldInfo In ListField
            info.AddValue(lField.Name, lField.GetValue(Me))
        Next

    End Sub

#End Region

#Region "Propriétés"


    Public Overrides Property DicoFond() As Dico.MyDicoFonds
        Get
            If Me.IsValide Then
                ' While the node is valid, each read copies the first input's active background
                ' into this tool's own dictionary, so downstream tools see the fused node as that
                ' background.
                MyBase.DicoFond.ActiveFond = Me.GetIOFond1.DicoFond.ActiveFond
            End If
            Return MyBase.DicoFond
        End Get
        Set(ByVal value As Dico.MyDicoFonds)
            MyBase.DicoFond = value
        End Set
    End Property

    Public Property FichierMSH() As String Implements Interfaces.IDiscretisable.FichierMSH
        Get
            If Me.IsValide Then
                ' The file is taken from the first input's active background, and the setter does
                ' nothing.
                Return Me.GetIOFond1.DicoFond.ActiveFond.FichierMSH
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)

        End Set
    End Property
    Public Overrides Function GetSyntaxe() As String Implements Interfaces.IDiscretisable.GetSyntaxe
        ' An invalid node returns "" without setting the flag, so a later call can still emit the
        ' code once the links are complete.
        If Me.IsValide Then
            If Not Me.IsCodeAlreadySent Then
                IsCodeAlreadySent = True
                Return GenereSyntaxe()
            End If
        End If
        Return ""
    End Function
    Public Property Identifiant() As String Implements Interfaces.IDiscretisable.Identifiant
        Get
            If Me.IsValide Then
                Return GetIOFond1.DicoFond.ActiveFond.Identifiant
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As String)

        End Set
    End Property
    Public Property NomCouche() As String Implements Interfaces.IDiscretisable.NomCouche
        Get
            If Me.IsValide Then
                Return GetIOFond1.DicoFond.ActiveFond.NomCouche
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As String)

        End Set
    End Property
    Public Property TP() As Carte.Fonctions.TypeDeParent Implements Interfaces.IDiscretisable.TP
        Get
            If Me.IsValide Then
                Return GetIOFond1.DicoFond.ActiveFond.TP
            Else
                ' Nothing converts here to the enum's zero value.
                Return Nothing
            End If
        End Get
        Set(ByVal Value As Carte.Fonctions.TypeDeParent)

        End Set
    End Property
    Public Property Variables() As Parseur.MyVariables Implements Interfaces.IDiscretisable.Variables
        Get
            If Me.IsValide Then
                ' This reads the first input's own Variables property, not its active background.
                Return Me.GetIOFond1.Variables
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As Parseur.MyVariables)

        End Set
    End Property

#End Region
    ''' <summary>
    ''' The clone shares the parent and the key; its lists, links and background dictionary are
    ''' copies.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim n As New MyOutilFusion
        ' The clone points at the same input keys and, through the shallow list copy, the same
        ' map-item objects.
        n.IOFond1 = IOFond1
        n.IOFond2 = IOFond2
        n.mArrayCarteItems = CType(mArrayCarteItems.Clone, ArrayList)
        Return CopieVers(n)
    End Function

End Class
End Namespace
