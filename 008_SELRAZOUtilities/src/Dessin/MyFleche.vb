' Describes an arrow style and draws it as a GDI+ curve ending in an AdjustableArrowCap. The style
' is a fill (MyInterieur) plus pen width, arrowhead size, inset, curve tension and line type.
' Presets from the Fleche registry of MyInstanceFactory reach an instance through
' GetProprietesFrom or GetProprietesFromFleche, which copy every setting and clone the fill.
' GetXML writes a named arrow as a bare Nom reference and an unnamed one in full. SetXMLBulk
' resolves a known name from the registry; otherwise it applies an Inherits base and then each
' element that is present.
Imports System.Text
Imports System.Drawing.Drawing2D
Imports Selrazo.Utilities.Formes.Proprietes
Imports System.Xml.XPath
Imports System.Xml

Namespace Dessin
    <Serializable()> Public Class MyFleche
        Inherits MyXMLObjectFactory
        Implements ICloneable

        ''' <summary>
        ''' IsInterne matches Nom against these names case-insensitively to decide whether a preset
        ''' is built in; None (99) is the value meaning no match.
        ''' </summary>
        Private Enum InternalEnum
            Defaut = 0
            Survol = 1
            None = 99
        End Enum

        Public Overrides ReadOnly Property TypeObject() As MyInstanceFactory.TypeXMLObject
            Get
                Return MyInstanceFactory.TypeXMLObject.Fleche
            End Get
        End Property
        ''' <summary>
        ''' The fill's brush paints the stroke in DrawFleche. Its colour is what SetColor and
        ''' SetColorFromString change.
        ''' </summary>
        Dim mInterieur As New MyInterieur(False)
        Public Property Interieur() As MyInterieur
            Get
                Return mInterieur
            End Get
            Set(ByVal value As MyInterieur)
                mInterieur = value
            End Set
        End Property
        Dim mIsFleche As Boolean = True
        Public Property IsFleche() As Boolean
            Get
                Return mIsFleche
            End Get
            Set(ByVal value As Boolean)
                mIsFleche = value
            End Set
        End Property
        Dim mWidth As Single = 2
        Public Property Width() As Single
            Get
                Return mWidth
            End Get
            Set(ByVal value As Single)
                mWidth = value
            End Set
        End Property
        Dim mLargeurCap As Single = 30.0F
        Public Property LargeurCap() As Single
            Get
                Return mLargeurCap
            End Get
            Set(ByVal value As Single)
                mLargeurCap = value
            End Set
        End Property
        Dim mHauteurCap As Single = 20.0F
        Public Property HauteurCap() As Single
            Get
                Return mHauteurCap
            End Get
            Set(ByVal value As Single)
                mHauteurCap = value
            End Set
        End Property
        Dim mRetrait As Single = 10
        Public Property Retrait() As Single
            Get
                Return mRetrait
            End Get
            Set(ByVal value As Single)
                mRetrait = value
            End Set
        End Property
        ''' <summary>
        ''' Stored as a percent: DrawFleche passes mTension / 100 to AddCurve, so 100 gives tension
        ''' 1.0 and 50 gives 0.5.
        ''' </summary>
        Dim mTension As Integer = 100
        ''' <summary>
        ''' 50 .. 100 .. 150
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Tension() As Integer
            Get
                Return mTension
            End Get
            Set(ByVal value As Integer)
                mTension = value
            End Set
        End Property
        Dim mTypeFleche As TypeLigneEnum = TypeLigneEnum.DroiteNormale
        Public Property TypeFleche() As TypeLigneEnum
            Get
                Return mTypeFleche
            End Get
            Set(ByVal value As TypeLigneEnum)
                mTypeFleche = value
            End Set
        End Property
        'constructeurs
        Public Sub New(ByVal HasInit As Boolean)
            ' With HasInit, the name and settings come from the registry entry "Defaut" when it
            ' exists. Otherwise the field defaults stand: width 2, cap 30 by 20, inset 10 and
            ' tension 100.
            If HasInit Then
                Dim f_ As MyXMLObjectFactory = MyInstanceFactory.Instance(TypeObject).Item("Defaut")
                If Not f_ Is Nothing Then
                    Nom = f_.Nom
                    GetProprietesFrom(f_)
                End If
            End If
        End Sub
        Public Sub New()
            Me.New(True)
        End Sub
        Public Sub New(ByVal Nom As String)
            ' A preset name takes a clone of that preset. Otherwise a KnownColor name, in any
            ' letter case, only sets the fill colour and clears Nom. Any other string leaves the
            ' field defaults, with no copy of "Defaut" as New() would make.
            If MyInstanceFactory.Instance(TypeObject).ContainsKey(Nom) Then
                Dim f_ As MyXMLObjectFactory = CType(MyInstanceFactory.Instance(TypeObject).Item(Nom).Clone, MyXMLObjectFactory)
                Me.Nom = f_.Nom
                GetProprietesFrom(f_)
            ElseIf SetColorFromString(Nom) Then
                Me.Nom = ""
            End If
        End Sub
        Public Function SetColorFromString(ByVal sColor As String) As Boolean
            ' Matches KnownColor names case-insensitively. For example, "red" sets Col1 to
            ' Color.FromName("Red") and returns True; no match returns False and changes nothing.
            For Each s As String In [Enum].GetNames(GetType(KnownColor))
                If s.ToUpper = sColor.ToUpper Then
                    mInterieur.Col1 = Color.FromName(s)
                    Return True
                End If
            Next
            Return False
        End Function
        'methods
        Public Overrides Sub GetProprietesFrom(ByVal ob As IClipBoardable)
            ' An arrow supplies all its settings, while a bare MyInterieur or a MyPuce's Back fill
            ' supplies only the fill. Any other object is ignored.
            If TypeOf (ob) Is MyFleche Then
                GetProprietesFromFleche(CType(ob, MyFleche))
            ElseIf TypeOf (ob) Is MyInterieur Then
                Interieur.GetProprietesFrom(ob)
            ElseIf TypeOf (ob) Is MyPuce Then
                Interieur.GetProprietesFrom(CType(ob, MyPuce).Back.Interieur)
            End If
        End Sub

        Public Sub Inflate(ByVal Rapport As Single)
            ' Scales the pen width only. GDI+ sizes a custom cap in pen widths, so the arrowhead
            ' drawn with GetAdjustableArrowCap grows with it.
            mWidth *= Rapport
        End Sub
        Public Sub GetProprietesFromFleche(ByVal F As MyFleche)
            Nom = F.Nom
            Interieur = CType(F.Interieur.Clone, MyInterieur)
            mIsFleche = F.IsFleche
            Width = F.Width
            LargeurCap = F.LargeurCap
            HauteurCap = F.HauteurCap
            Retrait = F.Retrait
            Tension = F.Tension
            TypeFleche = F.TypeFleche
        End Sub
        Public Function SetFlecheSimple() As Boolean
            Dim mFS As New FlechesSimple(Me)
            ' Edits this arrow in the FlechesSimple dialog. On OK, the dialog's arrow replaces
            ' every setting here and True is returned; on cancel, nothing changes and False is
            ' returned.
            If mFS.ShowDialog = DialogResult.OK Then
                Nom = ""
                If mFS.mFleche.IsNamed Then
                    Nom = mFS.mFleche.Nom
                Else
                    ' GetProprietesFromFleche also copies Nom, so the dialog's arrow is blanked
                    ' first to leave this arrow unnamed.
                    mFS.mFleche.Nom = ""
                End If
                GetProprietesFromFleche(mFS.mFleche)
                mFS.Close()
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' These path and point overrides draw nothing; arrows are rendered through Draw(g, PtOri,
        ''' PtDest) and DrawFleche.
        ''' </summary>
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P() As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean)
        End Sub
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean)
        End Sub
        Public Overrides Sub Draw(ByVal g As Graphics, ByVal x As Double, ByVal y As Double)
        End Sub
        Public Function GetAdjustableArrowCap() As AdjustableArrowCap
            ' Sizes are stored at ten times the cap units, so the defaults 30, 20 and 10 give a
            ' head 3 wide, 2 long and inset by 1, all in pen widths. With pen width 2, that head
            ' is 6 by 4. The caller owns the returned cap and must dispose it.
            Dim AAC As New Drawing2D.AdjustableArrowCap(mLargeurCap / 10, mHauteurCap / 10)
            AAC.MiddleInset = mRetrait / 10 'MiddleInset : Obtient ou definit la quantite par laquelle la position du milieu de la pointe de la fleche est decalee vers l'interieur
            AAC.Filled = True 'pointe pleine
            Return AAC
        End Function
        Public Overloads Sub Draw(ByVal g As Graphics, ByVal PtOri As PointF, ByVal PtDest As PointF)
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim AAC As AdjustableArrowCap = GetAdjustableArrowCap()
            ' The DroiteNormale case draws a two-point curve, which is the straight segment from
            ' PtOri to PtDest. The width is first converted to Integer, so 2.5 becomes 2 and 0.5
            ' or less becomes 0, which draws nothing. With four arguments the call resolves to the
            ' Single overload, which handles scaling transforms.
            Select Case mTypeFleche
                Case TypeLigneEnum.CourbeNormale
                Case TypeLigneEnum.CourbeBizaute
                Case TypeLigneEnum.DroiteBizaute
                Case TypeLigneEnum.DroiteNormale
                    Dim p(1) As PointF
                    p(0) = PtOri : p(1) = PtDest
                    Call DrawFleche(g, CType(mWidth, Integer), p, AAC)
                    AAC.Dispose()
            End Select
        End Sub
        Public Sub DrawFleche(ByVal g As Graphics, ByVal Epaisseur As Integer, ByVal oP() As PointF)
            ' A zero-width GDI+ pen still draws a one-pixel line, so a width of zero exits here
            ' instead.
            If Epaisseur = 0 Then Exit Sub
            Dim GP As New GraphicsPath()
            GP.AddCurve(oP, mTension / 100)
            Dim r As RectangleF = GP.GetBounds()
            ' The brush rectangle is the path bounds grown by the pen width on every side, then
            ' shifted back by half the width. For example, bounds (10, 10, 100, 0) with width 4
            ' become (6, 6, 108, 8) and then (4, 4, 108, 8).
            r.Inflate(Epaisseur, Epaisseur)
            r.Offset(-Epaisseur / 2.0F, -Epaisseur / 2.0F)
            Dim b As Brush = mInterieur.GetBrush(r)
            Dim myPen As New Pen(b, Epaisseur)
            g.DrawPath(myPen, GP)
            GP.Dispose() : b.Dispose()
            myPen.Dispose()
        End Sub
        ''' <summary>
        ''' Same steps as above, with AAC as the end cap. The caller keeps AAC and disposes it.
        ''' Under a scaling transform (a map's coordinates), the path is drawn in pixels, its
        ''' width scaled with it: libgdiplus sizes the cap as if the pen were at least 2 units wide.
        ''' </summary>
        Public Sub DrawFleche(ByVal g As Graphics, ByVal Epaisseur As Single, ByVal oP() As PointF, ByVal AAC As AdjustableArrowCap)
            If Epaisseur = 0 Then Exit Sub
            Dim GP As New GraphicsPath()
            GP.AddCurve(oP, mTension / 100)
            ' Graphics.Transform returns a copy, so M survives ResetTransform and is put back once
            ' the path is drawn.
            Dim M As Matrix = g.Transform
            GP.Transform(M)
            ' The path is now in pixels, so the width is scaled by the square root of the matrix
            ' determinant. A uniform 3x scale gives a determinant of 9 and a factor of 3, turning
            ' width 2 into 6; a 4x by 1x scale gives a factor of 2.
            Epaisseur *= CSng(Math.Sqrt(Math.Abs(M.Elements(0) * M.Elements(3) - M.Elements(1) * M.Elements(2))))
            ' Drawing under the identity transform stops the already transformed path from being
            ' transformed a second time.
            g.ResetTransform()
            Dim r As RectangleF = GP.GetBounds()
            r.Inflate(Epaisseur, Epaisseur)
            r.Offset(-Epaisseur / 2.0F, -Epaisseur / 2.0F)
            Dim b As Brush = mInterieur.GetBrush(r)
            Dim myPen As New Pen(b, Epaisseur)
            myPen.CustomEndCap = AAC
            g.DrawPath(myPen, GP)
            g.Transform = M
            GP.Dispose() : b.Dispose()
            myPen.Dispose()
        End Sub
        Public Sub DrawFleche(ByVal g As Graphics, ByVal Epaisseur As Integer, ByVal oP() As PointF, ByVal Tension As Integer, ByVal AAC As AdjustableArrowCap)
            ' Works like the first overload but uses the caller's Tension percent instead of
            ' mTension, with AAC as the end cap. It does no transform handling, so pen and cap
            ' follow any world scaling.
            If Epaisseur = 0 Then Exit Sub
            Dim GP As New GraphicsPath()
            GP.AddCurve(oP, Tension / 100)
            Dim r As RectangleF = GP.GetBounds()
            r.Inflate(Epaisseur, Epaisseur)
            r.Offset(-Epaisseur / 2.0F, -Epaisseur / 2.0F)
            Dim b As Brush = mInterieur.GetBrush(r)
            Dim myPen As New Pen(b, Epaisseur)
            myPen.CustomEndCap = AAC
            g.DrawPath(myPen, GP)
            GP.Dispose() : b.Dispose()
            myPen.Dispose()
        End Sub
        Public Overrides Function IsInterne() As Boolean
            ' Returns True only for a named arrow whose Nom parses, in any letter case, as Defaut
            ' or Survol. For example, "survol" gives True and "Bleu" gives False.
            If Nom <> "" And IsNamed() Then
                Dim rEI As InternalEnum = InternalEnum.None
                ' A failed Enum.TryParse leaves 0, which is Defaut, so the result is reset to
                ' None. Without this reset, every unknown name would count as built in.
                If Not [Enum].TryParse(Nom, True, rEI) Then rEI = InternalEnum.None
                If rEI <> InternalEnum.None Then
                    Return True
                End If
            End If
            Return False
        End Function
        Public Overrides Function GetXMLAll(ByVal niveau As Integer) As String
            ' Writes the full definition with a Nom attribute, one tab per nesting level, whatever
            ' the name; unlike GetXML it writes no IsFleche element. Numbers go through the
            ' current culture's ToString, matching the culture-dependent Parse calls in
            ' SetXMLBulk.
            Dim S As New Text.StringBuilder
            Dim st As String = ""
            Dim SpMaitre As String = ""
            For i As Integer = 1 To niveau
                st &= vbTab
            Next
            SpMaitre = st & vbTab
            'ETIQUETTE OUVRE
            S.Append(st & "<Fleche Nom=""" & Nom & """>" & vbCrLf)
            S.Append(Interieur.GetXML(False, niveau + 1))
            Selrazo.Config.MyXML.SetBalise(S, niveau + 1, "Tension", mTension.ToString)
            Selrazo.Config.MyXML.SetBalise(S, niveau + 1, "Width", mWidth.ToString)
            Selrazo.Config.MyXML.SetBalise(S, niveau + 1, "LargeurCap", mLargeurCap.ToString)
            Selrazo.Config.MyXML.SetBalise(S, niveau + 1, "HauteurCap", mHauteurCap.ToString)
            Selrazo.Config.MyXML.SetBalise(S, niveau + 1, "Retrait", mRetrait.ToString)
            Selrazo.Config.MyXML.SetBalise(S, niveau + 1, "TypeFleche", mTypeFleche.ToString)
            Selrazo.Config.MyXML.SetBaliseFerme(S, niveau, "Fleche")
            Return S.ToString
        End Function
        Public Overrides Sub SetXMLBulk(ByVal It As System.Xml.XPath.XPathNodeIterator)
            ' A Nom found in MyFleches copies that preset and stops, so the elements are ignored.
            ' Otherwise an Inherits base is copied first, each element present then overrides it,
            ' and missing elements keep the current values. Integer.Parse and Single.Parse throw
            ' on malformed text.
            Nom = ""
            Dim st As String
            Dim it_ As XPathNodeIterator
            st = It.Current.GetAttribute("Nom", "")
            If st <> "" Then
                Nom = st
                If MyFleches.Instance.ContainsKey(Nom) Then
                    GetProprietesFromFleche(CType(MyInstanceFactory.Instance(TypeObject).Item(Nom), MyFleche))
                    Exit Sub
                End If
            End If
            it_ = It.Current.Select("Inherits")
            If it_.MoveNext Then
                Dim b As MyFleche = CType(MyInstanceFactory.Instance(TypeObject).Item(it_.Current.Value), MyFleche)
                If Not b Is Nothing Then
                    GetProprietesFromFleche(b)
                    ' GetProprietesFromFleche took the base's name, so this restores the Nom
                    ' attribute, which is empty when the attribute was missing.
                    Nom = st
                End If
            End If
            it_ = It.Current.Select("Back")
            If it_.MoveNext Then
                Interieur.SetXMLAll(it_)
            End If
            it_ = It.Current.Select("Tension")
            If it_.MoveNext Then
                Tension = Integer.Parse(it_.Current.Value)
            End If
            it_ = It.Current.Select("Width")
            If it_.MoveNext Then
                Width = Single.Parse(it_.Current.Value)
            End If
            it_ = It.Current.Select("LargeurCap")
            If it_.MoveNext Then
                LargeurCap = Single.Parse(it_.Current.Value)
            End If
            it_ = It.Current.Select("HauteurCap")
            If it_.MoveNext Then
                HauteurCap = Single.Parse(it_.Current.Value)
            End If
            it_ = It.Current.Select("Retrait")
            If it_.MoveNext Then
                Retrait = Single.Parse(it_.Current.Value)
            End If
            it_ = It.Current.Select("TypeFleche")
            If it_.MoveNext Then
                Dim rT As TypeLigneEnum = TypeFleche
                [Enum].TryParse(it_.Current.Value, True, rT)
                TypeFleche = rT
            End If
        End Sub
        Public Overrides Sub SetColor(ByVal c As System.Drawing.Color)
            Interieur.SetColor(c)
            ' Also sets IsFleche, so Egale then compares every setting of this arrow.
            IsFleche = True
        End Sub
        Public Overrides Function Egale(ByVal Ob As IClipBoardable) As Boolean
            ' Two arrows with IsFleche False are equal whatever their other settings. Otherwise,
            ' fills are compared with the MyXMLObjectFactory = operator and sizes must agree
            ' within 0.001, so 2.0 and 2.0005 match. Tension and line type must match exactly, and
            ' Nom is not compared.
            If TypeOf (Ob) Is MyFleche Then
                Dim obF As MyFleche = CType(Ob, MyFleche)
                If IsFleche <> obF.IsFleche Then Return False
                If IsFleche And obF.IsFleche Then
                    If Not (CType(mInterieur, MyXMLObjectFactory) = CType(obF.Interieur, MyXMLObjectFactory)) Then Return False
                    If mTypeFleche <> obF.mTypeFleche Then Return False
                    If Not (Math.Abs(Width - obF.Width) < 0.001) Then Return False
                    If Not (Math.Abs(LargeurCap - obF.LargeurCap) < 0.001) Then Return False
                    If Not (Math.Abs(HauteurCap - obF.HauteurCap) < 0.001) Then Return False
                    If Not (Math.Abs(Retrait - obF.Retrait) < 0.001) Then Return False
                    If Tension <> obF.Tension Then Return False
                End If
                Return True
            End If
            Return False
        End Function
        Private Function GetXMLNamed(ByVal niveau As Integer) As String
            Dim st As String = ""
            Dim SpMaitre, stEI As String
            SpMaitre = "" : stEI = ""
            For i As Integer = 1 To niveau
                SpMaitre &= vbTab
            Next
            ' A named arrow becomes only a reference, <Fleche Nom="X"/>, which SetXMLBulk resolves
            ' from the registry.
            st &= SpMaitre & "<Fleche Nom=""" & Nom & """/>" & vbCrLf
            Return st
        End Function
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim S As New Text.StringBuilder
            Dim st_ As String = ""
            Dim SpMaitre As String = ""
            For i As Integer = 1 To niveau
                st_ &= vbTab
            Next
            SpMaitre = st_ & vbTab
            If IsHeader Then
                'HEADER XML
                S.Append("<?xml version='1.0' encoding='UTF-8'?>")
                S.Append(vbCrLf)
                S.Append(vbCrLf)
            End If
            ' A header call always writes the full definition, even for a named arrow; a nested
            ' named arrow becomes a reference.
            If Not IsHeader And IsNamed() Then
                Return GetXMLNamed(niveau)
            End If
            'ETIQUETTE OUVRE
            Selrazo.Config.MyXML.SetBaliseOuvre(S, niveau, "Fleche")
            Selrazo.Config.MyXML.SetBalise(S, niveau + 1, "IsFleche", mIsFleche.ToString)
            S.Append(Interieur.GetXML(False, niveau + 1))
            Selrazo.Config.MyXML.SetBalise(S, niveau + 1, "Tension", mTension.ToString)
            Selrazo.Config.MyXML.SetBalise(S, niveau + 1, "Width", mWidth.ToString)
            Selrazo.Config.MyXML.SetBalise(S, niveau + 1, "LargeurCap", mLargeurCap.ToString)
            Selrazo.Config.MyXML.SetBalise(S, niveau + 1, "HauteurCap", mHauteurCap.ToString)
            Selrazo.Config.MyXML.SetBalise(S, niveau + 1, "Retrait", mRetrait.ToString)
            Selrazo.Config.MyXML.SetBalise(S, niveau + 1, "TypeFleche", mTypeFleche.ToString)
            Selrazo.Config.MyXML.SetBaliseFerme(S, niveau, "Fleche")
            Return S.ToString
        End Function
        'ICloneable
        Public Overrides Function Clone() As Object Implements ICloneable.Clone
            ' New() first copies the "Defaut" preset, then every field is overwritten. The fill is
            ' cloned so the copy owns its own.
            Dim F As New MyFleche()
            F.Nom = Nom
            F.Interieur = CType(Interieur.Clone, MyInterieur)
            F.IsFleche = mIsFleche
            F.Width = mWidth
            F.LargeurCap = mLargeurCap
            F.HauteurCap = mHauteurCap
            F.Retrait = mRetrait
            F.Tension = mTension
            F.TypeFleche = mTypeFleche
            Return F
        End Function
        Public Overrides Function CloneSansPositions(ByVal Ob As Object) As Object
            Return Nothing
        End Function
    End Class
End Namespace
