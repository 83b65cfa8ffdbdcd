' Holds one map zone: its polygons (mPts), its fill and border style (mBack), its labels, its
' group names and the value or category read from its row of the parent's data table. Nearly every
' data, coordinate and drawing operation goes through the owning MyCartes in oParent, which
' supplies the table (TaSELRAZO), the variables, the value column index, the screen/real
' coordinate conversions and the drawing frame. Points can be loaded from the parent's source file
' by OpenPTS and released by ClosePTS, and the label drawing routine brackets its work with that
' pair. GetPath rebuilds graphics paths from the points and refreshes the cached largest path, its
' bounds and its points, which symbol and label placement read later. Persistence uses partial XML
' (SetXML/GetXML) plus reflection-driven binary serialization of the members listed by
' MySerialiseur.
Imports SELRAZO.Parseur.GeoProjections
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Reflection
Imports System.Runtime.Serialization
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Base.Regroupement
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Config
Imports SELRAZO.Carte.Couches

Namespace Base
<Serializable()> Public Class MyCarte
    Implements ICloneable, IDisposable, ISerializable
    Implements Divers.IItemDiscretisable, ICoucheItemMSH

#Region "Declaration des membres"
    ''' <summary>
    ''' Row of this zone in the parent's data table. It is passed as-is to Cell and RecupLigneTexte,
    ''' and Row reports it minus one.
    ''' </summary>
    Public IndexPostionDansFichier As Integer
    ''' <summary>
    ''' Backing field for IsOpenPTS. OpenPTS sets it only after the points were loaded and
    ''' transformed, and ClosePTS clears it.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> Public mIsOpenPTS As Boolean
    ''' <summary>
    ''' Paths last built by GetPath. The contour routines dispose the paths of the previous array,
    ''' rebuild this array, and dispose each new path right after drawing it.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> Public mPath() As GraphicsPath
    ''' <summary>
    ''' The three cached "majeur" fields below are refreshed together by GetPath. DrawSymbole and
    ''' DrawEtiquette read them to place the symbol and the label, so they reflect the points as of
    ''' the last GetPath call.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> Public mPathMajeur As GraphicsPath
    <NonSerialized(), NonSerialisable()> Public mBoundsMajeur As MyRectangleF
    <NonSerialized(), NonSerialisable()> Public mPointsMajeur As MyTriPointArray
    ''' <summary>
    ''' Only copied, as a shallow ArrayList clone, by the two clone methods.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> Public ZonesLimitroves As ArrayList
    ''' <summary>
    ''' The last smoothing settings. They are not serialized and are copied by both clone methods.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> Public DernierTypeLissage As MyLissageCouleurs.TypeDeLissage = MyLissageCouleurs.TypeDeLissage.Discret
    <NonSerialized(), NonSerialisable()> Public DernierRayonLissage As MyLissageCouleurs.RayonLissage = MyLissageCouleurs.RayonLissage.VoisinsImmediats
    <NonSerialized(), NonSerialisable()> Public DernierRayon As Integer = 50
    ''' <summary>
    ''' Style of the zone, seeded from the configured default zone style. The style properties
    ''' further down read and write its Bord (outline) and Back (fill) parts directly.
    ''' </summary>
    Public mBack As New MyPathBackground(Déclarations.CONFIG.CARTE.DefautZone)
    Public mPuceSchema As MyPuce
    Public mRapport As Single = 1.0F
    ''' <summary>
    ''' Stays True until SetValeur or SetCategorie finds a usable cell. It is also set directly
    ''' through the discretisation interface.
    ''' </summary>
    Public mIsMissing As Boolean = True
    Public mValeur As Double = 0
    Public mCategorie As String = ""
    ''' <summary>
    ''' The owning collection. It is not serialized, so after deserialization it must be set again
    ''' through ParentCarte; GetXML, SetValeur, SetCategorie, SetIDIndex and the label routines
    ''' dereference it without checking.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> Public oParent As MyCartes
    ''' <summary>
    ''' Copied by the clone methods. GetVars does not use it: it reads the parent's variables.
    ''' </summary>
    Public Vars As MyVariables
    ''' <summary>
    ''' Cached overall bounds. GetBounds returns it once it is set, without checking for later point
    ''' changes. ChangeRapport and InitRectangle are the only places that rebuild it.
    ''' </summary>
    Public mRect As SELRAZO.Parseur.GeoProjections.MyRectangleF
    ''' <summary>
    ''' Exposed as Bounds. It is set by SetReelBounds and read by both IsDrawable overloads and
    ''' IsOnObject. Clone calls Clone on it, so it must be non-Nothing before Clone is called.
    ''' </summary>
    Public mBoundsForme As SELRAZO.Parseur.GeoProjections.MyRectangleF

    ''' <summary>Ensemble de points constituant la forme</summary>
    Public mPts As New MyPoints

    ''' <summary>Identifiant unique de l'objet carte</summary>
    Public ID As String

    ''' <summary>
    ''' Group names. SetXML replaces them without duplicates, and GetXML writes one Groupe element
    ''' for each.
    ''' </summary>
    Public mGroupes As New MyStringArray
    Public mDiag As New MyDiagramme

    ''' <summary>
    ''' Labels keyed by name. A single visibility flag, mIsVisibleEtiquette, is shared by all of
    ''' them.
    ''' </summary>
    Public mEtiquettes As New MyEtiquettes
    <NonSerialized(), NonSerialisable()> Public mIsVisibleEtiquette As Boolean = True
#End Region

    ''' <summary>
    ''' Runs the field initializers. Clone, CloneOnlyCartesSansPts and the deserialization
    ''' constructor rely on it to start from default style, empty points and empty labels.
    ''' </summary>
    Public Sub New()
    End Sub

#Region "GetSetXML"
    ''' <summary>
    ''' Applies a Zone element on top of the current state. Only the first Background and the first
    ''' Etiquettes child are read. A missing Background or Etiquettes child leaves the style or the
    ''' labels untouched, while the group list is always replaced.
    ''' </summary>
    Public Sub SetXML(ByVal It As Xml.XPath.XPathNodeIterator)

        Dim Itt As Xml.XPath.XPathNodeIterator = It.Current.Select("Background")
        If Itt.MoveNext Then
            mBack.SetXML(Itt)
        End If

        Itt = It.Current.Select("Etiquettes")
        If Itt.MoveNext Then
            ' Labels are matched by their Nom attribute: an existing label with that name is
            ' updated in place, otherwise a new one is created, named and added, so earlier labels
            ' absent from the XML are kept.
            Dim Ite_Etiquette As Xml.XPath.XPathNodeIterator = Itt.Current.Select("Etiquette")
            While Ite_Etiquette.MoveNext
                Dim oNom As String = Ite_Etiquette.Current.GetAttribute("Nom", "")
                If mEtiquettes.CleExiste(oNom) Then
                    'Mise à jour de l'étiquette existante
                    Dim Etiquette As MyEtiquette = CType(mEtiquettes(oNom), MyEtiquette)
                    Etiquette.SetXML(Ite_Etiquette)
                Else
                    'Ajout d'une nouvelle étiquette
                    Dim Etiquette As New MyEtiquette
                    Etiquette.mNom = oNom
                    Etiquette.SetXML(Ite_Etiquette)
                    mEtiquettes.Add(oNom, Etiquette)
                End If
            End While
        End If

        ' The list is cleared even when no Groupe element follows, so a Zone element without
        ' groups leaves the zone with none. Repeated names are kept once.
        mGroupes.Clear()
        Itt = It.Current.Select("Groupe")
        While Itt.MoveNext
            If Not mGroupes.Contains(Itt.Current.Value) Then
                mGroupes.Add(Itt.Current.Value)
            End If
        End While

    End Sub

    ''' <summary>
    ''' Builds the Zone element for this zone, with Indice as its Index attribute. niveau is the
    ''' indentation in tabs: with niveau = 1 the Zone tag gets one tab, the Etiquettes container
    ''' two, and a short label entry three. IsHeader prepends the XML declaration and a blank line.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal Indice As Integer) As String

        Dim Sb As New Text.StringBuilder, BaliseAvant As String = "", BaliseAvantAvant As String = ""
        For i As Integer = 1 To niveau
            BaliseAvant &= vbTab
        Next i
        BaliseAvantAvant = BaliseAvant & vbTab

        If IsHeader Then
            Sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
            Sb.Append(vbNewLine)
            Sb.Append(vbNewLine)
        End If

        Sb.Append(BaliseAvant)
        Sb.Append("<Zone Index='")
        Sb.Append(Indice.ToString)
        Sb.Append("'>")
        Sb.Append(vbNewLine)

        ' The background is written only when the parent reports it as changed, so the output is a
        ' difference that SetXML later applies over the current state.
        If oParent.HasBackgroundChanged(Me) Then
            Sb.Append(mBack.GetXML(False, niveau + 1))
        End If

        'Sauvegarde des étiquettes
        If oParent.HasEtiquetteChanged(Me) AndAlso mEtiquettes.Count > 0 Then
            Sb.Append(BaliseAvantAvant) : Sb.Append("<Etiquettes>") : Sb.Append(vbNewLine)
            For Each E As DictionaryEntry In mEtiquettes
                Dim Etiquette As MyEtiquette = CType(E.Value, MyEtiquette)
                ' Changed labels are written in full; unchanged ones only as an empty element
                ' carrying Nom, which is enough for SetXML to find the label by name.
                If oParent.HasEtiquetteChanged(CStr(E.Key), Etiquette) Then
                    Sb.Append(Etiquette.GetXML(False, niveau + 2)) : Sb.Append(vbNewLine)
                Else
                    Sb.Append(BaliseAvantAvant) : Sb.Append(vbTab) : Sb.Append("<Etiquette Nom='")
                    Sb.Append(Etiquette.mNom) : Sb.Append("' />") : Sb.Append(vbNewLine)
                End If
            Next
            Sb.Append(BaliseAvantAvant) : Sb.Append("</Etiquettes>") : Sb.Append(vbNewLine)
        End If

        If mGroupes.Count > 0 Then
            For i As Integer = 0 To mGroupes.Count - 1
                MyXML.SetBalise(Sb, niveau + 1, "Groupe", mGroupes(i))
            Next
        End If
        MyXML.SetBaliseFerme(Sb, niveau, "Zone")
        Return Sb.ToString
    End Function
