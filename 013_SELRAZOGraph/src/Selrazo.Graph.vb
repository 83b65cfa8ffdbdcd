' Declares the contracts shared by graph components and a module of shared helpers. ICalque
' exposes indexed layer options with thumbnails. IGraphItem defines every drawable item: its type,
' group, visibility, geometry, scale, drawing, cloning, syntax text and byte I/O. The smaller
' interfaces add axis-label values, text labels, legends and bullets. The module holds the editing
' mode shared across the assembly, a gradient enum, and helpers that overlay objects from an MMG
' file, turn colors into names and back, and format time spans.
Imports Selrazo.Windows.Forms
Imports Selrazo.Utilities.Fonctions
Imports Selrazo.Parseur
Imports Selrazo.Utilities

Imports Selrazo.Utilities.Dessin


Public Interface ICalque
    Function CalqueNbOption() As Integer
    Function CalqueOptionName(ByVal Index As Integer) As String
    Sub CalqueSetOption(ByVal Index As Integer)
    Function CalqueOptionVignette(ByVal Index As Integer, ByVal W As Short, ByVal H As Short) As Bitmap
    Function CalqueHeight() As Short
    Function CalqueOptionHeight() As Short
    ''' <summary>
    ''' Maps a horizontal pixel position to an option index, for example to pick the option under
    ''' the mouse in a strip of vignettes.
    ''' </summary>
    Function CalqueIndexFromX(ByVal x As Short) As Short
End Interface

Public Interface IGraphItem

    ''' <summary>
    ''' Liste des différents types de composants d'un Graphics
    ''' </summary>
    Enum TypeItem
        Ligne
        Abscisse
        Ordonnee
        GradX
        GradY
        Spline
        Label
        LabelAbscisse
        LabelOrdonnee
        Titre
        Barre
        Cercle
        Point
        Slice
        Cadre
        Radar
        Pie
        ''' <summary>
        ''' The members before Aucun take the implicit values 0 (Ligne) through 16 (Pie).
        ''' ILabelAxe.TypeLabel copies LabelAbscisse (7) and LabelOrdonnee (8), so reordering these
        ''' members changes both enums.
        ''' </summary>
        Aucun = 99
    End Enum


#Region "Propriétes"
    ReadOnly Property Type() As TypeItem
    ReadOnly Property Name() As String
    Property Nom() As String

    'Parametres graphique    
    Property ArrierePlan() As MyBackground

    Property Back() As MyInterieur
    Property Bord() As MyBord

    'Groupes de superposition
    Property Groupe() As Integer      '0 : graphique/axes
    '1 : superposable/sablier

    'Visibilité
    Property IsVisible() As Boolean

    'Parties Utiles
    Property Pts() As PointF()      'Trace, graduations, moyenne SD, labels...
    Property RectGraph() As RectangleF
    Property RectTitre() As RectangleF
    Property RectGauche() As RectangleF
    Property RectBas() As RectangleF
    Property RectCentre() As RectangleF
    Property RectVrai() As RectangleF

    Property Rect() As Rectangle
#End Region


    Event Infolog(ByVal Info As String)
    Sub onInfolog(ByVal Info As String)

    Event AffichePanel(ByVal Index As Short, ByVal Info As String)
    Sub onAffichePanel(ByVal Index As Short, ByVal Info As String)

    'Zoom
    Property RapportImpression() As Single

    'Echelle
    Property Unite() As PointF
    Property Coord1() As PointF
    Property Coord2() As PointF

    'Coordonnees
    Property X() As Single
    Property Y() As Single
    Property Height() As Single
    Property Width() As Single

    'Proprietes Chron
    Property Min() As PointF
    Property Max() As PointF
    Property Rapport() As PointF

    Event VisibleChange(ByVal Sender As IGraphItem, ByVal Visible As Boolean)

    Sub Draw(ByVal g As Graphics)
    ''' <summary>
    ''' ListeObj's group propagation uses the per-type GetProprietesFrom of sub-objects rather than
    ''' this item-level method.
    ''' </summary>
    Sub GetProprietesFrom(ByVal It As IGraphItem)

    Function Clone() As Object
    Function GetSyntaxe() As String
    Function GetSyntaxeBackground() As String

    Function GetFromBytes(ByVal B() As Byte, ByVal Index As Integer) As Integer
    Sub WriteBytes(ByVal FW As System.IO.BinaryWriter)
    Sub Translate(ByVal Trans As PointF)

End Interface

Public Interface ILabelAxe

    ''' <summary>
    ''' The values are taken from IGraphItem.TypeItem, so casting a TypeLabel to TypeItem gives the
    ''' matching item type.
    ''' </summary>
    Enum TypeLabel
        LabelAbscisse = IGraphItem.TypeItem.LabelAbscisse
        LabelOrdonnee = IGraphItem.TypeItem.LabelOrdonnee
    End Enum

    'Interval de temps
    Enum TypeStep
        Normal
        Secondes
        Minutes
        Heures
        Jours
        Mois
        Annees
    End Enum

    Property RefValue() As Double
    Property Values() As MySerie
    Function GetSyntaxeLabelAxe() As String

