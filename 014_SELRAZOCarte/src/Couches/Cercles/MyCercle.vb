' A map-layer item for one circle: it holds a centre and radius loaded from an MSH source file, a
' row index into the parent layer's data table, a background style and a set of labels. The parent
' layer held in oP supplies the table, the variable list, the coordinate converter and the source
' file, so most methods need oP set before they are called. Values and categories for
' classification are read from this item's row in the parent's value column. Label text is built
' by replacing "&name" tokens with that row's data. Drawing and hit testing use Bounds, while the
' XML methods persist only background and label settings.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Formats.MSH
Imports SELRAZO.Utilities.Dessin
Namespace Couches.Cercles
''' <summary>
''' Serialized through GetObjectData and the protected constructor; fields marked NonSerialized,
''' such as the parent link, are lost on the way and must be set again.
''' </summary>
<Serializable()> <VBA(False)> Public Class MyCercle
    Implements ICoucheItemMSH, IItemDiscretisable
    ''' <summary>
    ''' Row number in the parent's table, passed as is to Cell and RecupLigneTexte; RecalculBounds
    ''' and Row subtract one to get a zero-based shape index.
    ''' </summary>
    Public IndexPostionDansFichier As Integer
    ''' <summary>
    ''' Starts True, and stays True until SetValeur or SetCategorie finds a usable cell.
    ''' </summary>
    Public mIsMissing As Boolean = True
    Public mValeur As Double = 0
    Public mCategorie As String = ""
    Public ID As String

    Public mBack As MyPathBackground = New MyPathBackground("Legende")
    ''' <summary>
    ''' When set, Draw shows this symbol at the centre instead of filling the disc.
    ''' </summary>
    Public mPuceSchema As MyPuce
    Public mEtiquettes As New MyEtiquettes

    ''' <summary>
    ''' Labels are matched by their Nom attribute: an existing label of that name is updated in
    ''' place, otherwise a new circle label is created and added. A repeated name in the XML
    ''' therefore updates the same label twice.
    ''' </summary>
    Public Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator)
        Dim It1 As System.Xml.XPath.XPathNodeIterator
        '<Background >
        It1 = It.Current.Select("Background")
        If It1.MoveNext Then
            mBack.SetXML(It1)
        End If
        'Etiquettes
        It1 = It.Current.Select("Etiquettes")
        If It1.MoveNext Then
            Dim It2 As System.Xml.XPath.XPathNodeIterator
            It2 = It1.Current.Select("Etiquette")
            While It2.MoveNext
                Dim Nom As String = It2.Current.GetAttribute("Nom", "")
                If mEtiquettes.CleExiste(Nom) Then
                    Dim k As MyEtiquette = mEtiquettes(Nom)
                    k.SetXML(It2)
                Else
                    Dim k As New MyCercleEtiquette
                    k.mNom = Nom
                    k.SetXML(It2)
                    mEtiquettes.Add(Nom, k)
                End If
            End While
        End If
    End Sub
    ''' <summary>
    ''' Centre in real coordinates; RecalculBounds also takes the radius from its Z component.
    ''' </summary>
    Public Coord As MyTriPoint
    Public Rayon As Double
    ''' <summary>
    ''' Indentation is one tab per level: with niveau 1, the Cercle tag gets one tab, nested
    ''' sections are written at level 2 and name-only label stubs get three tabs. Indice becomes the
    ''' Index attribute.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal Indice As Integer) As String
        Dim Texte As New Text.StringBuilder
        Dim esp As String = "", esp1 As String
        For i As Integer = 1 To niveau
            esp &= vbTab
        Next
        esp1 = esp & vbTab
        If IsHeader Then
            Texte.Append("<?xml version='1.0' encoding='UTF-8'?>")
            Texte.Append(vbCrLf)
            Texte.Append(vbCrLf)
        End If
        Texte.Append(esp & "<Cercle Index='" & Indice.ToString & "'>" & vbCrLf)

        ' The background is written only when the parent reports it differs; otherwise it is left
        ' out entirely.
        If oP.HasBackgroundChanged(Me) Then
            Texte.Append(mBack.GetXML(False, niveau + 1))
        End If
        'etiquette
        Dim c As DictionaryEntry, et As MyEtiquette
        If mEtiquettes.Count > 0 Then
            SELRAZO.Config.MyXML.SetBaliseOuvre(Texte, niveau + 1, "Etiquettes")
            For Each c In mEtiquettes
                et = c.Value
                ' Unchanged labels are still written as name-only stubs, so SetXML recreates or
                ' finds them by name; Escape protects quotes and angle brackets in the name.
                If oP.HasEtiquetteChanged(c.Key, et) Then
                    Texte.Append(et.GetXML(False, niveau + 2))
                Else
                    Texte.Append(esp1 & vbTab & "<Etiquette Nom='" & System.Security.SecurityElement.Escape(et.mNom) & "' />" & vbCrLf)
                End If
            Next
            SELRAZO.Config.MyXML.SetBaliseFerme(Texte, niveau + 1, "Etiquettes")
        End If
        SELRAZO.Config.MyXML.SetBaliseFerme(Texte, niveau, "Cercle")

        Return Texte.ToString
    End Function

    Public Property Identifiant() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property
    ''' <summary>
    ''' Not serialized, so it is Nothing after deserialisation or Clone until the layer assigns it
    ''' again.
    ''' </summary>
    <NonSerialized()> <NonSerialisable()> Public oP As MyCercles
    Public Property ParentCarte() As MyCartes
        Get
            Return Nothing
        End Get
        Set(ByVal value As MyCartes)

        End Set
    End Property

    Public Property Parent() As ICoucheMSH
        Get
            Return oP
        End Get
        Set(ByVal Value As ICoucheMSH)
            oP = Value
        End Set
    End Property
    Public Property IsOpenPTS() As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property
    Public Property Categorie() As String
        Get
            Return mCategorie
        End Get
        Set(ByVal value As String)
            mCategorie = value
        End Set
    End Property
    Public Property Etiquettes() As MyEtiquettes
        Get
            Return mEtiquettes
        End Get
        Set(ByVal Value As MyEtiquettes)
            mEtiquettes = Value
        End Set
    End Property

    Public Sub GetProprietesFrom(ByVal R As MyPathBackground)
        mBack.GetProprietesFromBackground(R)
    End Sub

    ''' <summary>
    ''' Returns a new path with the ellipse inscribed in Bounds; the caller owns it and must dispose
    ''' it.
    ''' </summary>
    Public Function GetPath() As System.Drawing.Drawing2D.GraphicsPath
        Dim P As GraphicsPath = New GraphicsPath
        Dim R As System.Drawing.RectangleF = Bounds.ToRectangleF
        P.AddEllipse(R)
        Return P
    End Function
    ''' <summary>
    ''' Rectangle used for drawing and hit testing, separate from the IQuadObject bounds computed
    ''' from Coord and Rayon.
    ''' </summary>
    Public Bounds As New MyRectangleF
    <NonSerialized()> <NonSerialisable()>
    Public mBoundsForme As New MyRectangleF
    ''' <summary>
    ''' The region starts empty and gets the ellipse only if the path has at least two points; the
    ''' path is disposed here and the caller owns the returned region.
    ''' </summary>
    Public Function GetRegion() As System.Drawing.Region
        Dim P As GraphicsPath = GetPath()
        Dim R As New System.Drawing.Region
        R.MakeEmpty()
        If P IsNot Nothing AndAlso P.PointCount <> 0 AndAlso P.PathPoints.Length > 1 Then
            R.Union(P)
        End If
        If P IsNot Nothing Then P.Dispose()
        Return R
    End Function
    ''' <summary>
    ''' The mouse position is converted to real coordinates by the parent's converter before the
    ''' test, so Bounds is tested in that coordinate space.
    ''' </summary>
    Public Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean Implements ICoucheItemMSH.IsOnObject
        Dim p As MyTriPoint = oP.oC.GetReelCoordonneesFromPTPBox(x, y)
        Using r As System.Drawing.Region = GetRegion()
            Return r.IsVisible(CSng(p.X), CSng(p.Y))
        End Using
    End Function

    ''' <summary>
    ''' Reads column Index+1 of this row (Index 2 reads column 3); a non-numeric cell or any error
    ''' leaves Rayon unchanged.
    ''' </summary>
    Public Sub SetVarRayonIndex(ByVal Index As Integer)
        If oP.TaSELRAZO IsNot Nothing Then
            Try
                Dim V As String = oP.TaSELRAZO.Cell(IndexPostionDansFichier, Index + 1)
                If IsNumeric(V) Then SetRayon(V)
            Catch ex As Exception
            End Try
        End If
    End Sub
    Public Sub SetRayon(ByVal R As Double)
        Rayon = R
    End Sub
    Public Sub ChangeRapport(ByVal R As Double)
    End Sub
    Public Sub Translate(ByVal x As Double, ByVal y As Double)
    End Sub
    Public Event BoundsChanged As EventHandler Implements IQuadObject.BoundsChanged
    ''' <summary>
    ''' ID comes from column Index+1 of this row; any error in reading the cell leaves the previous
    ''' ID.
    ''' </summary>
    Public Sub SetIDIndex(ByVal Index As Integer) Implements ICoucheItemMSH.SetIDIndex
        If oP.TaSELRAZO IsNot Nothing Then
            Try
                ID = oP.TaSELRAZO.Cell(IndexPostionDansFichier, Index + 1)
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' An empty or Nothing template is returned unchanged, because in VB an empty string equals
    ''' Nothing.
    ''' </summary>
    Public Function GetTexte(ByVal St As String) As String Implements ICoucheItemMSH.GetTexte
        If St = Nothing Then Return St
        GetTexte = St
        If oP IsNot Nothing AndAlso oP.TaSELRAZO IsNot Nothing Then
            ' Substitution needs the row to exist in the table (N at least the row number) and a
            ' variable list; otherwise only &id and formatting are applied.
            If oP.TaSELRAZO.N >= IndexPostionDansFichier AndAlso oP.Vars IsNot Nothing Then
                Dim LigneTexte() As String = oP.TaSELRAZO.RecupLigneTexte(IndexPostionDansFichier)
                Dim lesVar As SELRAZO.Carte.Base.Variables.MyVariables
                ' Tokens are replaced in the order from TriVariablesLongueur, because a short
                ' token such as &ab also matches inside &abc; which one wins depends on that
                ' order.
                lesVar = oP.Vars.TriVariablesLongueur
                lesVar.SetValues(LigneTexte, oP.TaSELRAZO.mVariables)
                For i As Integer = 0 To lesVar.Count - 1
                    If GetTexte = Nothing Then Return Nothing
                    Dim laVar As SELRAZO.Carte.Base.Variables.MyVariable = lesVar(i)
                    If MyVariable.IsTypeNumeric(laVar.mType) Then
                        If laVar.Valeur <> Nothing Then
                            ' Tokens are matched on the lower-cased variable name, so templates
                            ' must use lower case; decimal commas become dots, so 12,5 is written
                            ' as 12.5.
                            GetTexte = (GetTexte.Replace("&" & laVar.Nom.ToLower, laVar.Valeur.ToString.Replace(",", ".")))
                        Else
                            GetTexte = GetTexte.Replace("&" & laVar.Nom.ToLower, "")
                            If GetTexte = Nothing Then
                                Return Nothing
                            End If
                        End If
                    Else
                        GetTexte = GetTexte.Replace("&" & laVar.Nom.ToLower, laVar.Valeur)
                        If GetTexte = Nothing Then
                            Return Nothing
                        End If
                    End If
                    ' Runs after the value replacement; "&label_x" does not contain "&x", so the
                    ' value step leaves it intact.
                    GetTexte = (GetTexte.Replace("&label_" & laVar.Nom.ToLower, laVar.Label))
                Next
            End If
        End If
        ' &id is replaced last, so a variable named id would already have replaced that token.
        GetTexte = GetTexte.Replace("&id", ID)
        GetTexte = Fonctions.RemplaceFormat(GetTexte)
    End Function
    ''' <summary>
    ''' Fills the parent's shared variable list with this row's values and returns that same object,
    ''' so its values are those of the last item queried. Returns Nothing when there is no table, no
    ''' such row or no variables.
    ''' </summary>
    Public Function GetVars() As SELRAZO.Carte.Base.Variables.MyVariables Implements ICoucheItemMSH.GetVars
        If oP IsNot Nothing AndAlso oP.TaSELRAZO IsNot Nothing Then
            If oP.TaSELRAZO.N >= IndexPostionDansFichier AndAlso oP.Vars IsNot Nothing Then
                Dim LigneTexte() As String = oP.TaSELRAZO.RecupLigneTexte(IndexPostionDansFichier)
                Dim lesVar As SELRAZO.Carte.Base.Variables.MyVariables = oP.Vars
                lesVar.SetValues(LigneTexte, oP.TaSELRAZO.mVariables)
                Return lesVar
            End If
        End If
    End Function
    Public Function GetVarsSup() As SELRAZO.Carte.Base.Variables.MyVariables Implements ICoucheItemMSH.GetVarsSup
        Dim lesVar As SELRAZO.Carte.Base.Variables.MyVariables = GetVars()
        If lesVar IsNot Nothing Then
            Return lesVar.GetVarsSup
        End If
    End Function
    ''' <summary>
    ''' Handler for a label's filter event: the filter expression is evaluated against this row's
    ''' attribute values. A numeric result is negated then stored as Boolean, so "1" gives True and
    ''' "0" gives False. A non-numeric result gives False, and with no parent or table Resultat is
    ''' left as the caller set it.
    ''' </summary>
    Public Sub Etiquette_ResFiltre(ByVal Filtre As String, ByRef Resultat As Boolean)
        If oP IsNot Nothing AndAlso oP.TaSELRAZO IsNot Nothing Then
            Dim P As New ClasseParseur
            Dim L() As String, v As MyVariables
            v = oP.TaSELRAZO.VariablesAttributs
            L = oP.TaSELRAZO.RecupLigneTexte(IndexPostionDansFichier)
            v.SetValues(L)
            P.PasseVariables(v, oP.TaSELRAZO.EncodeIN)
            P.Phrase = Filtre
            P.Calcule()
            If IsNumeric(P.Resultat) Then
                Resultat = -CInt(P.Resultat)
            Else
                Resultat = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same as SetValeur, but any exception is swallowed and the fields keep whatever state they
    ''' had reached.
    ''' </summary>
    Public Sub SetValeurIndex()
        Try
            SetValeur()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' An index of -1 means no value column is chosen. Numeric columns fill mValeur, and C columns
    ''' fill mCategorie. Other types leave all fields unchanged.
    ''' </summary>
    Public Sub SetValeur()
        If oP.mValeurIndex = -1 Then mValeur = 0 : mIsMissing = True : Exit Sub
        If MyVariable.IsTypeNumeric(oP.Vars(oP.mValeurIndex).mType) Then
            Dim a As String = oP.TaSELRAZO.Cell(IndexPostionDansFichier, oP.mValeurIndex + 1)
            ' An empty cell or a lone comma counts as missing; a cell CDbl cannot parse is also
            ' missing, with mValeur reset to 0.
            If a = Nothing Or a = "," Then
                mValeur = 0
                mIsMissing = True
            Else
                Try
                    mValeur = CDbl(a)
                    mIsMissing = False
                Catch ex As Exception
                    mValeur = 0
                    mIsMissing = True
                End Try
            End If
        ElseIf oP.Vars(oP.mValeurIndex).mType = MyVariable.TypeDeVariable.C Then
            Dim a As String = oP.TaSELRAZO.Cell(IndexPostionDansFichier, oP.mValeurIndex + 1)
            If a = Nothing Then
                mIsMissing = True
            Else
                Try
                    mCategorie = a
                    mIsMissing = False
                    If mCategorie = "" Then
                        mIsMissing = True
                    End If
                Catch ex As Exception
                    mIsMissing = True
                End Try
            End If
        End If
    End Sub
    Public Sub SetCategorieIndex()
        Try
            SetCategorie()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Stores the raw cell text as the category whatever the column type; a lone comma counts as
    ''' missing only when the column is numeric.
    ''' </summary>
    Public Sub SetCategorie()
        If oP.mValeurIndex = -1 Then mValeur = 0 : mIsMissing = True : Exit Sub
        Dim a As String = oP.TaSELRAZO.Cell(IndexPostionDansFichier, oP.mValeurIndex + 1)

        If a <> Nothing Then
            Try
                mCategorie = a
                mIsMissing = False
                If mCategorie = "" Then
                    mIsMissing = True
                    Exit Sub
                End If
                If mCategorie = "," And MyVariable.IsTypeNumeric(oP.Vars(oP.mValeurIndex).mType) Then
                    mIsMissing = True
                End If
            Catch ex As Exception
                mIsMissing = True
            End Try
        Else
            mIsMissing = True
        End If
    End Sub
    ''' <summary>
    ''' Centre converted from real coordinates to picture-box coordinates by the parent's converter.
    ''' </summary>
    Public Function GetPositionCarte() As System.Drawing.PointF
        Return (oP.oC.GetPTPBoxFromReelCoordonnees(Coord))
    End Function
    Public Function GetPosition() As MyTriPoint
        Return Coord
    End Function
    Public Function GetCarteBounds() As MyRectangleF
        Dim R As System.Drawing.RectangleF = oP.oC.GetBoundsPBoxFromReelCoordonnees(Bounds)
        Return New MyRectangleF(R.X, R.Y, R.Width, R.Height)
    End Function
    ''' <summary>
    ''' Skipped for drawn items. Otherwise the centre and radius are reloaded from the MSH file
    ''' using a zero-based shape index; any failure keeps the previous values. Bounds is not updated
    ''' here.
    ''' </summary>
    Public Sub RecalculBounds()
        If Me.IsDessine Then Exit Sub
        If oP IsNot Nothing AndAlso IO.File.Exists(oP.FichierSourceMSH) Then
            Try
                Coord = oP.MSH.GetCercle(oP.FichierSourceMSH, IndexPostionDansFichier - 1, oP.oC.OrigineBounds, MyMSH.ShapesEnum.Cercle, oP.oC.mProjection, oP.oC.IsReflected)
                Rayon = Coord.Z
            Catch ex As Exception
            End Try
        End If
    End Sub
    Public Sub ClosePTS() Implements ICoucheItemMSH.ClosePTS

    End Sub
    Public Sub OpenPath() Implements ICoucheItemMSH.OpenPath
    End Sub
    Public Sub OpenPTS() Implements ICoucheItemMSH.OpenPTS
    End Sub
    ''' <summary>
    ''' Fills and outlines the whole legend rectangle R with this circle's background and border
    ''' styles.
    ''' </summary>
    Public Sub DrawLegende(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.RectangleF) Implements ICoucheItemMSH.DrawLegende
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        Dim g2 As GraphicsPath = New GraphicsPath
        g2.AddRectangle(R)
        mBack.Back.Draw(g, g2)
        mBack.Bord.Draw(g, g2, True)
        g2.Dispose()
    End Sub
    ''' <summary>
    ''' When True, RecalculBounds leaves the geometry alone and IsDrawable never culls the item.
    ''' </summary>
    Public IsDessine As Boolean = False
    ''' <summary>
    ''' A symbol replaces the disc fill, but the border disc is drawn in both cases.
    ''' </summary>
    Public Sub Draw(ByVal g As System.Drawing.Graphics) Implements ICoucheItemMSH.Draw
        If oP Is Nothing Then Exit Sub
        Dim RR As System.Drawing.RectangleF = Bounds.ToRectangleF
        Dim SK As Boolean = False
        If mPuceSchema IsNot Nothing Then
            mPuceSchema.Draw(g, RR.X + RR.Width / 2, RR.Y + RR.Height / 2)
            SK = True
        End If
        If SK = False Then
            mBack.Back.DrawDisque(g, RR)
        End If
        mBack.Bord.DrawDisque(g, RR)
    End Sub
    ''' <summary>
    ''' Fills and outlines the closed polyline, then draws the background icon at the centre of the
    ''' points' bounding box.
    ''' </summary>
    Public Sub DrawCercleBrute(ByVal g As System.Drawing.Graphics, ByVal Pts() As System.Drawing.PointF)
        Dim g2 As GraphicsPath = New GraphicsPath
        g2.AddLines(Pts)
        mBack.Back.Draw(g, g2)
        mBack.Bord.Draw(g, g2, True)
        Dim rr As RectangleF = g2.GetBounds
        mBack.Back.DrawIcone(g, rr.X + rr.Width / 2, rr.Y + rr.Height / 2, mBack)
        g2.Dispose()
    End Sub
    Public Sub DrawCercle(ByVal g As System.Drawing.Graphics, ByVal RealScreenBounds As System.Drawing.RectangleF)
        If IsDrawable(RealScreenBounds) Then
            Draw(g)
        End If
    End Sub
    ''' <summary>
    ''' Returns an empty region when there is no parent, no text, the label is hidden or its anchor
    ''' lies outside the clip bounds. Otherwise the label text is computed from its macro for this
    ''' row and the region is taken at the circle's screen position.
    ''' </summary>
    Public Function GetRegionEtiquette(ByVal g As System.Drawing.Graphics, ByVal ID As String) As System.Drawing.Region
        If oP Is Nothing Then
            Return New Region
        End If
        Dim r As RectangleF = g.ClipBounds
        Dim et As MyEtiquette = mEtiquettes(ID)
        If Not et Is Nothing Then
            If et.MacroTexte = "" And et.Texte = "" Then Return New Region
            If et.IsAffiche = False Then Return New Region
            Dim pu As System.Drawing.PointF = GetPositionCarte()
            et.PositionTemporaire = New Point(CInt(pu.X), CInt(pu.Y))
            et.mT.TaSELRAZO = oP.TaSELRAZO
            et.mT.IndexPositionDansFichier = IndexPostionDansFichier
            et.Texte = et.mT.GetTexte(et.MacroTexte)
            If et.Texte <> "" Then
                If r.Contains(pu.X, pu.Y) = False Then
                    Return New Region
                End If
                et.SetRetiquette(g, et.Texte)
                Return et.mT.GetRegion(g, CInt(pu.X), CInt(pu.Y))
            End If
        End If
        Return New Region
    End Function


    ''' <summary>
    ''' Culls only when mBoundsForme has a positive size and does not meet the screen rectangle.
    ''' RectangleF.Intersect returns an empty rectangle when they do not overlap, so bounds
    ''' (0,0,10,10) against screen (20,20,100,100) give False. Unknown bounds give True.
    ''' </summary>
    Friend Function IsDrawable(ByVal RealScreenBounds As System.Drawing.RectangleF) As Boolean
        If IsDessine Then Return True
        If mBoundsForme IsNot Nothing AndAlso (mBoundsForme.Width > 0 And mBoundsForme.Height > 0) Then
            Dim i As System.Drawing.RectangleF = RectangleF.Intersect(mBoundsForme.ToRectangleF, RealScreenBounds)
            If i.Width = 0 And i.Height = 0 Then
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' One flag shared by all labels: the getter ignores ID.
    ''' </summary>
    <NonSerialized()> <NonSerialisable()> Public mIsVisibleEtiquette As Boolean
    Default Public Property IsVisibleEtiquette(ByVal ID As String) As Boolean
        Get
            Return mIsVisibleEtiquette
        End Get
        Set(ByVal value As Boolean)

            ' Unknown IDs are ignored; hiding a label also clears its stored rectangle so it no
            ' longer counts for hit tests.
            If mEtiquettes.CleExiste(ID) Then
                If value = False Then
                    CType(mEtiquettes.Item(ID), MyCercleEtiquette).REtiquette = New RectangleF
                End If
                mIsVisibleEtiquette = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Clears the label rectangle first, so a culled or empty label leaves none behind. The filter
    ''' handler is removed before being added, so it is never attached twice, and removed again
    ''' afterwards, so the label keeps no link to this circle. Drawing then goes to the other
    ''' overload with the filter marked as applied.
    ''' </summary>
    Public Sub DrawEtiquette(ByVal g As System.Drawing.Graphics, ByVal ID As String, ByVal RealScreenBounds As System.Drawing.RectangleF) Implements ICoucheItemMSH.DrawEtiquette
        Dim et As MyCercleEtiquette = mEtiquettes(ID)
        If et IsNot Nothing Then
            et.REtiquette = New RectangleF
            If et.MacroTexte = "" And et.Texte = "" Then Exit Sub
            If IsDrawable(RealScreenBounds) = False Then
                Exit Sub
            End If
            RemoveHandler et.mT.ResFiltre, AddressOf Etiquette_ResFiltre
            AddHandler et.mT.ResFiltre, AddressOf Etiquette_ResFiltre
            et.mT.AppliquerFiltre()
            RemoveHandler et.mT.ResFiltre, AddressOf Etiquette_ResFiltre
            If et.IsAffiche = False Then Exit Sub
            DrawEtiquette(g, ID, True)
        End If
    End Sub
    ''' <summary>
    ''' Unlike GetRegionEtiquette, the label is anchored at the centre in real coordinates from
    ''' GetPosition, not at the screen position.
    ''' </summary>
    Public Sub DrawEtiquette(ByVal g As System.Drawing.Graphics, ByVal ID As String, ByVal IsFiltreApplied As Boolean) Implements ICoucheItemMSH.DrawEtiquette

        If oP Is Nothing Then Exit Sub
        Dim et As MyCercleEtiquette = mEtiquettes(ID)
        If et IsNot Nothing Then
            et.REtiquette = New RectangleF
            If et.MacroTexte = "" And et.Texte = "" Then Exit Sub


            If IsFiltreApplied = False Then
                RemoveHandler et.mT.ResFiltre, AddressOf Etiquette_ResFiltre
                AddHandler et.mT.ResFiltre, AddressOf Etiquette_ResFiltre
                et.mT.AppliquerFiltre()
                RemoveHandler et.mT.ResFiltre, AddressOf Etiquette_ResFiltre
            End If

            If et.IsAffiche = False Then Exit Sub
            OpenPTS()
            Dim pu As MyTriPoint = GetPosition()
            et.PositionTemporaire = New Point(CInt(pu.X), CInt(pu.Y))
            et.mT.TaSELRAZO = oP.TaSELRAZO
            et.mT.IndexPositionDansFichier = IndexPostionDansFichier
            et.Texte = et.mT.GetTexte(et.MacroTexte)
            If et.Texte <> "" Then
                ' The export font is used only for this draw; the drawing font is restored
                ' straight after.
                et.F = SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(et.F)
                et.EpObjet = 0
                et.Draw(g, pu.X, pu.Y)
                et.F = SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(et.F)
            End If
            ClosePTS()
        End If
    End Sub
    ''' <summary>
    ''' True as soon as any label of this circle is under the mouse.
    ''' </summary>
    Public Function IsOnEtiquette(ByVal PositionSouris As System.Drawing.Point) As Boolean Implements ICoucheItemMSH.IsOnEtiquette
        '--- On analyse que le click de la souris n'  alieu est un passage sur une etiquette d'une forme             
        Dim ent As DictionaryEntry, et As IEtiquettes
        For Each ent In mEtiquettes

            et = ent.Value
            If IsOnEtiquette(ent.Key, PositionSouris) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' A hit needs all of these: the label is shown, the shared visibility flag is on, the macro
    ''' text is not empty, and the parent has a visible bitmap for that label ID.
    ''' </summary>
    Public Function IsOnEtiquette(ByVal ID As String, ByVal PositionSouris As System.Drawing.Point) As Boolean
        '--- On analyse que le click de la souris n'  alieu est un passage sur une etiquette d'une forme             
        Dim et As IEtiquettes = mEtiquettes(ID)
        If et.IsAffiche Then
            If Me.IsVisibleEtiquette(et.ID) Then
                If et.MacroTexte <> Nothing Then
                    If oP.oC.ListeBMP(et.ID) IsNot Nothing AndAlso oP.oC.ListeBMP(et.ID).IsVisible Then
                        If et.IsOnEtiquette(PositionSouris) Then
                            Return True
                        End If
                    End If
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns the first label hit, in the label collection's enumeration order, or Nothing.
    ''' </summary>
    Public Function GetEtiquette(ByVal PositionSouris As System.Drawing.Point) As IEtiquettes Implements ICoucheItemMSH.GetEtiquette
        '--- On analyse que le click de la souris n'  alieu est un passage sur une etiquette d'une forme             
        Dim ent As DictionaryEntry, et As IEtiquettes
        For Each ent In mEtiquettes

            et = ent.Value
            If IsOnEtiquette(ent.Key, PositionSouris) Then
                Return GetEtiquette(ent.Key, PositionSouris)
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Same checks as IsOnEtiquette except the shared visibility flag, which is not tested here.
    ''' </summary>
    Public Function GetEtiquette(ByVal ID As String, ByVal PositionSouris As System.Drawing.Point) As IEtiquettes
        Dim et As IEtiquettes = mEtiquettes(ID)
        If et.IsAffiche Then
            If et.MacroTexte <> Nothing Then
                If oP.oC.ListeBMP(et.ID) IsNot Nothing AndAlso oP.oC.ListeBMP(et.ID).IsVisible Then
                    If et.IsOnEtiquette(PositionSouris) Then
                        Return et
                    End If
                End If
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Background, symbol, labels and centre are cloned; Bounds and mBoundsForme are assigned
    ''' directly; the parent link is not copied, so the clone needs oP set before use.
    ''' </summary>
    Public Function Clone() As Object Implements ICoucheItemMSH.Clone
        Dim C As New MyCercle
        C.IndexPostionDansFichier = IndexPostionDansFichier
        C.ID = ID
        C.mValeur = mValeur
        C.mCategorie = mCategorie
        C.mIsMissing = mIsMissing
        C.mBack = mBack.Clone
        If Me.mPuceSchema IsNot Nothing Then
            C.mPuceSchema = Me.mPuceSchema.Clone
        End If
        C.IsDessine = IsDessine
        C.mEtiquettes = Me.mEtiquettes.Clone
        C.Bounds = Bounds
        C.mBoundsForme = mBoundsForme
        C.Coord = Me.Coord.Clone
        C.Rayon = Rayon
        Return C
    End Function
    ''' <summary>
    ''' Only the symbol's bitmap or resource is released; the other fields hold nothing freed here.
    ''' </summary>
    Public Sub Dispose() Implements ICoucheItemMSH.Dispose
        If Me.mPuceSchema IsNot Nothing AndAlso Me.mPuceSchema.mSymbol IsNot Nothing Then
            Me.mPuceSchema.mSymbol.Dispose()
        End If
    End Sub
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Deserialization constructor: runs the default constructor so field initialisers apply, then
    ''' the shared serialiser restores the stored values.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyClass.New()
        SELRAZO.Carte.Serialisation.MySerialiseur.SetValues(Me, info)
    End Sub
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        SELRAZO.Carte.Serialisation.MySerialiseur.GetValues(Me, info)
    End Sub

    ''' <summary>
    ''' Used by classification to set the category and missing flag directly, without reading the
    ''' table.
    ''' </summary>
    Public Sub SetCategorie(ByVal Value As String, ByVal IsMissing As Boolean) Implements IItemDiscretisable.SetCategorie
        mCategorie = Value
        mIsMissing = IsMissing
    End Sub
    ''' <summary>
    ''' Square around the centre with side 2·Rayon: Coord (100,50) with Rayon 10 gives
    ''' (90,40,20,20).
    ''' </summary>
    Private Property MyBounds() As MyRectangleF Implements IQuadObject.Bounds
        Get
            Return New MyRectangleF(Coord.X - Rayon, Coord.Y - Rayon, 2 * Rayon, 2 * Rayon)
        End Get
        Set(ByVal value As MyRectangleF)

        End Set
    End Property

    ''' <summary>
    ''' Zero-based row index, one less than IndexPostionDansFichier.
    ''' </summary>
    Public ReadOnly Property Row As Integer
        Get
            Return IndexPostionDansFichier - 1
        End Get
    End Property

End Class
End Namespace
