' Defines the part of MyTexte that turns a stored text preset into drawn map labels. It expands
' "&" tokens in MacroTexte into Texte, measures the result and places it around an anchor point,
' then paints background, haloed or tag-bolded text, border and leader arrow with GDI+. Presets
' are named and kept as XML, either as embedded resources or as user files, and the shared lists
' Liste, ListeAssembly and ListeObjet are read by index in parallel to find them. SetProcOptions
' builds a preset from parsed options and saves it, while SetXML, GetXML, WriteBytes and the
' syntax builders read or write the same properties. Egale decides whether an instance matches a
' stored preset. Each draw call switches F between the export and drawing fonts from the map
' configuration and recomputes mRect, which IsOnTexte later uses for hit-testing.
Option Explicit On 
Option Strict On

Imports System.Xml
Imports System.Reflection
Imports SELRAZO.Parseur
Imports SELRAZO.Utilities.Formes
Imports SELRAZO.Config
Imports SELRAZO.Config.Index
Imports SELRAZO.Data
Imports SELRAZO.Config.Formats.MSH
Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports SELRAZO.Utilities.Serialisation
Imports SELRAZO.Utilities.Titres
Imports SELRAZO.Windows.Forms

Namespace Dessin
    <Serializable()> Partial Public Class MyTexte
        Implements ICloneable, ITexte

        ''' <summary>
        ''' Shared list whose Count bounds the loop in CreateAssemblyFile; that loop reads
        ''' ListeAssembly and ListeObjet at the same indexes, so the three must stay aligned.
        ''' </summary>
        Public Shared Liste As ArrayList
        Public Shared ImageListeImages As ArrayList

        Public Nom As String
        ''' <summary>
        ''' When set, GetTexte reads the row at IndexPositionDansFichier from this table to replace
        ''' variable tokens. Being NonSerialized, it comes back as Nothing after deserialization,
        ''' and no row substitution happens until it is set again.
        ''' </summary>
        <NonSerialized()> Public TaSELRAZO As MyTable
        <NonSerialized()> Public IndexPositionDansFichier As Integer

        ''' <summary>
        ''' Last filter for which ResFiltre was raised; AppliquerFiltre compares against it so the
        ''' same filter is not raised twice in a row.
        ''' </summary>
        <NonSerialized()> Private mLastSyntaxeApplied As String

        ''' <summary>
        ''' One flag per name in the list returned by GetListe, true for presets embedded as
        ''' resources; IsAssemblyListe and GetAssemblyName read it at the same index as the matching
        ''' name.
        ''' </summary>
        Private Shared ListeAssembly As MyBooleanArray
        ''' <summary>
        ''' Loaded presets searched by Open(Nom) and GetName. Open returns these instances
        ''' themselves, so a caller that edits the result changes the cached preset.
        ''' </summary>
        Private Shared ListeObjet As Generic.List(Of MyTexte)

        ''' <summary>
        ''' Names of the sixteen date, time and environment tokens that GetTexte replaces after a
        ''' leading "&amp;". GetTexte matches literal strings and does not read this enum.
        ''' </summary>
        Public Enum ListeMacrosVariables
            longdate
            longtime
            shortdate
            shorttime
            mois
            jour
            annee
            heure
            minute
            seconde
            milliseconde
            version
            os
            user
            domaine
            computer
        End Enum

        ''' <summary>
        ''' Shape painted under and around the text. Cercle uses a square whose side is the larger
        ''' text dimension, so text measuring 120 by 30 gets a 120 by 120 circle.
        ''' </summary>
        Public Enum TypeBackground
            Rectangle
            Ellipse
            Cercle
        End Enum

        ''' <summary>
        ''' Placement of the text relative to its anchor. The eight directional values shift the
        ''' text by half its size plus twice the border width; Centre, the Reseaux values and Libre
        ''' get no shift in GetBounds, GetDecalagePosition and TranslateTransform. For titles, Libre
        ''' keeps the caller's point instead of a window-relative one.
        ''' </summary>
        Public Enum TypePositionTexte
            Centre
            Bas
            Haut
            Droite
            Gauche
            BasDroite
            HautDroite
            BasGauche
            HautGauche
            Reseaux
            ReseauxDebut
            ReseauxFin
            ReseauxCentre
            Libre
        End Enum


        ''' <summary>
        ''' Raised by SetProcOptions to stop building a preset. Because every throw comes before
        ''' SaveXML, no preset file is written when one of these is raised.
        ''' </summary>
        Private Class MyErreurException
            Inherits Exception

            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub

            ''' <summary>
            ''' Builds a two-line message. For an option named NOM and message "x" it gives
            ''' "ERREUR:", a tab, "Option NOM." plus the stop notice, then a new line with
            ''' "ERREUR:", a tab and "x".
            ''' </summary>
            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbNewLine & "ERREUR:" & vbTab & message)
            End Sub

            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        ''' <summary>
        ''' Same layout as MyErreurException but prefixed "ATTENTION:", with a first line saying
        ''' that processing continues.
        ''' </summary>
        Private Class MyAttentionException
            Inherits Exception

            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub

            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbNewLine & "ATTENTION:" & vbTab & message)
            End Sub


            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

#Region "INIT"

        ''' <summary>
        ''' Delegates to New(True). Open(B, Index) and the serialization constructor go through
        ''' here, whereas presets loaded from XML are built with New(False).
        ''' </summary>
        Public Sub New()
            Me.New(True)
        End Sub
#End Region
#Region "Option"

        ''' <summary>
        ''' Builds a named preset from option P and saves it. Steps run in a fixed order: validate
        ''' NOM and REPLACE, copy a base preset from OUVRE, overlay TEXTE, then apply BACKGROUND and
        ''' FLECHE, so each later option overrides what earlier ones copied. Any failure throws
        ''' before the file is written.
        ''' </summary>
        Public Sub SetProcOptions(ByVal P As MyProc)
            '-NOM <"NOMTEXTE"> -REPLACE -OUVRE (-NOM <"NOMTEXTE">) (-TEXTE....) (-BACKGROUND -NOM<"NOMBACKGROUND"> ) (-FLECHE (-NOM <"NOMBACKGROUND"> )( -NOFLECHE))
            Dim DateDebut As Date = Now()
            Dim IntervalTemps As TimeSpan

            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Début de la Proc TEXTE, " & DateDebut.ToLongDateString & " " & DateDebut.ToLongTimeString)
            onInfoLog("")
            '1 -NOM
            If P.Item("NOM").IsInit = False Then
                Throw New MyErreurException("Vous devez utiliser l'option NOM pour créer un texte prédéfini")
            End If
            Dim NomPrincip As String = P.Item("NOM").GetString("")
            If NomPrincip = "" Then
                Throw New MyErreurException("Vous devez définir un nom avec l'option NOM pour créer un texte prédéfini")
            End If
            '1-a -REPLACE
            If P.Item("REPLACE").IsInit = False Then
                If MyTexte.NomExist(NomPrincip) Then
                    Throw New MyErreurException("le texte prédéfini " & NomPrincip & " exite déjà. Utilisez l'option REPLACE pour le remplacer.")
                End If
            Else
                If MyTexte.IsAssembly(NomPrincip) Then
                    Throw New MyErreurException("le texte prédéfini " & NomPrincip & " est un interne à Cynorel et ne peut pas être modifié.")
                End If
            End If
            '2 -OUVRE [-NOMPREDEFINI <"NOM">] 
            If P.Item("OUVRE").IsInit = True AndAlso P.Item("OUVRE").Args.Item("NOM").IsInit = True Then
                If MyTexte.NomExist(P.Item("OUVRE").Args.Item("NOM").GetString("")) Then
                    Dim mBoite As MyTexte = MyTexte.Open(P.Item("OUVRE").Args.Item("NOM").GetString(""))
                    If mBoite IsNot Nothing Then
                        GetProprietesFrom(mBoite, True)
                    End If
                Else
                    onInfoLog("ATTENTION:" & vbTab & "Le texte prédéfini " & P.Item("OUVRE").Args.Item("NOM").GetString("") & " n'existe pas.")
                End If
            End If

            '3 - TEXTE [-NOMPREDEFINI [-NOM <"NOM">]] [-TYPE <"TYPE">] [-BACKTEXTE...] [-OFFSETX <"NUMERIQUE">] [-OFFSETY <"NUMERIQUE">] [-MARGE <"NUMERQIUE">] (-FORMAT <"FORMAT">) [-POSITION <"POSITION DU TEXTE">] (-POLICE ...) (-NOARC | (-ARC ...)) [-FORME ...] (-BACKGROUND...) (- FLECHE ...)
            If P.Item("TEXTE").IsInit = True Then
                ' The TEXTE option is read with Me as the default, and its result is then copied
                ' back onto Me with the offset, so values set by OUVRE survive wherever the option
                ' leaves them unchanged.
                Dim Txt As MyTexte
                Txt = GetTexteFromOption(P.Item("TEXTE"), "", Me)
                GetProprietesFrom(Txt, True)
            End If


            '4 - BACKGROUND
            If P.Item("BACKGROUND").IsInit = True Then
                ' The background must name an existing preset. Both an unknown name and a failed
                ' open abort the procedure with the same message.
                If MyPathBackground.NomExist(P.Item("BACKGROUND").Args.Item("NOM").GetString("")) Then
                    Dim B As MyPathBackground = MyPathBackground.Open(P.Item("BACKGROUND").Args.Item("NOM").GetString(""))
                    If B IsNot Nothing Then
                        Me.Back.GetProprietesFrom(B)
                    Else
                        Throw New MyErreurException("l'arrière plan " & P.Item("BACKGROUND").Args.Item("NOM").GetString("") & " n'exite pas..")
                    End If
                Else
                    Throw New MyErreurException("l'arrière plan " & P.Item("BACKGROUND").Args.Item("NOM").GetString("") & " n'exite pas..")
                End If
            End If

            '5 - FLECHE
            If P.Item("FLECHE").IsInit = True Then
                ' FLECHE may name a background for the leader arrow; the name is optional, but
                ' when given it must exist, as for BACKGROUND.
                If P.Item("FLECHE").Args.Item("NOM").IsInit = True Then
                    If MyPathBackground.NomExist(P.Item("FLECHE").Args.Item("NOM").GetString("")) Then
                        Dim B As MyPathBackground = MyPathBackground.Open(P.Item("FLECHE").Args.Item("NOM").GetString(""))
                        If B IsNot Nothing Then
                            Me.mFleche.mBack.GetProprietesFrom(B)
                        Else
                            Throw New MyErreurException("l'arrière plan " & P.Item("FLECHE").Args.Item("NOM").GetString("") & " n'exite pas..")
                        End If
                    Else
                        Throw New MyErreurException("l'arrière plan " & P.Item("FLECHE").Args.Item("NOM").GetString("") & " n'exite pas..")
                    End If
                End If
                ' NOFLECHE turns off both the arrow fill and its border. Draw paints the arrow
                ' only while the border is on, so this hides the arrow entirely.
                If P.Item("FLECHE").Args.Item("NOFLECHE").IsInit = True Then
                    Me.mFleche.mBack.Back.IsBack = False
                    Me.mFleche.mBack.Bord.IsBord = False
                End If
            End If

            ' Saving also sets Nom and refreshes the preset list, so the new name is visible to
            ' NomExist right after this call.
            Me.SaveXML(NomPrincip)
            onInfoLog("NOTE:" & vbTab & "Le texte prédéfini " & NomPrincip & " est créé.")

            ' Elapsed time since DateDebut, formatted for the closing log line.
            IntervalTemps = Date.Now.Subtract(DateDebut)
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Fin de la Proc TEXTE, le traitement a pris : " & FormatIntervalTemps(IntervalTemps))
            onInfoLog("")
        End Sub

#End Region
#Region "Properties"

        ''' <summary>
        ''' Raises InfoLog for each progress line; SetProcOptions sends blank lines through here
        ''' too, to space out the log.
        ''' </summary>
        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent InfoLog(Info)
        End Sub

        ''' <summary>
        ''' The interface's Texte maps to the unexpanded macro text, not to the expanded Texte
        ''' field. Draw rebuilds Texte from this value through GetTexte on each call.
        ''' </summary>
        Public Property MacroTexte() As String Implements ITexte.Texte
            Get
                Return mMacroTexte
            End Get
            Set(ByVal value As String)
                mMacroTexte = value
            End Set
        End Property

#End Region
#Region "Bouton Modifier"


        ''' <summary>
        ''' Opens the properties dialog on this texte. On OK, Nom is cleared and kept only if the
        ''' edited copy still matches a stored preset, then all properties are copied back. Returns
        ''' False on cancel, leaving Me untouched.
        ''' </summary>
        Public Function SetProprietes(ByVal CheckPos As Boolean, ByVal NeedTexte As Boolean) As Boolean
            Dim DiagTexte As Formes.Proprietes.DessinTexteProprietes
            DiagTexte = New Formes.Proprietes.DessinTexteProprietes(Me, CheckPos, NeedTexte)
            If DiagTexte.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' Clearing first means an edited texte that no longer equals its preset loses the
                ' preset name instead of keeping a name whose stored content differs.
                Me.Nom = ""
                ' IsNamed may also give the dialog copy a name when it happens to equal another
                ' stored preset, and that name is then carried over.
                If DiagTexte.mTexte.IsNamed(CheckPos) = True Then
                    Me.Nom = DiagTexte.mTexte.Nom
                Else
                    DiagTexte.mTexte.Nom = ""
                End If

                GetProprietesFrom(DiagTexte.mTexte, CheckPos)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Copies every property from T, cloning the reference-type parts so later edits to Me do
        ''' not reach T. The offset is copied only when CheckPos is True, letting a caller restyle a
        ''' label without moving it.
        ''' </summary>
        Public Sub GetProprietesFrom(ByVal T As MyTexte, ByVal CheckPos As Boolean)
            Me.Nom = T.Nom
            Me.MacroTexte = T.MacroTexte
            Me.Texte = T.Texte
            Me.IsTitre = T.IsTitre
            Me.Back = CType(T.Back.Clone, MyPathBackground)
            Me.BackTexte = CType(T.BackTexte.Clone, MyPathBackground)
            Me.F = CType(T.F.Clone, Font)
            Me.Align = T.Align
            Me.Angle = T.Angle
            Me.mMarge = T.mMarge
            ' With CheckPos False the current offset is kept, matching Egale, which also ignores
            ' the offset in that case.
            If CheckPos = True Then
                Me.mOffset = T.mOffset
            End If
            Me.mBackType = T.mBackType
            Me.IsArc = T.IsArc
            Me.Arc = CType(T.Arc.Clone, MyTexteArc)
            Me.mFleche = CType(T.mFleche.Clone, MyFleche)
            Me.mPosText = T.mPosText
        End Sub

        ''' <summary>
        ''' Like GetProprietesFrom, but it keeps Me's MacroTexte and Texte and always copies the
        ''' offset. SetXML uses it so that a named reference restores the preset's look without
        ''' replacing the label's own text; the CheckPos argument is not read.
        ''' </summary>
        Public Sub GetProprietesFromOpen(ByVal T As MyTexte, ByVal CheckPos As Boolean)
            Me.Nom = T.Nom
            Me.IsTitre = T.IsTitre
            Me.Back = CType(T.Back.Clone, MyPathBackground)
            Me.BackTexte = CType(T.BackTexte.Clone, MyPathBackground)
            Me.F = CType(T.F.Clone, Font)
            Me.Align = T.Align
            Me.Angle = T.Angle
            Me.mMarge = T.mMarge
            Me.mOffset = T.mOffset
            Me.IsArc = T.IsArc
            Me.Arc = CType(T.Arc.Clone, MyTexteArc)
            Me.mFleche = CType(T.mFleche.Clone, MyFleche)
            Me.mPosText = T.mPosText
            Me.mBackType = T.mBackType
        End Sub

