' Models an information card drawn over the map: a rectangle with a scaled photo, macro-expanded
' text, an underlined link and an arrow to an item of a layer, plus a title bar with close and pin
' buttons while the mouse is over it. Card presets come from embedded resources and from
' Fiche.NAME.xml files in the COULEURS library. GetListe builds a shared cache of names, origins,
' loaded cards and previews, which Open, NomExist, IsAssemblyListe and GetAssemblyName read and
' SaveXML rebuilds. GetXML writes either a reference to a matching preset or the whole card, and
' SetXML reads either form back. While hovered, SetHandlers attaches the card to the mouse events
' of mCC.P, so the move, down and up handlers can drag it, close it, pin it or open its link.
Imports System.Math
Imports System.Text
Imports System.Xml.XPath
Imports Selrazo.Config
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Outils
Imports Selrazo.Windows.Forms
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities.Dessin
Imports System.IO
Imports Selrazo.Carte.Outils
Imports Selrazo.Carte.Formes.Proprietes

Namespace Couches.Divers

    Partial Public Class MyFiche
        Implements ICloneable, IDisposable

#Region "PROPRIETES"
        ''' <summary>
        ''' Preset name; set by loading and SaveXML, and filled by IsNamed when an equal cached
        ''' preset exists. Empty for an ad hoc card.
        ''' </summary>
        Public Nom As String
        ''' <summary>
        ''' Card is shown; DrawTemp, ShowToolTip and IsOnToolBar need it, and the close button
        ''' (outside a list) or the pin button clears it.
        ''' </summary>
        Public IsAffiche As Boolean

        ''' <summary>
        ''' True from ShowToolTip until the timer tick or CacheInfosBulle; DrawTemp draws the card
        ''' while it or IsFixed is set.
        ''' </summary>
        Public IsTimerOK As Boolean
        ''' <summary>
        ''' Makes DrawTemp draw the card whatever the timer state.
        ''' </summary>
        Public IsFixed As Boolean
        ''' <summary>
        ''' Saved and read as the IsActive element; a card with it False gets no timed display and
        ''' no toolbar hit.
        ''' </summary>
        Public IsActive As Boolean
        ''' <summary>
        ''' For a card in a list: close raises RemoveFiche, a finished drag raises Redraw, leaving
        ''' clears mCC.onFiche, the origin line is always drawn and there is no pin button.
        ''' </summary>
        Public IsInListe As Boolean
        ''' <summary>
        ''' Target of the origin line in the coordinates Draw uses; Nothing disables the line, and
        ''' with mIA set it is recomputed on every draw.
        ''' </summary>
        Public mOriginePosition As MyTriPoint
        ''' <summary>
        ''' Top-left corner of the card body; the title bar occupies the 15 pixels above it.
        ''' </summary>
        Public mPosition As Point
        ''' <summary>
        ''' Body size, 200 x 120 by default.
        ''' </summary>
        Public mSize As Size
        ''' <summary>
        ''' Horizontal and vertical gap around the photo, the text and the link.
        ''' </summary>
        Public mMargePhoto As Point
        ''' <summary>
        ''' Size the photo is scaled to, 64 x 64 by default.
        ''' </summary>
        Public mSizePhoto As Size
        ''' <summary>
        ''' Photo path, passed through mTexte.GetTexte before use; the photo is drawn only when the
        ''' result names an existing file.
        ''' </summary>
        Public mPhoto As String
        ''' <summary>
        ''' Shown link text; an empty value means the card has no link at all, even with mLinkValue
        ''' set.
        ''' </summary>
        Public mLinkText As String
        ''' <summary>
        ''' Target started on a link click; when empty, the click copies mLinkText into it for good.
        ''' </summary>
        Public mLinkValue As String
        ''' <summary>
        ''' Supplies the card's background, border, arrow, text drawing and macro expansion; copies
        ''' always clone it so cards never share one.
        ''' </summary>
        Public mTexte As MyTexte
        ''' <summary>
        ''' Body text before expansion; Draw expands it into mTexte.Texte on each paint.
        ''' </summary>
        Public mMacroTexte As String
        ''' <summary>
        ''' Title text, expanded and drawn in the title bar.
        ''' </summary>
        Public Text As String
        ''' <summary>
        ''' Created only by InitTimer, so a card built with New(False) has none.
        ''' </summary>
        Private mTimer As Timer
        ''' <summary>
        ''' The CartesControl whose P raises the mouse events and whose refresh shows changes;
        ''' several paths do nothing while it is Nothing.
        ''' </summary>
        Public mCC As CartesControl
        ''' <summary>
        ''' The layer whose item mIndexPosition the card describes; the origin line points at it.
        ''' </summary>
        Public mIA As MyCoucheFactory
        ''' <summary>
        ''' Item index in mIA whose position becomes the origin of the line.
        ''' </summary>
        Public mIndexPosition As Integer
        Private mIsOnLink As Boolean
        ''' <summary>
        ''' Mouse inside the body plus title bar, as computed by IsOnToolBar.
        ''' </summary>
        Public mIsOn As Boolean
        ''' <summary>
        ''' Mouse inside the title bar or the body, set on each mouse move.
        ''' </summary>
        Public mIsOnBarre As Boolean
        ''' <summary>
        ''' True while the four mouse handlers are attached, so attach and detach each happen once.
        ''' </summary>
        Private IsHandle As Boolean
        ''' <summary>
        ''' Mouse on the close cross; checked first on mouse up.
        ''' </summary>
        Private mIsOnCroix As Boolean
        ''' <summary>
        ''' Mouse on the pin button; blocks a drag from starting there.
        ''' </summary>
        Private mIsOnEpingle As Boolean
        Private mIsEpingle As Boolean

        ''' <summary>
        ''' Last mouse location while dragging; each move offsets the card by the difference to it.
        ''' </summary>
        Private mPoint As Point
        ''' <summary>
        ''' Link hit box relative to the card's top-left, refreshed by Draw; IsOnLink tests against
        ''' the last painted value.
        ''' </summary>
        Private RLink As Rectangle
        ''' <summary>
        ''' Scaled photo cached on the first draw that finds the file.
        ''' </summary>
        Private mVignette As Bitmap
        Private mRect As Rectangle
        ''' <summary>
        ''' Barre from a left press on the title bar until the next left button release.
        ''' </summary>
        Private Mode As ModeDeplacement

        Private Enum ModeDeplacement
            Aucun
            Barre
        End Enum

        ''' <summary>
        ''' Raised by a click on the pin button, with Redessine True; the card then hides itself.
        ''' </summary>
        Public Event Epingle(ByVal F As MyFiche, ByVal Redessine As Boolean)
        ''' <summary>
        ''' Raised by the close cross on a list card; a card outside a list hides itself instead.
        ''' </summary>
        Public Event RemoveFiche(ByVal F As MyFiche, ByVal Redessine As Boolean)
        ''' <summary>
        ''' Raised for list cards after a dialog edit or the end of a drag.
        ''' </summary>
        Public Event Redraw()

        ''' <summary>
        ''' Cached preset names, embedded ones first; GetListe returns copies of it.
        ''' </summary>
        Private Shared Liste As List(Of String)
        ''' <summary>
        ''' Preview bitmaps, one per entry of Liste and in the same order.
        ''' </summary>
        Private Shared ImageListeImages As List(Of Bitmap)
        Public Event InfoLog(ByVal Info As String)

        'Vrai si assembly
        Private Shared ListeAssembly As MyBooleanArray

        ''' <summary>
        ''' Cards that loaded successfully; a preset that fails to load has a name in Liste but no
        ''' entry here, so its indices need not match Liste.
        ''' </summary>
        Private Shared ListeObjet As ArrayList