#End Region

#Region "Proprietes particulieres"

    ''' <summary>
    ''' Default indexed property. The getter ignores ID and returns the shared flag. The setter acts
    ''' only when ID names an existing label; hiding also clears that label's REtiquette, and the
    ''' flag change then applies to every label.
    ''' </summary>
    Default Public Property IsVisibleEtiquette(ByVal ID As String) As Boolean
        Get
            Return mIsVisibleEtiquette
        End Get
        Set(ByVal value As Boolean)
            If mEtiquettes.CleExiste(ID) Then
                If Not value Then
                    mEtiquettes(ID).REtiquette = Nothing
                End If
                mIsVisibleEtiquette = value
            End If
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
        Set(ByVal Value As MyEtiquettes)
            mEtiquettes = Value
        End Set
    End Property

    ''' <summary>
    ''' The style properties below only forward to mBack. The Description and Category attributes
    ''' group them when the object is shown in a property grid.
    ''' </summary>
    <Description("Style du trait"), Category("Description")> Public Property StyleDeTrait() As IBord.TypeBordure
        Get
            Return mBack.Bord.mType
        End Get
        Set(ByVal value As IBord.TypeBordure)
            mBack.Bord.mType = value
        End Set
    End Property
    ''' <summary>
    ''' DWidth1 is narrowed with CShort, which rounds to the nearest even value on ties (2.5 gives
    ''' 2) and throws on values outside the Short range.
    ''' </summary>
    <Description("Epaisseur du trait"), Category("Description")> Public Property DWidth() As Short
        Get
            Return CShort(mBack.Bord.DWidth1)
        End Get
        Set(ByVal value As Short)
            mBack.Bord.DWidth1 = value
        End Set
    End Property
    <Description("Couleur du contour"), Category("Couleurs")> Public Property CouleurBord() As Color
        Get
            Return mBack.Bord.Color1
        End Get
        Set(ByVal value As Color)
            mBack.Bord.Color1 = value
        End Set
    End Property
    <Description("Couleur de l'interieur de la zone"), Category("Couleurs")> Public Property CouleurInterieure() As Color
        Get
            Return mBack.Back.Col1
        End Get
        Set(ByVal value As Color)
            mBack.Back.Col1 = value
        End Set
    End Property
    <Description("2ème Couleur de l'interieur de la zone quand il y a des hachures"), Category("Couleurs")> Public Property CouleurHachures() As Color
        Get
            Return mBack.Back.Col2
        End Get
        Set(ByVal value As Color)
            mBack.Back.Col2 = value
        End Set
    End Property

    <Description("Type de remplissage de la zone"), Category("Couleurs")> Public Property Hachure() As Boolean
        Get
            Return mBack.Back.IsHachure
        End Get
        Set(ByVal value As Boolean)
            mBack.Back.IsHachure = value
        End Set
    End Property
    <Description("Type de hachures"), Category("Couleurs")> Public Property TypeHachure() As System.Drawing.Drawing2D.HatchStyle
        Get
            Return mBack.Back.TypeHachure
        End Get
        Set(ByVal value As System.Drawing.Drawing2D.HatchStyle)
            mBack.Back.TypeHachure = value
        End Set
    End Property

#End Region

#Region "Variables"

    ''' <summary>
    ''' Loads this zone's row into the parent's shared MyVariables instance and returns that same
    ''' instance, so a later call for another zone overwrites the values already returned. It
    ''' returns Nothing when the parent, the table or the parent's variables are missing, or when
    ''' the table has fewer than IndexPostionDansFichier rows.
    ''' </summary>
    Public Function GetVars() As MyVariables Implements ICoucheItemMSH.GetVars
        If oParent IsNot Nothing Then
            ' Row check: with N = 10, index 10 passes and index 11 returns Nothing.
            If oParent.TaSELRAZO IsNot Nothing AndAlso oParent.TaSELRAZO.N >= IndexPostionDansFichier Then
                If oParent.Vars IsNot Nothing Then
                    Dim ValeurAffectee() As String = oParent.TaSELRAZO.RecupLigneTexte(IndexPostionDansFichier)
                    Dim mVars As MyVariables = oParent.Vars
                    mVars.SetValues(ValeurAffectee, oParent.TaSELRAZO.mVariables)
                    Return mVars
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Extra variables derived from the current row. It returns Nothing whenever GetVars does.
    ''' </summary>
    Public Function GetVarsSup() As MyVariables Implements ICoucheItemMSH.GetVarsSup
        Dim V As MyVariables = GetVars()
        If V IsNot Nothing Then
            Return V.GetVarsSup
        End If
    End Function

    ''' <summary>
    ''' Index is a zero-based attribute index, while table columns are addressed from 1, hence Index
    ''' + 1. Any failure while reading the cell is swallowed and ID keeps its previous value.
    ''' oParent must be set.
    ''' </summary>
    Public Sub SetIDIndex(ByVal Index As Integer) Implements ICoucheItemMSH.SetIDIndex
        'Récupération des ID
        If Index > -1 AndAlso oParent.TaSELRAZO IsNot Nothing Then
            If Index < oParent.TaSELRAZO.VariablesAttributs.Count Then
                Try
                    ID = oParent.TaSELRAZO.Cell(IndexPostionDansFichier, Index + 1)
                Catch ex As Exception

                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Wrapper that swallows every exception from SetValeur, for example a missing table. Fields
    ''' already written before the failure keep their new values.
    ''' </summary>
    Public Sub SetValeurIndex()
        'Lecture de la valeur
        Try
            SetValeur()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads the value column chosen by the parent (mValeurIndex, zero-based) from this zone's row.
    ''' Numeric variables fill mValeur, character variables fill mCategorie, and any other type
    ''' changes nothing. An index of -1 means no column is chosen: the value is reset to 0 and
    ''' marked missing.
    ''' </summary>
    Public Sub SetValeur()

        'Lecture de la valeur
        If oParent.mValeurIndex = -1 Then
            mValeur = 0
            mIsMissing = True
            Exit Sub
        End If
        Dim Ch As String

        If Parseur.MyVariable.IsTypeNumeric(oParent.Vars(oParent.mValeurIndex).mType) Then
            'Cas Numérique
            Ch = oParent.TaSELRAZO.Cell(IndexPostionDansFichier, oParent.mValeurIndex + 1)
            ' In Visual Basic, comparing a string with Nothing also matches the empty string, so
            ' an empty cell, a null cell and a lone comma all give value 0 and missing. CDbl
            ' parses with the current culture, so "12,5" reads as 12.5 under a comma-decimal
            ' culture; unparsable text also falls back to 0 and missing.
            If Not (Ch = Nothing Or Ch = ",") Then
                Try
                    mValeur = CDbl(Ch)
                    mIsMissing = False
                Catch ex As Exception
                    Me.mValeur = 0.0#
                    mIsMissing = True
                End Try
            Else
                Me.mValeur = 0.0#
                mIsMissing = True
            End If

        ElseIf oParent.Vars(oParent.mValeurIndex).mType = Parseur.MyVariable.TypeDeVariable.C Then
            'Cas caractéres
            Ch = oParent.TaSELRAZO.Cell(IndexPostionDansFichier, oParent.mValeurIndex + 1)
            ' For the same reason an empty cell is treated as a null one here and takes the
            ' missing branch. mValeur is left unchanged in this character case.
            If Ch <> Nothing Then
                Try
                    mCategorie = Ch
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

    Public Sub SetCategorieIndex()

        'Lecture de la valeur
        Try
            SetCategorie()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Takes the raw cell text as the category whatever the variable's type. For a numeric variable
    ''' a lone comma marks the zone missing but is still stored as the category. An index of -1
    ''' resets mValeur, not mCategorie.
    ''' </summary>
    Public Sub SetCategorie()

        'Lecture de la valeur
        If oParent.mValeurIndex = -1 Then
            mValeur = 0
            mIsMissing = True
            Exit Sub
        End If
        Dim Ch As String

        Ch = oParent.TaSELRAZO.Cell(IndexPostionDansFichier, oParent.mValeurIndex + 1)
        If Ch <> Nothing Then
            Try
                mCategorie = Ch
                mIsMissing = False
                If mCategorie = "" Then
                    mIsMissing = True
                    Exit Sub
                ElseIf mCategorie = "," And Parseur.MyVariable.IsTypeNumeric(oParent.Vars(oParent.mValeurIndex).mType) Then
                    mIsMissing = True
                End If
            Catch ex As Exception
                mIsMissing = True
            End Try
        Else
            mIsMissing = True
        End If

    End Sub
