' Draws one block of styled text onto a map or layout, and keeps a shared catalogue of named text
' styles. The style is a font plus a background that supplies the fill brush and an optional
' border. Styles come from XML resources embedded in the assembly and from user XML files in the
' directory configured under COULEURS. GetListe builds a sorted name list with parallel shared
' lists of origin flags, cached objects and preview bitmaps; Open, NomExist, IsNamed and GetName
' all read from them. Drawing centres the text on a point and switches to per-character drawing
' when the text holds <b> tags, while F passes through the CONFIG.CARTE export and drawing fonts.
' SetProcOptions turns a parsed option set into a saved named style, and WriteBytes/GetFromBytes
' keep a fixed binary layout.
#Region "Imports"
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Collections.Generic

Imports System.Reflection
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO
Imports System.Text
Imports Selrazo.Utilities.Formes
Imports Selrazo.Utilities.Titres
Imports Selrazo.Config.Formats.MSH
Imports Selrazo.Config
Imports Selrazo.Config.Index
Imports Selrazo.Config.Déclarations

#End Region

Namespace Dessin

    ''' <summary>
    ''' Texte est une classe permettant de dessiner des textes sur une carte ou dans une mise en page
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class MyTexteSimple
        Implements ICloneable
        Implements ITexte
        ' fonctions publiques
        Public Nom As String = "" ' nom de l'objet
        ''' <summary>
        ''' Raw text as given by the options. GetTexteFromOption stores a VAR option here as "&amp;"
        ''' plus the lowercased value and turns each "\|" into a line break; Draw(g, x, y) copies it
        ''' into Texte through GetTexte.
        ''' </summary>
        Public mMacroTexte As String = "" ' Texte brut pour traitement est une Macro
        ''' <summary>
        ''' Text actually drawn. Each Draw overload, DrawLegende and DrawCellule overwrite it, and
        ''' GetSize, the tag handling and WriteBytes all read it.
        ''' </summary>
        Public Texte As String = ""
        ''' <summary>
        ''' Supplies the fill brush (Interieur) and optional outline (Bord). GetProprietesFrom,
        ''' SetStyle and Clone replace it with a clone, so two instances do not end up holding the
        ''' same background object.
        ''' </summary>
        Public BackTexte As New MyBackground("Black")
        ''' <summary>
        ''' Current font. Drawing swaps it for the CONFIG.CARTE export font and back, and
        ''' ChangeRapportObjects replaces it with a scaled copy.
        ''' </summary>
        Public F As New Font("Arial", 8, FontStyle.Regular)

        ' Start proprietes du texte
        Private mSize As SizeF = New SizeF ' dimensions du texte
        ''' <summary>
        ''' Screen bounds of the last Draw(g, Texte, x, y), used by IsOnTexte for hit testing; empty
        ''' until the first draw.
        ''' </summary>
        Private mRect As Rectangle = New Rectangle ' Rectangle du texte
        ' End proprietes du texte

        Public Shared Liste As List(Of String)
        ''' <summary>
        ''' Preview bitmaps, one per entry of Liste and in the same order, rebuilt with the list by
        ''' GetListe(True); Nothing until GetListe has run once.
        ''' </summary>
        Public Shared ImageListeImages As List(Of Bitmap)

#Region "privates"
        '' fonctions privates
        Private Shared ListeAssembly As MyBooleanArray
        ''' <summary>
        ''' Cached copy of each style, index-aligned with Liste and ListeAssembly. Open searches it
        ''' first and GetName matches against it.
        ''' </summary>
        Private Shared ListeObjet As List(Of MyTexteSimple)
        ''' <summary>
        ''' GetCleanText and GetCharacterRanges match the tags case-sensitively, so an uppercase
        ''' "&lt;B&gt;" stays in the text and is drawn as ordinary characters.
        ''' </summary>
        Private Shared startTag As String = "<b>" ' specifying default start Tag for bold
        ''' <summary>
        ''' Closing tag, four characters long against three for the opening one; both lengths enter
        ''' the clean-text offsets computed in GetCharacterRanges.
        ''' </summary>
        Private Shared endTag As String = "</b>"  ' specifying default end Tag for bold
