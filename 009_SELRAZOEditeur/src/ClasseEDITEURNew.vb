' Drives a RichTextBox used as a code editor: it re-cases keywords, works out from the text before
' the caret which block (proc, tab, matrix, classe) and which proc option or argument is being
' typed, and shows completion lists and description tooltips. The statement analysis in
' RenvoiLigne, RenvoiLigneEnCours and LookForProc works on the combined string TexteBefore &
' mText.Text & TexteAfter, with box offsets shifted by SelStartTemp. LookForProc fills WhereAreWe,
' ProcEnCours, OptionEnCours and ArgumentEnCours, which FormatCase and IsListe read; IsListe then
' sets the flags that SetToolLVText reads when an item is accepted. Editeur and RTF must be
' assigned before editing starts, since the handlers use mED, Lignes and mText, and edits through
' Paste, Cut, Undo, Redo and the key handlers end by rebuilding Lignes and calling SaveMat.
Option Explicit On
#Region "Imports"
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms
Imports System.Drawing
Imports Selrazo.Config
Imports Selrazo.Windows.Forms

#End Region

''' <summary>
''' Not a control itself: it attaches to a RichTextBox through the WithEvents field mText and reacts
''' to that box's key, mouse and text events, while the owning EditeurControl holds the line matrix
''' and redraws.
''' </summary>
Public Class ClasseEDITEURNew

#Region "Declarations"

#Region "Declarations pour les fonctions systèmes"
    '***********************************************************
    'Déclarations pour éviter que la richBox ne scrolle à l'ecran
    '***********************************************************
    ' Définit un message utilisateur, utilisé pour 
    ' la communication avec le contrôle RichTextBox
    Private Const WM_USER As Integer = &H400     ' Référencement figé par Windows

    ' Retourne / définit la position de défilement de la zone visible.
    Private Const EM_GETSCROLLPOS As Integer = (WM_USER + 221)
    Private Const EM_SETSCROLLPOS As Integer = (WM_USER + 222)

    ' Active / désactive le rafraîchissement du contrôle
    Private Const WM_SETREDRAW As Integer = &HB

    ' Masque des évènements du contrôle RichTextBox
    Private Const EM_GETEVENTMASK As Integer = (WM_USER + 59)
    Private Const EM_SETEVENTMASK As Integer = (WM_USER + 69)

    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByRef lParam As IntPtr) As IntPtr
    End Function

#End Region

#Region "Variables générales"

    ''' <summary>
    ''' Line matrix of the owning editor, taken from mED.mMat.mLignes when Editeur is assigned. It
    ''' is rebuilt with InitLignes from the combined text after edits, colours the box in
    ''' ColorieText and maps a character index to a line in mText_MouseMove.
    ''' </summary>
    Private Lignes As MyMatLignes
    ''' <summary>
    ''' Owning editor control; SaveMat writes the rebuilt text into its mMat and asks it to redraw.
    ''' </summary>
    Private mED As EditeurControl


    ' Ensembles de tableau pour obtenir la liste déroulante
    ' Pour le mode "Base"
    Private oFonc1() As String
    Private oDefFonc1() As String
    Private oTypFonc1() As String
    Private oDescFonc1() As String

    ' Pour le mode "Macro"
    Private oFonc2() As String
    Private oDefFonc2() As String
    Private oTypFonc2() As String
    Private oDescFonc2() As String

    ' liaison avec EditorSQL
    Private Lang() As String
    Private Operateur() As String

    ' liaison avec Bdd (CONFIG.Abbreviations)
    Private Base() As String
    ''' <summary>
    ''' MacroLang and MacroFonc are filled from index 1 by Initialisation, and FormatCase loops from
    ''' 1 to their upper bound, so slot 0 stays empty and is never read.
    ''' </summary>
    Private MacroLang() As String
    Private MacroFonc() As String


    ' Déclarations de renvoi à la ligne automatique
    Private ListeNewLine As String           ' ListeNewline  caractères de saut de ligne acceptés
    Private ContinuLine As String            ' pour faire une ligne continue
    ''' <summary>
    ''' Context found by LookForProc; vbNullString when the caret is outside any block or after a
    ''' closing Fin... statement. FormatCase picks its keyword set from it, IsListe its list, and
    ''' SetToolTipFoncTab hands it to the parameter tooltip.
    ''' </summary>
    Private WhereAreWe As String             ' "INPROC" | "INTAB" | "INMATRIX" | "INCLASSE"
    Private ProcEnCours As String            ' nom de la proc en cours
    ''' <summary>
    ''' LookForProc stores the option and argument names upper-cased, and fills ArgumentEnCours only
    ''' for an argument whose EnumType is set, so IsListe can offer its enumerated values.
    ''' </summary>
    Private OptionEnCours As String          ' option de la proc en cours
    Private ArgumentEnCours As String        ' argument de l'option en cours


    ' RenvoiLigne
    Private IndiceLineStart As Integer       ' Renvoie l'indice où commence la ligne lancée par RenvoiLigne
    ''' <summary>
    ''' IndiceLineStart is set by RenvoiLigne to the start of the returned statement in the combined
    ''' text, shifted by the count of commented characters; ReplaceCase in first-word mode takes
    ''' PosPremMot - IndiceLineStart as the offset of the first word inside its string.
    ''' </summary>
    Private PosPremMot As Integer            ' première position du premier mot de la ligne en cours
    Private Fin As Integer
    Private DebPrev As Integer
    Private FinPrev As Integer

    ' LookForProc
    Private NiveauFor As Integer             ' niveau des boucles FOR..NEXT ( +1 si FOR , -1 SI NEXT)
    ''' <summary>
    ''' Nesting counters of LookForProc, which walks statements backward: a closing keyword counts
    ''' -1 and its opener +1, so a closed pair nets 0 and a positive value means the caret sits
    ''' inside an open block.
    ''' </summary>
    Private NiveauIf As Integer              ' niveau des boucles IF..EndIf ( +1 si if, -1 si EndIf)
    Private NiveauSelect As Integer          ' niveau Select
    Private NiveauWhile As Integer           ' niveau while  
    Private OpenP As Integer                 ' nombre de parenthèses ouvrantes '('
    Private CloseP As Integer                ' nombre de parenthèses fermantes ')'
    Private ParmFor() As String              ' parametres de boucle FOR
    Private ParmIF() As String               ' parametres de boucle IF


    ' Déclarations des objets Fonte
    Private ColTabProc As FontCONFIG
    ''' <summary>
    ''' Colour and font settings copied from CONFIG.EDITEUR by ReInitOptions; ColBackGround and
    ''' ColNormale are applied to the box when RTF is assigned.
    ''' </summary>
    Private ColProcédure As FontCONFIG
    Private ColMath As FontCONFIG
    Private ColCode As FontCONFIG
    Private ColOp As FontCONFIG               ' option de proc
    Private ColLogique As FontCONFIG
    Private ColOper As FontCONFIG            ' not eq in ge gt le lt ne
    Private ColChaine As FontCONFIG
    Private ColCommentaires As FontCONFIG
    Private ColMacro As FontCONFIG
    Private ColMacroFonc As FontCONFIG
    Private ColNormale As FontCONFIG
    Private ColBackGround As Color
    Private mNumBack As Color
    Private mNumSel As Color
    Private mNumNormal As Color
    Private mIsNumber As Boolean


    ' Pour l'affichage automatique
    Private IsNewLine As Boolean             ' vrai si un Enter réalisé alors scroll automatique
    ''' <summary>
    ''' While True, mText_TextChanged returns at once. Lock, EditeurPerso and the Tab abbreviation
    ''' expansion set it around changes made by code so those changes are not handled as typing.
    ''' </summary>
    Private IsChangePGMEDIT As Boolean       ' si vrai, scroll de tout le texte géré par le contrôle
    Private IsAbbr As Boolean                ' si vrai scroll sur le textbox permettant de gérer les abbréviations
    ''' <summary>
    ''' The field InCom is filled by RenvoiLigne; CountPar, ReplaceCase, ReplaceFonc and
    ''' NbCharComment declare local arrays named like these fields, which hide them.
    ''' </summary>
    Private InQ() As Boolean                 ' vrai si dans quote
    Private InCom() As Boolean               ' vrai si dans commentaire
    ''' <summary>
    ''' IsListe clears IsProcedure, IsProcedureOption, IsTabFunction, IsMacroFonc and
    ''' IsOptionArgument on each call and sets at most one flag per call; SetToolLVText checks them
    ''' in the order IsProcedure, IsProcedureOption, IsOptionArgument, IsMacroFonc to decide how the
    ''' accepted item is inserted.
    ''' </summary>
    Private IsProcedure As Boolean           ' true si proc géré dans le contrôle
    Private IsProcedureOption As Boolean     ' true si option de la proc géré dans le contrôle
    Private IsOptionArgument As Boolean      ' true si Argument géré dans le contrôle
    Private IsMacroFonc As Boolean           ' true si une macro fonction est géré dans le contrôle
    Private IsTabFunction As Boolean         ' vrai quand une fonction tab est en cours de saisie
    Private IsMatFunction As Boolean         ' vrai quand une fonction matrix est en cours de saisie
    Private Combo() As String                ' Tableau de l'entiereté des procs, Options et Arguments
    Private IndiceAbb As Integer
    Private MaxNum As Integer                ' Maximum des Numéros des Fonctions tab et matrix
    Private mFont As Font

#End Region

#Region "Liste et Listbox pour liste déroulante"

    Private mListe As Liste_Editeur
    Private mFonc As Liste_FoncParm
    ''' <summary>
    ''' Completion list shown under the caret by IsListe; accepting an item, by double-click or Tab,
    ''' goes through SetToolLVText.
    ''' </summary>
    Friend mToolLV As MyListBoxToolTip
    ''' <summary>
    ''' Parameter tooltip for tab functions, filled by SetToolTipFoncTab with the index of the
    ''' parameter being typed.
    ''' </summary>
    Friend mToolFonc As MyEditorFoncToolTip
    ''' <summary>
    ''' Description tooltip shown by mText_MouseMove for the proc, macro subroutine or tab function
    ''' under the mouse.
    ''' </summary>
    Friend mToolDesc As MyDescProcToolTip


    ''' <summary>
    ''' Double-clicking an item accepts it exactly as the Tab key does in mText_KeyUp.
    ''' </summary>
    Private Sub MyListBoxToolTip_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        SetToolLVText()
    End Sub

    ''' <summary>
    ''' Replaces the word around the caret with the focused list item. The word is the part before
    ''' the caret (LastWordSel, or LastWordMacro for macros) plus, except for macros, the part after
    ''' it (SuiteWordSel); the form of the inserted text depends on which flag IsListe set.
    ''' </summary>
    Private Sub SetToolLVText()
        Dim ST As String = mToolLV.FocusedItem.Text
        ' A proc name: a whole Proc ... Finproc skeleton is inserted and Lignes is rebuilt, since
        ' the statement structure changed.
        If IsProcedure Then
            Dim Mot As String = LastWordSel()
            Dim SuiteMot As String = SuiteWordSel()
            ' Mid(…, SelectionStart - 4, 5) covers the five characters just before the caret: for
            ' the text 'proc ' with the caret at 5 it reads positions 1 to 5. A match means no
            ' name has been typed yet, so the skeleton goes at the caret without replacing
            ' anything.
            If UCase(Mid(mText.Text, mText.SelectionStart - 4, 5)) = "PROC " Then
                Dim Intervalle As Integer = mText.SelectionStart - 4
                mText.SelectionLength = 0

                ' The block is 'Name;', a line holding two spaces, then 'Finproc;', each followed
                ' by a line break.
                Dim t As String = ST & ";" & vbCrLf & "  " & vbCrLf & "Finproc;" & vbCrLf
                mText.SelectedText = t
                ' The caret goes back 10 characters from the end of the inserted block. With line
                ' breaks stored as a single line feed in the box, that passes over 'Finproc;' and
                ' both breaks around it and lands at the end of the two-space line, ready for the
                ' proc body.
                mText.SelectionStart = mText.SelectionStart - 10
                Lignes.InitLignes(TexteBefore + mText.Text & TexteAfter)
            Else
                ' Otherwise the selection is widened over the partly typed name, before and after
                ' the caret, and replaced by the same skeleton.
                mText.SelectionStart = mText.SelectionStart - Len(Mot)
                Dim Intervalle As Integer = mText.SelectionStart - Len(Mot)
                mText.SelectionLength = Len(Mot) + Len(SuiteMot)

                Dim t As String = ST & ";" & vbCrLf & "  " & vbCrLf & "Finproc;" & vbCrLf
                mText.SelectedText = t
                mText.SelectionStart = mText.SelectionStart - 10

                Lignes.InitLignes(TexteBefore + mText.Text & TexteAfter)


            End If
        ElseIf IsProcedureOption Then
            ' Option or argument name: the word around the caret becomes the item followed by a
            ' space, so typing continues with the next token.
            Dim Mot As String = LastWordSel()
            Dim SuiteMot As String = SuiteWordSel()
            mText.SelectionStart = mText.SelectionStart - Len(Mot)
            mText.SelectionLength = Len(Mot) + Len(SuiteMot)
            mText.SelectedText = ST & " "
        ElseIf IsOptionArgument Then
            Dim Mot As String = LastWordSel()
            Dim SuiteMot As String = SuiteWordSel()
            mText.SelectionStart = mText.SelectionStart - Len(Mot)
            mText.SelectionLength = Len(Mot) + Len(SuiteMot)
            mText.SelectedText = ST & " "
        ElseIf IsMacroFonc Then
            ' Macro function: LastWordMacro includes the leading '%', and only the part before the
            ' caret is replaced, by the item and an empty '()'.
            Dim Mot As String = LastWordMacro()
            Dim SuiteMot As String = SuiteWordSel()
            mText.SelectionStart = mText.SelectionStart - Len(Mot)
            mText.SelectionLength = Len(Mot)
            mText.SelectedText = ST & "()"
            SuiteMot = mText.Text

        End If

        ' The list is hidden after every insertion; the flags stay as they are until the next
        ' IsListe call.
        mToolLV.Visible = False
    End Sub