#End Region

#Region "Routines de dessin"
    ''' <summary>
    ''' Rescales the points by R, then rebuilds mRect as the union of every path's bounds, disposing
    ''' each path once it is measured. The first path seeds the rectangle while it is still
    ''' zero-sized. Example: paths bounded by (0,0,10,10) and (20,0,5,5) give mRect = (0,0,25,10).
    ''' With no points the paths are Nothing and mRect is left as it was.
    ''' </summary>
    Public Sub ChangeRapport(ByVal R As Double)

        mPts.ChangeRapport(R)

        mPath = GetPath()
        If IsNothing(mPath) Then Exit Sub
        Dim RPath As MyRectangleF = GetBoundsMajeur(mPath)


        mRect = New MyRectangleF
        For Each P As GraphicsPath In mPath
            Dim R2 As MyRectangleF = MyRectangleF.FromRectangleF(P.GetBounds)
            If mRect.Width = 0 And mRect.Height = 0 Then mRect = R2
            mRect = MyRectangleF.Union(R2, mRect)
            P.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Replaces the tokens "&amp;name" and "&amp;label_name" in St with this zone's row values and
    ''' the variable labels. String.Replace is case-sensitive and names are lowercased, so tokens
    ''' must be written in lowercase. Replacement is by plain substring, so the order of variables
    ''' matters: with variables pop and pop2, replacing "&amp;pop" first would turn "&amp;pop2" into
    ''' pop's value followed by "2". The list from TriVariablesLongueur sets the order in which
    ''' names are tried.
    ''' </summary>
    Public Function GetTexte(ByVal St As String) As String Implements ICoucheItemMSH.GetTexte
        If St = Nothing Then Return St
        Dim Ch As String = St
        If oParent.Vars IsNot Nothing AndAlso oParent.TaSELRAZO IsNot Nothing Then
            Dim ValeurAffectee() As String = oParent.TaSELRAZO.RecupLigneTexte(IndexPostionDansFichier)
            Dim V As MyVariables = oParent.Vars.TriVariablesLongueur
            V.SetValues(ValeurAffectee, oParent.TaSELRAZO.mVariables)
            For i As Integer = 0 To V.Count - 1
                If Ch = Nothing Then Return Nothing
                Dim Var As MyVariable = V(i)
                If Parseur.MyVariable.IsTypeNumeric(Var.mType) Then
                    If Var.Valeur <> Nothing Then
                        ' Decimal commas are written as dots: a value of 3,5 gives "3.5".
                        Ch = Ch.Replace("&" & Var.Nom.ToLower, Var.Valeur.ToString.Replace(",", "."))
                    Else
                        Ch = Ch.Replace("&" & Var.Nom.ToLower, "")
                        ' Because an empty string equals Nothing in this comparison, a text that
                        ' becomes empty after a replacement, such as "&pop" with no value, returns
                        ' Nothing rather than "".
                        If Ch = Nothing Then Return Nothing
                    End If
                    Ch = Ch.Replace("&label_" & Var.Nom.ToLower, Var.Label)
                Else

                    Ch = Ch.Replace("&" & Var.Nom.ToLower, Var.Valeur)
                    If Ch = Nothing Then Return Nothing
                    Ch = Ch.Replace("&label_" & Var.Nom.ToLower, Var.Label)
                End If
            Next

        End If
        Ch = Fonctions.RemplaceFormat(Ch)
        Return Ch
    End Function

    ''' <summary>
    ''' Point array of the largest polygon, as chosen by MyPoints.
    ''' </summary>
    Friend Function GetMajeurPoints() As MyTriPointArray
        Return mPts.GetMajeurPoints.mOp
    End Function
    ''' <summary>
    ''' Tries to merge zone C into this one and returns True when it did. When
    ''' MyIntersection.IsInclus(Me, C) holds, only the IDs are concatenated ("A" and "B" give "AB");
    ''' when it holds with the arguments reversed, nothing changes and False is returned. Otherwise
    ''' the two largest polygons are fused along their shared edges, and the function returns False
    ''' with this zone unchanged when they do not intersect or share no edge.
    ''' </summary>
    Public Function ReGroupe(ByVal C As MyCarte) As Boolean

        If MyIntersection.IsInclus(Me, C) Then
            ID &= C.ID 'Fusion des ID
            Return True
        ElseIf MyIntersection.IsInclus(C, Me) Then
            Return False
        End If

        Dim P0 As Integer = Me.GetMajeurPointsIndex
        Dim P1 As Integer = C.GetMajeurPointsIndex

        Dim PtA As MyPoint = mPts(P0), PtB As MyPoint = C.mPts(P1)

        If MyIntersection.IsIntersect(PtA, PtB) Then
            Dim S0 As New MySegments(PtA.mOp, Me.ID)
            Dim S1 As New MySegments(PtB.mOp, C.ID)
            Dim S2 As MySegments = S0.Fusionne(S1)

            If S2.HasLimitrof Then
                ' The fused segments are chained back into closed polygons. Each one becomes a new
                ' polygon, and mZone is set to its running position in the new list.
                Dim L As MyTabs = S2.Chainage().GetPointsFPolygones

                Dim NewPts As New MyPoints
                NewPts.Clear()

                For i As Integer = 0 To L.Count - 1
                    Dim Pt As New MyPoint
                    Pt.mOp = L(i).Tab
                    Pt.mZone = CStr(NewPts.Count)
                    NewPts.Add(Pt)
                Next

                If L.Count > 1 Then
                    Dim P As GraphicsPath()
                    ReDim P(L.Count - 1)
                    Dim R As Region()
                    ReDim R(L.Count - 1)

                    For i As Integer = 0 To L.Count - 1
                        P(i) = L(i).Tab.GetPath
                        R(i) = New Region(P(i))
                    Next
                    ' Each polygon contained in an earlier one has its IsExclude flag toggled, so
                    ' nesting depth alternates inclusion: a polygon inside two others is toggled
                    ' twice and is included again. Only pairs where j comes after i are tested.
                    For i As Integer = 0 To R.Length - 2
                        For j As Integer = i + 1 To R.Length - 1
                            If j <> i Then
                                If MyIntersection.IsInclus(R(i), P(j)) Then
                                    NewPts(j).IsExclude = Not NewPts(j).IsExclude
                                End If
                            End If
                        Next
                    Next

                End If

                ' The remaining polygons of both zones are appended and renumbered, except the two
                ' largest, which were replaced by the fused result. This zone's polygons are moved
                ' as they are, while C's are cloned so that C stays intact.
                For i As Integer = 0 To mPts.Count - 1
                    If i <> P0 Then
                        Dim Pt As MyPoint = mPts(i)
                        Pt.mZone = CStr(NewPts.Count)
                        NewPts.Add(Pt)
                    End If
                Next
                For i As Integer = 0 To C.mPts.Count - 1
                    If i <> P1 Then
                        Dim Pt As MyPoint = CType(C.mPts(i).Clone, MyPoint)
                        Pt.mZone = CStr(NewPts.Count)
                        NewPts.Add(Pt)
                    End If
                Next

                ID &= C.ID 'Fusion des ID
                mPts = NewPts 'Retour des nouveaux points
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Appends clones of all of C's polygons without any geometric test, continuing the mZone
    ''' numbering from the current count, and concatenates the IDs.
    ''' </summary>
    Public Sub ReGroupeAdd(ByVal C As MyCarte)
        For i As Integer = 0 To C.mPts.Count - 1
            Dim Pt As MyPoint = CType(C.mPts(i).Clone, MyPoint)
            Pt.mZone = CStr(mPts.Count)
            mPts.Add(Pt)
        Next
        ID &= C.ID
    End Sub

    ''' <summary>
    ''' Reloads this zone's polygons from the parent's source file, limited to the parent's
    ''' OrigineBounds, then passes them through the parent's transform. It exits silently when the
    ''' parent, the file or the reader is missing. Any exception is swallowed, so IsOpenPTS becomes
    ''' True only when loading and transforming both succeed.
    ''' </summary>
    Public Sub OpenPTS() Implements ICoucheItemMSH.OpenPTS

        If oParent Is Nothing Then Exit Sub
        If Not IO.File.Exists(oParent.FichierSourceMSH) Then Exit Sub
        If oParent.MSH Is Nothing Then Exit Sub

        Try
            'Ouverture des points si ils ont été fermé
            mPts = oParent.MSH.GetPointsCarte(oParent.FichierSourceMSH, Me.IndexPostionDansFichier, oParent.OrigineBounds, Nothing)
            mPts = oParent.mTransform.Execute(Me.mPts)
            OpenPath()
            Me.IsOpenPTS = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The flag is cleared first, in every case. Points are cleared only when the source file
    ''' exists, which is also the condition OpenPTS needs to reload them; zones without a source
    ''' file keep their points.
    ''' </summary>
    Public Sub ClosePTS() Implements ICoucheItemMSH.ClosePTS
        Me.IsOpenPTS = False
        If oParent Is Nothing Then Exit Sub
        If Not IO.File.Exists(oParent.FichierSourceMSH) Then Exit Sub
        If mPts IsNot Nothing Then
            'Fermeture des points si ils n'ont pas d'autres interêts
            mPts.Clear()
        End If
    End Sub

#Region "Routines de dessin"

    Public Sub Draw(ByVal g As Graphics) Implements ICoucheItemMSH.Draw


    End Sub

    ''' <summary>
    ''' True when there is no parent. Otherwise the parent's drawing frame is converted to real
    ''' coordinates, and the zone is drawable only if Bounds is set, has positive width and height,
    ''' and intersects that frame.
    ''' </summary>
    Public Function IsDrawable() As Boolean
        If oParent Is Nothing Then Return True
        Dim RF As New RectangleF(oParent.mCadreDessin.X, oParent.mCadreDessin.Y, oParent.mCadreDessin.Width, oParent.mCadreDessin.Height)
        Dim R As MyRectangleF = oParent.GetReelBoundsFromPTPBox(RF)
        If Bounds IsNot Nothing AndAlso Bounds.IntersectWith(R) AndAlso (Bounds.Width > 0 And Bounds.Height > 0) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Centre of the largest polygon's bounds: X = 10 and Width = 20 put the icon at x = 20. The
    ''' centre is taken from the point coordinates as they are, without going through the parent's
    ''' conversions.
    ''' </summary>
    Public Sub DrawIcone(ByVal g As Graphics)
        If Not IsDrawable() Then Exit Sub
        If mPts.Count = 0 Then Exit Sub
        Dim Bds As MyRectangleF = mPts.GetMajeurPoints.GetBounds()
        g.SmoothingMode = SmoothingMode.HighQuality
        mBack.Back.DrawIcone(g, CInt(Bds.X + Bds.Width / 2), CInt(Bds.Y + Bds.Height / 2), mBack)
    End Sub
    ''' <summary>
    ''' Nothing is drawn when both fill colours are transparent. The fill region is clipped to the
    ''' rectangle (0, 0, parent width, parent height) and requires the parent's mP to be set.
    ''' </summary>
    Public Sub DrawInterieur(ByVal g As Graphics)

        Dim transformedInsideCouleur As Color = mBack.Back.Col1
        If transformedInsideCouleur.Equals(Color.Transparent) And mBack.Back.Col2.Equals(Color.Transparent) Then Exit Sub

        If IsDrawable() AndAlso oParent IsNot Nothing AndAlso oParent.mP IsNot Nothing Then
            Dim OrigineTransform As MyRectangleF = New MyRectangleF(0, 0, oParent.mWidth, oParent.mHeight)
            Dim RInside As Region = GetDrawableRegion(OrigineTransform)
            g.SmoothingMode = SmoothingMode.HighQuality
            mBack.Back.Draw(g, RInside)
        End If
    End Sub
    ''' <summary>
    ''' Fills each supplied path separately. Unlike the overload without paths, it does not check
    ''' IsDrawable.
    ''' </summary>
    Public Sub DrawInterieur(ByVal g As Graphics, ByVal Paths As GraphicsPath())
        Dim transformedInsideCouleur As Color = mBack.Back.Col1
        If transformedInsideCouleur.Equals(Color.Transparent) And mBack.Back.Col2.Equals(Color.Transparent) Then Exit Sub

        If Not oParent Is Nothing Then
            g.SmoothingMode = SmoothingMode.HighQuality
            If Paths IsNot Nothing Then
                For i As Integer = 0 To Paths.Length - 1
                    mBack.Back.Draw(g, Paths(i))
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' GetPath is called only to set mBoundsMajeur, and its paths are discarded. When the points
    ''' are empty it returns before setting that field, so the points must not be empty the first
    ''' time this runs.
    ''' </summary>
    Public Sub DrawSymbole(ByVal g As Graphics)
        If mPuceSchema IsNot Nothing Then
            If mBoundsMajeur Is Nothing Then GetPath()
            Dim PtCentre As MyTriPoint = mBoundsMajeur.Centre
            mPuceSchema.Draw(g, PtCentre.X, PtCentre.Y)
        End If
    End Sub

    ''' <summary>
    ''' The border is scaled by the parent's stroke ratio for drawing and then by the inverse ratio,
    ''' so mBack.Bord returns to its width up to float rounding. With a ratio of 2 it is inflated by
    ''' 2, then by 0.5.
    ''' </summary>
    Public Sub DrawContour(ByVal g As Graphics, ByVal Paths As GraphicsPath())
        If mBack.Bord.DWidth1 > 0 And Not oParent Is Nothing Then
            If Paths IsNot Nothing Then
                Dim Rapport As Double = oParent.GetTransformRapportTrait()
                mBack.Bord.Inflate(CSng(Rapport))
                For i As Integer = 0 To Paths.Length - 1
                    mBack.Bord.Draw(g, Paths(i), True)
                Next
                mBack.Bord.Inflate(CSng(1 / Rapport))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Redraws the outline from freshly built paths. The previous path array is disposed first, and
    ''' each new path is disposed right after it is drawn.
    ''' </summary>
    Public Sub DrawContour(ByVal g As Graphics)
        If mBack.Bord.DWidth1 <= 0F OrElse Not IsDrawable() Then Exit Sub

        Dim RTransform As New MyRectangleF
        If Not oParent Is Nothing Then RTransform = New MyRectangleF(0, 0, oParent.mWidth, oParent.mHeight)

        If Not IsNothing(mPath) Then
            For Each P As GraphicsPath In mPath
                P.Dispose()
            Next
        End If
        mPath = GetPath()
        If IsNothing(mPath) Then Exit Sub
        For Each P As GraphicsPath In mPath
            Dim Rb As MyRectangleF = MyRectangleF.FromRectangleF(P.GetBounds)
            mBack.Bord.Draw(g, P, True) 'la dernière valeur indique si les sommets du contours doivent être reliés par des arcs de cercle
            P.Dispose()
        Next
    End Sub
    ''' <summary>
    ''' Same as the fill routine but with the style B instead of mBack. GetPath also refreshes the
    ''' cached largest path and bounds as a side effect.
    ''' </summary>
    Public Sub DrawInterieur(ByVal g As Graphics, ByVal B As MyPathBackground)
        Dim transformedInsideCouleur As Color = B.Back.Col1
        If transformedInsideCouleur.Equals(Color.Transparent) And B.Back.Col2.Equals(Color.Transparent) Then Exit Sub

        If IsDrawable() Then
            Dim RTransform As New MyRectangleF
            If Not oParent Is Nothing Then RTransform = New MyRectangleF(0, 0, oParent.mWidth, oParent.mHeight)

            g.SmoothingMode = SmoothingMode.HighQuality
            Dim Ps As GraphicsPath() = GetPath()
            If Ps IsNot Nothing Then
                For i As Integer = 0 To Ps.Length - 1
                    B.Back.Draw(g, Ps(i))
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Outline drawn with style B. Paths whose bounds are zero in both width and height are
    ''' skipped.
    ''' </summary>
    Public Sub DrawContour(ByVal g As Graphics, ByVal B As MyPathBackground)
        If B.Bord.DWidth1 <= 0 OrElse Not IsDrawable() Then Exit Sub

        Dim RTransform As New MyRectangleF
        If Not oParent Is Nothing Then RTransform = New MyRectangleF(0, 0, oParent.mWidth, oParent.mHeight)

        If Not IsNothing(mPath) Then
            For Each P As GraphicsPath In mPath
                P.Dispose()
            Next
        End If
        mPath = GetPath()
        If IsNothing(mPath) Then Exit Sub

        g.SmoothingMode = SmoothingMode.HighQuality
        For Each P As GraphicsPath In mPath
            Dim Rb As MyRectangleF = MyRectangleF.FromRectangleF(P.GetBounds)
            If Rb.Width > 0 Or Rb.Height > 0 Then B.Bord.Draw(g, P, True) 'la dernière valeur indique si les sommets du contours doivent être reliés par des arcs de cercle
            P.Dispose()
        Next

    End Sub

    ''' <summary>
    ''' The handler is attached only for the AppliquerFiltre call, so the label's filter is
    ''' evaluated against this zone's row through mEtiquette_ResFiltre. The label is placed at the
    ''' centre of the largest polygon's bounds converted to picture-box coordinates: R =
    ''' (100,50,40,20) gives (120,60). It is drawn only when shown, with a macro text, and when the
    ''' resolved text is not empty.
    ''' </summary>
    Public Sub DrawEtiquette(ByVal g As Graphics, ByVal ID As String)

        Dim Etiquette As MyEtiquette = CType(mEtiquettes(ID), MyEtiquette)
        If Etiquette Is Nothing Then Exit Sub

        Etiquette.REtiquette = Nothing

        AddHandler Etiquette.mT.ResFiltre, AddressOf mEtiquette_ResFiltre
        Etiquette.mT.AppliquerFiltre()
        RemoveHandler Etiquette.mT.ResFiltre, AddressOf mEtiquette_ResFiltre

        If mPts.Count > 0 Then
            Dim R As RectangleF = oParent.GetBoundsPBoxFromReelCoordonnees(mPts.GetMajeurPoints.GetBounds)
            Etiquette.PositionTemporaire = New Point(CInt(R.X + R.Width / 2), CInt(R.Y + R.Height / 2))
            If Etiquette.IsAffiche AndAlso Etiquette.MacroTexte <> Nothing Then

                Etiquette.mT.TaSELRAZO = oParent.TaSELRAZO
                Etiquette.mT.IndexPositionDansFichier = IndexPostionDansFichier
                '< Mise en premier de la macrotexte dans le texte >
                Etiquette.Texte = Etiquette.mT.GetTexte(Etiquette.MacroTexte)
                If Etiquette.Texte <> "" Then
                    Etiquette.ParentObjet = oParent
                    Etiquette.Draw(g, CInt(R.X + R.Width / 2), CInt(R.Y + R.Height / 2))
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns False only when the cached bounds have positive size and the points' bounds do not
    ''' overlap RealScreenBounds at all. Zero-sized zones count as drawable. RectangleF.Intersect
    ''' returns an empty rectangle when there is no overlap, while rectangles that only touch give
    ''' width 0 but a positive height and so still count. Any exception gives False.
    ''' </summary>
    Friend Function IsDrawable(ByVal RealScreenBounds As RectangleF) As Boolean
        Try
            If GetBounds.Width > 0 And GetBounds.Height > 0 Then
                If RectangleF.Intersect(mPts.GetBounds.ToRectangleF, RealScreenBounds).Width = 0 And _
                    RectangleF.Intersect(mPts.GetBounds.ToRectangleF, RealScreenBounds).Height = 0 Then
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Region the label would cover, computed with the same centre placement as the label drawing
    ''' routines. The label's position and resolved text are updated as side effects. It returns an
    ''' empty region when the label has no text, is hidden, resolves to empty text, or has its
    ''' anchor outside the Graphics clip bounds. The filter is not run here.
    ''' </summary>
    Public Function GetRegionEtiquette(ByVal g As Graphics, ByVal ID As String) As Region
        Dim krC As RectangleF = g.ClipBounds

        Dim Etiquette As MyEtiquette = CType(mEtiquettes(ID), MyEtiquette)

        If Not Etiquette Is Nothing Then

            If Etiquette.MacroTexte = "" And Etiquette.Texte = "" Then Return New Region

            If Not Etiquette.IsAffiche Then Return New Region

            Dim PointDEtiquette As Point
            Dim R As RectangleF = oParent.GetBoundsPBoxFromReelCoordonnees(mPts.GetMajeurPoints.GetBounds())
            PointDEtiquette = New Point(CInt(R.Left + R.Width / 2), CInt((R.Top + R.Height / 2)))

            Etiquette.PositionTemporaire = PointDEtiquette

            Etiquette.mT.TaSELRAZO = oParent.TaSELRAZO 'Instauration du pont pour l'analyse de la macrotexte
            Etiquette.mT.IndexPositionDansFichier = IndexPostionDansFichier
            Etiquette.Texte = Etiquette.mT.GetTexte(Etiquette.MacroTexte)

            If Etiquette.Texte <> "" Then

                If Not krC.Contains(PointDEtiquette.X, PointDEtiquette.Y) Then Return New Region

                Etiquette.SetRetiquette(g, Etiquette.Texte)

                Return Etiquette.mT.GetRegion(g, PointDEtiquette.X, PointDEtiquette.Y)
            End If
        End If

        Return New Region

    End Function

    ''' <summary>
    ''' Draws the outline with mBack without the drawability or border-width checks the other
    ''' contour routines make.
    ''' </summary>
    Public Sub DrawContourOnly(ByVal g As Graphics)


        mPath = GetPath()
        If IsNothing(mPath) Then Exit Sub
        g.SmoothingMode = SmoothingMode.HighQuality
        For Each P As GraphicsPath In mPath
            mBack.Bord.Draw(g, P, True) 'la dernière valeur indique si les sommets du contours doivent être reliés par des arcs de cercle
            P.Dispose()
        Next
    End Sub

