' Holds one point of a point layer: its position comes from an MSH file, and its attribute values
' come from the row of the layer's TaSELRAZO table given by IndexPostionDansFichier. The parent
' layer oVs and the map oC are context that most methods read through: projection, table,
' variables, label bitmaps. Serialization skips both, so they must be set again after loading or
' cloning. RecalculBounds loads Coord from the MSH file, and SetValeur or SetCategorie read the
' classification cell into mValeur, mCategorie and mIsMissing. Drawing and label code then place
' the puce and labels at Coord converted to map space. GetXML and SetXML write and read back the
' puce and labels.
#Region "Imports"

Imports System.Drawing
Imports System.IO
Imports System.Xml
Imports System.ComponentModel
Imports System.Runtime.Serialization


Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Parseur.GeoProjections

Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Config
Imports SELRAZO.Graph

Imports SELRAZO.Carte.Formats.OpenPTS
Imports SELRAZO.Carte.Formats.MSH

Imports SELRAZO.Carte.Serialisation

Imports SELRAZO.Carte.Fonctions

#End Region


Namespace Couches.Points


    <Serializable()> _
    Public Class MyVille
        Implements ICoucheItemMSH, IItemDiscretisable

#Region "DECLARATION"

        ''' <summary>
        ''' Row key into both the layer's TaSELRAZO table and its MSH file; Row below treats it as
        ''' one-based.
        ''' </summary>
        Public IndexPostionDansFichier As Integer
        ''' <summary>
        ''' Stays True until SetValeur, SetCategorie or the IItemDiscretisable setter finds a usable
        ''' cell for this point.
        ''' </summary>
        Public mIsMissing As Boolean = True
        Public mValeur As Double = 0
        Public mCategorie As String = ""

        ''' <summary>
        ''' Excluded from both serializers, so a deserialized point has no map until ParentCarte is
        ''' set again.
        ''' </summary>
        <NonSerialized()> _
        <NonSerialisable()> _
        Public oC As MyCartes
        ''' <summary>
        ''' Also excluded from serialization; GetXML, SetIDIndex, SetValeur and SetCategorie
        ''' dereference it without a null check.
        ''' </summary>
        <NonSerialized()> _
        <NonSerialisable()> _
        Public oVs As MyVilles

        ''' <summary>
        ''' Tested by IsOnObject against real-world coordinates; Clone does not copy it.
        ''' </summary>
        Public Bounds As MyRectangleF

        Public Coord As New MyTriPoint
        Public ID As String
        Public mEtiquettes As New MyEtiquettes


        ''' <summary>
        ''' Default symbol; DrawPuce and DrawLegende use it only when mPuceSchema is Nothing.
        ''' </summary>
        Public Puce As New MyPuce
        Public mPuceSchema As Utilities.Dessin.MyPuce

        ''' <summary>
        ''' When True, RecalculBounds leaves Coord as it is.
        ''' </summary>
        Public IsDessine As Boolean = False

        <NonSerialized()> _
        <NonSerialisable()> _
        Public mIsVisibleEtiquette As Boolean

        'Gestion des clics
        'Liste des ID des fichiers SELRAZO jumeaux
        Public Successeurs As New ArrayList

        Public InfoBulleText As String = ""
        Public InfoImageFile As String = RenvoiFichier("IMAGES.carte1Quebec.jpg")
        Public InfoTextFile As String = RenvoiFichier("IMAGES.toto.txt")

        Public mMaxSizeInfo As Integer = 200

        Public mGroupes As New MyStringArray

#End Region

#Region "Créateur"

        Public Sub New()
        End Sub

#End Region

#Region "XML"

        ''' <summary>
        ''' Expects It positioned on a Point element. A label already in mEtiquettes under the same
        ''' Nom is updated in place; an unknown Nom creates and adds a new label, so labels absent
        ''' from the XML are kept.
        ''' </summary>
        Sub SetXML(ByVal It As XPath.XPathNodeIterator)
            Dim lIt As XPath.XPathNodeIterator

            lIt = It.Current.Select("Puce")
            If lIt.MoveNext = True Then
                Puce.mPuce.SetXML(lIt)
            End If

            lIt = It.Current.Select("Etiquettes")
            If lIt.MoveNext = True Then
                Dim lItEtiq As XPath.XPathNodeIterator
                lItEtiq = lIt.Current.Select("Etiquette")
                While lItEtiq.MoveNext = True
                    Dim name As String = lItEtiq.Current.GetAttribute("Nom", "")
                    If mEtiquettes.CleExiste(name) = True Then
                        Dim lEtq As MyEtiquette = mEtiquettes(name)
                        lEtq.SetXML(lItEtiq)
                    Else
                        Dim lEtq As New MyEtiquette
                        lEtq.mNom = name
                        lEtq.SetXML(lItEtiq)
                        mEtiquettes.Add(name, lEtq)
                    End If
                End While
            End If
        End Sub

        ''' <summary>
        ''' Writes a Point element with an Index attribute. The puce is written only when the layer
        ''' reports a changed background. Each label is written in full only when the layer says it
        ''' differs, otherwise as a bare element with just its Nom. Requires oVs to be set.
        ''' </summary>
        Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal Indice As Integer) As String
            Dim MyStringBuilder As New System.Text.StringBuilder
            Dim tab As String = ""
            For i = 1 To niveau
                tab = tab & vbTab
            Next
            ' Despite the name this is niveau+1 tabs, and the extra vbTab below gives niveau+2,
            ' matching the level passed to the full label XML; with niveau 1 the Point line gets
            ' one tab and a bare label line three.
            Dim tabmoinsun As String = tab & vbTab
            ' With IsHeader the XML declaration and a blank line come first, for writing a
            ' standalone document.
            If IsHeader = True Then
                MyStringBuilder.Append("<?xml version='1.0' encoding='UTF-8'?>")
                MyStringBuilder.Append(vbCrLf)
                MyStringBuilder.Append(vbCrLf)
            End If

            MyStringBuilder.Append(tab & "<Point Index='" & Indice.ToString & "'>" & vbCrLf)

            'ChangeBackground
            If oVs.HasBackgroundChanged(Me) Then
                MyStringBuilder.Append(Puce.mPuce.GetXML(False, niveau + 1))
            End If

            If mEtiquettes.Count > 0 Then
                SetBaliseOuvre(MyStringBuilder, niveau + 1, "Etiquettes")

                For Each R As DictionaryEntry In mEtiquettes
                    Dim lEti As MyEtiquette = R.Value
                    If oVs.HasEtiquetteChanged(R.Key, lEti) Then
                        MyStringBuilder.Append(lEti.GetXML(False, niveau + 2))
                    Else
                        ' The name is escaped so quotes or angle brackets in a label name cannot
                        ' break the attribute.
                        MyStringBuilder.Append(tabmoinsun & vbTab & "<Etiquette Nom='" & System.Security.SecurityElement.Escape(lEti.mNom) & "' />" & vbCrLf)
                    End If
                Next
                SetBaliseFerme(MyStringBuilder, niveau + 1, "Etiquettes")
            End If


            SetBaliseFerme(MyStringBuilder, niveau, "Point")
            Return MyStringBuilder.ToString
        End Function

#End Region

#Region "Propriétés"

        ''' <summary>
        ''' Identifiant and Ville both read and write the same ID field.
        ''' </summary>
        Public Property Identifiant() As String
            Get
                Return ID
            End Get
            Set(ByVal Value As String)
                ID = Value
            End Set
        End Property

        Public Property ParentCarte() As SELRAZO.Carte.Base.MyCartes
            Get
                Return oC
            End Get
            Set(ByVal value As SELRAZO.Carte.Base.MyCartes)
                oC = value
            End Set
        End Property

        ''' <summary>
        ''' The setter assigns an ICoucheMSH to a MyVilles field, relying on an implicit narrowing
        ''' conversion; any value that is not a MyVilles fails the cast at run time.
        ''' </summary>
        Public Property Parent() As SELRAZO.Carte.Base.ICoucheMSH
            Get
                Return oVs

            End Get
            Set(ByVal Value As SELRAZO.Carte.Base.ICoucheMSH)
                oVs = Value
            End Set
        End Property

        Public Property Categorie() As String
            Get
                Return mCategorie
            End Get
            Set(ByVal Value As String)
                mCategorie = Value
            End Set
        End Property

        Public Property Etiquettes() As MyEtiquettes
            Get
                Return mEtiquettes
            End Get
            Set(ByVal value As MyEtiquettes)
                mEtiquettes = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns Nothing, which reads as False for a Boolean, and the setter discards
        ''' its value, so SetAltitude always calls OpenPTS.
        ''' </summary>
        Public Property IsOpenPTS() As Boolean
            Get
                Return Nothing
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property

        <Description("Nom de la ville")> _
        <Category("Ville")> _
        Public Property Ville() As String
            Get
                Return ID
            End Get
            Set(ByVal Value As String)
                ID = Value
            End Set
        End Property