#Region "Exceptions"
        ''' <summary>
        ''' Error raised by SetProcOptions to stop the procedure; with an option it builds a
        ''' two-line ERREUR message naming that option.
        ''' </summary>
        Private Class MyErreurException : Inherits Exception
            Public Sub New()
                MyBase.New()
            End Sub
            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ERREUR:" & ControlChars.Tab & "Option " & Op.Nom & ". Le traitement va être interrompu." & ControlChars.NewLine & "ERREUR:" & ControlChars.Tab & message)
            End Sub
            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        ''' <summary>
        ''' Same layout as MyErreurException, prefixed ATTENTION and saying processing continues.
        ''' </summary>
        Private Class MyAttentionException : Inherits Exception
            Public Sub New()
                MyBase.New()
            End Sub
            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ATTENTION:" & ControlChars.Tab & "Option " & Op.Nom & ". Le traitement continue." & ControlChars.NewLine & "ATTENTION:" & ControlChars.Tab & message)
            End Sub
            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

#End Region
#End Region

#Region "Constructeurs"
        ''' <summary>
        ''' Same as New(True), so a parameterless card gets a timer and the default preset.
        ''' </summary>
        Public Sub New()
            Me.New(True)
        End Sub

        ''' <summary>
        ''' IsInit True starts the display timer and takes the card preset named by
        ''' CONFIG.CARTE.Fiches when it exists. False keeps the plain defaults; loading uses it.
        ''' </summary>
        Public Sub New(ByVal IsInit As Boolean)
            ' Defaults: 200 x 120 card, 64 x 64 photo with a 5 pixel margin, active.
            mTexte = New MyTexte(False)
            mSize = New Size(200, 120)
            mMargePhoto = New Point(5, 5)
            mSizePhoto = New Size(64, 64)
            IsActive = True
            If IsInit Then
                InitTimer()
                Dim Defaut As String = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.Fiches
                ' NomExist builds the preset cache on first use; Open then returns the cached
                ' card.
                If Defaut <> "" AndAlso NomExist(Defaut) Then
                    Dim F As MyFiche = Open(Defaut)
                    ' CheckPos False: the preset sets the appearance but the position stays.
                    If F IsNot Nothing Then GetProprietesFrom(F, False)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Each tick after 2000 ms hides the card through CacheInfosBulle; ShowToolTip needs this
        ''' timer to exist.
        ''' </summary>
        Public Sub InitTimer()
            mTimer = New Timer
            With mTimer
                .Interval = 2000
            End With
            AddHandler mTimer.Tick, AddressOf mTimer_Tick
        End Sub