#End Region
#End Region

    Public Sub GetProprietesFrom(ByVal R As MyPathBackground)
        mBack.GetProprietesFromBackground(R)
    End Sub

    Friend Function IsBoundsOK() As Boolean
        Return mPts.IsBoundsOK
    End Function
    Friend Function HasLowBounds() As Boolean
        Return mPts.HasLowBounds
    End Function
    Public Function GetLowBounds() As Double
        Return mPts.GetLowBounds()
    End Function
    ''' <summary>
    ''' Returns new paths built from the points; the caller owns and disposes them. The cached
    ''' largest path, its bounds and its points are refreshed at the same time. With no points it
    ''' returns Nothing and the caches keep their old values.
    ''' </summary>
    Friend Function GetPath() As GraphicsPath()
        If mPts.Count = 0 Then Return Nothing
        Dim Ps As GraphicsPath() = mPts.GetPaths
        mPathMajeur = GetMajeurPath(Ps)
        mBoundsMajeur = GetBoundsMajeur(Ps)
        mPointsMajeur = GetMajeurPoints()
        Return Ps
    End Function
    Public Sub CalculeBounds()
        mPts.CalculeBounds()
    End Sub
    Friend Function GetExcludePath() As GraphicsPath()
        If mPts.Count = 0 Then Return Nothing
        Return mPts.GetExcludePaths()
    End Function
    ''' <summary>
    ''' Concatenates the inclusion paths followed by the exclusion paths: 2 inclusion paths and 1
    ''' exclusion path give indexes 0 and 1, then 2. When both are Nothing, ReDim to -1 yields an
    ''' empty array.
    ''' </summary>
    Friend Function GetPathAndExcludePath(ByVal R As MyRectangleF) As GraphicsPath()

        Dim PosD As Integer
        'Comptage du nombre total de paths dans les points parents
        Dim n As Integer = 0
        Dim P As GraphicsPath() = GetPath()
        Dim E As GraphicsPath() = GetExcludePath()

        'Alimentation du tableau totalisant les paths IN et EX
        If P IsNot Nothing Then n += P.Length
        If E IsNot Nothing Then n += E.Length

        PosD = 0
        Dim PathIn() As GraphicsPath
        ReDim PathIn(n - 1)

        'Alimentation du tableau totalisant les paths IN
        If P IsNot Nothing Then
            For i As Integer = 0 To P.Length - 1
                PathIn(i) = P(i)
            Next
            PosD = P.Length
        End If

        'Alimentation du tableau totalisant les paths EXCLUDE
        If E IsNot Nothing Then
            For i As Integer = 0 To E.Length - 1
                PathIn(i + PosD) = E(i)
            Next
        End If
        Return PathIn
    End Function
    Friend Function GetRegion() As Region
        If mPts.Count = 0 Then Return Nothing
        Return mPts.GetRegion()
    End Function

    ''' <summary>
    ''' With no clipping rectangle it falls back to the full region of the points.
    ''' </summary>
    Friend Function GetDrawableRegion(ByVal RF As MyRectangleF) As Region
        If mPts.Count = 0 Then Return Nothing

        If RF IsNot Nothing Then
            Return mPts.GetDrawableRegion(RF)
        Else
            Return GetRegion()
        End If
    End Function

    ''' <summary>
    ''' Computes mRect from the points on first use and caches it. When mPts is Nothing it returns a
    ''' new empty rectangle without caching it.
    ''' </summary>
    Public Function GetBounds() As MyRectangleF
        If mRect IsNot Nothing Then Return mRect
        If mPts IsNot Nothing Then
            InitRectangle()
            Return mRect
        End If
        Return New MyRectangleF
    End Function

    ''' <summary>
    ''' The current best rectangle is replaced when a path is wider or taller than it, not when its
    ''' area is larger: bounds of 10x1 followed by 5x2 give 5x2, because 2 &gt; 1. GetMajeurPath
    ''' uses the same rule in the same order, so both pick the same path. An empty array gives an
    ''' empty rectangle here and Nothing from GetMajeurPath.
    ''' </summary>
    Public Function GetBoundsMajeur(ByVal P() As GraphicsPath) As MyRectangleF
        Dim RF As New MyRectangleF
        For Each Pa As GraphicsPath In P
            Dim RPath As MyRectangleF = MyRectangleF.FromRectangleF(Pa.GetBounds)
            If RPath.Width > RF.Width Or RPath.Height > RF.Height Then
                RF = RPath
            End If
        Next
        Return RF
    End Function

    ''' <summary>
    ''' Position of the largest polygon within mPts. ReGroupe uses it to skip that polygon when
    ''' copying the rest.
    ''' </summary>
    Public Function GetMajeurPointsIndex() As Integer
        Return mPts.GetMajeurPointsIndex()
    End Function
    Public Function GetMajeurPath(ByVal P() As GraphicsPath) As GraphicsPath

        Dim RPathMax As New RectangleF, M As GraphicsPath
        For Each Pa As GraphicsPath In P
            Dim RPath As RectangleF = Pa.GetBounds
            If RPath.Width > RPathMax.Width Or RPath.Height > RPathMax.Height Then
                RPathMax = RPath : M = Pa
            End If
        Next
        Return M
    End Function

    Public Sub InitRectangle()
        mRect = mPts.GetBounds()
    End Sub

    ''' <summary>
    ''' Must run after the points are loaded, since Bounds is Nothing until then and IsDrawable
    ''' treats a Nothing Bounds as not drawable.
    ''' </summary>
    Public Sub SetReelBounds()
        mBoundsForme = mPts.GetBounds()
    End Sub

    ''' <summary>
    ''' The mouse position is converted to real coordinates, and the test runs on a clone of the
    ''' points so the stored shape is never altered. Polygons with more than 100 vertices are first
    ''' simplified by Douglas-Peucker with a tolerance of a tenth of their larger side: bounds of
    ''' 500x200 give 50. Bounds gives a quick reject, then each polygon is checked by its own bounds
    ''' and by IsVisible.
    ''' </summary>
    Public Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean Implements ICoucheItemMSH.IsOnObject
        Dim PositionDeSouris As MyTriPoint = oParent.GetReelCoordonneesFromPTPBox(x, y)
        IsOnObject = False

        'Simplification des points pour tester si les bounds contiennent le point de souris
        Dim mO As MyPoints = CType(mPts.Clone, MyPoints)
        For i As Integer = 0 To mO.Count - 1
            If mO(i).mOp.Length > 100 Then
                Dim L As New List(Of MyTriPointArray)
                L.Add(mO(i).mOp)
                Dim B As MyRectangleF = mO(i).mOp.Bounds()
                Dim MinEp As Double = Math.Max(B.Width, B.Height) / 10
                Dim DP As New MyDouglasPeuker(L, MinEp)
                DP.Execute()
                mO(i).mOp = DP.mArrayOpOut(0)
            End If
        Next

        If Bounds.Contains(PositionDeSouris) Then

            For i As Integer = 0 To mO.Count - 1
                If mO(i).mOp.Bounds.Contains(PositionDeSouris) AndAlso mO(i).mOp.IsVisible(PositionDeSouris) Then
                    Return True
                End If
            Next

        End If

    End Function

    Public Function IsOnEtiquette(ByVal PositionSouris As Point) As Boolean Implements ICoucheItemMSH.IsOnEtiquette
        Dim KeyValue As DictionaryEntry
        For Each KeyValue In mEtiquettes
            If Me.IsOnEtiquette(CStr(KeyValue.Key), PositionSouris) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' A label is hit only when it is shown, the shared visibility flag is on, it has a macro text,
    ''' and the parent has a visible bitmap entry for its ID. Only then is the hit test done.
    ''' </summary>
    Public Function IsOnEtiquette(ByVal ID As String, ByVal PositionSouris As Point) As Boolean
        Dim Etiquette As IEtiquettes = mEtiquettes(ID)
        If Etiquette.IsAffiche AndAlso Me.IsVisibleEtiquette(Etiquette.ID) AndAlso Etiquette.MacroTexte <> Nothing AndAlso _
                oParent.ListeBMP(Etiquette.ID) IsNot Nothing AndAlso oParent.ListeBMP(Etiquette.ID).IsVisible Then
            If Etiquette.IsOnEtiquette(PositionSouris) Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the first label hit, in the enumeration order of mEtiquettes, or Nothing.
    ''' </summary>
    Public Function GetEtiquette(ByVal PositionSouris As Point) As IEtiquettes Implements ICoucheItemMSH.GetEtiquette
        Dim KeyValue As DictionaryEntry, Etiquette As IEtiquettes
        For Each KeyValue In mEtiquettes
            Etiquette = CType(KeyValue.Value, IEtiquettes)
            If Me.IsOnEtiquette(CStr(KeyValue.Key), PositionSouris) Then
                Return GetEtiquette(CStr(KeyValue.Key), PositionSouris)
            End If
        Next
        Return Nothing
    End Function
    Public Function GetEtiquette(ByVal ID As String, ByVal PositionSouris As Point) As IEtiquettes
        Dim Etiquette As IEtiquettes = mEtiquettes(ID)
        If Etiquette.IsAffiche AndAlso Me.IsVisibleEtiquette(Etiquette.ID) AndAlso Etiquette.MacroTexte <> Nothing AndAlso _
                oParent.ListeBMP(Etiquette.ID) IsNot Nothing AndAlso oParent.ListeBMP(Etiquette.ID).IsVisible Then
            If Etiquette.IsOnEtiquette(PositionSouris) Then
                Return Etiquette
            End If
        End If
        Return Nothing
    End Function

#Region "Filtre"
    ''' <summary>
    ''' Loads this zone's row into the table's attribute variables and evaluates the filter
    ''' expression with the parser. Visual Basic's True is -1, so negating it gives 1. Any numeric
    ''' result that CInt does not round to 0 passes: 0.4 rounds to 0 and fails. A non-numeric result
    ''' fails. Without a table, Resultat keeps whatever value the caller passed.
    ''' </summary>
    Public Sub mEtiquette_ResFiltre(ByVal Filtre As String, ByRef Resultat As Boolean)
        'filtre de l'étiquette

        If oParent.TaSELRAZO IsNot Nothing Then
            Dim P As New Parseur.ClasseParseur
            Dim V As Parseur.MyVariables = oParent.TaSELRAZO.VariablesAttributs
            Dim ValeurAffectee() As String = oParent.TaSELRAZO.RecupLigneTexte(IndexPostionDansFichier)
            V.SetValues(ValeurAffectee)
            P.PasseVariables(V, oParent.TaSELRAZO.EncodeIN)
            P.Phrase = Filtre
            P.Calcule()
            If IsNumeric(P.Resultat) Then
                Resultat = (-CInt(P.Resultat) <> 0)
            Else
                Resultat = False
            End If
        End If
    End Sub
#End Region

#Region "Gestion mémoire"
    ''' <summary>
    ''' Copies the zone. Points, style, labels, groups, diagram and variables are copied through
    ''' their own Clone methods, while the parent and mRect are shared with the copy. mBoundsForme
    ''' must be set, since its Clone is called.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone, ICoucheItemMSH.Clone
        Dim M As New MyCarte
        M.ID = Me.ID
        M.mGroupes = mGroupes.Clone
        M.mPts = CType(mPts.Clone, MyPoints)
        M.mDiag = CType(mDiag.Clone, MyCarte.MyDiagramme)
        If Vars IsNot Nothing Then M.Vars = CType(Vars.Clone, MyVariables)
        M.mBack = CType(mBack.Clone, MyPathBackground)
        M.mValeur = mValeur
        M.mCategorie = mCategorie
        M.mIsMissing = mIsMissing
        M.mEtiquettes = CType(mEtiquettes.Clone, MyEtiquettes)
        If mPuceSchema IsNot Nothing Then M.mPuceSchema = CType(mPuceSchema.Clone, MyPuce)
        If Vars IsNot Nothing Then M.Vars = CType(Vars.Clone, MyVariables)
        If oParent IsNot Nothing Then M.oParent = oParent
        M.mRect = mRect
        M.mRapport = mRapport
        If ZonesLimitroves IsNot Nothing Then M.ZonesLimitroves = CType(ZonesLimitroves.Clone, ArrayList)
        M.DernierRayon = DernierRayon
        M.DernierRayonLissage = DernierRayonLissage
        M.DernierTypeLissage = DernierTypeLissage
        M.IndexPostionDansFichier = IndexPostionDansFichier
        M.mBoundsForme = CType(mBoundsForme.Clone, MyRectangleF)
        Return M
    End Function

    ''' <summary>
    ''' Same copy as Clone except that the points stay the new empty MyPoints from the field
    ''' initializer and mBoundsForme stays Nothing.
    ''' </summary>
    Public Function CloneOnlyCartesSansPts() As MyCarte
        Dim M As New MyCarte
        M.ID = Me.ID
        M.mGroupes = mGroupes.Clone
        M.mDiag = CType(mDiag.Clone, MyCarte.MyDiagramme)
        If Vars IsNot Nothing Then M.Vars = CType(Vars.Clone, MyVariables)
        M.mBack = CType(mBack.Clone, MyPathBackground)
        M.mValeur = mValeur
        M.mCategorie = mCategorie
        M.mIsMissing = mIsMissing
        M.mEtiquettes = CType(mEtiquettes.Clone, MyEtiquettes)
        If mPuceSchema IsNot Nothing Then M.mPuceSchema = CType(mPuceSchema.Clone, MyPuce)
        If Vars IsNot Nothing Then M.Vars = CType(Vars.Clone, MyVariables)
        If oParent IsNot Nothing Then M.oParent = oParent
        M.mRect = mRect
        M.mRapport = mRapport
        If ZonesLimitroves IsNot Nothing Then M.ZonesLimitroves = CType(ZonesLimitroves.Clone, ArrayList)
        M.DernierRayon = DernierRayon
        M.DernierRayonLissage = DernierRayonLissage
        M.DernierTypeLissage = DernierTypeLissage
        M.IndexPostionDansFichier = IndexPostionDansFichier
        Return M
    End Function

    ''' <summary>
    ''' Releases the points, paths, diagram and symbol image. mPts becomes Nothing, so methods that
    ''' read mPts.Count throw after this call. Groups are only cleared, not set to Nothing.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose, ICoucheItemMSH.Dispose
        If mPts IsNot Nothing Then
            mPts.Dispose()
            mPts = Nothing
        End If
        If mPathMajeur IsNot Nothing Then mPathMajeur.Dispose()
        If Not IsNothing(mPath) Then
            For i As Integer = 0 To mPath.Length - 1
                If mPath(i) IsNot Nothing Then
                    mPath(i).Dispose()
                End If
            Next
            mPath = Nothing
        End If
        If mDiag IsNot Nothing Then
            mDiag.Dispose()
            mDiag = Nothing
        End If
        If mPuceSchema IsNot Nothing Then
            If mPuceSchema.mSymbol IsNot Nothing Then
                mPuceSchema.mSymbol.Dispose()
            End If
        End If
        mGroupes.Clear()
    End Sub