#End Region

#Region "Fonctions"

        Sub Rotate(ByVal R As Fonctions.TypeRotation)
        End Sub

        Sub GetProprietesFrom(ByVal R As MyPuce)
            Puce.GetProprietesFromPuce(R)
        End Sub


        ''' <summary>
        ''' Returns Nothing unless the layer, its table and its variables exist and the table has at
        ''' least IndexPostionDansFichier rows. Otherwise it loads this point's row text into
        ''' oVs.Vars and returns that object.
        ''' </summary>
        Function GetVars() As MyVariables Implements ICoucheItemMSH.GetVars
            If oVs IsNot Nothing AndAlso oVs.TaSELRAZO IsNot Nothing AndAlso oVs.TaSELRAZO.N >= IndexPostionDansFichier AndAlso oVs.Vars IsNot Nothing Then
                Dim tb() As String = oVs.TaSELRAZO.RecupLigneTexte(IndexPostionDansFichier)
                Dim lVars As MyVariables = oVs.Vars
                lVars.SetValues(tb, oVs.TaSELRAZO.mVariables)
                Return lVars
            End If
        End Function

        ''' <summary>
        ''' Nothing propagates: when GetVars fails this also returns Nothing.
        ''' </summary>
        Function GetVarsSup() As MyVariables Implements ICoucheItemMSH.GetVarsSup
            Dim lVar As MyVariables = GetVars()
            If lVar IsNot Nothing Then
                Return lVar.GetVarsSup
            End If
        End Function

        ''' <summary>
        ''' In VB an empty string equals Nothing, so both "" and Nothing come straight back
        ''' unchanged.
        ''' </summary>
        Function GetTexte(ByVal St As String) As String Implements ICoucheItemMSH.GetTexte
            If St = Nothing Then Return St

            Dim lT As String = St
            If oVs IsNot Nothing AndAlso oVs.TaSELRAZO IsNot Nothing AndAlso oVs.TaSELRAZO.N >= IndexPostionDansFichier AndAlso oVs.Vars IsNot Nothing Then
                Dim ligne() As String = oVs.TaSELRAZO.RecupLigneTexte(IndexPostionDansFichier)
                ' String.Replace matches prefixes, so a marker "&pop" would also rewrite the start
                ' of "&population"; the order of lTmp decides which variable wins such overlaps.
                Dim lTmp As MyVariables = oVs.Vars.TriVariablesLongueur
                lTmp.SetValues(ligne, oVs.TaSELRAZO.mVariables)

                ' Markers are matched case-sensitively against the lower-cased name, so "&Pop" in
                ' the macro is never replaced. The "= Nothing" checks stop as soon as the text
                ' becomes empty, returning Nothing rather than "".
                For I As Integer = 0 To lTmp.Count - 1
                    If lT = Nothing Then Return Nothing

                    Dim lVar As MyVariable = lTmp.Item(I)
                    If SELRAZO.Parseur.MyVariable.IsTypeNumeric(lVar.mType) Then
                        If lVar.Valeur <> Nothing Then
                            ' Numeric values use their culture string with commas turned into
                            ' dots, so 1,5 is inserted as "1.5".
                            lT = lT.Replace("&" & lVar.Nom.ToLower, lVar.Valeur.ToString.Replace(",", "."))
                        Else
                            lT = lT.Replace("&" & lVar.Nom.ToLower, "")
                            If lT = Nothing Then Return Nothing
                        End If
                        lT = lT.Replace("&label_" & lVar.Nom.ToLower, lVar.Label)
                    Else
                        lT = lT.Replace("&" & lVar.Nom.ToLower, lVar.Valeur)
                        If lT = Nothing Then Return Nothing
                        lT = lT.Replace("&label_" & lVar.Nom.ToLower, lVar.Label)
                    End If
                Next

            End If

            ' Runs after the variable loop, so a table column named "id" takes the "&id" markers
            ' before the point's own ID does.
            lT = lT.Replace("&id", ID)

            lT = RemplaceFormat(lT)

            Return lT
        End Function

        Function GetPosition() As MyTriPoint
            Return Coord
        End Function

        ''' <summary>
        ''' Converts the real-world Coord into map (PTPBox) coordinates through the parent map.
        ''' </summary>
        Function GetPositionCarte() As PointF
            Return oC.GetPTPBoxFromReelCoordonnees(Coord)
        End Function

        ''' <summary>
        ''' Converts the screen position to real-world coordinates and tests it against Bounds; any
        ''' miss falls through to the Function default of False.
        ''' </summary>
        Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean Implements ICoucheItemMSH.IsOnObject

            Dim m As MyTriPoint = oC.GetReelCoordonneesFromPTPBox(x, y)

            If Bounds.Contains(m.X, m.Y) Then
                Return True
            End If

        End Function

        ''' <summary>
        ''' Centres a rectangle the size of the puce on the point's map position: a point at
        ''' (100,50) with a 10x6 puce gives (95,47,10,6).
        ''' </summary>
        Function GetCarteBounds() As MyRectangleF
            Dim P As PointF = oC.GetPTPBoxFromReelCoordonnees(Coord)
            Dim R As New MyRectangleF(P.X - Puce.mPuce.Bounds.Width / 2, P.Y - Puce.mPuce.Bounds.Height / 2, Puce.mPuce.Bounds.Width, Puce.mPuce.Bounds.Height)
            Return R
        End Function

        ''' <summary>
        ''' Takes the ID from column Index+1 of this point's row. A failing read is swallowed and
        ''' leaves the previous ID.
        ''' </summary>
        Sub SetIDIndex(ByVal Index As Integer) Implements ICoucheItemMSH.SetIDIndex
            If oVs.TaSELRAZO IsNot Nothing Then

                Try
                    ID = oVs.TaSELRAZO.Cell(IndexPostionDansFichier, Index + 1)
                Catch ex As Exception

                End Try
            End If
        End Sub

        ''' <summary>
        ''' ResFiltre handler used by DrawEtiquette. It evaluates the filter expression with this
        ''' row's attribute values and writes the outcome to Resultat. When the layer or table is
        ''' missing, Resultat is left as the caller passed it.
        ''' </summary>
        Public Sub Etiquette_ResFiltre(ByVal Filtre As String, ByRef Resultat As Boolean)

            If oVs IsNot Nothing AndAlso oVs.TaSELRAZO IsNot Nothing Then
                Dim lP As New SELRAZO.Parseur.ClasseParseur
                Dim lVar As SELRAZO.Parseur.MyVariables = oVs.TaSELRAZO.VariablesAttributs
                Dim ligne() As String = oVs.TaSELRAZO.RecupLigneTexte(IndexPostionDansFichier)
                lVar.SetValues(ligne)

                lP.PasseVariables(lVar, oVs.TaSELRAZO.EncodeIN)

                lP.Phrase = Filtre
                lP.Calcule()

                If IsNumeric(lP.Resultat) Then
                    ' Negating changes only the sign: any nonzero numeric result becomes True and
                    ' 0 becomes False, so "1" and "-1" both pass.
                    Resultat = -CInt(lP.Resultat)
                Else
                    Resultat = False
                End If

            End If

        End Sub

        ''' <summary>
        ''' Wrapper that swallows any exception from SetValeur, such as a missing layer or a bad
        ''' column index, leaving whatever fields were already assigned.
        ''' </summary>
        Sub SetValeurIndex()
            Try
                SetValeur()
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' mValeurIndex of -1 means the layer has no value column, and the point is marked missing.
        ''' For a numeric column, an empty cell or a lone "," is missing, and text CDbl cannot parse
        ''' gives 0 and missing. For a C column the cell goes to mCategorie. For any other type
        ''' nothing changes.
        ''' </summary>
        Sub SetValeur()
            If oVs.mValeurIndex = -1 Then
                mValeur = 0
                mIsMissing = True
                Exit Sub
            End If

            If SELRAZO.Parseur.MyVariable.IsTypeNumeric(oVs.Vars.Item(oVs.mValeurIndex).mType) Then

                ' The +1 shifts the zero-based variable index to the table's column numbering, as
                ' in SetIDIndex.
                Dim lTmp As String = oVs.TaSELRAZO.Cell(IndexPostionDansFichier, oVs.mValeurIndex + 1)
                If lTmp = Nothing Or lTmp = "," Then
                    mValeur = 0
                    mIsMissing = True
                Else
                    Try
                        ' CDbl follows the current culture, so whether "1.5" or "1,5" parses
                        ' depends on the machine settings.
                        mValeur = CDbl(lTmp)
                        mIsMissing = False

                    Catch ex As Exception
                        mValeur = 0
                        mIsMissing = True
                    End Try
                End If

            ElseIf oVs.Vars.Item(oVs.mValeurIndex).mType = SELRAZO.Parseur.MyVariable.TypeDeVariable.C Then
                Dim lTmp As String = oVs.TaSELRAZO.Cell(IndexPostionDansFichier, oVs.mValeurIndex + 1)
                If lTmp <> Nothing Then
                    Try
                        mCategorie = lTmp
                        mIsMissing = False
                        If mCategorie = "" Then
                            mIsMissing = True
                        End If
                    Catch ex As Exception
                        mIsMissing = True
                    End Try
                Else
                    mIsMissing = True
                End If

            End If
        End Sub

        ''' <summary>
        ''' Same exception-swallowing wrapper as SetValeurIndex, for SetCategorie.
        ''' </summary>
        Sub SetCategorieIndex()
            Try
                SetCategorie()
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Reads the value cell as a category whatever its type. An empty cell is missing, and ","
        ''' counts as missing only when the column is numeric. With no value column it clears
        ''' mValeur, not mCategorie.
        ''' </summary>
        Sub SetCategorie()
            If oVs.mValeurIndex = -1 Then
                mValeur = 0
                mIsMissing = True
                Exit Sub
            End If

            Dim lTmp As String = oVs.TaSELRAZO.Cell(IndexPostionDansFichier, oVs.mValeurIndex + 1)
            If lTmp <> Nothing Then
                Try
                    mCategorie = lTmp
                    mIsMissing = False
                    If mCategorie = "" Then
                        mIsMissing = True
                        Exit Sub
                    End If

                    If mCategorie = "," And SELRAZO.Parseur.MyVariable.IsTypeNumeric(oVs.Vars.Item(oVs.mValeurIndex).mType) Then
                        mIsMissing = True
                    End If
                Catch ex As Exception
                    mIsMissing = True
                End Try
            Else
                mIsMissing = True
            End If


        End Sub

        Sub OpenPTS() Implements ICoucheItemMSH.OpenPTS
        End Sub

        Sub ClosePTS() Implements ICoucheItemMSH.ClosePTS
        End Sub

        Sub OpenPath() Implements ICoucheItemMSH.OpenPath
        End Sub

        ''' <summary>
        ''' Only works when MyTelechargement reports a connection and the map has a projection;
        ''' otherwise it returns False and leaves Z untouched.
        ''' </summary>
        Function SetAltitude() As Boolean
            If MyTelechargement.IsConnected = True Then
                If IsOpenPTS = False Then
                    OpenPTS()
                End If

                If oC.mProjection Is Nothing Then Return False

                Dim Coord2 As MyTriPoint
                ' Coord is first re-projected into projection 1000, in map coordinates, because
                ' getAltitude is called with that transformed X and Y.
                Dim lProjOSM As IProjection = Projections.ProjByID(1000)
                lProjOSM.TypeCoord = IProjection.TypeCoordonnees.CoordCarte
                Coord2 = Coord.GetTransfromProjection(oC.mProjection, lProjOSM)

                Coord.Z = SELRAZO.Carte.Couches.Traces.MyTraceGPS.getAltitude(Coord2.X, Coord2.Y)
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Reloads Coord from the layer's MSH file. It requires the source file to exist on disk
        ''' and the MSH reader to be set, and it is skipped once IsDessine is True. Read failures
        ''' are swallowed and keep the old Coord.
        ''' </summary>
        Sub RecalculBounds()
            If IsDessine = True Then Exit Sub

            ' Case Is3D matches the constant True, so the Select chooses Point for 2D layers and
            ' Point3D for 3D ones.
            Const Is3D As Boolean = True

            If oVs IsNot Nothing AndAlso System.IO.File.Exists(oVs.FichierSourceMSH) AndAlso oVs.MSH IsNot Nothing Then
                Try
                    Select Case oVs.mIs3D
                        Case False
                            Coord = oVs.MSH.GetPoint(oVs.FichierSourceMSH, IndexPostionDansFichier, oC.OrigineBounds, MyMSH.ShapesEnum.Point, oC.mProjection, oC.IsReflected)
                        Case Is3D
                            Coord = oVs.MSH.GetPoint(oVs.FichierSourceMSH, IndexPostionDansFichier, oC.OrigineBounds, MyMSH.ShapesEnum.Point3D, oC.mProjection, oC.IsReflected)
                    End Select

                Catch ex As Exception

                End Try
            End If

        End Sub

#End Region

#Region "Draw"

        Sub Draw(ByVal g As Graphics) Implements ICoucheItemMSH.Draw
        End Sub

        ''' <summary>
        ''' Centres the symbol in the legend box, preferring mPuceSchema: a box at (10,20) sized
        ''' 40x30 draws at (30,35).
        ''' </summary>
        Sub DrawLegende(ByVal g As System.Drawing.Graphics, ByVal RealScreenBounds As System.Drawing.RectangleF) Implements ICoucheItemMSH.DrawLegende
            If mPuceSchema IsNot Nothing Then
                mPuceSchema.Draw(g, CInt(RealScreenBounds.X + RealScreenBounds.Width / 2), CInt(RealScreenBounds.Y + RealScreenBounds.Height / 2))
            Else
                Puce.Draw(g, CInt(RealScreenBounds.X + RealScreenBounds.Width / 2), CInt(RealScreenBounds.Y + RealScreenBounds.Height / 2))
            End If
        End Sub

        ''' <summary>
        ''' Uses Coord directly as drawing coordinates, with no map conversion, and skips points
        ''' outside the visible clip.
        ''' </summary>
        Sub DrawIcone(ByVal g As Graphics)
            Dim C As MyTriPoint = GetPosition()

            If g.VisibleClipBounds.Contains(C.X, C.Y) Then
                With Puce.mPuce
                    .mBack.Back.mIcone.Draw(g, C.X, C.Y, .mBack)
                End With
            End If
        End Sub

        ''' <summary>
        ''' mPuceSchema is drawn without the clip test; only the default puce is culled when it
        ''' falls outside the visible area.
        ''' </summary>
        Sub DrawPuce(ByVal g As Graphics)
            Dim C As MyTriPoint = GetPosition()

            If mPuceSchema IsNot Nothing Then
                mPuceSchema.Draw(g, C.X, C.Y)
            Else
                If g.VisibleClipBounds.Contains(C.X, C.Y) Then
                    Puce.Draw(g, C.X, C.Y)
                End If
            End If
        End Sub

        Sub DrawPuce(ByVal g As Graphics, ByVal P As Utilities.Dessin.MyPuce)
            Dim C As MyTriPoint = GetPosition()

            If g.VisibleClipBounds.Contains(C.X, C.Y) Then
                P.Draw(g, C.X, C.Y)
            End If
        End Sub

        ''' <summary>
        ''' Default property: Me(id) reads one flag shared by all labels, whatever ID is passed.
        ''' Setting it applies only when the label exists, and hiding a label also clears its
        ''' REtiquette.
        ''' </summary>
        Default Public Property IsVisibleEtiquette(ByVal ID As String) As Boolean
            Get
                Return mIsVisibleEtiquette
            End Get
            Set(ByVal value As Boolean)
                If mEtiquettes.CleExiste(ID) = True Then
                    If value = False Then
                        mEtiquettes(ID).REtiquette = Nothing
                    End If
                    mIsVisibleEtiquette = value
                End If
            End Set

        End Property

        ''' <summary>
        ''' Returns an empty region when the label has no text, is not displayed, resolves to empty
        ''' text or lies outside the clip. Otherwise it builds the label bitmap with SetRetiquette
        ''' and returns the region covered by the text.
        ''' </summary>
        Function GetRegionEtiquette(ByVal g As Graphics, ByVal ID As String) As Region
            Dim RectangleMap As RectangleF = g.ClipBounds
            'Gestion des etiquettes
            Dim Etiq As MyEtiquette = mEtiquettes(ID)

            If Etiq IsNot Nothing Then
                If Etiq.MacroTexte = "" And Etiq.Texte = "" Then Return New Region

                If Etiq.IsAffiche = False Then Return New Region

                Dim lP As PointF = GetPositionCarte()

                Etiq.PositionTemporaire = New Point(lP.X, lP.Y)
                ' The text builder needs the table and row before GetTexte can resolve this
                ' point's values.
                Etiq.mT.TaSELRAZO = oVs.TaSELRAZO
                Etiq.mT.IndexPositionDansFichier = IndexPostionDansFichier

                Etiq.Texte = Etiq.mT.GetTexte(Etiq.MacroTexte)

                If Etiq.Texte <> "" Then
                    If RectangleMap.Contains(lP.X, lP.Y) = False Then Return New Region

                    Etiq.SetRetiquette(g, Etiq.Texte)

                    Return Etiq.mT.GetRegion(g, CInt(lP.X), CInt(lP.Y))
                End If
            End If

            Return New Region()
        End Function

        ''' <summary>
        ''' RealScreenBounds is not used; this overload always runs the label filter before drawing.
        ''' </summary>
        Sub DrawEtiquette(ByVal g As Graphics, ByVal ID As String, ByVal RealScreenBounds As RectangleF) Implements ICoucheItemMSH.DrawEtiquette
            DrawEtiquette(g, ID, False)
        End Sub

        Sub DrawEtiquette(ByVal g As Graphics, ByVal ID As String, ByVal IsFiltreApplied As Boolean) Implements ICoucheItemMSH.DrawEtiquette
            ' Clears any previous label bitmap before the checks below. A label that may not
            ' overlap is skipped when the point falls on the inset, tested only when the map has
            ' no RectangleEncart.
            If oC Is Nothing Then Exit Sub

            Dim Etiq As MyVilleEtiquette = mEtiquettes(ID)

            If Etiq IsNot Nothing Then

                Dim Pt As PointF = oC.GetPTPBoxFromReelCoordonnees(Coord)

                Etiq.REtiquette = Nothing

                'Gestion de l'encart
                If Etiq.IsChevauchement = False Then
                    If oC.RectangleEncart Is Nothing Then
                        If oC.mEncart.IsOnEncart(Pt.X, Pt.Y) = True Then
                            Exit Sub
                        End If
                    End If
                End If

                If Etiq.MacroTexte = "" And Etiq.Texte = "" Then Exit Sub

                If IsFiltreApplied = False Then
                    ' The handler is attached only for this call so that AppliquerFiltre evaluates
                    ' the filter against this point's row. It is removed at once, so handlers do
                    ' not pile up across points.
                    AddHandler Etiq.mT.ResFiltre, AddressOf Etiquette_ResFiltre
                    Etiq.mT.AppliquerFiltre()
                    RemoveHandler Etiq.mT.ResFiltre, AddressOf Etiquette_ResFiltre
                End If

                If Etiq.IsAffiche = False Then Exit Sub

                Etiq.mT.TaSELRAZO = oVs.TaSELRAZO
                Etiq.mT.IndexPositionDansFichier = IndexPostionDansFichier

                Etiq.Texte = Etiq.mT.GetTexte(Etiq.MacroTexte)

                If Etiq.Texte <> "" Then
                    ' Draws with the export font, then swaps back to the display font, so the
                    ' label keeps its screen font after drawing.
                    Etiq.F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(Etiq.F)
                    ' The label gets the puce width, letting it offset itself from the symbol.
                    Etiq.EpObjet = Puce.mPuce.Bounds.Width
                    Etiq.Draw(g, Pt.X, Pt.Y)
                    Etiq.F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(Etiq.F)
                End If
            End If

        End Sub