#End Region

        '' Events
        Public Event InfoLog(ByVal Info As String) ' Gestion des événements de type Information pluque Only

        ''
        '' Déclarations
        ''
        Private Class MyAttentionException : Inherits System.Exception
            ''' <summary>
            ''' Warning-level exception; the MyOption overload builds a two-line message naming the
            ''' option and saying processing continues.
            ''' </summary>
            Public Sub New()
            End Sub
            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
            ''' <summary>
            ''' Each line starts with ATTENTION and a tab, and CrLf separates the option line from
            ''' the caller's message.
            ''' </summary>
            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf & "ATTENTION:" & vbTab & message)
            End Sub

            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class
        ''
        '' Déclarations
        ''
        Private Class MyErreurException : Inherits System.Exception
            ''' <summary>
            ''' Error-level exception thrown by SetProcOptions to stop processing; nothing in this
            ''' class catches it, so it reaches the caller.
            ''' </summary>
            Public Sub New()
            End Sub
            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                ' Same layout as the warning form, with ERREUR prefixes and a line saying
                ' processing will be interrupted.
                MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbCrLf & "ERREUR:" & vbTab & message)
            End Sub
            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        ''
        '' Gestion des Procs
        ''
        Public Sub SetProcOptions(ByVal P As MyProc)
            ' Start time kept so the elapsed duration can be logged at the end of the proc.
            Dim time1 As DateTime = Now

            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Début de la Proc TEXTE, " & time1.ToLongDateString & " " & time1.ToLongTimeString)
            onInfoLog("")

            ' Le Nom est obligatoire
            If Not P.Item("NOM").IsInit Then
                Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer un texte prédéfini")
            End If

            ' This local Nom hides the Nom field, which only receives a value through
            ' GetProprietesFrom or SaveXML below.
            Dim Nom As String = P.Item("NOM").GetString("")
            ' NOM present but empty is rejected separately from NOM missing, each with its own
            ' message.
            If Nom = "" Then
                Throw New MyErreurException("Vous devez définir un nom avec l'option NOM pour créer un texte prédéfini")
            End If
            ' Without REPLACE, an existing name (user or embedded, compared case-insensitively) is
            ' refused. With REPLACE, only embedded names are refused, so a user file may be
            ' overwritten.
            If Not P.Item("REPLACE").IsInit Then
                If NomExist(Nom) Then
                    Throw New MyErreurException("le texte prédéfini " & Nom & " exite déjà. Utilisez l'option REPLACE pour le remplacer.")
                End If
            ElseIf IsAssembly(Nom) Then
                Throw New MyErreurException("le texte prédéfini " & Nom & " est un interne à Cynorel et ne peut pas être modifié.")
            End If
            ' Reset au jeu par defaut si  OUVRE
            If P.Item("OUVRE").IsInit AndAlso P.Item("OUVRE").Args("NOM").IsInit Then
                ' OUVRE with a NOM sub-argument starts from an existing style. An unknown name
                ' only logs a warning, and the proc goes on with the current values.
                If NomExist(P.Item("OUVRE").Args("NOM").GetString("")) Then
                    Dim T As MyTexteSimple = MyTexteSimple.Open(P.Item("OUVRE").Args("NOM").GetString(""))
                    If T IsNot Nothing Then
                        ' Copies everything from the opened style, including its name and both
                        ' texts.
                        GetProprietesFrom(T)
                    End If
                Else
                    onInfoLog("ATTENTION:" & vbTab & "Le texte prédéfini " & P.Item("OUVRE").Args("NOM").GetString("") & " n'existe pas.")
                End If
            End If
            ' TEXTE options are applied on top, with Me passed as the default. Unset font or color
            ' arguments keep the values reached so far, while a named sub-style replaces all of
            ' them.
            If P.Item("TEXTE").IsInit Then
                Dim T As MyTexteSimple = MyTexteSimple.GetTexteFromOption(P.Item("TEXTE"), "", Me)
                GetProprietesFrom(T)
            End If
            ' Writes the file, sets the Nom field and rebuilds the shared list, so the new name is
            ' visible to NomExist and Open right away.
            SaveXML(Nom)
            onInfoLog("NOTE:" & vbTab & "Le texte prédéfini " & Nom & " est créé.")

            Dim time2 As DateTime = System.DateTime.Now
            Dim vcspan As System.TimeSpan = time2.Subtract(time1)

            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Fin de la Proc TEXTE, le traitement a pris : " & FormatIntervalTemps(vcspan))
            onInfoLog("")
        End Sub

        ''
        '' Gestion des evenements
        ''
        Protected Sub onInfoLog(ByVal Info As String)
            ' With no handler attached, RaiseEvent does nothing and the message is dropped.
            RaiseEvent InfoLog(Info)
        End Sub

        ''' <summary>
        ''' With HasInit True, the object copies name, background and font from the "Defaut" style
        ''' through Open, which may load the whole shared list on first use. False keeps the field
        ''' initializers (black background, Arial 8); list building and cloning use False so they do
        ''' not trigger that lookup.
        ''' </summary>
        Public Sub New(ByVal HasInit As Boolean)
            If HasInit Then
                ' Recupere les proprietes par defaut
                Dim PT As MyTexteSimple
                PT = MyTexteSimple.Open("Defaut")
                If PT IsNot Nothing Then
                    Nom = PT.Nom
                    GetProprietesFromOpen(PT)
                End If
            End If
        End Sub

        ''
        '' Constructeurs
        ''
        Public Sub New()
            ' The parameterless form always tries to load the Defaut style.
            Me.New(True)
        End Sub

        ''' <summary>
        ''' Loads the named style when the list knows the name; otherwise the object keeps the field
        ''' initializers and Nom stays empty.
        ''' </summary>
        Public Sub New(ByVal Nom As String)
            ' Recupere les proprietes par defaut
            If NomExist(Nom) Then
                Dim PT As MyTexteSimple
                PT = MyTexteSimple.Open(Nom)
                If PT IsNot Nothing Then
                    Me.Nom = PT.Nom
                    GetProprietesFromOpen(PT)
                End If
            End If
        End Sub

        ''
        '' Gestion du texte
        ''
        Public Shadows Property MacroTexte() As String Implements ITexte.MacroTexte
            Get
                Return mMacroTexte
            End Get
            Set(ByVal value As String)
                mMacroTexte = value
            End Set
        End Property

        ''
        '' Gestion du texte simplifiee
        ''
        Public Function SetProprietes() As Boolean
            ' Here F is the dialog, hiding the font field of the same name; the dialog edits its
            ' own mTexte built from Me.
            Dim F As New Formes.Proprietes.DessinTexteSimpleProprietes(Me)

            If CType(F, System.Windows.Forms.Form).ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Nom = ""
                ' The dialog's name is kept only when IsNamed confirms its look matches a
                ' catalogue entry; IsNamed may itself fill mTexte.Nom from a matching entry.
                If F.mTexte.IsNamed Then
                    Nom = F.mTexte.Nom
                Else
                    F.mTexte.Nom = ""
                End If
                ' Copies everything from the edited text, including the name decided above. True
                ' tells the caller the text changed; False means the dialog was cancelled.
                GetProprietesFrom(F.mTexte)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Full copy of name and both text fields, with clones of background and font, so later
        ''' edits on T do not reach this object.
        ''' </summary>
        Public Sub GetProprietesFrom(ByVal T As MyTexteSimple)
            Nom = T.Nom
            MacroTexte = T.MacroTexte
            Texte = T.Texte
            BackTexte = DirectCast(T.BackTexte.Clone(), MyBackground)
            F = CType(T.F.Clone(), Font)
        End Sub

        ''' <summary>
        ''' Copies only name and style and leaves MacroTexte and Texte untouched; stored style files
        ''' hold a font and a background but no text.
        ''' </summary>
        Public Sub GetProprietesFromOpen(ByVal T As MyTexteSimple)
            Nom = T.Nom
            BackTexte = DirectCast(T.BackTexte.Clone(), MyBackground)
            F = CType(T.F.Clone(), Font)
        End Sub

        ''
        '' Gestion du texte
        ''
        Public Function GetTexte(ByVal St As String) As String
            ' In Visual Basic a string compares equal to Nothing both when it is Nothing and when
            ' it is empty, so both cases return "".
            If St = Nothing Then
                Return ""
            Else
                Return St
            End If
        End Function

        ''' <summary>
        ''' Dessine un texte sur la carte ou mise en page en fonction de ses proprietes internes
        ''' </summary>
        ''' <param name="g">cible</param>
        ''' <param name="x">Position en X</param>
        ''' <param name="y">Position en Y</param>
        ''' <remarks></remarks>
        Public Overloads Sub Draw(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer) Implements ITexte.Draw
            ' Resolves the raw text into Texte first. An empty result draws nothing and leaves
            ' mRect from the previous draw.
            Texte = GetTexte(MacroTexte)
            If Texte = "" Then
                Exit Sub
            End If
            Draw(g, Texte, x, y)
        End Sub

        ''' <summary>
        ''' Dessine un texte sur la carte ou mise en page en fonction de ses proprietes internes
        ''' </summary>
        ''' <param name="g">cible</param>
        ''' <param name="Texte">Texte a dessiner</param>
        ''' <param name="x">Position en X</param>
        ''' <param name="y">Position en Y</param>
        ''' <remarks></remarks>
        Public Overloads Sub Draw(ByVal g As Graphics, ByVal Texte As String, ByVal x As Integer, ByVal y As Integer) Implements ITexte.Draw
            ' Empty or Nothing text exits before any state changes.
            If Texte = "" Then
                Exit Sub
            End If
            Me.Texte = Texte
            ' The size is measured while F is the export font, and the drawing font is restored
            ' afterwards, so mSize and mRect reflect the export font.
            F = Déclarations.CONFIG.CARTE.GetFontExport(F)

            Dim O As GraphicsState

            ' this determines the bounds of the rotate so it'll be centered on the screen
            Dim Sz As SizeF = Me.GetSize(g)

            ' Text rectangle centred on the origin. A measured size of 40 x 10 gives (-20, -5, 40,
            ' 10), so after the translation below the text is centred on (x, y).
            Dim RText As Rectangle = New Rectangle(CInt(-Sz.Width / 2), CInt(-Sz.Height / 2), CInt(Sz.Width), CInt(Sz.Height))

            Dim l As Integer = CInt(Math.Max(Sz.Width, Sz.Height))
            Dim r As Rectangle = New Rectangle(CInt((-l / 2)), CInt((-l / 2)), l, l)

            F = Déclarations.CONFIG.CARTE.GetFontDessin(F)

            ' Same centring in screen coordinates: x = 100, y = 16 with that size gives (80, 11,
            ' 40, 10), the area IsOnTexte tests.
            mRect = GetBounds(x, y)
            ' Saving the graphics state lets the translation be undone; without Restore, every
            ' later drawing on g would be shifted by (x, y).
            O = g.Save()

            TranslateTransform(g, x, y)
            DrawTexte(g, RText)
            g.Restore(O)

        End Sub

        ''' <summary>
        ''' Draws into a caller-supplied rectangle with no translation and no font switch here;
        ''' DrawTexte left-aligns the text and centres it vertically.
        ''' </summary>
        Public Sub DrawLegende(ByVal g As Graphics, ByVal Texte As String, ByVal RText As Rectangle)
            If Texte = "" Then
                Exit Sub
            End If
            Me.Texte = Texte
            DrawTexte(g, RText)

        End Sub

        ''' <summary>
        ''' Like DrawLegende but with a caller-chosen horizontal alignment; the StringFormat built
        ''' here is disposed after drawing.
        ''' </summary>
        Public Sub DrawCellule(ByVal g As Graphics, ByVal Texte As String, ByVal RText As Rectangle, ByVal align As StringAlignment)
            If Texte = "" Then
                Exit Sub
            End If
            Me.Texte = Texte

            Dim sf As New System.Drawing.StringFormat
            sf.Alignment = align
            sf.LineAlignment = StringAlignment.Center ' centrer sur le point de façon verticale
            DrawTexte(g, RText, sf)

            sf.Dispose()

        End Sub

        ''' <summary>
        ''' Chooses between plain and per-character drawing, since stripping the tags changes the
        ''' length only when a tag is present. For example, "a&lt;b&gt;cd&lt;/b&gt;e" cleans to
        ''' "acde", 11 characters against 4, so the tagged path is taken.
        ''' </summary>
        Public Sub DrawTexte(ByVal g As Graphics, ByVal RText As Rectangle)
            Dim sf As New System.Drawing.StringFormat
            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Center ' centrer sur le point de façon verticale

            Dim cleanText As String

            cleanText = GetCleanText(Texte)
            ' Cleaning runs first because GetCleanText returns Nothing for Nothing without
            ' throwing. This test also stops on an empty string, which Visual Basic treats as
            ' equal to Nothing.
            If Texte = Nothing Then Exit Sub

            If cleanText.Length = Texte.Length Then
                ' if no tag exists in string, draw as normal
                ' c'est là que se passe la vrai boucle de temps perdu
                DrawNormalString(g, RText, sf)
            Else
                ' else draw with tag
                DrawTaggedString(g, Texte, cleanText, RText, sf)
            End If

            ' Only this overload disposes its format; the other one leaves the caller's
            ' StringFormat to the caller.
            sf.Dispose()
        End Sub
        ''' <summary>
        ''' Same choice as above with the caller's StringFormat. The format is not disposed here,
        ''' and DrawTaggedString sets measurable ranges on it.
        ''' </summary>
        Public Sub DrawTexte(ByVal g As Graphics, ByVal RText As Rectangle, ByVal SF As StringFormat)
            ' this one is the same as above except that custom string format
            Dim cleanText As String = GetCleanText(Texte)
            If Texte = Nothing Then Exit Sub

            If cleanText.Length = Texte.Length Then
                ' if no tag exists in string, draw as normal
                DrawNormalString(g, RText, SF)
            Else
                ' else draw with tag
                DrawTaggedString(g, Texte, cleanText, RText, SF)
            End If
        End Sub

        ''' <summary>
        ''' Text above 18 points with a border becomes a path, which the interior fills and the
        ''' border outlines. Smaller text, or text without a border, goes through DrawString with
        ''' the interior brush only, so no border is drawn.
        ''' </summary>
        Private Sub DrawNormalString(ByVal g As Graphics, ByVal RText As Rectangle, ByVal SF As StringFormat)
            F = Déclarations.CONFIG.CARTE.GetFontExport(F)

            ' Anti-aliasing is set on g itself and stays set for whatever the caller draws next.
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
            ' Option fausse, pour vrais textes, mais deperdition de l'echelle
            If F.Size > 18 And BackTexte.Bord.IsBord Then
                Dim gp As GraphicsPath = New GraphicsPath()
                gp.AddString(Texte, F.FontFamily, F.Style, F.Size, RText, SF)
                BackTexte.Interieur.Draw(g, gp)
                BackTexte.Bord.Draw(g, gp, True)
                gp.Dispose()
            Else
                g.DrawString(Texte, F, BackTexte.Interieur.GetBrush(RText), RText, SF)
            End If

            ' Switches F back from the export font to the drawing font on the way out.
            F = Déclarations.CONFIG.CARTE.GetFontDessin(F)

        End Sub

        ' get the CLEAN text(without bold tags)
        Private Function GetCleanText(ByVal text As String) As String
            ' Removes every start and end tag, including a tag without a partner, so such text
            ' still fails the length test in DrawTexte and takes the tagged path.
            If text Is Nothing Then
                Return Nothing
            Else
                Dim cleanText As String = text.Replace(startTag, "")
                cleanText = cleanText.Replace(endTag, "")
                Return cleanText
            End If
        End Function


        ''' <summary>
        ''' Returns the bold spans as positions in the clean text, with cleanTextIndx counting tag
        ''' characters already removed. For "&lt;b&gt;a&lt;/b&gt;x&lt;b&gt;y&lt;/b&gt;", the first
        ''' span is (0, 1) for "a". The second tag sits at 9, minus 7 removed characters, giving (2,
        ''' 1) for "y" in "axy".
        ''' </summary>
        Private Function GetCharacterRanges(ByVal text As String) As List(Of CharacterRange)
            'getting each bolded string Position and its length to be taken as Character Range for that bold string
            Dim startIndex As Integer = 0
            Dim boldStringsRanges As New List(Of CharacterRange)
            Dim cleanTextIndx As Integer = 0

            ' find the start of each bolded text and get its length
            While startIndex < text.Length
                startIndex = text.IndexOf(startTag, startIndex)
                If startIndex < 0 Then Exit While

                ' A start tag with no end tag after it is stepped past one character at a time, so
                ' the loop keeps looking for later start tags.
                If text.IndexOf(endTag, startIndex) > startIndex Then
                    Dim endIndex As Integer = text.IndexOf(endTag, startIndex)
                    Dim cleanTextStartIndex As Integer = startIndex - cleanTextIndx
                    ' Length is the end index minus the removed-character offset, the start tag
                    ' length and the clean start. For "a<b>cd</b>e" that is 6 - 0 - 3 - 1 = 2: the
                    ' span "cd" at clean index 1.
                    Dim cleanTextLength As Integer = endIndex - cleanTextIndx - startTag.Length - cleanTextStartIndex
                    boldStringsRanges.Add(New CharacterRange(cleanTextStartIndex, cleanTextLength))
                    startIndex = endIndex + startTag.Length
                    ' After each pair, the seven tag characters are added to the offset used for
                    ' the following spans.
                    cleanTextIndx += startTag.Length + endTag.Length

                Else
                    startIndex += 1
                End If
            End While

            Return boldStringsRanges
        End Function

        ''' <summary>
        ''' Draws each clean character on its own, in bold when its measured box meets a measured
        ''' bold span. Each glyph is centred in its inflated box, so bold and regular glyphs keep
        ''' the positions measured in F. GDI+ measures at most 32 character ranges per StringFormat,
        ''' so both bold spans and characters are handled in chunks of 32.
        ''' </summary>
        Private Sub DrawTaggedString(ByVal g As Graphics, ByVal text As String, ByVal cleanString As String, ByVal layoutRect As RectangleF, ByVal stringFormat As StringFormat)
            'defining the brush to be used in drawing the string.
            Dim brush As Brush = BackTexte.Interieur.GetBrush(layoutRect)

            Dim boldStringsRanges As List(Of CharacterRange) = GetCharacterRanges(text)
            ' One single-character range per clean character, measured below to place each glyph.
            Dim stringRanges As New List(Of CharacterRange)

            For i As Integer = 0 To cleanString.Length - 1
                stringRanges.Add(New CharacterRange(i, 1))
            Next

            Dim j As Integer = 0

            'list contains Character Ranges defined for each string
            Dim remaining As Integer = boldStringsRanges.Count
            ' Bold variant of F at the same family and size, used for characters inside a bold
            ' span.
            Dim bold As New Font(F.FontFamily, F.Size, FontStyle.Bold)

            'Drawing the string by taking each word with each defined range.
            Try
                Do
                    ' With no bold span at all (only an unmatched tag), take is 0, the bold list
                    ' is empty, and every character is drawn once in F.
                    Dim take As Integer = Math.Min(remaining, 32)
                    Dim boldRanges As List(Of CharacterRange) = boldStringsRanges.GetRange(j, take)
                    Dim boldRangeCount As Integer = boldRanges.Count
                    ' The bold ranges go on the format passed in; the per-character pass below
                    ' works on clones, so it can set its own 32 ranges without touching these.
                    stringFormat.SetMeasurableCharacterRanges(boldRanges.ToArray())
                    Dim boldRects As Region() = g.MeasureCharacterRanges(cleanString, F, layoutRect, stringFormat)

                    Dim allRanges As New List(Of CharacterRange)()
                    Dim allRects As New List(Of Region)()

                    ' Characters are measured 32 at a time, and allRanges and allRects end up with
                    ' one entry per clean character, in order.
                    For i As Integer = 0 To cleanString.Length - 1 Step 32
                        Dim ranges As List(Of CharacterRange) = stringRanges.GetRange(i, Math.Min(cleanString.Length - i, 32))
                        Dim boldFormat As StringFormat = CType(stringFormat.Clone(), StringFormat)
                        boldFormat.SetMeasurableCharacterRanges(ranges.ToArray())
                        Dim regs As Region() = g.MeasureCharacterRanges(cleanString, F, layoutRect, boldFormat)

                        For k As Integer = 0 To ranges.Count - 1
                            allRanges.Add(ranges(k))
                            allRects.Add(regs(k))
                        Next
                    Next

                    For i As Integer = 0 To allRects.Count - 1
                        Dim drawBold As Boolean = False

                        ' A character counts as bold when its box intersects the box of any bold
                        ' span in the current chunk.
                        Dim bounds As RectangleF = allRects(i).GetBounds(g)
                        For k As Integer = 0 To boldRangeCount - 1
                            Dim boldRect As RectangleF = boldRects(k).GetBounds(g)

                            If bounds.IntersectsWith(boldRect) Then
                                drawBold = True
                                Exit For
                            End If
                        Next

                        ' Draw
                        Dim InflaterSize As Single
                        ' Each character box grows by 2/5 of the font size on every side, e.g. 4
                        ' units for a 10-point font, giving room for the glyph drawn centred in
                        ' it.
                        InflaterSize = (2 * F.Size) / 5
                        ' Si F.Size <> 6, la regle en mixte dessin et export ne marche pas, en mixte le texte sort toujours en mords de 2.5

                        Dim DInflaterSize As SizeF = New SizeF(InflaterSize, InflaterSize)
                        bounds.Inflate(DInflaterSize)

                        Dim sf2 As New StringFormat()
                        sf2.Alignment = StringAlignment.Center
                        sf2.LineAlignment = StringAlignment.Center

                        Dim fontPosition As Font = F

                        If drawBold Then
                            fontPosition = bold
                        End If
                        ' The index into allRects equals the index into cleanString because the
                        ' ranges were added in order.
                        Dim str As String = cleanString.Substring(i, 1)
                        ' The border is imitated by drawing the glyph in the border color at the
                        ' eight points of a square ring of radius k, for k from 1 to the border
                        ' width. A width of 2 means 16 extra draws per character before the fill.
                        If BackTexte.Bord.IsBord Then
                            Dim brushBord As New SolidBrush(MyColor.OpacityColor(BackTexte.Bord.Color1, CShort(BackTexte.Bord.Opacite)))
                            For k As Integer = 1 To CInt(BackTexte.Bord.DWidth1)
                                Dim bords As RectangleF = bounds
                                bords.Offset(CSng(-k), CSng(-k))
                                g.DrawString(str, fontPosition, brushBord, bords, sf2)
                                bords.Offset(0, k)
                                g.DrawString(str, fontPosition, brushBord, bords, sf2)
                                bords.Offset(0, k)
                                g.DrawString(str, fontPosition, brushBord, bords, sf2)
                                bords.Offset(k, 0)
                                g.DrawString(str, fontPosition, brushBord, bords, sf2)
                                bords.Offset(k, 0)
                                g.DrawString(str, fontPosition, brushBord, bords, sf2)
                                bords.Offset(0, -k)
                                g.DrawString(str, fontPosition, brushBord, bords, sf2)
                                bords.Offset(0, -k)
                                g.DrawString(str, fontPosition, brushBord, bords, sf2)
                                bords.Offset(-k, 0)
                                g.DrawString(str, fontPosition, brushBord, bords, sf2)
                            Next
                            brushBord.Dispose()
                        End If
                        ' The fill is drawn last so it covers the inner part of the outline
                        ' copies.
                        g.DrawString(str,
                                     fontPosition,
                                     brush,
                                     bounds,
                                     sf2)
                        sf2.Dispose()
                        ' End of draw
                    Next

                    ' Moves to the next chunk of bold spans; the whole character pass runs again
                    ' for each chunk.
                    j += take
                    remaining -= take
                Loop While remaining > 0
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Looks for case-insensitive &lt;B&gt;...&lt;/B&gt; pairs. Text with no pair, or drawn in
        ''' a bold font, is drawn whole: as a path when above 18 points with a border, otherwise as
        ''' a halo of offset copies in the border color under the fill.
        ''' </summary>
        Public Sub DrawTexteWithBold(ByVal g As Graphics, ByVal RText As Rectangle, ByVal SF As StringFormat)
            F = Déclarations.CONFIG.CARTE.GetFontExport(F)

            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit

            Dim ListePositionDebut As MyRowIDArray
            Dim ListePositionFin As MyRowIDArray
            Dim Position As Integer

            ListePositionDebut = New MyRowIDArray
            ListePositionFin = New MyRowIDArray

            Position = 0
            ' Each pass records the next <B> and the first </B> after it, then resumes from that
            ' </B>. "x<b>y</b>" yields start 1 and end 5, and a <B> with no later </B> stops the
            ' scan.
            While Texte.ToUpper.IndexOf("<B>", Position) > -1
                Dim PositionFin As Integer
                PositionFin = Texte.ToUpper.IndexOf("<B>", Position) + 1
                If Texte.ToUpper.IndexOf("</B>", PositionFin) > -1 Then
                    ListePositionDebut.Add(Texte.ToUpper.IndexOf("<B>", Position))
                    ListePositionFin.Add(Texte.ToUpper.IndexOf("</B>", PositionFin))
                    Position = Texte.ToUpper.IndexOf("</B>", PositionFin)
                Else
                    Exit While
                End If

            End While

            If ListePositionDebut.Count > 0 And F.Style <> FontStyle.Bold Then

                If ListePositionDebut(0) > 0 Then

                    Dim T() As String = Texte.Split(ControlChars.Cr)
                    Dim K As Integer = 0
                    Dim J As Integer = 0
                    Dim sz As System.Drawing.SizeF
                    Dim RectLine As RectangleF

                    For i As Integer = 0 To T.Length - 1
                        Dim OK As Boolean = False

                        For j2 As Integer = 0 To ListePositionDebut.Count - 1
                            If (ListePositionDebut(j2) > K And ListePositionDebut(j2) < K + T(i).Length) _
                            Or (ListePositionFin(j2) > K And ListePositionFin(j2) < K + T(i).Length) Then
                            End If
                        Next

                        sz = g.MeasureString(Texte, F)
                        RectLine = New RectangleF(RText.X, RText.Y + J, RText.Width, sz.Height)

                        J = CInt(J + sz.Height)
                        K += T(i).Length
                    Next

                End If

            Else
                If F.Size > 18 And BackTexte.Bord.IsBord Then
                    Dim gp As GraphicsPath = New GraphicsPath()
                    gp.AddString(Texte, F.FontFamily, F.Style, F.Size, RText, SF)
                    BackTexte.Interieur.Draw(g, gp)
                    BackTexte.Bord.Draw(g, gp, True)
                    gp.Dispose()
                Else
                    ' The halo draws the whole text at the eight corner and edge points of a
                    ' square ring for each border unit, as DrawTaggedString does per character,
                    ' and the fill goes on top.
                    If BackTexte.Bord.IsBord Then
                        Dim BrushBord As New SolidBrush(MyColor.OpacityColor(BackTexte.Bord.Color1, CShort(BackTexte.Bord.Opacite)))
                        For P As Integer = 1 To CInt(BackTexte.Bord.DWidth1)
                            Dim R As RectangleF = RText
                            R.Offset(-P, -P)
                            g.DrawString(Texte, F, BrushBord, R, SF)
                            R.Offset(0, P)
                            g.DrawString(Texte, F, BrushBord, R, SF)
                            R.Offset(0, P)
                            g.DrawString(Texte, F, BrushBord, R, SF)
                            R.Offset(P, 0)
                            g.DrawString(Texte, F, BrushBord, R, SF)
                            R.Offset(P, 0)
                            g.DrawString(Texte, F, BrushBord, R, SF)
                            R.Offset(0, -P)
                            g.DrawString(Texte, F, BrushBord, R, SF)
                            R.Offset(0, -P)
                            g.DrawString(Texte, F, BrushBord, R, SF)
                            R.Offset(-P, 0)
                            g.DrawString(Texte, F, BrushBord, R, SF)
                        Next
                    End If

                    g.DrawString(Texte, F, BackTexte.Interieur.GetBrush(RText), RText, SF)

                End If
            End If

            ' Switches F back to the drawing font.
            F = Déclarations.CONFIG.CARTE.GetFontDessin(F)

        End Sub

        ''' <summary>
        ''' Returns the current font whatever the index.
        ''' </summary>
        Public Function GetFontChar(ByVal index As String) As Font

            Return F
        End Function

        Public Sub PrintTexte(ByVal g As Graphics, ByVal RText As Rectangle, ByVal SF As StringFormat)
            F = Déclarations.CONFIG.CARTE.GetFontExport(F)

            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit

            Dim hauteur As Single = F.GetHeight(g)
            Dim m As String = Texte

            Dim Police As Font
            Dim Brush As Brush
            Dim Zone As RectangleF

            Zone = New RectangleF(RText.X, RText.Y, RText.Width, RText.Height)
            Dim SFPrint As StringFormat
            ' SFPrint is the caller's StringFormat itself, so the Trimming set next also applies
            ' to the caller's format.
            SFPrint = SF
            SFPrint.Trimming = StringTrimming.Word
            Dim Ranges() As CharacterRange
            SFPrint.SetMeasurableCharacterRanges(Ranges)
            Brush = BackTexte.Interieur.GetBrush(RText)
            For i As Integer = 0 To m.Length - 1
                Police = GetFontChar(CStr(i))
            Next

            F = Déclarations.CONFIG.CARTE.GetFontDessin(F)

        End Sub

        Public Function GetLine(ByVal index As Integer, ByVal St As String) As Integer
            Dim m As String = St
            Dim pos As Integer
            pos = 0
            Dim t() As String = m.Split(New String() {vbCrLf}, StringSplitOptions.None)
            Dim K As Integer

            For K = 0 To t.Length - 1
                pos = pos + t(K).Length + 2
                If index < pos Then
                    Return K
                End If

            Next
            Return -1
        End Function

        ''
        '' Gestion des positions de la souris
        ''
        Public Function IsOnTexte(ByVal PositionSouris As Point) As Boolean
            ' Hit test against the rectangle of the last Draw; an object with no text never
            ' reports a hit, even when mRect is set.
            If MacroTexte <> "" Or Texte <> "" Then
                If mRect.Contains(PositionSouris.X, PositionSouris.Y) Then Return True
            End If
            Return False
        End Function

        ''
        '' Gestion du positionnement du texte
        ''
        ''' <summary>
        ''' Measures Texte in F on g, keeps the result for GetSize() and returns it.
        ''' </summary>
        Public Function GetSize(ByVal g As Graphics) As SizeF
            ' Measures with whatever F holds at that moment; Draw calls this while F is the export
            ' font.
            mSize = g.MeasureString(Texte, F)
            Return mSize
        End Function
        ''' <summary>
        ''' Returns the size kept by the last GetSize(g), or an empty size before any measurement.
        ''' </summary>
        Public Function GetSize() As SizeF
            ' Renvoie les dimensions du texte
            Return mSize
        End Function

        ''
        '' ''
        Public Function GetBounds(ByVal x As Integer, ByVal y As Integer) As Rectangle
            ' Centres the last measured size on (x, y) without measuring, so GetSize(g) must
            ' already have run for the current text and font.
            Dim OPosSouris As Point = New Point(0, 0)
            ' Renvoie le Rectangle englobant le texte
            Dim BoundR As Rectangle = New Rectangle(CInt(x - mSize.Width / 2 + OPosSouris.X), CInt(y - mSize.Height / 2 + OPosSouris.Y), CInt(mSize.Width), CInt(mSize.Height))
            Return BoundR

        End Function
        ''
        ''
        Public Function GetRegion(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer) As Region
            ' Measures first, builds a region centred on the origin and moves it to the centre of
            ' GetBounds, giving the same area as GetBounds(x, y) as a Region.
            Dim Sz As SizeF = Me.GetSize(g)

            Dim RotR As Rectangle = GetBounds(x, y)

            ' On créé une matrice de transformation permettant de calculer la translation
            Dim mat As Drawing2D.Matrix = New Drawing2D.Matrix()
            mat.Translate(CSng(RotR.X + (RotR.Width / 2)), CSng(RotR.Y + (RotR.Height / 2)))

            ' Rectangle autour du texte avec 0,0 comme centre
            Dim R As Rectangle = New Rectangle(CInt(-RotR.Width / 2), CInt(-RotR.Height / 2), RotR.Width, RotR.Height)

            ' Return the Region of the rectangle having been transformed
            Dim RG As Region = New Region(R)

            RG.Transform(mat)

            Return RG
        End Function

        ''
        '' ''
        Public Sub TranslateTransform(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)

            ' GetSize refreshes mSize as part of this call. The transform only moves the origin to
            ' (x, y), composed with g's current transform.
            Dim Sz As SizeF = GetSize(g)

            ' On definit notre matrice de transformation
            Dim mat As Drawing2D.Matrix = New Drawing2D.Matrix()

            mat.Translate(x, y)
            g.MultiplyTransform(mat)

        End Sub

        ''' <summary>
        ''' Scales the font size by R while keeping family and style; for example, 8 points with R =
        ''' 1.5 gives 12.
        ''' </summary>
        Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double)
            F = New System.Drawing.Font(F.FontFamily, CSng(F.Size * R), F.Style)
        End Sub

        ''' <summary>
        ''' Same scaling as ChangeRapportObjectsNonMovable.
        ''' </summary>
        Public Sub ChangeRapportObjects(ByVal R As Double)
            F = New System.Drawing.Font(F.FontFamily, CSng(F.Size * R), F.Style)
        End Sub

        ''
        ''' <summary>
        ''' Indique l'option a un Nom ?
        ''' </summary>
        ''' <param name="Op"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Shared Function HasNom(ByVal Op As MyOption) As Boolean
            ' True when the option has a NOM argument set; the value itself is not checked.
            Return HasNom(Op, "")
        End Function

        ''Indique la sous option a un Nom ?
        Public Overloads Shared Function HasNom(ByVal Op As MyOption, ByVal Prefix As String) As Boolean
            ' Prefix selects a sub-argument, so prefix "X" tests "XNOM".
            If Op.Args(Prefix & "NOM").IsInit Then
                Return True
            Else
                Return False
            End If
        End Function

        ' Retourne un texte par son nom
        Public Overloads Shared Function GetNom(ByVal Op As MyOption) As MyTexteSimple
            ' Opens the style named by the NOM argument, or returns Nothing when it cannot be
            ' found.
            Return GetNom(Op, "")
        End Function

        ''' <summary>
        ''' Open returns the cached list entry itself when one matches, so changes the caller makes
        ''' land on that shared entry.
        ''' </summary>
        Public Overloads Shared Function GetNom(ByVal Op As MyOption, ByVal Prefix As String) As MyTexteSimple
            Dim STNom As String
            Dim T As MyTexteSimple

            STNom = Op.Args(Prefix & "NOM").GetString("")
            T = Open(STNom)
            Return T
        End Function

        ' Get texte (nom ou proprietes) from option 
        Public Overloads Shared Function GetTexteFromOption(ByVal Op As MyOption,
                                                            ByVal Defaut As MyTexteSimple) As MyTexteSimple
            ' Same as the prefixed form with no prefix.
            Return GetTexteFromOption(Op, "", Defaut)
        End Function

        ''' <summary>
        ''' VAR wins over TEXTE, which wins over the default's raw text. If NOM names a known style,
        ''' that style comes back with only its text replaced. Otherwise Defaut itself, not a copy,
        ''' gets the text and a new font from NOMPOLICE, TAILLEPOLICE and STYLEPOLICE, each falling
        ''' back to Defaut's value. It also takes TEXTCOLOR as fill color when given.
        ''' </summary>
        Public Overloads Shared Function GetTexteFromOption(ByVal Op As MyOption, ByVal Prefix As String,
                                                            ByVal Defaut As MyTexteSimple) As MyTexteSimple
            Dim T As MyTexteSimple

            Dim STMacroTexte As String = ""
            If Op.Args(Prefix & "VAR").IsInit Then
                ' Variable references are stored as "&" plus the lowercase name; for example, VAR
                ' = Titre gives "&titre".
                STMacroTexte = "&" & (Op.Args(Prefix & "VAR").GetString("").ToLower)
            ElseIf Op.Args(Prefix & "TEXTE").IsInit Then
                STMacroTexte = Op.Args(Prefix & "TEXTE").GetString("")
            Else
                STMacroTexte = Defaut.MacroTexte
            End If

            ' On préféres les données sources si défintion de noms
            If HasNom(Op, Prefix) Then
                Dim t2 As MyTexteSimple = GetNom(Op, Prefix)
                If t2 IsNot Nothing Then
                    t2.MacroTexte = STMacroTexte.Replace("\|", vbCrLf)
                    Return t2
                End If
            End If

            T = Defaut
            T.MacroTexte = STMacroTexte.Replace("\|", vbCrLf)
            Dim STNomPolice As String
            Dim IntTaillePolice As Integer
            Dim STStylePolice As FontStyle
            STNomPolice = Op.Args(Prefix & "NOMPOLICE").GetString(T.F.Name)
            ' Size is read as an integer, and the fallback rounds the current size with CInt, so
            ' 8.5 falls back to 8 (ties go to even).
            IntTaillePolice = Op.Args(Prefix & "TAILLEPOLICE").GetInteger(CInt(T.F.Size))
            STStylePolice = CType(Op.Args(Prefix & "STYLEPOLICE").GetStylePolice(T.F.Style), FontStyle)
            T.F = New Font(STNomPolice, IntTaillePolice, STStylePolice)
            If Op.Args(Prefix & "TEXTCOLOR").IsInit Then
                T.BackTexte.Interieur.Col1 = Op.Args(Prefix & "TEXTCOLOR").GetColor(T.BackTexte.Interieur.Col1)
            End If
            Return T
        End Function


        ''' <summary>
        ''' Returns Defaut unchanged whatever the option holds.
        ''' </summary>
        Public Overloads Shared Function GetTexteBackFromOption(ByVal Op As MyOption, ByVal Prefix As String,
                                                            ByVal Defaut As MyTexteSimple) As MyTexteSimple
            Dim T As MyTexteSimple
            ' On préféres les données sources si défintion de noms
            T = Defaut
            Return T
        End Function


#Region "Gestion Standard"

        ''' <summary>
        ''' Fixed binary layout: four 255 markers; MacroTexte, Texte and an empty string (each an
        ''' Int16 length plus two bytes per char); the font name; the size as an 8-byte double; the
        ''' style as Int16. Then come ten zero Int16 values, a flag byte, three 100-byte style
        ''' blocks, a MyTexteArc record, 100 zero bytes and four closing 255 bytes. GetFromBytes
        ''' reads it back by fixed offsets, so both must change together.
        ''' </summary>
        Public Sub WriteBytes(ByVal FW As BinaryWriter)
            FW.Write(CByte(255))
            FW.Write(CByte(255))
            FW.Write(CByte(255))
            FW.Write(CByte(255))
            WriteStringBytes(FW, MacroTexte)
            WriteStringBytes(FW, Texte)

            WriteStringBytes(FW, "")

            WriteStringBytes(FW, F.Name)
            FW.Write(BitConverter.GetBytes(CDbl(F.Size)))
            FW.Write(BitConverter.GetBytes(CShort(F.Style)))

            FW.Write(BitConverter.GetBytes(CShort(0)))
            FW.Write(BitConverter.GetBytes(CShort(0)))
            FW.Write(BitConverter.GetBytes(CShort(0)))
            FW.Write(BitConverter.GetBytes(CShort(0)))
            FW.Write(BitConverter.GetBytes(CShort(0)))
            FW.Write(BitConverter.GetBytes(CShort(0)))
            FW.Write(BitConverter.GetBytes(CShort(0)))
            FW.Write(BitConverter.GetBytes(CShort(0)))
            FW.Write(BitConverter.GetBytes(CShort(0)))
            FW.Write(BitConverter.GetBytes(CShort(0)))

            Dim Bytes() As Byte

            ' Only the first two flags are set; GetFromBytes reads them back from one byte with
            ' MyConvert.GetBool.
            Dim TabBooleen(7) As Boolean
            TabBooleen(0) = True
            TabBooleen(1) = False

            FW.Write(MyConvert.BoolToByte(TabBooleen))
            ' One 100-byte buffer is reused: background and border write into it before each of
            ' the first two writes, and the default background overwrites it for the third.
            Bytes = New Byte(99) {}
            BackTexte.Interieur.SetBytes(Bytes)
            BackTexte.Bord.SetBytes(Bytes)
            FW.Write(Bytes)

            BackTexte.Interieur.SetBytes(Bytes)
            BackTexte.Bord.SetBytes(Bytes)
            FW.Write(Bytes)

            Dim B As New MyBackground("Defaut")
            B.Interieur.SetBytes(Bytes)
            B.Bord.SetBytes(Bytes)
            FW.Write(Bytes)

            ' A freshly created MyTexteArc writes its own record here, so that record's size is
            ' part of this layout.
            Dim Texte2 As New MyTexteArc
            Texte2.WriteBytes(FW)

            Dim fnt2(99) As Byte

            FW.Write(fnt2)

            FW.Write(CByte(255))
            FW.Write(CByte(255))
            FW.Write(CByte(255))
            FW.Write(CByte(255))
        End Sub

        ''' <summary>
        ''' Reads the layout written by WriteBytes from Index and returns the index just past it.
        ''' Only the texts, font and background are restored; the zero fields, flags and later
        ''' blocks are skipped by fixed amounts.
        ''' </summary>
        Public Function GetFromBytes(ByVal B() As Byte, ByVal Index As Integer) As Integer
            ' Skips the four 255 marker bytes.
            Index += 4

            ' MacroTexte is a property, so Visual Basic passes it ByRef through a temporary and
            ' writes the read value back into it.
            Index = GetStringFromBytes(B, Index, MacroTexte)
            Index = GetStringFromBytes(B, Index, Texte)

            ' The third string is read and thrown away.
            Index = GetStringFromBytes(B, Index, "")
            Dim NomPolice As String = ""
            Index = GetStringFromBytes(B, Index, NomPolice)
            ' Size was stored as a double and is converted back to Single for the Font.
            Dim TaillePolice As Single = CSng(BitConverter.ToDouble(B, Index))
            Index += 8
            Dim StylePolice As FontStyle = CType(BitConverter.ToInt16(B, Index), FontStyle)
            Index += 2
            F = New Font(NomPolice, TaillePolice, StylePolice)

            ' Skips 20 reserved bytes, as many as the ten Int16 zeros written.
            Index += 2
            Index += 2
            Index += 2
            Index += 2
            Index += 4
            Index += 4
            Index += 4

            Dim TabBooleen() As Boolean
            TabBooleen = MyConvert.GetBool(B(Index))
            Index += 1

            ' Background and border both read from the same start Index; the 100-byte block is
            ' then skipped as a whole.
            BackTexte.Interieur = MyBackground.GetBackFromBytes(B, Index)
            BackTexte.Bord = MyBackground.GetBordFromBytes(B, Index)

            Index += 100

            ' Skips the remaining style blocks, the trailing block and the four end markers.
            Index += 100
            Index += 100
            Index += 100
            Index += 4

            Return Index
        End Function

        ''' <summary>
        ''' Writes the length as Int16, then each char as its two-byte UTF-16 code. A string over
        ''' 32767 chars makes CShort throw OverflowException, and Str must not be Nothing.
        ''' </summary>
        Public Sub WriteStringBytes(ByVal FW As BinaryWriter, ByVal Str As String)
            Dim B() As Byte
            Dim Indx As Integer
            FW.Write(BitConverter.GetBytes(CShort(Str.Length())))
            For Indx = 0 To Str.Length - 1
                B = BitConverter.GetBytes(CChar(Str.Substring(Indx, 1)))
                FW.Write(B)
            Next

        End Sub

        ''' <summary>
        ''' Reverse of WriteStringBytes: for "AB" it reads length 2 and then two chars, advancing
        ''' Index by 2 + 4 = 6. The text goes out through the ByRef Str, and the new Index is
        ''' returned.
        ''' </summary>
        Private Function GetStringFromBytes(ByVal B() As Byte, ByVal Index As Integer, ByRef Str As String) As Integer
            Dim LenStr As Short = BitConverter.ToInt16(B, Index)
            Index += 2
            Dim I As Integer
            Str = ""
            For I = 1 To LenStr
                Str &= BitConverter.ToChar(B, Index)
                Index += 2
            Next

            Return Index
        End Function

        ''' <summary>
        ''' Builds option syntax: a named style is written by name only, otherwise as the escaped
        ''' raw text plus the font name, size and style.
        ''' </summary>
        Public Function GetSyntaxeCOUCHEMSH(ByVal Prefix As String, ByVal CheckPos As Boolean) As String
            Dim St As String = ""
            ' IsNamed may fill Nom from a matching catalogue entry as a side effect.
            If IsNamed() Then
                St &= Prefix & "Nom = '" & Nom & "' "
            Else
                St &= Prefix & "Texte = '" & MyCodeFonctions.SetEchappement(MacroTexte) & "' "
                St &= Prefix & "NomPolice = '" & F.Name & "' "
                St &= Prefix & "TaillePolice = " & F.Size.ToString & " "
                St &= Prefix & "StylePolice = '" & F.Style.ToString & "' "
            End If
            Return St
        End Function

        ''' <summary>
        ''' Produces the same output as GetSyntaxeCOUCHEMSH.
        ''' </summary>
        Public Function GetSyntaxeGRAPHTEXTE(ByVal Prefix As String, ByVal CheckPos As Boolean) As String
            Dim St As String = ""
            If IsNamed() Then
                St &= Prefix & "Nom = '" & Nom & "' "
            Else
                St &= Prefix & "Texte = '" & MyCodeFonctions.SetEchappement(MacroTexte) & "' "
                St &= Prefix & "NomPolice = '" & F.Name & "' "
                St &= Prefix & "TaillePolice = " & F.Size.ToString & " "
                St &= Prefix & "StylePolice = '" & F.Style.ToString & "' "
            End If
            Return St
        End Function

        ' fonctions privates
#End Region

#Region "Chargement de la liste"


        ''' <summary>
        ''' Reads the embedded list resource and builds one object per TexteSimple node, named by
        ''' its Nom attribute. New(False) keeps each one from looking up the Defaut style, which
        ''' would go back through Open into the list being built.
        ''' </summary>
        Public Shared Function GetXMLAssembly() As List(Of MyTexteSimple)
            Dim Assem As Assembly = Assembly.GetExecutingAssembly
            Dim IOStream As System.IO.Stream = Assem.GetManifestResourceStream("Selrazo.Utilities.TexteSimples.Liste.xml")
            Dim xPathDoc As New XPathDocument(IOStream)
            Dim xPathNav As XPathNavigator = xPathDoc.CreateNavigator
            Dim xPathIterator As XPathNodeIterator = xPathNav.Select("TexteSimples/TexteSimple")
            Dim LTexteSimple As New List(Of MyTexteSimple)
            Dim Tp As MyTexteSimple

            'Init Liste Objects

            While xPathIterator.MoveNext
                Tp = New MyTexteSimple(False)
                Tp.SetXMLAll(xPathIterator)
                LTexteSimple.Add(Tp)
            End While

            Return LTexteSimple
        End Function

        ''' <summary>
        ''' Crée le fichier liste des textes internes
        ''' </summary>
        Public Shared Sub CreateAssemblyFile()

            ' path du fichier liste
            Dim filename As String = Config.Fonctions.RenvoiFichier("COULEURS.TexteSimples.Liste.xml", ".selrazo", False)

            ' Writes the embedded entries of the shared list to a file. Liste, ListeAssembly and
            ' ListeObjet must already be filled by GetListe and stay index-aligned.
            Dim Builder As New System.Text.StringBuilder
            Builder.Append("<?xml version='1.0' encoding='UTF-8'?>")
            Builder.Append(vbCrLf)
            Builder.Append(vbCrLf)
            Dim Niveau As Integer
            Niveau = 0

            Dim i As Integer
            Dim ofs2 As New FileStream(filename, FileMode.Create)
            Dim streamWriter1 As New StreamWriter(ofs2)

            MyXML.SetBaliseOuvre(Builder, Niveau, "TexteSimples")
            For i = 0 To Liste.Count - 1
                ' Only entries flagged as embedded are written.
                If ListeAssembly(i) Then
                    Builder.Append(ListeObjet(i).GetXMLAll(1))
                End If
            Next i
            MyXML.SetBaliseFerme(Builder, Niveau, "TexteSimples")

            streamWriter1.Write(Builder)
            streamWriter1.Close()
            ofs2.Close()
        End Sub

        ''' <summary>
        ''' Builds the full element with Nom attribute, font and background, indented by niveau
        ''' tabs, in the list format SetXMLAll reads.
        ''' </summary>
        Public Function GetXMLAll(ByVal niveau As Integer) As String
            Dim Builder As New System.Text.StringBuilder
            Dim Tabs As String = ""
            For i As Integer = 1 To niveau
                Tabs &= vbTab
            Next
            Dim Tabs2 As String = Tabs & vbTab

            Builder.Append(Tabs & "<TexteSimple Nom=" & """" & Nom & """>" & vbCrLf)
            MyXML.SetBalise(Builder, niveau + 1, "Police", MyXML.GetXMLFont(F))
            Builder.Append(BackTexte.GetXML(False, niveau + 1))

            MyXML.SetBaliseFerme(Builder, niveau, "TexteSimple")

            Return Builder.ToString

        End Function

        ''' <summary>
        ''' A missing attribute or element leaves the current value, and an empty Nom attribute
        ''' keeps the existing name.
        ''' </summary>
        Public Sub SetXMLAll(ByVal It As XPathNodeIterator)

            Dim St As String = It.Current.GetAttribute("Nom", "")
            ' renvoie le nom du texte
            If St <> "" Then
                Nom = St
            End If

            Dim itsel As XPathNodeIterator
            ' police de caractères et ses parametres
            itsel = It.Current.Select("Police")
            If itsel.MoveNext = True Then
                F = MyXML.GetFontFromXML(itsel.Current.Value)
            End If

            ' Charge les Couleur
            itsel = It.Current.Select("Background")
            If itsel.MoveNext Then
                BackTexte.SetXMLAll(itsel)
            End If

        End Sub

        ''' <summary>
        ''' True when this object's look matches a catalogue style. With a name, the stored style of
        ''' that name must equal this one (background and font only). Without a name, Nom is set to
        ''' the first matching entry, or stays "" and False is returned.
        ''' </summary>
        Public Function IsNamed() As Boolean
            Dim B As Boolean = False
            If Nom <> "" Then
                If NomExist(Nom) Then
                    Dim P2 As MyTexteSimple = Open(Nom)
                    If P2.Egale(Me) Then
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
        ''' Returns the first ListeObjet entry with the same background and font; entries follow the
        ''' sorted names, so the alphabetically first match wins.
        ''' </summary>
        Public Shared Function GetName(ByVal B As MyTexteSimple) As String
            Dim I As Integer
            For I = 0 To ListeObjet.Count - 1
                If B.Egale(ListeObjet(I)) Then
                    Return ListeObjet(I).Nom
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Only background and font decide equality; name and text are ignored.
        ''' </summary>
        Overridable Function Egale(ByVal B As MyTexteSimple) As Boolean
            ' début des tests

            If Not BackTexte.Egale(B.BackTexte) Then Return False
            If Not MyFont.Equals(F, B.F) Then Return False
            Return True
        End Function

        ''' <summary>
        ''' A node with a Nom attribute takes its style from that named style and keeps the name
        ''' only when it opens. A node without one reads inline Police and Background.
        ''' </summary>
        Public Sub SetXML(ByVal It As XPathNodeIterator)
            Dim St As String = It.Current.GetAttribute("Nom", "")
            If St <> "" Then ' renvoie le nom du texte
                Dim P As MyTexteSimple = Open(St)
                If P IsNot Nothing Then
                    GetProprietesFromOpen(P)
                    Nom = St
                End If
            Else
                Dim itsel As XPathNodeIterator

                itsel = It.Current.Select("Police")
                If itsel.MoveNext = True Then
                    F = MyXML.GetFontFromXML(itsel.Current.Value)
                End If

                ' Charge les Couleur
                itsel = It.Current.Select("Background")
                If itsel.MoveNext = True Then
                    BackTexte.SetXMLAll(itsel)
                End If

            End If
        End Sub

        ''' <summary>
        ''' Root "" selects "/TexteSimple", the document element of a saved style file. Each
        ''' selected node is applied in turn, and later ones override earlier ones.
        ''' </summary>
        Public Sub SetXML(ByVal xPathDoc As XPathDocument, ByVal Root As String, ByVal Nom As String)
            Me.Nom = Nom
            Dim itxml As XPathNodeIterator
            Dim xPathNav As XPathNavigator


            xPathNav = xPathDoc.CreateNavigator
            itxml = xPathNav.Select(Root & "/TexteSimple")
            While itxml.MoveNext
                SetXML(itxml)
            End While

        End Sub

        ''' <summary>
        ''' Writes either a reference by name or the full style. The And operator evaluates both
        ''' sides, so IsNamed runs even for a header document and may set Nom.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal CheckPos As Boolean) As String
            Dim Builder As New System.Text.StringBuilder

            If IsHeader Then
                Builder.Append("<?xml version='1.0' encoding='UTF-8'?>")
                Builder.Append(vbCrLf)
                Builder.Append(vbCrLf)
            End If

            ' With a header, the full style is always written.
            If Not IsHeader And IsNamed() Then
                Builder.Append(GetXMLNamed(niveau))
            Else

                MyXML.SetBaliseOuvre(Builder, niveau, "TexteSimple")
                MyXML.SetBalise(Builder, niveau + 1, "Police", MyXML.GetXMLFont(F))
                Builder.Append(BackTexte.GetXML(False, niveau + 1))

                MyXML.SetBaliseFerme(Builder, niveau, "TexteSimple")

            End If

            Return Builder.ToString
        End Function

        ''' <summary>
        ''' Self-closing element holding only the name, which is enough for SetXML to look the style
        ''' up.
        ''' </summary>
        Private Function GetXMLNamed(ByVal niveau As Integer) As String
            Dim Builder As String = ""
            Dim j As Integer
            Dim Tabs As String = ""

            'si nom defini & existant alors ecrire une balise sans les données
            For j = 1 To niveau
                Tabs &= vbTab
            Next
            Builder &= Tabs & "<TexteSimple Nom=" & Chr(34) & Nom & Chr(34) & "/>" & vbCrLf

            Return Builder
        End Function

        ''' <summary>
        ''' Sauvegarde du texte sous le nom indiqué
        ''' </summary>
        ''' <param name="Nom">Nom du texte</param>
        ''' <remarks></remarks>
        Public Sub SaveXML(ByVal Nom As String)
            ' Path is built by Config.Fonctions.RenvoiFichier from "COULEURS.TexteSimple." plus
            ' the name, with ".xml" appended; FileMode.Create overwrites an existing file.
            Dim filename As String = Config.Fonctions.RenvoiFichier("COULEURS.TexteSimple." & Nom, "", False)
            filename &= ".xml"
            Dim ofs2 As New FileStream(filename, FileMode.Create)
            Dim streamWriter1 As New StreamWriter(ofs2)

            ' The file holds the full style without a name; GetListe takes the name from the file
            ' name when the list is rebuilt.
            streamWriter1.Write(GetXML(True, 0, True))
            streamWriter1.Close()
            ofs2.Close()
            Me.Nom = Nom
            ' Rebuilding the list makes the new style visible to NomExist, Open and the previews.
            GetListe(True)
        End Sub

        ''
        ''' <summary>
        ''' Ouvre un fichier a partir de son nom
        ''' </summary>
        ''' <param name="Path">Nom du fichier</param>
        ''' <param name="Nom">Nom a lui donner par la suite</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyTexteSimple
            ' Returns Nothing for a missing file or unreadable XML. DTDs are ignored, no external
            ' resolver is used, and the stream is closed on both outcomes.
            Dim T As New MyTexteSimple(False)
            If File.Exists(Path) Then
                Dim ifs2 As New FileStream(Path, FileMode.Open)
                Dim Settings As New XmlReaderSettings
                Settings.DtdProcessing = DtdProcessing.Ignore
                Settings.XmlResolver = Nothing
                Try
                    Dim xPathDoc As New XPathDocument(XmlReader.Create(ifs2, Settings))
                    T.SetXML(xPathDoc, "", Nom)
                Catch ex As Exception
                    ifs2.Close()
                    Return Nothing
                End Try
                ifs2.Close()
                Return T
            Else : Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Looks up the cached list first, ignoring case, and returns that cached instance itself.
        ''' Otherwise the list's origin flag decides between an embedded resource and a user file.
        ''' </summary>
        Public Shared Function Open(ByVal Nom As String) As MyTexteSimple
            ' Cherche si le nom existe dans nos listes
            If ListeObjet IsNot Nothing Then
                Dim I As Integer
                For I = 0 To ListeObjet.Count - 1
                    If ListeObjet(I).Nom.ToUpper = Nom.ToUpper Then
                        Return ListeObjet(I)
                    End If
                Next
            End If

            Dim B As Boolean = IsAssemblyListe(Nom)
            Return Open(Nom, B)
        End Function

        ''' <summary>
        ''' Embedded styles load from the resource built from the TexteSimple prefix, the name and
        ''' ".xml"; user styles load from the file built by RenvoiFichier. A missing or unreadable
        ''' user file gives Nothing.
        ''' </summary>
        Public Shared Function Open(ByVal Nom As String, ByVal IsAssembly As Boolean) As MyTexteSimple
            If IsAssembly Then ' Texte
                Dim Assem As Assembly = Reflection.Assembly.GetExecutingAssembly
                Dim T As MyTexteSimple = Open(Assem.GetManifestResourceStream("Selrazo.Utilities.TexteSimple." & Nom & ".xml"), Nom)
                T.Nom = Nom
                Return T
            Else
                Dim filename As String = Config.Fonctions.RenvoiFichier("COULEURS.TexteSimple." & Nom, "", False)
                filename &= ".xml"
                Dim T As MyTexteSimple = OpenPath(filename, Nom)
                If T IsNot Nothing Then
                    T.Nom = Nom
                    Return T
                End If
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Parsing happens outside the Try, so malformed XML throws to the caller; only failures
        ''' while applying the nodes give Nothing.
        ''' </summary>
        Public Shared Function Open(ByVal IOStream As Stream, ByVal Nom As String) As MyTexteSimple
            Dim Settings As New XmlReaderSettings
            Settings.DtdProcessing = DtdProcessing.Ignore
            Settings.XmlResolver = Nothing
            Dim xpathdoc As New XPathDocument(XmlReader.Create(IOStream, Settings))
            Dim ObjTxtS As New MyTexteSimple(False)

            Try
                ObjTxtS.SetXML(xpathdoc, "", Nom)
            Catch ex As Exception
                Return Nothing
            End Try
            Return ObjTxtS
        End Function

        ''' <summary>
        ''' Regarde par rapport au nom du texte si celui existe dans la liste
        ''' </summary>
        ''' <param name="Nom">Nom du texte</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function NomExist(ByVal Nom As String) As Boolean

            ' Case-insensitive test against the shared name list, which GetListe loads on first
            ' use.
            Dim List As List(Of String) = GetListe(False)
            Dim T As String
            Dim I As Integer
            For I = 0 To List.Count - 1
                T = List(I)
                If Nom.ToUpper = T.ToUpper Then
                    'Il est permis d'effacer un fichier utilisateur ayant un nom identique à un nom interne Cynorel
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Only user files can be deleted. A name that also exists as an embedded resource is
        ''' refused, and so is one whose file does not open as a style; the list is rebuilt after
        ''' deletion.
        ''' </summary>
        Public Shared Function Delete(ByVal Nom As String) As Boolean
            ' Delete Fichier utilisateur

            If (IsAssembly(Nom) = False) Then
                ' vérification de l'existence du nom dans le répertoire utilisateur
                If IsUserFile(Nom) Then
                    Dim filename As String = Config.Fonctions.RenvoiFichier("COULEURS.TexteSimple." & Nom, "", False)
                    filename &= ".xml"
                    File.Delete(filename)
                    GetListe(True)
                    Return True
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Regarde par rapport au nom du texte si celui existe dans Utilisateur
        ''' </summary>
        ''' <param name="Nom">Nom du texte</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
            'S'il y un lien sur Utilisateur ok sinon ko
            If Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso System.IO.Directory.Exists(Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
                ' File names are matched as "TexteSimple.<name>.xml" ignoring case, the 12
                ' characters cut off being the "TEXTESIMPLE." prefix. A match counts only when the
                ' file also opens as a style.
                Dim D As IO.DirectoryInfo
                Dim DF() As IO.FileInfo
                Dim Str As String
                Dim Txt As MyTexteSimple
                Dim FichierStr As String

                D = New IO.DirectoryInfo(Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
                DF = D.GetFiles("*.xml")
                If DF.Length > 0 Then
                    For Each F As IO.FileInfo In DF
                        Str = F.Name.Substring(0, F.Name.LastIndexOf("."))
                        ' renvoie le nom du fichier
                        If Str.ToUpper.StartsWith("TEXTESIMPLE.") Then
                            Str = Str.Substring(12)
                            If Str.ToUpper = Nom.ToUpper Then
                                FichierStr = Config.Fonctions.RenvoiFichier("COULEURS.TexteSimple." & Nom, "", False)
                                FichierStr &= ".xml"
                                Txt = OpenPath(FichierStr, Nom)
                                If Txt IsNot Nothing Then
                                    ' s'il y a un fichier utilisateur ok
                                    Return True
                                End If
                            End If
                        End If
                    Next
                End If


            End If
            Return False
        End Function

        ''' <summary>
        ''' Drops the last four characters (".xml") from each resource name and compares the rest,
        ''' ignoring case, with "&lt;assembly name&gt;.TEXTESIMPLE.&lt;Nom&gt;".
        ''' </summary>
        Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
            Dim Assem As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
            Dim Noms() As String = Assem.GetManifestResourceNames
            Dim NomT As String
            Dim NomV As String
            For Each NomT In Noms
                NomV = NomT.Remove(NomT.Length - 4, 4)
                If NomV.ToUpper = Assem.GetName().Name.ToUpper & ".TEXTESIMPLE." & Nom.ToUpper And NomT.ToUpper.EndsWith(".XML") Then
                    ' Si on le trouve dans Assembly, alors on interdit le remplacement
                    Return True
                End If
            Next
            Return False

        End Function

        ''
        Private Shared Function IsAssemblyListe(ByVal Nom As String) As Boolean
            ' Reads the origin flag kept beside the name in the list; a flag missing at that index
            ' counts as not embedded.
            Dim List As List(Of String) = GetListe(False)
            Dim T As String
            Dim I As Integer
            For I = 0 To List.Count - 1
                T = List(I)
                If Nom.ToUpper = T.ToUpper Then
                    Try
                        Return ListeAssembly(I)
                    Catch ex As Exception
                        Return False
                    End Try
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Full resource name for an embedded style, or "" for user and unknown names.
        ''' </summary>
        Public Shared Function GetAssemblyName(ByVal Nom As String) As String
            Dim List As List(Of String) = GetListe(False)
            Dim T As String
            Dim I As Integer
            For I = 0 To List.Count - 1
                T = List(I)
                If ListeAssembly(I) Then
                    If Nom.ToUpper = T.ToUpper Then
                        Return "Selrazo.Utilities.TexteSimple." & T & ".xml"
                    End If
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Rebuilds when asked or on first call: embedded names first, then user files with no
        ''' embedded resource of that name, all sorted. It then builds origin flags, cached clones
        ''' and 200 x 32 previews in the same order. It returns a copy of the name list, so callers
        ''' cannot alter the shared one.
        ''' </summary>
        Public Shared Function GetListe(ByVal Reinit As Boolean) As List(Of String)
            If Reinit Or Liste Is Nothing Then
                ' Chargement des fichiers
                Liste = New List(Of String)
                Dim Racine As String = "TexteSimple"
                Dim ListeObjetAssembly As List(Of MyTexteSimple)
                Dim ListeAssemblystring As List(Of String)
                Dim A As Integer
                ListeObjetAssembly = GetXMLAssembly()
                ListeAssemblystring = New List(Of String)
                For A = 0 To ListeObjetAssembly.Count - 1
                    Liste.Add(ListeObjetAssembly(A).Nom)
                    ListeAssemblystring.Add(ListeObjetAssembly(A).Nom)
                Next

                'S'il y un lien sur Utilisateur ok sinon ko
                If Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") AndAlso System.IO.Directory.Exists(Déclarations.CONFIG.GENERAL.mLibs("COULEURS")) Then
                    Dim D As IO.DirectoryInfo
                    Dim DF() As IO.FileInfo
                    Dim Str As String
                    D = New IO.DirectoryInfo(Déclarations.CONFIG.GENERAL.mLibs("COULEURS"))
                    DF = D.GetFiles("*.xml")
                    If DF.Length > 0 Then
                        For Each F As IO.FileInfo In DF
                            Str = F.Extension.ToUpper
                            ' renvoie l'extension à partir du fichier
                            If Str = ".XML" Then
                                ' vérification de l'extension
                                If F.Name.ToUpper.StartsWith("TEXTESIMPLE.") = True AndAlso IsAssembly(F.Name.Substring(12, F.Name.LastIndexOf(".") - 12)) = False Then
                                    ' Il existe un fichier de nom TexteSimple.XXXX.xml alors on met XXXX dans la liste
                                    Liste.Add(F.Name.Substring(12, F.Name.LastIndexOf(".") - 12))
                                End If
                            End If
                        Next
                    End If
                End If

                ' Sorting happens before the parallel lists are built, so index i means the same
                ' style in Liste, ListeAssembly, ListeObjet and ImageListeImages.
                Liste.Sort()

                ImageListeImages = New List(Of Bitmap)
                ListeObjet = New List(Of MyTexteSimple)
                ListeAssembly = New MyBooleanArray

                ' Pregénération des objets de la liste
                Dim T As MyTexteSimple
                Dim I As Integer

                For I = 0 To Liste.Count - 1
                    ' Contains is case-sensitive; embedded names keep the spelling of their Nom
                    ' attribute.
                    If ListeAssemblystring.Contains(Liste(I)) Then
                        ListeAssembly.Add(True)
                    Else
                        ListeAssembly.Add(False)
                    End If
                Next

                For I = 0 To Liste.Count - 1
                    Dim Image As New Bitmap(200, 32)
                    Dim GraphicImage As Graphics

                    GraphicImage = Graphics.FromImage(Image)
                    Dim PenCadre As New Pen(Color.Gray)
                    GraphicImage.DrawRectangle(PenCadre, New Rectangle(0, 0, 200, 32))
                    PenCadre.Dispose()

                    If ListeAssembly(I) Then
                        ' Embedded styles reuse the object already parsed from the list resource.
                        ' User styles are opened from file, and one that fails becomes a blank
                        ' style with that name so the lists stay aligned.
                        T = ListeObjetAssembly(ListeAssemblystring.IndexOf(Liste(I)))
                    Else
                        Try
                            T = Open(Liste(I), ListeAssembly(I))
                        Catch ex As Exception
                            T = Nothing
                        End Try
                        If T Is Nothing Then
                            T = New MyTexteSimple(False)
                            T.Nom = Liste(I)
                        End If
                    End If


                    ' The clone is stored before MacroTexte is set to the name, so the cached
                    ' entry keeps its own text while the preview shows the name.
                    ListeObjet.Add(DirectCast(T.Clone, MyTexteSimple))
                    ' The name itself becomes the preview text, drawn next centred at (100, 16) in
                    ' the 200 x 32 bitmap.
                    T.MacroTexte = Liste(I)
                    ' Dessin du texte sur le bitmap
                    T.Draw(GraphicImage, 100, 16)
                    GraphicImage.Dispose()

                    ImageListeImages.Add(Image)
                Next

            End If

            Dim L As New List(Of String)
            Dim J As Integer
            For J = 0 To Liste.Count - 1
                L.Add(Liste(J))
            Next
            Return L
        End Function

        ''' <summary>
        ''' Clones every preview so callers may dispose them. ImageListeImages is only set by
        ''' GetListe, which must have run first.
        ''' </summary>
        Public Shared Function GetListeImages() As List(Of Bitmap)
            Dim L As New List(Of Bitmap)
            Dim I As Integer
            For I = 0 To ImageListeImages.Count - 1
                L.Add(DirectCast(ImageListeImages(I).Clone, Bitmap))
            Next
            Return L
        End Function

