' Base state and behaviour for one item of a map layer: its row in the parent layer's table, its
' numeric value or category, its drawing styles and its labels. The parent layer (oParent)
' supplies the table, the variable definitions, the value column, the statistics and the map. Most
' methods therefore need Parent set and IndexPostionDansFichier pointing at a valid row before
' they are called. SetValeur and SetCategorie fill the value or category from that row. GetTexte
' and Etiquette_ResFiltre substitute the row's values into label templates and filter expressions.
' Labels are drawn and hit-tested through MyEtiquette, and the item is saved, restored and cloned
' through XML and a type switch on the parent's kind.
Imports System.Xml
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Parseur.GeoProjections.GeoProjection.dotSpatial.Positioning
Imports System.Xml.XPath
Imports Selrazo.Config
Imports Selrazo.Utilities
Imports System.Text

Namespace Couches
Partial Public MustInherit Class MyCoucheItemFactory
    Implements ICoucheItemMSH

    ''' <summary>
    ''' Starts an item with no data row (index -1), no identifier or category, a zero value flagged
    ''' as missing, visible labels and empty label and group collections; the value only becomes
    ''' present once SetValeur or SetCategorie reads a row.
    ''' </summary>
    Sub New()
        mIsVisibleEtiquette = True
        mGroupes = New MyStringArray()
        mID = ""
        mCategorie = ""
        mIsVisibleEtiquette = True
        mIsMissing = True
        mValeur = 0
        mIsDessine = False
        mBoundsForme = New MyRectangleF
        mEtiquettes = New MyEtiquettes

        mIndexPostionDansFichier = -1

        mGroupes = New MyStringArray()
    End Sub

    ''' <summary>
    ''' Stored as a Double but exposed through the String property Valeur, so VB converts on every
    ''' get and set; assigning text that is not a number throws a conversion error, which SetValeur
    ''' catches.
    ''' </summary>
    Private mValeur As Double
    Private mIsMissing As Boolean
    ''' <summary>
    ''' Row of this item in the parent layer's table, passed as the row argument to Cell and
    ''' RecupLigneTexte; -1 means no row has been assigned.
    ''' </summary>
    Private mIndexPostionDansFichier As Integer
    Private mGroupes As MyStringArray
    ''' <summary>
    ''' Public field behind Parent, also read and written directly by SetCloneBase, GetVars and the
    ''' table-driven methods below.
    ''' </summary>
    Public oParent As MyCoucheFactory
    Public Property IsMissing() As Boolean Implements ICoucheItemMSH.IsMissing
        Get
            Return mIsMissing
        End Get
        Set(ByVal value As Boolean)
            mIsMissing = value
        End Set
    End Property

    Public Property Groupes() As MyStringArray
        Get
            Return mGroupes
        End Get
        Set(ByVal value As MyStringArray)
            mGroupes = value
        End Set
    End Property

