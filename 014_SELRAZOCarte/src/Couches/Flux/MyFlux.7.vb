' Holds the copy, teardown, serialization and layer-panel option hooks of a map flow layer that is
' a collection of MyFlu items. Clone builds a separate layer: it copies settings, clones the owned
' sub-objects and each item, and points the copied graphs at the new layer. Dispose releases the
' items, the bubble object and the attribute table. The panel methods handle five option pages.
' Picking a page opens its editor, and only when the editor returns True are the affected parts
' redrawn, then the map's final bitmap, then the screen.
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization
Imports SELRAZO.Carte.Fonctions
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Classification
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Serialisation
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Data
Imports SELRAZO.Utilities.Dessin

Imports System.Collections.Concurrent


Imports SELRAZO.Carte.Base.Geometrie
Imports SELRAZO.Carte.Outils.Selection
Imports SELRAZO.Carte.Couches.Rapports
Imports System.Drawing.Design
Imports System.IO.Compression

Namespace Couches.Flux
    Partial Public Class MyFlux
        Inherits System.Collections.CollectionBase
        Implements ICloneable, IDisposable, ISerializable, ICalque, IDiscretisable, IAttributable, ILegendable, IEtiquettable, IRapportable, ICoucheMSH, IProjectable, IRequetable


        ' NomFicTaSELRAZO : nom du fichier d'attributs SEUL

        <NonSerialized()>
        <NonSerialisable>
        Public TaSELRAZO As MyTable

        ''' <summary>
        ''' The map that owns this layer. It is not serialized, so it must be set again after
        ''' loading, before CalqueSetOption runs, because every accepted option redraws through it.
        ''' </summary>
        <NonSerialized()>
        <NonSerialisable>
        Public oC As MyCartes

        ''' <summary>
        ''' The three kinds of analysis a flow layer can apply; the chosen one is kept in
        ''' mTypeAnalyse and copied by Clone.
        ''' </summary>
        Enum TypeAnalyse
            Discretisation
            Proportionnelle
            Discret_et_Proportionnelle
        End Enum

        ' Flux



        Public Function Clone() As Object Implements ICloneable.Clone, ICoucheMSH.Clone

            ' Scalar settings are assigned directly, and owned objects such as the background,
            ' intervals, variables, report, graphs and bubble are cloned so that edits to the copy
            ' do not reach this layer.
            Dim NewFlu As New MyFlux

            NewFlu.mNom = mNom
            NewFlu.mLabelCouche = mLabelCouche
            NewFlu.mIsCoucheVisible = mIsCoucheVisible

            NewFlu.mBack = mBack.Clone()


            NewFlu.VitesseRetrecissement = Me.VitesseRetrecissement

            NewFlu.DashCap = Me.DashCap
            NewFlu.DashStyle = Me.DashStyle
            NewFlu.LineJoin = Me.LineJoin
            NewFlu.StartCap = Me.StartCap
            NewFlu.EndCap = Me.EndCap
            NewFlu.TypeDeLigne = Me.TypeDeLigne
            NewFlu.Tension = Me.Tension

            NewFlu.IsValeur = Me.IsValeur

            NewFlu.GRORI = Me.GRORI
            NewFlu.TypeDeFluORI = Me.TypeDeFluORI

            NewFlu.GRDEST = Me.GRDEST
            NewFlu.TypeDeFluDEST = Me.TypeDeFluDEST


            If TaSELRAZO IsNot Nothing Then
                ' The copy gets its own MyTable that points at the same file instead of sharing
                ' this layer's open table, so disposing one layer does not close the other's
                ' table.
                NewFlu.TaSELRAZO = New MyTable()
                NewFlu.TaSELRAZO.Fichier = TaSELRAZO.Fichier
                ' This updates the source layer's own PathTaSELRAZO from the table file and calls
                ' SetLibrairieEtNom on the source, before the three path fields are copied below.
                PathTaSELRAZO = TaSELRAZO.Fichier
                SetLibrairieEtNom()
            End If
            NewFlu.PathTaSELRAZO = PathTaSELRAZO
            NewFlu.LibTaSELRAZO = LibTaSELRAZO
            NewFlu.NomFicTaSELRAZO = NomFicTaSELRAZO

            NewFlu.mIDIndex = mIDIndex
            NewFlu.mIDOriIndex = mIDOriIndex
            NewFlu.mIDDestIndex = mIDDestIndex
            NewFlu.mValeurIndex = mValeurIndex
            NewFlu.mInterval = mInterval.Clone
            NewFlu.mSchemaCouleur = mSchemaCouleur
            NewFlu.mSchemaPuce = mSchemaPuce
            NewFlu.mSchemaBordure = mSchemaBordure
            NewFlu.mTypeDeSchema = mTypeDeSchema
            NewFlu.ValueType = ValueType
            NewFlu.mTypeAnalyse = mTypeAnalyse
            NewFlu.Vars = Vars.Clone

            NewFlu.mRapportStat = mRapportStat.Clone

            NewFlu.mGraphs = mGraphs.Clone
            ' OFl is set to the new layer after the clone. When a map is set, the graphs are
            ' re-parented to the new layer so they do not point back at this one.
            NewFlu.mGraphs.OFl = NewFlu
            If mGraphs.Oc IsNot Nothing Then
                NewFlu.mGraphs.SetParentCarte(mGraphs.Oc, NewFlu)
            End If


            NewFlu.mZoomLimiteInf = mZoomLimiteInf
            NewFlu.mZoomLimiteSup = mZoomLimiteSup
            NewFlu.mBulle = mBulle.Clone

            ' Each item is cloned before it is added, so the two layers never hold the same MyFlu
            ' instance.
            Dim CMSH1 As MyFlu
            For Each CMSH1 In List
                NewFlu.AddMSH(CMSH1.Clone(), False, False)
            Next
            Return (NewFlu)

        End Function


        ''' <summary>
        ''' Disposes every item first, then the bubble object, and closes the attribute table only
        ''' when one is loaded.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose, ICoucheMSH.Dispose
            Dim CMSH1 As MyFlu
            For Each CMSH1 In List
                CMSH1.Dispose()
            Next

            mBulle.Dispose()

            If TaSELRAZO IsNot Nothing Then
                TaSELRAZO.CloseTable()
            End If

        End Sub


        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' The default constructor runs first so every field has its default before
            ' MySerialiseur overwrites the stored values.
            Me.New()
            MySerialiseur.SetValues(Me, info, GetType(MyFlu), True, False)
        End Sub
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData, ICoucheMSH.GetObjectData
            ' Uses the same MySerialiseur arguments as the deserialization constructor so that
            ' writing and reading stay symmetric.
            MySerialiseur.GetValues(Me, info, GetType(MyFlu), True, False)
        End Sub

        Public Function CalqueNbOption() As Integer Implements ICalque.CalqueNbOption
            ' This count must match the cases handled in CalqueOptionName and CalqueSetOption, and
            ' CalqueHeight depends on it.
            Return 5
        End Function
        Public Function CalqueOptionName(Index As Integer) As String Implements ICalque.CalqueOptionName
            ' An index outside 0 to 4 matches no case, so the function returns Nothing.
            Select Case Index
                Case 0
                    Return "Générales"
                Case 1
                    Return "Flèches"
                Case 2
                    Return "Etiquettes"
                Case 3
                    Return "Discrétisation"
                Case 4
                    Return "Légende"
            End Select
        End Function
        Public Sub CalqueSetOption(Index As Integer) Implements ICalque.CalqueSetOption
            ' After an editor returns True, only the layer parts that the page can change are
            ' redrawn, and this happens before RedrawBMPFinal composes them. For example, the
            ' legend page does not redraw the flows.
            Select Case Index
                Case 0
                    If SetProprietes() = True Then
                        RedrawFlux()
                        RedrawEtiquettes()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 1
                    If mBack.SetFluxBackground() = True Then
                        ' Arrow background changes also have to be passed on to the items before
                        ' the flows are redrawn.
                        ChangeProprietesItems()
                        RedrawFlux()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 2
                    ' The label settings belong to the map, not to the layer, so the map's label
                    ' editor is opened and the map is passed to it.
                    If oC.mEtiquettes.SetProprietes(oC) = True Then
                        RedrawEtiquettes()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 3
                    ' The layer is viewed through IDiscretisable to reach that interface's
                    ' members.
                    Dim c As IDiscretisable = Me
                    If c.SetClasseQuartile = True Then
                        RedrawFlux()
                        RedrawLegende()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 4
                    Dim c As IDiscretisable = Me
                    If c.Intervals.SetLegende = True Then
                        RedrawLegende()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Only page 1 draws a preview, which fills the whole W by H area with the arrow
        ''' background. The other pages return a transparent bitmap, and the caller owns the result.
        ''' </summary>
        Public Function CalqueOptionVignette(Index As Integer, W As Short, H As Short) As Bitmap Implements ICalque.CalqueOptionVignette
            Dim Bmp As New Bitmap(W, H)
            Dim g As Graphics = Graphics.FromImage(Bmp)
            g.Clear(Color.Transparent)
            Select Case Index
                Case 0
                Case 1
                    Dim rect As New Rectangle(0, 0, W, H)
                    Dim gp As GraphicsPath
                    gp = New GraphicsPath
                    gp.AddRectangle(rect)
                    mBack.Back.Draw(g, gp)
                    gp.Dispose()
                Case 2
                Case 3
                Case 4
            End Select
            g.Dispose()
            Return Bmp
        End Function

        Public Function CalqueHeight() As Short Implements ICalque.CalqueHeight
            ' A 36 pixel header plus one 16 pixel row per option. With 5 options this gives 36 +
            ' 80 = 116.
            Return 36 + 16 * CalqueNbOption()
        End Function

        Public Function CalqueOptionHeight() As Short Implements ICalque.CalqueOptionHeight
            Return 16
        End Function

        Public Function CalqueIndexFromX(x As Short) As Short Implements ICalque.CalqueIndexFromX
            ' This inverts the CalqueHeight layout. For x = 70, (70 - 36) / 16 = 2.125, and Int
            ' gives 2, the labels page. Values below 36 give negative indexes, for example x = 30
            ' gives -1.
            Return Int((x - 36) / 16)
        End Function

    End Class




End Namespace