#End Region
    'Sérialisation personnalisée, ici on traite que les annotation <sérializable> ou <nonsérializable>
#Region "Sérialisation"

    ''' <summary>
    ''' Me.New() runs the field initializers first. Each member listed by MySerialiseur.GetMembres
    ''' is then read by name, and failures are ignored, so an absent entry keeps its initializer
    ''' value. Non-serialized fields such as oParent remain Nothing.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New()

        Dim t As Type = Me.GetType()
        Dim l As ArrayList = SELRAZO.Carte.Serialisation.MySerialiseur.GetMembres(t)
        Dim entry As FieldInfo
        For Each entry In l
            Try
                entry.SetValue(Me, info.GetValue(entry.Name, entry.FieldType))
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Writes the same member list by field name. The constructor above must get the identical list
    ''' from GetMembres for the names to match.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        Dim t As Type = Me.GetType()
        Dim l As ArrayList = SELRAZO.Carte.Serialisation.MySerialiseur.GetMembres(t)
        Dim entry As FieldInfo
        For Each entry In l
            info.AddValue(entry.Name, entry.GetValue(Me))
        Next
    End Sub

#Region "Membres ajoutés irl"
    ''' <summary>
    ''' Used by the discretisation interface to set the category and the missing flag directly,
    ''' leaving mValeur unchanged.
    ''' </summary>
    Public Sub SetCategorie(ByVal Value As String, ByVal IsMissing As Boolean) Implements Divers.IItemDiscretisable.SetCategorie
        mCategorie = Value
        mIsMissing = IsMissing
    End Sub

#End Region

#End Region

#Region "Object"

#Region "Properties"

#Region "interface IItemDiscretisable"
    Public Property Bounds() As MyRectangleF Implements Divers.IItemDiscretisable.Bounds
        Set(value As MyRectangleF)
            mBoundsForme = value
        End Set
        Get
            Return mBoundsForme
        End Get
    End Property
    ''' <summary>
    ''' IndexPostionDansFichier 1 gives Row 0.
    ''' </summary>
    Public ReadOnly Property Row() As Integer Implements Divers.IItemDiscretisable.Row
        Get
            Return IndexPostionDansFichier - 1
        End Get
    End Property
    Public Event BoundsChanged As EventHandler Implements Divers.IItemDiscretisable.BoundsChanged