#Region "PARENT"

    Public Property Parent() As MyCoucheFactory Implements ICoucheItemMSH.Parent
        Get
            Return oParent
        End Get
        Set(ByVal value As MyCoucheFactory)
            oParent = value
        End Set
    End Property
    ''' <summary>
    ''' Returns this item as a point item when it has no parent or its parent layer is of point
    ''' type, otherwise Nothing; the five To properties that follow apply the same test, each for
    ''' its own parent type.
    ''' </summary>
    Public ReadOnly Property ToVille() As MyVille
        Get
            If Parent Is Nothing Then Return Me
            If Parent.TypeParent = Fonctions.TypeDeParent.Point Then
                Return Me
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ToReseau() As MyReseau
        Get
            If Parent Is Nothing Then Return Me
            If Parent.TypeParent = Fonctions.TypeDeParent.Reseau Then
                Return Me
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ToPolygone() As MyPolygone
        Get
            If Parent Is Nothing Then Return Me
            If Parent.TypeParent = Fonctions.TypeDeParent.Polygone Then
                Return Me
            End If
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property ToCercle() As MyCercle
        Get
            If Parent Is Nothing Then Return Me
            If Parent.TypeParent = Fonctions.TypeDeParent.Cercle Then
                Return Me
            End If
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property ToFlu() As MyFlu
        Get
            If Parent Is Nothing Then Return Me
            If Parent.TypeParent = Fonctions.TypeDeParent.Flux Then
                Return Me
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ToCarte() As Base.MyCarte
        Get
            If Parent Is Nothing Then Return Me
            If Parent.TypeParent = Fonctions.TypeDeParent.Carte Then
                Return Me
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The map is held by the parent layer, not by the item, so without a parent the getter returns
    ''' Nothing and the setter does nothing.
    ''' </summary>
    Public Overridable Property ParentCarte() As Base.MyCartes
        Get
            If Parent IsNot Nothing Then Return oParent.Carte
            Return Nothing
        End Get
        Set(ByVal value As Base.MyCartes)
            If Parent IsNot Nothing Then oParent.Carte = value
        End Set
    End Property

#End Region

    Private mIsDessine As Boolean
    Public Overridable Property IsDessine() As Boolean
        Get
            Return mIsDessine
        End Get
        Set(ByVal value As Boolean)
            mIsDessine = value
        End Set
    End Property

    Public MustOverride Function IsDrawable(ByVal RealScreenBounds As System.Drawing.RectangleF) As Boolean

    Public MustOverride Sub DrawLegende(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.RectangleF) Implements ICoucheItemMSH.DrawLegende

    ''' <summary>
    ''' Reading gives the stored Double as text and writing parses text back to a Double, so clones
    ''' and callers pass the value as a string.
    ''' </summary>
    Public Property Valeur() As String Implements ICoucheItemMSH.Valeur
        Get
            Return mValeur
        End Get
        Set(ByVal value As String)
            mValeur = value
        End Set
    End Property
    Private mBoundsForme As MyRectangleF

    Public Event BoundsChanged As EventHandler Implements ICoucheItemMSH.BoundsChanged

    Public Overridable Property Bounds() As MyRectangleF Implements ICoucheItemMSH.Bounds
        Get
            Return mBoundsForme
        End Get
        Set(ByVal value As MyRectangleF)
            mBoundsForme = value
        End Set
    End Property
    Public MustOverride Sub OpenPath() Implements ICoucheItemMSH.OpenPath
    Public MustOverride Sub ClosePTS() Implements ICoucheItemMSH.ClosePTS
    Public MustOverride Sub Dispose() Implements ICoucheItemMSH.Dispose


    Public MustOverride Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean Implements ICoucheItemMSH.IsOnObject
    Public MustOverride Sub OpenPTS() Implements ICoucheItemMSH.OpenPTS

    Public MustOverride Function GetPositionCarte() As System.Drawing.Point

    Public Property IndexPostionDansFichier() As Integer Implements ICoucheItemMSH.IndexPostionDansFichier
        Get
            Return mIndexPostionDansFichier
        End Get
        Set(ByVal Value As Integer)
            mIndexPostionDansFichier = Value
        End Set
    End Property
    ''' <summary>
    ''' Retourne le N° de la ligne stocké dans IndexPostionDansFichier, (-1) pour obtenir un index dans le cas de tableaux
    ''' </summary>
    Public ReadOnly Property Row As Integer Implements Selrazo.Parseur.GeoProjections.IQuadObject.Row
        Get
            ' Example: an item stored at position 5 reports Row 4, and the default position -1
            ' reports -2.
            Return IndexPostionDansFichier - 1
        End Get
    End Property

    Public Overridable Property IsOpenPTS() As Boolean Implements ICoucheItemMSH.IsOpenPTS
        Get
            Return mIsOpenPTS
        End Get
        Set(ByVal Value As Boolean)
            mIsOpenPTS = Value
        End Set
    End Property

    Private mIsOpenPTS As Boolean

    Private mIsVisibleEtiquette As Boolean
    ''' <summary>
    ''' The getter ignores ID and returns one flag shared by all of the item's labels; the setter
    ''' only acts when a label with that ID exists.
    ''' </summary>
    Default Public Property IsVisibleEtiquette(ByVal ID As String) As Boolean
        Get
            Return mIsVisibleEtiquette
        End Get
        Set(ByVal value As Boolean)
            If mEtiquettes.CleExiste(ID) Then
                ' Hiding a label also clears its stored rectangle, so that an empty area is left
                ' behind for hit-testing and overlap checks.
                If Value = False Then
                    mEtiquettes(ID).REtiquette = New RectangleF
                End If
                mIsVisibleEtiquette = Value
            End If
        End Set
    End Property

    Private mCategorie As String
    Public Property Categorie() As String Implements Base.Divers.IItemDiscretisable.Categorie
        Get
            Return mCategorie
        End Get
        Set(ByVal Value As String)
            mCategorie = Value
        End Set
    End Property
    Private mEtiquettes As MyEtiquettes
    Public Property Etiquettes() As MyEtiquettes Implements Base.Divers.IItemDiscretisable.Etiquettes
        Get
            Return mEtiquettes
        End Get
        Set(ByVal Value As MyEtiquettes)
            mEtiquettes = Value
        End Set
    End Property
    Private mID As String
    Public Property Identifiant() As String Implements ICoucheItemMSH.Identifiant
        Get
            Return mID
        End Get
        Set(ByVal value As String)
            mID = value
        End Set
    End Property

    Private mFleche As Dessin.MyFleche
    Private mBack As Dessin.MyBackground
    Public Property Fleche() As Dessin.MyFleche
        Get
            Return mFleche
        End Get
        Set(ByVal Value As Dessin.MyFleche)
            mFleche = Value
        End Set
    End Property

    Public Property Back() As Dessin.MyBackground
        Get
            Return mBack
        End Get
        Set(ByVal Value As Dessin.MyBackground)
            mBack = Value
        End Set
    End Property
    ''' <summary>
    ''' Fill settings live inside Back; with no Back the getter returns Nothing and assignments are
    ''' dropped, and Bord below behaves the same way.
    ''' </summary>
    Public Property BackInterieur() As Dessin.MyInterieur
        Get
            If mBack IsNot Nothing Then Return mBack.Interieur
            Return Nothing
        End Get
        Set(ByVal Value As Dessin.MyInterieur)
            If mBack IsNot Nothing Then
                mBack.Interieur = Value
            End If
        End Set
    End Property

    Public Property Bord() As Dessin.MyBord
        Get
            If mBack IsNot Nothing Then Return mBack.Bord
            Return Nothing
        End Get
        Set(ByVal Value As Dessin.MyBord)
            If mBack IsNot Nothing Then
                mBack.Bord = Value
            End If
        End Set
    End Property

    Public mPuce As MyPuce
    Public Property Puce() As MyPuce
        Get
            Return mPuce
        End Get
        Set(ByVal Value As MyPuce)
            mPuce = Value
        End Set
    End Property

    Private mPuceSchema As Dessin.MyPuce
    Public Property PuceSchema() As Dessin.MyPuce
        Get
            Return mPuceSchema
        End Get
        Set(ByVal value As Dessin.MyPuce)
            mPuceSchema = value
        End Set
    End Property