#End Region
        ''
        ''
        Public Sub SetStyle(ByVal T As MyTexteSimple)
            ' Takes the look of T as clones of its background and font, keeping this object's name
            ' and text.
            BackTexte = DirectCast(T.BackTexte.Clone(), MyBackground)
            F = DirectCast(T.F.Clone(), Font)
        End Sub

        'Get Texte
        Public Function GetMyTexte() As MyTexte
            ' Converts to a MyTexte with the same font and background, with the border turned off
            ' on the copy.
            Dim M As New MyTexte("Defaut")
            M.BackTexte = DirectCast(BackTexte.Clone(), MyBackground)
            M.BackTexte.Bord.IsBord = False
            M.F = DirectCast(F.Clone(), Font)
            Return M
        End Function

        ''
        ''
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' New(False) avoids loading the Defaut style only to overwrite it. Background and font
            ' are cloned, while the string fields are assigned directly.
            Dim T As New MyTexteSimple(False)
            T.Nom = Nom
            T.MacroTexte = MacroTexte
            T.Texte = Texte
            T.BackTexte = DirectCast(BackTexte.Clone(), MyBackground)
            T.F = DirectCast(F.Clone(), Font)
            Return T

        End Function


#Region "Proprietes ITexte"
        ''' <summary>
        ''' Exposes the background through ITexte; the setter casts, so a value that is not a
        ''' MyBackground throws InvalidCastException.
        ''' </summary>
        Public Property Background() As IBackground Implements ITexte.Background
            Get
                Return BackTexte
            End Get
            Set(ByVal value As IBackground)
                BackTexte = DirectCast(value, MyBackground)
            End Set
        End Property

#End Region

    End Class

End Namespace
