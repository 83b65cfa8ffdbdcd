' Defines a legend tool that holds one text label, edits it through a dialog and turns it into a
' single "LabelCouche" line of generated syntax. SetProprietes fills mLabel. An empty mLabel makes
' IsValide, HasSyntaxe and GetSyntaxe report nothing and makes CatchException throw. GetSyntaxe
' emits the line at most once per instance, because it sets IsCodeAlreadySent before calling
' GenereSyntaxe. The tool accepts no incoming links and accepts only IDiscretisable tools as
' outgoing links, and it persists its fields by reflection through MySerialiseur.GetMembres in
' both serialization directions.
Option Explicit On
Option Strict On
Imports Selrazo.Projet.Interfaces
Imports SELRAZO.Config.Serialisation
Imports System.Runtime.Serialization
Imports System.Reflection


Namespace Outils
<Serializable()> _
    Public Class MyOutilLabelCouche
    Inherits MyOutilFactory
    Implements ILegende
    '--------------------------------------------------
    '            Les Variables
    '--------------------------------------------------
    Friend mLabel As String = ""
    '--------------------------------------------------
    '            Les  initialisations
    '--------------------------------------------------
    Public Sub New()
        MyBase.New()
        ' Outil and Groupe classify the tool. Label is the caption that Draw writes, which is
        ' separate from mLabel, the text placed in the generated line.
        Outil = Declarations.TypeOutil.LabelCouche
        Groupe = Declarations.GroupeOutil.LegendeCouche
        Label = "Label"
        FichierIcon = ""
    End Sub
    '--------------------------------------------------
    '            Les supports des interfaces
    '--------------------------------------------------
    'Support de l'interface IOutil
    Public Overrides Sub SetProprietes()
        ' The dialog is seeded with the current mLabel. Any result other than OK leaves mLabel
        ' unchanged, so a tool that is invalid stays invalid.
        Dim F As New Selrazo.Projet.Formes.LabelCouche(mLabel)
        If F.ShowDialog = System.Windows.Forms.DialogResult.OK Then mLabel = F.Libelle.Text
    End Sub

    ''' <summary>
    ''' Puts mLabel in quotes as it stands, so mLabel Pop gives `  LabelCouche  Texte = "Pop" ;`
    ''' followed by CRLF. This method neither checks nor sets IsCodeAlreadySent, so it can be called
    ''' repeatedly.
    ''' </summary>
    Public Function GenereSyntaxe() As String
        If IsValide() = True Then
            Dim mStr As String = ""
            mStr &= "  LabelCouche  Texte = """ & mLabel & """ ;" & vbCrLf
            Return mStr
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Has no False branch. A Boolean function that ends without Return yields False, so an empty
    ''' mLabel gives False.
    ''' </summary>
    Public Overrides Function HasSyntaxe() As Boolean
        If IsValide() Then Return True
    End Function
    ''' <summary>
    ''' Valid exactly when mLabel is not empty. The missing Else path returns the Boolean default,
    ''' False.
    ''' </summary>
    Public Overrides Function IsValide() As Boolean
        If mLabel <> "" Then Return True
    End Function
    Public Overloads Overrides Sub CatchException()
        ' Same condition as IsValide, but it throws a MyTransformerException that carries this
        ' tool.
        If mLabel = "" Then Throw New MyTransformerException("Les propriétés de l'objet ne sont pas définies.", Me)
    End Sub

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        '2- On Calll la routine de base pour la gestion du label
        MyBase.Draw(g)

        '3- On Dessine le Label
        Dim taille As SizeF = g.MeasureString(Label, Police)
        ' The box is centred on Position, as wide as the wider of TailleIcon and the measured
        ' caption, and TailleIcon tall. For example, TailleIcon 32 and a caption width of 50 at
        ' Position (100,80) give X 75, Y 64, width 50, height 32.
        Bounds = New Rectangle(CInt(Position.X - Math.Max(TailleIcon, taille.Width) / 2), CInt(Position.Y - TailleIcon / 2), CInt(Math.Max(TailleIcon, taille.Width)), TailleIcon)
        Dim BS As New SolidBrush(Color.Black)
        Dim SF As New StringFormat
        ' Centring in both directions makes Position the middle of the drawn caption, which
        ' matches the box computed above.
        SF.Alignment = StringAlignment.Center
        SF.LineAlignment = StringAlignment.Center
        g.DrawString(Label, Police, BS, Position.X, Position.Y, SF)
        BS.Dispose()
    End Sub
    'Support de la classe MyOutilFactory
    Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
        'Les Positionnables du OC
        Return False
    End Function
    ''' <summary>
    ''' Only IDiscretisable targets are accepted. Affecte plays no part because this tool stores no
    ''' link state of its own.
    ''' </summary>
    Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
        'No Fils 
        If TypeOf IO Is IDiscretisable Then Return True Else Return False
    End Function
    Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)
        ' Removal is passed to the base class only for IDiscretisable tools, the only kind
        ' SetLienOUT accepts; other tools are ignored.
        If TypeOf IO Is IDiscretisable Then MyBase.RemoveLienIn(IO)
    End Sub
    Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)
        If TypeOf IO Is IDiscretisable Then MyBase.RemoveLienOut(IO)
    End Sub
    '--------------------------------------------------
    '            Serialisation de la classe
    '--------------------------------------------------
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
        '2- On alocate les membres de la classe.
        Dim AL As ArrayList = MySerialiseur.GetMembres(Me.GetType)
        ' Each field from GetMembres is read back by its name. A field that is absent makes
        ' GetValue throw and is skipped, so it keeps its initializer value; for mLabel that is the
        ' empty string.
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
        ' Base data is written first. The names added below match those read by the serialization
        ' constructor because both loops use GetMembres on the same type.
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
        ' The copy starts from the parameterless constructor, so Outil and FichierIcon come from
        ' there; then own and inherited state is copied.
        Dim NewL As New MyOutilLabelCouche
        NewL.mLabel = Me.mLabel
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
        ' Copying this flag means a clone of a tool that has already emitted its line will not
        ' emit it again.
        NewL.IsCodeAlreadySent = Me.IsCodeAlreadySent
        Return NewL
    End Function
    'Support de l'interface IOutil
    Public Overrides Function GetSyntaxe() As String Implements ILegende.GetSyntaxe
        ' An invalid tool returns an empty string without touching the flag. A valid tool sets the
        ' flag first, so later calls return an empty string until IsCodeAlreadySent is cleared
        ' elsewhere.
        If IsValide() = True AndAlso Me.IsCodeAlreadySent = False Then
            Me.IsCodeAlreadySent = True
            Return Me.GenereSyntaxe()
        Else
            Return ""
        End If
    End Function
End Class
End Namespace
