' Represents one map label. Most of its text styling lives in a MyTexte instance (mT), and it can
' read and write its settings as XML, offer opacity and property options in the layer panel, and
' draw itself alone or as a stacked block that merges child labels. The parent layer, or the map
' itself, is resolved lazily through oC by NomCoucheParent. When that parent is missing, every
' drawing and hit-test method except the path overload returns at once. The drawing and region
' methods record the anchor point in PositionTemporaire and the computed size in REtiquette. The
' overloads without coordinates replay from those values, so one of the positioned calls has to
' run first. Labels are linked by FusionID: a label whose IsFusionFond is True hosts the labels
' returned by the merged-children lookup and draws them stacked beneath its own text.
Imports System.Xml.XPath

Namespace Couches
Public Class MyEtiquette
    Implements IEtiquettes
    Implements Selrazo.Utilities.Dessin.IClipBoardable
    Implements Selrazo.Carte.Base.Divers.ICalque

    ''' <summary>
    ''' Fallback only: TypeParent reads and writes this field just while mParentObjet is Nothing.
    ''' </summary>
    Public mTypeParent As Fonctions.TypeDeParent = Fonctions.TypeDeParent.Carte   'Type de l'lément parent
    ''' <summary>
    ''' Either "CARTE", meaning the map object itself, or a key into oC.mListeCouches. ParentObjet
    ''' uses it to find the parent, and its setter keeps it equal to the parent's NomCouche.
    ''' </summary>
    Public mNomCoucheParent As String
    Public mNom As String   'Nomde l'étiquette

    ''' <summary>
    ''' Serialized as the Libelle element but not used by any drawing code in this class.
    ''' </summary>
    Public mLabel As String
    ''' <summary>A new label takes the map's label style (a shown, black text), as set in the options.</summary>
    Public mT As New Selrazo.Utilities.Dessin.MyTexte(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.Etiquette)
    ''' <summary>
    ''' Defaults to True. It is compared in Egale, copied by the clone and property-copy methods,
    ''' and round-tripped as IsChevauchement.
    ''' </summary>
    Public mIsChevauchement As Boolean = True
    ''' <summary>
    ''' After a positioned draw or measure, this holds a rectangle centred on the origin. For
    ''' example, a 40x10 text gives (-20,-5,40,10). Draw(g) instead stores absolute bounds here.
    ''' </summary>
    Public mREtiquette As RectangleF = New RectangleF
    ''' <summary>
    ''' The last anchor point drawn or measured. Draw(g), Draw(g, ListeChilds), the path overload
    ''' and IsOnEtiquette rely on it.
    ''' </summary>
    Public mPositionTemporaire As Point = New Point
    ''' <summary>
    ''' Reset to 0 by DrawEtiquetteSuite whenever the label has a macro text.
    ''' </summary>
    Public mEpObjet As Integer = 0

    ''' <summary>
    ''' Defaults to -1. This class only stores it, copies it and serializes it as IndiceTri.
    ''' </summary>
    Public mTriIndex As Integer = -1
    Public mIsTriAscendant As Boolean = True
    ''' <summary>
    ''' A percentage starting at 100. The Opacite setter also pushes it to the bitmap that
    ''' oC.ListeBMP keeps under this label's ID.
    ''' </summary>
    Public mOpacite As Integer = 100

    ''' <summary>
    ''' ID of another label in the same MyEtiquettes collection. DrawEtiquetteSuite looks it up and
    ''' draws that label at the same point.
    ''' </summary>
    Public mFusionID As String
    ''' <summary>
    ''' True when this label is the background that hosts its merged children in one stacked block.
    ''' </summary>
    Public mIsFusionFond As Boolean = False

    ''' <summary>
    ''' Set either by the ParentObjet setter or lazily by its getter and then cached. While it is
    ''' Nothing, TypeParent uses mTypeParent and the path Draw overload does nothing.
    ''' </summary>
    Public mParentObjet As Selrazo.Carte.Base.Divers.IEtiquettable
    ''' <summary>
    ''' The map owning this label. It must be set through oCartes before ParentObjet can resolve a
    ''' parent or the panel options can trigger redraws.
    ''' </summary>
    Private oC As SELRAZO.Carte.Base.MyCartes

    ''' <summary>
    ''' Reads the child elements of the iterator's current node by name, so their order in the file
    ''' does not matter. A missing element leaves the current value untouched. A present but
    ''' unparsable boolean or integer is reset to False or 0, because TryParse writes its default
    ''' into the ByRef field on failure.
    ''' </summary>
    Sub SetXML(ByVal It As XPathNodeIterator)

        Dim It2 As XPathNodeIterator
        It2 = It.Current.Select("NomCouche")
        If It2.MoveNext Then mNomCoucheParent = It2.Current.Value
        It2 = It.Current.Select("Libelle")
        If It2.MoveNext Then mLabel = It2.Current.Value
        It2 = It.Current.Select("IsChevauchement")
        If It2.MoveNext Then Boolean.TryParse(It2.Current.Value, mIsChevauchement)
        It2 = It.Current.Select("IndiceTri")
        If It2.MoveNext Then Integer.TryParse(It2.Current.Value, mTriIndex)
        It2 = It.Current.Select("IsTriAscendant")
        If It2.MoveNext Then Boolean.TryParse(It2.Current.Value, mIsTriAscendant)
        It2 = It.Current.Select("Opacite")
        If It2.MoveNext Then Integer.TryParse(It2.Current.Value, mOpacite)

        It2 = It.Current.Select("Texte")
        ' mT loads its own settings from the Texte element. PositionRelative and MacroTexte are
        ' applied after this load, so their values override whatever it put in mT.mOffset and
        ' mT.MacroTexte.
        If It2.MoveNext Then CType(mT, Selrazo.Utilities.MyXMLObjectFactory).SetXMLAll(It2)
        It2 = It.Current.Select("PositionRelative")
        ' PositionRelative writes into mT.mOffset, so the offset is stored inside the text object
        ' rather than in this class.
        If It2.MoveNext Then PositionRelative = Config.MyXML.GetPointFromXML(It2.Current.Value)
        It2 = It.Current.Select("MacroTexte")
        If It2.MoveNext Then mT.MacroTexte = It2.Current.Value

        It2 = It.Current.Select("Filtre")
        ' Filtre writes into mT.mFiltre.
        If It2.MoveNext Then Filtre = It2.Current.Value

        It2 = It.Current.Select("FusionID")
        If It2.MoveNext Then FusionID = It2.Current.Value
        It2 = It.Current.Select("IsFusionFond")
        If It2.MoveNext Then Boolean.TryParse(It2.Current.Value, mIsFusionFond)

    End Sub

    ''' <summary>
    ''' Builds the Etiquette element as text. IsHeader prepends an XML declaration and two blank
    ''' lines. niveau sets the indentation: with niveau = 2 the opening tag gets two tabs and the
    ''' children are written at level 3. SetXML finds each element by name, so the order here need
    ''' not match the reading order.
    ''' </summary>
    Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Dim s As New Text.StringBuilder
        Dim tab As String, tab2 As String
        tab = "" : For i = 1 To niveau : tab += Chr(9) : Next
        tab2 = tab + Chr(9)
        If IsHeader Then
            s.Append("<?xml version='1.0' encoding='UTF-8'?>")
            s.Append(vbCrLf)
            s.Append(vbCrLf)
        End If
        ' The ID is written as the Nom attribute, escaped with SecurityElement.Escape so quotes
        ' and angle brackets stay valid inside the attribute.
        s.Append(tab + "<Etiquette Nom='" + System.Security.SecurityElement.Escape(mNom) + "'>" + vbCrLf)

        Selrazo.Config.MyXML.SetBalise(s, niveau + 1, "NomCouche", Config.MyXML.GetXMLString(mNomCoucheParent))
        Selrazo.Config.MyXML.SetBalise(s, niveau + 1, "Libelle", Config.MyXML.GetXMLString(mLabel))
        Selrazo.Config.MyXML.SetBalise(s, niveau + 1, "IsChevauchement", mIsChevauchement.ToString)
        Selrazo.Config.MyXML.SetBalise(s, niveau + 1, "IndiceTri", mTriIndex.ToString)
        Selrazo.Config.MyXML.SetBalise(s, niveau + 1, "Opacite", mOpacite.ToString)
        Selrazo.Config.MyXML.SetBalise(s, niveau + 1, "IsTriAscendant", mIsTriAscendant.ToString)

        ' mT appends its own settings one level deeper. SetXML hands them back to mT through the
        ' Texte element.
        s.Append(mT.GetXML(False, niveau + 1, False))
        Selrazo.Config.MyXML.SetBalise(s, niveau + 1, "PositionRelative", Config.MyXML.GetXMLPoint(PositionRelative))
        Selrazo.Config.MyXML.SetBalise(s, niveau + 1, "MacroTexte", Config.MyXML.GetXMLString(mT.MacroTexte))
        Selrazo.Config.MyXML.SetBalise(s, niveau + 1, "Filtre", Config.MyXML.GetXMLString(Filtre))

        Selrazo.Config.MyXML.SetBalise(s, niveau + 1, "FusionID", Config.MyXML.GetXMLString(FusionID))
        Selrazo.Config.MyXML.SetBalise(s, niveau + 1, "IsFusionFond", mIsFusionFond.ToString)

        Selrazo.Config.MyXML.SetBaliseFerme(s, niveau, "Etiquette")

        Return s.ToString
    End Function

    ''' <summary>
    ''' Setting this lets ParentObjet resolve lazily and lets Opacite and the panel options reach
    ''' the map for updates.
    ''' </summary>
    Public Property oCartes As Base.MyCartes Implements IEtiquettes.oCartes
        Get
            Return oC
        End Get
        Set(ByVal Value As Base.MyCartes)
            oC = Value
        End Set
    End Property
    ''' <summary>
    ''' Once a parent object is known, the type comes from it and the setter silently ignores new
    ''' values.
    ''' </summary>
    Public Overridable Property TypeParent As Fonctions.TypeDeParent Implements IEtiquettes.TypeParent
        Get
            If mParentObjet Is Nothing Then Return mTypeParent
            Return mParentObjet.TypeParent
        End Get
        Set(ByVal value As Fonctions.TypeDeParent)
            If mParentObjet Is Nothing Then mTypeParent = value
        End Set
    End Property

    ''' <summary>
    ''' The lookup happens only while the cache is empty and a map is attached. With oC still
    ''' Nothing, this returns Nothing and the draw methods exit early. The setter ignores Nothing
    ''' and copies the parent's NomCouche, so the name and the object stay in step.
    ''' </summary>
    Public Overridable Property ParentObjet As Couches.MyCoucheFactory Implements IEtiquettes.ParentObjet
        Get
            If mParentObjet Is Nothing AndAlso oC IsNot Nothing Then
                If NomCoucheParent = "CARTE" Then
                    mParentObjet = oC
                Else
                    mParentObjet = oC.mListeCouches(NomCoucheParent)
                End If
            End If
            Return mParentObjet
        End Get
        Set(ByVal value As Couches.MyCoucheFactory)
            If value IsNot Nothing Then
                NomCoucheParent = value.NomCouche
                mParentObjet = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The ID doubles as the key for oC.ListeBMP, for fusion lookups in MyEtiquettes and for the
    ''' Nom XML attribute.
    ''' </summary>
    Public Property ID As String Implements IEtiquettes.ID
        Get
            Return mNom
        End Get
        Set(ByVal Value As String)
            mNom = Value
        End Set
    End Property
    Public Property FusionID As String Implements IEtiquettes.FusionID
        Get
            Return mFusionID
        End Get
        Set(ByVal Value As String)
            mFusionID = Value
        End Set
    End Property
    Public Property NomCoucheParent As String Implements IEtiquettes.NomCoucheParent
        Get
            Return mNomCoucheParent
        End Get
        Set(ByVal Value As String)
            mNomCoucheParent = Value
        End Set
    End Property
    Public Property Label As String Implements IEtiquettes.Label
        Get
            Return mLabel
        End Get
        Set(ByVal Value As String)
            mLabel = Value
        End Set
    End Property
    Public Property REtiquette As System.Drawing.RectangleF Implements IEtiquettes.REtiquette
        Get
            Return mREtiquette
        End Get
        Set(ByVal Value As System.Drawing.RectangleF)
            mREtiquette = Value
        End Set
    End Property
    Public Property T As Selrazo.Utilities.Dessin.MyTexte Implements IEtiquettes.T
        Get
            Return mT
        End Get
        Set(ByVal value As Selrazo.Utilities.Dessin.MyTexte)
            mT = value
        End Set
    End Property
    Public Property PositionTemporaire As System.Drawing.Point Implements IEtiquettes.PositionTemporaire
        Get
            Return mPositionTemporaire
        End Get
        Set(ByVal value As System.Drawing.Point)
            mPositionTemporaire = value
        End Set
    End Property
    ''' <summary>
    ''' This is the label's offset from its anchor, stored in mT.mOffset. Merged children receive a
    ''' computed value here each time their host stacks them.
    ''' </summary>
    Public Property PositionRelative As System.Drawing.Point Implements IEtiquettes.PositionRelative
        Get
            Return mT.mOffset
        End Get
        Set(ByVal value As System.Drawing.Point)
            mT.mOffset = value
        End Set
    End Property
    Public Property Marge As System.Drawing.Size Implements IEtiquettes.Marge
        Get
            Return mT.mMarge
        End Get
        Set(ByVal value As Size)
            mT.mMarge = value
        End Set
    End Property
    Public Property MacroTexte As String Implements IEtiquettes.MacroTexte
        Get
            Return mT.MacroTexte
        End Get
        Set(ByVal value As String)
            mT.MacroTexte = value
        End Set
    End Property
    ''' <summary>
    ''' The resolved string that is actually drawn. DrawEtiquetteSuite and the region methods
    ''' overwrite it from MacroTexte through mT.GetTexte before drawing.
    ''' </summary>
    Public Property Texte As String Implements IEtiquettes.Texte
        Get
            Return mT.Texte
        End Get
        Set(ByVal value As String)
            mT.Texte = value
        End Set
    End Property
    Public Property F As System.Drawing.Font Implements IEtiquettes.F
        Get
            Return mT.F
        End Get
        Set(ByVal value As System.Drawing.Font)
            mT.F = value
        End Set
    End Property
    Public Property BackTexte As Selrazo.Utilities.Dessin.MyBackground Implements IEtiquettes.BackTexte
        Get
            Return mT.BackTexte
        End Get
        Set(ByVal value As Selrazo.Utilities.Dessin.MyBackground)
            mT.BackTexte = value
        End Set
    End Property
    ''' <summary>
    ''' Visibility is stored in mT.IsTitre. Every draw overload does nothing when it is False.
    ''' </summary>
    Public Property IsAffiche As Boolean Implements IEtiquettes.IsAffiche
        Get
            Return mT.IsTitre
        End Get
        Set(ByVal value As Boolean)
            mT.IsTitre = value
        End Set
    End Property
    Public Property EpObjet As Integer Implements IEtiquettes.EpObjet
        Get
            Return mEpObjet
        End Get
        Set(ByVal value As Integer)
            mEpObjet = value
        End Set
    End Property
    Public Property Angle As Integer Implements IEtiquettes.Angle
        Get
            Return mT.Angle
        End Get
        Set(ByVal value As Integer)
            mT.Angle = value
        End Set
    End Property
    Public Property TriIndex As Integer Implements IEtiquettes.TriIndex
        Get
            Return mTriIndex
        End Get
        Set(ByVal value As Integer)
            mTriIndex = value
        End Set
    End Property
    Public Property IsTriAscendant As Boolean Implements IEtiquettes.IsTriAscendant
        Get
            Return mIsTriAscendant
        End Get
        Set(ByVal value As Boolean)
            mIsTriAscendant = value
        End Set
    End Property
    Public Property Back As Selrazo.Utilities.Dessin.MyBackground Implements IEtiquettes.Back
        Get
            Return mT.Back
        End Get
        Set(ByVal value As Selrazo.Utilities.Dessin.MyBackground)
            mT.Back = value
        End Set
    End Property
    Public Property Fleche As Selrazo.Utilities.Dessin.MyFleche Implements IEtiquettes.Fleche
        Get
            Return mT.Fleche
        End Get
        Set(ByVal value As Selrazo.Utilities.Dessin.MyFleche)
            mT.Fleche = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the parent's CarteBounds, or a newly constructed MyRectangleF when no parent can be
    ''' resolved.
    ''' </summary>
    Public ReadOnly Property CBounds As Parseur.GeoProjections.MyRectangleF
        Get
            If ParentObjet IsNot Nothing Then Return ParentObjet.CarteBounds
            Return New Parseur.GeoProjections.MyRectangleF
        End Get
    End Property
    Public Property PosText As Selrazo.Utilities.Dessin.MyTexte.TypePositionTexte Implements IEtiquettes.PosText
        Get
            Return mT.mPosText
        End Get
        Set(ByVal value As Selrazo.Utilities.Dessin.MyTexte.TypePositionTexte)
            mT.mPosText = value
        End Set
    End Property
    Public Property Filtre As String Implements IEtiquettes.Filtre
        Get
            Return mT.mFiltre
        End Get
        Set(ByVal value As String)
            mT.mFiltre = value
        End Set
    End Property
    Public Property IsArc As Boolean Implements IEtiquettes.IsArc
        Get
            Return mT.IsArc
        End Get
        Set(ByVal value As Boolean)
            mT.IsArc = value
        End Set
    End Property
    Public Property Arc As Selrazo.Utilities.Titres.MyTexteArc Implements IEtiquettes.Arc
        Get
            Return mT.Arc
        End Get
        Set(ByVal value As Selrazo.Utilities.Titres.MyTexteArc)
            mT.Arc = value
        End Set
    End Property
    Public Property IsChevauchement As Boolean Implements IEtiquettes.IsChevauchement
        Get
            Return mIsChevauchement
        End Get
        Set(ByVal value As Boolean)
            mIsChevauchement = value
        End Set
    End Property
    Public Property IsFusionFond As Boolean Implements IEtiquettes.IsFusionFond
        Get
            Return mIsFusionFond
        End Get
        Set(ByVal value As Boolean)
            mIsFusionFond = value
        End Set
    End Property
    ''' <summary>
    ''' No range check is made here. The value normally comes from the SetOpacite dialog.
    ''' </summary>
    Public Property Opacite As Integer Implements IEtiquettes.Opacite
        Get
            Return mOpacite
        End Get
        Set(ByVal value As Integer)
            mOpacite = value
            ' Keeps the map's bitmap for this label in step with the new opacity, but only if the
            ' map already holds an entry under this ID.
            If oC IsNot Nothing AndAlso oC.ListeBMP.Contains(ID) Then oC.ListeBMP(ID).Opacite = mOpacite
        End Set
    End Property

    ''' <summary>
    ''' Two panel rows, opacity and properties. CalqueHeight depends on this count.
    ''' </summary>
    Public Function CalqueNbOption() As Integer Implements Carte.Base.Divers.ICalque.CalqueNbOption
        Return 2 'Opacité+ Propriétés
    End Function
    ''' <summary>
    ''' Row 0 shows the current value, for example "Opacité (75 %)". Any index other than 0 or 1
    ''' yields an empty string.
    ''' </summary>
    Public Function CalqueOptionName(ByVal Index As Integer) As String Implements Carte.Base.Divers.ICalque.CalqueOptionName
        Select Case Index
            Case 0
                Return "Opacité (" + mOpacite.ToString + " %)"
            Case 1
                Return "Propriétés"
            Case Else
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' Each branch first runs a dialog and redraws only when the user confirms. The redraw is
    ''' wrapped between the progress start and end calls on the map.
    ''' </summary>
    Public Sub CalqueSetOption(ByVal Index As Integer) Implements Carte.Base.Divers.ICalque.CalqueSetOption
        Select Case Index
            Case 0
                ' An opacity change needs only the final bitmap recomposed and the map
                ' invalidated.
                If SetOpacite() Then
                    If oC IsNot Nothing Then
                        oC.onDemarreProgress()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                        oC.onFinProgress()
                    End If
                End If
            Case 1
                ' The properties dialog needs the parent's variable table, so nothing happens when
                ' the parent or its TableSELRAZO is missing.
                If ParentObjet IsNot Nothing AndAlso ParentObjet.TableSELRAZO IsNot Nothing Then
                    If SetEtiquette(ParentObjet.TableSELRAZO.mVariables) Then
                        If oC IsNot Nothing Then
                            oC.onDemarreProgress()
                            ' The items' label properties and the label drawings for this ID are
                            ' rebuilt first, so the final bitmap is recomposed from updated
                            ' layers.
                            ParentObjet.ChangeProprietesItemsEtiquettes(ID)
                            ParentObjet.RedrawEtiquettes(ID)
                            oC.RedrawBMPFinal()
                            oC.Invalidate()
                            oC.onFinProgress()
                        End If
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Returns a new W x H transparent bitmap that the caller owns. The icon is drawn into a
    ''' rectangle 4 pixels narrower than the bitmap. An index other than 0 or 1 returns a blank
    ''' bitmap.
    ''' </summary>
    Function CalqueOptionVignette(ByVal Index As Integer, ByVal W As Short, ByVal H As Short) As System.Drawing.Bitmap Implements Carte.Base.Divers.ICalque.CalqueOptionVignette
        Dim B As New Bitmap(W, H)
        Dim g As Graphics = Graphics.FromImage(B)
        g.Clear(Color.Transparent)
        Dim R As New RectangleF(0, 0, CInt(W - 4), CInt(H))
        Select Case Index
            Case 0 ' Opacité
                Config.Symboles.MySymbole.DrawMIS(g, "Loupe", True, R)
            Case 1
                Config.Symboles.MySymbole.DrawMIS(g, "Texte", True, R)
        End Select
        g.Dispose()
        Return B
    End Function
    ''' <summary>
    ''' A 36-pixel header plus 16 pixels per option row. With two options this is 36 + 32 = 68.
    ''' </summary>
    Function CalqueHeight() As Short Implements Carte.Base.Divers.ICalque.CalqueHeight
        Return 36 + 16 * CalqueNbOption()
    End Function
    Function CalqueOptionHeight() As Short Implements Carte.Base.Divers.ICalque.CalqueOptionHeight
        Return 16
    End Function
    ''' <summary>
    ''' Maps a coordinate to a row below the 36-pixel header. x = 40 gives 0, and x = 60 gives
    ''' Int(1.5) = 1. Int rounds down, so any x under 36 gives -1, which matches no option in
    ''' CalqueSetOption.
    ''' </summary>
    Function CalqueIndexFromX(ByVal x As Short) As Short Implements Carte.Base.Divers.ICalque.CalqueIndexFromX
        Return Int((x - 36) / 16)
    End Function
    ''' <summary>
    ''' Assigns through the Opacite property rather than the field, so the map bitmap is updated as
    ''' well.
    ''' </summary>
    Public Function SetOpacite() As Boolean Implements IEtiquettes.SetOpacite
        Dim D As New Selrazo.Carte.Formes.Proprietes.SetOpacite(Me)
        If D.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Opacite = D.Opacite.Value
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Builds one SetEtiquettes script statement ending in ";". A hidden label gives "
    ''' SetEtiquettes Masquer ;". A named text style lets T write its own part after the resolved
    ''' Texte. Otherwise the MacroTexte and each font, angle, position and border setting are
    ''' written out, for example "TaillePolice = 10 ". The filter is included only when it is not
    ''' empty.
    ''' </summary>
    Function GetSyntaxeCOUCHEMSH() As String Implements IEtiquettes.GetSyntaxeCOUCHEMSH
        Dim s As String = "  SetEtiquettes "
        If IsAffiche Then
            If T.IsNamed(False) Then
                s += "Texte = '" + Config.MyCodeFonctions.SetEchappement(Texte) + "' "
                s += T.GetSyntaxeCOUCHEMSH("", False)
                If Filtre <> "" Then s += "Filtre = '" + Config.MyCodeFonctions.SetEchappement(Filtre) + "' "
            Else
                s += "Texte = '" + Config.MyCodeFonctions.SetEchappement(MacroTexte) + "' "
                If Filtre <> "" Then s += "Filtre = '" + Config.MyCodeFonctions.SetEchappement(Filtre) + "' "
                s += "NomPolice = '" + F.Name + "' "
                s += "TaillePolice = " + F.Size.ToString + " "
                s += "StylePolice = " + F.Style.ToString + " "
                s += "Angle = " + Angle.ToString + " "
                s += "Position = " + PosText.ToString + " "
                s += Back.GetSyntaxeCOUCHEMSH("BORD")
            End If
        Else
            s += "Masquer "
        End If
        s += ";"
        Return s
    End Function
    ''' <summary>
    ''' Copies the styling of label B: the text settings through T.GetProprietesFrom, then the
    ''' filter, fusion links, sort settings and overlap flag. Fleche and Arc are cloned so the two
    ''' labels do not share them. ID, parent and opacity stay as they are.
    ''' </summary>
    Friend Sub GetProprietesFromSansTexte(ByVal B As MyEtiquette) Implements IEtiquettes.GetProprietesFromSansTexte
        T.GetProprietesFrom(B.T, True)
        Filtre = B.Filtre
        FusionID = B.FusionID
        IsFusionFond = B.IsFusionFond
        Fleche = B.Fleche.Clone
        Arc = B.Arc.Clone
        IsChevauchement = B.IsChevauchement
        IsTriAscendant = B.IsTriAscendant
        TriIndex = B.TriIndex
    End Sub

    ''' <summary>
    ''' For an IEtiquettes source, the object is cast to MyEtiquette, so it must be one. From a
    ''' MyPuce, only the background is copied. Any other type is ignored.
    ''' </summary>
    Friend Sub GetProprietesFrom(ByVal Ob As Selrazo.Utilities.Dessin.IClipBoardable) Implements Selrazo.Utilities.Dessin.IClipBoardable.GetProprietesFrom, IEtiquettes.GetProprietesFrom
        If TypeOf Ob Is IEtiquettes Then
            Dim B As IEtiquettes = CType(Ob, IEtiquettes)
            GetProprietesFromSansTexte(CType(B, MyEtiquette))
        ElseIf TypeOf Ob Is MyPuce Then
            Dim B As MyPuce = CType(Ob, MyPuce)
            Me.Back.GetProprietesFromBackground(B.mPuce.Back)
        End If
    End Sub

    ''' <summary>
    ''' Only the text style and the overlap flag are compared. Any object that is not a MyEtiquette
    ''' counts as equal, because the method falls through to True.
    ''' </summary>
    Friend Function Egale(ByVal Ob As Selrazo.Utilities.Dessin.IClipBoardable) As Boolean Implements Selrazo.Utilities.Dessin.IClipBoardable.Egale
        If TypeOf Ob Is MyEtiquette Then
            Dim B As MyEtiquette = CType(Ob, MyEtiquette)
            If Not mT.Egale(B.mT, False) Then Return False
            If Me.IsChevauchement <> B.IsChevauchement Then Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The dialog edits its own label, D.mEtiquette. On OK its styling is copied back, and the
    ''' position is copied only if the dialog reports that it changed. The dialog is closed and
    ''' disposed on both paths.
    ''' </summary>
    Public Function SetEtiquette(ByVal Vars As Selrazo.Parseur.MyVariables) As Boolean Implements IEtiquettes.SetEtiquette
        Dim D As New Selrazo.Carte.Formes.Dessin.Etiquettes.DessinEtiquettesProprietes(Me, Vars)
        If D.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            GetProprietesFromSansTexte(CType(D.mEtiquette, MyEtiquette))
            If D.HasPositionChanged Then PositionRelative = D.Position
            D.Close()
            D.Dispose()
            Return True
        End If
        D.Close()
        D.Dispose()
        Return False
    End Function
    ''' <summary>
    ''' Sets the text and measures it with the font from GetFontExport, then sets F from
    ''' GetFontDessin. REtiquette therefore holds the centred size for the export font, for example
    ''' 80x20 gives (-40,-10,80,20). An empty text leaves both Texte and REtiquette unchanged.
    ''' </summary>
    Friend Sub SetRetiquette(ByVal g As Graphics, ByVal Texte As String) Implements IEtiquettes.SetRetiquette
        If Texte <> "" Then
            mT.Texte = Texte
            F = Selrazo.Config.Déclarations.CONFIG.CARTE.GetFontExport(F)
            Dim R As RectangleF
            Dim s As SizeF
            s = mT.GetSize(g)
            R = New RectangleF(-s.Width / 2, -s.Height / 2, s.Width, s.Height)
            REtiquette = R
            F = Selrazo.Config.Déclarations.CONFIG.CARTE.GetFontDessin(F)
        End If
    End Sub
    ''' <summary>
    ''' The position is recorded before the clip test. A label whose anchor lies outside the clip
    ''' still updates PositionTemporaire but keeps its previous REtiquette.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal x As Double, ByVal y As Double) Implements IEtiquettes.Draw, Selrazo.Utilities.Dessin.IClipBoardable.Draw
        If ParentObjet Is Nothing Then Exit Sub
        If IsAffiche Then
            PositionTemporaire = New Point(x, y)
            Dim R As RectangleF
            ' Graphics.Clip returns a Region object, which Using disposes once the test is done.
            Using Cl As Region = g.Clip
                If Not Cl.IsVisible(x, y) Then Exit Sub
            End Using
            ' CInt uses banker's rounding, so an x of 10.5 is drawn at 10 and 11.5 at 12.
            mT.Draw(g, Texte, CInt(x), CInt(y))
            Dim s As SizeF = mT.GetSize(g)
            R = New RectangleF(-s.Width / 2, -s.Height / 2, s.Width, s.Height)
            REtiquette = R
        End If
    End Sub
    ''' <summary>
    ''' Draws this label and its children as one block, each row as wide as the widest text and
    ''' stacked top to bottom. The caller's list is modified: this label is inserted at index 0, is
    ''' drawn first and stays there after the call.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal x As Double, ByVal y As Double, ByVal ListeChilds As List(Of MyEtiquette)) Implements IEtiquettes.Draw
        If ParentObjet Is Nothing Then Exit Sub
        If IsAffiche Then
            PositionTemporaire = New Point(x, y)
            Dim R As RectangleF
            Using Cl As Region = g.Clip
                If Not Cl.IsVisible(x, y) Then Exit Sub
            End Using


            Dim Max As SizeF = New SizeF(0, 0)
            ListeChilds.Insert(0, Me)
            Dim ListeSize As New List(Of SizeF)
            Dim ListeRectangles As New List(Of Rectangle)
            Dim ListeRectanglesShadow As New List(Of Rectangle)
            Dim ListeY As New List(Of Integer)
            Dim YCumul As Integer = 0
            ' Example: sizes 60x12 (host) and 40x10 (child) give a block of 60x22, ListeY values 0
            ' and 12, and rMax = (-30,-11,60,22).
            For i = 0 To ListeChilds.Count - 1
                Dim S As SizeF = ListeChilds(i).mT.GetSize(g)
                Dim rT As New Rectangle(-S.Width / 2, -S.Height / 2, S.Width, S.Height)
                Dim SizeMax As Integer = Math.Max(S.Width, S.Height)
                Dim rS As New Rectangle(-SizeMax / 2, -SizeMax / 2, SizeMax, SizeMax)
                ListeSize.Add(S) : ListeRectangles.Add(rT) : ListeRectanglesShadow.Add(rS) : ListeY.Add(YCumul)
                YCumul += S.Height
                Max = New SizeF(Math.Max(Max.Width, S.Width), Max.Height + S.Height)
            Next
            Dim rMax As New Rectangle(-Max.Width / 2, -Max.Height / 2, Max.Width, Max.Height)
            Dim SizeMaxMax As Integer = Math.Max(Max.Width, Max.Height)
            Dim rSMax As New Rectangle(-SizeMaxMax / 2, -SizeMaxMax / 2, SizeMaxMax, SizeMaxMax)

            ' Switching to the Fusion position mode and giving mT the absolute block bounds lets
            ' later bounds and region queries cover the whole block. With x = 100, y = 50 and a
            ' zero offset, the block bounds are (70,39,60,22).
            mT.mPosText = Selrazo.Utilities.Dessin.MyTexte.TypePositionTexte.Fusion
            mT.SetBoundsFusion(New Rectangle(x + PositionRelative.X + rMax.X, y + PositionRelative.Y + rMax.Y, rMax.Width, rMax.Height))

            ' Saving and restoring the graphics state stops mT's translation from leaking into
            ' later drawing on g.
            Dim GS As Drawing2D.GraphicsState = g.Save
            mT.TranslateTransform(g, CInt(x), CInt(y))
            ' The background uses the block rectangle and a square of its longer side,
            ' (-30,-30,60,60) in the example. It is painted before the texts and the border after
            ' them, so the border sits on top.
            mT.DrawBackground(g, rMax, rSMax)
            For i = 0 To ListeChilds.Count - 1
                ' Each row keeps its own height and starts at its cumulative Y. In the example,
                ' the host row spans y = -11 to 1 and the child row spans 1 to 11.
                ListeRectangles(i) = New Rectangle(-Max.Width / 2, -Max.Height / 2 + ListeRectangles(i).Y + ListeRectangles(i).Height / 2 + ListeY(i), Max.Width, ListeRectangles(i).Height)
                ListeChilds(i).mT.DrawTexte(g, ListeRectangles(i))
                ' Each child's offset becomes the host's offset plus the distance between row
                ' centres. In the example this is 0 - 6 + 12 + 5 = 11 below the host.
                If i > 0 Then ListeChilds(i).PositionRelative = New Point(PositionRelative.X, PositionRelative.Y - ListeRectangles(0).Height / 2 + ListeY(i) + ListeRectangles(i).Height / 2)
            Next
            mT.DrawBorder(g, rMax, rSMax)
            g.Restore(GS)

            ' REtiquette covers the whole stacked block, centred on the origin.
            R = New RectangleF(-Max.Width / 2, -Max.Height / 2, Max.Width, Max.Height)
            REtiquette = R

        End If
    End Sub

    ''' <summary>
    ''' Draws a label for one item at Pt and then follows its FusionID link. The text part is
    ''' skipped when both MacroTexte and Texte are empty, but the link is still followed.
    ''' IsFiltreApplied tells whether filters have already run for this item, so they are not run
    ''' twice.
    ''' </summary>
    Overridable Sub DrawEtiquetteSuite(ByVal g As Graphics, ByVal Pt As PointF, ByVal IsFiltreApplied As Boolean, ByVal Etiquettes As MyEtiquettes, ByVal it As ICoucheItemMSH)
        If (MacroTexte = "" And Texte = "") = False Then
            If Not IsFiltreApplied Then
                ' The item's handler is attached only while this filter runs and is removed right
                ' after, so later filter runs on the same mT do not call it again.
                AddHandler mT.ResFiltre, AddressOf it.Etiquette_ResFiltre
                mT.AppliquerFiltre()
                RemoveHandler mT.ResFiltre, AddressOf it.Etiquette_ResFiltre
            End If
            ' Visibility is checked after the filter has run. A hidden label also returns before
            ' the fusion code below, so its FusionID target is not drawn from here.
            If Not IsAffiche Then Exit Sub
            ' Binds mT to the item's table and row so that GetTexte can resolve the macro for this
            ' item.
            mT.TaSELRAZO = it.Parent.TableSELRAZO
            mT.IndexPositionDansFichier = it.IndexPostionDansFichier
            ' The text is the macro's for this item's row, as the merge target's is below.
            Texte = mT.GetTexte(MacroTexte)
            ' Only labels with a macro are drawn here. A host with at least one merged child draws
            ' the stacked block; otherwise, including a host with no children, it draws a single
            ' label.
            If MacroTexte <> "" Then
                EpObjet = 0
                Dim ListeNoms As List(Of String) = Etiquettes.GetListeFusionnedChilds(ID)
                If IsFusionFond And ListeNoms.Count > 0 Then
                    Dim l As New List(Of MyEtiquette)
                    For i = 0 To ListeNoms.Count - 1
                        ' Each child is bound to the same row and filtered like the host. Only the
                        ' children that stay visible are stacked.
                        Etiquettes(ListeNoms(i)).T.TaSELRAZO = it.Parent.TableSELRAZO
                        Etiquettes(ListeNoms(i)).T.IndexPositionDansFichier = it.IndexPostionDansFichier
                        If Not IsFiltreApplied Then
                            AddHandler Etiquettes(ListeNoms(i)).T.ResFiltre, AddressOf it.Etiquette_ResFiltre
                            Etiquettes(ListeNoms(i)).T.AppliquerFiltre()
                            RemoveHandler Etiquettes(ListeNoms(i)).T.ResFiltre, AddressOf it.Etiquette_ResFiltre
                        End If
                        If Etiquettes(ListeNoms(i)).IsAffiche Then l.Add(Etiquettes(ListeNoms(i)))
                    Next
                    Draw(g, Pt.X, Pt.Y, l)
                Else
                    Draw(g, Pt.X, Pt.Y)
                End If
            End If
        End If

        ' The lookup result may be Nothing, which is tested before use. A label that is itself a
        ' host skips this part.
        Dim EFusion As MyEtiquette = Etiquettes(FusionID)
        If EFusion IsNot Nothing And IsFusionFond = False Then
            If Not IsFiltreApplied Then
                AddHandler EFusion.mT.ResFiltre, AddressOf it.Etiquette_ResFiltre
                EFusion.mT.AppliquerFiltre()
                RemoveHandler EFusion.mT.ResFiltre, AddressOf it.Etiquette_ResFiltre
            End If
            If Not EFusion.IsAffiche Then Exit Sub
            ' These settings are written into the target permanently: it is centred, gets its text
            ' from this row and has its arrow turned off before it is drawn recursively at the
            ' same point.
            EFusion.PosText = Selrazo.Utilities.Dessin.MyTexte.TypePositionTexte.Centre
            EFusion.mT.TaSELRAZO = it.Parent.TableSELRAZO
            EFusion.mT.IndexPositionDansFichier = it.IndexPostionDansFichier
            EFusion.Texte = EFusion.mT.GetTexte(EFusion.MacroTexte)
            EFusion.mT.Fleche.IsFleche = False
            EFusion.DrawEtiquetteSuite(g, Pt, IsFiltreApplied, Etiquettes, it)

            ' Measuring after the recursive draw leaves the target's REtiquette at its centred
            ' size in the export font.
            EFusion.SetRetiquette(g, EFusion.Texte)
        End If
    End Sub

    ''' <summary>
    ''' Runs the same stacked layout as Draw(g, x, y, ListeChilds) without painting. It sets the
    ''' fusion bounds in mT and the block REtiquette. It also inserts this label at index 0 of the
    ''' caller's list and does not check visibility.
    ''' </summary>
    Overridable Sub CalculRectangleFusion(ByVal g As Graphics, ByVal x As Double, ByVal y As Double, ByVal ListeChilds As List(Of MyEtiquette))
        If ParentObjet Is Nothing Then Exit Sub


        PositionTemporaire = New Point(x, y)


        Dim Max As SizeF = New SizeF(0, 0)
        ListeChilds.Insert(0, Me)
        Dim ListeSize As New List(Of SizeF)
        Dim ListeRectangles As New List(Of Rectangle)
        Dim ListeRectanglesShadow As New List(Of Rectangle)
        Dim ListeY As New List(Of Integer)
        Dim YCumul As Integer = 0
        For i = 0 To ListeChilds.Count - 1
            Dim S As SizeF = ListeChilds(i).mT.GetSize(g)
            Dim rT As New Rectangle(-S.Width / 2, -S.Height / 2, S.Width, S.Height)
            Dim SizeMax As Integer = Math.Max(S.Width, S.Height)
            Dim rS As New Rectangle(-SizeMax / 2, -SizeMax / 2, SizeMax, SizeMax)
            ListeSize.Add(S) : ListeRectangles.Add(rT) : ListeRectanglesShadow.Add(rS) : ListeY.Add(YCumul)
            YCumul += S.Height
            Max = New SizeF(Math.Max(Max.Width, S.Width), Max.Height + S.Height)
        Next
        Dim rMax As New Rectangle(-Max.Width / 2, -Max.Height / 2, Max.Width, Max.Height)
        Dim SizeMaxMax As Integer = Math.Max(Max.Width, Max.Height)
        Dim rSMax As New Rectangle(-SizeMaxMax / 2, -SizeMaxMax / 2, SizeMaxMax, SizeMaxMax)

        mT.mPosText = Selrazo.Utilities.Dessin.MyTexte.TypePositionTexte.Fusion
        mT.SetBoundsFusion(New Rectangle(x + PositionRelative.X + rMax.X, y + PositionRelative.Y + rMax.Y, rMax.Width, rMax.Height))

        Dim R As RectangleF = New RectangleF(-Max.Width / 2, -Max.Height / 2, Max.Width, Max.Height)
        REtiquette = R
    End Sub

    ''' <summary>
    ''' Returns the region the label occupies at Pt for the given row. An empty resolved text or a
    ''' Pt outside the clip bounds returns a parameterless Region, which GDI+ creates as infinite.
    ''' </summary>
    Overridable Function GetRegionEtiquette(ByVal g As Graphics, ByVal Pt As Point, ByVal IE As Selrazo.Carte.Base.Divers.IEtiquettable, ByVal Etiquettes As MyEtiquettes, ByVal IndexPostionDansFichier As Integer) As Region
        Dim bCarte As RectangleF = g.ClipBounds
        PositionTemporaire = Pt
        mT.TaSELRAZO = IE.TableSELRAZO
        mT.IndexPositionDansFichier = IndexPostionDansFichier
        Texte = mT.GetTexte(MacroTexte)
        If Texte <> "" Then
            If Not bCarte.Contains(Pt) Then Return New Region()

            ' For a host with children, the block layout is computed first and its bounds are
            ' returned. If those bounds have no width or no height, the code falls through to the
            ' single-label region.
            If Etiquettes.HasFusionnedChild(ID) Then
                Dim l As List(Of String) = Etiquettes.GetListeFusionnedChilds(ID)

                Dim L2 As New List(Of MyEtiquette)
                For i = 0 To l.Count - 1
                    Etiquettes(l(i)).T.TaSELRAZO = IE.TableSELRAZO
                    Etiquettes(l(i)).T.IndexPositionDansFichier = IndexPostionDansFichier
                    L2.Add(Etiquettes(l(i)))
                Next
                CalculRectangleFusion(g, Pt.X, Pt.Y, L2)

                Dim rE As Rectangle = mT.GetBounds(Pt.X, Pt.Y)
                If rE.Width > 0 And rE.Height > 0 Then
                    Dim R As New Region
                    ' A new Region starts infinite, so it is emptied before the union. Otherwise
                    ' the result would not shrink to the block rectangle.
                    R.MakeEmpty()
                    R.Union(rE)
                    Return R
                End If
            End If

            ' Measures the label first so that REtiquette is current, then lets mT compute the
            ' region at Pt.
            SetRetiquette(g, Texte)
            Return mT.GetRegion(g, Pt.X, Pt.Y)
        Else
            Return New Region
        End If
    End Function

    ''' <summary>
    ''' Same path as GetRegionEtiquette. Only the final single-label region comes from
    ''' mT.GetRegionFull instead of mT.GetRegion.
    ''' </summary>
    Overridable Function GetRegionEtiquetteFull(ByVal g As Graphics, ByVal Pt As Point, ByVal IE As Selrazo.Carte.Base.Divers.IEtiquettable, ByVal Etiquettes As MyEtiquettes, ByVal IndexPostionDansFichier As Integer) As Region
        Dim bCarte As RectangleF = g.ClipBounds
        PositionTemporaire = Pt
        mT.TaSELRAZO = IE.TableSELRAZO
        mT.IndexPositionDansFichier = IndexPostionDansFichier
        Texte = mT.GetTexte(MacroTexte)
        If Texte <> "" Then
            If Not bCarte.Contains(Pt) Then Return New Region()

            If Etiquettes.HasFusionnedChild(ID) Then
                Dim l As List(Of String) = Etiquettes.GetListeFusionnedChilds(ID)

                Dim L2 As New List(Of MyEtiquette)
                For i = 0 To l.Count - 1
                    Etiquettes(l(i)).T.TaSELRAZO = IE.TableSELRAZO
                    Etiquettes(l(i)).T.IndexPositionDansFichier = IndexPostionDansFichier
                    L2.Add(Etiquettes(l(i)))
                Next
                CalculRectangleFusion(g, Pt.X, Pt.Y, L2)

                Dim rE As Rectangle = mT.GetBounds(Pt.X, Pt.Y)
                If rE.Width > 0 And rE.Height > 0 Then
                    Dim R As New Region
                    R.MakeEmpty()
                    R.Union(rE)
                    Return R
                End If
            End If

            SetRetiquette(g, Texte)
            Return mT.GetRegionFull(g, Pt.X, Pt.Y)
        Else
            Return New Region
        End If
    End Function

    ''' <summary>
    ''' Redraws the stacked block at the stored PositionTemporaire with no clip test. Text sizes are
    ''' measured with mT.GetSize() without a Graphics. A positioned call must have run earlier to
    ''' set the anchor.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal ListeChilds As List(Of MyEtiquette)) Implements IEtiquettes.Draw
        If ParentObjet Is Nothing Then Exit Sub
        If IsAffiche Then
            Dim R As RectangleF

            Dim Max As SizeF = New SizeF(0, 0)
            ListeChilds.Insert(0, Me)
            Dim ListeSize As New List(Of SizeF)
            Dim ListeRectangles As New List(Of Rectangle)
            Dim ListeRectanglesShadow As New List(Of Rectangle)
            Dim ListeY As New List(Of Integer)
            Dim Y As Integer = 0
            For i = 0 To ListeChilds.Count - 1
                Dim S As SizeF = ListeChilds(i).mT.GetSize()
                Dim rT As New Rectangle(-S.Width / 2, -S.Height / 2, S.Width, S.Height)
                Dim SizeMax As Integer = Math.Max(S.Width, S.Height)
                Dim rS As New Rectangle(-SizeMax / 2, -SizeMax / 2, SizeMax, SizeMax)
                ListeSize.Add(S) : ListeRectangles.Add(rT) : ListeRectanglesShadow.Add(rS) : ListeY.Add(Y)
                Y += S.Height
                Max = New SizeF(Math.Max(Max.Width, S.Width), Max.Height + S.Height)
            Next
            Dim rMax As New Rectangle(-Max.Width / 2, -Max.Height / 2, Max.Width, Max.Height)
            Dim SizeMaxMax As Integer = Math.Max(Max.Width, Max.Height)
            Dim rSMax As New Rectangle(-SizeMaxMax / 2, -SizeMaxMax / 2, SizeMaxMax, SizeMaxMax)

            mT.mPosText = Selrazo.Utilities.Dessin.MyTexte.TypePositionTexte.Fusion
            mT.SetBoundsFusion(New Rectangle(PositionTemporaire.X + PositionRelative.X + rMax.X, PositionTemporaire.Y + PositionRelative.Y + rMax.Y, rMax.Width, rMax.Height))

            Dim GS As Drawing2D.GraphicsState = g.Save
            mT.TranslateTransform(g, PositionTemporaire.X, PositionTemporaire.Y)
            mT.DrawBackground(g, rMax, rSMax)
            For i = 0 To ListeChilds.Count - 1
                ListeRectangles(i) = New Rectangle(-Max.Width / 2, -Max.Height / 2 + ListeRectangles(i).Y + ListeRectangles(i).Height / 2 + ListeY(i), Max.Width, ListeRectangles(i).Height)
                ListeChilds(i).mT.DrawTexte(g, ListeRectangles(i))
                If i > 0 Then ListeChilds(i).PositionRelative = New Point(PositionRelative.X, PositionRelative.Y - ListeRectangles(0).Height / 2 + ListeY(i) + ListeRectangles(i).Height / 2)
            Next
            mT.DrawBorder(g, rMax, rSMax)
            g.Restore(GS)


            R = New RectangleF(-Max.Width / 2, -Max.Height / 2, Max.Width, Max.Height)
            REtiquette = R
        End If
    End Sub
    ''' <summary>
    ''' Redraws a single label at PositionTemporaire. Here REtiquette receives absolute bounds from
    ''' mT.GetBounds rather than an origin-centred rectangle.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics) Implements IEtiquettes.Draw
        If ParentObjet Is Nothing Then Exit Sub
        If IsAffiche Then
            mT.Draw(g, Texte, PositionTemporaire.X, PositionTemporaire.Y)
            Dim s As SizeF = mT.GetSize(g)
            Dim R As Rectangle

            R = mT.GetBounds(PositionTemporaire.X, PositionTemporaire.Y)
            REtiquette = R
        End If
    End Sub
    ''' <summary>
    ''' Checks the mParentObjet field rather than the ParentObjet property, so no lazy lookup
    ''' happens. A label whose parent was never resolved draws nothing along the path.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal Pa As System.Drawing.Drawing2D.GraphicsPath) Implements IEtiquettes.Draw
        If mParentObjet Is Nothing Then Exit Sub
        If IsAffiche Then
            mT.Arc.Draw(g, mT, PositionTemporaire, Pa)
        End If
    End Sub
    ''' <summary>
    ''' Returns False without a parent. Otherwise the answer comes from mT.IsOnTexte for the mouse
    ''' point.
    ''' </summary>
    Public Function IsOnEtiquette(ByVal PositionSouris As Point) As Boolean Implements IEtiquettes.IsOnEtiquette
        If ParentObjet Is Nothing Then Return False
        Dim R As Rectangle = mT.GetBoundsForme(PositionTemporaire.X, PositionTemporaire.Y)
        Return mT.IsOnTexte(PositionSouris)
    End Function

    Public Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P() As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean) Implements Selrazo.Utilities.Dessin.IClipBoardable.Draw
    End Sub
    Public Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean) Implements Selrazo.Utilities.Dessin.IClipBoardable.Draw
    End Sub
    ''' <summary>
    ''' Without an arrow, this is mT's shape bounds at (x, y). With an arrow, the bounds grow to
    ''' include PosCarte. For example, r = (100,50,40,10) and PosCarte = (80,70) give (80,50,60,20).
    ''' </summary>
    Public Function GetFullBoundsForme(ByVal PosCarte As System.Drawing.Point, ByVal x As Integer, ByVal y As Integer) As System.Drawing.Rectangle
        Dim r As Rectangle = mT.GetBoundsForme(x, y)
        If mT.Fleche.IsFleche Then
            Dim Xmax As Integer = Math.Max(PosCarte.X, r.X + r.Width)
            Dim Xmin As Integer = Math.Min(PosCarte.X, r.X)
            Dim Ymax As Integer = Math.Max(PosCarte.Y, r.Y + r.Height)
            Dim Ymin As Integer = Math.Min(PosCarte.Y, r.Y)
            Dim RR As New Rectangle(Xmin, Ymin, Xmax - Xmin, Ymax - Ymin)
            Return RR
        Else
            Return r
        End If
    End Function

    ''' <summary>
    ''' Shows the ID, then the parent, then mT's Nom. In VB, comparing a string with Nothing treats
    ''' an empty string as Nothing, so an empty Nom is left out.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim S As String = ID
        If mParentObjet IsNot Nothing Then S += ", " + mParentObjet.ToString
        If CType(T, Selrazo.Utilities.MyXMLObjectFactory).Nom <> Nothing Then S += ", Texte = " + CType(T, Selrazo.Utilities.MyXMLObjectFactory).Nom
        Return S
    End Function

    ''' <summary>
    ''' Creates the copy through MyEtiquettes.GetNewEtiquettes for the same parent. The arrow is
    ''' cloned after T, so it replaces whatever arrow came with T's clone. PositionRelative is not
    ''' set separately and comes only with T's clone. Label, Opacite and EpObjet are not copied.
    ''' </summary>
    Public Overridable Function Clone() As Object Implements IEtiquettes.Clone, Selrazo.Utilities.Dessin.IClipBoardable.Clone
        Dim O As IEtiquettes = MyEtiquettes.GetNewEtiquettes(ParentObjet)
        O.ID = ID
        O.T = T.Clone
        O.Filtre = Filtre
        O.Fleche = Fleche.Clone
        O.IsChevauchement = IsChevauchement
        O.TriIndex = TriIndex
        O.IsTriAscendant = IsTriAscendant
        O.FusionID = FusionID
        O.IsFusionFond = IsFusionFond
        O.PositionTemporaire = PositionTemporaire
        O.REtiquette = REtiquette
        O.ParentObjet = ParentObjet
        O.NomCoucheParent = NomCoucheParent
        O.oCartes = oCartes
        Return O
    End Function

    ''' <summary>
    ''' Copies the same settings as Clone. Positions come from Ob when it is given, and Ob must then
    ''' be an IEtiquettes. With Ob = Nothing, the new label keeps its own default PositionTemporaire
    ''' and REtiquette.
    ''' </summary>
    Public Overridable Function CloneSansPositions(ByVal Ob As Object) As Object Implements IEtiquettes.CloneSansPositions, Selrazo.Utilities.Dessin.IClipBoardable.CloneSansPositions
        Dim O As IEtiquettes = MyEtiquettes.GetNewEtiquettes(ParentObjet)
        O.ID = ID
        O.T = T.Clone
        O.Filtre = Filtre
        O.Fleche = Fleche.Clone
        O.IsChevauchement = IsChevauchement
        O.TriIndex = TriIndex
        O.IsTriAscendant = IsTriAscendant
        O.ParentObjet = ParentObjet
        O.NomCoucheParent = NomCoucheParent
        O.oCartes = oCartes
        O.FusionID = FusionID
        O.IsFusionFond = IsFusionFond

        If Ob IsNot Nothing Then
            Dim P As IEtiquettes = CType(Ob, IEtiquettes)
            O.PositionRelative = P.PositionRelative
            O.PositionTemporaire = P.PositionTemporaire
            O.REtiquette = P.REtiquette
        End If
        Return O
    End Function

    ''' <summary>
    ''' Performs the same copy as CloneSansPositions. PositionRelative, PositionTemporaire and
    ''' REtiquette are taken from Ob only when Ob is not Nothing.
    ''' </summary>
    Public Overridable Function CloneAvecPositionsRelative(ByVal Ob As Object) As Object Implements IEtiquettes.CloneAvecPositionsRelative
        Dim O As IEtiquettes = MyEtiquettes.GetNewEtiquettes(ParentObjet)
        O.ID = ID
        O.T = T.Clone
        O.Filtre = Filtre
        O.Fleche = Fleche.Clone
        O.IsChevauchement = IsChevauchement
        O.TriIndex = TriIndex
        O.IsTriAscendant = IsTriAscendant
        O.ParentObjet = ParentObjet
        O.NomCoucheParent = NomCoucheParent
        O.oCartes = oCartes
        O.FusionID = FusionID
        O.IsFusionFond = IsFusionFond

        If Ob IsNot Nothing Then
            Dim P As IEtiquettes = CType(Ob, IEtiquettes)
            O.PositionRelative = P.PositionRelative
            O.PositionTemporaire = P.PositionTemporaire
            O.REtiquette = P.REtiquette
        End If

        Return O
    End Function

End Class
End Namespace