#End Region

#End Region

#Region "Methods"

    ''' <summary>
    ''' IsFiltreApplied lets a caller that already ran the filter skip it. Points closed at entry
    ''' are opened for the drawing and closed again afterwards, while points already open stay open.
    ''' mBoundsMajeur is read as last set by GetPath, since OpenPTS does not refresh it.
    ''' </summary>
    Public Sub DrawEtiquette(ByVal g As Graphics, ByVal ID As String, ByVal IsFiltreApplied As Boolean) Implements ICoucheItemMSH.DrawEtiquette

        If oParent Is Nothing Then Exit Sub

        Dim Etiquette As MyCarteEtiquette = CType(mEtiquettes(ID), MyCarteEtiquette)
        If Etiquette Is Nothing Then Exit Sub

        '< si macrotexte vide >
        If Etiquette.MacroTexte = "" And Etiquette.Texte = "" Then Exit Sub

        '< Filtre >
        If Not IsFiltreApplied Then
            AddHandler Etiquette.mT.ResFiltre, AddressOf mEtiquette_ResFiltre
            Etiquette.mT.AppliquerFiltre()
            RemoveHandler Etiquette.mT.ResFiltre, AddressOf mEtiquette_ResFiltre
        End If

        '< Si + Si texte >
        If Not Etiquette.IsAffiche Then Exit Sub

        '< Ouverture des points si ils ont été fermé >
        Dim Opened As Boolean = Me.IsOpenPTS
        If Not Opened Then
            OpenPTS()
        End If

        Dim R As RectangleF = oParent.GetBoundsPBoxFromReelCoordonnees(mBoundsMajeur)

        Etiquette.PositionTemporaire = New Point(CInt(R.Left + R.Width / 2), CInt(R.Top + R.Height / 2))

        Etiquette.mT.TaSELRAZO = oParent.TaSELRAZO 'Instauration du pont pour l'analyse de la macrotexte
        Etiquette.mT.IndexPositionDansFichier = IndexPostionDansFichier
        '< Mise en premier de la macrotexte dans le texte >
        Etiquette.Texte = Etiquette.mT.GetTexte(Etiquette.MacroTexte)
        If Etiquette.Texte <> "" Then
            ' The label is drawn with the export font and a zero EpObjet, then its font is
            ' switched to the drawing font with GetFontDessin.
            Dim FtNew As Font = Déclarations.CONFIG.CARTE.GetFontExport(Etiquette.F)
            Etiquette.F = FtNew
            Etiquette.EpObjet = 0
            Etiquette.Draw(g, Etiquette.PositionTemporaire.X, Etiquette.PositionTemporaire.Y)
            Etiquette.F = Déclarations.CONFIG.CARTE.GetFontDessin(Etiquette.F)
        End If

        '< Fermeture des points des points si ils n'ont pas d'autres interêts >
        If Not Opened Then
            ClosePTS()
        End If

    End Sub

    ''' <summary>
    ''' REtiquette is cleared even when nothing ends up drawn. The filter runs only for zones that
    ''' overlap RealScreenBounds, and the call to the overload with True prevents it from running a
    ''' second time.
    ''' </summary>
    Public Sub DrawEtiquette(ByVal g As Graphics, ByVal ID As String, ByVal RealScreenBounds As RectangleF) Implements ICoucheItemMSH.DrawEtiquette


        Dim Etiquette As MyCarteEtiquette = CType(mEtiquettes(ID), MyCarteEtiquette)
        If Etiquette Is Nothing Then Exit Sub

        Etiquette.REtiquette = Nothing

        '< si macrotexte vide >
        If Etiquette.MacroTexte = "" And Etiquette.Texte = "" Then Exit Sub
        If IsDrawable(RealScreenBounds) Then
            '< Filtre >
            AddHandler Etiquette.mT.ResFiltre, AddressOf mEtiquette_ResFiltre
            Etiquette.mT.AppliquerFiltre()
            RemoveHandler Etiquette.mT.ResFiltre, AddressOf mEtiquette_ResFiltre

            '< Si + Si texte >
            If Not Etiquette.IsAffiche Then Exit Sub
            DrawEtiquette(g, ID, True)
        End If
    End Sub
    Public Sub DrawLegende(ByVal g As Graphics, ByVal R As RectangleF) Implements ICoucheItemMSH.DrawLegende
        'voir MyLegende
    End Sub
