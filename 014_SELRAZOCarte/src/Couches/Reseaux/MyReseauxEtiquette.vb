' Label for a network layer that keeps all of MyEtiquette's behaviour except how the parent layer
' is found and how copies are made. The parent is cached in oRs. While oRs is Nothing, the parent
' is looked up by NomCoucheParent in the map's network collection via oCartes, so that lookup
' needs oCartes to be set. Serialization in both directions is handed to MySerialiseur.
Imports System.Runtime.Serialization
Imports System.Xml.XPath
Imports SELRAZO.Config
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Reseaux
Namespace Couches.Reseaux
<Serializable()> _
Public Class MyReseauxEtiquette
    Inherits MyEtiquette
    <NonSerialized()> _
    <Carte.Base.NonSerialisable()> _
    Public oRs As MyReseaux

    Public Sub New()

    End Sub

    'accès simplifié à l'objet parent
    Public Overrides Property ParentObjet() As Carte.Base.Divers.IEtiquettable
        Get
            ' Resolves only while oRs is Nothing. After that the cached layer is returned even if
            ' NomCoucheParent has since changed.
            If Me.oRs Is Nothing AndAlso Me.oCartes IsNot Nothing Then
                Me.oRs = Me.oCartes.mReseaux.Item(Me.NomCoucheParent)
            End If
            Return Me.oRs
        End Get
        Set(ByVal value As Carte.Base.Divers.IEtiquettable)
            ' A value that is not a MyReseaux, including Nothing, is ignored and changes neither
            ' the name nor the cache.
            If TypeOf value Is MyReseaux Then
                Me.NomCoucheParent = value.NomCouche
                Me.oRs = DirectCast(value, MyReseaux)
            End If
        End Set
    End Property

    Public Overrides Function Clone() As Object
        Dim E As New MyReseauxEtiquette
        E.ID = Me.ID
        ' mT is replaced first because PositionRelative writes into its offset. Setting the
        ' position before this line would be lost.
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
        ' Reading ParentObjet can look the layer up by name. If that yields Nothing, the setter
        ' ignores it and the copied name stays.
        E.ParentObjet = Me.ParentObjet
        Return E
    End Function
    Public Overrides Function CloneSansPositions(ByVal Ob As Object) As Object
        Dim E As New MyReseauxEtiquette
        E.ID = Me.ID
        E.mT = DirectCast(Me.mT.Clone, SELRAZO.Utilities.Dessin.MyTexte)
        E.Filtre = Me.Filtre
        E.Fleche = DirectCast(Me.Fleche.Clone, Utilities.Dessin.MyFleche)
        E.NomCoucheParent = Me.NomCoucheParent
        E.IsChevauchement = Me.IsChevauchement
        E.TriIndex = Me.TriIndex
        E.IsTriAscendant = Me.IsTriAscendant
        ' Ob must be a MyReseauxEtiquette or DirectCast throws. The positions are copied from Ob
        ' rather than from this label.
        Dim Ob2 As MyReseauxEtiquette = DirectCast(Ob, MyReseauxEtiquette)
        E.PositionRelative = Ob2.PositionRelative
        E.PositionTemporaire = Ob2.PositionTemporaire
        E.REtiquette = Ob2.REtiquette
        ' Set after the name, so a parent that resolves to Nothing leaves NomCoucheParent as
        ' copied.
        E.ParentObjet = Me.ParentObjet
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