#Region "XML"

    ''' <summary>
    ''' Applies only the style elements present under the current node, each onto the style object
    ''' the item already holds, then loads the labels.
    ''' </summary>
    Public Sub SetXML(ByVal It As XPathNodeIterator)
        Dim ItAtt As XPathNodeIterator
        ItAtt = It.Current.Select("Background")
        If ItAtt.MoveNext Then
            Back.SetXMLAll(ItAtt)
        End If
        ItAtt = It.Current.Select("Bord")
        If ItAtt.MoveNext Then
            ' Bord reads through Back, so a Bord element is applied to the border held by the
            ' background.
            Bord.SetXMLAll(ItAtt)
        End If
        ItAtt = It.Current.Select("Puce")
        If ItAtt.MoveNext Then
            Puce.mPuce.SetXMLAll(ItAtt)
        End If
        ItAtt = It.Current.Select("Fleche")
        If ItAtt.MoveNext Then
            Fleche.SetXMLAll(ItAtt)
        End If

        SetXMLEtiquettes(It)
    End Sub

    ''' <summary>
    ''' Builds one CoucheItem element indented by niveau tabs; for example niveau 2 gives two tabs
    ''' before the opening tag and three before inner lines.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal Indice As Integer, ByVal IsKey As Boolean) As String
        Dim schema As New Text.StringBuilder, i As Integer, Espace1 As String = "", Espace2 As String

        For i = 1 To niveau
            Espace1 += vbTab
        Next i
        Espace2 = Espace1 & vbTab

        If IsHeader Then
            schema.Append("<?xml version='1.0' encoding='UTF-8'?>")
            schema.Append(vbCrLf)
            schema.Append(vbCrLf)
        End If

        If IsKey Then
            ' The identifier goes through SecurityElement.Escape so that quotes, ampersands or
            ' angle brackets in it cannot break the attribute.
            schema.Append(Espace1 & "<CoucheItem Index='" & Indice.ToString & "' Key='" & System.Security.SecurityElement.Escape(Identifiant) & "'>" & vbCrLf)
        Else
            schema.Append(Espace1 & "<CoucheItem Index='" & Indice.ToString & "'>" & vbCrLf)
        End If
        ' Style elements are written only when the parent layer reports that this item's
        ' background differs, so unchanged items save just their index and labels.
        If Parent.HasBackgroundChanged(Me) Then
            If Back IsNot Nothing Then
                schema.Append(Back.GetXML(False, niveau + 1))
            End If
            If Bord IsNot Nothing Then
                schema.Append(Bord.GetXML(False, niveau + 1))
            End If
            If Puce IsNot Nothing Then
                schema.Append(Puce.mPuce.GetXML(False, niveau + 1))
            End If
            If Fleche IsNot Nothing Then
                schema.Append(Fleche.GetXML(False, niveau + 1))
            End If
        End If

        ' Labels are nested one level deeper than the item, using the second indentation string.
        schema.Append(GetXMLEtiquettes(niveau, Espace2))

        Config.MyXML.SetBaliseFerme(schema, niveau, "CoucheItem")
        Return schema.ToString
    End Function

    ''' <summary>
    ''' For each Etiquette element under Etiquettes, the Nom attribute selects an existing label to
    ''' update; an unknown name creates a new label stored under that name.
    ''' </summary>
    Sub SetXMLEtiquettes(ByVal It As XPathNodeIterator)
        Dim ItLocal As XPathNodeIterator
        Dim cle As String
        Dim vEtiquette As MyEtiquette
        ItLocal = It.Current.Select("Etiquettes")
        If ItLocal.MoveNext Then

            Dim ItAtt As XPathNodeIterator = ItLocal.Current.Select("Etiquette")
            While ItAtt.MoveNext()
                cle = ItAtt.Current.GetAttribute("Nom", "")
                If Me.Etiquettes.CleExiste(cle) Then
                    vEtiquette = Me.Etiquettes(cle)
                    vEtiquette.SetXML(ItAtt)
                Else
                    Dim nEtiquette As MyEtiquette = New MyEtiquette
                    nEtiquette.mNom = cle
                    nEtiquette.SetXML(ItAtt)
                    Me.Etiquettes.Add(cle, nEtiquette)
                End If
            End While

        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string unless the parent reports a label change for this item and the item
    ''' has at least one label.
    ''' </summary>
    Function GetXMLEtiquettes(ByVal niveau As Integer, ByVal Espace2 As String) As String
        Dim schema As New Text.StringBuilder
        If Parent.HasEtiquetteChanged(Me) Then
            If Etiquettes.Count > 0 Then
                Config.MyXML.SetBaliseOuvre(schema, niveau + 1, "Etiquettes")
                Dim o As DictionaryEntry, ev As MyEtiquette
                For Each o In Etiquettes
                    ev = o.Value
                    ' Labels the parent marks as changed are written in full at niveau+2; the
                    ' others get a self-closing element carrying only their Nom, which lets the
                    ' list keep every label name.
                    If Parent.HasEtiquetteChanged(o.Key, ev) Then
                        schema.Append(ev.GetXML(False, niveau + 2))
                    Else
                        schema.Append(Espace2 & vbTab & "<Etiquette Nom='" & System.Security.SecurityElement.Escape(ev.mNom) & "' />" & vbCrLf)
                    End If
                Next
                Config.MyXML.SetBaliseFerme(schema, niveau + 1, "Etiquettes")
            End If
        End If

        Return schema.ToString
    End Function
#End Region

    ''' <summary>
    ''' Returns Nothing when there is no parent or table, when the row index is past the table's N,
    ''' or when the parent has no variable list; otherwise it fills the parent's variables with this
    ''' item's row.
    ''' </summary>
    Public Function GetVars() As Selrazo.Carte.Base.Variables.MyVariables Implements ICoucheItemMSH.GetVars 'Variables de la ville
        If oParent Is Nothing OrElse oParent.TableSELRAZO Is Nothing OrElse oParent.TableSELRAZO.N < IndexPostionDansFichier Then Exit Function
        If oParent.Variables Is Nothing Then Exit Function
        Dim Vars As Selrazo.Carte.Base.Variables.MyVariables, sLigne() As String

        sLigne = oParent.TableSELRAZO.RecupLigneTexte(IndexPostionDansFichier)

        Vars = oParent.Variables
        ' The row's text cells are matched against the table's own variable definitions, so the
        ' values take the table's column order.
        Vars.SetValues(sLigne, oParent.TableSELRAZO.mVariables)

        Return Vars
    End Function

    ''' <summary>
    ''' Builds on GetVars and stays Nothing when no row could be read.
    ''' </summary>
    Public Function GetVarsSup() As Selrazo.Carte.Base.Variables.MyVariables Implements ICoucheItemMSH.GetVarsSup
        Dim Vars As Selrazo.Carte.Base.Variables.MyVariables = GetVars()

        If Vars IsNot Nothing Then
            Vars = Vars.GetVarsSup()
        End If

        Return Vars
    End Function

    ''' <summary>
    ''' Index is zero-based among the attribute variables, while Cell takes it plus one; an
    ''' out-of-range index is ignored and any read error leaves the identifier unchanged.
    ''' </summary>
    Public Sub SetIDIndex(ByVal Index As Integer) Implements ICoucheItemMSH.SetIDIndex
        If Index > -1 AndAlso oParent.TableSELRAZO IsNot Nothing AndAlso Index < oParent.TableSELRAZO.VariablesAttributs.Count Then
            Try
                mID = oParent.TableSELRAZO.Cell(IndexPostionDansFichier, Index + 1)
            Catch ex As Exception

            End Try
        End If
    End Sub


    ''' <summary>
    ''' Wraps SetValeur so that a missing parent, table or variable does not escape to the caller;
    ''' the item then keeps whatever state it had.
    ''' </summary>
    Public Sub SetValeurIndex() Implements ICoucheItemMSH.SetValeurIndex
        Try
            SetValeur()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads the cell in the parent's value column for this item's row; numeric columns fill the
    ''' value, columns of type C fill the category, and any other type leaves the item unchanged.
    ''' </summary>
    Public Sub SetValeur()
        Dim s As String
        ' A value index of -1 means no value column is selected, so the item is reset to zero and
        ' marked missing.
        If oParent.ValeurIndex = -1 Then
            mValeur = 0
            mIsMissing = True
            Exit Sub
        End If
        If Parseur.MyVariable.IsTypeNumeric(oParent.Variables(oParent.ValeurIndex).mType) Then
            s = oParent.TableSELRAZO.Cell(IndexPostionDansFichier, oParent.ValeurIndex + 1)
            ' In VB a string equal to Nothing is also equal to an empty string, so both an empty
            ' cell and a lone comma count as missing.
            If s = Nothing Or s = "," Then
                mValeur = 0
                mIsMissing = True
            Else
                Try
                    ' Implicit conversion from the cell text to Double; text that cannot be parsed
                    ' falls into the Catch and leaves the value at zero, flagged missing.
                    mValeur = s
                    mIsMissing = False
                Catch ex As Exception
                    mValeur = 0
                    mIsMissing = True
                End Try
            End If
        ElseIf oParent.Variables(oParent.ValeurIndex).mType = Parseur.MyVariable.TypeDeVariable.C Then
            ' For a categorical column the cell text becomes the category; an empty cell marks the
            ' item missing.
            s = oParent.TableSELRAZO.Cell(IndexPostionDansFichier, oParent.ValeurIndex + 1)
            If s <> Nothing Then
                Try
                    mCategorie = s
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
    ''' Wraps SetCategorie and swallows its exceptions, as SetValeurIndex does for values.
    ''' </summary>
    Public Sub SetCategorieIndex() Implements ICoucheItemMSH.SetCategorieIndex
        Try
            SetCategorie()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Unlike SetValeur, this takes the cell text of the value column as the category whatever the
    ''' column's type.
    ''' </summary>
    Public Sub SetCategorie()
        Dim s As String
        If oParent.ValeurIndex = -1 Then
            mValeur = 0
            mIsMissing = True
            Exit Sub
        End If
        s = oParent.TableSELRAZO.Cell(IndexPostionDansFichier, oParent.ValeurIndex + 1)
        If s <> Nothing Then
            Try
                mCategorie = s
                mIsMissing = False
                If mCategorie = "" Then
                    mIsMissing = True
                Else
                    ' A lone comma is treated as missing only when the column is numeric; in a
                    ' text column it is kept as a real category.
                    If mCategorie = "," And Parseur.MyVariable.IsTypeNumeric(oParent.Variables(oParent.ValeurIndex).mType) Then
                        mIsMissing = True
                    End If
                End If
            Catch ex As Exception
                mIsMissing = True
            End Try
        Else
            mIsMissing = True
        End If
    End Sub

    ''' <summary>
    ''' Converts the map's drawing frame to real coordinates and reports whether the item's bounds
    ''' overlap it with a positive width and height; items with no map are always treated as
    ''' drawable.
    ''' </summary>
    Public Function IsDrawable() As Boolean
        If ParentCarte IsNot Nothing Then
            Dim RCadre As New RectangleF(ParentCarte.mCadreDessin.X, ParentCarte.mCadreDessin.Y, ParentCarte.mCadreDessin.Width, ParentCarte.mCadreDessin.Height)
            Dim RReel As MyRectangleF = ParentCarte.GetReelBoundsFromPTPBox(RCadre)
            If Bounds IsNot Nothing AndAlso Bounds.IntersectWith(RReel) AndAlso (Bounds.Width > 0 And Bounds.Height > 0) Then
                Return True
            End If
            Return False
        End If
        ' Without a map there is no frame to test against, so drawing is not blocked.
        Return True
    End Function

    ''' <summary>
    ''' Example result: "12, ID = A7, " followed by the parent's text; labels are appended only when
    ''' their ParentObjet is this item's parent.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As String = IndexPostionDansFichier.ToString

        If mID <> Nothing Then
            s &= ", ID = " & mID
        End If

        If Parent IsNot Nothing Then
            s &= ", " & Parent.ToString
        End If

        Dim oEtiquette As MyEtiquette
        For Each o As DictionaryEntry In mEtiquettes
            oEtiquette = o.Value
            If oEtiquette.ParentObjet Is Parent Then
                s &= ", " & oEtiquette.ToString
            End If
        Next
        Return s
    End Function

    ''' <summary>
    ''' Replaces each "&amp;name" token in St with the row's value of that variable, and each
    ''' "&amp;label_name" token with the variable's label, then applies RemplaceFormat.
    ''' </summary>
    Public Overridable Function GetTexte(ByVal St As String) As String Implements ICoucheItemMSH.GetTexte
        Dim Chaine As String = St, mS As String

        ' A Nothing or empty template is returned as it is, without reading the row.
        If St = Nothing Then Return St


        If oParent.Variables IsNot Nothing AndAlso oParent.TableSELRAZO IsNot Nothing Then
            Dim sLigne() As String, VarTmp As Selrazo.Carte.Base.Variables.MyVariables = oParent.Variables.TriVariablesLongueur
            sLigne = oParent.TableSELRAZO.RecupLigneTexte(IndexPostionDansFichier)


            VarTmp.SetValues(sLigne, oParent.TableSELRAZO.mVariables)

            Dim mVar As Selrazo.Carte.Base.Variables.MyVariable

            ' Variables are taken in the order given by TriVariablesLongueur; because Replace is
            ' case-sensitive and the names are lowercased, tokens in the template must be
            ' lowercase to match.
            For i As Integer = 0 To VarTmp.Count - 1
                ' Once substitution has emptied the string, the method returns Nothing instead of
                ' continuing.
                If Chaine = Nothing Then Return Nothing
                mVar = VarTmp.Item(i)
                If Parseur.MyVariable.IsTypeNumeric(mVar.mType) Then
                    If mVar.Valeur <> Nothing Then
                        ' Numeric values use a dot as decimal separator, so "&pop" with value
                        ' 1234,5 becomes "1234.5"; an empty numeric value removes the token.
                        mS = mVar.Valeur.ToString.Replace(",", ".")
                        Chaine = Chaine.Replace("&" & mVar.Nom.ToLower, mS)
                    Else
                        Chaine = Chaine.Replace("&" & mVar.Nom.ToLower, "")
                        If Chaine = Nothing Then Return Nothing
                    End If
                    ' The value token is replaced before the label token for the same variable.
                    Chaine = Chaine.Replace("&label_" & mVar.Nom.ToLower, mVar.Label)
                Else
                    Chaine = Chaine.Replace("&" & mVar.Nom.ToLower, mVar.Valeur)
                    If Chaine = Nothing Then Return Nothing
                    Chaine = Chaine.Replace("&label_" & mVar.Nom.ToLower, mVar.Label)
                End If

            Next
        End If
        ' RemplaceFormat runs even when no table or variables were available, so formatting still
        ' applies to the raw template.
        Chaine = RemplaceFormat(Chaine)
        Return Chaine
    End Function

    ''' <summary>
    ''' These four helpers copy properties from the given style into the item's own style objects,
    ''' so Back or Fleche must already exist.
    ''' </summary>
    Public Sub GetProprietesFromBackground(ByVal B As Dessin.MyInterieur)
        Back.Interieur.GetProprietesFromBackground(B)
    End Sub

    Public Sub GetProprietesFromBord(ByVal B As Dessin.MyBord)
        Back.Bord.GetProprietesFromBord(B)
    End Sub

    Public Sub GetProprietesFrom(ByVal R As Dessin.MyBackground)
        Back.GetProprietesFromBackground(R)
    End Sub

    Public Sub GetProprietesFromFleche(ByVal B As Dessin.MyFleche)
        Fleche.GetProprietesFromFleche(B)
    End Sub

    ''' <summary>
    ''' Sets the category and missing flag directly, without reading the table.
    ''' </summary>
    Public Sub SetCategorie(ByVal Value As String, ByVal IsMissing As Boolean) Implements ICoucheItemMSH.SetCategorie
        mCategorie = Value
        mIsMissing = IsMissing
    End Sub

    ''' <summary>
    ''' Line width grows linearly with the value between the parent's minimum and maximum widths.
    ''' Example: widths 2 to 10, statistics 0 to 100, value 25 gives 2 + 8 × 25 / 100 = 4.
    ''' </summary>
    Public Function GetEpaisseur(ByVal DefaultValue As Single) As Single
        Dim Lg As Single = DefaultValue

        ' The default width is returned when there is no parent, when the value is missing, or
        ' when the parent uses discretisation or categorical values.
        If Parent Is Nothing OrElse IsMissing OrElse Not (Parent.TypeAnalyse <> MyCoucheFactory.TypeAnalyseEnum.Discretisation AndAlso Parent.ValueType <> Fonctions.TypeValeur.Categorielle) Then
            Return DefaultValue
        End If
        ' Statistics from the intervals are used when present; otherwise the parent's own
        ' statistics are used.
        If Parent.Intervals.Stat IsNot Nothing Then
            If Parent.TypeAnalyse = MyCoucheFactory.TypeAnalyseEnum.Discret_et_Proportionnelle Then
                If Parent.Intervals.Stat.Max > Parent.Intervals.Stat.Min Then
                    Lg = Parent.MinWidthObjects + (Parent.MaxWidthObjects - Parent.MinWidthObjects) * (Valeur - Parent.Intervals.Stat.Min) / (Parent.Intervals.Stat.Max - Parent.Intervals.Stat.Min)
                Else
                    ' When every value is equal (Max not above Min) there is no range to scale
                    ' over, so the maximum width is used and a division by zero is avoided.
                    Lg = Parent.MaxWidthObjects
                End If
            Else
                If Parent.Intervals.Stat.Max > Parent.Intervals.Stat.Min Then
                    Lg = Parent.MinWidthObjects + (Parent.MaxWidthObjects - Parent.MinWidthObjects) * (Valeur - Parent.Intervals.Stat.Min) / (Parent.Intervals.Stat.Max - Parent.Intervals.Stat.Min)
                Else
                    Lg = Parent.MaxWidthObjects
                End If
            End If
        Else
            If Parent.Stat.Max > Parent.Stat.Min Then
                Lg = Parent.MinWidthObjects + (Parent.MaxWidthObjects - Parent.MinWidthObjects) * (Valeur - Parent.Stat.Min) / (Parent.Stat.Max - Parent.Stat.Min)
            Else
                Lg = Parent.MaxWidthObjects
            End If
        End If
        Return Lg
    End Function

    ''' <summary>
    ''' Evaluates the filter expression against this item's row and sets Resultat to True when the
    ''' result is numeric and non-zero; with no table, Resultat is left as the caller passed it.
    ''' </summary>
    Public Sub Etiquette_ResFiltre(ByVal Filtre As String, ByRef Resultat As Boolean) Implements ICoucheItemMSH.Etiquette_ResFiltre
        Dim sLigne() As String

        'Recup des variables
        If oParent.TableSELRAZO Is Nothing Then Exit Sub

        Dim clp As New ClasseParseur

        Dim Vars As Selrazo.Parseur.MyVariables = oParent.TableSELRAZO.VariablesAttributs()

        sLigne = oParent.TableSELRAZO.RecupLigneTexte(IndexPostionDansFichier)


        ' The attribute variables are filled with this row's text before being handed to the
        ' parser, along with the table's input encoding.
        Vars.SetValues(sLigne)

        clp.PasseVariables(Vars, oParent.TableSELRAZO.EncodeIN)

        clp.Phrase = Filtre

        clp.Calcule()
        ' CInt rounds, so a result of 0.4 counts as zero and gives False, while 1 or -3 give True.
        If IsNumeric(clp.Resultat) AndAlso CInt(clp.Resultat) <> 0 Then
            Resultat = True
        Else
            Resultat = False
        End If
    End Sub

    ''' <summary>
    ''' Draws one label at the item's map position; without a map, or when no label has that ID,
    ''' nothing is drawn.
    ''' </summary>
    Public Overridable Sub DrawEtiquette(ByVal g As Graphics, ByVal ID As String, ByVal IsFiltreApplied As Boolean) Implements ICoucheItemMSH.DrawEtiquette

        If ParentCarte Is Nothing Then Exit Sub

        Dim Etiquette As MyEtiquette
        Etiquette = Etiquettes(ID)

        If Etiquette Is Nothing Then Exit Sub

        Dim OpenPTSInitial As Boolean
        ' Position lookup needs the item's points open, so they are opened only if closed and
        ' closed again afterwards, leaving the item's open state as it was found.
        OpenPTSInitial = IsOpenPTS()
        If Not OpenPTSInitial Then
            OpenPTS()
        End If

        Dim ptvilletmp As Point

        ptvilletmp = GetPositionCarte()

        If Not OpenPTSInitial Then
            ClosePTS()
        End If

        ' Labels that do not allow overlap are skipped when no inset rectangle is set and the
        ' item's position lies on the map's inset.
        If Not Etiquette.IsChevauchement Then
            If ParentCarte.RectangleEncart Is Nothing Then
                If ParentCarte.mEncart.IsOnEncart(ptvilletmp.X, ptvilletmp.Y) Then
                    Exit Sub
                End If
            End If
        End If
        ' The previous label rectangle is cleared before drawing, so DrawEtiquetteSuite starts
        ' from an empty area.
        Etiquette.REtiquette = New RectangleF()

        Etiquette.DrawEtiquetteSuite(g, ptvilletmp, IsFiltreApplied, mEtiquettes, Me)

    End Sub

    ''' <summary>
    ''' RealScreenBounds is not used; this clears the label's rectangle and delegates to the
    ''' overridable three-argument overload with no filter applied.
    ''' </summary>
    Public Sub DrawEtiquette(ByVal g As Graphics, ByVal ID As String, ByVal RealScreenBounds As System.Drawing.RectangleF) Implements ICoucheItemMSH.DrawEtiquette
        Dim Etiquette As MyEtiquette
        Etiquette = Etiquettes(ID)

        If Etiquette Is Nothing Then Exit Sub
        Etiquette.REtiquette = New RectangleF()
        DrawEtiquette(g, ID, False)
    End Sub

    ''' <summary>
    ''' Returns an empty region when the label does not exist, has neither macro text nor text, or
    ''' is not displayed; otherwise the label builds its region from the item's map position.
    ''' </summary>
    Public Overridable Function GetRegionEtiquette(ByVal g As Graphics, ByVal ID As String) As Region Implements ICoucheItemMSH.GetRegionEtiquette
        Dim RealScreenBounds As RectangleF

        RealScreenBounds = g.ClipBounds
        Dim Etiquette As MyEtiquette
        Etiquette = Etiquettes(ID)

        If Etiquette IsNot Nothing Then
            If Etiquette.MacroTexte = "" And Etiquette.Texte = "" Then Return New Region

            If Not Etiquette.IsAffiche Then Return New Region

            Dim ptvilletmp As Point = GetPositionCarte()

            Return Etiquette.GetRegionEtiquette(g, ptvilletmp, oParent, Etiquettes, IndexPostionDansFichier)
        End If

        Return New Region
    End Function

    ''' <summary>
    ''' Same checks as GetRegionEtiquette, but delegates to the label's full-region method.
    ''' </summary>
    Public Overridable Function GetRegionEtiquetteFull(ByVal g As Graphics, ByVal ID As String) As Region
        Dim RealScreenBounds As RectangleF

        RealScreenBounds = g.ClipBounds
        Dim Etiquette As MyEtiquette
        Etiquette = Etiquettes(ID)

        If Etiquette IsNot Nothing Then
            If Etiquette.MacroTexte = "" And Etiquette.Texte = "" Then Return New Region

            If Not Etiquette.IsAffiche Then Return New Region

            Dim ptvilletmp As Point = GetPositionCarte()

            Return Etiquette.GetRegionEtiquetteFull(g, ptvilletmp, oParent, Etiquettes, IndexPostionDansFichier)
        End If

        Return New Region
    End Function

    ''' <summary>
    ''' True as soon as any of the item's labels is hit at the mouse position, using the same
    ''' visibility rules as GetEtiquette.
    ''' </summary>
    Public Function IsOnEtiquette(ByVal PositionSouris As Point) As Boolean Implements ICoucheItemMSH.IsOnEtiquette

        For Each oEtiquette As DictionaryEntry In mEtiquettes
            If IsOnEtiquette(oEtiquette.Key, PositionSouris) Then
                Return True
            End If
        Next
        Return False

    End Function

    Public Function IsOnEtiquette(ByVal ID As String, ByVal PositionSouris As Point) As Boolean Implements ICoucheItemMSH.IsOnEtiquette
        Return (GetEtiquette(ID, PositionSouris) IsNot Nothing)
    End Function

    ''' <summary>
    ''' Returns the first label, in collection order, that is hit at the mouse position.
    ''' </summary>
    Public Function GetEtiquette(ByVal PositionSouris As Point) As IEtiquettes Implements ICoucheItemMSH.GetEtiquette
        Dim ie As IEtiquettes
        For Each oEtiquette As DictionaryEntry In Etiquettes
            ie = oEtiquette.Value
            If IsOnEtiquette(oEtiquette.Key, PositionSouris) Then
                Return GetEtiquette(oEtiquette.Key, PositionSouris)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' A label counts only when it is displayed, has macro text, its bitmap on the map is visible
    ''' and the point falls on it.
    ''' </summary>
    Public Function GetEtiquette(ByVal ID As String, ByVal PositionSouris As Point) As IEtiquettes Implements ICoucheItemMSH.GetEtiquette
        Dim Etiquette As IEtiquettes
        Etiquette = Etiquettes(ID)

        If Etiquette IsNot Nothing Then
            If Etiquette.IsAffiche AndAlso Etiquette.MacroTexte <> Nothing Then
                Dim IsVisible As Boolean = False
                ' A merged label has no bitmap of its own, so visibility is taken from the bitmap
                ' of the label it was merged into.
                If Etiquettes.IsFusionned(Etiquette.ID) Then
                    Dim mEtiquetteParent As MyEtiquette = Etiquettes.GetFusionnedParent(Etiquette.ID)
                    If mEtiquetteParent IsNot Nothing Then
                        If ParentCarte.ListeBMP(mEtiquetteParent.ID) IsNot Nothing Then
                            IsVisible = ParentCarte.ListeBMP(mEtiquetteParent.ID).IsVisible
                        End If
                    End If
                Else
                    If ParentCarte.ListeBMP(Etiquette.ID) IsNot Nothing Then
                        IsVisible = ParentCarte.ListeBMP(Etiquette.ID).IsVisible
                    End If
                End If

                ' A label whose bitmap entry is absent stays invisible and is never returned.
                If IsVisible Then
                    If Etiquette.IsOnEtiquette(PositionSouris) Then
                        Return Etiquette
                    End If
                End If
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates an empty item of the concrete class matching the parent's type, then copies this
    ''' item's state into it.
    ''' </summary>
    Public Overridable Function Clone() As MyCoucheItemFactory Implements ICoucheItemMSH.Clone
        Dim o As MyCoucheItemFactory

        o = GetNewCoucheItem(Parent.TypeParent)

        SetCloneBase(o)

        Return o
    End Function

    ''' <summary>
    ''' Labels, groups, bounds and, when present, bullet, background, arrow and bullet schema are
    ''' copied through their own Clone methods; the parent is assigned as is, not cloned.
    ''' </summary>
    Public Sub SetCloneBase(ByRef oClone As MyCoucheItemFactory)
        oClone.IndexPostionDansFichier = IndexPostionDansFichier
        oClone.mID = mID
        ' The value passes through the String property, so it goes through text and back to a
        ' Double.
        oClone.Valeur = Valeur
        oClone.Categorie = Categorie
        oClone.IsMissing = IsMissing
        oClone.IsDessine = IsDessine
        oClone.mEtiquettes = mEtiquettes.Clone
        oClone.mGroupes = mGroupes.Clone
        oClone.mBoundsForme = mBoundsForme.Clone
        If Puce IsNot Nothing Then
            oClone.Puce = Puce.Clone
        End If
        If Back IsNot Nothing Then
            oClone.Back = Back.Clone
        End If
        If Fleche IsNot Nothing Then
            oClone.Fleche = Fleche.Clone
        End If

        If oParent IsNot Nothing Then
            oClone.oParent = oParent
        End If

        If mPuceSchema IsNot Nothing Then
            oClone.mPuceSchema = mPuceSchema.Clone
        End If

    End Sub

    ''' <summary>
    ''' Maps the parent type to the concrete item class; a type not listed leaves the result as
    ''' Nothing.
    ''' </summary>
    Shared Function GetNewCoucheItem(ByVal TP As Fonctions.TypeDeParent) As MyCoucheItemFactory
        Dim o As MyCoucheItemFactory


        Select Case TP
            Case Fonctions.TypeDeParent.Carte
                o = New Base.MyCarte()
            Case Fonctions.TypeDeParent.Cercle
                o = New MyCercle
            Case Fonctions.TypeDeParent.Flux
                o = New MyFlu
            Case Fonctions.TypeDeParent.Point
                o = New MyVille
            Case Fonctions.TypeDeParent.Polygone
                o = New MyPolygone
            Case Fonctions.TypeDeParent.Reseau
                o = New MyReseau
        End Select

        Return o
    End Function

    ''' <summary>
    ''' Derived item classes supply bounds recalculation, their geographic position and their bounds
    ''' on the map.
    ''' </summary>
    Public MustOverride Sub RecalculBounds()

    Public MustOverride Function GetPosition() As GeoProjections.MyTriPoint

    Public MustOverride Function GetCarteBounds() As MyRectangleF



End Class
End Namespace
