' Represents a label whose parent is the whole map rather than a named layer. The parent comes
' from oCartes when it is not set, and NomCoucheParent is cleared whenever a map parent is
' assigned. The three clone methods copy different subsets of fields. Two of them take position
' values from a second label.
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Formes
Imports SELRAZO.Carte.Formes.Dessin.Etiquettes
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Carte.Base.Divers

Namespace Couches
    <Serializable()> _
Public Class MyCarteEtiquette
    Inherits MyEtiquette

    ''' <summary>
    ''' La carte parente de cette ligne
    ''' </summary>
    <NonSerialized()> <NonSerialisable()> Public oCs As MyCartes

    Public Sub New()
        MyBase.New()
        ' A new label starts with no frame, a relative offset of (0,0), and display switched on.
        REtiquette = Nothing
        PositionRelative = New System.Drawing.Point(0, 0)
        IsAffiche = True
    End Sub

    ''' <summary>
    ''' Retourne la carte parente
    ''' </summary>
    Public Overrides Property ParentObjet() As IEtiquettable
        Get
            If oCs Is Nothing Then
                If Not Me.oCartes Is Nothing Then
                    ' The map itself is the parent, so no name lookup is needed, unlike layer
                    ' labels.
                    oCs = oCartes
                End If
            End If
            Return oCs
        End Get
        Set(ByVal value As IEtiquettable)
            If TypeOf (value) Is MyCartes Then
                ' A map has no layer name, so the name is emptied to match the parent type.
                Me.NomCoucheParent = ""
                oCs = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Clone l'objet (nouvelle instance)
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim P1 As New MyCarteEtiquette
        P1.ID = Me.ID
        P1.mT = Me.mT.Clone
        P1.Filtre = Me.Filtre
        P1.Fleche = Me.Fleche.Clone
        ' This copied name is overwritten with "" below when ParentObjet is a MyCartes, because
        ' the setter runs after it.
        P1.NomCoucheParent = Me.NomCoucheParent
        P1.IsChevauchement = Me.IsChevauchement
        P1.TriIndex = Me.TriIndex
        P1.IsTriAscendant = Me.IsTriAscendant
        P1.PositionRelative = Me.PositionRelative

        P1.PositionTemporaire = Me.PositionTemporaire
        P1.REtiquette = Me.REtiquette
        P1.ParentObjet = Me.ParentObjet

        Return P1
    End Function
    ''' <summary>
    ''' Clone l'objet (nouvelle instance)
    ''' sans copier les positions
    ''' </summary>
    Public Overrides Function CloneSansPositions(ByVal Ob As Object) As Object
        Dim P1 As New MyCarteEtiquette
        P1.ID = Me.ID
        P1.mT = Me.mT.Clone
        P1.Filtre = Me.Filtre
        P1.Fleche = Me.Fleche.Clone
        ' The parent is set before the name here, so the copied NomCoucheParent survives. In
        ' Clone, the order is reversed.
        P1.ParentObjet = Me.ParentObjet
        P1.NomCoucheParent = Me.NomCoucheParent
        P1.IsChevauchement = Me.IsChevauchement
        P1.TriIndex = Me.TriIndex
        P1.IsTriAscendant = Me.IsTriAscendant


        ' Ob must be a MyCarteEtiquette, otherwise this conversion throws. Only the placement
        ' values come from it.
        Dim oP As MyCarteEtiquette = Ob
        P1.PositionRelative = oP.PositionRelative

        P1.PositionTemporaire = oP.PositionTemporaire
        P1.REtiquette = oP.REtiquette
        Return P1
    End Function
    ''' <summary>
    ''' Clone l'objet (nouvelle instance)
    ''' </summary>
    Public Overrides Function CloneAvecPositionsRelative(ByVal Ob As Object) As Object
        ' NomCoucheParent, TriIndex and IsTriAscendant are not copied, so they keep whatever
        ' values the constructor leaves. The parent setter may still set the name to "".
        Dim P1 As New MyCarteEtiquette
        P1.ID = Me.ID
        P1.mT = Me.mT.Clone
        P1.Filtre = Me.Filtre
        P1.Fleche = Me.Fleche.Clone
        P1.ParentObjet = Me.ParentObjet
        P1.IsChevauchement = Me.IsChevauchement
        Dim oP As MyCarteEtiquette = Ob
        P1.PositionRelative = oP.PositionRelative

        P1.PositionTemporaire = oP.PositionTemporaire
        P1.REtiquette = oP.REtiquette

        Return P1
    End Function
    ''' <summary>
    ''' Constructeur de désérialisation
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Defaults from New are applied, then replaced by the values read by SetValues.
        Me.new()
        Serialisation.MySerialiseur.SetValues(Me, info)
    End Sub
    ''' <summary>
    ''' Constructeur de sérialisation
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Call Serialisation.MySerialiseur.GetValues(Me, info)
    End Sub
End Class
End Namespace