End Interface

Public Interface ILabel
    Property Texte() As MyTexte
    Property Offset() As Point
    Property Marge() As Size
    Function GetSyntaxeTexte() As String
End Interface

Public Interface ILegende
    Sub DrawLegende(ByVal g As Graphics)
    Function GetLegendNbItem() As Integer
    Function GetLegendWidth(ByVal g As Graphics) As Integer
End Interface

Public Interface IPuceable
    Property IsPoint() As Boolean
    Property Puce() As MyPuce
    Function GetSyntaxePuce() As String
End Interface

Public Module m_Declarations
    Friend Enum ModificationMode
        Normal
        DeplacementObjet
        DeplacementLegende
    End Enum
    ''' <summary>
    ''' Editing mode shared at module level by the whole assembly; it starts at Normal.
    ''' </summary>
    Friend mMode As ModificationMode = ModificationMode.Normal

    Public Enum TypeDegrade
        Horizontal
        Vertical
        ''' <summary>
        ''' Aucun is pinned to 3, so the value 2 is unused and the members after it continue at 4, 5
        ''' and 6.
        ''' </summary>
        Aucun = 3
        CentreVertical
        CentreHorizontal
        Radial
    End Enum

    ''' <summary>
    ''' An empty path does nothing. Otherwise the MMG file is loaded, its graph's
    ''' AddObjectsFromGraph receives the target Graph, and the target is finalized with EndGraph. A
    ''' missing graph and any exception both show the same message.
    ''' </summary>
    Friend Sub SuperposeATTRIBUTS(ByVal Graph As Selrazo.Graph.MyGraph, ByVal Path As String)

        If Path <> "" Then
            Try
                Dim MonFichier As New Selrazo.Graph.Formats.MyMMG

                MonFichier.Lance(Path)
                If MonFichier.Graph IsNot Nothing Then

                    MonFichier.Graph.AddObjectsFromGraph(Graph)

                    Graph.EndGraph()
                    ' The loaded graph is disposed only after its objects have been handed over.
                    MonFichier.Graph.Dispose()
                Else
                    MsgBox("Le fichier " & Path & " n'est pas un graphique MMG valide", MsgBoxStyle.Information, "Attention")
                End If


            Catch ex As Exception
                MsgBox("Le fichier " & Path & " n'est pas un graphique MMG valide", MsgBoxStyle.Information, "Attention")
                Exit Sub
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Color.ToString gives "Color [Red]", which becomes "COLOR [RED]" and then "RED". An unnamed
    ''' color yields its component list, such as "A=255, R=10, G=20, B=30".
    ''' </summary>
    Public Function StringColor(ByVal Col As Color) As String
        Dim Res As String = Col.ToString.ToUpper
        Res = Res.Replace("COLOR", "").Replace("[", "").Replace("]", "").Trim
        Return Res
    End Function

    ''' <summary>
    ''' For an unknown name Color.FromName returns a color instead of throwing. The Catch mainly
    ''' covers a Nothing string, whose Trim throws, and returns Blue.
    ''' </summary>
    Public Function ColorFromName(ByVal StrColor As String) As Color
        Try
            Return Color.FromName(StrColor.Trim)
        Catch ex As Exception
            Return Color.Blue
        End Try
    End Function

    ''' <summary>
    ''' Produces "hh:mm:ss,mmm" from whole units without rolling hours into days. For example, 1 h 2
    ''' min 3.045 s gives h=1, m=62-60=2, s=3723-3600-120=3, ms=3723045-3600000-120000-3000=45, and
    ''' the result is "01:02:03,045". Every part must fit Int16, which limits hours to 32767.
    ''' </summary>
    Public Function FormatIntervalTemps(ByVal TSpan As TimeSpan) As String
        Dim h As Int16 = Math.Floor(TSpan.TotalHours)
        Dim m As Int16 = Math.Floor(TSpan.TotalMinutes) - (60 * h)
        Dim s As Int16 = Math.Floor(TSpan.TotalSeconds) - (3600 * h) - (60 * m)
        ' The Long literal keeps h times 3600000 from overflowing Integer once h passes about 596.
        Dim ms As Int16 = Math.Floor(TSpan.TotalMilliseconds) - (3600000L * h) - (60000 * m) - (1000 * s)

        Dim StH As String = h.ToString
        Dim StM As String = m.ToString
        Dim StS As String = s.ToString
        Dim StMs As String = ms.ToString

        If StH.Length = 1 Then StH = "0" & StH
        If StM.Length = 1 Then StM = "0" & StM
        If StS.Length = 1 Then StS = "0" & StS
        ' After this line the length is 3, so the next test pads only two-digit values: 5 becomes
        ' "005" and 45 becomes "045".
        If StMs.Length = 1 Then StMs = "00" & StMs
        If StMs.Length = 2 Then StMs = "0" & StMs

        Return StH & ":" & StM & ":" & StS & "," & StMs
    End Function

End Module
