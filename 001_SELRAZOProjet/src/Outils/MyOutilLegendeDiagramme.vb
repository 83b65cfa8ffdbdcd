' Defines a diagram legend tool that collects display settings through a dialog and emits one
' LegendeDiagrammes line placed by two linked positionnable tools. The first slot, IOPosition1,
' gives PositionX/PositionY, and the second, IOPosition2, gives PositionVarsX/PositionVarsY.
' SetTexteLiens captions the matching links "Diagrammes" and "Variables". SetProprietes must
' succeed once before IsValide, HasSyntaxe and GetSyntaxe report anything, and GetSyntaxe emits at
' most once per instance through IsCodeAlreadySent. Outgoing links go to IDiagramme tools, and
' fields are persisted by reflection through MySerialiseur.GetMembres.
Option Explicit On
Option Strict On
Imports Selrazo.Projet.Interfaces
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Carte.Base.Divers
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization
Imports System.Reflection
Imports System.Windows.Forms


Namespace Outils
<Serializable()> _
Partial Public Class MyOutilLegendeDiagramme
    Inherits MyOutilFactory
    Implements ILegendeDiagramme

    ''' <summary>
    ''' A new légende tool of the LegendeDiagramme group.
    ''' </summary>
    Public Sub New()
        Outil = Declarations.TypeOutil.LegendeDiagramme
        ' The embedded CRLF splits the caption over two lines.
        Label = "Légende" & vbCrLf & "diagrammes"
        FichierIcon = "Legende.mis"
        Groupe = Declarations.GroupeOutil.LegendeDiagramme
    End Sub

    '--------------------------------------------------
    '            Les Variables
    '--------------------------------------------------
    Public IOPosition1 As String = ""
    ''' <summary>
    ''' Key of the positionnable whose position is emitted as PositionVarsX/PositionVarsY. An empty
    ''' key, or a key Parent no longer holds, leaves this slot free for SetLienIN.
    ''' </summary>
    Public IOPosition2 As String = ""
    ''' <summary>
    ''' Seeds the dialog and is written inside quotes as it stands. It is also the value kept when
    ''' deserialized data lacks this field.
    ''' </summary>
    Private ListeValeurs As String = "&min,&max"
    ''' <summary>
    ''' Defaults to True, so the IsImbrique keyword is emitted unless the dialog clears it.
    ''' </summary>
    Private IsImbrique As Boolean = True
    ''' <summary>
    ''' PosCarte1 and PosCarte2 hold the last positions read from the two slots and start at (0,0).
    ''' </summary>
    Friend PosCarte1 As Point
    Friend PosCarte2 As Point
    ''' <summary>
    ''' Read back from the dialog's TAncre text with Enum.Parse and written out by name with
    ''' ToString.
    ''' </summary>
    Friend Ancre As AncreEnum = AncreEnum.Gauche
    ''' <summary>
    ''' Becomes True only after the dialog returns OK and every value has been read back.
    ''' </summary>
    Private mIsSetProprietes As Boolean = False
    ''' <summary>
    ''' IsMasquer and IsMasquerVariable each add one bare keyword to the line when True.
    ''' </summary>
    Private IsMasquer As Boolean = False
    Private IsMasquerVariable As Boolean = False

    '--------------------------------------------------
    '            Les  initialisations
    '--------------------------------------------------
    Private Function GetIOposition1() As IPositionnable
        ' Both lookups cast a Parent entry to IPositionnable. GenereSyntaxe calls them only after
        ' CleExiste confirms the key.
        Return CType(Me.Parent.Item(Me.IOPosition1), IPositionnable)
    End Function
    Private Function GetIOposition2() As IPositionnable
        Return CType(Me.Parent.Item(Me.IOPosition2), IPositionnable)
    End Function
    '--------------------------------------------------
    '            Les supports des interfaces
    '--------------------------------------------------
    'Support de l'interface IOutil
    Public Overrides Sub SetProprietes()
        ' The dialog is seeded with the current values, so a result other than OK leaves every
        ' field and the flag untouched.
        Dim F As New Selrazo.Projet.Formes.LegendesDiagrammes(Me.ListeValeurs, Me.IsImbrique, Me.Ancre)
        F.IsMasquer.Checked = Me.IsMasquer
        F.IsMasquerVariables.Checked = Me.IsMasquerVariable
        If F.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Me.ListeValeurs = F.ListeVal.Text
            Me.IsImbrique = F.IsImbrique.Checked
            ' Enum.Parse throws if the TAncre text is not an AncreEnum name. ListeValeurs and
            ' IsImbrique have already changed by then, while the masking flags and
            ' mIsSetProprietes have not.
            Me.Ancre = CType([Enum].Parse(GetType(AncreEnum), F.TAncre.Text), AncreEnum)
            Me.IsMasquer = F.IsMasquer.Checked
            Me.IsMasquerVariable = F.IsMasquerVariables.Checked
            Me.mIsSetProprietes = True
        End If
        ' Close and Dispose run whatever ShowDialog returned.
        F.Close()
        F.Dispose()
    End Sub
    Public Function GenereSyntaxe() As String
        If IsValide() = True Then
            Dim mStr As String = ""
            ' Each slot refreshes its position only if its key still exists. A missing slot emits
            ' its previous position, (0,0) if none was ever read.
            If Me.Parent.CleExiste(IOPosition1) = True Then
                Me.PosCarte1 = Me.GetIOposition1.PositionObjet
            End If
            If Me.Parent.CleExiste(IOPosition2) = True Then
                Me.PosCarte2 = Me.GetIOposition2.PositionObjet
            End If

            ' For example, PosCarte1 (10,20), PosCarte2 (10,200) and Ancre Gauche give `
            ' LegendeDiagrammes ListeValeurs = "&min,&max" PositionX = 10 PositionY = 20
            ' PositionVarsX = 10 PositionVarsY = 200 Ancre = Gauche`.
            mStr &= "  LegendeDiagrammes ListeValeurs = """ & ListeValeurs & """ PositionX = " & PosCarte1.X.ToString & " PositionY = " & PosCarte1.Y.ToString _
            & " PositionVarsX = " & PosCarte2.X.ToString & " PositionVarsY = " & PosCarte2.Y.ToString & " Ancre = " & Ancre.ToString
            ' Each flag is a keyword padded with spaces. No ';' or line break is added, so the
            ' text ends after the last flag or after the anchor name.
            If IsImbrique Then mStr &= " IsImbrique "
            If IsMasquer Then mStr &= " Masquer "
            If IsMasquerVariable Then mStr &= " MasquerVariables "
            Return mStr
        Else
            Return ""
        End If
    End Function
    Public Overrides Function HasSyntaxe() As Boolean
        ' Falls through to the Boolean default False when the tool is not valid.
        If IsValide() Then Return True
    End Function
    Public Overrides Function IsValide() As Boolean
        ' Validity needs only a confirmed dialog; neither slot has to be linked.
        If Me.mIsSetProprietes = True Then Return True
    End Function
    Public Overrides Sub CatchException()
        ' Throws under the same condition that makes IsValide False.
        If mIsSetProprietes = False Then Throw New MyTransformerException("Les propriétés de l'objet ne sont pas définies.", Me)
    End Sub

    'Support de la classe MyOutilFactory
    Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
        'Les Positionnables du OC
        If IO.Groupe = GroupeOutil.Positionnable Then
            ' Slot 1 is filled first, then slot 2, and a third positionnable is refused. For
            ' example, linking A then B stores A in IOPosition1 and B in IOPosition2. Affecte
            ' False only tests, and non-positionnable tools get the default False.
            If Me.Parent.CleExiste(Me.IOPosition1) = False Then
                If Affecte = True Then Me.IOPosition1 = IO.Cle
                Return True
            ElseIf Me.Parent.CleExiste(Me.IOPosition2) = False Then
                If Affecte = True Then Me.IOPosition2 = IO.Cle
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Only IDiagramme targets are accepted; Affecte is unused.
    ''' </summary>
    Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
        'No Fils 
        If TypeOf IO Is IDiagramme Then Return True Else Return False
    End Function

    Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)
        ' IDiagramme links go to the base removal.
        If TypeOf IO Is IDiagramme Then MyBase.RemoveLienIn(IO)
        If IO.Groupe = GroupeOutil.Positionnable Then
            ' Slots are matched by IO.Cle. Removing the first positionnable frees IOPosition1 and
            ' leaves IOPosition2 as it is, so the next positionnable linked fills slot 1.
            If IO.Cle = IOPosition1 Then
                MyBase.RemoveLienIn(IO)
                IOPosition1 = ""
            ElseIf IO.Cle = IOPosition2 Then
                MyBase.RemoveLienIn(IO)
                IOPosition2 = ""
            End If
        End If
    End Sub
    Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)
        ' Outgoing counterpart of RemoveLienIn, with the same per-slot match on IO.Cle.
        If TypeOf IO Is IDiagramme Then MyBase.RemoveLienOut(IO)
        If IO.Groupe = GroupeOutil.Positionnable Then
            If IO.Cle = IOPosition1 Then
                MyBase.RemoveLienOut(IO)
                IOPosition1 = ""
            ElseIf IO.Cle = IOPosition2 Then
                MyBase.RemoveLienOut(IO)
                IOPosition2 = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the caption on the link to each resolvable slot. GetLien is tried in both directions
    ''' and each result is checked for Nothing, since a link may exist in only one direction.
    ''' </summary>
    Friend Overrides Sub SetTexteLiens()
        Dim l As MyLien
        If Me.Parent.CleExiste(IOPosition1) = True Then
            l = Parent.mLiens.GetLien(Me, Parent.Item(IOPosition1))
            If l IsNot Nothing Then l.Texte = "Diagrammes"
            l = Parent.mLiens.GetLien(Parent.Item(IOPosition1), Me)
            If l IsNot Nothing Then l.Texte = "Diagrammes"
        End If
        If Me.Parent.CleExiste(IOPosition2) Then
            l = Parent.mLiens.GetLien(Me, Parent.Item(IOPosition2))
            If l IsNot Nothing Then l.Texte = "Variables"
            l = Parent.mLiens.GetLien(Parent.Item(IOPosition2), Me)
            If l IsNot Nothing Then l.Texte = "Variables"
        End If
    End Sub
    '--------------------------------------------------
    '            Serialisation de la classe
    '--------------------------------------------------
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
        '2- On alocate les membres de la classe.
        Dim AL As ArrayList = MySerialiseur.GetMembres(Me.GetType)
        ' A field missing from the stored data is skipped and keeps its initializer: "&min,&max",
        ' IsImbrique True, Ancre Gauche, empty slot keys.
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
        ' Adds the same GetMembres names that the serialization constructor reads back.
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
        ' Every own field is copied as a value, so the clone keeps both slot keys and both last
        ' positions.
        Dim NewL As New MyOutilLegendeDiagramme
        NewL.ListeValeurs = Me.ListeValeurs
        NewL.Ancre = Me.Ancre
        NewL.IsImbrique = Me.IsImbrique
        NewL.IOPosition1 = Me.IOPosition1
        NewL.PosCarte1 = Me.PosCarte1
        NewL.IOPosition2 = Me.IOPosition2
        NewL.PosCarte2 = Me.PosCarte2
        NewL.mIsSetProprietes = Me.mIsSetProprietes
        NewL.IsMasquer = Me.IsMasquer
        NewL.IsMasquerVariable = Me.IsMasquerVariable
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
        ' A clone of a tool that has already emitted will not emit again.
        NewL.IsCodeAlreadySent = Me.IsCodeAlreadySent
        Return NewL
    End Function
    'Support de l'interface IOutil
    Public Overrides Function GetSyntaxe() As String Implements ILegendeDiagramme.GetSyntaxe
        ' An invalid tool returns an empty string without setting the flag. A valid one sets it
        ' first, so its line is produced once.
        If IsValide() = True AndAlso Me.IsCodeAlreadySent = False Then
            Me.IsCodeAlreadySent = True
            Return Me.GenereSyntaxe()
        Else
            Return ""
        End If
    End Function
End Class
End Namespace
