' Label type for polygons, centred vertically and horizontally on its anchor.
Namespace Couches.Polygones
<Serializable(), VBA(False)> Public Class MyPolygoneEtiquette : Inherits MyEtiquette
    Sub New()
        mVAlignement = VAlignement.Middle
        mHAlignement = HAlignement.Center
    End Sub
End Class
End Namespace