#End Region

#Region "Fonction Constructive Propriétés Methodes"

    ''' <summary>
    ''' Keyword tables come first; ReInitOptions then reads the settings, and the popups are created
    ''' hidden afterwards.
    ''' </summary>
    Public Sub New()

        ' Initialisation des tableaux de mots clés (langage de base et macro)
        Initialisation()

        ' Initialisation du document Bdd CONFIG
        mIsSaved = True
        ' mIsSaved is True only during this call, which makes ReInitOptions skip
        ' Configuration.MyCONFIG.Save while the object is being built.
        ReInitOptions()
        mIsSaved = False

        mToolLV = New MyListBoxToolTip
        mToolLV.HideSelection = False
        AddHandler mToolLV.DoubleClick, AddressOf MyListBoxToolTip_DoubleClick
        mToolDesc = New MyDescProcToolTip
        mToolFonc = New MyEditorFoncToolTip

        mToolFonc.BorderStyle = BorderStyle.None

        mToolLV.Visible = False
        mToolFonc.Visible = False
        mToolDesc.Visible = False

    End Sub

    ''' <summary>
    ''' Copies every editor colour, font and numbering setting from CONFIG.EDITEUR into the fields.
    ''' The colours reach the box only when RTF is assigned; the font goes through the Font property
    ''' at once.
    ''' </summary>
    Public Sub ReInitOptions()
        ColTabProc = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.TabProc
        ColProcédure = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Procédure
        ColMath = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Math
        ColCode = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Code
        ColOp = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.OptionsProc
        ColLogique = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Logique
        ColOper = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Operateur
        ColChaine = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Chaine
        ColCommentaires = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Commentaires
        ColMacro = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Macro
        ColMacroFonc = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.MacroFonc
        ColNormale = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.NORMALE
        ColBackGround = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.BackColor
        mNumBack = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.NumberBackColor
        mNumSel = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.NumberSelected
        mNumNormal = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.NumberNormal
        mIsNumber = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.IsNumber
        ' The Font setter works on mText; when ReInitOptions runs from New, mText is still
        ' Nothing, the setter raises an exception, and the Catch keeps the font in mFont only.
        Try
            Font = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Font
        Catch ex As Exception
            mFont = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Font
        End Try

        ' Saves the configuration unless IsConfigAlReadySaved is set; mIsSaved is True during the
        ' save itself.
        If Not mIsSaved Then
            mIsSaved = True
            Configuration.MyCONFIG.Save()
            mIsSaved = False
        End If
    End Sub

    ''' <summary>
    ''' Fills the keyword tables. Each array is created one larger than its count, e.g. New
    ''' String(21) {} gives indexes 0 to 21 for 21 keywords stored at 1..21, so slot 0 stays empty;
    ''' a keyword added here needs the size raised with it.
    ''' </summary>
    Public Sub Initialisation()

        Base = New String(21) {}

        ' lien avec les amorces des fonctions tabulaires (Length, format, keep,....)
        Base(1) = "Proc"
        Base(2) = "Tab"
        Base(3) = "Fintab"
        Base(4) = "Finproc"
        Base(5) = "Ouvre"
        Base(6) = "Length"
        Base(7) = "Stock"
        Base(8) = "MacVar"
        Base(9) = "Keep"
        Base(10) = "Drop"
        Base(11) = "Format"
        Base(12) = "Join"
        Base(13) = "By"
        Base(14) = "Matrix"
        Base(15) = "FinMatrix"
        Base(16) = "TabInMat"
        Base(17) = "MatInTab"
        Base(18) = "Dim"
        Base(19) = "Delete"
        Base(20) = "Retain"
        Base(21) = "Label"


        ' mots clés du macro langage
        MacroLang = New String(16) {}

        MacroLang(1) = "%Sub"
        MacroLang(2) = "%If"
        MacroLang(3) = "%ElseIf"
        MacroLang(4) = "%Else"
        MacroLang(5) = "%EndIf"
        MacroLang(6) = "%For"
        MacroLang(7) = "%To"
        MacroLang(8) = "%Next"
        MacroLang(9) = "%Step"
        MacroLang(10) = "%FinSub"
        MacroLang(11) = "%While"
        MacroLang(12) = "%Wend"
        MacroLang(13) = "%Let"
        MacroLang(14) = "%Inclu"
        MacroLang(15) = "%Out"
        MacroLang(16) = "%Then"

        ' lien avec les noms de fonctions macros (%NObs, %Existe, ....)
        MacroFonc = New String(6) {}

        MacroFonc(1) = "%NObs"
        MacroFonc(2) = "%NVars"
        MacroFonc(3) = "%Existe"
        MacroFonc(4) = "%DirExiste"
        MacroFonc(5) = "%InputBox"
        MacroFonc(6) = "%FreeFile"


        ' mots reserves
        Lang = New String(14) {}

        ' lien avec EditorSQL
        Lang(1) = "To"
        Lang(2) = "For"
        Lang(3) = "Next"
        Lang(4) = "If"
        Lang(5) = "Then"
        Lang(6) = "Else"
        Lang(7) = "ElseIf"
        Lang(8) = "EndIf"
        Lang(9) = "While"
        Lang(10) = "Wend"
        Lang(11) = "Step"
        Lang(12) = "Select"
        Lang(13) = "Case"
        Lang(14) = "EndSelect"


        ' Opérateurs
        Operateur = New String(15) {}

        ' lien avec EditorSQL
        Operateur(1) = "And"
        Operateur(2) = "Or"
        Operateur(3) = "Not"
        Operateur(4) = "eq"
        Operateur(5) = "ne"
        Operateur(6) = "lt"
        Operateur(7) = "gt"
        Operateur(8) = "le"
        Operateur(9) = "ge"
        Operateur(10) = "="
        Operateur(11) = "<>"
        Operateur(12) = "<"
        Operateur(13) = ">"
        Operateur(14) = "<="
        Operateur(15) = ">="


        ' Initialisation des variables renvoiLigne et LookForProc
        ListeNewLine = ";" & vbLf        ' ListeNewline  caractères de saut de ligne acceptés
        ContinuLine = " _" & vbLf        ' pour faire une ligne continue
        WhereAreWe = vbNullString
        ProcEnCours = vbNullString

    End Sub

#End Region

