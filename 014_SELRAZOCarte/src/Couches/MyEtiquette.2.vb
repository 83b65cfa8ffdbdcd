' Map label shared by the layer types: it keeps the target layer name, the sort settings, the
' overlap flag and a MyTexte, and most properties simply forward to that text object. Labels are
' read from and written to XML, exported as a SetEtiquettes command line, copied through the
' clipboard interface and the Clone methods, and edited in a properties dialog. Drawing is
' two-step: Draw(g, x, y) records the pixel position in PositionTemporaire, and the overloads
' without coordinates reuse the last recorded position. Drawing and hit testing do nothing while
' ParentObjet is Nothing.
Imports System.Runtime.Serialization
Imports System.Xml.XPath
Imports System.Text
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Dessin.MyTexte
Imports SELRAZO.Carte.Formes.Dessin.Etiquettes
Imports SELRAZO.Config
Imports SELRAZO.Parseur

Namespace Couches
<Serializable()> _
Public Class MyEtiquette
    Implements IEtiquettes, ISerializable, SELRAZO.Utilities.Dessin.IClipBoardable
    Public mNomCoucheParent As String
    Public mNom As String
    Public mLabel As String
    ''' <summary>
    ''' Created with every label so the forwarding properties below have an object to act on.
    ''' Assigning another text through T or a clone also swaps the offset, margin and arrow that
    ''' live inside it.
    ''' </summary>
    Public mT As New SELRAZO.Utilities.Dessin.MyTexte(False)
    Public mIsChevauchement As Boolean = True
    ''' <summary>
    ''' Footprint of the label. SetRetiquette and Draw(g, x, y) store it centred on the origin, so a
    ''' 40 by 10 text gives (-20, -5, 40, 10). Draw(g) instead stores bounds taken from the text at
    ''' its absolute position.
    ''' </summary>
    Public mREtiquette As New System.Drawing.RectangleF
    ''' <summary>
    ''' Last pixel position given to Draw(g, x, y). Draw(g), the arc overload and the Clone methods
    ''' reuse or copy it.
    ''' </summary>
    Public mPositionTemporaire As New System.Drawing.Point
    Public mEpObjet As Integer = 0
    ''' <summary>
    ''' indique le chemp à tirrer
    ''' si =-1 pas de tri
    ''' </summary>
    ''' <remarks></remarks>

    Public mTriIndex As Integer = -1
    Public mIsTriAscendant As Boolean = True

    Public Sub SetXML(ByVal It As XPathNodeIterator)
        'nom couche
        Dim ItNode As XPathNodeIterator
        ' Each child element is optional. When one is absent, the field keeps its current value,
        ' which on a new label is its initializer.
        ItNode = It.Current.Select("NomCouche")
        If ItNode.MoveNext Then
            Me.mNomCoucheParent = ItNode.Current.Value
        End If
        'libellé
        ItNode = It.Current.Select("Libelle")
        If ItNode.MoveNext Then
            Me.mLabel = ItNode.Current.Value
        End If

        ItNode = It.Current.Select("IsChevauchement")
        If ItNode.MoveNext Then
            ' TryParse writes to the field even when it fails, so an unreadable value sets
            ' mIsChevauchement to False rather than keeping the default True.
            Boolean.TryParse(ItNode.Current.Value, Me.mIsChevauchement)
        End If
        ItNode = It.Current.Select("IndiceTri")
        If ItNode.MoveNext Then
            ' The same applies here: a value such as "abc" sets mTriIndex to 0, not to the -1 that
            ' means no sort.
            Integer.TryParse(ItNode.Current.Value, Me.mTriIndex)
        End If

        ItNode = It.Current.Select("IsTriAscendant")
        If ItNode.MoveNext Then
            Boolean.TryParse(ItNode.Current.Value, Me.mIsTriAscendant)
        End If

        ItNode = It.Current.Select("Texte")
        If ItNode.MoveNext Then
            mT.SetXML(ItNode)
        End If
        ' Read after Texte so that this offset replaces any offset the text element may have set.
        ItNode = It.Current.Select("PositionRelative")
        If ItNode.MoveNext Then
            mT.mOffset = MyXML.GetPointFromXML(ItNode.Current.Value)
        End If

        ItNode = It.Current.Select("MacroTexte")
        If ItNode.MoveNext Then
            Me.mT.MacroTexte = ItNode.Current.Value
        End If

    End Sub
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Dim sXml As New StringBuilder
        Dim s As String = ""
        Dim s2 As String

        ' One tab is used per level. For niveau 2, the opening tag gets two tabs and the child
        ' elements are written at level 3.
        For i As Integer = 1 To niveau
            s &= vbTab
        Next
        s2 = s & vbTab
        If IsHeader Then
            sXml.Append("<?xml version='1.0' encoding='UTF-8'?>")
            sXml.Append(vbCrLf)
            sXml.Append(vbCrLf)
        End If
        ' Escape turns characters such as <, & and ' into entities, so a name cannot break the
        ' attribute's quoting.
        sXml.Append(s & "<Etiquette Nom='" & System.Security.SecurityElement.Escape(Me.mNom) & "'>" & vbCrLf)
        ' The element names written here are the ones SetXML reads, so this output can be parsed
        ' back by it.
        MyXML.SetBalise(sXml, niveau + 1, "NomCouche", MyXML.GetXMLString(Me.mNomCoucheParent))
        MyXML.SetBalise(sXml, niveau + 1, "Libelle", MyXML.GetXMLString(Me.mLabel))
        MyXML.SetBalise(sXml, niveau + 1, "IsChevauchement", Me.mIsChevauchement.ToString)
        MyXML.SetBalise(sXml, niveau + 1, "IndiceTri", Me.mTriIndex.ToString)
        MyXML.SetBalise(sXml, niveau + 1, "IsTriAscendant", Me.mIsTriAscendant.ToString)
        sXml.Append(Me.mT.GetXML(False, niveau + 1, False))
        MyXML.SetBalise(sXml, niveau + 1, "PositionRelative", MyXML.GetXMLPoint(Me.PositionRelative))
        MyXML.SetBalise(sXml, niveau + 1, "MacroTexte", MyXML.GetXMLString(Me.mT.MacroTexte))

        MyXML.SetBaliseFerme(sXml, niveau, "Etiquette")
        Return sXml.ToString

    End Function

    ''' <summary>
    ''' Subclasses use this to resolve their parent layer by name. The base class does not read it.
    ''' </summary>
    Public Property oCartes() As SELRAZO.Carte.Base.MyCartes
        Get
            Return Me.oC
        End Get
        Set(ByVal Value As SELRAZO.Carte.Base.MyCartes)
            Me.oC = Value
        End Set
    End Property

    <NonSerialized()> _
    Public mParentObjet As SELRAZO.Carte.Base.Divers.IEtiquettable

    Public Overridable Property ParentObjet() As SELRAZO.Carte.Base.Divers.IEtiquettable Implements IEtiquettes.ParentObjet
        Get
            Return Me.mParentObjet
        End Get
        Set(ByVal value As SELRAZO.Carte.Base.Divers.IEtiquettable)
            ' Nothing is ignored, so the parent cannot be cleared through this setter. Otherwise
            ' the layer name is taken from the new parent.
            If value IsNot Nothing Then
                Me.NomCoucheParent = value.NomCouche
                Me.mParentObjet = value
            End If
        End Set
    End Property

    Public Property ID() As String Implements IEtiquettes.ID
        Get
            Return Me.mNom
        End Get
        Set(ByVal Value As String)
            Me.mNom = Value
        End Set
    End Property

    Public Property NomCoucheParent() As String Implements IEtiquettes.NomCoucheParent
        Get
            Return Me.mNomCoucheParent
        End Get
        Set(ByVal Value As String)
            Me.mNomCoucheParent = Value
        End Set
    End Property
    Public Property Label() As String Implements IEtiquettes.Label
        Get
            Return Me.mLabel
        End Get
        Set(ByVal Value As String)
            Me.mLabel = Value
        End Set
    End Property
    'définit l'emprise de l'étiquette en espace de dessin
    Public Property REtiquette() As RectangleF Implements IEtiquettes.REtiquette
        Get
            Return Me.mREtiquette
        End Get
        Set(ByVal Value As RectangleF)
            Me.mREtiquette = Value
        End Set
    End Property


    Public Property T() As MyTexte Implements IEtiquettes.T
        Get
            Return Me.mT
        End Get
        Set(ByVal value As MyTexte)
            Me.mT = value
        End Set
    End Property

    ''' <summary>
    ''' position temporaire en cours d'affectation
    '''  Pour la saisie!..
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PositionTemporaire() As Point Implements IEtiquettes.PositionTemporaire
        Get
            Return mPositionTemporaire
        End Get
        Set(ByVal value As Point)
            Me.mPositionTemporaire = value
        End Set
    End Property
    ''' <summary>
    ''' The relative position is not a field of the label but the offset of mT, so it follows
    ''' whatever text object is assigned.
    ''' </summary>
    Public Property PositionRelative() As Point Implements SELRAZO.Carte.Formes.Dessin.IDrawing.PositionRelative
        Get
            Return Me.mT.mOffset
        End Get
        Set(ByVal value As Point)

            Me.mT.mOffset = value

        End Set
    End Property

    Public Property Marge() As Size Implements IEtiquettes.Marge
        Get
            Return Me.mT.mMarge
        End Get
        Set(ByVal value As Size)
            Me.mT.mMarge = value
        End Set
    End Property
    Public Property MacroTexte() As String Implements SELRAZO.Utilities.Dessin.MyTexte.IMyTexte.MacroTexte
        Get
            Return Me.mT.MacroTexte
        End Get
        Set(ByVal value As String)
            Me.mT.MacroTexte = value
        End Set
    End Property
    Public Property Texte() As String Implements IEtiquettes.Texte
        Get
            Return Me.mT.Texte
        End Get
        Set(ByVal value As String)
            Me.mT.Texte = value
        End Set
    End Property

    Public Property F() As System.Drawing.Font Implements IEtiquettes.F
        Get
            Return Me.mT.F
        End Get
        Set(ByVal value As System.Drawing.Font)
            Me.mT.F = value
        End Set
    End Property

    Public Property BackTexte() As SELRAZO.Utilities.Dessin.MyPathBackground Implements IEtiquettes.BackTexte
        Get
            Return Me.mT.BackTexte
        End Get
        Set(ByVal Value As SELRAZO.Utilities.Dessin.MyPathBackground)
            Me.mT.BackTexte = Value
        End Set
    End Property
    ''' <summary>
    ''' Visibility is stored as the text's title flag. When it is False, drawing is skipped and the
    ''' export writes Masquer.
    ''' </summary>
    Public Property IsAffiche() As Boolean Implements IEtiquettes.IsAffiche
        Get
            Return Me.mT.IsTitre
        End Get
        Set(ByVal value As Boolean)
            Me.mT.IsTitre = value
        End Set
    End Property


    Public Property EpObjet() As Integer Implements IEtiquettes.EpObjet
        Get
            Return Me.mEpObjet
        End Get
        Set(ByVal value As Integer)
            Me.mEpObjet = value
        End Set
    End Property


    Public Property Angle() As Integer Implements IEtiquettes.Angle
        Get
            Return Me.mT.Angle
        End Get
        Set(ByVal value As Integer)
            ' CShort narrows the value, so anything outside -32768..32767 throws
            ' OverflowException.
            Me.mT.Angle = CShort(value)
        End Set
    End Property
    Public Property TriIndex() As Integer Implements IEtiquettes.TriIndex
        Get
            Return Me.mTriIndex
        End Get
        Set(ByVal value As Integer)
            Me.mTriIndex = value
        End Set
    End Property
    Public Property IsTriAscendant() As Boolean Implements IEtiquettes.IsTriAscendant
        Get
            Return Me.mIsTriAscendant
        End Get
        Set(ByVal value As Boolean)
            Me.mIsTriAscendant = value
        End Set
    End Property

    Public Property Back() As MyPathBackground Implements IMyTexte.Back
        Get
            Return Me.mT.Back
        End Get
        Set(ByVal value As MyPathBackground)
            Me.mT.Back = value
        End Set
    End Property

    Public Property Fleche() As Utilities.Dessin.MyFleche Implements IMyTexte.Fleche
        Get
            Return Me.mT.mFleche
        End Get
        Set(ByVal value As Utilities.Dessin.MyFleche)
            Me.mT.mFleche = value
        End Set
    End Property

    Public ReadOnly Property CBounds() As SELRAZO.Parseur.GeoProjections.MyRectangleF Implements IEtiquettes.CBounds
        Get
            ' Without a parent, an empty MyRectangleF is returned rather than Nothing.
            If Me.ParentObjet IsNot Nothing Then
                Return Me.ParentObjet.CarteBounds
            Else
                Return New SELRAZO.Parseur.GeoProjections.MyRectangleF

            End If
        End Get
    End Property

    Public Property PosText() As Utilities.Dessin.MyTexte.TypePositionTexte Implements Utilities.Dessin.MyTexte.IMyTexte.PosText
        Get
            Return Me.mT.mPosText
        End Get
        Set(ByVal value As Utilities.Dessin.MyTexte.TypePositionTexte)
            Me.mT.mPosText = value
        End Set
    End Property


    Public Property Filtre() As String Implements Utilities.Dessin.MyTexte.IMyTexte.Filtre
        Get
            Return Me.mT.mFiltre
        End Get
        Set(ByVal value As String)
            Me.mT.mFiltre = value
        End Set
    End Property

    Public Property IsArc() As Boolean Implements IMyTexte.IsArc
        Get
            Return Me.mT.IsArc
        End Get
        Set(ByVal value As Boolean)
            Me.mT.IsArc = value

        End Set
    End Property
    Public Property Arc() As Utilities.Titres.MyTexteArc Implements Utilities.Dessin.MyTexte.IMyTexte.Arc
        Get
            Return Me.mT.Arc
        End Get
        Set(ByVal value As Utilities.Titres.MyTexteArc)
            Me.mT.Arc = value
        End Set
    End Property

    Public Property IsChevauchement() As Boolean Implements IEtiquettes.IsChevauchement
        Get
            Return Me.mIsChevauchement
        End Get
        Set(ByVal value As Boolean)
            Me.mIsChevauchement = value
        End Set
    End Property
    ''' <summary>
    ''' Builds one command line ending in ";". A hidden label gives "  SetEtiquettes Masquer ;".
    ''' Otherwise the text and filter are escaped and quoted. When IsNamed, the style comes from the
    ''' text object's own syntax. If not, the macro text becomes Texte and font, angle, position and
    ''' the BORD background are written explicitly.
    ''' </summary>
    Public Function GetSyntaxeCOUCHEMSH() As String Implements IEtiquettes.GetSyntaxeCOUCHEMSH
        Dim s As String = "  SetEtiquettes "
        If Me.IsAffiche Then
            If Me.T.IsNamed(False) Then
                'debut
                s &= "Texte = '" & SELRAZO.Config.MyCodeFonctions.SetEchappement(Me.Texte) & "' "
                s &= Me.T.GetSyntaxeCOUCHEMSH("", False)
                ' In Visual Basic a Nothing string equals "", so a missing filter is left out just
                ' like an empty one.
                If Me.Filtre <> "" Then
                    s &= "Filtre = '" & SELRAZO.Config.MyCodeFonctions.SetEchappement(Me.Filtre) & "' "
                End If
            Else
                s &= "Texte = '" & SELRAZO.Config.MyCodeFonctions.SetEchappement(Me.MacroTexte) & "' "
                If Me.Filtre <> "" Then
                    s &= "Filtre = '" & SELRAZO.Config.MyCodeFonctions.SetEchappement(Me.Filtre) & "' "
                End If
                ' The style is written with Enum.ToString, so a combined style comes out as a list
                ' such as "Bold, Italic".
                s &= "NomPolice = '" & Me.F.Name & "' "
                s &= "TaillePolice = " & Me.F.Size.ToString & " "
                s &= "StylePolice = " & Me.F.Style.ToString & " "
                s &= "Angle = " & Me.Angle.ToString & " "
                s &= "Position = " & Me.PosText.ToString & " "

                s &= Me.Back.GetSyntaxeCOUCHEMSH("BORD")

            End If


        Else
            s &= "Masquer "
        End If
        s &= ";"
        Return s
    End Function
    ''' <summary>
    ''' Copies style only: text object, filter, arrow, arc, overlap and sort settings. ID, parent,
    ''' PositionTemporaire and REtiquette are kept, while PositionRelative follows the cloned text
    ''' because it lives there.
    ''' </summary>
    Private Sub GetProprietesFromEtiquette(ByVal B As IEtiquettes)
        Me.T = DirectCast(B.T.Clone, MyTexte)
        Me.Filtre = B.Filtre
        Me.Fleche = DirectCast(B.Fleche.Clone, Utilities.Dessin.MyFleche)
        Me.Arc = DirectCast(B.Arc.Clone, Utilities.Titres.MyTexteArc)
        Me.IsChevauchement = B.IsChevauchement
        Me.IsTriAscendant = B.IsTriAscendant
        Me.TriIndex = B.TriIndex
    End Sub

    ''' <summary>
    ''' Performs the same copy as GetProprietesFromEtiquette, exposed through the IEtiquettes
    ''' interface.
    ''' </summary>
    Friend Sub GetProprietesFromSansTexte(ByVal B As IEtiquettes) Implements IEtiquettes.GetProprietesFromSansTexte
        Me.T = DirectCast(B.T.Clone, MyTexte)
        Me.Filtre = B.Filtre
        Me.Fleche = DirectCast(B.Fleche.Clone, Utilities.Dessin.MyFleche)
        Me.Arc = DirectCast(B.Arc.Clone, Utilities.Titres.MyTexteArc)
        Me.IsChevauchement = B.IsChevauchement
        Me.IsTriAscendant = B.IsTriAscendant
        Me.TriIndex = B.TriIndex
    End Sub
    'symbole ou point pour Clipboardable
    Friend Sub GetProprietesFrom(ByVal Ob As SELRAZO.Utilities.Dessin.IClipBoardable) Implements SELRAZO.Utilities.Dessin.IClipBoardable.GetProprietesFrom, IEtiquettes.GetProprietesFrom
        ' A label passes on its full style and a bullet point passes on only its background. Any
        ' other object is ignored.
        If TypeOf (Ob) Is IEtiquettes Then
            Dim E As IEtiquettes = DirectCast(Ob, IEtiquettes)
            Me.GetProprietesFromEtiquette(E)


        ElseIf TypeOf (Ob) Is Carte.Couches.Points.MyPuce Then
            Dim P As Couches.Points.MyPuce = DirectCast(Ob, Couches.Points.MyPuce)
            Me.Back.GetProprietesFromBackground(P.mPuce.mBack)
        End If
    End Sub

    ''' <summary>
    ''' Only the text object and the overlap flag are compared. An object that is not a MyEtiquette
    ''' skips the check and counts as equal.
    ''' </summary>
    Friend Function Egale(ByVal Ob As SELRAZO.Utilities.Dessin.IClipBoardable) As Boolean Implements SELRAZO.Utilities.Dessin.IClipBoardable.Egale
        If TypeOf Ob Is MyEtiquette Then
            Dim E As MyEtiquette = DirectCast(Ob, MyEtiquette)
            If Not Me.mT.Egale(E.mT, False) Then Return False
            If Me.IsChevauchement <> E.IsChevauchement Then Return False
        End If

        Return True
    End Function
    'dialogue permettant de choisir la valeur à renvoyer
    Public Function SetEtiquette(ByVal Vars As MyVariables) As Boolean Implements IEtiquettes.SetEtiquette
        ' The dialog works on its own label. On OK, only its style is copied back, and the
        ' position only when the dialog reports that it moved. The form is closed and disposed on
        ' both paths.
        Dim D As New DessinEtiquettesProprietes(Me, Vars)
        If D.ShowDialog = DialogResult.OK Then
            Me.GetProprietesFromEtiquette(D.mEtiquette)
            If D.HasPositionChanged Then
                Me.PositionRelative = D.Position
            End If
            D.Close()
            D.Dispose()
            Return True
        End If
        D.Close()
        D.Dispose()
        Return False

    End Function
    ''' <summary>
    ''' Does nothing for an empty text. Otherwise the size is measured with the font from
    ''' GetFontExport, then F is switched to GetFontDessin. A 60 by 12 result gives REtiquette (-30,
    ''' -6, 60, 12).
    ''' </summary>
    Friend Sub SetRetiquette(ByVal g As System.Drawing.Graphics, ByVal Texte As String) Implements IEtiquettes.SetRetiquette
        If Texte <> "" Then
            Dim emp As RectangleF
            Me.mT.Texte = Texte
            Me.F = Config.Déclarations.CONFIG.CARTE.GetFontExport(Me.F)
            Dim s As SizeF = Me.mT.GetSize(g)
            emp = New RectangleF(-s.Width / 2, -s.Height / 2, s.Width, s.Height)
            Me.REtiquette = emp
            Me.F = Config.Déclarations.CONFIG.CARTE.GetFontDessin(Me.F)
        End If

    End Sub

    Public Overridable Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal x As Double, ByVal y As Double) Implements IEtiquettes.Draw, SELRAZO.Utilities.Dessin.IClipBoardable.Draw
        If Me.ParentObjet Is Nothing Then Exit Sub
        If Me.IsAffiche Then
            ' CInt rounds halves to even, so x = 10.5 is stored as 10 and 11.5 as 12.
            Me.PositionTemporaire = New Point(CInt(x), CInt(y))
            'outil de SIG_GO... dessin etiquette sur carte en cours de montage
            Dim RegionCarte As System.Drawing.Region = g.Clip
            'le point central de l'étiquette est dans le rectngle de la carte en eous
            If RegionCarte.IsVisible(CSng(x), CSng(y)) Then
                ' Only a label whose centre lies in the current clip region is drawn. A label
                ' outside it still gets the new PositionTemporaire but keeps its previous
                ' REtiquette.
                Me.mT.Draw(g, Me.Texte, CInt(x), CInt(y))
                'emrpise carré de l'étiquette
                Dim s As SizeF = Me.mT.GetSize(g)
                Dim emp As New RectangleF(-s.Width / 2, -s.Height / 2, s.Width, s.Height)
                Me.REtiquette = emp
            End If
            ' g.Clip hands back a new Region on each read, so it is disposed here whether or not
            ' the label was drawn.
            RegionCarte.Dispose()

        End If
    End Sub

    ' dessin de l'étiquette en fonction de la propriété points temporaires
    ' recuperés par etiquette.pointtemporaire
    Public Overridable Overloads Sub Draw(ByVal g As System.Drawing.Graphics) Implements IEtiquettes.Draw
        If Me.ParentObjet Is Nothing Then Exit Sub
        If Me.IsAffiche Then

            ' Uses the position stored by Draw(g, x, y). If nothing set it, that is the field's
            ' default (0, 0).
            Me.mT.Draw(g, Me.Texte, Me.PositionTemporaire.X, Me.PositionTemporaire.Y)

            Dim s As SizeF = Me.mT.GetSize(g)
            ' Unlike Draw(g, x, y), the footprint here comes from GetBounds at the absolute
            ' position.
            Me.REtiquette = Me.mT.GetBounds(Me.PositionTemporaire.X, Me.PositionTemporaire.Y)

        End If
    End Sub

    ''' <summary>
    ''' dessin de l'étiquette spéciale arc sur un polygone en coord pixel deja construit
    ''' </summary>
    ''' <param name="g"></param>
    ''' <param name="Pa"></param>
    ''' <remarks></remarks>
    Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal Pa As System.Drawing.Drawing2D.GraphicsPath) Implements IEtiquettes.Draw

        ' This tests the ParentObjet property, so subclass ParentObjet overrides are taken into
        ' account.
        If Me.ParentObjet Is Nothing Then Exit Sub

        If Me.IsAffiche Then
            Me.mT.Arc.Draw(g, Me.mT, Me.PositionTemporaire, Pa)
        End If
    End Sub
    ''' <summary>
    ''' Hit testing is delegated to the text object. A label without a parent never reports a hit.
    ''' </summary>
    Public Function IsOnEtiquette(ByVal PositionSouris As Point) As Boolean Implements IEtiquettes.IsOnEtiquette
        If Me.ParentObjet Is Nothing Then Return False
        Return Me.mT.IsOnTexte(PositionSouris)
    End Function


    ''' <summary>
    ''' Both path overloads have an empty body, so clipboard drawing on paths draws nothing for a
    ''' label.
    ''' </summary>
    Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P() As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean) Implements SELRAZO.Utilities.Dessin.IClipBoardable.Draw
    End Sub
    Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean) Implements SELRAZO.Utilities.Dessin.IClipBoardable.Draw
    End Sub

    Public Overridable Overloads Function Clone() As Object Implements IEtiquettes.Clone, SELRAZO.Utilities.Dessin.IClipBoardable.Clone
        ' GetNewEtiquettes is given the parent to produce the new label. PositionRelative is not
        ' set directly because it is carried inside the cloned text.
        Dim E As IEtiquettes = MyEtiquettes.GetNewEtiquettes(Me.ParentObjet)
        E.ID = Me.ID
        E.T = DirectCast(Me.T.Clone, MyTexte)
        E.Filtre = Me.Filtre
        E.Fleche = DirectCast(Me.Fleche.Clone, MyFleche)
        E.IsChevauchement = Me.IsChevauchement
        E.TriIndex = Me.TriIndex
        E.IsTriAscendant = Me.IsTriAscendant
        E.PositionTemporaire = Me.PositionTemporaire
        E.REtiquette = Me.REtiquette
        E.ParentObjet = Me.ParentObjet
        Return E

    End Function

    Public Overridable Overloads Function CloneSansPositions(ByVal Ob As Object) As Object Implements IEtiquettes.CloneSansPositions, SELRAZO.Utilities.Dessin.IClipBoardable.CloneSansPositions
        Dim E As IEtiquettes = MyEtiquettes.GetNewEtiquettes(Me.ParentObjet)
        E.ID = Me.ID
        E.T = DirectCast(Me.T.Clone, MyTexte)
        E.Filtre = Me.Filtre
        E.Fleche = DirectCast(Me.Fleche.Clone, MyFleche)
        E.IsChevauchement = Me.IsChevauchement
        E.TriIndex = Me.TriIndex
        E.IsTriAscendant = Me.IsTriAscendant
        ' Ob is not read. The relative offset is reset to (0, 0), and the temporary position and
        ' footprint keep the new label's defaults.
        E.PositionRelative = New Point(0, 0)
        E.ParentObjet = Me.ParentObjet
        Return E

    End Function
    ' Ajout pour copier/colller la position des objets
    Public Overridable Overloads Function CloneAvecPositionsRelative(ByVal Ob As Object) As Object Implements IEtiquettes.CloneAvecPositionsRelative
        Dim E As IEtiquettes = MyEtiquettes.GetNewEtiquettes(Me.ParentObjet)
        E.ID = Me.ID
        E.T = DirectCast(Me.T.Clone, MyTexte)
        E.Filtre = Me.Filtre
        E.Fleche = DirectCast(Me.Fleche.Clone, MyFleche)
        E.IsChevauchement = Me.IsChevauchement
        E.TriIndex = Me.TriIndex
        E.IsTriAscendant = Me.IsTriAscendant
        E.ParentObjet = Me.ParentObjet
        ' Ob must implement IEtiquettes or DirectCast throws. Its three positions overwrite
        ' whatever offset came with the cloned text.
        Dim Ob2 As IEtiquettes = DirectCast(Ob, IEtiquettes)
        E.PositionRelative = Ob2.PositionRelative
        E.PositionTemporaire = Ob2.PositionTemporaire
        E.REtiquette = Ob2.REtiquette
        Return E

    End Function

    Public Sub New()

    End Sub

    Protected Sub New(ByVal info As SerializationInfo, _
                          ByVal context As StreamingContext)
        ' Me.New runs first so the field initializers are in place before SetValues overwrites the
        ' stored values.
        Me.New()
        'deserialisation
        SELRAZO.Carte.Serialisation.MySerialiseur.SetValues(Me, info)

    End Sub


    'Serialisation
    '------------------

    Public Sub GetObjectData(ByVal info As SerializationInfo, _
                             ByVal context As StreamingContext) Implements IEtiquettes.GetObjectData, ISerializable.GetObjectData
        ' Paired with MySerialiseur.SetValues in the deserialization constructor above.
        SELRAZO.Carte.Serialisation.MySerialiseur.GetValues(Me, info)
    End Sub
End Class
End Namespace
