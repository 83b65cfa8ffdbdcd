' Defines a legend tool that wraps a MyLegends object and emits its syntax followed by a map
' position taken from one linked positionnable tool. SetProprietes passes editing to MyLegends and
' marks the tool valid when that succeeds. IsValide, HasSyntaxe, CatchException and GetSyntaxe all
' read that mark. The positionnable link is stored only as a key in IOPosition and is resolved
' through Parent each time syntax is generated, while PosCarte keeps the last position read.
' Outgoing links go to IDiscretisable tools, and fields persist by reflection through
' MySerialiseur.GetMembres.
Option Explicit On
Option Strict On
Imports Selrazo.Projet.Interfaces
Imports SELRAZO.Config.Serialisation
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization
Imports System.Reflection
Imports System.Windows.Forms


Namespace Outils
<Serializable()> _
Partial Public Class MyOutilLegende
    Inherits MyOutilFactory
    Implements ILegende

    ''' <summary>
    ''' A new légende tool of the Legende group.
    ''' </summary>
    Public Sub New()
        Outil = Declarations.TypeOutil.Legende
        Label = "Légende"
        FichierIcon = "Legende.mis"
        Groupe = Declarations.GroupeOutil.Legende
    End Sub

    '--------------------------------------------------
    '            Les Variables
    '--------------------------------------------------
    Public IOPosition As String = ""
    ''' <summary>
    ''' Last position read from the linked positionnable. It is kept after the link is gone, so
    ''' generation then reuses it, or (0,0) if no position was ever read.
    ''' </summary>
    Friend PosCarte As Point
    ''' <summary>
    ''' Created by a field initializer, which also runs in the serialization constructor, so a
    ''' deserialized tool has a MyLegends even if the stored data lacks this field.
    ''' </summary>
    Private mLegend As New Selrazo.Carte.Legendes.MyLegends
    ''' <summary>
    ''' Becomes True only when MyLegends.SetProprietes returns True; nothing in this class sets it
    ''' back to False.
    ''' </summary>
    Private mIsSetProprietes As Boolean = False
    '--------------------------------------------------
    '            Les  initialisations
    '--------------------------------------------------
    Private Function GetIOposition() As IPositionnable
        ' Casts the Parent entry keyed by IOPosition. Callers check Parent.CleExiste first, so
        ' only a key that Parent holds is looked up.
        Return CType(Me.Parent.Item(Me.IOPosition), IPositionnable)
    End Function
    '--------------------------------------------------
    '            Les supports des interfaces
    '--------------------------------------------------
    'Support de l'interface IOutil
    Public Overrides Sub SetProprietes()
        ' A False return leaves mIsSetProprietes as it was, so an earlier successful edit keeps
        ' the tool valid.
        If mLegend.SetProprietes Then
            mIsSetProprietes = True
        End If
    End Sub
    Public Function GenereSyntaxe() As String
        If IsValide() = True Then
            Dim mStr As String = ""
            ' Refreshes PosCarte from the linked tool when its key still exists. Otherwise the
            ' stored PosCarte is used unchanged.
            If Me.Parent.CleExiste(IOPosition) = True Then
                Me.PosCarte = Me.GetIOposition.PositionObjet
            End If
            ' MyLegends supplies the start of the line and the position is appended. With PosCarte
            ' (120,45) the line ends in ` Left = 120 Top = 45 ;` and a CRLF.
            mStr &= mLegend.GetSyntaxeCOUCHEMSH(False) & " Left = " & PosCarte.X.ToString & " Top = " & PosCarte.Y.ToString & " ;" & vbCrLf
            Return mStr
        Else
            Return ""
        End If
    End Function
    Public Overrides Function HasSyntaxe() As Boolean
        ' No False branch, so the Boolean default False is returned when IsValide is False.
        If IsValide() Then Return True
    End Function
    Public Overrides Function IsValide() As Boolean
        ' Validity rests only on the flag, not on whether a positionnable is linked.
        If Me.mIsSetProprietes = True Then Return True
    End Function
    Public Overrides Sub CatchException()
        ' Throws for the same state that makes IsValide False.
        If mIsSetProprietes = False Then Throw New MyTransformerException("Les propriétés de l'objet ne sont pas définies.", Me)
    End Sub

    'Support de la classe MyOutilFactory
    Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
        'Les Positionnables du OC
        If IO.Groupe = GroupeOutil.Positionnable Then
            ' Only one positionnable can be linked. A link is offered only while IOPosition names
            ' no entry of Parent, which covers both an empty key and a key whose tool is gone.
            ' With Affecte False this only tests and stores nothing. Tools of other groups fall
            ' through to the default False.
            If Me.Parent.CleExiste(Me.IOPosition) = False Then
                If Affecte = True Then Me.IOPosition = IO.Cle
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Accepts IDiscretisable targets only; Affecte is unused.
    ''' </summary>
    Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
        'No Fils 
        If TypeOf IO Is IDiscretisable Then Return True Else Return False
    End Function

    Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)
        If TypeOf IO Is IDiscretisable Then MyBase.RemoveLienIn(IO)
        If IO.Groupe = GroupeOutil.Positionnable Then
            ' For a positionnable, the base removal and the clearing of IOPosition happen only
            ' while the stored key exists in Parent. The test is on the stored key, not on IO.Cle.
            If Me.Parent.CleExiste(Me.IOPosition) = True Then
                MyBase.RemoveLienIn(IO)
                Me.IOPosition = ""
            End If
        End If
    End Sub
    Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)
        ' Outgoing counterpart of RemoveLienIn, with the same test on the stored key before
        ' IOPosition is cleared.
        If TypeOf IO Is IDiscretisable Then MyBase.RemoveLienOut(IO)
        If IO.Groupe = GroupeOutil.Positionnable Then
            If Me.Parent.CleExiste(Me.IOPosition) = True Then
                MyBase.RemoveLienOut(IO)
                Me.IOPosition = ""
            End If
        End If
    End Sub
    '--------------------------------------------------
    '            Serialisation de la classe
    '--------------------------------------------------
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
        '2- On alocate les membres de la classe.
        Dim AL As ArrayList = MySerialiseur.GetMembres(Me.GetType)
        ' A field missing from the stored data is skipped and keeps its initializer value: a new
        ' MyLegends, an empty IOPosition or a False flag.
        For Each Membre As FieldInfo In AL
            Try
                Membre.SetValue(Me, info.GetValue(Membre.Name, Membre.FieldType))
            Catch ex As Exception
                'Un membre catch a était ajouté dans la class, 
                'et il a fallut recompilé.
                'Donc l'assembly n'a pas  ce membre dans l'ancien Fichiers projet.
            End Try
        Next
    End Sub
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Writes the same GetMembres field names that the serialization constructor reads back.
        MyBase.GetObjectData(info, context)
        '4- On Serialise  les membres de la classe
        Dim AL As ArrayList = MySerialiseur.GetMembres(Me.GetType)
        For Each Membre As FieldInfo In AL
            info.AddValue(Membre.Name, Membre.GetValue(Me))
        Next
    End Sub
    '--------------------------------------------------
    '            Les interface Public
    '--------------------------------------------------
    'Support de l'interface ICloneable
    Public Overrides Function Clone() As Object
        Dim NewL As New MyOutilLegende
        ' The legend goes through mLegend.Clone rather than copying the field reference.
        ' IOPosition and PosCarte are copied as values, so the clone points at the same
        ' positionnable key.
        NewL.mLegend = CType(mLegend.Clone, Selrazo.Carte.Legendes.MyLegends)
        NewL.IOPosition = Me.IOPosition
        NewL.PosCarte = Me.PosCarte
        NewL.mIsSetProprietes = Me.mIsSetProprietes
        '====================================================================
        NewL.Oc = Me.Parent
        NewL.Cle = Me.Cle
        NewL.Fils = CType(Me.Fils.Clone, ArrayList)
        NewL.Peres = CType(Me.Peres.Clone, ArrayList)
        NewL.Label = Me.Label
        NewL.DicoFond = CType(Me.DicoFond.Clone, Selrazo.Projet.Dico.MyDicoFonds)
        '^^^ Spécific MyOutil
        NewL.Position = Me.Position
        NewL.TailleIcon = Me.TailleIcon
        NewL.Opacite = Me.Opacite
        NewL.Police = Me.Police
        NewL.Groupe = Me.Groupe
        ' A clone of a tool that has already emitted its syntax stays silent.
        NewL.IsCodeAlreadySent = Me.IsCodeAlreadySent
        Return NewL
    End Function
    'Support de l'interface IOutil
    Public Overrides Function GetSyntaxe() As String Implements ILegende.GetSyntaxe
        ' Emits once per instance: the flag is set before GenereSyntaxe runs, and an invalid tool
        ' returns an empty string without setting it.
        If IsValide() = True AndAlso Me.IsCodeAlreadySent = False Then
            Me.IsCodeAlreadySent = True
            Return Me.GenereSyntaxe()
        Else
            Return ""
        End If
    End Function
End Class
End Namespace