#Region "Propriétés"

    ''' <summary>
    ''' Assigning the box applies the configured background and normal text colour, so ReInitOptions
    ''' must have run first, as New does; the font is not reapplied here.
    ''' </summary>
    Public Property RTF() As RichTextBox
        Get
            Return mText
        End Get
        Set(ByVal value As RichTextBox)
            mText = value
            mText.BackColor = ColBackGround
            mText.ForeColor = ColNormale.Couleur
        End Set
    End Property

    ''' <summary>
    ''' Public and WithEvents: the Handles clauses below attach to whatever box is stored here,
    ''' whether through RTF or directly, but a direct assignment skips the colours set by RTF.
    ''' </summary>
    Public WithEvents mText As RichTextBox

    ''' <summary>
    ''' Setting the editor also caches its line matrix in Lignes, which every rebuild and SaveMat
    ''' use; it must be set before any edit reaches those methods.
    ''' </summary>
    Public Property Editeur() As EditeurControl
        Get
            Return mED
        End Get
        Set(ByVal ed As EditeurControl)
            mED = ed
            Lignes = mED.mMat.mLignes
        End Set
    End Property

    ''' <summary>
    ''' True suppresses mText_TextChanged; it writes the same flag EditeurPerso toggles.
    ''' </summary>
    Public WriteOnly Property Lock() As Boolean
        Set(ByVal value As Boolean)
            IsChangePGMEDIT = value
        End Set
    End Property

    Private mIsSaved As Boolean
    ''' <summary>
    ''' When True, ReInitOptions does not save the configuration.
    ''' </summary>
    Public Property IsConfigAlReadySaved() As Boolean
        Get
            Return mIsSaved
        End Get
        Set(ByVal value As Boolean)
            mIsSaved = value
        End Set
    End Property

    ''' <summary>
    ''' Applies the font to the whole text: the caret is remembered, everything is selected and
    ''' given the font, then the caret is restored with an empty selection and SelectionFont set
    ''' again so new typing uses the font. Needs mText to be assigned.
    ''' </summary>
    Public Property Font() As Font
        Get
            Return mFont
        End Get
        Set(ByVal ft As Font)
            Dim selStart As Integer = mText.SelectionStart
            mFont = ft
            mText.Font = mFont
            mText.SelectAll()
            mText.SelectionFont = mFont

            mText.SelectionStart = selStart
            mText.SelectionLength = 0
            mText.SelectionFont = mFont
        End Set
    End Property

#End Region

#End Region

#Region "Reflection"

    ' *****************************************************************************************
    ' Analyse du texte de l'éditeur.
    ' RenvoiLigne retourne l'instruction où se trouve le curseur (hors commentaires)
    ' ainsi que l'indice de début de celle-ci (IndiceLineStart).
    '******************************************************************************************

    Public Function RenvoiLigne(ByVal SelStart As Integer) As String

        ' Retourne l'instruction en cours, ainsi que la position de l'indice de début de ligne
        Dim Deb As Integer
        Dim PosCom As Integer
        Dim Fin As String
        Dim TempRemArcade As New StringBuilder()
        Dim RemArcade As New StringBuilder

        ' Suppression des caractères en commentaire avant le curseur
        RemArcade.Append(TexteBefore & mText.Text & TexteAfter)
        MyEditeurFonctions.InCommentTab(TexteBefore & mText.Text & TexteAfter, InCom, "/*", "*/")
        ' Walking down from the caret means each Remove only shifts characters already visited, so
        ' the remaining InCom indexes still match RemArcade; SelStart drops by one per removed
        ' character to stay on the caret.
        For i As Integer = SelStart + SelStartTemp To 0 Step -1
            If InCom(i) Then
                RemArcade.Remove(i, 1)
                SelStart = SelStart - 1
            End If
        Next
        ' Deb starts just before the caret as a 1-based position in the comment-free text; at 0 or
        ' below the caret is at the very start and vbNullString is returned.
        Deb = SelStart + SelStartTemp - 1

        If Deb <= 0 Then
            Return vbNullString
        End If

        Dim St1 As String = RemArcade.ToString
        ' Characters are prepended one by one while moving back; the loop stops when the
        ' characters at Deb - 1 and Deb are ';' and a line feed, or when Deb reaches 2. A ';' not
        ' followed by a line feed does not stop it, so several statements on one line come back
        ' together.
        TempRemArcade.Append(Mid(St1, Deb, 1))

        ' Cette boucle permet de revenir au début de l'instruction ( ; ) en lisant en arrière.

        Do While Deb > 2 And Not Mid(St1, Deb - 1, 2) = ListeNewLine
            Deb = Deb - 1
            TempRemArcade.Insert(0, (Mid(St1, Deb, 1)))
            Fin = TempRemArcade.ToString
        Loop


        ' When the loop stopped on a ';' and line feed pair, the first kept character is that line
        ' feed, which this drops; when it stopped at Deb = 2, the first two characters are put
        ' back just below.
        TempRemArcade.Remove(0, 1)
        ' PosCom counts the commented characters up to the caret in the box text, so that
        ' IndiceLineStart points into the text with its comments.
        PosCom = NbCharComment(mText.SelectionStart + SelStartTemp)
        ' Deb = 2 means no statement break was found: the statement starts at the beginning of the
        ' text, the first two characters, never read by the loop, are added, and the line starts
        ' at 0 plus the comment count.
        If Deb = 2 Then
            TempRemArcade.Insert(0, Mid(St1, 1, 2))
            IndiceLineStart = 0 + PosCom
        Else
            IndiceLineStart = Deb + PosCom
        End If


        Return TempRemArcade.ToString


    End Function

    ''' <summary>
    ''' Returns the statement under way at SelStart: the combined text up to that point, with every
    ''' line break removed, split on ';'. For 'Proc SORT;' line feed 'By x' the pieces are 'Proc
    ''' SORT' and 'By x', so 'By x' comes back; for 'a;b;' the last piece is empty and 'b', the
    ''' statement just finished, comes back. Comments are not removed here.
    ''' </summary>
    Public Function RenvoiLigneEnCours(ByVal SelStart As Integer) As String
        Dim temp As String
        Dim RemArcade As New StringBuilder
        RemArcade.Append(TexteBefore & mText.Text & TexteAfter)

        If SelStart + SelStartTemp <= 0 Then
            Return vbNullString
        End If

        temp = Mid(RemArcade.ToString, 1, SelStart + SelStartTemp)

        Dim temps() As String
        ' Suppression des sauts de ligne
        temp = temp.Replace(vbLf, "").Replace(vbCr, "")

        temps = temp.Split(";"c)
        If UBound(temps) = 0 Then Return temps(0)
        If UBound(temps) = -1 Then Return vbNullString
        ' Lorsque l'instruction vient d'être terminée, on renvoie la précédente
        If temps(UBound(temps)) = "" Then Return temps(UBound(temps) - 1)
        Return temps(UBound(temps))

    End Function


    ''' <summary>
    ''' Formats text line by line for analysis: trailing spaces before line feeds are removed, each
    ''' line keeps its indentation as FirstPos - 1 spaces and the rest goes through NettoyeCode,
    ''' then a space is put back before every line feed. '  a ' line feed ' b' becomes two spaces,
    ''' NettoyeCode('a'), ' ' and a line feed, then one space and NettoyeCode('b').
    ''' </summary>
    Public Function FormatLigne(ByVal St As String) As String
        ' Retourne la ligne formatée à des fins d'analyse

        Dim IndiceDebut As Integer                    ' Indice du dernier \n traité
        Dim PosMot As Integer                         ' Position du 1er caractère pas espace de la ligne
        Dim IndiceFin As Integer                      ' Indice fin de la ligne en cours
        Dim IndiceLast As Integer                     ' Indice du \n suivant
        Dim sb As New StringBuilder
        Dim ReturnLine As String                      ' Renvoie la ligne traitée
        'suppression des caractères non désirés

        St = MyEditeurFonctions.ReplaceChaine(St, " " & vbLf, vbLf)

        If St = vbNullString Then Return vbNullString

        ' On commence par le début de la ligne
        IndiceFin = InStr(1, St, vbLf)

        ' pas de saut de ligne donc on renvoie simplement la ligne
        If IndiceFin = 0 Then
            ' Single line: indentation plus the cleaned rest. FirstPos returns Len + 1 on a blank
            ' line, so a line of three spaces gives three spaces and an empty rest.
            PosMot = FirstPos(St)
            sb.Append(Space(PosMot - 1))
            sb.Append(MyEditeurFonctions.NettoyeCode(Mid(St, PosMot, Len(St) - PosMot + 1)))
            Return sb.ToString
            ' On s'assure qu'il n'y a pas plusieurs saut de lignes au début
            ' Ce cas se produit lorque l'on met à la ligne un élément d'une instruction
        ElseIf IndiceFin = 1 Or IndiceFin = 2 Then
            ' Leading empty lines: each line feed found at the scan position is copied to the
            ' output, and IndiceDebut ends on the last of them so the next line is measured from
            ' there. IndiceFin = 2 covers one character before the first line feed.
            Do While InStr(IndiceFin, St, vbLf) = IndiceFin
                sb.Append(vbLf)
                IndiceDebut = IndiceFin
                IndiceFin = IndiceFin + 1
            Loop
            ' Next line feed after the leading ones; with none, the remainder is the only line
            ' left and is formatted and returned here.
            IndiceFin = InStr(IndiceFin, St, vbLf)
            If IndiceFin = 0 Then
                PosMot = FirstPos(Mid(St, IndiceDebut + 1))
                sb.Append(Space(PosMot - 1))
                sb.Append(MyEditeurFonctions.NettoyeCode(Mid(St, IndiceDebut + PosMot)))
                Return sb.ToString
            End If
        End If

' Loop over the lines between IndiceDebut and IndiceFin, with GoTo Bloup as the back edge.
Bloup:
        ' When nothing but at most one line feed has been written, the line is measured from the
        ' start of St, FirstPos skipping any leading line breaks; otherwise from the character
        ' after IndiceDebut, the previous line feed.
        If sb.Length > 0 And Not sb.ToString = vbLf Then
            PosMot = FirstPos((Mid(St, IndiceDebut + 1, IndiceFin - IndiceDebut - 1)))
            ReturnLine = MyEditeurFonctions.NettoyeCode(Mid(St, IndiceDebut + PosMot, IndiceFin - PosMot - IndiceDebut))
        Else
            PosMot = FirstPos(St)
            ReturnLine = MyEditeurFonctions.NettoyeCode(Mid(St, PosMot, IndiceFin - PosMot))
        End If
        IndiceLast = InStr(IndiceFin + 1, St, vbLf)
        sb.Append(Space(PosMot - 1))
        sb.Append(ReturnLine)
        sb.Append(vbLf)

        ' The current line feed becomes the start of the next line; the loop ends when no further
        ' line feed exists.
        IndiceDebut = IndiceFin
        IndiceFin = IndiceLast
        If IndiceFin > 0 Then GoTo Bloup

        ' Traitement de la fin de la dernière ligne de code
        PosMot = FirstPos(Mid(St, IndiceDebut + 1))
        ' The text after the last line feed is the final line and gets no line feed of its own.
        sb.Append(Space(PosMot - 1))
        sb.Append(MyEditeurFonctions.NettoyeCode(Mid(St, IndiceDebut + PosMot)))

        ' Puts back the space before each line feed trimmed at the start, so every line except the
        ' last ends with ' ' and a line feed.
        sb.Replace(vbLf, " " & vbLf)

        Return sb.ToString


    End Function

    Private Function NbCharComment(ByRef SelStart As Integer) As Integer
        Dim StFoo As New StringBuilder
        Dim InCom As Boolean()


        StFoo.Append(mText.Text)
        MyEditeurFonctions.InCommentTab(mText.Text, InCom, "/*", "*/")

        For i As Integer = SelStart To 0 Step -1
            If InCom(i) Then NbCharComment += 1
        Next
    End Function


    ''' <summary>
    ''' Only the combined text before the caret is read, split on ';'; the first statement found
    ''' going backward whose first word is a block keyword or a closing keyword decides the context.
    ''' </summary>
    Public Sub LookForProc(ByVal SelStart As Integer)
        ' Analyse en arrière des instructions précédant le curseur.
        ' Elle s'arrête aux mots clés PROC, TAB, MATRIX, CLASSE et à leurs fins,
        ' et détermine où l'on se trouve (WhereAreWe) ainsi que la proc,
        ' l'option et l'argument en cours.

        Dim St1 As String
        Dim St As String
        Dim i As Integer
        Dim Dernier As String

        ' The counters restart on every call because they only describe the statements between the
        ' caret and the keyword found.
        NiveauFor = 0                    ' initialisation niveau des for
        NiveauIf = 0                     ' initialisation niveau des if
        NiveauWhile = 0                  ' initialisation niveau des while


        Dim tempSelstart As Integer = SelStart + SelStartTemp

        Dim Memoire As String = (TexteBefore & mText.Text & TexteAfter)

        ' At the very start of the text there is nothing before the caret, so every context value
        ' is cleared.
        If SelStart + SelStartTemp = 0 Then
            WhereAreWe = vbNullString
            ProcEnCours = vbNullString
            OptionEnCours = vbNullString
            ArgumentEnCours = vbNullString
            Exit Sub
        End If

        ' découpage de la memoire en instructions => arrêt de la ligne sur le ;
        Dim TabMem() As String
        ' Only the text before the caret is split, so statements after it never affect the
        ' context.
        Dim St2 As String = Memoire.Substring(0, tempSelstart)
        TabMem = St2.Split(";"c)

        ' The last piece is the statement being typed. It is dropped unless it starts with a
        ' carriage return and line feed, since Dernier otherwise stays Nothing and equals
        ' vbNullString; with a single piece, i.e. no ';' yet, it is kept and examined.
        If UBound(TabMem) > 0 Then
            If InStr(1, TabMem(UBound(TabMem)), vbCrLf) = 1 Then
                Dernier = Mid(TabMem(UBound(TabMem)), 2)
            End If
            If Dernier = vbNullString Then
                ReDim Preserve TabMem(UBound(TabMem) - 1)
            End If
        End If

        If UBound(TabMem) >= 0 Then
            For i = UBound(TabMem) To 0 Step -1
                ' Line breaks and '_' continuation marks are removed so the first word is read
                ' across continued lines; every '_' in the statement goes.
                St1 = TabMem(i).Replace(vbLf, "").Replace(vbCr, "").Replace("_", Nothing)
                St = FirstMot(St1)
                Select Case St.ToUpper
                    ' Inside a proc: the name is the second word of the Proc statement, and the
                    ' option is the first word of the statement under way; both are checked
                    ' against the proc definitions in CONFIG.GENERAL.mProcs.
                    Case Is = "PROC"
                        WhereAreWe = "INPROC"
                        ProcEnCours = WhichProc(St1.Trim())
                        Dim stPassage As String = RenvoiLigneEnCours(SelStart)
                        Dim stOpt As String = FirstMot(stPassage)
                        ' An unknown proc ends the search with ProcEnCours set and the option and
                        ' argument left from before.
                        If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.ProcExist(ProcEnCours) Then Exit For
                        Dim pr As MyProc = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(ProcEnCours)
                        If pr.OptionExist(stOpt) Then
                            OptionEnCours = stOpt.ToUpper
                            ArgumentEnCours = vbNullString

                            Dim Op As MyOption = pr(stOpt)
                            ' For an option with arguments, the argument is the word in front of
                            ' the last '=' when the caret is close after it. In 'Method = me' with
                            ' the caret after 'me' (SelStart 11), LastWordSel gives 'me', LastEgal
                            ' gives 8, 11 - 8 = 3 is below 2 + 3, and LastWordSel(6) returns
                            ' 'Method'.
                            If Op.IsAvecArguments Then
                                Dim rmot As String = LastWordSel(SelStart)
                                Dim p1 As Integer = CInt(LastEgal(SelStart))
                                Dim rper As String
                                If (SelStart - p1) < (rmot.Length + 3) Then
                                    rper = LastWordSel(p1 - 2)
                                End If

                                ' ArgumentEnCours is filled only for an argument that has an
                                ' EnumType, the case where IsListe lists values instead of
                                ' argument names.
                                If Op.Args.ArgExist(rper) Then
                                    Dim pa As MyArg = Op.Args(rper)
                                    If Not pa.EnumType Is Nothing Then
                                        ArgumentEnCours = rper.ToUpper
                                    End If
                                End If
                            End If
                        Else : OptionEnCours = vbNullString
                        End If

                        Exit For
                    Case Is = "TAB"
                        WhereAreWe = "INTAB"
                        ProcEnCours = vbNullString
                        OptionEnCours = vbNullString
                        ArgumentEnCours = vbNullString
                        Exit For
                    Case Is = "MATRIX"
                        WhereAreWe = "INMATRIX"
                        ProcEnCours = vbNullString
                        OptionEnCours = vbNullString
                        ArgumentEnCours = vbNullString
                        Exit For
                    Case Is = "CLASSE"
                        WhereAreWe = "INCLASSE"
                        ProcEnCours = vbNullString
                        OptionEnCours = vbNullString
                        ArgumentEnCours = vbNullString
                        Exit For
                    ' A closing keyword clears the context only when the For and If counts are 0;
                    ' either way the search stops here.
                    Case Is = "FINPROC", "FINTAB", "FINMATRIX", "FINCLASSE"
                        If NiveauFor = 0 And NiveauIf = 0 Then
                            WhereAreWe = vbNullString
                            ProcEnCours = vbNullString
                            OptionEnCours = vbNullString
                            ArgumentEnCours = vbNullString
                        End If
                        Exit For
                    ' Any other statement only updates the nesting counts, and only for statements
                    ' before the last one kept; with i = UBound(TabMem) the statement is not
                    ' counted.
                    Case Else

                        If i < UBound(TabMem) Then
                            Select Case St.ToUpper
                                Case Is = "WHILE"
                                    NiveauWhile = NiveauWhile + 1
                                Case Is = "WEND"
                                    NiveauWhile = NiveauWhile - 1
                                Case Is = "FOR"
                                    NiveauFor = NiveauFor + 1
                                Case Is = "NEXT"
                                    NiveauFor = NiveauFor - 1
                                Case Is = "IF"
                                    NiveauIf = NiveauIf + 1
                                Case Is = "ENDIF"
                                    NiveauIf = NiveauIf - 1
                                Case Is = "SELECT"
                                    NiveauSelect = NiveauSelect + 1
                                Case Is = "ENDSELECT"
                                    NiveauSelect = NiveauSelect - 1
                            End Select
                        End If
                End Select
            Next i
        Else
            WhereAreWe = vbNullString
            ProcEnCours = vbNullString
            OptionEnCours = vbNullString
            ArgumentEnCours = vbNullString
        End If
    End Sub

    ''' <summary>
    ''' Restores the canonical case of keywords in St: macro keywords and functions everywhere, then
    ''' the keyword set of the current WhereAreWe. ReplaceCase and ReplaceFonc compare upper-cased,
    ''' so any spelling such as 'KEEP' or 'kEeP' is rewritten to the form given as replacement.
    ''' </summary>
    Public Function FormatCase(ByVal St As String) As String

        ' St est une instruction dont les mots clés sont remis dans leur casse
        ' selon le contexte (WhereAreWe)