#Region "Gestion des clics"

        ''' <summary>
        ''' True if any label is hit; otherwise the loop ends and the Function default False is
        ''' returned.
        ''' </summary>
        Function IsOnEtiquette(ByVal PositionSouris As Point) As Boolean Implements ICoucheItemMSH.IsOnEtiquette
            For Each R As DictionaryEntry In mEtiquettes
                If IsOnEtiquette(R.Key, PositionSouris) = True Then
                    Return True
                End If
            Next
        End Function

        Function IsOnEtiquette(ByVal ID As String, ByVal PositionSouris As Point) As Boolean
            Dim lEtiquette As IEtiquettes
            lEtiquette = mEtiquettes(ID)
            ' A hit needs all of these: the label is displayed, the shared visibility flag is on,
            ' it has macro text, and the map holds a visible bitmap under its ID.
            If lEtiquette.IsAffiche = True AndAlso Me(lEtiquette.ID) = True AndAlso lEtiquette.MacroTexte <> Nothing AndAlso oVs.oC.ListeBMP(lEtiquette.ID) IsNot Nothing Then
                If oVs.oC.ListeBMP(lEtiquette.ID).IsVisible = True AndAlso lEtiquette.IsOnEtiquette(PositionSouris) = True Then
                    Return True
                End If
            End If

        End Function

        ''' <summary>
        ''' Returns the first label under the mouse in dictionary order, or Nothing when none is
        ''' hit.
        ''' </summary>
        Function GetEtiquette(ByVal PositionSouris As Point) As IEtiquettes Implements ICoucheItemMSH.GetEtiquette
            For Each R As DictionaryEntry In mEtiquettes
                Dim Eti As IEtiquettes = R.Value
                If IsOnEtiquette(R.Key, PositionSouris) = True Then
                    Return GetEtiquette(R.Key, PositionSouris)
                End If

            Next
        End Function

        Function GetEtiquette(ByVal ID As String, ByVal PositionSouris As Point) As IEtiquettes
            Dim lEtiquette As IEtiquettes
            lEtiquette = mEtiquettes(ID)
            If lEtiquette.IsAffiche = True AndAlso Me(lEtiquette.ID) = True AndAlso lEtiquette.MacroTexte <> Nothing AndAlso oVs.oC.ListeBMP(lEtiquette.ID) IsNot Nothing Then
                If oVs.oC.ListeBMP(lEtiquette.ID).IsVisible = True AndAlso lEtiquette.IsOnEtiquette(PositionSouris) = True Then
                    Return lEtiquette
                End If
            End If

        End Function