#End Region
#Region "Méthodes d'attributions"

        ''' <summary>
        ''' With Nom set, True only when that preset exists and its content matches this card; Nom
        ''' is kept either way. With Nom empty, adopts the name of the first equal cached card, if
        ''' any. GetXML uses it to decide between a reference and full content.
        ''' </summary>
        Public Function IsNamed() As Boolean
            Dim Obj As MyFiche
            Dim B As Boolean = False
            If Nom <> "" Then
                If NomExist(Nom) Then
                    Obj = Open(Nom)
                    If Obj.Egale(Me) Then
                        B = True
                    End If
                End If
            Else
                Nom = GetName(Me)
                If Nom <> "" Then
                    B = True
                End If
            End If
            Return B
        End Function

        ''' <summary>
        ''' Linear search of the cached cards for the first one equal by Egale; returns "" when none
        ''' matches or the cache has not been built, since this function never builds it.
        ''' </summary>
        Public Shared Function GetName(ByVal B As MyFiche) As String
            Dim D As MyFiche
            Dim I As Integer
            If Not ListeObjet Is Nothing Then
                For I = 0 To ListeObjet.Count - 1
                    D = ListeObjet(I)
                    If B.Egale(D) Then
                        Return D.Nom
                    End If
                Next
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Compares content fields only; Nom, IsActive, IsFixed, mIA and mIndexPosition are
        ''' ignored, so two presets with the same look are equal and GetName returns the first. VB
        ''' string comparison treats Nothing as "", so a Nothing photo equals an empty one.
        ''' </summary>
        Public Function Egale(ByVal B As MyFiche) As Boolean

            If Text <> B.Text Then
                Return False
            End If

            If mMacroTexte <> B.mMacroTexte Then
                Return False
            End If

            If mPhoto <> B.mPhoto Then
                Return False
            End If

            If Not mTexte.Equals(B.mTexte) Then
                Return False
            End If

            If Not mMargePhoto.Equals(B.mMargePhoto) Then
                Return False
            End If

            If Not mSizePhoto.Equals(B.mSizePhoto) Then
                Return False
            End If

            If Not mPosition.Equals(mPosition) Then
                Return False
            End If

            If Not mSize.Equals(B.mSize) Then
                Return False
            End If

            If mLinkValue <> B.mLinkValue Then
                Return False
            End If

            If mLinkText <> B.mLinkText Then
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' It must stand on a Fiche element. A nonempty Nom attribute is the reference form: the
        ''' preset's appearance is copied and the other children are not read; an unknown name
        ''' leaves the card unchanged and Nom untouched.
        ''' </summary>
        Public Overloads Sub SetXML(ByVal It As XPathNodeIterator)
            Dim S As String, Nom As String
            Dim F As MyFiche
            Dim It2 As XPathNodeIterator
            Nom = It.Current.GetAttribute("Nom", "")
            If Nom <> "" Then
                F = Open(Nom)
                If F IsNot Nothing Then
                    GetProprietesFrom(F, False)
                    Me.Nom = Nom
                End If
            Else
                ' Only IsActive and Texte are optional here; the other elements are read assuming
                ' they exist.
                It2 = It.Current.Select("IsActive")
                If It2.MoveNext Then
                    IsActive = Boolean.Parse(It2.Current.Value)
                End If
                It2 = It.Current.Select("Text")
                It2.MoveNext()
                Text = It2.Current.Value
                It2 = It.Current.Select("Size")
                It2.MoveNext()
                mSize = MyXML.GetSizeFromXML(It2.Current.Value)
                It2 = It.Current.Select("MacroTexte")
                It2.MoveNext()
                mMacroTexte = It2.Current.Value
                It2 = It.Current.Select("Photo")
                It2.MoveNext()
                mPhoto = It2.Current.Value
                It2 = It.Current.Select("MargePhoto")
                It2.MoveNext()
                mMargePhoto = MyXML.GetPointFromXML(It2.Current.Value)
                It2 = It.Current.Select("SizePhoto")
                It2.MoveNext()
                mSizePhoto = MyXML.GetSizeFromXML(It2.Current.Value)
                It2 = It.Current.Select("TexteLien")
                It2.MoveNext()
                mLinkText = It2.Current.Value
                It2 = It.Current.Select("Lien")
                It2.MoveNext()
                mLinkValue = It2.Current.Value

                ' Replaces the stored text settings only when the element is present, otherwise
                ' the constructor's mTexte stays.
                It2 = It.Current.Select("Texte")
                If It2.MoveNext Then
                    mTexte.SetXMLAll(It2)
                End If
                ' The layer link resolves only when mCC was set before the call; cards made by
                ' Open or OpenPath have none, so they keep mIA Nothing.
                It2 = It.Current.Select("PathCouche")
                If It2.MoveNext Then
                    If mCC IsNot Nothing Then
                        S = It2.Current.Value
                        ' Swaps the last four characters for .msh and uppercases the rest, e.g.
                        ' "Lib.Routes.tab" becomes "LIB.ROUTES.msh", which RenvoiFichier then
                        ' resolves.
                        S = S.Substring(0, S.Length - 4).ToUpper & ".msh"
                        S = RenvoiFichier(S, ".msh", False)
                        mIA = mCC.GetIAFromPathMSH(S)
                        If mIA IsNot Nothing Then
                            ' The index is read only when the layer was found, so mIndexPosition
                            ' never points into an unrelated layer.
                            It2 = It.Current.Select("Index")
                            If It2.MoveNext Then
                                mIndexPosition = Integer.Parse(It2.Current.Value)
                            End If
                        End If
                    End If
                End If


            End If
        End Sub

        ''' <summary>
        ''' Nom is set before parsing; a reference-form element with a known preset then overwrites
        ''' it. With Root "" the path is "/Fiche", the document element; when several elements
        ''' match, each is applied in turn and the last wins.
        ''' </summary>
        Public Overloads Sub SetXML(ByVal xPathDoc As XPathDocument, ByVal Root As String, ByVal Nom As String)
            Dim It As XPathNodeIterator, xpn As XPathNavigator
            Me.Nom = Nom
            xpn = xPathDoc.CreateNavigator
            It = xpn.Select(Root & "/Fiche")
            While It.MoveNext
                Me.SetXML(It)
            End While
        End Sub

        ''' <summary>
        ''' IsHeader True writes an XML declaration and always the full form, which is what preset
        ''' files hold. VB And does not short-circuit, so IsNamed runs, and may fill Nom, even when
        ''' IsHeader is True. niveau sets the indentation depth.
        ''' </summary>
        Public Overloads Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal CheckPos As Boolean) As String

            Dim SB As New StringBuilder

            If IsHeader Then
                SB.Append("<?xml version='1.0' encoding='UTF-8'?>")
                SB.Append(ControlChars.NewLine)
                SB.Append(ControlChars.NewLine)

            End If

            ' A named card inside another document is stored as a one-line reference that SetXML
            ' resolves through Open.
            If Not IsHeader And IsNamed() Then
                SB.Append(GetXMLNamed(niveau))
            Else

                MyXML.SetBaliseOuvre(SB, niveau, "Fiche")
                MyXML.SetBalise(SB, niveau + 1, "IsActive", IsActive.ToString)
                MyXML.SetBalise(SB, niveau + 1, "Text", MyXML.GetXMLString(Text))
                MyXML.SetBalise(SB, niveau + 1, "Position", MyXML.GetXMLPoint(mPosition))
                MyXML.SetBalise(SB, niveau + 1, "Size", MyXML.GetXMLSize(mSize))
                MyXML.SetBalise(SB, niveau + 1, "MacroTexte", MyXML.GetXMLString(mMacroTexte))
                MyXML.SetBalise(SB, niveau + 1, "Photo", MyXML.GetXMLString(mPhoto))
                MyXML.SetBalise(SB, niveau + 1, "MargePhoto", MyXML.GetXMLPoint(mMargePhoto))
                MyXML.SetBalise(SB, niveau + 1, "SizePhoto", MyXML.GetXMLSize(mSizePhoto))
                MyXML.SetBalise(SB, niveau + 1, "TexteLien", MyXML.GetXMLString(mLinkText))
                MyXML.SetBalise(SB, niveau + 1, "Lien", MyXML.GetXMLString(mLinkValue))

                SB.Append(mTexte.GetXML(False, niveau + 1, False))
                ' The layer link is saved only when the layer has a table file to name.
                If mIA IsNot Nothing AndAlso mIA.TableSELRAZO IsNot Nothing Then
                    MyXML.SetBalise(SB, niveau + 1, "PathCouche", MyXML.GetXMLString(Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(mIA.TableSELRAZO.Fichier)))
                    MyXML.SetBalise(SB, niveau + 1, "Index", mIndexPosition.ToString)
                End If

                MyXML.SetBaliseFerme(SB, niveau, "Fiche")
            End If

            Return SB.ToString

        End Function

        ''' <summary>
        ''' E.g. niveau 2 and Nom "Rouge" give two tabs, &lt;Fiche Nom="Rouge"/&gt; and a newline;
        ''' SecurityElement.Escape turns &amp;, &lt;, &gt;, quotes and apostrophes into entities.
        ''' </summary>
        Private Function GetXMLNamed(ByVal niveau As Integer) As String
            Dim S As String
            Dim Tabs As String = ""
            S = ""
            For i = 1 To niveau
                Tabs &= ControlChars.Tab
            Next
            S &= Tabs & "<Fiche Nom=""" & System.Security.SecurityElement.Escape(Nom) & """/>" & ControlChars.NewLine
            Return S
        End Function

        ''' <summary>
        ''' Writes the full card to the library file for Nom, then rebuilds the cache so NomExist
        ''' and Open see it; the cache holds a freshly loaded copy, not this instance.
        ''' </summary>
        Public Sub SaveXML(ByVal Nom As String)
            Dim FS As FileStream
            Dim SW As StreamWriter
            Dim S As String
            S = RenvoiFichier("COULEURS.Fiche." & Nom, "", False)
            S &= ".xml"
            ' FileMode.Create truncates an existing preset file of the same name.
            FS = New FileStream(S, FileMode.Create)
            SW = New StreamWriter(FS)
            Try
                SW.Write(Me.GetXML(True, 0, True))
            Finally
                SW.Close()
                FS.Close()
            End Try

            ' Nom is assigned after writing; the header form never writes a reference, so the
            ' order does not change the file.
            Me.Nom = Nom
            GetListe(True)

        End Sub

        ''' <summary>
        ''' Nothing when the file is missing or SetXML fails; malformed XML is rethrown after the
        ''' stream is closed. The card is built with New(False): no timer, no default preset, no
        ''' mCC.
        ''' </summary>
        Public Shared Function OpenPath(ByVal Path As String, Nom As String) As MyFiche
            Dim FS As FileStream
            Dim XPathD As XPathDocument
            Dim MyF As New MyFiche(False)
            If File.Exists(Path) Then
                FS = New FileStream(Path, FileMode.Open)
                Try
                    XPathD = New XPathDocument(FS)
                Catch
                    FS.Close()
                    Throw
                End Try
                Try
                    MyF.SetXML(XPathD, "", Nom)
                Catch ex As Exception
                    FS.Close()
                    Return Nothing
                End Try
                FS.Close()
                Return MyF
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Lookup order: cached cards by case-insensitive name, then the embedded resource, then
        ''' the library file. The cached instance itself is returned, so changing it changes what
        ''' later Open calls return.
        ''' </summary>
        Public Shared Function Open(ByVal Nom As String) As MyFiche
            Dim F As MyFiche
            Dim S As String

            If ListeObjet Is Nothing Then
                GetListe(True)
            End If

            If Not ListeObjet Is Nothing Then
                For I = 0 To ListeObjet.Count - 1
                    If DirectCast(ListeObjet(I), MyFiche).Nom.ToUpper = Nom.ToUpper Then
                        Return DirectCast(ListeObjet(I), MyFiche)
                    End If
                Next
            End If

            ' Reached only when the name is not among the loaded cards, e.g. an embedded preset
            ' that failed to load while the cache was built; the resource is read again.
            If IsAssemblyListe(Nom) Then
                Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
                Dim RS As Stream = assembly.GetManifestResourceStream(GetAssemblyName(Nom))
                Dim F1 As MyFiche = Nothing
                If RS IsNot Nothing Then
                    Using RS
                        F1 = Open(RS, Nom)
                    End Using
                End If
                If F1 IsNot Nothing Then F1.Nom = Nom
                Return F1
            End If

            ' Also covers names missing from the cache altogether, such as a file added after
            ' GetListe ran.
            S = RenvoiFichier("COULEURS.Fiche." & Nom, "", False)
            S &= ".xml"
            F = OpenPath(S, Nom)

            If F IsNot Nothing Then
                F.Nom = Nom
                Return F
            End If

            Return Nothing

        End Function

        ''' <summary>
        ''' Parse errors propagate, SetXML errors give Nothing; the stream is left open for the
        ''' caller, which Open(Nom) closes with Using.
        ''' </summary>
        Public Shared Function Open(ByVal IOStream As Stream, ByVal Nom As String) As MyFiche
            Dim XPathD As XPathDocument
            Dim F As MyFiche
            XPathD = New XPathDocument(IOStream)
            F = New MyFiche(False)

            Try
                F.SetXML(XPathD, "", Nom)
            Catch ex As Exception
                Return Nothing
            End Try

            Return F
        End Function


        ''' <summary>
        ''' Case-insensitive match against the cached names, which include presets whose file failed
        ''' to load.
        ''' </summary>
        Public Shared Function NomExist(ByVal Nom As String) As Boolean
            Dim T As List(Of String)
            T = GetListe(False)
            For I = 0 To T.Count - 1
                If Nom.ToUpper = T(I).ToUpper Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Scans the library directory now instead of using the cache, and also requires the file
        ''' to load. E.g. "Fiche.Rouge.xml" loses its extension at the last dot and its
        ''' six-character prefix, leaving "Rouge".
        ''' </summary>
        Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
            Dim DI As DirectoryInfo
            Dim FI As FileInfo()
            Dim Fic As String
            Dim F As MyFiche
            Dim S As String
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") Then
                If Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Item("COULEURS")) Then
                    DI = New DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Item("COULEURS"))
                    FI = DI.GetFiles("*.xml")
                    If FI.Length > 0 Then
                        For Each F1 In FI
                            Fic = F1.Name.Substring(0, F1.Name.LastIndexOf("."))
                            If Fic.ToUpper.StartsWith("FICHE.") Then
                                Fic = Fic.Substring(6)
                                If Fic.ToUpper = Nom.ToUpper Then
                                    S = RenvoiFichier("COULEURS.Fiche." & Nom, "", False)
                                    S &= ".xml"
                                    F = OpenPath(S, Nom)
                                    If F IsNot Nothing Then
                                        Return True
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Checks the resources directly, without the cache: the last four characters (".xml") are
        ''' dropped and the rest compared with the assembly name plus ".FICHE." plus the name, e.g.
        ''' "A.Fiche.Rouge.xml" matches "rouge" for an assembly named "A".
        ''' </summary>
        Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
            Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim FicListe() As String = assembly.GetManifestResourceNames
            Dim Etendue As String
            Dim Ini As String
            For Each Fic In FicListe
                Etendue = Fic.Remove(Fic.Length - 4, 4)
                Ini = assembly.GetName.Name
                If Etendue.ToUpper = (Ini.ToUpper & ".FICHE." & Nom.ToUpper) And Fic.ToUpper.EndsWith(".XML") Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Reads the embedded flag at the same index as the matching cached name.
        ''' </summary>
        Private Shared Function IsAssemblyListe(ByVal Nom As String) As Boolean
            Dim T As List(Of String)
            T = GetListe(False)
            For I = 0 To T.Count - 1
                If Nom.ToUpper = T(I).ToUpper Then
                    Return ListeAssembly(I)
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Builds the resource name from the name's spelling in Liste, not the caller's, so a
        ''' lookup by "ROUGE" still asks for "Selrazo.Carte.Fiche.Rouge.xml". Returns "" for library
        ''' presets and unknown names.
        ''' </summary>
        Public Shared Function GetAssemblyName(ByVal Nom As String) As String
            Dim I As Integer
            Dim T As List(Of String)
            T = GetListe(False)
            For I = 0 To T.Count - 1
                If ListeAssembly(I) Then
                    If Nom.ToUpper = T(I).ToUpper Then
                        Return "Selrazo.Carte.Fiche." & T(I) & ".xml"
                    End If
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' The card presets: those embedded as Selrazo.Carte.Fiche.NAME.xml, then the files
        ''' Fiche.NAME.xml of the COULEURS library. Each gets a preview showing its name.
        ''' </summary>
        Public Shared Function GetListe(ByVal Reinit As Boolean) As List(Of String)
            ' Rebuilds everything on Reinit or first use, and returns a copy so callers cannot
            ' alter the cache.
            If Reinit Or Liste Is Nothing Then
                Liste = New List(Of String)
                ListeAssembly = New MyBooleanArray
                ListeObjet = New ArrayList
                ImageListeImages = New List(Of Bitmap)
                Const Prefixe As String = "Selrazo.Carte.Fiche."
                For Each R As String In System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceNames
                    ' E.g. "Selrazo.Carte.Fiche.Rouge.xml" is 29 characters; the 20-character
                    ' prefix and the 4-character extension go, leaving Substring(20, 5) = "Rouge".
                    If R.StartsWith(Prefixe, StringComparison.OrdinalIgnoreCase) And R.ToUpper.EndsWith(".XML") Then
                        Liste.Add(R.Substring(Prefixe.Length, R.Length - Prefixe.Length - 4))
                        ListeAssembly.Add(True)
                    End If
                Next
                If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
                    For Each FI As FileInfo In New DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("COULEURS")).GetFiles("*.xml")
                        If FI.Name.ToUpper.StartsWith("FICHE.") Then
                            ' E.g. "Fiche.Bleu.xml": the last dot is at 10, so Substring(6, 4) =
                            ' "Bleu".
                            Dim N As String = FI.Name.Substring(6, FI.Name.LastIndexOf(".") - 6)
                            ' Contains is case-sensitive, so a library file differing only in case
                            ' from an embedded name is listed as a second entry.
                            If Not Liste.Contains(N) Then
                                Liste.Add(N)
                                ListeAssembly.Add(False)
                            End If
                        End If
                    Next
                End If
                ' Every name gets a preview even if its card fails to load, which keeps Liste and
                ' ImageListeImages aligned.
                For I As Integer = 0 To Liste.Count - 1
                    Dim F As MyFiche
                    If ListeAssembly(I) Then
                        F = Open(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Prefixe & Liste(I) & ".xml"), Liste(I))
                    Else
                        F = OpenPath(RenvoiFichier("COULEURS.Fiche." & Liste(I), "", False) & ".xml", Liste(I))
                    End If
                    If F IsNot Nothing Then
                        F.Nom = Liste(I)
                        ListeObjet.Add(F)
                    End If
                    ' 200 x 32 preview: gray frame and the name at (4, 8) in the default system
                    ' font.
                    Dim Image As New Bitmap(200, 32)
                    Using G As Graphics = Graphics.FromImage(Image)
                        G.DrawRectangle(Pens.Gray, 0, 0, 199, 31)
                        G.DrawString(Liste(I), SystemFonts.DefaultFont, Brushes.Black, 4, 8)
                    End Using
                    ImageListeImages.Add(Image)
                Next
            End If
            Return New List(Of String)(Liste)
        End Function

        ''' <summary>
        ''' Returns clones the caller owns and may dispose; the cache must already exist, since the
        ''' shared list is only created by GetListe.
        ''' </summary>
        Public Shared Function GetListeImages() As List(Of Bitmap)
            Dim TB As List(Of Bitmap)
            Dim I As Integer
            TB = New List(Of Bitmap)
            For I = 0 To ImageListeImages.Count - 1
                TB.Add(DirectCast(ImageListeImages(I).Clone, Bitmap))
            Next
            Return TB
        End Function
#End Region
        ''' <summary>
        ''' PROC FICHE: builds the card preset NOM and saves it in the COULEURS library. OUVRE Nom =
        ''' starts from an existing preset; TITRE, TEXTE (text and its font), PHOTO, TEXTELIEN,
        ''' LIEN and TAILLE Width = Height = set the card; REPLACE allows overwriting a user preset.
        ''' </summary>
        Public Sub SetProcOptions(ByVal P As MyProc)
            Dim time1 As DateTime = Now
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Début de la Proc FICHE, " & time1.ToLongDateString & " " & time1.ToLongTimeString)
            onInfoLog("")
            Dim Nom As String = P.Item("NOM").GetString("")
            If Nom = "" Then Throw New MyErreurException("Vous devez définir un nom avec l'option NOM pour créer une fiche prédéfinie")
            ' Without REPLACE an existing embedded name gets the "exists" message; with REPLACE it
            ' reaches the embedded check.
            If Not P.Item("REPLACE").IsInit AndAlso NomExist(Nom) Then
                Throw New MyErreurException("La fiche prédéfinie " & Nom & " existe déjà. Utilisez l'option REPLACE pour la remplacer.")
            ElseIf IsAssembly(Nom) Then
                Throw New MyErreurException("La fiche prédéfinie " & Nom & " est interne à Cynorel et ne peut pas être modifiée.")
            End If
            If P.Item("OUVRE").IsInit Then
                Dim F As MyFiche = Open(P.Item("OUVRE").Args("NOM").GetString(""))
                If F Is Nothing Then
                    onInfoLog("ATTENTION:" & vbTab & "La fiche prédéfinie " & P.Item("OUVRE").Args("NOM").GetString("") & " n'existe pas.")
                Else
                    GetProprietesFrom(F, True)
                End If
            End If
            If P.Item("TITRE").IsInit Then Text = P.Item("TITRE").GetString("")
            If P.Item("TEXTE").IsInit Then
                ' mMacroTexte must follow the new text because Draw rebuilds mTexte.Texte from
                ' mMacroTexte.
                mTexte = MyTexte.GetTexteFromOption(P.Item("TEXTE"), "", mTexte)
                mMacroTexte = mTexte.MacroTexte
            End If
            If P.Item("PHOTO").IsInit Then mPhoto = P.Item("PHOTO").GetString("")
            If P.Item("TEXTELIEN").IsInit Then mLinkText = P.Item("TEXTELIEN").GetString("")
            If P.Item("LIEN").IsInit Then mLinkValue = P.Item("LIEN").GetString("")
            ' A missing WIDTH or HEIGHT keeps the current value of that side.
            If P.Item("TAILLE").IsInit Then mSize = New Size(P.Item("TAILLE").Args("WIDTH").GetInteger(mSize.Width), P.Item("TAILLE").Args("HEIGHT").GetInteger(mSize.Height))
            SaveXML(Nom)
            onInfoLog("NOTE:" & vbTab & "Fiche prédéfinie " & Nom & " enregistrée.")
            onInfoLog("NOTE:" & vbTab & "Fin de la Proc FICHE, le traitement a pris : " & Config.Fonctions.FormatIntervalTemps(Now.Subtract(time1)))
        End Sub