#Region "Replace Macro"

        ' Modifications des mots clés des macro langages
        Dim n As Integer = 1
        Dim m As Integer
        Dim i As Integer

        ' Macro keywords are re-cased wherever they stand as space-separated words, starting at
        ' index 1 of MacroLang.
        For n = 1 To MacroLang.GetUpperBound(0)
            St = ReplaceCase(St, LCase(MacroLang(n)), MacroLang(n))
        Next


        ' Modifications des fonctions de macro langages
        For m = 1 To MacroFonc.GetUpperBound(0)
            ' Macro functions are matched with their opening parenthesis, so '%nobs(' becomes
            ' '%NObs(' while a bare '%nobs' is not touched by this loop.
            St = ReplaceFonc(St, MacroFonc(m).ToLower & "(", MacroFonc(m) & "(")
        Next

        ' Subroutines defined in the configuration get the casing stored for their name: the
        ' search is case-insensitive and the stored spelling is inserted, so '%mafonc(' becomes
        ' '%MaFonc(' for a subroutine named MaFonc.
        For Each kvp As KeyValuePair(Of String, Configuration.MySubRoutine) In Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FoncMacros
            St = ReplaceFonc(St, String.Concat("%", kvp.Value.NomDeLaSubroutine, "("), String.Concat("%", kvp.Value.NomDeLaSubroutine, "("))
        Next

#End Region

#Region "Mise en MAjuscule des Proc, Fonct ... "

        ' Remplacement de certains mots clés (en minuscule) par leur équivalent avec majuscule

        If WhereAreWe = "INTAB" Then
            ' In a tab block, words passed with True are re-cased only as the first word of the
            ' statement; the others wherever they stand as space-separated words outside strings
            ' and comments.
            St = ReplaceCase(St, "tab", "Tab", True)
            St = ReplaceCase(St, "where", "Where")
            St = ReplaceCase(St, "rename", "Rename")
            St = ReplaceCase(St, "keep", "Keep")
            St = ReplaceCase(St, "drop", "Drop")
            St = ReplaceCase(St, "for", "For", True)
            St = ReplaceCase(St, "next", "Next", True)
            St = ReplaceCase(St, "to", "To")
            St = ReplaceCase(St, "step", "Step")
            St = ReplaceCase(St, "if", "If", True)
            St = ReplaceCase(St, "While", "While", True)
            St = ReplaceFonc(St, "and", "And")
            St = ReplaceFonc(St, "or", "Or")
            St = ReplaceFonc(St, "in", "In")
            St = ReplaceCase(St, "then", "Then")
            St = ReplaceCase(St, "else", "Else", True)
            St = ReplaceCase(St, "elseif", "ElseIf", True)
            St = ReplaceCase(St, "endif", "EndIf", True)
            St = ReplaceCase(St, "select", "Select", True)
            St = ReplaceCase(St, " case", " Case", True)
            St = ReplaceCase(St, vbCrLf & "case", vbCrLf & "Case", True)
            St = ReplaceCase(St, "endselect", "EndSelect", True)
            St = ReplaceCase(St, "wend", "Wend", True)
            St = ReplaceCase(St, "ouvre", "Ouvre", True)
            St = ReplaceCase(St, "length", "Length", True)
            St = ReplaceCase(St, "retain", "Retain", True)
            St = ReplaceCase(St, "stock", "Stock", True)
            St = ReplaceCase(St, "delete", "Delete", True)
            St = ReplaceCase(St, "fullmerge", "FullMerge", True)
            St = ReplaceCase(St, "rightmerge", "RightMerge", True)
            St = ReplaceCase(St, "leftmerge", "LeftMerge", True)
            St = ReplaceCase(St, "innermerge", "InnerMerge", True)
            St = ReplaceCase(St, "fulljoin", "FullJoin", True)
            St = ReplaceCase(St, "rightjoin", "RightJoin", True)
            St = ReplaceCase(St, "leftjoin", "LeftJoin", True)
            St = ReplaceCase(St, "innerjoin", "InnerJoin", True)
            St = ReplaceCase(St, "by", "By", True)
            St = ReplaceCase(St, "format", "Format", True)
            St = ReplaceCase(St, "macvar", "MacVar", True)
            St = ReplaceCase(St, "keep", "Keep")
            St = ReplaceCase(St, "drop", "Drop")
            St = ReplaceCase(St, "where", "Where")
            St = ReplaceCase(St, "rename", "Rename")

            ' Tab functions from TabFonctions are re-cased by their name with its parenthesis.
            For Each de As DictionaryEntry In TabFonctions
                Dim dft As MyTabFonc = DirectCast(de.Value, MyTabFonc)
                St = ReplaceFonc(St, dft.NomDeLaFonctionAvecParenthese, dft.NomDeLaFonctionAvecParenthese)
            Next

        ElseIf WhereAreWe = "INPROC" Then
            ' In a proc, every known proc name is re-cased wherever it appears as a word, then the
            ' options of the current proc, as first words only.
            St = ReplaceCase(St, "proc", "Proc", True)
            Dim l As MyProcs = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs
            Dim pr As MyProc = Nothing


            For i = 0 To l.Count - 1
                St = ReplaceCase(St, l(i).NomProc, l(i).NomProc)   ' remplacement du nom du proc
            Next

            If l.ProcExist(ProcEnCours) Then
                ' Once the proc is known, in the SQL proc every '*' gets a space on each side
                ' ('count(*)' becomes 'count( * )'), then each option of the proc is re-cased when
                ' it is the first word of the statement.
                pr = l(ProcEnCours)

                ' Cas particulier du SQL
                If ProcEnCours = "SQL" Then St = Replace(St, "*", " * ")

                For i = 0 To pr.Count - 1
                    St = ReplaceCase(St, pr(i).NomAvecCasse, pr(i).NomAvecCasse, True)   ' remplacement des options
                Next

            End If


        ElseIf WhereAreWe = "INMATRIX" Then
            ' Matrix blocks use their own keyword set plus the matrix function names from
            ' CONFIG.EDITEUR.FonctionsMatrix, matched with their parenthesis.
            St = ReplaceCase(St, "matrix", "Matrix", True)
            St = ReplaceCase(St, "tabinmat", "TabInMat", True)
            St = ReplaceCase(St, "matintab", "MatInTab", True)
            St = ReplaceCase(St, "dim", "Dim", True)
            St = ReplaceCase(St, "for", "For", True)
            St = ReplaceCase(St, "next", "Next", True)
            St = ReplaceCase(St, "to", "To")
            St = ReplaceCase(St, "step", "Step")
            St = ReplaceCase(St, "if", "If", True)
            St = ReplaceCase(St, "else", "Else", True)
            St = ReplaceCase(St, "elseif", "ElseIf", True)
            St = ReplaceCase(St, "endif", "EndIf", True)
            St = ReplaceCase(St, "then", "Then")
            St = ReplaceFonc(St, "and", "And")
            St = ReplaceFonc(St, "or", "Or")
            St = ReplaceCase(St, "select", "Select", True)
            St = ReplaceCase(St, "case", "Case", True)
            St = ReplaceCase(St, "endselect", "EndSelect", True)
            St = ReplaceCase(St, "While", "While", True)
            St = ReplaceCase(St, "Wend", "Wend", True)
            St = ReplaceCase(St, "macvar", "MacVar", True)

            For Each fm As Configuration.MyDefFONC In Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FonctionsMatrix   ' remplacement des fonctions matrix
                St = ReplaceFonc(St, fm.NomDeLaFonction & "(", fm.NomDeLaFonction & "(")
            Next

        ElseIf WhereAreWe = "INCLASSE" Then
            St = ReplaceCase(St, "classe", "Classe", True)

        Else                                                                                   ' remplacement des fins de proc, classe..
            ' Outside any block only the closing keywords and the Lib and Journal statements are
            ' re-cased, each as the first word.
            St = ReplaceCase(St, "finmatrix", "FinMatrix", True)
            St = ReplaceCase(St, "finproc", "Finproc", True)
            St = ReplaceCase(St, "fintab", "Fintab", True)
            St = ReplaceCase(St, "finclasse", "FinClasse", True)
            St = ReplaceCase(St, "lib", "Lib", True)
            St = ReplaceCase(St, "journal", "Journal", True)

        End If
#End Region

        FormatCase = St

    End Function

    ''' <summary>
    ''' Second space-separated word of the line, upper-cased: 'Proc sort data=x' gives 'SORT', a
    ''' line of one word gives an empty string. Split uses single spaces, so two spaces after 'Proc'
    ''' give an empty second word.
    ''' </summary>
    Public Function WhichProc(ByVal Ligne As String) As String
#Region "Description"
        ' Cette fonction récupere le deuxieme mot du proc et le retourne s'il y en a un
#End Region

        Dim s(), procedure As String
        procedure = ""
        s = Split(Ligne, " ")
        If UBound(s) > 0 Then procedure = s(1).ToUpper
        WhichProc = procedure
    End Function

    ''' <summary>
    ''' First word of St: leading spaces are skipped, then characters are read up to the first one
    ''' found in ListeCharSpe. '  Proc sort' gives 'Proc', 'Tab=x' gives 'Tab'.
    ''' </summary>
    Public Function FirstMot(ByVal St As String) As String
        Dim i As Integer
        Dim n As Integer

        i = 1
        Do While Mid(St, i, 1) = " "
            i = i + 1
        Loop
        n = i

        ' Past the end of St, Mid returns an empty string and InStr with an empty search string
        ' returns 1, so the loop also stops at the end of the text.
        Do While InStr(1, ListeCharSpe, Mid(St, i, 1)) = 0
            i = i + 1
        Loop
        FirstMot = Mid(St, n, i - n)
    End Function

    ''' <summary>
    ''' 1-based position of the first character that is not a space, carriage return or line feed;
    ''' the For loop leaves i at Len + 1 when there is none, so '   x' gives 4 and '' gives 1.
    ''' </summary>
    Public Function FirstPos(ByVal St As String) As Integer

        Dim i As Long

        For i = 1 To Len(St)
            If Mid(St, i, 1) <> " " And Mid(St, i, 1) <> vbCr And Mid(St, i, 1) <> vbLf Then GoTo 1
        Next
1:
        FirstPos = CInt(i)
    End Function

    ''' <summary>
    ''' Same result as FirstPos, computed with an Integer counter.
    ''' </summary>
    Public Function FirstPosMot(ByVal St As String) As Integer

        Dim i As Integer
        For i = 1 To Len(St)
            If Mid(St, i, 1) <> " " And Mid(St, i, 1) <> vbCr And Mid(St, i, 1) <> vbLf Then GoTo 2
        Next
2:
        FirstPosMot = i
    End Function


#End Region

#Region "Fonctions de comptage who counts with IDE considerations"

    Public Function CountPar(ByVal St As String) As Integer
#Region "Description"
        ' Cette fonction analyse le nombre de parentheses ouvertes dans l'instruction st
        ' Elle ne prends pas en compte les parentheses dans les chaines de caractére
        ' ni dans les commentaires
        '
        '*******************************************************************************
#End Region

        Dim n As Integer
        Dim i As Integer
        Dim St1 As String
        Dim InQ() As Boolean
        Dim InCom() As Boolean
        MyEditeurFonctions.InQuoteTab(St, InQ, "'")
        MyEditeurFonctions.InCommentTab(St, InCom, "/*", "*/")

        n = 0
        For i = 1 To Len(St)
            ' InQ is read at the 1-based position and InCom at the 0-based one, the same pairing
            ' ReplaceCase uses.
            If Not InQ(i) And Not InCom(i - 1) Then
                St1 = Mid(St, i, 1)
                If St1 = "(" Then
                    n = n + 1
                ElseIf St1 = ")" Then
                    n = n - 1
                End If
                If n < 0 Then Exit For
            End If
        Next
        CountPar = n
    End Function

#End Region

#Region "Fonction ReplaceCase() for 1er words"

    ''' <summary>
    ''' Re-cases Mot to Remp in one statement. By default every space-separated piece equal to Mot,
    ''' ignoring case, is replaced unless flagged as in a string or comment, and the pieces are
    ''' joined again with single spaces: ('if x then', 'then', 'Then') gives 'if x Then', while
    ''' 'then;' or 'x=then' are not touched because the piece is not exactly the word.
    ''' </summary>
    Public Function ReplaceCase(ByVal St As String,
                                ByVal Mot As String,
                                ByVal Remp As String,
                                Optional ByVal FirstWordOnly As Boolean = False) As String
#Region "Description"

        ' St est le texte source
        ' Mot est le mot de recherche
        ' Remp est la valeur avec laquelle remplacer Mot
        ' FirstWordOnly = Vrai : seul le premier mot de l'instruction est remplacé
        ' FirstWordOnly = Faux : chaque mot égal à Mot (hors chaînes et commentaires)
        '        est remplacé, puis les morceaux sont rassemblés.
#End Region

        ' Always True, so the ElseIf below is the first-word mode.
        Dim MakeFirstWordUpperCase As Boolean = True
        Dim n As Integer
        Dim InCom() As Boolean
        Dim InQ() As Boolean
        Dim Temp As New StringBuilder
        Dim TempArray() As String

        If St = vbNullString Then Return vbNullString

        MyEditeurFonctions.InQuoteTab(St, InQ, "'")
        MyEditeurFonctions.InCommentTab(St, InCom, "/*", "*/")

        TempArray = St.Split(" "c)

        If FirstWordOnly = False Then

            If TempArray(0).ToUpper = Mot.ToUpper And Not InQ(1) And Not InCom(0) Then TempArray(0) = Remp
            Temp.Append(TempArray(0))

            If TempArray.Length > 1 Then

                For n = 1 To TempArray.Length - 1

                    ' Temp holds the pieces rebuilt so far; while Remp has Mot's length, as in
                    ' every call from FormatCase, Temp.Length is the offset in St of the space
                    ' before this piece, and the quote and comment flags are read there.
                    If TempArray(n).ToUpper = Mot.ToUpper And Not InQ(Temp.Length + 1) And Not InCom(Temp.Length) Then TempArray(n) = Remp
                    Temp.Append(" ")
                    Temp.Append(TempArray(n))
                Next

            End If

        ElseIf FirstWordOnly = MakeFirstWordUpperCase Then

            ' First-word mode: St starts at IndiceLineStart in the combined text and its first
            ' word at PosPremMot, so the word starts PosPremMot - IndiceLineStart characters into
            ' St; when that offset reaches the end, an empty string is returned.
            If Len(St) + IndiceLineStart - PosPremMot <= 0 Then Return vbNullString
            TempArray = Split(Mid(St, PosPremMot - IndiceLineStart + 1, St.Length + IndiceLineStart - PosPremMot), " ")

            ' The first piece may carry the line break typed right after the keyword; it then
            ' matches Mot plus vbCrLf and keeps the break after Remp. Strings and comments are not
            ' checked in this mode.
            If TempArray(0).ToUpper = Mot.ToUpper Then
                TempArray(0) = Remp

            ElseIf TempArray(0).ToUpper = Mot.ToUpper & vbCrLf Then
                ' Cas particulier du vbcrlf qui est collé au mot clé à la 1 ere ligne de l'instruction
                TempArray(0) = Remp & vbCrLf
            End If

            ' The characters before the first word are copied unchanged ahead of the rebuilt
            ' pieces.
            If PosPremMot - IndiceLineStart >= 1 Then Temp.Append(Mid(St, 1, PosPremMot - IndiceLineStart))

            For n = 0 To TempArray.GetUpperBound(0)
                If n = 0 Then
                    Temp.Append(TempArray(n))
                Else
                    Temp.Append(" ")
                    Temp.Append(TempArray(n))
                End If
            Next
        End If

        Return Temp.ToString
    End Function

#End Region

#Region "Fonction ReplaceFonc() for functions on all words"

    ''' <summary>
    ''' Re-cases every occurrence of Fonc, found case-insensitively in St, by writing Casse in
    ''' place. An occurrence counts at the start of St, or when the character before it is in
    ''' ListeCharSpe and it is outside strings and comments: in 'x and y or color' with 'or', the
    ''' 'or' after a space is replaced and the one inside 'color' is not.
    ''' </summary>
    Public Function ReplaceFonc(ByVal St As String, ByVal Fonc As String, ByVal Casse As String) As String

        Dim InCom() As Boolean
        Dim InQ() As Boolean
        Dim i As Integer
        Dim stT As New StringBuilder
        ' stT is edited at indexes found in St, which stay aligned only while Casse has Fonc's
        ' length, as in each call from FormatCase.
        stT.Append(St)
        MyEditeurFonctions.InQuoteTab(St, InQ, "'")
        MyEditeurFonctions.InCommentTab(St, InCom, "/*", "*/")

        ' On repere chacune des occurences de la fonction
        i = St.ToUpper.IndexOf(Fonc.ToUpper)

        While i >= 0

            'On teste que la fonction n'est ni entre guillemets ni en commentaire
            If i > 0 Then
                If ListeCharSpe.IndexOf(stT.ToString.Substring(i - 1, 1)) > -1 And Not InQ(i) And Not InCom(i - 1) Then
                    stT.Remove(i, Fonc.Length)
                    stT.Insert(i, Casse)
                End If
            Else
                ' An occurrence at index 0 is replaced without the quote and comment checks.
                stT.Remove(0, Fonc.Length)
                stT.Insert(0, Casse)
            End If
            ' The next search starts one character past the end of this match, so an occurrence
            ' that begins right after the previous one is not seen.
            i = St.ToUpper.IndexOf(Fonc.ToUpper, i + Fonc.Length + 1)
        End While
        Return stT.ToString

    End Function

#End Region

#Region "Saisie avec abbreviations"

    ''' <summary>
    ''' Word ending at the caret for macro completion: characters are collected backward until a
    ''' space or line feed, which is left out, or a '%', which is kept and ends the word. 'x = %nob'
    ''' gives '%nob', 'x = nob' gives 'nob', so callers test the first character for '%'.
    ''' </summary>
    Public Function LastWordMacro() As String

        Dim NewFin As Integer
        Dim MotString As String = ""
        If mText.SelectionStart <= 0 Then Return MotString

        ' With a 0-based caret, Mid at position SelectionStart reads the character just before the
        ' caret.
        For NewFin = mText.SelectionStart To 1 Step -1
            Dim Betty As String = Mid(mText.Text, NewFin, 1)
            Select Case Betty
                Case " ", vbLf
                    Exit For
                Case "%"
                    MotString = Betty & MotString
                    Exit For
                Case Else
                    MotString = Betty & MotString
            End Select
        Next
        Return MotString
    End Function

    ''' <summary>
    ''' Word ending at the caret: the characters before it back to the first one in ListeCharSpe.
    ''' For 'a=fo' with the caret at the end it returns 'fo'; just after a delimiter it returns ''.
    ''' </summary>
    Public Function LastWordSel() As String

        Dim NewFin As Integer
        Dim MotString As String = ""

        If mText.SelectionStart <= 0 Then Return MotString

        For NewFin = mText.SelectionStart To 1 Step -1
            Dim Betty As String = Mid(mText.Text, NewFin, 1)
            If InStr(1, ListeCharSpe, Betty) > 0 Then Return MotString
            MotString = Betty & MotString
        Next
        Return MotString
    End Function

    ''' <summary>
    ''' Same scan ending at 1-based position Pos, i.e. the word whose last character is at Pos,
    ''' which is the word before caret offset Pos.
    ''' </summary>
    Public Function LastWordSel(ByVal Pos As Integer) As String

        Dim NewFin As Integer
        Dim MotString As String = ""
        If Pos <= 0 Then Return MotString

        For NewFin = Pos To 1 Step -1
            Dim Betty As String = Mid(mText.Text, NewFin, 1)
            If InStr(1, ListeCharSpe, Betty) > 0 Then Return MotString
            MotString = Betty & MotString
        Next
        Return MotString
    End Function

    ''' <summary>
    ''' 1-based position of the nearest '=' at or before Pos in the box text, 0 when there is none;
    ''' the Integer comes back as a String and callers use CInt.
    ''' </summary>
    Public Function LastEgal(ByVal Pos As Integer) As String
        If Pos <= 0 Then Return 0
        For i As Integer = Pos To 1 Step -1
            Dim stb As String = Mid(mText.Text, i, 1)
            If stb = "=" Then Return i
        Next
        Return 0
    End Function


    ''' <summary>
    ''' Word ending at SelStart (the caret when omitted), stopped by the first ListeCharSpe
    ''' character; GetWordFonc uses it for the function name before a '('.
    ''' </summary>
    Public Function LastWordFonc(Optional ByVal SelStart As Integer = -1) As String
        If SelStart = -1 Then SelStart = mText.SelectionStart
        Dim Fin As Integer
        Dim MotString As String = ""
        If SelStart <= 0 Then Return MotString
        For Fin = SelStart To 1 Step -1
            Dim Betty As String = Mid(mText.Text, Fin, 1)
            If InStr(1, ListeCharSpe, Betty) > 0 Then Exit For
            If Betty <> "(" Then MotString = Betty & MotString
        Next
        Return MotString
    End Function

    ''' <summary>
    ''' Characters after the caret up to the first ListeCharSpe character: Mid at SelectionStart + 1
    ''' is the character just after a 0-based caret. For 'fo|o+1' it returns 'o'; combined with
    ''' LastWordSel it gives the whole word.
    ''' </summary>
    Public Function SuiteWordSel() As String

        Dim Deb As Integer
        Dim MotString As String = ""
        If mText.SelectionStart + 1 > Len(mText.Text) Then Return ""
        For Deb = mText.SelectionStart + 1 To Len(mText.Text)
            Dim Betty As String = Mid(mText.Text, Deb, 1)
            If InStr(1, ListeCharSpe, Betty) > 0 Then Return MotString
            MotString = MotString & Betty
        Next
        Return MotString

    End Function

    ''' <summary>
    ''' Same scan starting after offset Index; GetWordEntier pairs it with LastWordSel(Index).
    ''' </summary>
    Public Function SuiteWordSel(ByVal Index As Integer) As String

        Dim Deb As Integer
        Dim MotString As String = ""
        If Index + 1 > Len(mText.Text) Then Return ""
        For Deb = Index + 1 To Len(mText.Text)
            Dim Betty As String = Mid(mText.Text, Deb, 1)
            If InStr(1, ListeCharSpe, Betty) > 0 Then Return MotString
            MotString = MotString & Betty
        Next
        Return MotString

    End Function
#End Region

#Region "Remplir les tableaux"

    ''' <summary>
    ''' Fills Temp with the option names of Procedure at indexes 1 to Count, leaving slot 0 Nothing;
    ''' IsListe relies on that layout, UBound = 0 meaning no options, and checks ProcExist before
    ''' calling.
    ''' </summary>
    Public Sub RenvoiTabProc(ByVal Procedure As String, ByRef Temp() As String)
        ' Cette fonction permet de renvoyer un tableau de la procédure selectionnee afin de remplir la listview 
        Dim n As Integer
        Dim sp As MyProc = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(Procedure)

        ReDim Temp(sp.Count)
        For n = 1 To Temp.Length - 1
            Temp(n) = sp(n - 1).NomAvecCasse
        Next

    End Sub

    ''' <summary>
    ''' Same layout for the arguments of option Opt: slot 0 empty, arguments at 1 to Count. An
    ''' argument that takes text is listed with ' =' appended, e.g. 'Method =', so accepting it
    ''' inserts 'Method = '. When the option has no Args, Temp is left as the caller set it.
    ''' </summary>
    Public Sub RenvoiTabArguments(ByVal Procedure As String, ByVal Opt As String, ByRef Temp() As String)
        ' Cette fonction permet de renvoyer un tableau des arguments de l'option afin de remplir la listview 
        Dim n As Integer

        Dim sp As MyProc = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(Procedure)
        Dim arf As MyOption = sp(Opt)
        If Not arf.Args Is Nothing Then
            ReDim Temp(arf.Args.Count)
            For n = 1 To Temp.Length - 1

                If arf.Args(n - 1).IsAvecTexte Then
                    Temp(n) = String.Concat(arf.Args(n - 1).NomAvecCasse, " =")
                Else
                    Temp(n) = arf.Args(n - 1).NomAvecCasse
                End If


            Next
        End If


    End Sub

    ' Procédure d'obtention d'un tableau contenant les valeurs d'un type énuméré
    Public Sub RenvoiTabEnumTypeArguments(ByVal Procedure As String, ByVal Opt As String, ByVal Arg As String,
                                          ByRef Temp() As String)

        ' Cette fonction permet de renvoyer un tableau des valeurs de l'argument afin de remplir la listview 
        Dim n As Integer

        Dim sp As MyProc = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(Procedure)
        Dim arf As MyOption = sp(Opt)
        Dim art As MyArg = arf.Args(Arg)

        ' Values are listed only for an argument that has an EnumType or a non-empty EnumListe;
        ' they come from ListeType, again from index 1 with slot 0 empty.
        If Not art Is Nothing AndAlso (Not art.EnumType Is Nothing Or art.EnumListe <> "") Then
            ReDim Temp(art.ListeType.Count)
            For n = 1 To art.ListeType.Count
                Temp(n) = art.ListeType(n - 1)
            Next
        End If

    End Sub

#End Region

#Region "Gestion des evenements"

#Region "Evènements liés au textbox"

    ''' <summary>
    ''' Handles Enter after a completed statement: when the caret sits at the start of a line and
    ''' the line above ends with ';', the text is re-analysed through EditeurPerso. Changes made
    ''' while IsChangePGMEDIT is True are ignored.
    ''' </summary>
    Private Sub mText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mText.TextChanged

        ' Evènement perso lorsque l'on change de ligne
        If IsChangePGMEDIT Then Exit Sub
        ' Requires more than two characters, several lines and a caret below the first line, so
        ' Lines(... - 1) and SelectionStart - 1 stay in range.
        If mText.Text.Length > 2 AndAlso (mText.Lines.Length > 1 And mText.GetLineFromCharIndex(mText.SelectionStart) > 0) Then
            ' The line of the caret differs from the line of the character before it only when the
            ' caret is at the start of a line.
            If mText.Lines(mText.GetLineFromCharIndex(mText.SelectionStart) - 1).TrimEnd().EndsWith(";") AndAlso mText.GetLineFromCharIndex(mText.SelectionStart) > mText.GetLineFromCharIndex(mText.SelectionStart - 1) Then
                IsNewLine = True
                EditeurPerso()
                IsNewLine = False
            End If

            ' The public TextChanged event is raised for every change that passes the test above,
            ' whether or not a new line was handled.
            RaiseEvent TextChanged()
        End If


    End Sub

    Public Event TextChanged()

    ''' <summary>
    ''' Colouring is delegated to Lignes.Colorie over the whole box; deb and Fin do not change what
    ''' is coloured.
    ''' </summary>
    Public Sub ColorieText(Optional ByVal deb As Short = 3, Optional ByVal Fin As Short = 0)

        Lignes.Colorie(mText)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Undo and redo stacks of whole RTF snapshots; Undo and Redo take the last entry added.
    ''' </summary>
    Private mUndo As New CollectionUndoRedoRTF
    Private mRedo As New CollectionUndoRedoRTF
    Private mSelectedRTF As String

    ''' <summary>
    ''' The box may show part of a larger text: TexteBefore &amp; mText.Text &amp; TexteAfter
    ''' rebuild the whole, and a caret offset in the box plus SelStartTemp is the matching offset in
    ''' it.
    ''' </summary>
    Public SelStartTemp As Integer = 0
    Public TexteBefore As String
    Public TexteAfter As String

    ''' <summary>
    ''' Word delimiters shared by FirstMot, LastWordSel, SuiteWordSel, LastWordFonc and ReplaceFonc.
    ''' '.', ',' and '%' are not in it, so 'a.b' or '%nobs' read as one word.
    ''' </summary>
    Public Const ListeCharSpe As String = vbLf & vbCr & ";+-*/^=() "
    Public Const ListeMathChar As String = "+-*/^()=<> "

    ''' <summary>
    ''' Saves the current RTF for Redo, replaces the whole content with the last undo snapshot, then
    ''' rebuilds Lignes and the editor as after any edit, keeping the caret where the replacement
    ''' left it.
    ''' </summary>
    Public Sub Undo()
        mRedo.Add(mText.Rtf)
        mText.SelectAll()
        RemplaceSelectionRtf(mText, mUndo(mUndo.Count - 1))
        Dim SelStart As Integer = mText.SelectionStart

        Lignes.InitLignes(TexteBefore & mText.Text & TexteAfter)
        SaveMat()

        mText.SelectionStart = SelStart
    End Sub

    ''' <summary>
    ''' Mirror of Undo with the two stacks swapped.
    ''' </summary>
    Public Sub Redo()
        mUndo.Add(mText.Rtf)
        mText.SelectAll()
        RemplaceSelectionRtf(mText, mRedo(mRedo.Count - 1))
        Dim SelStart As Integer = mText.SelectionStart

        Lignes.InitLignes(TexteBefore & mText.Text & TexteAfter)
        SaveMat()

        mText.SelectionStart = SelStart
    End Sub

    Public Sub Copy()
        If mText.SelectionLength > 0 Then
            mUndo.Add(mText.Rtf)

            mText.Copy()
        End If
    End Sub

    ''' <summary>
    ''' Pastes only when the clipboard holds text; the snapshot is taken before the change, and the
    ''' caret after pasting is put back once the rebuild is done.
    ''' </summary>
    Public Sub Paste()
        If Clipboard.GetDataObject.GetDataPresent(DataFormats.Text) Then
            mUndo.Add(mText.Rtf)
            mText.Paste()
            Dim selStart As Integer = mText.SelectionStart
            Lignes.InitLignes(TexteBefore & mText.Text & TexteAfter)
            SaveMat()
            mText.SelectionStart = selStart
            mText.SelectionLength = 0
        End If

    End Sub

    ''' <summary>
    ''' Same sequence as Paste, only when something is selected.
    ''' </summary>
    Public Sub Cut()
        If mText.SelectedText <> "" Then
            mUndo.Add(mText.Rtf)
            mText.Cut()
            Dim selStart As Integer = mText.SelectionStart
            Lignes.InitLignes(TexteBefore & mText.Text & TexteAfter)
            SaveMat()

            mText.SelectionStart = selStart
            mText.SelectionLength = 0

        End If

    End Sub

    ''' <summary>
    ''' True when the character under point (x, y) lies strictly inside the selection; the first
    ''' selected character itself gives False. The local SelStartTemp hides the field of the same
    ''' name.
    ''' </summary>
    Friend Function IsOnSelection(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim SelStartTemp As Integer =
            mText.GetCharIndexFromPosition(New Point(x, y))
        If SelStartTemp > mText.SelectionStart And SelStartTemp < mText.SelectionStart + mText.SelectionLength Then Return True
        Return False
    End Function

#End Region

#Region "Gestion de la vérification de détection de ligne"

    ''' <summary>
    ''' Rebuilds the editor text after a new line with IsChangePGMEDIT raised, so any TextChanged
    ''' raised meanwhile returns at once.
    ''' </summary>
    Public Sub EditeurPerso()
        IsChangePGMEDIT = True
        NouvelleLigne(mText.SelectionStart)
        IsChangePGMEDIT = False
    End Sub

    ' Réinitialisation du texte 
    Public Sub NouvelleLigne(ByVal SelStart As Integer)

        ' NouvelleLigne, ArrowMoveOnly, InsertLigne and BackOrDelMoveOnly all do the same: rebuild
        ' Lignes from the combined text, push it to the editor with SaveMat, and put the caret
        ' back at SelStart.
        Lignes.InitLignes(TexteBefore & mText.Text & TexteAfter)

        SaveMat()

        mText.SelectionStart = SelStart
        Exit Sub
    End Sub

    ' Lors du déplacement du curseur (<- -> ^ v)
    Public Sub ArrowMoveOnly(ByVal SelStart As Integer)

        Lignes.InitLignes(TexteBefore & mText.Text & TexteAfter)

        SaveMat()

        mText.SelectionStart = SelStart
        Exit Sub
    End Sub

    ' Lorsque l'on tape un "."
    Public Sub InsertLigne(ByVal SelStart As Integer)

        Lignes.InitLignes(TexteBefore & mText.Text & TexteAfter)

        SaveMat()

        mText.SelectionStart = SelStart
        Exit Sub
    End Sub

    ' Lorsque l'on tape Back ou Del
    Public Sub BackOrDelMoveOnly(ByVal SelStart As Integer)

        Lignes.InitLignes(TexteBefore & mText.Text & TexteAfter)

        SaveMat()

        mText.SelectionStart = SelStart

        Exit Sub
    End Sub

    ''' <summary>
    ''' Pushes the rebuilt lines to the editor: the text must reach mMat.FullText before SaveTemp,
    ''' and the caret is read before ReDrawALL so it can be copied to the editor's RT afterwards.
    ''' </summary>
    Private Sub SaveMat()
        mED.mMat.FullText = Lignes.GetTexte
        mED.mMat.SaveTemp()
        Dim SelStart As Integer = mText.SelectionStart
        mED.ReDrawALL()
        mED.RT.SelectionStart = SelStart
    End Sub

#End Region

#Region "Evènements liés au DoDragDrop"

    ''' <summary>
    ''' A single left click while text is selected starts a Move drag carrying the selection as RTF,
    ''' plain text and an HTML wrapper; DoDragDrop returns only when the drag ends.
    ''' </summary>
    Private Sub mText_MouseDown(ByVal sender As Object,
                                ByVal e As System.Windows.Forms.MouseEventArgs) _
                                Handles mText.MouseDown

        If e.Clicks = 1 AndAlso
            (e.Button = MouseButtons.Left _
           And mText.SelectionLength > 0) Then

            Dim obj As New DataObject()
            obj.SetData(DataFormats.Rtf, mText.SelectedRtf)
            obj.SetData(DataFormats.Text, mText.SelectedText)

            Dim HtmlTestString As String = "<HTML>" & vbCrLf
            HtmlTestString += "  <HEAD>The Quick Brown Fox</HEAD>" & vbCrLf
            HtmlTestString += "  <BODY>" & vbCrLf
            HtmlTestString = HtmlTestString & mText.SelectedText & vbCrLf
            HtmlTestString += "  </BODY>" & vbCrLf & "</HTML>"
            obj.SetData(DataFormats.Html, HtmlTestString)

            mText.DoDragDrop(obj, DragDropEffects.Move)
        End If
    End Sub

    ''' <summary>
    ''' A single click hides every help popup; MyMouseUp is raised for every mouse-up.
    ''' </summary>
    Private Sub mText_MouseUp(ByVal sender As Object,
                              ByVal e As System.Windows.Forms.MouseEventArgs) _
                              Handles mText.MouseUp
        If e.Clicks = 1 Then
            CacheAide()
        End If
        RaiseEvent MyMouseUp(sender, e)
    End Sub
    Public Event MyMouseUp(ByVal sender As Object,
                           ByVal e As System.Windows.Forms.MouseEventArgs)

    Public Event DoDragDrop()


#End Region

#Region "Evènements liés au ToolTip"

    ''' <summary>
    ''' Hover help: finds the word under the mouse, its line in Lignes and that line's context, then
    ''' asks the matching on* function to show a description; any path that finds nothing hides
    ''' mToolDesc. A visible completion list or parameter tip takes precedence.
    ''' </summary>
    Private Sub mText_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mText.MouseMove

        If mToolFonc.Visible Or mToolLV.Visible Then
            mToolDesc.Visible = False
            Exit Sub
        End If

        Dim CharIndex As Integer = mText.GetCharIndexFromPosition(New Point(e.X, e.Y))
        Dim texte As String = GetWordEntier(CharIndex)
        If texte = vbNullString Then
            mToolDesc.Visible = False
            Exit Sub
        End If

        ' Line numbers come from the combined text, so the box index is shifted by SelStartTemp; a
        ' number at or past Lignes.Count means the mouse is beyond the known lines.
        Dim num As Integer = Lignes.GetNumLigne(TexteBefore & mText.Text & TexteAfter, SelStartTemp + CharIndex)

        If num >= Lignes.Count Then
            mToolDesc.Visible = False
            Exit Sub
        End If

        Dim Ligne As String = Lignes(num).TexteLigne.Replace(";", "").Replace(vbLf, "").Replace(vbCr, "")

        If Ligne Is Nothing Then
            mToolDesc.Visible = False
            Exit Sub
        End If

        Dim Where As MyCodeFonctions.TypeWhereAreWe = Lignes(num).WhereAreWe
        Dim Trouve As Boolean = False

        ' A word starting with '%' is looked up as a macro subroutine whatever the context.
        If texte.Substring(0, 1) = "%" Then
            Trouve = onMacroSub(texte)

        ElseIf Where = MyCodeFonctions.TypeWhereAreWe.NoWhere Then

        ElseIf Where = MyCodeFonctions.TypeWhereAreWe.inPROC Then
            Trouve = onProcedure(Ligne, texte)

        ElseIf Where = MyCodeFonctions.TypeWhereAreWe.inTAB Then
            Trouve = onFonctionTab(texte)

        ElseIf Where = MyCodeFonctions.TypeWhereAreWe.inMATRIX Then
            Trouve = onFonctionMatrix(texte)

        End If

        If Not Trouve Then mToolDesc.Visible = False

    End Sub

    Private Sub mText_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles mText.MouseLeave
        mToolDesc.Visible = False
    End Sub


    ''' <summary>
    ''' Shows a proc's description only when the line is a Proc statement, the hovered word is its
    ''' second space-separated word and a known proc with a description; otherwise it returns False,
    ''' the Function's default.
    ''' </summary>
    Private Function onProcedure(ByVal TexteLigne As String, ByVal Mot As String) As Boolean

        If FirstMot(TexteLigne).ToUpper <> "PROC" Then Return False
        If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.ProcExist(Mot) Then Return False

        Dim d() As String = TexteLigne.Split(" "c)
        If d.Length > 1 AndAlso d(1).ToUpper = Mot.ToUpper Then
            Dim p As MyProc = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(Mot.ToUpper)
            If p.Description <> Nothing Then
                mToolDesc.Proc = p
                ' The tip is placed 20 pixels below the mouse only when it appears, so it stays
                ' put while it remains visible.
                If Not mToolDesc.Visible Then
                    mToolDesc.Left = Cursor.Position.X
                    mToolDesc.Top = Cursor.Position.Y + 20
                    mToolDesc.AffichageFlottant()
                End If

                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' FoncMacros keys are names without the '%', hence Substring(1); a subroutine with an empty
    ''' body shows nothing.
    ''' </summary>
    Private Function onMacroSub(ByVal Mot As String) As Boolean

        If Not Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FoncMacros.ContainsKey(Mot.Substring(1)) Then Exit Function
        Dim mss As Configuration.MySubRoutine = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FoncMacros(Mot.Substring(1))
        If mss.CorpsDeLaSubroutine <> vbNullString Then
            mToolDesc.MacroSub = mss

            If Not mToolDesc.Visible Then

                mToolDesc.Left = Cursor.Position.X
                mToolDesc.Top = Cursor.Position.Y + 20
                mToolDesc.AffichageFlottant()
            End If

            Return True
        End If
    End Function

    ''' <summary>
    ''' An index from StartsWithIndex of 0 or less is treated as not found.
    ''' </summary>
    Private Function onFonctionTab(ByVal Mot As String) As Boolean
        Dim index As Integer = TabFonctions.StartsWithIndex(Mot)
        Dim dt As MyTabFonc
        If index > 0 Then
            dt = TabFonctions(index)
        Else
            Return False
        End If
        mToolDesc.Fonction = dt
        If Not mToolDesc.Visible Then
            mToolDesc.Left = Cursor.Position.X
            mToolDesc.Top = Cursor.Position.Y + 20
            mToolDesc.AffichageFlottant()
        End If
        Return True
    End Function

    Private Function onFonctionMatrix(ByVal Mot As String) As Boolean
        Dim dm As Configuration.MyDefFONC
        If Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FonctionsMatrix.NomExist(Mot) Then
            dm = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FonctionsMatrix(Mot)
        Else
            Return False
        End If

    End Function

#End Region


    ''' <summary>
    ''' While the parameter tip is shown, each typed character re-runs IsListe so the tip is
    ''' refilled with the current parameter index.
    ''' </summary>
    Private Sub mText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles mText.KeyPress
        If mToolFonc.Visible Then IsListe()
    End Sub

    Private Sub mText_KeyDown(ByVal sender As Object,
                              ByVal e As System.Windows.Forms.KeyEventArgs) _
                              Handles mText.KeyDown

        ' Every key press stores the RTF as it is before the key takes effect, so Undo returns to
        ' the state before the latest key.
        mUndo.Add(mText.Rtf)
        Select Case e.KeyCode
            ' Les flèches font défiler la liste : on bloque le rafraîchissement du texte
            Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                ' Painting is frozen while arrows move the completion list. KeyUp calls
                ' ResumeLayout and refreshes; every freeze here depends on that release.
                If mToolLV.Visible Then
                    mText.SuspendLayout()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The editing reaction happens here, once the key has changed the text: the first Select
    ''' handles the list and the rebuild, the second handles Tab abbreviation expansion, Enter and
    ''' F8.
    ''' </summary>
    Private Sub mText_KeyUp(ByVal sender As Object,
                            ByVal e As System.Windows.Forms.KeyEventArgs) _
                            Handles mText.KeyUp
        ' Key combinations with Ctrl are left alone, once an arrow has resumed the painting KeyDown froze.
        If e.Control Then
            If mToolLV.Visible AndAlso (e.KeyCode = Keys.Left Or e.KeyCode = Keys.Right Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down) Then
                mText.ResumeLayout()
                mText.Refresh()
            End If
            Return
        End If
        ' The Ctrl key on its own does nothing.
        If e.KeyCode = Keys.ControlKey Then
            Return
        End If

        Select Case e.KeyCode
            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down
                If mToolLV.Visible Then

                    ' Up and Down move the highlight in the list and put the caret back at the
                    ' offset saved when the list was filled, undoing the caret move the arrow made
                    ' in the box.
                    If e.KeyCode = Keys.Up Then
                        mToolLV.SelectPreviousItem()
                        mText.SelectionStart = mToolLV.SelectionStart
                    ElseIf e.KeyCode = Keys.Down Then
                        mToolLV.SelectNextItem()
                        mText.SelectionStart = mToolLV.SelectionStart
                    Else
                        ' Left and Right close the list and rebuild as for any caret move.
                        CacheAide()
                        ArrowMoveOnly(mText.SelectionStart)
                    End If
                    mText.ResumeLayout()
                    mText.Refresh()

                Else
                    CacheAide()
                    ArrowMoveOnly(mText.SelectionStart)
                End If

            ' Backspace rebuilds, then refreshes the list for the shortened word; Delete only
            ' rebuilds.
            Case Keys.Back
                BackOrDelMoveOnly(mText.SelectionStart)
                IsListe()

            Case Keys.Delete
                BackOrDelMoveOnly(mText.SelectionStart)

            ' '.' rebuilds through InsertLigne; with Shift the plain rebuild is used.
            Case Keys.OemPeriod
                If e.Shift Then
                    ArrowMoveOnly(mText.SelectionStart)
                Else
                    InsertLigne(mText.SelectionStart)
                End If

            ' Tab accepts the highlighted list item when the list is shown.
            Case Keys.Tab

                If mToolLV.Visible Then
                    SetToolLVText()
                Else
                    ArrowMoveOnly(mText.SelectionStart)
                End If

            ' Any other key rebuilds, checks for an abbreviation ending at the caret and updates
            ' the completion list.
            Case Else
                ArrowMoveOnly(mText.SelectionStart)

                IsAbbreviation()
                IsListe()

        End Select

        If mToolFonc.Visible AndAlso (e.KeyCode = Keys.Left Or e.KeyCode = Keys.Right) Then
            mToolFonc.Visible = False
        End If


        ' The abbreviation tooltip belongs to the parent, which must be an EditeurControl for this
        ' cast to succeed.
        Dim ttip As ToolTip = DirectCast(mText.Parent, EditeurControl).TTip
        Dim Abr As Configuration.MyAbbreviations = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Abbreviations
        Select Case e.KeyCode

            Case Keys.Tab

                ' An active tip means IsAbbreviation matched: the key before the caret (its length
                ' taken from Abr.GetCle of the tip text) plus any selection is replaced by the
                ' trimmed expansion, with IsChangePGMEDIT raised so TextChanged does not react,
                ' and the tip is switched off.
                If ttip.Active Then
                    IsChangePGMEDIT = True
                    Dim SelLen As Integer = mText.SelectionLength
                    mText.SelectionStart = mText.SelectionStart - Len(Abr.GetCle(ttip.GetToolTip(mText)))
                    mText.SelectionLength = Len(Abr.GetCle(ttip.GetToolTip(mText))) + SelLen
                    mText.SelectedText = Trim(ttip.GetToolTip(mText))
                    ColorieText(mText.SelectionStart - Len(ttip.GetToolTip(mText)) - SelLen, mText.SelectionStart)
                    IsChangePGMEDIT = False
                    IsAbbr = True
                    ttip.Active = False
                    ttip.ShowAlways = False
                End If

            Case Keys.Enter, Keys.Separator

                ' Only with more than two characters before the caret, so the Mid at
                ' SelectionStart - 1 stays in range.
                If mText.SelectionStart > 2 Then
                    ' While the two characters before the caret are a space and a line feed, the space
                    ' is removed. The loop stops within two characters of the start.
                    While Mid(mText.Text, mText.SelectionStart - 1, 2) = " " & vbLf
                        mText.SelectionStart = mText.SelectionStart - 2
                        mText.SelectionLength = 2
                        mText.SelectedText = vbLf
                        If mText.SelectionStart < 2 Then Exit While
                    End While
                End If

            ' F8 raises Submit for the host to handle.
            Case Keys.F8
                RaiseEvent Submit()

        End Select
    End Sub

    ''' <summary>
    ''' Looks for a configured abbreviation that the text before the caret ends with, compared
    ''' upper-cased, so keys must be stored upper-case to match; the first match in the dictionary's
    ''' order sets and activates the parent's tooltip, which the Tab key then expands.
    ''' </summary>
    Public Sub IsAbbreviation()
        Dim Abr As Configuration.MyAbbreviations = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Abbreviations
        Dim temp As String

        Dim ttip As ToolTip = DirectCast(mText.Parent, EditeurControl).TTip

        ' With no abbreviations configured, the tooltip keeps its current state.
        If Abr.Count <= 0 Then Exit Sub
        temp = mText.Text.Substring(0, mText.SelectionStart)
        Dim IsFound As Boolean = False
        For Each kvp As KeyValuePair(Of String, String) In Abr
            If temp.ToUpper.EndsWith(kvp.Key) Then
                ttip.SetToolTip(mText, kvp.Value)
                ttip.Active = True
                ttip.ShowAlways = True
                IsFound = True
                Exit For
            End If
        Next

        If Not IsFound Then
            ttip.Active = False
            ttip.ShowAlways = False
        End If
    End Sub

    ''' <summary>
    ''' Decides which completion to show, in this order: proc names on a Proc statement, macro
    ''' subroutines after '%', options of the current proc on a single-word statement, arguments or
    ''' enumerated values of the current option, and in tab blocks the parameter tip of the function
    ''' whose '(' is open. Each list is sorted, the entry starting with the typed text is
    ''' highlighted, and no match hides the list; paths that reach Free hide every popup.
    ''' </summary>
    Public Sub IsListe()

        ' Positionne et remplit la liste déroulante ou l'info-bulle selon le contexte
        Dim mPositionStart As New Point      ' position du curseur dans le texte
        Dim mPositionEnd As New Point

        mPositionStart.X = mText.GetPositionFromCharIndex(mText.SelectionStart).X
        mPositionStart.Y = mText.GetPositionFromCharIndex(mText.SelectionStart).Y
        mPositionEnd.X = 0
        mPositionEnd.Y = 0

        Dim n As Integer
        Dim Indice As Integer
        Dim s() As String

        Dim St As String

        'conversion de la position obtenue dans le texte pour la liste

        Dim pt As Point = mText.PointToScreen(mPositionStart)
        Dim pt2 As Point = mText.PointToClient(pt)

        ' The list is placed 15 pixels left of and 20 pixels below the caret, in the box's client
        ' coordinates.
        pt2.X = mPositionStart.X - 15
        pt2.Y = mPositionStart.Y + 20
        IsProcedure = False
        IsProcedureOption = False
        IsTabFunction = False
        IsMacroFonc = False
        IsOptionArgument = False
        ' Détermination du contexte (proc, tab, matrix...)
        LookForProc(mText.SelectionStart)

        ' The statement analysis uses the combined text, while list positions and word scans use
        ' the box text and caret.
        Dim Memoire As String = (TexteBefore & mText.Text & TexteAfter)
        Dim SelPos As Integer = mText.SelectionStart + SelStartTemp
        ' At offset 0 there is nothing to complete and the popups are left as they are.
        If SelPos = 0 Then Exit Sub

        Dim StUp As String = RenvoiLigneEnCours(SelPos).ToUpper
        Dim StMotUp As String = FirstMot(StUp)

        If SelPos <> 0 Then

            ' Right after a ';' the code falls through to Free, which hides every popup.
            If Not Mid(Memoire, SelPos, 1) = ";" Then
                ' Saisie du nom de la proc sur la ligne "Proc"
                If StMotUp = "PROC" And Not Mid(Memoire, SelPos, 1) = ";" And Not StUp = StMotUp Then

                    ' The two characters ending at the caret being ';' and a line feed mean a new
                    ' statement has begun, so no proc list is offered.
                    If Mid(Memoire, SelPos - 1, 2) = ListeNewLine Then GoTo Free

                    ' The typed part of the name is everything after 'PROC' in the upper-cased
                    ' statement; with 'Proc so' it is 'SO'. Names are sorted and the last one
                    ' starting with it is highlighted; an empty part matches every name, so the
                    ' last name is highlighted.
                    Dim proc As String = Trim(Replace(StUp, "PROC", ""))
                    Indice = -1
                    s = New String(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.Count - 1) {}

                    ' Remplissage du tableau
                    For n = 0 To Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.Count - 1
                        s(n) = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(n).NomProc
                    Next

                    Array.Sort(s)

                    ' Recherche de l'indice
                    For n = 0 To s.Length - 1
                        If Not IsNothing(proc) Then
                            If s(n).StartsWith(proc) Then Indice = n
                        Else
                            Indice = 0
                        End If
                    Next


                    ' The list is rebuilt unless it is already visible with as many items, so
                    ' typing further letters only moves the highlight.
                    If (Not (mToolLV.Visible And mToolLV.Items.Count = s.Length)) Then

                        mToolLV.BeginUpdate()

                        mToolLV.SetBounds(pt2.X, pt2.Y, 150, 200)
                        mToolLV.Items.Clear()
                        ' Définition des colonnes
                        mToolLV.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 150, HorizontalAlignment.Left)

                        ' The caret offset saved here is where Up and Down put the caret back in
                        ' mText_KeyUp.
                        mToolLV.SelectionStart = mText.SelectionStart
                        For n = 0 To s.Length - 1
                            mToolLV.Items.Add(s(n))
                            mToolLV.Items(mToolLV.Items.Count - 1).ImageIndex = 0
                        Next

                        mToolLV.EndUpdate()

                    End If


                    mToolLV.Left = pt2.X
                    mToolLV.Top = pt2.Y

                    If Indice = -1 Then
                        mToolLV.Visible = False
                    Else
                        If Not mToolLV.Visible Then
                            mToolLV.affichageFlottant()
                        End If
                        mToolLV.Items(Indice).Selected = True
                        mToolLV.Items(Indice).Focused = True
                        IsProcedure = True
                    End If

                ElseIf Mid(LastWordMacro(), 1, 1) = "%" Then
                    ' Macro branch: the first subroutine, in FoncMacros order, whose '%' name
                    ' starts with the typed '%' word upper-cased is highlighted; the list rows
                    ' follow the same order, so the index matches.
                    Indice = -1
                    Dim n1 As Integer = 0
                    For Each kvp As KeyValuePair(Of String, Configuration.MySubRoutine) In Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FoncMacros
                        Dim kvp2 As String = "%" & kvp.Value.NomDeLaSubroutine
                        'Indice remplissage
                        If Indice = -1 And kvp2.StartsWith(LastWordMacro().ToUpper) Then Indice = n1
                        n1 += 1
                    Next


                    If (Not (mToolLV.Visible And mToolLV.Items.Count = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FoncMacros.Count)) Then

                        mToolLV.BeginUpdate()

                        mToolLV.SetBounds(pt2.X, pt2.Y, 150, 200)
                        mToolLV.Items.Clear()
                        ' Définition des colonnes
                        mToolLV.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 150, HorizontalAlignment.Left)

                        mToolLV.SelectionStart = mText.SelectionStart

                        For Each kvp As KeyValuePair(Of String, Configuration.MySubRoutine) In Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FoncMacros

                            Dim kvp2 As String = "%" & kvp.Value.NomDeLaSubroutine
                            mToolLV.Items.Add(kvp2)
                            mToolLV.Items(mToolLV.Items.Count - 1).ImageIndex = 0
                        Next

                        mToolLV.EndUpdate()

                    End If


                    mToolLV.Left = pt2.X
                    mToolLV.Top = pt2.Y

                    If Indice = -1 Then
                        mToolLV.Visible = False
                    Else
                        If Not mToolLV.Visible Then
                            mToolLV.affichageFlottant()
                        End If
                        mToolLV.Items(Indice).Selected = True
                        mToolLV.Items(Indice).Focused = True
                        IsMacroFonc = True
                    End If

                ElseIf WhereAreWe = "INPROC" And _
                       StUp.TrimStart() = StMotUp Then

                    ' Option branch: the statement is only its first word, the option being typed;
                    ' an empty statement gives nothing.
                    If StUp = "" Then GoTo Free
                    ReDim s(0)
                    If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.ProcExist(ProcEnCours) Then
                        RenvoiTabProc(ProcEnCours, s)
                    End If

                    ' RenvoiTabProc leaves slot 0 empty, so an upper bound of 0 means no option
                    ' was listed.
                    If UBound(s) = 0 Then GoTo Free                 ' test avec vide

                    ' Array.Sort puts the Nothing in slot 0 before every string, so names stay at
                    ' 1 to UBound and list row n - 1 holds s(n); hence Indice - 1 when
                    ' highlighting.
                    Array.Sort(s)
                    Indice = -1
                    For n = 1 To UBound(s)
                        If s(n).ToUpper.StartsWith(StMotUp) Then
                            Indice = n
                        End If
                    Next

                    'Remplissage de la listview
                    If (Not (mToolLV.Visible And mToolLV.Items.Count = s.Length - 1)) Then

                        mToolLV.BeginUpdate()

                        mToolLV.SetBounds(pt2.X, pt2.Y, 150, 200)
                        mToolLV.Items.Clear()
                        ' Définition des colonnes
                        mToolLV.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 150, HorizontalAlignment.Left)

                        mToolLV.SelectionStart = mText.SelectionStart
                        For n = 1 To UBound(s)
                            mToolLV.Items.Add(s(n))
                            mToolLV.Items(mToolLV.Items.Count - 1).ImageIndex = 0
                        Next

                        mToolLV.EndUpdate()

                    End If


                    mToolLV.Left = pt2.X
                    mToolLV.Top = pt2.Y

                    If Indice = -1 Then
                        mToolLV.Visible = False
                    Else
                        If Not mToolLV.Visible Then
                            mToolLV.affichageFlottant()
                        End If
                        mToolLV.Items(Indice - 1).Selected = True
                        mToolLV.Items(Indice - 1).Focused = True
                        IsProcedureOption = True
                    End If

                    'Ici, on traite le cas ou on doive afficher les arguments d'une proc aprés le texte
                ElseIf WhereAreWe = "INPROC" And
                        OptionEnCours <> vbNullString Then


                    ' Argument branch: with an enum argument already named, its values are listed,
                    ' otherwise the option's arguments; the last entry starting with the word
                    ' before the caret is highlighted.
                    ReDim s(0)
                    If ArgumentEnCours <> vbNullString Then
                        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.ProcExist(ProcEnCours) Then
                            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(ProcEnCours)(OptionEnCours).IsAvecArguments Then
                                RenvoiTabEnumTypeArguments(ProcEnCours, OptionEnCours, ArgumentEnCours, s)
                            End If
                        End If
                    Else
                        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.ProcExist(ProcEnCours) Then
                            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(ProcEnCours)(OptionEnCours).IsAvecArguments Then
                                RenvoiTabArguments(ProcEnCours, OptionEnCours, s)
                            End If
                        End If
                    End If

                    If s Is Nothing Then GoTo Free
                    Array.Sort(s)
                    Indice = -1
                    For n = 1 To UBound(s)
                        If s(n).ToUpper.StartsWith(LastWordSel().ToUpper) Then Indice = n
                    Next


                    If (Not (mToolLV.Visible And mToolLV.Items.Count = s.Length - 1)) Then


                        mToolLV.BeginUpdate()

                        mToolLV.SetBounds(pt2.X, pt2.Y, 150, 200)
                        mToolLV.Items.Clear()
                        ' Définition des colonnes
                        mToolLV.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 150, HorizontalAlignment.Left)

                        mToolLV.SelectionStart = mText.SelectionStart
                        For n = 1 To UBound(s)
                            mToolLV.Items.Add(s(n))
                            mToolLV.Items(mToolLV.Items.Count - 1).ImageIndex = 0

                        Next

                        mToolLV.EndUpdate()
                    End If


                    mToolLV.Left = pt2.X
                    mToolLV.Top = pt2.Y

                    If Indice = -1 Then
                        mToolLV.Visible = False
                    Else
                        If Not mToolLV.Visible Then
                            mToolLV.affichageFlottant()
                        End If
                        mToolLV.Items(Indice - 1).Selected = True
                        mToolLV.Items(Indice - 1).Focused = True
                        IsOptionArgument = True
                    End If


                Else

                    ' Tab branch: the statement needs an '=' and a '(' after it, e.g. 'y = mean(a,
                    ' b'. GetWordFonc then names the function whose '(' is still open, and the tip
                    ' shows its parameters with the index of the one being typed.
                    If WhereAreWe = "INTAB" Then
                        s = Split(LTrim(StUp), "=")
                        ' InStr started at the first '=' finds a '(' only after it; 0 sends the
                        ' code to Free.
                        If UBound(s) <= 0 OrElse InStr(InStr(1, StUp, "="), StUp, "(") = 0 Then GoTo Free

                        St = GetWordFonc().ToUpper

                        If St = "" Then GoTo Free
                        SetToolTipFoncTab(St, pt2)
                        IsTabFunction = True

                        If Not IsTabFunction And Not IsProcedure And Not _
                            IsMacroFonc And Not IsProcedureOption Then GoTo Free

                    ElseIf WhereAreWe = "INMATRIX" Then
                        ' Matrix branch: only IsMatFunction is set; no tooltip is filled here.
                        s = Split(LTrim(StUp), "=")
                        If UBound(s) <= 0 OrElse InStr(InStr(1, StUp, "="), StUp, "(") = 0 Then GoTo Free

                        St = GetWordFonc().ToUpper

                        If IsNothing(St) Then GoTo Free
                        IsMatFunction = True

                        If Not IsTabFunction And Not IsMatFunction And Not _
                            IsProcedure And Not IsMacroFonc And Not IsProcedureOption Then GoTo Free

                    End If
                End If

                ' Exit leaves the popups as set, except when an option list is shown while the
                ' statement already holds more than its first word; then the flag is cleared and
                ' Free hides everything.
                If Not (IsProcedureOption And Not LTrim(StUp) = StMotUp) Then Exit Sub
                IsProcedureOption = False
            End If
        End If
' Free hides the list and the parameter tip and disposes mListe and mFonc; exceptions from
' Dispose, such as on a field holding Nothing, are ignored.
Free:
        mToolLV.Visible = False
        mToolFonc.Visible = False
        Try

            mListe.Dispose()

        Catch ex As Exception
        End Try
        Try

            mFonc.Dispose()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills the parameter tip for every function in Fs whose upper-cased name equals Mot, passing
    ''' the 0-based index of the parameter being typed, and places it at PtRes the first time it
    ''' shows.
    ''' </summary>
    Private Sub SetToolTipFoncTab(ByVal Fs As MyTabFoncs, ByVal Mot As String, ByVal PtRes As Point)

        Dim s() As String

        ' NumParmFonc counts from 1, so it is lowered by one: in 'mean(a, b' with the caret at the
        ' end, NumParmFonc gives 2 and NumP is 1.
        Dim NumP As Integer = NumParmFonc() - 1

        For Each de As DictionaryEntry In Fs
            Dim dfi As MyTabFonc = DirectCast(de.Value, MyTabFonc)

            If Mot = dfi.NomDeLaFonction.ToUpper Then
                s = Split(dfi.ParametresDeLaFonction, ",")

                ' Ajout des parametres apres saisie 
                mToolFonc.WhereAreWe = WhereAreWe
                mToolFonc.IsTabFonc = True
                mToolFonc.ItemAdd(dfi, NumP)

                If Not mToolFonc.Visible Then
                    mToolFonc.Left = PtRes.X
                    mToolFonc.Top = PtRes.Y
                    mToolFonc.affichageFlottant()
                End If
            End If
        Next
    End Sub

    Private Sub SetToolTipFoncTab(ByVal Mot As String, ByVal PtRes As Point)


        SetToolTipFoncTab(TabFonctions, Mot, PtRes)

    End Sub

    ''' <summary>
    ''' 1-based index of the parameter at the caret: walks back counting commas at depth 1 until the
    ''' '(' that opened the current call. For 'mean(a, b' with the caret at the end it meets ',' at
    ''' depth 1 and stops at '(', returning 2.
    ''' </summary>
    Public Function NumParmFonc() As Integer

        Dim n As Integer
        Dim m As Integer

        NumParmFonc = 1
        m = 1
        ' The scan starts at Mid position SelectionStart + 1, the character after the caret, which
        ' is empty at the end of the text.
        n = mText.SelectionStart + 1

        ' m is the depth: ')' raises it, '(' lowers it, and at 0 the opening parenthesis has been
        ' found; the scan also stops at the start of the text.
        While m >= 1 And n >= 1
            Dim Elie As String = Mid(mText.Text, n, 1)
            If Elie = "(" Then
                m = m - 1
            ElseIf Elie = ")" Then
                m = m + 1
            ElseIf Elie = "," And m = 1 Then
                NumParmFonc = NumParmFonc + 1
            End If
            n = n - 1
        End While
    End Function

    ''' <summary>
    ''' Name of the function whose '(' is open at the caret: the same backward scan as NumParmFonc
    ''' leaves n just before that '('. In 'x = mean(a, b' the '(' is at 9, n ends at 8 and
    ''' LastWordFonc(8) returns 'mean'.
    ''' </summary>
    Public Function GetWordFonc() As String

        Dim n As Integer
        Dim m As Integer

        m = 1
        n = mText.SelectionStart + 1

        While m >= 1 And n >= 1
            Dim Elie As String = Mid(mText.Text, n, 1)
            If Elie = "(" Then
                m = m - 1
            ElseIf Elie = ")" Then
                m = m + 1
            End If
            n = n - 1
        End While
        GetWordFonc = LastWordFonc(n)
    End Function

    ''' <summary>
    ''' Whole word around Index: the part before it from LastWordSel and the part after from
    ''' SuiteWordSel.
    ''' </summary>
    Public Function GetWordEntier(ByVal Index As Integer) As String
        Dim s1 As String = LastWordSel(Index)
        Dim s2 As String = SuiteWordSel(Index)
        Return s1 & s2
    End Function

#Region "Masque ou découvre l'aide"
    ''' <summary>
    ''' Hides every help popup; errors from mFonc and mListe, e.g. when they hold Nothing, are
    ''' ignored.
    ''' </summary>
    Public Sub CacheAide()
        Try

            mFonc.Visible = False

        Catch ex As Exception

        End Try
        Try

            mListe.Visible = False

        Catch ex As Exception

        End Try
        mToolLV.Visible = False
        mToolFonc.Visible = False
    End Sub
    ''' <summary>
    ''' Shows mFonc and mListe only; the completion list and parameter tip are shown by IsListe.
    ''' </summary>
    Public Sub AfficheAide()
        Try

            mFonc.Visible = True

        Catch ex As Exception

        End Try
        Try

            mListe.Visible = True
        Catch ex As Exception

        End Try
    End Sub

#End Region

#End Region

#Region "ToString Nom:String de fonctions et procedures"

    ''' <summary>
    ''' One tab-indented option name per line for a proc found by name in mProcs.
    ''' </summary>
    Public Shared Function ListeDesOptions(ByVal Procedure As String) As String

        ' Cette fonction renvoie la liste des options de la procédure selectionnee
        Dim d As MyProc
        d = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(Procedure)
        Dim Temp As String = ""
        Dim i As Integer

        For i = 0 To d.Count - 1
            Temp = Temp & vbTab & d(i).Nom & vbCrLf
        Next

        ListeDesOptions = Temp

    End Function


    ''' <summary>
    ''' Catalogue of TabFonctions in five titled sections by function type, one line each: tab,
    ''' NAME(parameters) as type, two tabs, ' : ' and the definition; a function whose type is none
    ''' of the five is not listed.
    ''' </summary>
    Public Shared Function ListeFoncTab() As String
        ListeFoncTab = ""
        ListeFoncTab = "Fonctions Numériques" & vbCrLf

        For Each de As DictionaryEntry In TabFonctions
            Dim tabfonc As MyTabFonc = DirectCast(de.Value, MyTabFonc)
            If tabfonc.TypeDeLaFonction = MyTabFonc.TypeDeFonction.Numerique Then _
                ListeFoncTab = ListeFoncTab & vbTab & tabfonc.NomDeLaFonctionUpper _
                                    & "(" & tabfonc.ParametresDeLaFonction & ")" &
                                    " as " & tabfonc.ReturnTypeDeLaFonction &
                                    vbTab & vbTab & " : " & tabfonc.DefinitionDeLaFonction & vbCrLf
        Next

        ListeFoncTab = ListeFoncTab & vbCrLf
        ListeFoncTab = ListeFoncTab & "Fonctions Statistiques" & vbCrLf
        For Each de As DictionaryEntry In TabFonctions
            Dim tabfonc As MyTabFonc = DirectCast(de.Value, MyTabFonc)
            If tabfonc.TypeDeLaFonction = MyTabFonc.TypeDeFonction.Statistique Then _
                ListeFoncTab = ListeFoncTab & vbTab & tabfonc.NomDeLaFonctionUpper _
                                     & "(" & tabfonc.ParametresDeLaFonction & ")" &
                                     " as " & tabfonc.ReturnTypeDeLaFonction &
                                     vbTab & vbTab & " : " & tabfonc.DefinitionDeLaFonction & vbCrLf
        Next

        ListeFoncTab = ListeFoncTab & vbCrLf
        ListeFoncTab = ListeFoncTab & "Fonctions Dates" & vbCrLf
        For Each de As DictionaryEntry In TabFonctions
            Dim tabfonc As MyTabFonc = DirectCast(de.Value, MyTabFonc)
            If tabfonc.TypeDeLaFonction = MyTabFonc.TypeDeFonction.DateHeure Then _
                ListeFoncTab = ListeFoncTab & vbTab & tabfonc.NomDeLaFonctionUpper _
                                     & "(" & tabfonc.ParametresDeLaFonction & ")" &
                                     " as " & tabfonc.ReturnTypeDeLaFonction &
                                     vbTab & vbTab & " : " & tabfonc.DefinitionDeLaFonction & vbCrLf
        Next

        ListeFoncTab = ListeFoncTab & vbCrLf
        ListeFoncTab = ListeFoncTab & "Fonctions Chaînes de caractères" & vbCrLf
        For Each de As DictionaryEntry In TabFonctions
            Dim tabfonc As MyTabFonc = DirectCast(de.Value, MyTabFonc)
            If tabfonc.TypeDeLaFonction = MyTabFonc.TypeDeFonction.ChaineDeCaracteres Then _
                ListeFoncTab = ListeFoncTab & vbTab & tabfonc.NomDeLaFonctionUpper _
                                     & "(" & tabfonc.ParametresDeLaFonction & ")" &
                                     " as " & tabfonc.ReturnTypeDeLaFonction &
                                     vbTab & vbTab & " : " & tabfonc.DefinitionDeLaFonction & vbCrLf
        Next

        ListeFoncTab = ListeFoncTab & vbCrLf
        ListeFoncTab = ListeFoncTab & "Fonctions diverses" & vbCrLf
        For Each de As DictionaryEntry In TabFonctions
            Dim tabfonc As MyTabFonc = DirectCast(de.Value, MyTabFonc)
            If tabfonc.TypeDeLaFonction = MyTabFonc.TypeDeFonction.Divers Then _
                ListeFoncTab = ListeFoncTab & vbTab & tabfonc.NomDeLaFonctionUpper _
                                     & "(" & tabfonc.ParametresDeLaFonction & ")" &
                                     " as " & tabfonc.ReturnTypeDeLaFonction &
                                     vbTab & vbTab & " : " & tabfonc.DefinitionDeLaFonction & vbCrLf
        Next

    End Function

    ''' <summary>
    ''' Same layout for the matrix functions, in one section with a single tab before ' : '.
    ''' </summary>
    Public Shared Function ListeFoncMat() As String

        ListeFoncMat = ""
        ListeFoncMat = "Fonctions Matricielles" & vbCrLf

        For Each dfm As Configuration.MyDefFONC In Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FonctionsMatrix
            ListeFoncMat = ListeFoncMat & vbTab & dfm.NomDeLaFonction.ToUpper _
                & "(" & dfm.ParametresDeLaFonction & ")" & " as " & dfm.TypeDeLaFonction _
                & vbTab & " : " & dfm.DefinitionDeLaFonction & vbCrLf
        Next
    End Function

    ''' <summary>
    ''' One tab-indented proc name per line, in mProcs order.
    ''' </summary>
    Public Shared Function ListeDesProc() As String

        Dim i As Short
        ListeDesProc = ""

        For i = 0 To Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.Count - 1

            ListeDesProc = ListeDesProc & vbTab & Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(i).NomProc & vbCrLf

        Next

    End Function


#End Region


#Region "Retourn code"


    ''' <summary>
    ''' Raised when F8 is released in the box.
    ''' </summary>
    Public Event Submit()

    Public Event LigneChange()


#End Region

End Class