#End Region

#End Region

#Region "Clone - Serialisation - Dispose"

        ''' <summary>
        ''' oC, oVs, Bounds and the label-visibility flag are not copied, so the clone needs
        ''' ParentCarte and Parent set before any method that reads them.
        ''' </summary>
        Function Clone() As Object Implements ICoucheItemMSH.Clone

            Dim R As New MyVille
            R.IndexPostionDansFichier = IndexPostionDansFichier
            R.mValeur = mValeur
            R.mCategorie = mCategorie
            R.mIsMissing = mIsMissing
            R.ID = ID

            R.mEtiquettes = mEtiquettes.Clone
            R.Puce = DirectCast(Puce.Clone(), MyPuce)
            If mPuceSchema IsNot Nothing Then
                R.mPuceSchema = DirectCast(mPuceSchema.Clone(), Utilities.Dessin.MyPuce)
            End If

            R.IsDessine = IsDessine
            R.Coord = DirectCast(Coord.Clone(), MyTriPoint)

            R.InfoBulleText = InfoBulleText
            R.InfoTextFile = InfoTextFile
            R.InfoImageFile = InfoImageFile
            R.mMaxSizeInfo = mMaxSizeInfo

            R.Successeurs = DirectCast(Successeurs.Clone(), ArrayList)

            R.mGroupes = mGroupes.Clone

            Return R
        End Function

        ''' <summary>
        ''' Only the symbol objects of the two puces are disposed; the puce objects themselves stay
        ''' usable.
        ''' </summary>
        Sub Dispose() Implements ICoucheItemMSH.Dispose
            mGroupes.Clear()
            If Puce.mPuce IsNot Nothing AndAlso Puce.mPuce.mSymbol IsNot Nothing Then
                Puce.mPuce.mSymbol.Dispose()
            End If
            If mPuceSchema IsNot Nothing AndAlso mPuceSchema.mSymbol IsNot Nothing Then
                mPuceSchema.mSymbol.Dispose()
            End If

        End Sub

        ''' <summary>
        ''' Calls the parameterless constructor first so field initialisers run before SetValues
        ''' fills fields from the stream; GetObjectData writes the matching values.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyClass.New()
            SetValues(Me, info)
        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            GetValues(Me, info)
        End Sub

#End Region


#Region "Variables"

        ''' <summary>
        ''' Sets the category and missing flag directly, without reading the table.
        ''' </summary>
        Public Sub SetCategorie(ByVal Value As String, ByVal IsMissing As Boolean) Implements IItemDiscretisable.SetCategorie
            mCategorie = Value
            mIsMissing = IsMissing
        End Sub