#Region "Evènements"
        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent InfoLog(Info)
        End Sub

        ''' <summary>
        ''' When the mouse is neither on the card nor its bar, the card detaches its mouse handlers,
        ''' releases mCC.onFiche if it is a list card and asks for a refresh; otherwise it makes
        ''' sure the handlers are attached.
        ''' </summary>
        Private Sub SetHover(ByVal x As Integer, ByVal y As Integer)
            Dim Mustredraw As Boolean
            x -= mPosition.X
            y -= mPosition.Y
            Mustredraw = False
            If Not mIsOnBarre And Not mIsOn Then
                If mCC IsNot Nothing Then
                    RemoveHandlers()
                    If IsInListe Then
                        mCC.onFiche = Nothing
                    End If
                    mCC.RefreshBarres()
                End If
            Else
                If mCC IsNot Nothing Then
                    SetHandlers()
                    If Mustredraw Then
                        mCC.RefreshBarres()
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Tests the card body only, without the title bar.
        ''' </summary>
        Private Function IsOnBarre(ByVal x As Integer, ByVal y As Integer) As Boolean
            Dim R As New Rectangle(mPosition.X, mPosition.Y, mSize.Width, mSize.Height)
            Return R.Contains(x, y)
        End Function

        ''' <summary>
        ''' The 15-pixel strip directly above the body, where a drag can start.
        ''' </summary>
        Private Function IsOnBarrePourDeplacement(ByVal x As Integer, ByVal y As Integer) As Boolean
            '15 = HC

            Dim R As New Rectangle(mPosition.X, mPosition.Y - 15, mSize.Width, 15)
            Return R.Contains(x, y)

        End Function

        ''' <summary>
        ''' 12 x 12 box at the right of the bar; e.g. position (100, 50), width 200 gives x 286 to
        ''' 297, y 36 to 47.
        ''' </summary>
        Private Function IsOnCroix(ByVal x As Integer, ByVal y As Integer) As Boolean
            Dim R As New Rectangle(mPosition.X + mSize.Width - 14, mPosition.Y - 14, 12, 12)
            Return R.Contains(x, y)
        End Function

        ''' <summary>
        ''' Same box 14 pixels further left: x 272 to 283 in that example.
        ''' </summary>
        Private Function IsOnEpin(ByVal x As Integer, ByVal y As Integer) As Boolean
            Dim R As New Rectangle(mPosition.X + mSize.Width - 28, mPosition.Y - 14, 12, 12)
            Return R.Contains(x, y)
        End Function

        ''' <summary>
        ''' Body plus bar, but only for an active card that is shown or in a list;
        ''' Rectangle.Contains excludes the right and bottom edges.
        ''' </summary>
        Public Function IsOnToolBar(ByVal x As Integer, ByVal y As Integer) As Boolean
            Dim R As Rectangle
            If IsActive = True And (IsAffiche = True Or IsInListe = True) Then
                R = New Rectangle(mPosition.X, mPosition.Y - 15, mSize.Width, mSize.Height + 15)
                Return R.Contains(x, y)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Every item uses one handler that tells them apart by position; the separator takes index
        ''' 3, so the handler acts on 0, 1, 2, 4 and 5.
        ''' </summary>
        Public Sub ContexteMenu()
            Dim But As EventHandler
            Dim strip As ContextMenuStrip
            But = New EventHandler(AddressOf Me.MenuProprietes_Click)
            strip = New ContextMenuStrip()
            strip.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Fiche.1"), But, Keys.None))
            strip.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Fiche.2"), But, Keys.None))
            strip.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Fiche.3"), But, Keys.None))
            strip.Items.Add(New ToolStripSeparator())
            strip.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Fiche.4"), But, Keys.None))
            strip.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Fiche.5"), But, Keys.None))
            mCC.P_ContextMenu = strip

        End Sub

        ''' <summary>
        ''' Case 0 edits this card, 1 edits mCC.mCarte.onFiche for a list card, 2 copies this card's
        ''' appearance (not position) onto every card of mFiches and repaints, 4 and 5 switch
        ''' onFiche on and off.
        ''' </summary>
        Public Sub MenuProprietes_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim O As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
            Dim I As Integer
            I = O.GetCurrentParent.Items.IndexOf(O)
            Select Case I
                Case 0
                    SetProprietes()
                Case 1
                    If IsInListe Then
                        mCC.mCarte.onFiche.SetProprietes()
                    Else
                        Me.SetProprietes()
                    End If
                Case 2
                    If mCC IsNot Nothing Then
                        For I = 0 To mCC.mCarte.mFiches.Count - 1
                            mCC.mCarte.mFiches.Item(I).GetProprietesFrom(Me, False)
                        Next
                        mCC.mCarte.RedrawFiches()
                        mCC.mCarte.RedrawBMPFinal()
                        mCC.mCarte.Invalidate()
                    End If
                Case 4
                    mCC.mCarte.onFiche.IsActive = True
                Case 5
                    mCC.mCarte.onFiche.IsActive = False
            End Select
        End Sub

        ''' <summary>
        ''' The dialog edits its own card; on OK everything including position is copied back, and
        ''' onFiche takes the new IsActive.
        ''' </summary>
        Public Sub SetProprietes()
            Dim FF As Formes.Proprietes.MyFiche
            FF = New Formes.Proprietes.MyFiche(Me)
            If FF.ShowDialog = DialogResult.OK Then
                GetProprietesFrom(FF.mFiche, True)

                If mCC IsNot Nothing Then
                    mCC.mCarte.onFiche.IsActive = FF.mFiche.IsActive
                End If
                If IsInListe Then
                    RaiseEvent Redraw()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Left button only, using the hover flags from the last move: the close cross wins over
        ''' the pin, then the link, then the end of a drag.
        ''' </summary>
        Private Sub onMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            Dim S As String

            If e.Button <> MouseButtons.Left Then
                Exit Sub
            End If
            If mIsOnCroix Then
                If IsInListe Then
                    RaiseEvent RemoveFiche(Me, True)
                Else
                    Me.IsAffiche = False
                    RemoveHandlers()
                    mCC.RefreshBarres()
                End If
            ElseIf mIsOnEpingle Then
                RaiseEvent Epingle(Me, True)
                IsAffiche = False

            ElseIf IsOnLink(e.X, e.Y) Then
                If mLinkValue = "" Then mLinkValue = mLinkText
                S = mTexte.GetTexte(mLinkValue)
                ' The expanded value goes to Process.Start, which opens it with the shell.
                System.Diagnostics.Process.Start(S)
            ElseIf Mode = ModeDeplacement.Barre Then
                If IsInListe Then
                    RaiseEvent Redraw()
                End If
            End If
            ' Any left release ends a drag, whichever branch ran.
            Mode = ModeDeplacement.Aucun
        End Sub

        ''' <summary>
        ''' Follows the mouse over the card: the hover flags, the bar drag, and the end of the
        ''' hover through SetHover.
        ''' </summary>
        Private Sub onMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
            ' E.g. mPoint (10, 10) and a move to (15, 12) offset the card by (5, 2); Offset
            ' changes the field in place.
            If Mode = ModeDeplacement.Barre Then
                mPosition.Offset(e.X - mPoint.X, e.Y - mPoint.Y)
                mPoint = e.Location
                mCC.RefreshBarres()
                Exit Sub
            End If
            ' These flags drive the drawing, SetHover and the next mouse up.
            mIsOnBarre = IsOnBarrePourDeplacement(e.X, e.Y) Or IsOnBarre(e.X, e.Y)
            mIsOn = IsOnToolBar(e.X, e.Y)
            mIsOnCroix = IsOnCroix(e.X, e.Y)
            mIsOnEpingle = IsOnEpin(e.X, e.Y)
            mIsOnLink = IsOnLink(e.X, e.Y)
            SetHover(e.X, e.Y)
            mCC.RefreshBarres()
        End Sub

        ''' <summary>
        ''' A drag starts only from the bar away from its two buttons; a right click on the card
        ''' installs its context menu on mCC.
        ''' </summary>
        Private Sub onMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            If e.Button = MouseButtons.Left And IsOnBarrePourDeplacement(e.X, e.Y) And Not mIsOnCroix And Not mIsOnEpingle Then
                Mode = ModeDeplacement.Barre
                mPoint = e.Location
            ElseIf e.Button = MouseButtons.Right And mIsOn Then
                ContexteMenu()
            End If
        End Sub

        ''' <summary>
        ''' The card follows the mouse on the map picture while it is hovered; IsHandle keeps the
        ''' handlers from being attached twice.
        ''' </summary>
        Public Sub SetHandlers()
            ' Handlers are attached only when hovering begins and removed by SetHover, so an idle
            ' card does not receive mouse events.
            If IsHandle Or mCC Is Nothing Then Exit Sub
            AddHandler mCC.P.MouseMove, AddressOf onMouseMove
            AddHandler mCC.P.MouseDown, AddressOf onMouseDown
            AddHandler mCC.P.MouseUp, AddressOf onMouseUp
            AddHandler mCC.P.MouseLeave, AddressOf onMouseLeave
            IsHandle = True
        End Sub

        ''' <summary>
        ''' AddressOf gives equal delegates, so these removals match the handlers SetHandlers
        ''' attached.
        ''' </summary>
        Public Sub RemoveHandlers()
            If Not IsHandle Or mCC Is Nothing Then Exit Sub
            RemoveHandler mCC.P.MouseMove, AddressOf onMouseMove
            RemoveHandler mCC.P.MouseDown, AddressOf onMouseDown
            RemoveHandler mCC.P.MouseUp, AddressOf onMouseUp
            RemoveHandler mCC.P.MouseLeave, AddressOf onMouseLeave
            IsHandle = False
        End Sub

        ''' <summary>
        ''' Ignored during a drag so a fast move past the picture's edge keeps the handlers;
        ''' otherwise the hover flags of the last move decide.
        ''' </summary>
        Private Sub onMouseLeave(ByVal sender As Object, ByVal e As EventArgs)
            If Mode = ModeDeplacement.Barre Then Exit Sub
            SetHover(0, 0)

        End Sub

#End Region
        ''' <summary>
        ''' A running countdown is not restarted, so the card hides 2000 ms after the first call.
        ''' </summary>
        Public Sub ShowToolTip()
            If IsAffiche = True And IsActive = True Then
                If Not IsTimerOK Then
                    IsTimerOK = True
                    mTimer.Start()
                    mTimer.Enabled = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' The repaint lets DrawTemp, now seeing IsTimerOK False, leave the card out unless
        ''' IsFixed.
        ''' </summary>
        Public Sub CacheInfosBulle()
            IsTimerOK = False
            If Not mCC Is Nothing Then
                mCC.P.Invalidate()
            End If
            mTimer.Stop()
        End Sub

        ''' <summary>
        ''' Disabled at once, so each ShowToolTip yields a single tick.
        ''' </summary>
        Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
            mTimer.Enabled = False
            CacheInfosBulle()
        End Sub

#Region "GETTERS LINK"
        Private Function HasLink() As Boolean
            If Me.mLinkText <> "" Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Measures the expanded link in an underlined font with the family and size of mTexte.F,
        ''' as Draw paints it, so RLink matches the drawn text.
        ''' </summary>
        Private Function GetLinkSize(ByVal g As Graphics) As SizeF
            Using AF As New Font(Me.mTexte.F.FontFamily, Me.mTexte.F.Size, FontStyle.Underline)
                Return g.MeasureString(Me.mTexte.GetTexte(Me.mLinkText), AF)
            End Using
        End Function
        ''' <summary>
        ''' Converts to card-relative coordinates because RLink is stored that way; before the first
        ''' Draw RLink is empty and nothing matches.
        ''' </summary>
        Private Function IsOnLink(ByVal x As Integer, ByVal y As Integer) As Boolean

            Dim lx As Integer = x - Me.mPosition.X
            Dim ly As Integer = y - Me.mPosition.Y

            If HasLink() Then
                If RLink.Contains(lx, ly) Then
                    Return True
                End If
            End If
            Return False
        End Function
#End Region

        ''' <summary>
        ''' The timed or fixed view is drawn without its title bar.
        ''' </summary>
        Public Sub DrawTemp(ByVal g As Graphics)

            If Me.IsAffiche = True And (Me.IsTimerOK Or Me.IsFixed) Then

                Draw(g, False)

            End If
        End Sub

        ''' <summary>
        ''' And binds tighter than Or, so this is mIsOnBarre Or (mIsOn And Not IsInListe); a list
        ''' card gets an outline only with mIsOnBarre, which extends it over the bar.
        ''' </summary>
        Private Sub DrawBorder(ByVal g As Graphics, ByVal R As Rectangle)
            If mIsOnBarre Or mIsOn And Not IsInListe Then
                Dim p As New Pen(SystemColors.ControlDark)
                If mIsOnBarre Then
                    Dim RU As New Rectangle(R.X, R.Y - 15, R.Width, 15 + R.Height)
                    g.DrawRectangle(p, RU)
                Else
                    g.DrawRectangle(p, R)
                End If
                p.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Draws an X spanning 60% of the box around its centre, e.g. -3.6 to 3.6 for a 12-pixel
        ''' box; Save and Restore keep the translation from leaking.
        ''' </summary>
        Private Sub DrawCroix(ByVal g As Graphics, ByVal R As RectangleF)
            Dim EtatG As Drawing2D.GraphicsState
            EtatG = g.Save()
            g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)
            Dim PenCroix As New Pen(SystemColors.ActiveCaptionText, 2)

            PenCroix.StartCap = Drawing2D.LineCap.Round
            PenCroix.EndCap = Drawing2D.LineCap.Round
            g.DrawLine(PenCroix, CSng(-0.3 * R.Width), CSng(-0.3 * R.Height), CSng(0.3 * R.Width), CSng(0.3 * R.Height))
            g.DrawLine(PenCroix, CSng(-0.3 * R.Width), CSng(0.3 * R.Height), CSng(0.3 * R.Width), CSng(-0.3 * R.Height))
            PenCroix.Dispose()

            g.Restore(EtatG)
        End Sub

        ''' <summary>
        ''' When hovered, a bevel frame (caption-text top and left, black bottom and right) is drawn
        ''' before the cross.
        ''' </summary>
        Private Sub DrawOnCroix(ByVal g As Graphics, ByVal R As RectangleF)
            If mIsOnCroix Then
                Dim EtatG As Drawing2D.GraphicsState
                EtatG = g.Save()
                g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)
                Dim PenBlanc As New Pen(SystemColors.ActiveCaptionText, 2)
                Dim PenNoir As New Pen(Color.Black, 2)

                PenBlanc.StartCap = Drawing2D.LineCap.Round
                PenBlanc.EndCap = Drawing2D.LineCap.Round

                g.DrawLine(PenBlanc, -R.Width / 2, -R.Height / 2, R.Width / 2, -R.Height / 2)
                g.DrawLine(PenBlanc, -R.Width / 2, -R.Height / 2, -R.Width / 2, R.Height / 2)
                g.DrawLine(PenNoir, R.Width / 2, -R.Height / 2, R.Width / 2, R.Height / 2)
                g.DrawLine(PenNoir, -R.Width / 2, R.Height / 2, R.Width / 2, R.Height / 2)
                PenBlanc.Dispose()
                PenNoir.Dispose()
                g.Restore(EtatG)
                DrawCroix(g, R)
            Else
                DrawCroix(g, R)
            End If
        End Sub

        ''' <summary>
        ''' Drawn only when both hover flags hold; the button boxes match IsOnCroix and IsOnEpin,
        ''' and list cards get no pin.
        ''' </summary>
        Private Sub DrawBarre(ByVal g As Graphics)
            If mIsOnBarre And mIsOn Then
                Dim C1 As Color = SystemColors.ActiveCaption, C2 As Color = SystemColors.Desktop
                Dim RBarre As RectangleF
                Dim RC As RectangleF
                Dim RE As RectangleF
                Dim BL As Drawing2D.LinearGradientBrush
                Dim BS As SolidBrush
                RBarre = New RectangleF(mPosition.X, mPosition.Y - 15, mSize.Width, 15)
                RC = New RectangleF(mPosition.X + mSize.Width - 14, mPosition.Y - 14, 12, 12)
                RE = New RectangleF(mPosition.X + mSize.Width - 28, mPosition.Y - 14, 12, 12)
                BL = New Drawing2D.LinearGradientBrush(RBarre, C1, C2, Drawing2D.LinearGradientMode.Horizontal)
                g.FillRectangle(BL, RBarre)
                BL.Dispose()

                BS = New SolidBrush(SystemColors.ActiveCaptionText)

                Dim LTexte As String = mTexte.GetTexte(Text)
                g.DrawString(LTexte, mCC.P_Font, BS, mPosition.X, mPosition.Y - 15)
                BS.Dispose()
                DrawOnCroix(g, RC)
                If Not IsInListe Then
                    DrawOnEpingle(g, RE)
                End If

            End If
        End Sub

        ''' <summary>
        ''' Pin icon: a circle in the upper part and a stem below; framed while hovered.
        ''' </summary>
        Private Sub DrawOnEpingle(ByVal g As Graphics, ByVal R As RectangleF)
            If mIsOnEpingle Then
                g.DrawRectangle(SystemPens.ActiveCaptionText, R.X, R.Y, R.Width, R.Height)
            End If
            Using PenEpingle As New Pen(SystemColors.ActiveCaptionText, 2)
                g.DrawEllipse(PenEpingle, R.X + R.Width * 0.3F, R.Y + R.Height * 0.15F, R.Width * 0.4F, R.Height * 0.4F)
                g.DrawLine(PenEpingle, R.X + R.Width / 2, R.Y + R.Height * 0.55F, R.X + R.Width / 2, R.Y + R.Height * 0.9F)
            End Using
        End Sub

        ''' <summary>
        ''' The card: its background, the photo at mMargePhoto, the text beside it, the underlined
        ''' link at the bottom (RLink, relative to the card), the origin line and the border. With
        ''' IsBarre the title bar is drawn too.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal IsBarre As Boolean)
            ' Layout example: position (100, 50), size 200 x 120, margin (5, 5), photo 64 x 64,
            ' link 15 high: photo at (105, 55), text from x 174 in a 121 x 95 box, RLink at (74,
            ' 100) relative to the card.
            If mTexte Is Nothing Then Exit Sub
            Dim R As New Rectangle(mPosition, mSize)
            mTexte.Back.Interieur.DrawRectangle(g, R)
            mTexte.Back.Bord.DrawRectangle(g, R)
            Dim XTexte As Integer = R.X + mMargePhoto.X
            Dim Photo As String = mTexte.GetTexte(mPhoto)
            If Photo <> "" AndAlso File.Exists(Photo) Then
                ' Built once on the first draw that finds the file, then reused.
                If mVignette Is Nothing Then mVignette = New Bitmap(Image.FromFile(Photo), mSizePhoto)
                g.DrawImage(mVignette, R.X + mMargePhoto.X, R.Y + mMargePhoto.Y)
                XTexte += mSizePhoto.Width + mMargePhoto.X
            End If
            Dim Hlien As Integer = 0
            If HasLink() Then
                Dim SL As SizeF = GetLinkSize(g)
                Hlien = CInt(SL.Height)
                RLink = New Rectangle(XTexte - R.X, mSize.Height - Hlien - mMargePhoto.Y, CInt(SL.Width), Hlien)
                Using AF As New Font(mTexte.F.FontFamily, mTexte.F.Size, FontStyle.Underline)
                    g.DrawString(mTexte.GetTexte(mLinkText), AF, Brushes.Blue, RLink.X + R.X, RLink.Y + R.Y)
                End Using
            End If
            ' Expanded on every paint, so macro values in the text stay current.
            mTexte.Texte = mTexte.GetTexte(mMacroTexte)
            mTexte.DrawTexte(g, New Rectangle(XTexte, R.Y + mMargePhoto.Y, R.Right - XTexte - mMargePhoto.X, R.Height - 2 * mMargePhoto.Y - Hlien))
            DrawLigneOrigine(g, R)
            DrawBorder(g, R)
            If IsBarre Then DrawBarre(g)
        End Sub

        ''' <summary>
        ''' With a layer, the origin is recomputed from the item position and mapped by
        ''' GetPTPBoxFromReelCoordonnees. The line starts at the nearest point of the card's edge;
        ''' an origin inside the card draws nothing. E.g. card (100, 50, 200, 120): origin (50, 80)
        ''' gives (100, 80), origin (350, 20) gives corner (300, 50).
        ''' </summary>
        Private Sub DrawLigneOrigine(ByVal g As Graphics, ByVal R As Rectangle)

            If mOriginePosition Is Nothing Then Exit Sub
            If mIsOnBarre Or mIsOn Or IsInListe Then
                If mIA IsNot Nothing Then

                    mOriginePosition = mIA.GetPosition(mIndexPosition)
                    mOriginePosition = New MyTriPoint(mCC.mCarte.GetPTPBoxFromReelCoordonnees(mOriginePosition))
                End If

                Dim Trace As Boolean = True
                Dim P As New PointF
                If mOriginePosition.X < R.X Then
                    If mOriginePosition.Y < R.Y Then
                        P = New PointF(R.X, R.Y)
                    ElseIf mOriginePosition.Y < R.Bottom Then
                        P = New PointF(R.X, mOriginePosition.Y)
                    Else : P = New PointF(R.X, R.Y + R.Height)
                    End If
                ElseIf mOriginePosition.X < R.X + R.Width Then
                    If mOriginePosition.Y < R.Y Then
                        P = New PointF(mOriginePosition.X, R.Y)
                    ElseIf mOriginePosition.Y < R.Bottom Then
                        Trace = False
                    Else : P = New PointF(mOriginePosition.X, R.Y + R.Height)
                    End If
                Else
                    If mOriginePosition.Y < R.Y Then
                        P = New PointF(R.X + R.Width, R.Y)
                    ElseIf mOriginePosition.Y < R.Bottom Then
                        P = New PointF(R.X + R.Width, mOriginePosition.Y)
                    Else : P = New PointF(R.X + R.Width, R.Y + R.Height)
                    End If
                End If
                If Trace Then
                    mTexte.Fleche.Draw(g, P, mOriginePosition.ToPointF)
                End If
            End If
        End Sub


#Region "MODIFICATEURS"

        ''' <summary>
        ''' Copies the appearance, cloning mTexte; position only with CheckPos. Nom, IsFixed,
        ''' IsAffiche, mIA, mIndexPosition, mOriginePosition and mCC stay as they were.
        ''' </summary>
        Public Sub GetProprietesFrom(ByVal Bulle As MyFiche, ByVal CheckPos As Boolean)
            IsActive = Bulle.IsActive
            Text = Bulle.Text
            mMacroTexte = Bulle.mMacroTexte

            mTexte = DirectCast(Bulle.mTexte.Clone, MyTexte)
            mPhoto = Bulle.mPhoto
            mMargePhoto = Bulle.mMargePhoto
            mSizePhoto = Bulle.mSizePhoto
            If CheckPos Then mPosition = Bulle.mPosition
            mSize = Bulle.mSize
            mLinkValue = Bulle.mLinkValue
            mLinkText = Bulle.mLinkText


            If mVignette IsNot Nothing Then
                mVignette.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Built with New(), so the copy has its own timer; it also keeps the name, display flags,
        ''' layer link and mCC, but not IsInListe, handlers, timer state or the cached photo.
        ''' </summary>
        Public Overloads Function Clone() As Object Implements System.ICloneable.Clone
            Dim F As New MyFiche
            F.Nom = Nom
            F.Text = Text
            F.mMacroTexte = mMacroTexte
            F.IsActive = IsActive
            F.IsFixed = IsFixed
            F.IsAffiche = IsAffiche
            F.mTexte = DirectCast(mTexte.Clone, MyTexte)
            F.mPhoto = mPhoto
            F.mMargePhoto = mMargePhoto
            F.mSizePhoto = mSizePhoto

            F.mPosition = mPosition
            F.mSize = mSize
            If Not mOriginePosition Is Nothing Then
                F.mOriginePosition = DirectCast(mOriginePosition.Clone, MyTriPoint)
            End If
            F.mLinkValue = mLinkValue
            F.mLinkText = mLinkText
            F.mIA = mIA
            F.mIndexPosition = mIndexPosition
            F.mCC = mCC

            Return F

        End Function
#End Region

        ''' <summary>
        ''' Detaches the timer and mouse handlers before disposing so no event reaches the disposed
        ''' card.
        ''' </summary>
        Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
            RemoveHandler mTimer.Tick, AddressOf mTimer_Tick
            RemoveHandlers()
            mTimer.Dispose()
            If mVignette IsNot Nothing Then
                mVignette.Dispose()
                mVignette = Nothing
            End If
        End Sub
    End Class
End Namespace