#End Region


#Region "Interfaces ICoucheItem"

#Region "ICoucheItem"
    Public Property Identifiant() As String
        Get
            Return ID
        End Get
        Set(ByVal value As String)
            ID = value
        End Set
    End Property

    Public Property IsOpenPTS() As Boolean
        Get
            Return mIsOpenPTS
        End Get
        Set(ByVal Value As Boolean)
            mIsOpenPTS = Value
        End Set
    End Property

    Private Sub OpenPath() Implements ICoucheItemMSH.OpenPath

    End Sub

    Public Property Parent() As ICoucheMSH
        Get
        End Get
        Set(ByVal value As ICoucheMSH)
        End Set
    End Property

    ''' <summary>
    ''' The only setter of oParent in this class. It must be called after deserialization, because
    ''' oParent is not serialized.
    ''' </summary>
    Public Property ParentCarte() As MyCartes
        Get
            Return oParent
        End Get
        Set(ByVal value As MyCartes)
            oParent = value
        End Set
    End Property
#End Region

#End Region

#End Region

#Region "Infobulle"
#End Region

#Region "Diagramme"
    ''' <summary>
    ''' Diagram settings for a zone. Clone copies the mPts array reference, so a copy shares its
    ''' point array with the original, and Dispose only drops that reference.
    ''' </summary>
    <Serializable()> _
    Public Class MyDiagramme
        Implements ICloneable, IDisposable
        Public mIsLegend As Boolean = True
        <VBA(False)> Public mPts() As Point
        Public mDensite As Integer = 10
        Public mPtsWidth As Integer = 4
        Public mTypeDeSemi As Legendes.MyGraph.TypeDeSemiDePoint = Legendes.MyGraph.TypeDeSemiDePoint.UnPointEgalN
        Public mTypeDiagramme As TypeDiagramme = TypeDiagramme.Barres
        Public mTypePt As TypeDePoint = TypeDePoint.Disque
        Enum TypeDiagramme
            Barres
            Disques
            NuageDePoints
            Secteurs
            Icones
            DemisCerclesAffrontes
            DisquesPleins
        End Enum
        Enum TypeDePoint
            Disque
            Carre
            Diamant
            Etoile
            Plus
            Moins
            Croix
            Triangle
            TriangleInverse
        End Enum

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim D As New MyDiagramme
            If Not IsNothing(Me.mPts) Then D.mPts = Me.mPts
            D.mDensite = Me.mDensite
            D.mPtsWidth = Me.mPtsWidth
            D.mIsLegend = Me.mIsLegend
            D.mTypeDiagramme = Me.mTypeDiagramme
            D.mTypeDeSemi = Me.mTypeDeSemi
            D.mTypePt = Me.mTypePt
            Return D
        End Function
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            mPts = Nothing
        End Sub
    End Class
#End Region

End Class
End Namespace
