' Label for a flux layer: it reuses all of MyEtiquette's label behaviour and changes only how the
' parent layer is found and how copies are made. The parent is cached in oFs. While oFs is
' Nothing, the parent is looked up by NomCoucheParent in the map's flux collection through
' oCartes, so oCartes must be set before the lookup can happen. Both serialization directions go
' through MySerialiseur.
Imports System.Xml.XPath
Imports System.Runtime.Serialization
Imports SELRAZO.Config
Namespace Couches.Flux
<Serializable()> _
Public Class MyFluxEtiquette
    Inherits MyEtiquette
    <NonSerialized()> _
    Public oFs As MyFlux

    Public Sub New()

    End Sub

    'accès simplifié à l'objet parent
    Public Overrides Property ParentObjet() As Carte.Base.Divers.IEtiquettable
        Get
            ' The lookup runs only while oFs is Nothing. Once a layer is cached it stays, even if
            ' NomCoucheParent changes afterwards.
            If Me.oFs Is Nothing AndAlso Me.oCartes IsNot Nothing Then
                Me.oFs = Me.oCartes.mFlux.Item(Me.NomCoucheParent)
            End If
            Return Me.oFs
        End Get
        Set(ByVal value As Carte.Base.Divers.IEtiquettable)
            ' A value that is not a MyFlux, including Nothing, is ignored, so both the name and
            ' the cached layer stay unchanged.
            If TypeOf value Is MyFlux Then
                Me.NomCoucheParent = value.NomCouche
                Me.oFs = DirectCast(value, MyFlux)
            End If
        End Set
    End Property

    Public Overrides Function Clone() As Object
        Dim E As New MyFluxEtiquette
        E.ID = Me.ID
        ' mT is replaced before PositionRelative is set, because PositionRelative writes into the
        ' text's offset. Doing it the other way round would lose the copied offset.
        E.mT = DirectCast(Me.mT.Clone, SELRAZO.Utilities.Dessin.MyTexte)
        E.Filtre = Me.Filtre
        E.Fleche = DirectCast(Me.Fleche.Clone, Utilities.Dessin.MyFleche)
        E.NomCoucheParent = Me.NomCoucheParent
        E.IsChevauchement = Me.IsChevauchement
        E.TriIndex = Me.TriIndex
        E.IsTriAscendant = Me.IsTriAscendant
        E.PositionRelative = Me.PositionRelative
        E.PositionTemporaire = Me.PositionTemporaire
        E.REtiquette = Me.REtiquette
        ' This is set last because reading ParentObjet may resolve the layer by name. If it yields
        ' Nothing, the setter ignores it and the name copied above remains.
        E.ParentObjet = Me.ParentObjet
        Return E
    End Function
    Public Overrides Function CloneSansPositions(ByVal Ob As Object) As Object
        Dim E As New MyFluxEtiquette
        E.ID = Me.ID
        E.mT = DirectCast(Me.mT.Clone, SELRAZO.Utilities.Dessin.MyTexte)
        E.Filtre = Me.Filtre
        E.Fleche = DirectCast(Me.Fleche.Clone, Utilities.Dessin.MyFleche)
        E.ParentObjet = Me.ParentObjet
        E.NomCoucheParent = Me.NomCoucheParent
        E.IsChevauchement = Me.IsChevauchement
        E.TriIndex = Me.TriIndex
        E.IsTriAscendant = Me.IsTriAscendant
        ' Ob must be a MyFluxEtiquette or DirectCast throws. The three positions are taken from
        ' Ob, not from this label.
        Dim Ob2 As MyFluxEtiquette = DirectCast(Ob, MyFluxEtiquette)
        E.PositionRelative = Ob2.PositionRelative
        E.PositionTemporaire = Ob2.PositionTemporaire
        E.REtiquette = Ob2.REtiquette
        Return E
    End Function

    Protected Sub New(ByVal info As SerializationInfo, _
                       ByVal context As StreamingContext)
        Me.New()
        'deserialisation
        SELRAZO.Carte.Serialisation.MySerialiseur.SetValues(Me, info)

    End Sub


    'Serialisation
    '------------------

    Public Overloads Sub GetObjectData(ByVal info As SerializationInfo, _
                             ByVal context As StreamingContext)
        SELRAZO.Carte.Serialisation.MySerialiseur.GetValues(Me, info)
    End Sub
End Class
End Namespace
