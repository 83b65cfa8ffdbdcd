' Holds a map title, made of a text object, an anchor, a visibility flag, a frame flag and a
' floating-point rectangle, and lets a dock manager place and draw it. SetOpenXML, SetXML and
' SetXMLStyle fill mBounds and mT from XML, and GetXML and SaveXML write them back in the same
' element order. GetSyntaxeCOUCHEMSH turns the same state into one command line. Draw and
' DrawCalque paint the text rotated about the rectangle's centre, and Redraw hands DrawCalque to
' the map's dock manager. SetAncrage and the Bounds setter route placement through the dock
' manager, so it must be assigned before an anchored title is moved.
Imports System.Drawing.Drawing2D
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Base
Imports System.Xml
Imports Selrazo.Config
Imports system.Xml.XPath
Imports Selrazo.Carte.Base.Divers
Imports System.Text
Imports System.IO

Namespace Couches.Titres
''' <summary>
''' The IDockable members are thin properties over the public fields, so code that uses either the
''' fields or the interface reads and writes the same state.
''' </summary>
Public Class MyTitre2
    Implements ICloneable, IDockable

    ''' <summary>
    ''' Layer key; when the title is hidden, Redraw removes the map's bitmap stored under this key.
    ''' </summary>
    Public mCalque As String
    ''' <summary>
    ''' Dock manager that places anchored titles. Only the Bounds setter checks it for Nothing;
    ''' SetAncrage calls it without a check.
    ''' </summary>
    Public mManager As Base.Divers.MyDockManager
    ''' <summary>
    ''' Map the title belongs to; Redraw does nothing while it is Nothing.
    ''' </summary>
    Public oC As ICarte
    ''' <summary>
    ''' Ancrage du titre
    ''' </summary>
    ''' <remarks></remarks>
    Public mAncre As AncreEnum

    ''' <summary>
    ''' Indique le mode d'ancrage du titre
    ''' </summary>
    ''' <remarks>
    ''' False si le titre est flottant
    ''' True si le titre est ancré
    ''' </remarks>
    Public mIsCadre As Boolean

    ''' <summary>
    ''' Cadre disponible sur le support
    ''' </summary>
    ''' <remarks></remarks>
    Private mCadreDispo As Rectangle

    ''' <summary>A title is shown from its making: no window of the program sets it.</summary>
    Public mIsAffiche As Boolean = True
    ''' <summary>
    ''' Dimension du titre
    ''' mbounds.location ne doit pas servir
    ''' </summary>
    ''' <remarks></remarks>

    Public mBounds As RectangleF

    ''' <summary>
    ''' This holds the text, angle and background; a new title starts with the "Titre" text, as the
    ''' title dialog makes it.
    ''' </summary>
    Public mT As New MyTexte("Titre")

    Public ReadOnly Property Centre As Point
        Get
            ' Single halves are converted to Integer with round-half-to-even: X=10 and Width=25
            ' give 22.5, which becomes 22.
            Return New Point(mBounds.X + mBounds.Width / 2, mBounds.Y + mBounds.Height / 2)
        End Get
    End Property
    Public Sub SaveXML(ByVal Path As String)
        Dim fichier As FileStream
        Dim Sr As StreamWriter

        ' The path is passed through RenvoiFichier before it is opened, and FileMode.Create
        ' overwrites any file already there.
        Path = Selrazo.Config.Fonctions.RenvoiFichier(Path, "", False)
        fichier = New FileStream(Path, FileMode.Create)
        Sr = New StreamWriter(fichier)
        ' Writes the XML header and a Titre element at indentation level 0, the same shape that
        ' SetOpenXML selects with "/Titre".
        Sr.Write(GetXML(True, 0))
        Sr.Close()
        fichier.Close()
        fichier = Nothing
        Sr = Nothing

    End Sub

    ''' <summary>
    ''' Chargement d'un style à partir d'un fichier
    ''' </summary>
    ''' <param name="Path"></param>
    ''' <remarks></remarks>
    Public Sub SetOpenXML(ByVal Path As String)
        Dim Doc As XPathDocument
        Dim It As XPathNodeIterator
        Dim Nav As XPathNavigator
        Dim F As FileStream

        ' A missing file raises FileNotFoundException; any error while parsing or applying the XML
        ' is rethrown as InvalidCastException carrying the original message.
        If System.IO.File.Exists(Path) Then
            F = New FileStream(Path, FileMode.Open, FileAccess.Read)
            Try
                Doc = New XPathDocument(F)
                Nav = Doc.CreateNavigator
                ' The absolute path matches only a root element named Titre, so a file whose root
                ' is anything else loads nothing and raises no error.
                It = Nav.Select("/Titre")
                While It.MoveNext
                    SetXML(It)
                End While
            Catch ex As Exception
                F.Close()
                Throw New InvalidCastException(ex.Message)
            End Try
            F.Close()
        Else
            Throw New IO.FileNotFoundException("Le fichier " & Path & " n'existe pas.")
        End If
    End Sub
    ''' <summary>
    ''' Lecture des propriétés du fichier XML
    ''' </summary>
    ''' <param name="It"></param>
    ''' <remarks></remarks>
    Public Sub SetXML(ByVal It As XPathNodeIterator)
        Dim Iter As XPathNodeIterator

        ' Each child is applied only when present; absent ones keep their current values.
        Iter = It.Current.Select("IsAffiche")
        If Iter.MoveNext Then
            ' Boolean.TryParse sets its output to False on bad text, so an unreadable IsAffiche
            ' hides the title instead of leaving it unchanged.
            Boolean.TryParse(Iter.Current.Value, mIsAffiche)
        End If
        Iter = It.Current.Select("Ancre")
        If Iter.MoveNext Then
            ' The anchor name is matched ignoring case. On failure, TryParse writes the enum's
            ' default value into mAncre.
            [Enum].TryParse(Of AncreEnum)(Iter.Current.Value, True, mAncre)
        End If
        Iter = It.Current.Select("Bounds")
        If Iter.MoveNext Then
            mBounds = MyXML.GetRectangleFFromXML(Iter.Current.Value)
        End If


        Iter = It.Current.Select("Texte")
        If Iter.MoveNext Then
            CType(mT, Selrazo.Utilities.MyXMLObjectFactory).SetXMLAll(Iter)
        End If

        ' MacroTexte is read after Texte, so it replaces whatever macro text the text object
        ' loaded.
        Iter = It.Current.Select("MacroTexte")
        If Iter.MoveNext Then
            mT.MacroTexte = Iter.Current.Value
        End If


    End Sub

    ''' <summary>
    ''' Lecture des propriétés du fichier XML
    ''' </summary>
    ''' <param name="It"></param>
    ''' <remarks></remarks>
    Public Sub SetXMLStyle(ByVal It As XPathNodeIterator)
        ' Same reading as SetXML, minus MacroTexte. Applying a style this way changes look, anchor
        ' and size but keeps the title's own text.
        Dim Iter As XPathNodeIterator


        Iter = It.Current.Select("IsAffiche")
        If Iter.MoveNext Then
            Boolean.TryParse(Iter.Current.Value, mIsAffiche)
        End If
        Iter = It.Current.Select("Ancre")
        If Iter.MoveNext Then
            [Enum].TryParse(Of AncreEnum)(Iter.Current.Value, True, mAncre)
        End If
        Iter = It.Current.Select("Bounds")
        If Iter.MoveNext Then
            mBounds = MyXML.GetRectangleFFromXML(Iter.Current.Value)
        End If


        Iter = It.Current.Select("Texte")
        If Iter.MoveNext Then
            CType(mT, Selrazo.Utilities.MyXMLObjectFactory).SetXMLAll(Iter)
        End If


    End Sub


    ''' <summary>
    ''' Children are written one level deeper than Titre and in the order SetXML reads them. The
    ''' header is added only when IsHeader is True, which lets the element be nested inside a larger
    ''' document.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Dim st As New StringBuilder
        Dim St1, St2 As String
        St1 = ""
        St2 = ""

        For i As Integer = 1 To niveau
            St1 &= vbTab
        Next
        St2 = St1 & vbTab
        If IsHeader Then
            st.Append("<?xml version='1.0' encoding='UTF-8'?>" & vbCrLf & vbCrLf)
        End If
        MyXML.SetBaliseOuvre(st, niveau, "Titre")
        MyXML.SetBalise(st, niveau + 1, "IsAffiche", mIsAffiche.ToString)
        MyXML.SetBalise(st, niveau + 1, "Ancre", Me.Ancre.ToString)
        MyXML.SetBalise(st, niveau + 1, "Bounds", MyXML.GetXMLRectanglef(mBounds))
        ' The text object writes its own nested element at the child level.
        st.Append(mT.GetXML(False, niveau + 1, False))
        MyXML.SetBalise(st, niveau + 1, "MacroTexte", MyXML.GetXMLString(mT.MacroTexte))
        MyXML.SetBaliseFerme(st, niveau, "Titre")
        Return st.ToString
    End Function
    ''' <summary>
    ''' Has two forms. Inline, it writes the text, centre, size, anchor and text options. With
    ''' IsFichier, it writes only a reference to Fichier and ignores IsAdd.
    ''' </summary>
    Public Function GetSyntaxeCOUCHEMSH(ByVal IsClear As Boolean, ByVal IsAdd As Boolean, ByVal IsFichier As Boolean, ByVal Fichier As String) As String
        Dim st As String = ""
        If IsFichier = False Then
            st &= "  Titre "
            If IsAdd Then
                st &= "Ajouter "
            End If
            If IsClear Then
                st &= "Clear "
            End If
            st &= " Texte = '" & MyCodeFonctions.SetEchappement(mT.MacroTexte) & "'"
            ' The centre is taken from the rounded Bounds: X=100 and Width=200 give PositionX=200,
            ' and Y=50 and Height=40 give PositionY=70.
            st &= " PositionX = " & CInt(Bounds.X + Bounds.Width / 2).ToString
            st &= " PositionY = " & CInt(Bounds.Y + Bounds.Height / 2).ToString
            st &= " Largeur = " & Bounds.Width.ToString
            st &= " Hauteur = " & Bounds.Height.ToString
            st &= " Ancre = '" & Me.Ancre.ToString & "' "
            ' The text object appends its own options under the TEXTE key, and each command ends
            ' with " ;" and a line break.
            st &= " " & mT.GetSyntaxeCOUCHEMSH("TEXTE", False) & " ;" & vbCrLf
        Else
            st &= "  Titre Ajouter Fichier = '" & MyCodeFonctions.SetEchappement(Fichier) & "'"
            If IsClear Then
                st &= " Clear "
            End If
            st &= " ;" & vbCrLf
        End If
        Return st

    End Function
    ''' <summary>
    ''' Takes the anchor and the look of the group's legend. The font and both backgrounds come
    ''' through Clone, and the frame border is turned off on the title's copy.
    ''' </summary>
    Public Sub GetProprietesFromGroupe(ByVal g As Base.Divers.MyDockManager) Implements IDockable.GetProprietesFromGroupe
        mAncre = g.mAncre
        mT.F = CType(g.mLeg.mT.F.Clone, Font)
        mT.BackTexte = CType(g.mLeg.mT.BackTexte.Clone, MyBackground)

        mT.Back = CType(g.mLeg.Back.Clone, MyBackground)
        mT.Back.Bord.IsBord = False
    End Sub

    ''' <summary>
    ''' Positionne l'élément par rapport à un ancrage
    ''' Il y a changement de l'ancrage du Titre
    ''' </summary>
    ''' <param name="A">Mode d'ancrage souhaité par l'utilisateur</param>
    ''' <remarks></remarks>
    Public Sub SetAncrage(ByVal A As AncreEnum) Implements IDockable.SetAncrage
        ' The branch is chosen by the anchor held before the change, which decides whether the
        ' title was stretched along an edge.
        Select Case mAncre
            Case AncreEnum.Haut, AncreEnum.Bas
                ' Leaving the top or bottom edge for another anchor cuts the width to a third: 300
                ' becomes 100.
                If Not (A = AncreEnum.Bas Or A = AncreEnum.Haut) Then
                    ' alors on réduit la largeur au tiers
                    mBounds = New Rectangle(mBounds.X, mBounds.Y, mBounds.Width / 3, mBounds.Height)
                End If
            ' Leaving a side edge cuts the height to a third in the same way.
            Case AncreEnum.Gauche, AncreEnum.Droite
                If Not (A = AncreEnum.Gauche Or A = AncreEnum.Droite) Then
                    ' alors on réduit la hauteur au tiers
                    mBounds = New Rectangle(mBounds.X, mBounds.Y, mBounds.Width, mBounds.Height / 3)
                End If
        End Select
        mAncre = A
        ' Called through the property with no Nothing check, so a dock manager must be assigned
        ' before SetAncrage is used.
        DockManager.RecalculAncrage()
    End Sub

    Public Property IsAffiche() As Boolean Implements IDockable.IsAffiche
        Get
            Return mIsAffiche
        End Get
        Set(ByVal value As Boolean)
            mIsAffiche = value
        End Set
    End Property
    Public Property IsCadre() As Boolean Implements IDockable.IsCadre
        Get
            Return mIsCadre
        End Get
        Set(ByVal value As Boolean)
            mIsCadre = value
        End Set
    End Property
    Public Property Carte() As ICarte Implements IDockable.Carte
        Get
            Return oC
        End Get
        Set(ByVal value As ICarte)
            oC = value
        End Set
    End Property
    Public Property CadreDispo() As Rectangle Implements IDockable.CadreDispo
        Get
            Return mCadreDispo
        End Get
        Set(ByVal value As Rectangle)
            mCadreDispo = value
        End Set
    End Property
    Public Property DockManager() As Base.Divers.MyDockManager Implements IDockable.DockManager
        Get
            Return mManager
        End Get
        Set(ByVal value As Base.Divers.MyDockManager)
            mManager = value
        End Set
    End Property


    Public Property Calque() As String Implements IDockable.Calque
        Get
            Return mCalque
        End Get
        Set(ByVal value As String)
            mCalque = value
        End Set
    End Property


    Public Property Ancre() As AncreEnum Implements IDockable.Ancre
        Get
            Return mAncre
        End Get
        Set(ByVal value As AncreEnum)
            mAncre = value
        End Set
    End Property

    ''' <summary>
    ''' Set, it moves the title: anchored, where the dock manager places it at its size; floating,
    ''' to the value given (a drag, a size typed).
    ''' </summary>
    Public Property Bounds() As Rectangle Implements IDockable.Bounds
        Get
            ' Reads mBounds rounded to whole pixels through GetBounds.
            Return GetBounds()
        End Get
        Set(ByVal value As Rectangle)
            ' When anchored, only value.Size is kept, and the manager returns the position. When
            ' no manager is set, the value is stored as given, even for an anchored title.
            If mAncre <> AncreEnum.Flottant AndAlso mManager IsNot Nothing Then value = mManager.GetBoundsAncre(Me, value.Size)
            mBounds = value
        End Set
    End Property
    Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double)
        ' Position and size are scaled by R, and building a Rectangle rounds each one: a width of
        ' 75 with R=0.5 gives 37.5, stored as 38. The text object is rescaled too.
        mBounds = New Rectangle(mBounds.X * R, mBounds.Y * R, mBounds.Width * R, mBounds.Height * R)
        mT.ChangeRapportObjects(R)
    End Sub
    Public Sub ChangeRapportObjects(ByVal R As Double)
        ' Same scaling as ChangeRapportObjectsNonMovable.
        mBounds = New Rectangle(mBounds.X * R, mBounds.Y * R, mBounds.Width * R, mBounds.Height * R)
        mT.ChangeRapportObjects(R)
    End Sub
    Public Sub ChangeSize(ByVal s As Size)
        ' Keeps the position and stores the new size as whole numbers.
        mBounds = New Rectangle(mBounds.X, mBounds.Y, s.Width, s.Height)
    End Sub
    Public Sub ChangeLocation(ByVal pt As Point)
        ' Keeps the size and moves the rectangle's corner to pt.
        mBounds = New Rectangle(pt.X, pt.Y, mBounds.Width, mBounds.Height)
    End Sub
    ''' <summary>
    ''' Modifie les paramètres du titre
    ''' </summary>
    ''' <remarks></remarks>
    Public Function SetProprietes() As Boolean
        ' Returns what the text object's SetProprietes returns.
        Return mT.SetProprietes(True, True)
    End Function
    ''' <summary>
    ''' Permet de dupliquer un titre (mais sans lui donner de position)
    ''' </summary>
    ''' <param name="T">Titre à dupliquer</param>
    ''' <remarks></remarks>
    Public Function GetProprietesFrom(ByVal T As MyTitre2)
        ' Copies display, anchor, frame flag, the text (through its Clone) and mBounds. Calque,
        ' the dock manager and the map stay as they were on this title.
        mIsAffiche = T.mIsAffiche
        mAncre = T.mAncre
        mIsCadre = T.mIsCadre
        mT = CType(T.mT.Clone, MyTexte)
        mBounds = T.mBounds
    End Function

    ''' <summary>
    ''' Permet de remplacer les chaines par les valeurs entières correspondantes
    ''' </summary>
    ''' <param name="St"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTexte(ByVal St As String) As String
        Dim Str As String
        ' A string equal to Nothing in VB includes "", so both Nothing and an empty text return ""
        ' at once.
        If St = Nothing Then
            Return ""
        End If
        Str = St
        If Str <> Nothing Then
            ' Each token is replaced with a value read from Now at that moment. Numbers are not
            ' zero-padded: at minute 5, "&minute" becomes "5".
            Str = Str.Replace("&longdate", Now.ToLongDateString)
        End If
        If Str <> Nothing Then
            Str = Str.Replace("&longtime", Now.ToLongTimeString)
        End If
        If Str <> Nothing Then
            Str = Str.Replace("&shortdate", Now.ToShortDateString)
        End If
        If Str <> Nothing Then
            Str = Str.Replace("&shorttime", Now.ToShortTimeString)
        End If
        If Str <> Nothing Then
            Str = Str.Replace("&mois", Now.Month.ToString)
        End If
        If Str <> Nothing Then
            Str = Str.Replace("&jour", Now.Day.ToString)
        End If
        If Str <> Nothing Then
            Str = Str.Replace("&annee", Now.Year.ToString)
        End If
        If Str <> Nothing Then
            Str = Str.Replace("&heure", Now.Hour.ToString)
        End If
        If Str <> Nothing Then
            Str = Str.Replace("&minute", Now.Minute.ToString)
        End If
        If Str <> Nothing Then
            Str = Str.Replace("&seconde", Now.Second.ToString)
        End If
        If Str <> Nothing Then
            Str = Str.Replace("&milliseconde", Now.Millisecond.ToString)
        End If
        If Str <> Nothing Then
            ' "&version" becomes the runtime's major.minor version taken from Environment.Version.
            Str = Str.Replace("&version", "" & Environment.Version.Major.ToString & "." & Environment.Version.Minor.ToString)
        End If
        If Str <> Nothing Then
            ' "&os" becomes the platform name followed by the OS major version number.
            Str = Str.Replace("&os", "" & Environment.OSVersion.Platform.ToString & " " & Environment.OSVersion.Version.Major.ToString)
        End If

        If Str <> Nothing Then
            Str = Str.Replace("&user", Environment.UserName)
        End If
        If Str <> Nothing Then
            Str = Str.Replace("&domaine", Environment.UserDomainName)
        End If
        If Str <> Nothing Then
            Str = Str.Replace("&computer", Environment.MachineName)
        End If
        If Str = Nothing Then
            Str = ""
        End If
        ' After every token has been replaced, the string goes through RemplaceFormat as a last
        ' step.
        Str = Fonctions.RemplaceFormat(Str)
        Return Str
    End Function

    Public Sub Draw(ByVal g As Graphics)
        Dim R As Rectangle
        Dim Save As GraphicsState
        ' The rectangle is centred on the origin so that, after translating to the title centre
        ' and rotating by mT.Angle, the text turns about its own centre.
        R = New Rectangle(-mBounds.Width / 2, -mBounds.Height / 2, mBounds.Width, mBounds.Height)

        ' Saving the graphics state lets Restore undo the translation and rotation for whatever is
        ' drawn next.
        Save = g.Save()
        g.TranslateTransform(Centre.X, Centre.Y)
        g.RotateTransform(mT.Angle)
        ' The text drawn is the title's own, its macros expanded, as DrawCalque draws it.
        mT.Texte = mT.GetTexte(mT.MacroTexte)
        mT.Draw(g, mT.MacroTexte, R)
        g.Restore(Save)
    End Sub
    Public Sub DrawCalque(ByVal g As Graphics)
        ' A hidden title draws nothing at all, not even its frame.
        If mIsAffiche = False Then
            Exit Sub
        End If
        Dim R, R2 As Rectangle
        Dim Cote As Integer
        Dim Save As GraphicsState
        R = New Rectangle(-mBounds.Width / 2, -mBounds.Height / 2, mBounds.Width, mBounds.Height)
        ' Cercle backgrounds use a square on the larger side: 120 by 40 gives Cote=120 and R2 from
        ' (-60,-60) with size 120.
        Cote = Math.Max(R.Width, R.Height)
        R2 = New Rectangle((-Cote) / 2, (-Cote) / 2, Cote, Cote)

        Save = g.Save()
        g.TranslateTransform(Centre.X, Centre.Y)
        g.RotateTransform(mT.Angle)


        ' The fill is drawn before the text and the border after it, so the text sits on the fill
        ' and the border stays on top. Both are drawn only when mIsCadre is True.
        If mIsCadre Then
            Select Case mT.mBackType
                Case MyTexte.TypeBackground.Ellipse
                    mT.Back.Interieur.DrawDisque(g, R)
                Case MyTexte.TypeBackground.Rectangle
                    mT.Back.Interieur.DrawRectangle(g, R)
                Case MyTexte.TypeBackground.Cercle
                    mT.Back.Interieur.DrawDisque(g, R2)
            End Select
        End If

        mT.Texte = mT.GetTexte(mT.MacroTexte)
        mT.DrawTexte(g, R)

        If mIsCadre Then
            Select Case mT.mBackType
                Case MyTexte.TypeBackground.Ellipse
                    mT.Back.Bord.DrawDisque(g, R)
                Case MyTexte.TypeBackground.Rectangle
                    mT.Back.Bord.DrawRectangle(g, R)
                Case MyTexte.TypeBackground.Cercle
                    mT.Back.Bord.DrawDisque(g, R2)
            End Select
        End If
        g.Restore(Save)
    End Sub

    Public Function IsOnTitre(ByVal x As Integer, ByVal y As Integer) As Boolean
        ' Hit-testing uses the unrotated mBounds, so a rotated title is picked by its upright
        ' rectangle.
        Return mBounds.Contains(x, y)
    End Function
    Public Function GetBounds() As System.Drawing.Rectangle
        ' Rectangle.Round rounds X, Y, Width and Height separately.
        Return Rectangle.Round(mBounds)
    End Function
    Private Function GetCalqueObject() As Object
        ' Passed to the dock manager as a callback that returns this title.
        Return Me
    End Function

    ''' <summary>
    ''' Imposer une répétition en couches
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub Redraw()
        ' Friend, so it can only be called from within the same assembly.
        If oC Is Nothing Then
            Exit Sub
        End If
        Dim s As String

        s = Calque
        ' When shown, the title registers its draw and object callbacks and asks the dock manager
        ' to redraw it. When hidden, its layer bitmap is dropped from BmpListe by the Calque key.
        If IsAffiche = True Then
            oC.DockManager.Add(Me, AddressOf Me.DrawCalque, AddressOf GetCalqueObject)
            oC.DockManager.Redraw(oC, Me)
        Else
            oC.BmpListe.Remove(s)
        End If
    End Sub
    ''' <summary>
    ''' Permet de mettre à jour les propriétés d'un titre compatible pour les parties dessin
    ''' </summary>
    ''' <param name="T"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetStyle(ByVal T As MyTitre2)

    End Function

    ''' <summary>
    ''' Unlike GetProprietesFrom, Clone also copies Calque. The copy has no dock manager or map
    ''' until they are assigned.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim T As New MyTitre2
        T.mAncre = mAncre
        T.IsCadre = mIsCadre
        T.Calque = Calque
        T.mIsAffiche = mIsAffiche

        T.mT = CType(mT.Clone, MyTexte)

        T.mBounds = mBounds
        Return T
    End Function

End Class
End Namespace