#End Region
#Region "Texte"

        ''' <summary>
        ''' Expands St into display text. Data-row variables go first, then the date, time and
        ''' environment tokens, then RemplaceFormat, then FormatTexte. Nothing in yields "", and a
        ''' Nothing produced during variable replacement returns Nothing at once.
        ''' </summary>
        Public Function GetTexte(ByVal St As String) As String
            Dim variables As MyVariables
            Dim Texte As String
            Dim I As Integer

            If St = Nothing Then
                Return ""
            End If
            Texte = St
            '-VARIABLES ATTRIBUTS
            If (Not TaSELRAZO Is Nothing) AndAlso TaSELRAZO.N >= IndexPositionDansFichier Then
                Dim Ligne() As String = TaSELRAZO.RecupLigneTexte(IndexPositionDansFichier)
                ' The sorted variable list gets the values of the current row. Replace is ordinal
                ' and case-sensitive, and the token is "&" plus the lowercased name, so "&Nom" in
                ' the text would not match a variable named Nom.
                variables = TaSELRAZO.VariablesAttributs().TriVariablesLongueur()
                TaSELRAZO.mVariables.SetValues(Ligne)
                variables.SetValues(TaSELRAZO.mVariables)
                ' Tokens are plain substrings, so a variable whose name is a prefix of another
                ' would also hit the longer token. The order of the list from TriVariablesLongueur
                ' therefore decides which name wins.
                For I = 0 To variables.Count - 1
                    If Texte = Nothing Then
                        Return Nothing
                    ElseIf MyVariable.IsTypeNumeric(variables.Item(I).mType) Then
                        If variables.Item(I).Valeur <> Nothing Then
                            Texte = Texte.Replace("&" & variables.Item(I).Nom.ToLower, variables.Item(I).Valeur.ToString.Replace(",", "."))
                        Else
                            Texte = Texte.Replace("&" & variables.Item(I).Nom.ToLower, "")
                            If Texte = Nothing Then
                                Return Nothing
                            End If
                        End If
                    Else
                        Texte = Texte.Replace("&" & variables.Item(I).Nom.ToLower, variables.Item(I).Valeur)
                        If Texte = Nothing Then
                            Return Nothing
                        End If
                    End If

                    ' "&label_" plus the lowercased name becomes the variable's Label, or the name
                    ' itself when Label is empty. For a variable Nom with no label, "&label_nom"
                    ' gives "Nom".
                    If variables.Item(I).Label = "" Then
                        Texte = Texte.Replace("&label_" & variables.Item(I).Nom.ToLower, variables.Item(I).Nom)
                    Else
                        Texte = Texte.Replace("&label_" & variables.Item(I).Nom.ToLower, variables.Item(I).Label)
                    End If
                Next
            End If

            '-longdate"
            If Texte <> Nothing Then
                ' Each token is checked for Nothing before replacing. Longer tokens such as
                ' "&longdate" come before the shorter ones, and none of the later tokens is
                ' contained in an earlier one.
                Texte = Texte.Replace("&longdate", Now.ToLongDateString)
            End If
            '-longtime
            If Texte <> Nothing Then
                Texte = Texte.Replace("&longtime", Now.ToLongTimeString)
            End If
            '-shortdate
            If Texte <> Nothing Then
                Texte = Texte.Replace("&shortdate", Now.ToShortDateString)
            End If
            '-shorttime
            If Texte <> Nothing Then
                Texte = Texte.Replace("&shorttime", Now.ToShortTimeString)
            End If
            '-mois
            If Texte <> Nothing Then
                Texte = Texte.Replace("&mois", Now.Month.ToString)
            End If
            '-jour
            If Texte <> Nothing Then
                Texte = Texte.Replace("&jour", Now.Day.ToString)
            End If
            '-annee
            If Texte <> Nothing Then
                Texte = Texte.Replace("&annee", Now.Year.ToString)
            End If
            '-heure
            If Texte <> Nothing Then
                Texte = Texte.Replace("&heure", Now.Hour.ToString)
            End If
            '-minute
            If Texte <> Nothing Then
                Texte = Texte.Replace("&minute", Now.Minute.ToString)
            End If
            '-seconde
            If Texte <> Nothing Then
                Texte = Texte.Replace("&seconde", Now.Second.ToString)
            End If
            '-milliseconde
            If Texte <> Nothing Then
                Texte = Texte.Replace("&milliseconde", Now.Millisecond.ToString)
            End If
            '-version
            If Texte <> Nothing Then
                ' Gives only the major and minor numbers of the runtime, joined by a dot.
                Texte = Texte.Replace("&version", Environment.Version.Major.ToString & "." & Environment.Version.Minor.ToString)
            End If
            '-os
            If Texte <> Nothing Then
                ' "&os" is short, so any text starting with those three characters after "&" is
                ' replaced too, for example the start of "&ostest".
                Texte = Texte.Replace("&os", Environment.OSVersion.Platform.ToString & " " & Environment.OSVersion.Version.Major.ToString)
            End If
            '-user
            If Texte <> Nothing Then
                Texte = Texte.Replace("&user", Environment.UserName)
            End If
            '-domaine
            If Texte <> Nothing Then
                Texte = Texte.Replace("&domaine", Environment.UserDomainName)
            End If
            '-computer
            If Texte <> Nothing Then
                Texte = Texte.Replace("&computer", Environment.MachineName)
            End If

            ' Normalises the result so RemplaceFormat and FormatTexte always receive a string.
            If Texte = Nothing Then
                Texte = ""
            End If

            ' Format codes are applied after all macros, so a numeric format works on a value that
            ' came from a row variable.
            Texte = RemplaceFormat(Texte)

            Texte = FormatTexte(Texte)
            Return Texte
        End Function

        ''' <summary>
        ''' Formats the current Texte with mFormat. Text that does not convert to a number is
        ''' returned unchanged. Formats starting with D, M or Y, in any case, treat the number as an
        ''' OLE Automation date; every other non-blank format is a numeric pattern.
        ''' </summary>
        Public Function FormatTexte() As String
            If mFormat.Trim = "" Then
                Return Texte
            Else
                Dim ValDouble As Double
                Try
                    ' Dots become commas before CDbl, which follows the current culture. On a
                    ' culture using a comma as decimal mark, "3.14159" gives 3.14159, and the
                    ' format "0.00" then returns "3,14".
                    ValDouble = CDbl(Texte.Replace(".", ","))
                Catch ex As Exception
                    Return Texte
                End Try

                ' Only the first letter is tested, so "Mois" or "yyyy" select the date path, while
                ' "0.00" or "#,##0" select the numeric path.
                If mFormat.Trim.ToUpper.StartsWith("D") Or mFormat.Trim.ToUpper.StartsWith("M") Or mFormat.Trim.ToUpper.StartsWith("Y") Then
                    Return Format(Date.FromOADate(ValDouble), mFormat.Trim)
                ElseIf mFormat <> "" Then
                    Return Format(ValDouble, mFormat.Trim)
                Else
                    Return Texte
                End If
            End If
        End Function

        ''' <summary>
        ''' Same rules as the parameterless overload, applied to Text; GetTexte calls this one as
        ''' its last step.
        ''' </summary>
        Public Function FormatTexte(ByVal Text As String) As String
            If mFormat.Trim = "" Then
                Return Text
            Else
                Dim ValDouble As Double
                Try
                    ValDouble = CDbl(Text.Replace(".", ","))
                Catch ex As Exception
                    Return Text
                End Try

                If mFormat.Trim.ToUpper.StartsWith("D") Or mFormat.Trim.ToUpper.StartsWith("M") Or mFormat.Trim.ToUpper.StartsWith("Y") Then
                    Return Format(Date.FromOADate(ValDouble), mFormat.Trim)
                ElseIf mFormat <> "" Then
                    Return Format(ValDouble, mFormat.Trim)
                Else
                    Return Text
                End If
            End If
        End Function

        ''' <summary>
        ''' Raises ResFiltre only when mFiltre is set and differs from the last filter raised.
        ''' Clearing the filter resets the memory, so setting the same filter again raises it again.
        ''' </summary>
        Public Sub AppliquerFiltre()
            If mFiltre <> Nothing Then
                If mFiltre <> mLastSyntaxeApplied Then
                    RaiseEvent ResFiltre(mFiltre, Me.IsTitre)
                    mLastSyntaxeApplied = mFiltre
                End If
            Else
                mLastSyntaxeApplied = ""
            End If
        End Sub

        ''' <summary>
        ''' Recomputes Texte from MacroTexte on every call, so date tokens and row values are
        ''' current at draw time. An empty expansion draws nothing.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            Texte = GetTexte(MacroTexte)
            If Texte = "" Then
                Exit Sub
            End If
            Draw(g, Texte, x, y)
        End Sub

        ''' <summary>
        ''' Draws Texte centred at the anchor (x, y), moved by mOffset and by the mPosText shift.
        ''' The transform is applied inside a Save/Restore pair, so the caller's Graphics state
        ''' comes back unchanged.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal Texte As String, ByVal x As Integer, ByVal y As Integer)
            If Texte = "" Then
                Exit Sub
            End If
            Me.Texte = Texte

            ' Measuring happens under the export font; F is then switched to the drawing font, and
            ' switched back to the export font in the non-arc branch before painting.
            F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(F)
            Dim Rect, RForme As Rectangle
            Dim mGraphicsState As Drawing2D.GraphicsState
            Dim Size As SizeF = GetSize(g)
            ' Shapes are built around the origin because TranslateTransform later moves the origin
            ' to the text centre. A size of 120 by 30 gives RForme (-60, -15, 120, 30).
            RForme = New Rectangle(CInt(-Size.Width / 2), CInt(-Size.Height / 2), CInt(Size.Width), CInt(Size.Height))
            Dim d As Integer = CInt(Math.Max(Size.Width, Size.Height))
            ' Square used by Cercle: with the same size, d is 120 and Rect is (-60, -60, 120,
            ' 120).
            Rect = New Rectangle(CInt((-d) / 2), CInt((-d) / 2), d, d)
            F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(F)
            Dim PosText As Point
            ' Arc text hands drawing to the arc object, which receives this texte and the anchor,
            ' so none of the background, border or arrow steps below run. F stays on the drawing
            ' font in this branch.
            If Me.IsArc Then
                Me.Arc.Draw(g, Me, x, y)
            Else
                F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(F)
                PosText = GetDecalagePosition(g)

                ' The leader arrow runs from the displaced text centre back to the anchor. It is
                ' drawn only when there is an offset and the arrow border is enabled, and it is
                ' drawn before the transform, in untransformed coordinates.
                If (Me.mOffset.X <> 0 Or Me.mOffset.Y <> 0) AndAlso Me.mFleche.mBack.Bord.IsBord = True Then
                    Me.mFleche.Draw(g, New PointF(x + Me.mOffset.X + PosText.X, y + Me.mOffset.Y + PosText.Y), New PointF(x, y))
                End If

                ' mRect keeps the unrotated bounds in caller coordinates for IsOnTexte and
                ' GetRegion; it is recalculated on each draw.
                mRect = GetBounds(x, y)
                ' Saving the state lets TranslateTransform's translation and rotation be undone by
                ' Restore at the end of this branch.
                mGraphicsState = g.Save
                TranslateTransform(g, x, y)
                ' The fill is painted before the text and the outline after it, so the border
                ' stays on top of the glyphs.
                Select Case mBackType
                    Case TypeBackground.Rectangle
                        Me.Back.Back.DrawRectangle(g, Rectangle.Round(RForme))
                    Case TypeBackground.Ellipse
                        Me.Back.Back.DrawDisque(g, Rectangle.Round(RForme))
                    Case TypeBackground.Cercle
                        Me.Back.Back.DrawDisque(g, Rectangle.Round(Rect))
                End Select

                DrawTexte(g, RForme)

                Select Case mBackType
                    Case TypeBackground.Rectangle
                        Me.Back.Bord.DrawRectangle(g, Rectangle.Round(RForme))
                    Case TypeBackground.Ellipse
                        Me.Back.Bord.DrawDisque(g, Rectangle.Round(RForme))
                    Case TypeBackground.Cercle
                        Me.Back.Bord.DrawDisque(g, Rectangle.Round(Rect))
                End Select

                ' Restores the transform saved before TranslateTransform, so later drawing on g is
                ' not rotated or shifted.
                g.Restore(mGraphicsState)
            End If

        End Sub

        ''' <summary>
        ''' Title counterpart of Draw(g, x, y): it expands MacroTexte, skips empty text, and
        ''' delegates to DrawTitre.
        ''' </summary>
        Public Sub DrawTitre(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            Texte = GetTexte(MacroTexte)
            If Texte = "" Then
                Exit Sub
            End If
            DrawTitre(g, Texte, x, y)
        End Sub


        ''' <summary>
        ''' Draws into a fixed rectangle without any transform: background fill, text, then border.
        ''' This overload stores the value into MacroTexte, not Texte, and DrawTexte reads Me.Texte.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal Texte As String, ByVal RText As Rectangle)
            If Texte = "" Then
                Exit Sub
            End If
            Me.MacroTexte = Texte

            F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(F)
            Dim Size As SizeF = GetSize(g)
            Dim d As Integer = CInt(Math.Max(Size.Width, Size.Height))
            Back.Back.DrawRectangle(g, Rectangle.Round(RText))
            DrawTexte(g, RText)
            Back.Bord.DrawRectangle(g, Rectangle.Round(RText))
        End Sub

        ''' <summary>
        ''' Like the positioned Draw, but for titles the point comes from the visible clip bounds of
        ''' g unless mPosText is Libre, and the position shift is not applied after rotation.
        ''' </summary>
        Public Sub DrawTitre(ByVal g As Graphics, ByVal Texte As String, ByVal x As Integer, ByVal y As Integer)
            If Texte = "" Then
                Exit Sub
            End If
            Me.Texte = Texte

            F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(F)
            Dim Rect, RForme As Rectangle
            Dim mGraphicsState As Drawing2D.GraphicsState
            Dim Size As SizeF = GetSize(g)
            RForme = New Rectangle(CInt(-Size.Width / 2), CInt(-Size.Height / 2), CInt(Size.Width), CInt(Size.Height))
            Dim d As Integer = CInt(Math.Max(Size.Width, Size.Height))
            Rect = New Rectangle(CInt((-d) / 2), CInt((-d) / 2), d, d)
            F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(F)
            ' GetPositionTitre returns (0, 0) for positions it does not handle, and the check
            ' below then keeps the caller's x and y.
            If mPosText <> TypePositionTexte.Libre Then
                Dim PosTitre As Point = GetPositionTitre(Rectangle.Round(g.VisibleClipBounds))
                ' Both coordinates must be positive. A title placed at the very left or top edge,
                ' where a coordinate is 0, also falls back to the caller's point.
                If PosTitre.X > 0 And PosTitre.Y > 0 Then
                    x = PosTitre.X
                    y = PosTitre.Y
                End If
            End If

            If Me.IsArc Then
                Me.Arc.Draw(g, Me, x, y)
            Else
                F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(F)

                ' The arrow start here has no position shift, unlike Draw, because title placement
                ' already includes the position.
                If (Me.mOffset.X <> 0 Or Me.mOffset.Y <> 0) AndAlso Me.mFleche.mBack.Bord.IsBord = True Then
                    Me.mFleche.Draw(g, New PointF(x + Me.mOffset.X, y + Me.mOffset.Y), New PointF(x, y))
                End If

                mRect = GetBounds(x, y)
                mGraphicsState = g.Save
                ' Uses the window-relative position again rather than x and y, so for non-Libre
                ' titles the transform follows the clip bounds even when x and y were changed
                ' above.
                TranslateTransformTitre(g, x, y)
                Select Case mBackType
                    Case TypeBackground.Rectangle
                        Me.Back.Back.DrawRectangle(g, Rectangle.Round(RForme))
                    Case TypeBackground.Ellipse
                        Me.Back.Back.DrawDisque(g, Rectangle.Round(RForme))
                    Case TypeBackground.Cercle
                        Me.Back.Back.DrawDisque(g, Rectangle.Round(Rect))
                End Select

                DrawTexte(g, RForme)

                Select Case mBackType
                    Case TypeBackground.Rectangle
                        Me.Back.Bord.DrawRectangle(g, Rectangle.Round(RForme))
                    Case TypeBackground.Ellipse
                        Me.Back.Bord.DrawDisque(g, Rectangle.Round(RForme))
                    Case TypeBackground.Cercle
                        Me.Back.Bord.DrawDisque(g, Rectangle.Round(Rect))
                End Select

                g.Restore(mGraphicsState)
            End If
        End Sub

        ''' <summary>
        ''' Draws legend text with no background or border. Arc text is centred on the rectangle:
        ''' RText (10, 20, 100, 40) gives the centre (60, 40).
        ''' </summary>
        Public Sub DrawLegende(ByVal g As Graphics, ByVal Texte As String, ByVal RText As Rectangle)
            If Texte = "" Then
                Exit Sub
            End If
            Me.Texte = Texte
            If Me.IsArc Then
                Me.Arc.Draw(g, Me, CInt(RText.X + RText.Width / 2), CInt(RText.Y + RText.Height / 2))
            Else
                DrawTexte(g, RText)
            End If
        End Sub

        ''' <summary>
        ''' Draws table-cell text filling and outlining RText itself. The align argument is not
        ''' used; alignment comes from Me.Align through DrawTexte.
        ''' </summary>
        Public Sub DrawCellule(ByVal g As Graphics, ByVal Texte As String, ByVal RText As Rectangle, ByVal align As StringAlignment)
            If Texte = "" Then
                Exit Sub
            End If
            Me.Texte = Texte

            If Me.IsArc Then
                Me.Arc.Draw(g, Me, CInt(RText.X + RText.Width / 2), CInt(RText.Y + RText.Height / 2))
            Else
                ' The cell rectangle is used as given, with no rounding or margin, for the fill,
                ' the text and the border.
                Back.Back.DrawRectangle(g, RText)
                DrawTexte(g, RText)
                Back.Bord.DrawRectangle(g, RText)
            End If

        End Sub

        ''' <summary>
        ''' Chooses between plain and tag-aware drawing. If removing startTag and endTag leaves the
        ''' length unchanged, the text has no tags and is drawn in one call; otherwise the tagged
        ''' path gets both the raw and the cleaned text.
        ''' </summary>
        Public Sub DrawTexte(ByVal g As Graphics, ByVal RText As Rectangle)
            Dim SF As New StringFormat
            SF.Alignment = Me.Align
            SF.LineAlignment = StringAlignment.Center
            Dim text As String = GetCleanText(Me.Texte)
            If text.Length = Me.Texte.Length Then
                DrawNormalString(g, RText, SF)
            Else
                DrawTaggedString(g, Me.Texte, text, RText, SF)
            End If
            ' This StringFormat is created here, so it is disposed here; the overload taking SF
            ' leaves disposal to its caller.
            SF.Dispose()
        End Sub

        ''' <summary>
        ''' Same choice as the other DrawTexte overload, but with a caller-owned StringFormat whose
        ''' alignment is used as given.
        ''' </summary>
        Public Sub DrawTexte(ByVal g As Graphics, ByVal RText As Rectangle, ByVal SF As StringFormat)
            Dim text As String = GetCleanText(Me.Texte)
            If text.Length = Me.Texte.Length Then
                DrawNormalString(g, RText, SF)
            Else
                DrawTaggedString(g, Me.Texte, text, RText, SF)
            End If
        End Sub

        ''' <summary>
        ''' Paints Me.Texte in RText under the export font and restores the drawing font at the end.
        ''' Large bordered text is outlined as a path; otherwise the border is a halo of offset
        ''' copies drawn behind the text.
        ''' </summary>
        Private Sub DrawNormalString(ByVal g As Graphics, ByVal RText As Rectangle, ByVal SF As StringFormat)
            F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(F)



            ' Anti-aliasing is set on g and left set, so it affects whatever the caller draws
            ' afterwards.
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit

            'Ajout dessin bord pour Police de taille importante
            If ((Me.F.Size > 18) And Me.BackTexte.Bord.IsBord) Then
                ' Above 18 points with a border, the glyphs become a GraphicsPath so the fill and
                ' the outline follow the exact glyph shapes, instead of using the offset-copy halo
                ' below.
                Dim chemin As New System.Drawing.Drawing2D.GraphicsPath
                'On utilise GraphicsPath.AddString (au lieu de Grahics.DrawString)
                chemin.AddString(Me.Texte, Me.F.FontFamily, CType(Me.F.Style, Integer), Me.F.Size, RText, SF)

                'Application du fond avec coloration (transparence acceptée)
                Me.BackTexte.Back.Draw(g, chemin)
                ' The outline is drawn after the fill so it stays visible over it.
                Me.BackTexte.Bord.Draw(g, chemin, True)

                chemin.Dispose()
            Else
                If Me.BackTexte.Bord.IsBord Then
                    ' The halo brush combines the border colour with its opacity; the text itself
                    ' is drawn afterwards with the background brush.
                    Dim bBord As New SolidBrush(OpacityColor(Me.BackTexte.Bord.Color1, CShort(Me.BackTexte.Bord.Opacite)))

                    For I As Integer = 1 To CInt(Me.BackTexte.Bord.DWidth1)

                        ' The rectangle is rebuilt from RText for each ring, so each ring's
                        ' offsets start from the original position and do not add up across rings.
                        Dim RTextBord As RectangleF = CType(RText, RectangleF)
                        RTextBord.Offset(-I, -I)
                        g.DrawString(Me.Texte, F, bBord, RTextBord, SF)
                        RTextBord.Offset(0, I)
                        g.DrawString(Me.Texte, F, bBord, RTextBord, SF)
                        RTextBord.Offset(0, I)
                        g.DrawString(Me.Texte, F, bBord, RTextBord, SF)

                        RTextBord.Offset(I, 0)
                        g.DrawString(Me.Texte, F, bBord, RTextBord, SF)
                        RTextBord.Offset(I, 0)
                        g.DrawString(Me.Texte, F, bBord, RTextBord, SF)

                        RTextBord.Offset(0, -I)
                        g.DrawString(Me.Texte, F, bBord, RTextBord, SF)
                        RTextBord.Offset(0, -I)
                        g.DrawString(Me.Texte, F, bBord, RTextBord, SF)

                        RTextBord.Offset(-I, 0)
                        g.DrawString(Me.Texte, F, bBord, RTextBord, SF)


                    Next
                End If

                ' The main text is drawn last, on top of the halo, with the brush of the text
                ' background for this rectangle.
                g.DrawString(Me.Texte, F, Me.BackTexte.Back.GetBrush(RText), RText, SF)
            End If


            ' Switches F back to the drawing font, which callers such as Draw expect after
            ' painting.
            F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(F)
        End Sub

        ''' <summary>
        ''' Removes every startTag and endTag occurrence; Nothing in gives Nothing out.
        ''' </summary>
        Private Function GetCleanText(ByVal text As String) As String
            Dim cleanText As String

            If text Is Nothing Then
                Return Nothing
            End If

            cleanText = text.Replace(startTag, "")
            cleanText = cleanText.Replace(endTag, "")
            Return cleanText
        End Function

        ''' <summary>
        ''' Returns the spans between startTag and endTag as positions in the text with tags
        ''' removed. startIndex counts the tag characters already removed, so each range start is
        ''' shifted left by that amount.
        ''' </summary>
        Private Function GetCharacterRanges(ByVal text As String) As List(Of CharacterRange)
            Dim currentPos As Integer = 0
            Dim startIndex As Integer = 0

            Dim endIndex As Integer
            Dim localStart As Integer    ' Start after removing previous tags
            Dim localLength As Integer
            Dim ranges As New List(Of CharacterRange)

            ' Loops until no further start tag is found.
            While currentPos < text.Length
                currentPos = text.IndexOf(startTag, currentPos)
                If (currentPos < 0) Then
                    Exit While
                End If
                ' A start tag without an end tag after it is skipped one character at a time until
                ' the search runs out.
                If (text.IndexOf(endTag, currentPos) > currentPos) Then
                    endIndex = text.IndexOf(endTag, currentPos)
                    localStart = currentPos - startIndex
                    ' This reduces to endIndex minus currentPos minus startTag.Length, the number
                    ' of characters between the two tags. With a start tag at 5 and the end tag at
                    ' 5 + startTag.Length + 4, the length is 4.
                    localLength = endIndex - startIndex - startTag.Length - localStart
                    ranges.Add(New CharacterRange(localStart, localLength))
                    currentPos = endIndex + startTag.Length
                    ' Every completed pair removes one start and one end tag from the clean text,
                    ' which later ranges must allow for.
                    startIndex += startTag.Length + endTag.Length
                Else
                    ' Moves past a lone start tag so the search does not stop on it forever.
                    currentPos += 1
                End If
            End While
            Return ranges
        End Function

        ' Draws the tagged string with a bold emphasis on text between tags
        Private Sub DrawTaggedString(ByVal g As Graphics, ByVal text As String, ByVal cleanString As String, ByVal layoutRect As RectangleF, ByVal stringFormat As StringFormat)
            ' GDI+ accepts at most 32 measurable character ranges per StringFormat, so both the
            ' bold ranges and the per-character ranges are handled in groups of up to 32.
            Const maxID As Integer = 32
            ' One brush for every letter, taken from the text background and sized to the layout
            ' rectangle.
            Dim textBrush As Brush = BackTexte.Back.GetBrush(layoutRect)
            Dim boldRanges As List(Of CharacterRange) = GetCharacterRanges(text)

            Dim charRanges As New List(Of CharacterRange)
            ' Builds one single-character range per clean character so each letter can be measured
            ' and drawn on its own.
            For I As Integer = 0 To cleanString.Length - 1
                charRanges.Add(New CharacterRange(I, 1))
            Next

            Dim start As Integer = 0
            Dim total As Integer = boldRanges.Count
            ' The bold variant keeps the family and size of F but forces the Bold style, dropping
            ' italic or underline.
            Dim boldFont As New Font(Me.F.FontFamily, Me.F.Size, FontStyle.Bold)
            Try
                Do
                    ' Calculate the size of the chunk we'll measure and draw in this loop
                    Dim currentLength As Integer = Math.Min(total, maxID)
                    ' Takes the next group of up to 32 bold ranges; with no ranges the group is
                    ' empty and every letter is drawn regular.
                    Dim currentRanges As List(Of CharacterRange) = boldRanges.GetRange(start, currentLength)
                    Dim currentRangeCount As Integer = currentRanges.Count
                    stringFormat.SetMeasurableCharacterRanges(currentRanges.ToArray())

                    ' Measure the current chunk
                    Dim ranges As Region() = g.MeasureCharacterRanges(cleanString, Me.F, layoutRect, stringFormat)

                    ' Rather than drawing now, we'll merge the character ranges and measured regions
                    ' of this chunk with those of the previous chunks so that the whole string is drawn 
                    ' at once.
                    Dim mergedRanges As New List(Of CharacterRange)
                    Dim mergedRegions As New List(Of Region)
                    ' Measures every character in groups of 32 on a cloned StringFormat, so the
                    ' caller's format keeps the bold ranges measured above.
                    For I As Integer = 0 To cleanString.Length - 1 Step maxID
                        Dim rangeCount As Integer = Math.Min(cleanString.Length - I, maxID)
                        Dim range As List(Of CharacterRange) = charRanges.GetRange(I, rangeCount)

                        ' Calulate the measureable ranges for this letter
                        Dim sf As StringFormat = CType(stringFormat.Clone, StringFormat)
                        sf.SetMeasurableCharacterRanges(range.ToArray())

                        Dim measured As Region() = g.MeasureCharacterRanges(cleanString, Me.F, layoutRect, sf)

                        ' Merge the resutls
                        For J As Integer = 0 To range.Count - 1
                            mergedRanges.Add(range.Item(J))
                            mergedRegions.Add(measured(J))
                        Next
                    Next

                    ' Now use the merged results from all previous loops to draw the string
                    For I As Integer = 0 To mergedRegions.Count - 1
                        ' A letter is drawn bold when its measured box intersects any bold region
                        ' of the current group.
                        Dim added As Boolean = False
                        Dim bounds As RectangleF = mergedRegions.Item(I).GetBounds(g)
                        For J As Integer = 0 To currentRangeCount - 1
                            Dim rbounds As RectangleF = ranges(J).GetBounds(g)
                            If bounds.IntersectsWith(rbounds) Then
                                added = True
                                Exit For
                            End If
                        Next

                        ' Each letter box grows by two fifths of the font size on every side so
                        ' the centred letter is not clipped. A 10-point font adds 4 units per
                        ' side.
                        Dim inflate As New SizeF(2.0F * Me.F.Size / 5.0F, 2.0F * Me.F.Size / 5.0F)
                        bounds.Inflate(inflate)
                        Dim sf As New StringFormat
                        sf.Alignment = StringAlignment.Center
                        sf.LineAlignment = StringAlignment.Center
                        Dim localfont As Font = CType(Me.F.Clone, Font)
                        ' localfont starts as a clone of F and is replaced by the shared bold font
                        ' for letters inside a bold span.
                        If added Then
                            localfont = boldFont
                        End If

                        ' The letter is taken at start plus I, so with more than 32 bold ranges a
                        ' later pass reads letters shifted by the number of ranges already
                        ' handled.
                        Dim letter As String = cleanString.Substring(start + I, 1)

                        ' The same eight-neighbour halo as DrawNormalString, applied to each
                        ' letter in its own box.
                        If BackTexte.Bord.IsBord Then
                            Dim bBord As New SolidBrush(OpacityColor(BackTexte.Bord.Color1, CShort(BackTexte.Bord.Opacite)))

                            For K As Integer = 1 To CInt(BackTexte.Bord.DWidth1)

                                Dim RTextBord As RectangleF = bounds
                                RTextBord.Offset(-K, -K)
                                g.DrawString(letter, localfont, bBord, RTextBord, sf)
                                RTextBord.Offset(0, K)
                                g.DrawString(letter, localfont, bBord, RTextBord, sf)
                                RTextBord.Offset(0, K)
                                g.DrawString(letter, localfont, bBord, RTextBord, sf)

                                RTextBord.Offset(K, 0)
                                g.DrawString(letter, localfont, bBord, RTextBord, sf)
                                RTextBord.Offset(K, 0)
                                g.DrawString(letter, localfont, bBord, RTextBord, sf)

                                RTextBord.Offset(0, -K)
                                g.DrawString(letter, localfont, bBord, RTextBord, sf)
                                RTextBord.Offset(0, -K)
                                g.DrawString(letter, localfont, bBord, RTextBord, sf)

                                RTextBord.Offset(-K, 0)
                                g.DrawString(letter, localfont, bBord, RTextBord, sf)


                            Next
                        End If
                        ' Each letter is drawn centred in its inflated box, so spacing comes from
                        ' the layout measurement and not from DrawString.
                        g.DrawString(letter, localfont, textBrush, bounds, sf)
                    Next
                    ' Advances to the next group of bold ranges; the loop ends once all have been
                    ' handled. Any exception ends the drawing silently, leaving whatever was
                    ' already painted.
                    start += currentLength
                    total -= currentLength
                Loop While total > 0
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Looks for "&lt;B&gt;" ... "&lt;/B&gt;" pairs, case-insensitively, in Me.Texte and
        ''' records where they start and end. With no pair, or when F is already bold, it paints
        ''' like DrawNormalString.
        ''' </summary>
        Public Sub DrawTexteWithBold(ByVal g As Graphics, ByVal RText As Rectangle, ByVal SF As StringFormat)
            F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(F)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit

            Dim LigneTexteEnGras As New MyRowIDArray
            Dim LigneTexteEnFin As New MyRowIDArray
            Dim IndexDebut As Integer = 0
            Dim IndexFin As Integer

            ' Each search starts from the last "</B>" found, so nested or overlapping tags are
            ' recorded in order of appearance.
            While Me.Texte.ToUpper.IndexOf("<B>", IndexDebut) > -1
                ' The closing tag is searched from one character after "<B>", so a "</B>" placed
                ' before the opening tag is not paired with it.
                IndexFin = Me.Texte.ToUpper.IndexOf("<B>", IndexDebut) + 1
                If Me.Texte.ToUpper.IndexOf("</B>", IndexFin) > -1 Then
                    LigneTexteEnGras.Add(Me.Texte.ToUpper.IndexOf("<B>", IndexDebut))
                    LigneTexteEnFin.Add(Me.Texte.ToUpper.IndexOf("</B>", IndexFin))

                    IndexDebut = Me.Texte.ToUpper.IndexOf("</B>", IndexFin)
                Else
                    Exit While
                End If
            End While


            ' The pair-based path runs only when F is not already bold and the first tag is not at
            ' position 0.
            If LigneTexteEnGras.Count > 0 And F.Style <> FontStyle.Bold Then
                If LigneTexteEnGras.Item(0) > 0 Then
                    Dim Lignes() As String = Me.Texte.Split(CChar(vbCr))
                    Dim Index As Integer = 0

                    Dim yStart As Integer = 0
                    Dim FSize As SizeF


                    For j As Integer = 0 To Lignes.Length - 1
                        Dim Gras As Boolean = False

                        For I As Integer = 0 To LigneTexteEnGras.Count - 1
                            If (LigneTexteEnGras.Item(I) > Index And LigneTexteEnGras.Item(I) < Index + Lignes(j).Length) Or _
                                (LigneTexteEnFin.Item(I) > Index And LigneTexteEnFin.Item(I) < Index + Lignes(j).Length) Then
                                Gras = True
                            End If
                        Next

                        FSize = g.MeasureString(Me.Texte, F)

                        Dim Rect As New RectangleF(CSng(RText.X), CSng(RText.Y + yStart), CSng(RText.Width), FSize.Height)

                        yStart = CInt(yStart + FSize.Height)
                        Index += Lignes(j).Length
                    Next

                End If
            Else
                ' Same painting as DrawNormalString: a glyph path for bordered text above 18
                ' points, otherwise a halo of offset copies drawn under the text.
                If ((Me.F.Size > 18) And Me.BackTexte.Bord.IsBord) Then
                    Dim chemin As New System.Drawing.Drawing2D.GraphicsPath
                    chemin.AddString(Me.Texte, Me.F.FontFamily, CType(Me.F.Style, Integer), Me.F.Size, RText, SF)

                    Me.BackTexte.Back.Draw(g, chemin)
                    Me.BackTexte.Bord.Draw(g, chemin, True)

                    chemin.Dispose()
                Else
                    If Me.BackTexte.Bord.IsBord Then
                        Dim bBord As New SolidBrush(OpacityColor(Me.BackTexte.Bord.Color1, CShort(Me.BackTexte.Bord.Opacite)))

                        For I As Integer = 1 To CInt(Me.BackTexte.Bord.DWidth1)

                            Dim RTextBord As RectangleF = CType(RText, RectangleF)
                            RTextBord.Offset(-I, -I)
                            g.DrawString(Me.Texte, F, bBord, RTextBord, SF)
                            RTextBord.Offset(0, I)
                            g.DrawString(Me.Texte, F, bBord, RTextBord, SF)
                            RTextBord.Offset(0, I)
                            g.DrawString(Me.Texte, F, bBord, RTextBord, SF)

                            RTextBord.Offset(I, 0)
                            g.DrawString(Me.Texte, F, bBord, RTextBord, SF)
                            RTextBord.Offset(I, 0)
                            g.DrawString(Me.Texte, F, bBord, RTextBord, SF)

                            RTextBord.Offset(0, -I)
                            g.DrawString(Me.Texte, F, bBord, RTextBord, SF)
                            RTextBord.Offset(0, -I)
                            g.DrawString(Me.Texte, F, bBord, RTextBord, SF)

                            RTextBord.Offset(-I, 0)
                            g.DrawString(Me.Texte, F, bBord, RTextBord, SF)


                        Next
                    End If

                    g.DrawString(Me.Texte, F, Me.BackTexte.Back.GetBrush(RText), RText, SF)
                End If
            End If

            F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(F)

        End Sub

        ''' <summary>
        ''' Returns F for any index, so every character would use the same font.
        ''' </summary>
        Function GetFontChar(ByVal index As String) As Font

            Return F

        End Function

        ''' <summary>
        ''' Prepares g and SF for printing Me.Texte in RText under the export font, with word
        ''' trimming, and restores the drawing font at the end.
        ''' </summary>
        Public Sub PrintTexte(ByVal g As Graphics, ByVal RText As Rectangle, ByVal SF As StringFormat)

            F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontExport(F)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit

            Dim iFontHeight As Single = F.GetHeight(g)
            Dim strText As String = Me.Texte

            ' Create Rectangle For Texte 
            Dim rectText As New RectangleF
            rectText.X = CSng(RText.X)
            rectText.Y = CSng(RText.Y)
            rectText.Width = CSng(RText.Width)
            rectText.Height = CSng(RText.Height)

            ' Set word wrap
            With SF
                ' Trimming by word makes text that overflows RText end at a whole word.
                .Trimming = StringTrimming.Word
                .SetMeasurableCharacterRanges(Nothing)
            End With

            ' Declare a new font 
            Dim objNewFont As Font
            'Color
            Dim textBrush As Brush
            textBrush = BackTexte.Back.GetBrush(RText)
            For I As Integer = 0 To strText.Length - 1
                objNewFont = GetFontChar(CStr(I))

            Next


            F = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetFontDessin(F)

        End Sub

        ''' <summary>
        ''' Returns the line that holds character index in St, counting each line as its length plus
        ''' two for a CR LF pair. For "ab" &amp; vbCrLf &amp; "cd", index 1 gives 0 and index 4
        ''' gives 1; an index past the end gives -1.
        ''' </summary>
        Function GetLine(ByVal index As Integer, ByVal St As String) As Integer

            Dim Lignes() As String = St.Split(CChar(vbCr))
            Dim lenLignes As Integer = 0

            For I As Integer = 0 To Lignes.Length - 1
                ' Splitting on CR alone leaves the LF at the start of the next line, which is then
                ' counted in that line's length.
                lenLignes += Lignes(I).Length + 2
                If index < lenLignes Then
                    Return I
                End If
            Next

            Return -1

        End Function

        ''' <summary>
        ''' Hit test for titles only, using mRect from the last draw or GetBoundsForme call.
        ''' Non-titles and labels with no text never report a hit.
        ''' </summary>
        Public Function IsOnTexte(ByVal PositionSouris As Point) As Boolean
            If Me.IsTitre AndAlso (Me.MacroTexte <> "" Or Me.Texte <> "") Then

                Select Case mBackType
                    Case TypeBackground.Rectangle
                        ' The rectangle test ignores Angle; rotated text is tested against its
                        ' unrotated box.
                        If mRect.Contains(PositionSouris.X, PositionSouris.Y) Then
                            Return True
                        End If
                    Case TypeBackground.Ellipse
                        Dim chemin As New System.Drawing.Drawing2D.GraphicsPath
                        chemin.AddEllipse(mRect)
                        If chemin.IsVisible(PositionSouris) Then
                            chemin.Dispose()
                            Return True
                        End If

                    Case TypeBackground.Cercle
                        ' Rebuilds the same centred square as GetBoundsForme, so the circle hit
                        ' area matches the drawn circle.
                        Dim d As Integer = CInt(Math.Max(mRect.Width, mRect.Height))
                        Dim RectForme As New Rectangle(CInt(mRect.X + mRect.Width / 2 - d / 2), CInt(mRect.Y + mRect.Height / 2 - d / 2), d, d)
                        Dim chemin As New System.Drawing.Drawing2D.GraphicsPath
                        chemin.AddEllipse(RectForme)
                        If chemin.IsVisible(PositionSouris) Then
                            chemin.Dispose()
                            Return True
                        End If
                End Select
            End If
            Return False
        End Function

        Public Function GetSize() As SizeF
            Return mSize
        End Function

        ''' <summary>
        ''' Returns the area covered by the shape at anchor (x, y) and updates mRect. For Cercle,
        ''' mRect (10, 20, 100, 40) gives the square (10, -10, 100, 100) centred on the same point.
        ''' </summary>
        Public Function GetBoundsForme(ByVal x As Integer, ByVal y As Integer) As Rectangle

            Select Case mBackType
                Case TypeBackground.Rectangle, TypeBackground.Ellipse
                    mRect = GetBounds(x, y)
                    Return mRect
                Case TypeBackground.Cercle
                    mRect = GetBounds(x, y)
                    Dim d As Integer = CInt(Math.Max(mRect.Width, mRect.Height))
                    Dim RectForme As New Rectangle(CInt(mRect.X + mRect.Width / 2 - d / 2), CInt(mRect.Y + mRect.Height / 2 - d / 2), d, d)
                    Return RectForme
            End Select
            ' Reached only for a mBackType outside the enum, giving an empty rectangle.
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns a rectangle of the cached mSize centred on the anchor plus mOffset plus the
        ''' position shift. Unlike GetDecalagePosition it uses mSize and does not measure again.
        ''' </summary>
        Public Function GetBounds(ByVal x As Integer, ByVal y As Integer) As Rectangle
            ' The gap between anchor and text is twice the border width. A width of 1.5 gives Bord
            ' 3.
            Dim Bord As Integer = CInt(Me.Back.Bord.DWidth1 * 2)
            Dim Offset As Point
            Select Case mPosText
                Case TypePositionTexte.Centre
                    Offset = New Point(0, 0)
                Case TypePositionTexte.Bas
                    Offset = New Point(0, CInt(mSize.Height / 2 + Bord))
                Case TypePositionTexte.Haut
                    Offset = New Point(0, CInt(-Bord - mSize.Height / 2))
                Case TypePositionTexte.Droite
                    Offset = New Point(CInt(Bord + mSize.Width / 2), 0)
                Case TypePositionTexte.Gauche
                    Offset = New Point(CInt(-Bord - mSize.Width / 2), 0)

                Case TypePositionTexte.BasGauche
                    Offset = New Point(CInt(-Bord - mSize.Width / 2), CInt(mSize.Height / 2 + Bord))
                Case TypePositionTexte.HautGauche
                    Offset = New Point(CInt(-Bord - mSize.Width / 2), CInt(-Bord - mSize.Height / 2))
                Case TypePositionTexte.BasDroite
                    Offset = New Point(CInt(Bord + mSize.Width / 2), CInt(mSize.Height / 2 + Bord))
                Case TypePositionTexte.HautDroite
                    Offset = New Point(CInt(Bord + mSize.Width / 2), CInt(-Bord - mSize.Height / 2))
            End Select

            ' With mSize 80 by 20, Bord 3, Bas, anchor (100, 50) and no offset, the shift is (0,
            ' 13) and the rectangle is (60, 53, 80, 20).
            Dim R As New Rectangle(CInt(x + Me.mOffset.X - mSize.Width / 2 + Offset.X), CInt(y + Me.mOffset.Y - mSize.Height / 2 + Offset.Y), CInt(mSize.Width), CInt(mSize.Height))

            Return R
        End Function

        ''' <summary>
        ''' Places a title inside R using only R's width and height, so the result is relative to
        ''' R's origin. With R 800 by 600, size 80 by 20 and Bord 2, BasDroite gives (758, 588).
        ''' </summary>
        Public Function GetPositionTitre(ByVal R As Rectangle) As Point
            Dim S As SizeF = Me.mSize
            Dim Bord As Integer = CInt(Me.Back.Bord.DWidth1 * 2)
            Select Case mPosText
                Case TypePositionTexte.Libre
                    ' Libre returns (0, 0), which DrawTitre treats as keep the caller's point.
                    Return CType(Nothing, Point)
                Case TypePositionTexte.Centre
                    Return New Point(CInt(R.Width / 2), CInt(R.Height / 2))
                Case TypePositionTexte.Bas
                    Return New Point(CInt(R.Width / 2), CInt(R.Height - S.Height / 2 - Bord))
                Case TypePositionTexte.Haut
                    Return New Point(CInt(R.Width / 2), CInt(S.Height / 2 + Bord))
                Case TypePositionTexte.Droite
                    ' Only Droite adds mOffset.X here; TranslateTransformTitre adds the offset
                    ' again when it builds the transform.
                    Return New Point(CInt(R.Width - S.Width / 2 - Bord + Me.mOffset.X), CInt(R.Height / 2))
                Case TypePositionTexte.Gauche
                    Return New Point(CInt(S.Width / 2 + Bord), CInt(R.Height / 2))

                Case TypePositionTexte.BasGauche
                    Return New Point(CInt(S.Width / 2 + Bord), CInt(R.Height - S.Height / 2 - Bord))
                Case TypePositionTexte.HautGauche
                    Return New Point(CInt(S.Width / 2 + Bord), CInt(S.Height / 2 + Bord))
                Case TypePositionTexte.BasDroite
                    Return New Point(CInt(R.Width - S.Width / 2 - Bord), CInt(R.Height - S.Height / 2 - Bord))
                Case TypePositionTexte.HautDroite
                    Return New Point(CInt(R.Width - S.Width / 2 - Bord), CInt(S.Height / 2 + Bord))
            End Select

            Return New Point(0, 0)
        End Function

        ''' <summary>
        ''' Same shifts as GetBounds, but from a size measured on g, so it can be used before mSize
        ''' is refreshed. Draw adds it to the arrow start point.
        ''' </summary>
        Public Function GetDecalagePosition(ByVal g As Graphics) As Point
            Dim S As SizeF = GetSize(g)
            Dim Bord As Integer = CInt(Me.Back.Bord.DWidth1 * 2)
            Select Case mPosText
                Case TypePositionTexte.Centre
                    Return Nothing
                Case TypePositionTexte.Bas
                    Return New Point(0, CInt(S.Height / 2 + Bord))
                Case TypePositionTexte.Haut
                    Return New Point(0, CInt(-Bord - S.Height / 2))
                Case TypePositionTexte.Droite
                    Return New Point(CInt(Bord + S.Width / 2), 0)
                Case TypePositionTexte.Gauche
                    Return New Point(CInt(-Bord - S.Width / 2), 0)

                Case TypePositionTexte.BasGauche
                    Return New Point(CInt(-Bord - S.Width / 2), CInt(S.Height / 2 + Bord))
                Case TypePositionTexte.HautGauche
                    Return New Point(CInt(-Bord - S.Width / 2), CInt(-Bord - S.Height / 2))
                Case TypePositionTexte.BasDroite
                    Return New Point(CInt(Bord + S.Width / 2), CInt(S.Height / 2 + Bord))
                Case TypePositionTexte.HautDroite
                    Return New Point(CInt(Bord + S.Width / 2), CInt(-Bord - S.Height / 2))
            End Select

            Return New Point(0, 0)
        End Function

        ''' <summary>
        ''' Returns the bounds from GetBounds rotated by -Angle about their centre, the same turn
        ''' TranslateTransform applies, so the region covers the drawn text.
        ''' </summary>
        Public Function GetRegion(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer) As Region
            Dim S As SizeF = GetSize(g)

            Dim R As Rectangle = GetBounds(x, y)
            Dim Bord As Integer = CInt(Me.Back.Bord.DWidth1 * 2)
            'rotate
            Dim matrix As New System.Drawing.Drawing2D.Matrix
            matrix.Translate(CSng(R.X + R.Width / 2), CSng(R.Y + R.Height / 2))
            ' CShort rounds the angle to whole degrees and throws OverflowException for values
            ' outside the Short range.
            matrix.Rotate(CShort(-Angle))
            Dim RText As New Rectangle(CInt(-R.Width / 2), CInt(-R.Height / 2), CInt(R.Width), CInt(R.Height))
            Dim regionTexte As New Region(RText)
            'Région transformée
            regionTexte.Transform(matrix)
            Return regionTexte

        End Function

        ''' <summary>
        ''' Multiplies onto g a transform that moves the origin to the text centre. Matrix
        ''' operations are prepended, so a local point is first shifted by position, then rotated,
        ''' then moved by mOffset and finally by the anchor; the position shift therefore turns with
        ''' the text.
        ''' </summary>
        Public Sub TranslateTransform(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            Dim S As SizeF = GetSize(g)
            Dim Bord As Integer = CInt(Me.Back.Bord.DWidth1 * 2)

            Dim m As New System.Drawing.Drawing2D.Matrix

            m.Translate(x, y)
            m.Translate(Me.mOffset.X, Me.mOffset.Y)
            m.Rotate(CShort(-Angle))
            ' Centre leaves the origin on the anchor; the Reseaux values and Libre also fall
            ' through with no shift.
            Select Case mPosText
                Case TypePositionTexte.Centre
                Case TypePositionTexte.Bas
                    m.Translate(0, S.Height / 2 + Bord)
                Case TypePositionTexte.Haut
                    m.Translate(0, -Bord - S.Height / 2)
                Case TypePositionTexte.Droite
                    m.Translate(Bord + S.Width / 2, 0)
                Case TypePositionTexte.Gauche
                    m.Translate(-Bord - S.Width / 2, 0)

                Case TypePositionTexte.BasGauche
                    m.Translate(-Bord - S.Width / 2, S.Height / 2 + Bord)
                Case TypePositionTexte.HautGauche
                    m.Translate(-Bord - S.Width / 2, -Bord - S.Height / 2)
                Case TypePositionTexte.BasDroite
                    m.Translate(Bord + S.Width / 2, S.Height / 2 + Bord)
                Case TypePositionTexte.HautDroite
                    m.Translate(Bord + S.Width / 2, -Bord - S.Height / 2)
            End Select
            ' MultiplyTransform combines this with the transform already on g, so the text is
            ' placed within whatever transform the caller set.
            g.MultiplyTransform(m)

        End Sub

        ''' <summary>
        ''' Title transform: the origin goes to the window-relative point from GetPositionTitre, or
        ''' to (x, y) for Libre, then mOffset is added and the text is rotated, with no extra
        ''' position shift.
        ''' </summary>
        Public Sub TranslateTransformTitre(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            Dim S As SizeF = GetSize(g)
            Dim Bord As Integer = CInt(Me.Back.Bord.DWidth1 * 2)

            Dim m As New System.Drawing.Drawing2D.Matrix

            If mPosText = TypePositionTexte.Libre Then
                m.Translate(x, y)
            Else
                Dim Pos As Point = GetPositionTitre(Rectangle.Round(g.VisibleClipBounds))
                m.Translate(Pos.X, Pos.Y)
            End If
            m.Translate(Me.mOffset.X, Me.mOffset.Y)
            m.Rotate(CShort(-Angle))
            g.MultiplyTransform(m)

        End Sub


#End Region
#Region "Fichier"

        Public Shared Function HasNom(ByVal Op As Config.MyOption) As Boolean
            Return HasNom(Op, "")
        End Function

        ''' <summary>
        ''' Reports whether the option carries a Prefix &amp; "NOM" argument. With Prefix "FOND" the
        ''' key becomes "FONDNOM".
        ''' </summary>
        Public Shared Function HasNom(ByVal Op As Config.MyOption, ByVal Prefix As String) As Boolean
            If Op.Args.Item(Prefix & "NOM").IsInit Then
                Return True
            End If
            Return False
        End Function

        Public Shared Function GetNom(ByVal Op As Config.MyOption) As MyTexte
            Return GetNom(Op, "")
        End Function

        ''' <summary>
        ''' Opens the preset named by the Prefix &amp; "NOM" argument; an unknown name gives
        ''' whatever Open returns, which can be Nothing.
        ''' </summary>
        Public Shared Function GetNom(ByVal Op As Config.MyOption, ByVal Prefix As String) As MyTexte
            Dim Nom As String = Op.Args.Item(Prefix & "NOM").GetString("")
            Dim Texte As MyTexte = MyTexte.Open(Nom)
            Return Texte
        End Function

        Public Shared Function GetTexteFromOption(ByVal Op As Config.MyOption, ByVal Defaut As MyTexte) As MyTexte
            Return GetTexteFromOption(Op, "", Defaut)
        End Function

        ''' <summary>
        ''' Changes the instance passed as Defaut and returns it, filling the background from the
        ''' Prefix options and the arrow from Prefix &amp; "FLECHE".
        ''' </summary>
        Public Shared Function GetTexteBackFromOption(ByVal Op As Config.MyOption, ByVal Prefix As String, ByVal Defaut As MyTexte) As MyTexte
            Dim Txt As MyTexte = Defaut

            Txt.Back = MyPathBackground.GetFromOption(Op, Prefix, Txt.Back, True)
            Txt.mFleche.mBack = MyPathBackground.GetFromOption(Op, Prefix & "FLECHE", Txt.mFleche.mBack, True)

            Return Txt
        End Function

        '****************************************
        '*Fonctions de gestion des fichiers Binaire
        '****************************************
        Public Sub WriteBytes(ByVal FW As System.IO.BinaryWriter)
            Dim B() As Byte

            ' Four 255 bytes open the record and four more close it; any reader of this layout
            ' depends on the exact field order and widths written here.
            FW.Write(CType(255, Byte))
            FW.Write(CType(255, Byte))
            FW.Write(CType(255, Byte))
            FW.Write(CType(255, Byte))

            ' Strings are written as a Short length followed by two bytes per character, in the
            ' order MacroTexte, Texte, mFormat, then the font name.
            WriteStringBytes(FW, Me.MacroTexte)

            WriteStringBytes(FW, Me.Texte)
            WriteStringBytes(FW, Me.mFormat)


            WriteStringBytes(FW, Me.F.Name)
            ' The font size is written as a Double, eight bytes, even though Font.Size is a
            ' Single.
            FW.Write(BitConverter.GetBytes(CDbl(Me.F.Size)))
            FW.Write(BitConverter.GetBytes(CType(Me.F.Style, Short)))
            FW.Write(BitConverter.GetBytes(CType(Me.Align, Short)))
            FW.Write(BitConverter.GetBytes(Me.Angle))
            FW.Write(BitConverter.GetBytes(CType(Me.mPosText, Short)))
            FW.Write(BitConverter.GetBytes(CType(Me.mBackType, Short)))
            ' CShort throws OverflowException for offsets, margins or sizes outside -32768 to
            ' 32767, and rounds fractional sizes.
            FW.Write(BitConverter.GetBytes(CShort(Me.mOffset.X)))
            FW.Write(BitConverter.GetBytes(CShort(Me.mOffset.Y)))
            FW.Write(BitConverter.GetBytes(CShort(Me.mMarge.Width)))
            FW.Write(BitConverter.GetBytes(CShort(Me.mMarge.Height)))
            FW.Write(BitConverter.GetBytes(CShort(Me.mSize.Width)))
            FW.Write(BitConverter.GetBytes(CShort(Me.mSize.Height)))

            ' Eight flags packed into one byte; only the first two slots carry IsTitre and IsArc,
            ' the rest stay False.
            Dim b1(7) As Boolean
            b1(0) = Me.IsTitre
            b1(1) = Me.IsArc
            FW.Write(MyConvert.BoolToByte(b1))

            ' One 100-byte buffer is reused for the three backgrounds without being cleared, so
            ' bytes not overwritten by a later SetBytes keep the earlier block's values.
            Dim B2(99) As Byte

            ' Text background, then the main background, then the arrow background, each filled by
            ' its fill then its border.
            Me.BackTexte.Back.SetBytes(B2) : Me.BackTexte.Bord.SetBytes(B2) : FW.Write(B2)
            Me.Back.Back.SetBytes(B2) : Me.Back.Bord.SetBytes(B2) : FW.Write(B2)
            Me.mFleche.mBack.Back.SetBytes(B2) : Me.mFleche.mBack.Bord.SetBytes(B2) : FW.Write(B2)

            ' The arc writes its own bytes in the middle of the record.
            Me.Arc.WriteBytes(FW)

            ' A block of 100 zero bytes before the closing marker.
            ReDim B(99)
            FW.Write(B)
            FW.Write(CType(255, Byte))
            FW.Write(CType(255, Byte))
            FW.Write(CType(255, Byte))
            FW.Write(CType(255, Byte))
        End Sub

        ''' <summary>
        ''' Writes Str as a Short length and then each character as a two-byte Char. On a
        ''' little-endian machine "Ab" gives 02 00 41 00 62 00. Nothing, or a string longer than
        ''' 32767 characters, throws.
        ''' </summary>
        Public Sub WriteStringBytes(ByVal FW As System.IO.BinaryWriter, ByVal Str As String)
            Dim cB() As Byte
            FW.Write(BitConverter.GetBytes(CType(Str.Length, Short)))
            For j As Integer = 0 To Str.Length - 1
                ' Each character is cut out as a one-character string and converted back to Char
                ' before being written.
                cB = BitConverter.GetBytes(CType(Str.Substring(j, 1), Char))
                FW.Write(cB)
            Next
        End Sub

        ''' <summary>
        ''' Reverse of WriteStringBytes: reads a Short length and that many two-byte characters
        ''' starting at Index, stores them in Str and returns the index after the string. Index 10
        ''' with length 2 returns 16.
        ''' </summary>
        Private Function GetStringFromBytes(ByVal B() As Byte, ByVal Index As Integer, ByRef Str As String) As Integer
            Dim iLen As Short
            Dim cTypeChar As Char
            Dim j As Integer

            ' A negative length leaves Str empty, since the loop then runs zero times.
            iLen = BitConverter.ToInt16(B, Index)
            Index = Index + 2
            Str = ""
            For j = 1 To iLen
                cTypeChar = BitConverter.ToChar(B, Index)
                Str = Str & CStr(cTypeChar)
                Index = Index + 2
            Next
            Return Index
        End Function

#End Region
#Region "Syntaxe"

        ''' <summary>
        ''' Builds the "Key = value" text for this texte under Prefix. A texte matching a stored
        ''' preset is written as its Nom only; otherwise every property is written, with the text,
        ''' format and filter escaped.
        ''' </summary>
        Public Function GetSyntaxeCOUCHEMSH(ByVal Prefix As String, ByVal CheckPos As Boolean) As String
            Dim St As String = ""
            ' IsNamed can give Me a Nom as a side effect when it equals an unnamed-but-listed
            ' preset, so calling this can change Nom.
            If Me.IsNamed(CheckPos) Then
                '"Prefix NOM = 'NOM' "
                St = St & Prefix & "Nom = '" & Me.Nom & "' "
            Else
                '"Prefix TEXTE = 'TEXTE' "
                St = St & Prefix & "Texte = '" & MyCodeFonctions.SetEchappement(Me.MacroTexte) & "' "
                If mFormat <> "" Then
                    '"Prefix FORMAT = 'FORMAT' "
                    St = St & Prefix & "Format = '" & MyCodeFonctions.SetEchappement(mFormat) & "' "
                End If
                ' The filter is written only when set, so an empty filter is omitted rather than
                ' written as an empty value.
                If mFiltre <> "" Then
                    '"Prefix FILTRE = 'FILTRE' "
                    St = St & Prefix & "Filtre = '" & MyCodeFonctions.SetEchappement(mFiltre) & "' "
                End If
                '"Prefix NOMPOLICE = 'NOM POLICE' "
                St = St & Prefix & "NomPolice = '" & Me.F.Name & "' "
                '"Prefix TAILLEPOLICE = TAILLE POLICE "
                St = St & Prefix & "TaillePolice = " & Me.F.Size.ToString & " "
                '"Prefix STYLEPOLICE = 'STYLE POLICE' "
                St = St & Prefix & "StylePolice = '" & Me.F.Style.ToString & "' "
                '"Prefix ANGLE = ANGLE "
                St = St & Prefix & "Angle = " & Me.Angle.ToString
                '"Prefix OFFSETX = OFFSET X "
                St = St & Prefix & "OffsetX = " & Me.mOffset.X.ToString & " "
                '"Prefix OFFSETY = OFFSET Y "
                St = St & Prefix & "OffsetY = " & Me.mOffset.Y.ToString & " "
                '"Prefix HORIZONTALMARGE = HORIZONTAL MARGE "
                St = St & Prefix & "HorizontalMarge = " & Me.mMarge.Width.ToString & " "
                '"PREFIX VERTICALMARGE = VERTICAL MARGE "
                St = St & Prefix & "VerticalMarge = " & Me.mMarge.Height.ToString & " "
                '"Prefix POSITION = 'POSITION' "
                St = St & Prefix & "Position = " & Me.mPosText.ToString & " "
                '--
                If Me.IsTitre = False Then
                    '"Prefix MASQUER "
                    St = St & Prefix & "Masquer "
                End If
                '--
                St = St & Me.Back.GetSyntaxeCOUCHEMSH("BORD")
                ' The arrow is written by preset name when its background is named, otherwise
                ' through its border syntax under the "FLECHEBORD" prefix.
                If Me.mFleche.mBack.IsNamed = True Then
                    St = St & " FlecheNom = '" & Me.mFleche.mBack.Nom & "'"
                Else
                    St = St & Me.mFleche.mBack.Bord.GetSyntaxeCOUCHEMSH("FLECHEBORD")
                End If
            End If


            Return St
        End Function

        ''' <summary>
        ''' Same named-or-full choice as GetSyntaxeCOUCHEMSH, but without the Masquer flag, the
        ''' background and the arrow.
        ''' </summary>
        Public Function GetSyntaxeGRAPHTEXTE(ByVal Prefix As String, ByVal CheckPos As Boolean) As String
            '[-NOM <"NOM">| (-TEXTE <"TEXTE"> [-NOMPOLICE <"NOM POLICE"> [-TAILLEPOLICE <"TAILLE POLICE"> [-STYLEPOLICE <"STYLE POLICE">]]] [-ANGLE <"ANGLE">] [-OFFSETX <"NUMERIQUE">] [-OFFSETY <"NUMERIQUE">] [-MARGE <"NUMERIQUE">]  [-FORMAT <"FORMAT">] [-POSITION <"POSITION DU TEXTE">]) ]
            '   - [-NOM <"NOM">]
            '       -TEXTE <"TEXTE">
            '       [-NOMPOLICE <"NOMPOLICE">]
            '       [-TAILLEPOLICE <"TAILLE POLICE">]
            '       [-STYLEPOLICE <"STYLEPOLICE">]
            '       [-ANGLE <"ANGLE">] 
            '       [-OFFSETX <"NUMERIQUE">] 
            '       [-OFFSETY <"NUMERIQUE">]
            '       [-MARGE <"NUMERIQUE">] 
            '       [-FORMAT <"FORMAT">] [-POSITION <"POSITION DU TEXTE">].

            Dim St As String = ""
            ' Named textes collapse to a single Nom entry, so the offset and the other properties
            ' are not written in that case.
            If Me.IsNamed(CheckPos) Then
                '"Prefix NOM = 'NOM' "
                St = St & Prefix & "Nom = '" & Me.Nom & "' "
            Else
                '"Prefix TEXTE = 'TEXTE' "
                St = St & Prefix & "Texte = '" & MyCodeFonctions.SetEchappement(Me.MacroTexte) & "' "
                If mFormat <> "" Then
                    '"Prefix FORMAT = 'FORMAT' "
                    St = St & Prefix & "Format = '" & MyCodeFonctions.SetEchappement(mFormat) & "' "
                End If
                If mFiltre <> "" Then
                    '"Prefix FILTRE = 'FILTRE' "
                    St = St & Prefix & "Filtre = '" & MyCodeFonctions.SetEchappement(mFiltre) & "' "
                End If
                '"Prefix NOMPOLICE = 'NOM POLICE' "
                St = St & Prefix & "NomPolice = '" & Me.F.Name & "' "
                '"Prefix TAILLEPOLICE = TAILLE POLICE "
                St = St & Prefix & "TaillePolice = " & Me.F.Size.ToString & " "
                '"Prefix STYLEPOLICE = 'STYLE POLICE' "
                St = St & Prefix & "StylePolice = '" & Me.F.Style.ToString & "' "
                '"Prefix ANGLE = ANGLE "
                St = St & Prefix & "Angle = " & Me.Angle.ToString
                If mFiltre <> "" Then
                    '"Prefix FILTRE = 'FILTRE' "
                    St = St & Prefix & "Filtre = '" & MyCodeFonctions.SetEchappement(mFiltre) & "' "
                End If
                '"Prefix OFFSETX = OFFSET X "
                St = St & Prefix & "OffsetX = " & Me.mOffset.X.ToString & " "
                '"Prefix OFFSETY = OFFSET Y "
                St = St & Prefix & "OffsetY = " & Me.mOffset.Y.ToString & " "
                '"Prefix HORIZONTALMARGE = HORIZONTAL MARGE "
                St = St & Prefix & "HorizontalMarge = " & Me.mMarge.Width.ToString & " "
                '"PREFIX VERTICALMARGE = VERTICAL MARGE "
                St = St & Prefix & "VerticalMarge = " & Me.mMarge.Height.ToString & " "
                '"Prefix POSITION = 'POSITION' "
                St = St & Prefix & "Position = " & Me.mPosText.ToString & " "
            End If

            Return St
        End Function

        ''' <summary>
        ''' Always starts with "TexteBack " and ends with " ;", writing the background and the
        ''' arrow; the Prefix argument is not used.
        ''' </summary>
        Public Function GetSyntaxeGRAPHTEXTEBACK(ByVal Prefix As String) As String
            Dim St As String = "TexteBack "
            St = St & Me.Back.GetSyntaxeCOUCHEMSH("BORD")
            If Me.mFleche.mBack.IsNamed = True Then
                St = St & " FlecheNom = '" & Me.mFleche.mBack.Nom & "'"
            Else
                St = St & Me.mFleche.mBack.Bord.GetSyntaxeCOUCHEMSH("FLECHEBORD")
            End If
            St = St & " ;"
            Return St
        End Function
#End Region
#Region "fichier XML TIME"

        ''' <summary>
        ''' Loads every Textes/Texte element of the embedded list resource into new MyTexte objects
        ''' through SetXMLAll, in document order.
        ''' </summary>
        Public Shared Function GetXMLAssembly() As Generic.List(Of MyTexte)
            Dim xmlass As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim ResStream As System.IO.Stream = xmlass.GetManifestResourceStream("SELRAZO.Utilities.Textes.Liste.xml")
            Dim xpdoc As New XPath.XPathDocument(ResStream)
            Dim xpnav As XPath.XPathNavigator = xpdoc.CreateNavigator()
            ' Each selected node becomes a new instance built with New(False), with its Nom
            ' attribute and properties read by SetXMLAll.
            Dim xpnodeIter As XPath.XPathNodeIterator = xpnav.Select("Textes/Texte")
            Dim ListeTextes As New Generic.List(Of MyTexte)
            Dim Texte As MyTexte
            While xpnodeIter.MoveNext
                Texte = New MyTexte(False)
                Texte.SetXMLAll(xpnodeIter)
                ListeTextes.Add(Texte)
            End While
            Return ListeTextes
        End Function

        ''' <summary>
        ''' Writes every preset flagged as embedded to a list file in the COULEURS library, in the
        ''' same Textes/Texte shape GetXMLAssembly reads.
        ''' </summary>
        Public Shared Sub CreateAssemblyFile()
            ' FileMode.Create below truncates an existing file at this path.
            Dim fich As String = RenvoiFichier("COULEURS.Textes.Liste.xml")
            Dim St As New System.Text.StringBuilder
            St.Append("<?xml version='1.0' encoding='UTF-8'?>")
            St.Append(vbNewLine)
            St.Append(vbNewLine)
            Dim Niveau As Integer = 0
            Dim fsFichierXML As New System.IO.FileStream(fich, System.IO.FileMode.Create)
            Dim strXML As New System.IO.StreamWriter(fsFichierXML)
            MyXML.SetBaliseOuvre(St, Niveau, "Textes")
            'Ecriture des textes Internes
            For I As Integer = 0 To Liste.Count - 1
                ' Liste, ListeAssembly and ListeObjet are read at the same index I, so the three
                ' lists must be aligned.
                If ListeAssembly.Item(I) = True Then
                    St.Append(ListeObjet(I).GetXMLAll(1))
                End If
            Next
            MyXML.SetBaliseFerme(St, Niveau, "Textes")
            'enregistrement du fichier
            strXML.Write(CObj(St))
            ' The writer is closed before the stream so its buffered text is flushed to the file.
            strXML.Close()
            fsFichierXML.Close()
        End Sub

        ''' <summary>
        ''' Writes the full property set with the Nom attribute, indented by niveau tabs, whether or
        ''' not the texte matches a preset. SetXMLAll reads this shape back.
        ''' </summary>
        Public Function GetXMLAll(ByVal niveau As Integer) As String
            Dim St As New System.Text.StringBuilder
            Dim Tabs As String
            Dim Tabs1 As String
            Tabs = ""
            For I As Integer = 1 To niveau
                Tabs &= vbTab
            Next
            Tabs1 = Tabs & vbTab

            ' Nom is written into the attribute as is, without XML escaping.
            St.Append(Tabs & "<Texte Nom=""" & Me.Nom & """>" & vbNewLine)

            MyXML.SetBalise(St, niveau + 1, "IsTexte", Me.IsTitre.ToString)

            MyXML.SetBalise(St, niveau + 1, "Angle", Me.Angle.ToString)
            MyXML.SetBalise(St, niveau + 1, "Align", Me.Align.ToString)

            MyXML.SetBaliseOuvre(St, niveau + 1, "Texte")
            St.Append(Me.BackTexte.GetXML(False, niveau + 2))
            MyXML.SetBaliseFerme(St, niveau + 1, "Texte")

            MyXML.SetBalise(St, niveau + 1, "Offset", MyXML.GetXMLPoint(Me.mOffset))
            MyXML.SetBalise(St, niveau + 1, "Marge", MyXML.GetXMLSize(Me.mMarge))
            MyXML.SetBalise(St, niveau + 1, "Format", Me.mFormat.ToString)
            MyXML.SetBalise(St, niveau + 1, "PosText", Me.mPosText.ToString)
            MyXML.SetBalise(St, niveau + 1, "Police", MyXML.GetXMLFont(Me.F))
            MyXML.SetBalise(St, niveau + 1, "IsArc", Me.IsArc.ToString)
            MyXML.SetBalise(St, niveau + 1, "ArcEspace", Me.Arc.Espace.ToString)
            MyXML.SetBalise(St, niveau + 1, "ArcTension", Me.Arc.Tension.ToString)
            MyXML.SetBalise(St, niveau + 1, "ArcSigne", Me.Arc.Signe.ToString)
            MyXML.SetBalise(St, niveau + 1, "Forme", Me.mBackType.ToString)

            St.Append(Me.Back.GetXML(False, niveau + 1))

            MyXML.SetBaliseOuvre(St, niveau + 1, "Fleche")
            MyXML.SetBalise(St, niveau + 2, "IsFleche", Me.mFleche.mBack.Back.IsBack.ToString)
            St.Append(Me.mFleche.mBack.Bord.GetXML(False, niveau + 2))
            MyXML.SetBaliseFerme(St, niveau + 1, "Fleche")

            MyXML.SetBaliseFerme(St, niveau, "Texte")
            Return St.ToString
        End Function

        ''' <summary>
        ''' Reads the shape written by GetXMLAll, setting each property only when its element
        ''' exists, so missing elements keep the current values. Unparsable values throw from Parse.
        ''' </summary>
        Public Sub SetXMLAll(ByVal It As XPath.XPathNodeIterator)
            Dim It2 As XPath.XPathNodeIterator
            Dim nomAttribut As String
            ' An empty or missing Nom attribute leaves the current Nom.
            nomAttribut = It.Current.GetAttribute("Nom", "")
            If nomAttribut <> "" Then
                Me.Nom = nomAttribut
            End If

            It2 = It.Current.Select("IsTexte")
            If It2.MoveNext Then
                Me.IsTitre = Boolean.Parse(It2.Current.Value)
            End If

            It2 = It.Current.Select("Angle")
            If It2.MoveNext Then
                Me.Angle = Short.Parse(It2.Current.Value)
            End If
            It2 = It.Current.Select("Align")
            If It2.MoveNext Then
                Me.Align = CType(System.Enum.Parse(GetType(StringAlignment), It2.Current.Value, True), StringAlignment)
            End If
            '--
            It2 = It.Current.Select("Texte/Background")
            If It2.MoveNext Then
                Me.BackTexte.SetXML(It2)
            End If
            ' ForeColor, Is3D, Epaisseur3D and Color3D are read when present, even though
            ' GetXMLAll does not write them; they set the text fill colour and the halo border.
            It2 = It.Current.Select("ForeColor")
            If It2.MoveNext Then
                Me.BackTexte.Back.Col1 = MyXML.GetColorFromXML(It2)
            End If
            It2 = It.Current.Select("Is3D")
            If It2.MoveNext Then
                Me.BackTexte.Bord.IsBord = Boolean.Parse(It2.Current.Value)
            End If
            It2 = It.Current.Select("Epaisseur3D")
            If It2.MoveNext Then
                Me.BackTexte.Bord.DWidth1 = Short.Parse(It2.Current.Value)
            End If
            It2 = It.Current.Select("Color3D")
            If It2.MoveNext Then
                Me.BackTexte.Bord.Color1 = MyXML.GetColorFromXML(It2)
            End If

            It2 = It.Current.Select("Offset")
            If It2.MoveNext Then
                Me.mOffset = MyXML.GetPointFromXML(It2.Current.Value)
            End If
            It2 = It.Current.Select("Marge")
            If It2.MoveNext Then
                Me.mMarge = MyXML.GetSizeFromXML(It2.Current.Value)
            End If
            It2 = It.Current.Select("Format")
            If It2.MoveNext Then
                Me.mFormat = It2.Current.Value
            End If
            It2 = It.Current.Select("PosText")
            If It2.MoveNext Then
                Me.mPosText = CType(System.Enum.Parse(GetType(MyTexte.TypePositionTexte), It2.Current.Value, True), MyTexte.TypePositionTexte)
            End If
            It2 = It.Current.Select("Police")
            If It2.MoveNext Then
                Me.F = MyXML.GetFontFromXML(It2.Current.Value)
            End If

            It2 = It.Current.Select("IsArc")
            If It2.MoveNext Then
                Me.IsArc = Boolean.Parse(It2.Current.Value)
            End If
            It2 = It.Current.Select("ArcEspace")
            If It2.MoveNext Then
                Me.Arc.Espace = Double.Parse(It2.Current.Value)
            End If
            It2 = It.Current.Select("ArcTension")
            If It2.MoveNext Then
                Me.Arc.Tension = Single.Parse(It2.Current.Value)
            End If
            It2 = It.Current.Select("ArcSigne")
            If It2.MoveNext Then
                Me.Arc.Signe = Short.Parse(It2.Current.Value)
            End If

            It2 = It.Current.Select("Forme")
            If It2.MoveNext Then
                Me.mBackType = CType(System.Enum.Parse(GetType(MyTexte.TypeBackground), It2.Current.Value, True), MyTexte.TypeBackground)
            End If

            It2 = It.Current.Select("Background")
            If It2.MoveNext Then
                Me.Back.SetXML(It2)
            End If

            It2 = It.Current.Select("Fleche/IsFleche")
            If It2.MoveNext Then
                Me.mFleche.mBack.Back.IsBack = Boolean.Parse(It2.Current.Value)
            End If
            It2 = It.Current.Select("Fleche/Bord")
            If It2.MoveNext Then
                Me.mFleche.mBack.Bord.SetXML(It2)
            End If

        End Sub

        ''' <summary>
        ''' True when the texte matches a stored preset. With a Nom, the stored preset of that name
        ''' must be Egale; without one, the first equal entry of ListeObjet is found and its name is
        ''' assigned to Nom.
        ''' </summary>
        Public Function IsNamed(ByVal CheckPos As Boolean) As Boolean
            Dim Trouve As Boolean = False
            If Me.Nom <> "" Then
                If MyTexte.NomExist(Me.Nom) Then
                    Dim Boite As MyTexte = MyTexte.Open(Me.Nom)
                    ' A Nom that exists but whose stored content differs returns False and still
                    ' keeps the Nom.
                    If Boite.Egale(Me, CheckPos) Then
                        Trouve = True
                    End If
                End If
            Else
                ' This assignment is a side effect on Me even for callers that only want a yes or
                ' no answer.
                Me.Nom = GetName(Me, CheckPos)
                If Me.Nom <> "" Then
                    Trouve = True
                End If
            End If

            Return Trouve
        End Function

        ''' <summary>
        ''' Returns the Nom of the first entry of ListeObjet that is Egale to B, or "" when none is.
        ''' ListeObjet must be filled before this call.
        ''' </summary>
        Public Shared Function GetName(ByVal B As MyTexte, ByVal CheckPos As Boolean) As String
            For I As Integer = 0 To ListeObjet.Count - 1
                If B.Egale(ListeObjet.Item(I), CheckPos) = True Then
                    Return ListeObjet.Item(I).Nom
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Compares look and layout but not Nom, MacroTexte, Texte or mFiltre, so two labels with
        ''' different words can match the same preset.
        ''' </summary>
        Public Overridable Function Egale(ByVal B As MyTexte, ByVal CheckPos As Boolean) As Boolean
            'Attention cette fonction ne teste pas le nom.
            If Me.IsTitre <> B.IsTitre Then
                Return False
            End If
            '-
            If Me.Back.Egale(B.Back) = False Then
                Return False
            End If

            If Me.BackTexte.Egale(B.BackTexte) = False Then
                Return False
            End If

            If Me.Angle <> B.Angle Then
                Return False
            End If
            If Me.Align <> B.Align Then
                Return False
            End If
            ' The offset counts only when CheckPos is True; And evaluates both sides, which is
            ' harmless here.
            If Me.mOffset.Equals(B.mOffset) = False And CheckPos Then
                Return False
            End If
            If Me.mMarge.Equals(B.mMarge) = False Then
                Return False
            End If
            If Me.mFormat <> B.mFormat Then
                Return False
            End If
            If Me.mPosText <> B.mPosText Then
                Return False
            End If
            If MyFont.Equals(Me.F, B.F) = False Then
                Return False
            End If
            If Me.IsArc <> B.IsArc Then
                Return False
            End If

            If Me.Arc.Espace <> B.Arc.Espace Then
                Return False
            End If
            If Me.Arc.Tension <> B.Arc.Tension Then
                Return False
            End If
            If Me.Arc.Signe <> B.Arc.Signe Then
                Return False
            End If
            If Me.mFleche.mBack.Egale(B.mFleche.mBack) = False Then
                Return False
            End If

            If Me.mBackType <> B.mBackType Then
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' A Nom attribute loads the whole look from that preset and ignores the element's
        ''' children; if the preset cannot be opened nothing changes and Nom is not set. Without
        ''' Nom, each child element found is parsed as in SetXMLAll.
        ''' </summary>
        Public Sub SetXML(ByVal It As XPath.XPathNodeIterator)
            Dim It2 As XPath.XPathNodeIterator
            Dim Nom As String

            Nom = It.Current.GetAttribute("Nom", "")
            ' A named reference takes the preset's offset as well, through GetProprietesFromOpen,
            ' but keeps this texte's own text.
            If Nom <> "" Then
                Dim Txt As MyTexte = MyTexte.Open(Nom)
                If Txt IsNot Nothing Then
                    Me.GetProprietesFromOpen(Txt, True)
                    Me.Nom = Nom
                End If
            Else
                ' Each element below is optional; values that are present but unparsable throw
                ' from Boolean.Parse, Short.Parse or Enum.Parse.
                It2 = It.Current.Select("IsTexte")
                If It2.MoveNext Then
                    Me.IsTitre = Boolean.Parse(It2.Current.Value)
                End If

                It2 = It.Current.Select("Angle")
                If It2.MoveNext Then
                    Me.Angle = Short.Parse(It2.Current.Value)
                End If

                It2 = It.Current.Select("Align")
                If It2.MoveNext Then
                    Me.Align = CType(System.Enum.Parse(GetType(StringAlignment), It2.Current.Value, True), StringAlignment)
                End If
                '--

                It2 = It.Current.Select("Texte/Background")
                If It2.MoveNext Then
                    Me.BackTexte.SetXML(It2)
                End If

                It2 = It.Current.Select("ForeColor")
                If It2.MoveNext Then
                    Me.BackTexte.Back.Col1 = MyXML.GetColorFromXML(It2)
                End If


                It2 = It.Current.Select("Is3D")
                If It2.MoveNext Then
                    Me.BackTexte.Bord.IsBord = Boolean.Parse(It2.Current.Value)
                End If
                It2 = It.Current.Select("Epaisseur3D")
                If It2.MoveNext Then
                    Me.BackTexte.Bord.DWidth1 = Short.Parse(It2.Current.Value)
                End If
                It2 = It.Current.Select("Color3D")
                If It2.MoveNext Then
                    Me.BackTexte.Bord.Color1 = MyXML.GetColorFromXML(It2)
                End If


                It2 = It.Current.Select("Offset")
                If It2.MoveNext Then
                    Me.mOffset = MyXML.GetPointFromXML(It2.Current.Value)
                End If


                It2 = It.Current.Select("Marge")
                If It2.MoveNext Then
                    Me.mMarge = MyXML.GetSizeFromXML(It2.Current.Value)
                End If

                It2 = It.Current.Select("Format")
                If It2.MoveNext Then
                    Me.mFormat = It2.Current.Value
                End If

                It2 = It.Current.Select("PosText")
                If It2.MoveNext Then
                    Me.mPosText = CType(System.Enum.Parse(GetType(MyTexte.TypePositionTexte), It2.Current.Value, True), MyTexte.TypePositionTexte)
                End If

                It2 = It.Current.Select("Police")
                If It2.MoveNext Then
                    Me.F = MyXML.GetFontFromXML(It2.Current.Value)
                End If

                It2 = It.Current.Select("IsArc")
                If It2.MoveNext Then
                    Me.IsArc = Boolean.Parse(It2.Current.Value)
                End If


                It2 = It.Current.Select("ArcEspace")
                If It2.MoveNext Then
                    Me.Arc.Espace = Double.Parse(It2.Current.Value)
                End If
                It2 = It.Current.Select("ArcTension")
                If It2.MoveNext Then
                    Me.Arc.Tension = Single.Parse(It2.Current.Value)
                End If
                It2 = It.Current.Select("ArcSigne")
                If It2.MoveNext Then
                    Me.Arc.Signe = Short.Parse(It2.Current.Value)
                End If

                It2 = It.Current.Select("Forme")
                If It2.MoveNext Then
                    Me.mBackType = CType(System.Enum.Parse(GetType(MyTexte.TypeBackground), It2.Current.Value, True), MyTexte.TypeBackground)
                End If

                It2 = It.Current.Select("Background")
                If It2.MoveNext Then
                    Me.Back.SetXML(It2)
                End If

                It2 = It.Current.Select("Fleche/IsFleche")
                If It2.MoveNext Then
                    Me.mFleche.mBack.Back.IsBack = Boolean.Parse(It2.Current.Value)
                End If


                It2 = It.Current.Select("Fleche/Bord")
                If It2.MoveNext Then
                    Me.mFleche.mBack.Bord.SetXML(It2)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Sets Nom, then applies every Texte element under Root. With Root "", the path "/Texte"
        ''' selects the document's root element.
        ''' </summary>
        Public Sub SetXML(ByVal xPathDoc As System.Xml.XPath.XPathDocument, ByVal Root As String, ByVal Nom As String)
            Me.Nom = Nom

            Dim xpnav As System.Xml.XPath.XPathNavigator = xPathDoc.CreateNavigator()
            Dim xpniter As System.Xml.XPath.XPathNodeIterator

            ' Several matching elements are applied one after another, each overwriting the
            ' properties the previous one set.
            xpniter = xpnav.Select(Root & "/Texte")

            While xpniter.MoveNext
                SetXML(xpniter)
            End While
        End Sub

        'Creation du fichier XML
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal CheckPos As Boolean) As String
            ' With IsHeader the XML declaration is added and the full body is always written, as
            ' needed for a preset file itself.
            Dim St As New System.Text.StringBuilder
            If IsHeader = True Then
                St.Append("<?xml version='1.0' encoding='UTF-8'?>")
                St.Append(vbNewLine)
                St.Append(vbNewLine)
            End If
            ' Without a header, a texte matching a preset is written as a one-line reference that
            ' SetXML resolves through Open. IsNamed may assign Nom here.
            If IsHeader = False And Me.IsNamed(CheckPos) Then
                St.Append(Me.GetXMLNamed(niveau))
            Else
                MyXML.SetBaliseOuvre(St, niveau, "Texte")

                MyXML.SetBalise(St, niveau + 1, "IsTexte", Me.IsTitre.ToString)

                MyXML.SetBalise(St, niveau + 1, "Angle", Me.Angle.ToString)
                MyXML.SetBalise(St, niveau + 1, "Align", Me.Align.ToString)

                MyXML.SetBaliseOuvre(St, niveau + 1, "Texte")
                St.Append(Me.BackTexte.GetXML(False, niveau + 2))
                MyXML.SetBaliseFerme(St, niveau + 1, "Texte")

                MyXML.SetBalise(St, niveau + 1, "Offset", MyXML.GetXMLPoint(Me.mOffset))
                MyXML.SetBalise(St, niveau + 1, "Marge", MyXML.GetXMLSize(Me.mMarge))
                MyXML.SetBalise(St, niveau + 1, "Format", Me.mFormat.ToString)
                MyXML.SetBalise(St, niveau + 1, "PosText", Me.mPosText.ToString)
                MyXML.SetBalise(St, niveau + 1, "Police", MyXML.GetXMLFont(Me.F))
                MyXML.SetBalise(St, niveau + 1, "IsArc", Me.IsArc.ToString)
                MyXML.SetBalise(St, niveau + 1, "ArcEspace", Me.Arc.Espace.ToString)
                MyXML.SetBalise(St, niveau + 1, "ArcTension", Me.Arc.Tension.ToString)
                MyXML.SetBalise(St, niveau + 1, "ArcSigne", Me.Arc.Signe.ToString)
                MyXML.SetBalise(St, niveau + 1, "Forme", Me.mBackType.ToString)

                St.Append(Me.Back.GetXML(False, niveau + 1))

                MyXML.SetBaliseOuvre(St, niveau + 1, "Fleche")
                MyXML.SetBalise(St, niveau + 2, "IsFleche", Me.mFleche.mBack.Back.IsBack.ToString)
                St.Append(Me.mFleche.mBack.Bord.GetXML(False, niveau + 2))
                MyXML.SetBaliseFerme(St, niveau + 1, "Fleche")

                MyXML.SetBaliseFerme(St, niveau, "Texte")

            End If

            Return St.ToString
        End Function

        'Creation du fichier XML
        Private Function GetXMLNamed(ByVal niveau As Integer) As String
            Dim Tabs As String
            Dim St As String = ""
            Tabs = ""
            For I As Integer = 1 To niveau
                Tabs &= vbTab
            Next
            ' Self-closing reference holding only the name; SetXML reads this back by opening the
            ' preset of that name.
            St = St & Tabs & "<Texte Nom=""" & Me.Nom & """/>" & vbNewLine
            Return St
        End Function

        ''' <summary>
        ''' Writes this texte as a full preset file for Nom, overwriting any file with that name,
        ''' then sets Nom and refreshes the preset list so lookups see it.
        ''' </summary>
        Public Sub SaveXML(ByVal Nom As String)
            Dim fich As String
            ' The path comes from RenvoiFichier for "COULEURS.Texte." plus the name, with ".xml"
            ' added; Open and Delete build the same path.
            fich = RenvoiFichier("COULEURS.Texte." & Nom, "")
            fich &= ".xml"
            Dim fsFichierXML As New System.IO.FileStream(fich, System.IO.FileMode.Create)
            Dim strXML As New System.IO.StreamWriter(fsFichierXML)
            ' The header form always writes the full body, so a preset never saves itself as a
            ' reference to its own name.
            strXML.Write(Me.GetXML(True, 0, True))
            strXML.Close()
            fsFichierXML.Close()
            ' Nom is set only after a successful write, and the list is refreshed last so GetListe
            ' sees the new file.
            Me.Nom = Nom
            GetListe(True)
        End Sub

        ''' <summary>
        ''' Loads a preset file from Path into a new instance named Nom. A missing file or an error
        ''' while reading the properties gives Nothing; XML syntax errors raised while building the
        ''' document are not caught here.
        ''' </summary>
        Public Shared Function OpenPath(ByVal Path As String, ByVal Nom As String) As MyTexte
            Dim Obj As MyTexte
            Obj = New MyTexte(False)
            If System.IO.File.Exists(Path) Then
                Dim strXML As New System.IO.FileStream(Path, System.IO.FileMode.Open)
                Dim xpdoc As New System.Xml.XPath.XPathDocument(strXML)
                ' The stream is closed on both the error and the success path before returning.
                Try
                    Obj.SetXML(xpdoc, "", Nom)
                Catch ex As Exception
                    strXML.Close()
                    Return Nothing
                End Try
                strXML.Close()
                Return Obj
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Builds a texte from a byte record starting at Index through GetFromBytes; any exception
        ''' gives Nothing rather than a partly read object.
        ''' </summary>
        Public Shared Function Open(ByVal B() As Byte, ByVal Index As Integer) As MyTexte
            Dim M As New MyTexte
            Try
                M.GetFromBytes(B, Index)
            Catch ex As Exception
                Return CType(Nothing, MyTexte)
            End Try
            Return M
        End Function

        ''' <summary>
        ''' Looks first in the cached ListeObjet, ignoring case, and returns that shared instance.
        ''' Otherwise it loads from the embedded resources or from the user files, depending on the
        ''' preset list's flag.
        ''' </summary>
        Public Shared Function Open(ByVal Nom As String) As MyTexte
            If ListeObjet IsNot Nothing Then
                For I As Integer = 0 To ListeObjet.Count - 1
                    If ListeObjet.Item(I).Nom.ToUpper = Nom.ToUpper Then
                        Return ListeObjet.Item(I)
                    End If
                Next
            End If
            ' A name absent from the list is treated as a user file.
            Dim Ok As Boolean = IsAssemblyListe(Nom)
            Return Open(Nom, Ok)
        End Function

        ''' <summary>
        ''' Opens the embedded resource or the user file for Nom, setting Nom on the result. The
        ''' user branch returns Nothing when the file is missing or fails to load.
        ''' </summary>
        Public Shared Function Open(ByVal Nom As String, ByVal IsAssembly As Boolean) As MyTexte
            If IsAssembly = True Then
                Dim M As MyTexte
                Dim xmlass As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
                ' The resource name is the embedded prefix plus Nom plus ".xml", the same form
                ' GetAssemblyName returns.
                M = Open(xmlass.GetManifestResourceStream("SELRAZO.Utilities.Texte." & Nom & ".xml"), Nom)
                M.Nom = Nom
                Return M
            Else
                Dim M As MyTexte
                Dim fich As String
                ' Same path rule as SaveXML, so a saved preset reopens from the file it was
                ' written to.
                fich = RenvoiFichier("COULEURS.Texte." & Nom, "")
                fich &= ".xml"
                M = OpenPath(fich, Nom)
                If M IsNot Nothing Then
                    M.Nom = Nom
                    Return M
                End If
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Parses the stream as XML and fills a new instance through SetXML with an empty Root;
        ''' property errors give Nothing.
        ''' </summary>
        Public Shared Function Open(ByVal IOStream As System.IO.Stream, ByVal Nom As String) As MyTexte
            Dim M As MyTexte
            Dim xpdoc As New XPath.XPathDocument(IOStream)
            M = New MyTexte(False)
            Try
                M.SetXML(xpdoc, "", Nom)
            Catch ex As Exception
                Return Nothing
            End Try
            Return M
        End Function

        ''' <summary>
        ''' Case-insensitive search in the preset name list from GetListe(False).
        ''' </summary>
        Public Shared Function NomExist(ByVal Nom As String) As Boolean
            Dim Liste As ArrayList
            Liste = GetListe(False)
            For I As Integer = 0 To Liste.Count - 1
                If Nom.ToUpper = CType(Liste.Item(I), String).ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Refuses embedded presets, deletes the user file only when IsUserFile confirms it loads,
        ''' then refreshes the list. Returns False for anything else.
        ''' </summary>
        Public Shared Function Delete(ByVal Nom As String) As Boolean
            If IsAssembly(Nom) Then Return False
            If IsUserFile(Nom) = True Then
                Dim fich As String
                fich = RenvoiFichier("COULEURS.Texte." & Nom, "")
                fich &= ".xml"
                System.IO.File.Delete(fich)
                GetListe(True)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' True when the COULEURS library folder holds a "Texte.&lt;Nom&gt;.xml" file, in any case,
        ''' that opens as a preset. For example, "texte.Titre.xml" becomes "texte.Titre", then
        ''' "Titre".
        ''' </summary>
        Public Shared Function IsUserFile(ByVal Nom As String) As Boolean
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("COULEURS") = True Then
                If IO.Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS")) Then
                    Dim dir As New IO.DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin("COULEURS"))
                    Dim fileinfos As IO.FileInfo() = dir.GetFiles("*.xml")
                    If fileinfos.Length > 0 Then
                        For Each FI As IO.FileInfo In fileinfos
                            ' LastIndexOf(".") strips only the final extension, so a preset name
                            ' containing dots keeps them.
                            Dim FiName As String = FI.Name.Substring(0, FI.Name.LastIndexOf("."))
                            If FiName.ToUpper.StartsWith("TEXTE.") Then
                                FiName = FiName.Substring(6)
                                If FiName.ToUpper = Nom.ToUpper Then
                                    Dim Txt As MyTexte
                                    ' The file is reopened through the standard path rather than
                                    ' FI, so this confirms that Open would find and parse it.
                                    Dim fich As String = RenvoiFichier("COULEURS.Texte." & Nom, "")
                                    fich = fich & ".xml"
                                    Txt = MyTexte.OpenPath(fich, Nom)
                                    If Txt IsNot Nothing Then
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
        ''' Compares every manifest resource name, minus its last four characters, with
        ''' "SELRAZO.Utilities.Texte.&lt;Nom&gt;" ignoring case. For example,
        ''' "SELRAZO.Utilities.Texte.X.xml" matches Nom "x".
        ''' </summary>
        Public Shared Function IsAssembly(ByVal Nom As String) As Boolean
            Dim xmlass As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim ENames As String() = xmlass.GetManifestResourceNames()
            For Each EId As String In ENames
                ' A resource name shorter than four characters makes Remove throw
                ' ArgumentOutOfRangeException.
                Dim FiName As String = EId.Remove(EId.Length - 4, 4)
                If FiName.ToUpper = "SELRAZO.UTILITIES.TEXTE." & Nom.ToUpper And EId.ToUpper.EndsWith(".XML") Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Returns the embedded flag of the first name matching Nom, ignoring case, and False when
        ''' Nom is not listed.
        ''' </summary>
        Private Shared Function IsAssemblyListe(ByVal Nom As String) As Boolean
            Dim Liste As ArrayList
            Liste = GetListe(False)
            For I As Integer = 0 To Liste.Count - 1
                If Nom.ToUpper = CType(Liste.Item(I), String).ToUpper Then
                    Return ListeAssembly.Item(I)
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Returns the full resource name for an embedded preset, using the casing stored in the
        ''' list, or "" when Nom is not embedded.
        ''' </summary>
        Public Shared Function GetAssemblyName(ByVal Nom As String) As String
            Dim Liste As ArrayList
            Liste = GetListe(False)
            For I As Integer = 0 To Liste.Count - 1
                If ListeAssembly.Item(I) = True Then
                    If Nom.ToUpper = CType(Liste.Item(I), String).ToUpper Then
                        Return "SELRAZO.Utilities.Texte." & CType(Liste.Item(I), String) & ".xml"
                    End If
                End If
            Next
            Return ""
        End Function

#End Region
#Region "Style"

        ''' <summary>
        ''' Copies the visual style from T: fonts, backgrounds, alignment, angle, arc and arrow. It
        ''' leaves Nom, the texts, offset, margin, format, position and shape type as they are.
        ''' </summary>
        Public Sub SetStyle(ByVal T As Dessin.MyTexte)
            'get l'essentiel des propietés 
            Me.IsTitre = T.IsTitre
            Me.Back = CType(T.Back.Clone, MyPathBackground)
            Me.BackTexte = CType(T.BackTexte.Clone, MyPathBackground)
            Me.F = CType(T.F.Clone, Font)
            Me.Align = T.Align
            Me.Angle = T.Angle
            Me.IsArc = T.IsArc
            Me.Arc = CType(T.Arc.Clone, MyTexteArc)
            Me.mFleche = CType(T.mFleche.Clone, MyFleche)

        End Sub

#End Region
#Region "Clone"

        ''' <summary>
        ''' Deep copy: sub-objects are cloned, and the data table is replaced by a new MyTable with
        ''' the same Fichier and the same row index, so the copy expands row variables
        ''' independently.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Obj As New MyTexte(False)
            Obj.Nom = Me.Nom
            Obj.MacroTexte = Me.MacroTexte
            Obj.mFiltre = Me.mFiltre
            Obj.Texte = Me.Texte
            Obj.IsTitre = Me.IsTitre
            Obj.Back = CType(Me.Back.Clone, MyPathBackground)
            Obj.BackTexte = CType(Me.BackTexte.Clone, MyPathBackground)
            Obj.F = CType(Me.F.Clone, Font)
            Obj.mOffset = Me.mOffset
            Obj.mMarge = Me.mMarge
            Obj.mFormat = Me.mFormat

            Obj.Align = Me.Align
            Obj.Angle = Me.Angle
            Obj.IsArc = Me.IsArc
            Obj.Arc = CType(Me.Arc.Clone, MyTexteArc)

            Obj.mFleche = CType(Me.mFleche.Clone, MyFleche)
            Obj.mPosText = Me.mPosText
            Obj.mBackType = Me.mBackType
            ' Without a table the copy keeps the default IndexPositionDansFichier, and GetTexte
            ' skips row variables for it.
            If Me.TaSELRAZO IsNot Nothing Then
                Obj.TaSELRAZO = New MyTable
                Obj.TaSELRAZO.Fichier = Me.TaSELRAZO.Fichier
                Obj.IndexPositionDansFichier = Me.IndexPositionDansFichier
            End If
            Return Obj
        End Function


#End Region
#Region "serializer"

        ''' <summary>
        ''' Runs the default constructor first so every sub-object exists before MySerialiseur fills
        ''' the values from info.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()

            'This is my custom serializer, formally called with context
            MySerialiseur.SetValues(Me, info)

        End Sub

        ''' <summary>
        ''' Fills info through MySerialiseur; the fields marked NonSerialized are expected to stay
        ''' out of the stored data.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            'This is my custom serializer, formally called with context
            MySerialiseur.GetValues(Me, info)

        End Sub

        ''' <summary>
        ''' Exposes Back through the interface type.
        ''' </summary>
        Public Property Background() As IBackground Implements ITexte.Background
            Get
                Return Me.Back
            End Get
            Set(value As IBackground)
                ' DirectCast throws InvalidCastException when the value is another IBackground
                ' implementation.
                Me.Back = DirectCast(value, MyPathBackground)
            End Set
        End Property

#End Region

    End Class

End Namespace
