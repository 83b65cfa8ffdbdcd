' Declares a group keyed by string Cle: removing and testing keys, attaching to MyCartes, opening,
' saving and saving under a name, drawing items and legend, cloning and disposal.
Imports System.Drawing
Imports SELRAZO.Utilities

Imports SELRAZO.Carte.Base.Symboles
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Base

Namespace Couches
Public Interface ICoucheGroupeMSH
    Sub Remove(ByVal Cle As String)
    Sub SetParentCarte(ByVal Cs As MyCartes)
    Function CleExiste(ByVal Cle As String) As Boolean
    Sub OpenPathMIGetMSH()
    Sub SavePathSELRAZO()
    Sub SaveAs(ByVal ParentCarte As MyCartes, ByVal IsOpenPTS As Boolean, ByVal IsReInitialise As Boolean)
    Function EnregistrerGroupeSous(ByVal NomGR As String) As Boolean
    Sub Draw(ByVal g As System.Drawing.Graphics)
    Sub DrawLegende(ByVal g As System.Drawing.Graphics)
    Function Clone() As Object
    ''' <summary>
    ''' Dispose, Clone and GetObjectData are plain members here: the interface inherits none of
    ''' IDisposable, ICloneable or ISerializable, so a Using block over this type won't compile.
    ''' </summary>
    Sub Dispose()

    Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
End Interface
End Namespace
