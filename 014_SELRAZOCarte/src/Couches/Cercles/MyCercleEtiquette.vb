' Represents a label attached to a circle layer. Its parent layer is held in a field that is not
' serialized, so the parent is found again by layer name through the parent map. The Clone methods
' build a new instance field by field. CloneSansPositions takes its placement values from a second
' label instead of this one. Serialization is handed to MySerialiseur in both directions.
Imports SELRAZO.Carte.Formes
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Formes.Dessin.Etiquettes
Imports SELRAZO.Carte.Base.Divers

Namespace Couches.Cercles
    <Serializable()> _
Public Class MyCercleEtiquette
    Inherits MyEtiquette
#Region "Propriétés"
    ''' <summary>
    ''' La carte parente de cette ligne
    ''' </summary>
    <NonSerialized()> <NonSerialisable()> Public oCs As MyCercles

#End Region

    Public Sub New()
        MyBase.New()
    End Sub

#Region "Propriétés Dynamique"
    ''' <summary>
    ''' Retourne la couche pointée par son nom de couche
    ''' </summary>
    Public Overrides Property ParentObjet() As IEtiquettable
        Get
            ' Resolved lazily by layer name. If oCartes is also Nothing, or the name is not found
            ' in mCercles, the result is Nothing.
            If oCs Is Nothing Then
                If Not Me.oCartes Is Nothing Then
                    oCs = Me.oCartes.mCercles(NomCoucheParent)
                End If
            End If
            Return oCs
        End Get
        Set(ByVal value As IEtiquettable)
            ' Values that are not MyCercles are ignored silently, leaving both the name and oCs
            ' unchanged.
            If TypeOf (value) Is MyCercles Then
                Me.NomCoucheParent = value.NomCouche
                oCs = value
            End If
        End Set
    End Property
#End Region
#Region "Clone"
    ''' <summary>
    ''' Clone l'objet (nouvelle instance)
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim P1 As New MyCercleEtiquette
        P1.ID = Me.ID
        ' mT and Fleche are cloned so the copy gets its own instances. The other values are
        ' assigned directly.
        P1.mT = Me.mT.Clone
        P1.Filtre = Me.Filtre
        P1.Fleche = Me.Fleche.Clone
        P1.NomCoucheParent = Me.NomCoucheParent
        P1.IsChevauchement = Me.IsChevauchement
        P1.TriIndex = Me.TriIndex
        P1.IsTriAscendant = Me.IsTriAscendant
        P1.PositionRelative = Me.PositionRelative

        P1.PositionTemporaire = Me.PositionTemporaire
        P1.REtiquette = Me.REtiquette
        ' Goes through the setter, so the parent is kept only when it is a MyCercles. Reading
        ' Me.ParentObjet may first resolve it by name.
        P1.ParentObjet = Me.ParentObjet
        Return P1
    End Function
    ''' <summary>
    ''' Clone l'objet (nouvelle instance)
    ''' sans copier les positions
    ''' </summary>
    Public Overrides Function CloneSansPositions(ByVal Ob As Object) As Object
        Dim P1 As New MyCercleEtiquette
        P1.ID = Me.ID
        P1.mT = Me.mT.Clone
        P1.Filtre = Me.Filtre
        P1.Fleche = Me.Fleche.Clone
        P1.NomCoucheParent = Me.NomCoucheParent
        P1.IsChevauchement = Me.IsChevauchement
        P1.TriIndex = Me.TriIndex
        P1.IsTriAscendant = Me.IsTriAscendant
        ' Ob must be a MyCercleEtiquette. Any other type makes this conversion throw.
        Dim oP As MyCercleEtiquette = Ob
        P1.PositionRelative = oP.PositionRelative

        P1.PositionTemporaire = oP.PositionTemporaire
        P1.REtiquette = oP.REtiquette

        P1.ParentObjet = Me.ParentObjet
        Return P1
    End Function
#End Region
    ''' <summary>
    ''' Constructeur de désérialisation
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Defaults are set first, and SetValues then overwrites them with the stored values.
        Me.new()
        Serialisation.MySerialiseur.SetValues(Me, info)
    End Sub
    ''' <summary>
    ''' Constructeur de sérialisation
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Uses the same helper as the constructor above, so the written and read fields stay
        ' matched.
        Call Serialisation.MySerialiseur.GetValues(Me, info)
    End Sub
End Class
End Namespace
