' Defines the legend tool of the LegendeCouche group. It wraps a MyLegends object, emits the text
' returned by GetSyntaxeGroupeCOUCHEMSH, and appends a map position read from one linked
' positionnable tool. Validity rests on one flag that is set when MyLegends.SetProprietes
' succeeds; IsValide, HasSyntaxe, CatchException and GetSyntaxe all depend on it. The
' positionnable is remembered only by its key in IOPosition and is resolved through Parent at
' generation time, while PosCarte holds the last position read. Links out go to IDiscretisable
' tools, and fields are persisted by reflection through MySerialiseur.GetMembres.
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
Partial Public Class MyOutilLegendeCouche
    Inherits MyOutilFactory
    Implements ILegende

    ''' <summary>
    ''' A new légende tool of the LegendeCouche group.
    ''' </summary>
    Public Sub New()
        Outil = Declarations.TypeOutil.LegendeCouche
        Label = "Légende"
        FichierIcon = "Legende.mis"
        Groupe = Declarations.GroupeOutil.LegendeCouche
        ' Every instance built with New gets its own MyLegends. Clone then replaces it with the
        ' clone of the source's legend.
        mLegend = New Selrazo.Carte.Legendes.MyLegends
    End Sub

    '--------------------------------------------------
    '            Les Variables
    '--------------------------------------------------
    Public IOPosition As String = ""
    ''' <summary>
    ''' Last position taken from the linked positionnable. It starts at (0,0) and is reused whenever
    ''' the link no longer resolves.
    ''' </summary>
    Friend PosCarte As Point
    ''' <summary>
    ''' Has no initializer, and the serialization constructor does not run the body of New(). A
    ''' deserialized tool therefore has this field Nothing unless the stored data supplies it.
    ''' </summary>
    Private mLegend As Selrazo.Carte.Legendes.MyLegends
    ''' <summary>
    ''' Set to True only by a successful SetProprietes, and copied by Clone and serialization.
    ''' </summary>
    Private mIsSetProprietes As Boolean = False
    '--------------------------------------------------
    '            Les  initialisations
    '--------------------------------------------------
    Private Function GetIOposition() As IPositionnable
        ' Resolves IOPosition in Parent and casts the entry. GenereSyntaxe calls it only after
        ' Parent.CleExiste confirms the key.
        Return CType(Me.Parent.Item(Me.IOPosition), IPositionnable)
    End Function
    '--------------------------------------------------
    '            Les supports des interfaces
    '--------------------------------------------------
    'Support de l'interface IOutil
    Public Overrides Sub SetProprietes()
        ' A False result from MyLegends keeps the previous flag, so one successful edit is enough
        ' for validity.
        If mLegend.SetProprietes Then
            mIsSetProprietes = True
        End If
    End Sub
    Public Function GenereSyntaxe() As String
        If IsValide() = True Then
            Dim mStr As String = ""
            ' Takes the current position of the linked tool when its key exists; otherwise the
            ' last stored PosCarte is emitted.
            If Me.Parent.CleExiste(IOPosition) = True Then
                Me.PosCarte = Me.GetIOposition.PositionObjet
            End If
            ' With PosCarte (300,10), the MyLegends text is followed by ` Left = 300 Top = 10 ;`
            ' and a CRLF.
            mStr &= mLegend.GetSyntaxeGroupeCOUCHEMSH(False) & " Left = " & PosCarte.X.ToString & " Top = " & PosCarte.Y.ToString & " ;" & vbCrLf
            Return mStr
        Else
            Return ""
        End If
    End Function
    Public Overrides Function HasSyntaxe() As Boolean
        ' Returns the Boolean default False when the tool is invalid, because there is no explicit
        ' False branch.
        If IsValide() Then Return True
    End Function
    Public Overrides Function IsValide() As Boolean
        If Me.mIsSetProprietes = True Then Return True
    End Function
    Public Overrides Sub CatchException()
        ' Raised under the same condition that makes IsValide False.
        If mIsSetProprietes = False Then Throw New MyTransformerException("Les propriétés de l'objet ne sont pas définies.", Me)
    End Sub

    'Support de la classe MyOutilFactory
    Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
        'Les Positionnables du OC
        If IO.Groupe = GroupeOutil.Positionnable Then
            ' Accepts a positionnable only while IOPosition does not resolve in Parent: empty, or
            ' naming a removed tool. Affecte decides whether IO.Cle is stored or the call is only
            ' a test. Other groups get the default False.
            If Me.Parent.CleExiste(Me.IOPosition) = False Then
                If Affecte = True Then Me.IOPosition = IO.Cle
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Only IDiscretisable tools can be linked out; nothing is stored, so Affecte has no effect.
    ''' </summary>
    Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
        'No Fils 
        If TypeOf IO Is IDiscretisable Then Return True Else Return False
    End Function
    Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)
        If TypeOf IO Is IDiscretisable Then MyBase.RemoveLienIn(IO)
        If IO.Groupe = GroupeOutil.Positionnable Then
            ' The stored key, not IO.Cle, decides whether the base removal runs and IOPosition is
            ' emptied.
            If Me.Parent.CleExiste(Me.IOPosition) = True Then
                MyBase.RemoveLienIn(IO)
                Me.IOPosition = ""
            End If
        End If
    End Sub
    Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)
        If TypeOf IO Is IDiscretisable Then MyBase.RemoveLienOut(IO)
        If IO.Groupe = GroupeOutil.Positionnable Then
            ' Same rule for outgoing links: base removal and clearing depend on the stored key
            ' still existing in Parent.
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
        ' A missing field is skipped. IOPosition and the flag then keep their initializers, but
        ' mLegend has none.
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
        ' Base data first, then the same field names that the serialization constructor reads.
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
        Dim NewL As New MyOutilLegendeCouche
        NewL.IOPosition = Me.IOPosition
        NewL.PosCarte = Me.PosCarte
        NewL.mIsSetProprietes = Me.mIsSetProprietes
        ' Replaces the MyLegends made by the constructor with the clone of this tool's legend.
        NewL.mLegend = CType(mLegend.Clone, Selrazo.Carte.Legendes.MyLegends)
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
        ' Keeps the emitted state, so a clone of a tool that has already emitted returns an empty
        ' string from GetSyntaxe.
        NewL.IsCodeAlreadySent = Me.IsCodeAlreadySent
        Return NewL
    End Function
    'Support de l'interface IOutil
    Public Overrides Function GetSyntaxe() As String Implements ILegende.GetSyntaxe
        ' Valid and not yet emitted is the only case that produces text, and it flips the flag
        ' before generating.
        If IsValide() = True AndAlso Me.IsCodeAlreadySent = False Then
            Me.IsCodeAlreadySent = True
            Return Me.GenereSyntaxe()
        Else
            Return ""
        End If
    End Function
End Class
End Namespace