#End Region

#Region "IQuadObject"

        ''' <summary>
        ''' Real-world box of the puce footprint: the symbol rectangle is centred on the map
        ''' position, then converted back with GetReelBoundsFromPTPBox. Assigned values are ignored.
        ''' </summary>
        Private Property Bounds1 As MyRectangleF Implements IQuadObject.Bounds
            Get
                Dim C As PointF = oC.GetPTPBoxFromReelCoordonnees(Coord)
                Dim R As New RectangleF(C.X - Puce.mPuce.Bounds.Width / 2, C.Y - Puce.mPuce.Bounds.Height / 2, Puce.mPuce.Bounds.Width, Puce.mPuce.Bounds.Height)
                Dim BX As MyRectangleF = oC.GetReelBoundsFromPTPBox(R)
                Return BX
            End Get
            Set(ByVal value As MyRectangleF)
            End Set
        End Property

        Public Event BoundsChanged As EventHandler Implements IQuadObject.BoundsChanged

#End Region

#Region "ICoucheItem"

        ''' <summary>
        ''' Zero-based form of IndexPostionDansFichier: position 5 gives row 4.
        ''' </summary>
        Public ReadOnly Property Row As Integer
            Get
                Return IndexPostionDansFichier - 1
            End Get
        End Property

#End Region

    End Class

End Namespace
