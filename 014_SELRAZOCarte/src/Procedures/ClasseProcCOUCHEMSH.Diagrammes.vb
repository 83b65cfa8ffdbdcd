' Handles script options that change the open map: writing a value into an attribute variable,
' setting how a variable of the selected object layer is drawn as a diagram (disks, bars, symbols,
' sectors, facing sectors), and managing titles, the background frame and images. Each handler
' first checks that a map is open through mCC.mCarte (spelled Mcc in places, the same member since
' VB ignores case); the layer handlers also require a selected layer in IA. Nothing is done unless
' the option is initialised. Arguments are then read from Op, validated, applied to shared map or
' layer state, and the option's messages are logged. Layer handlers let MyErreurException and
' MyAttentionException reach the caller but turn any other exception into a logged warning; the
' map-level handlers turn every exception into a warning.
Imports Selrazo.Parseur
Imports Selrazo.Graph
Imports Selrazo.Carte.Couches.Diagrammes
Imports System.Text
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Titres
Imports Selrazo.Carte.Couches.Images
Imports Selrazo.Carte.Base.Divers
Imports System.Windows.Forms
Imports System.Drawing
Imports Selrazo.Config
Imports Selrazo.Config.Index
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Formules
Imports System.Xml
Imports System.IO
Imports Selrazo.Geocodage

Namespace Procedures
Partial Public Class ClasseProcCOUCHEMSH
Implements System.IDisposable

#Region "Gestion des opérations"

    ''' <summary>
    ''' Writes VALEUR into variable VAR for the selected rows of the current layer, or for every row
    ''' of its table when no selection is active. Both preconditions are checked before Op.IsInit,
    ''' so they throw even when the option carries nothing; an uninitialised option with a map and
    ''' layer present does nothing.
    ''' </summary>
    Private Sub GestionAFFECTERVALEUR(ByVal Op As MyOption)
        If Me.mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas gérer de couche de polygônes.", Op)
        If Me.IA Is Nothing Then Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        If Op.IsInit Then
            Dim mVar As MyVariable
            Dim StrVAR As String
            Dim StrVALEUR As String

            ' A missing VAR argument is a usage problem (attention) while an unknown variable name
            ' below is an error; callers can tell them apart by exception type.
            If Op.Args("VAR").IsInit = True Then StrVAR = Op.Args("VAR").GetString("") Else Throw New MyAttentionException("L'option AFFECTERVALEUR requiert la définition d'une variable avec l'argument VAR.", Op)

            'Cas où la variable n'existe pas 
            If Me.IA.Variables.VariableExiste(StrVAR) = False Then Throw New MyErreurException("La variable " & StrVAR & " n'existe pas dans la table d'attributs de la couche " & Me.IA.NomCouche, Op)

            ' Looked up only after VariableExiste has confirmed the name, so this lookup is not
            ' expected to miss.
            mVar = Me.IA.Variables.Variable(StrVAR)

            ' For numeric variables every dot is swapped for a comma before any check, so "3.5"
            ' becomes "3,5"; text variables keep the argument exactly as given.
            If Op.Args("VALEUR").IsInit = True Then
                If MyVariable.IsTypeNumeric(mVar.mType) = True Then StrVALEUR = Op.Args("VALEUR").GetString("").Replace(".", ",") Else StrVALEUR = Op.Args("VALEUR").GetString("")
            Else
                Throw New MyAttentionException("L'option AFFECTERVALEUR requiert la définition d'une valeur avec l'argument VALEUR.", Op)
            End If

            ' The numeric test runs on the already converted string, so the accepted form is the
            ' comma one, e.g. "3,5" after the swap above.
            If MyVariable.IsTypeNumeric(mVar.mType) = True Then
                If IsNumeric(StrVALEUR) = False Then Throw New MyAttentionException("La valeur pour la variable " & StrVAR & " doit être numérique.", Op)
            End If

            ' The value travels on the variable object itself, set here before mVar is passed to
            ' AffecterValeurSelection.
            mVar.Valeur = StrVALEUR

            'Affectation de la valeur pour les lignes concernées
            Try
                ' With a selection, only the row IDs in ArrayIndexSelection are written.
                If Me.IsSelection = True Then
                    MyFichier.AffecterValeurSelection(Me.IA.TableSELRAZO, mVar, ArrayIndexSelection)
                Else
                    ' Without a selection a row-ID list is built covering the whole table: the
                    ' loop runs 1..N and adds i-1, so N=3 gives IDs 0, 1, 2 and an empty table
                    ' gives an empty list.
                    Dim mSelection As New MyRowIDArray
                    For i As Integer = 1 To IA.TableSELRAZO.N
                        mSelection.Add(i - 1)
                    Next
                    MyFichier.AffecterValeurSelection(Me.IA.TableSELRAZO, mVar, mSelection)
                End If
                ' Messages are logged only when the assignment did not throw.
                If Op.IsMessages = True Then Me.onInfoLog(Op.GetMessages)
            Catch ex As MyErreurException
                Throw ex
            Catch ex As MyAttentionException
                Throw ex
            Catch ex As Exception
                ' Any other failure during the write becomes a warning and the option ends
                ' normally.
                Me.onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option AFFECTERVALEUR, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
            End Try


        End If

    End Sub
    ''' <summary>
    ''' Configures variable VAR of the selected layer to be drawn as disk diagrams, or hides it when
    ''' MASQUER is present. The diagram type is stored once for the whole layer in
    ''' IA.Graphs.TypeGraph, so this replaces whatever type an earlier SET option chose for any
    ''' variable.
    ''' </summary>
    Private Sub GestionSETDISQUES(ByVal Op As MyOption)
        If Me.mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert.", Op)
        If Me.IA Is Nothing Then Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        If Op.IsInit Then
            Dim mVar As MyVariable
            Dim StrVAR As String

            ' VAR is mandatory; its absence is reported as an attention exception before any state
            ' is touched.
            If Op.Args("VAR").IsInit = True Then StrVAR = Op.Args("VAR").GetString("") Else Throw New MyAttentionException("L'option SETDISQUES requiert la définition d'une variable avec l'argument VAR.", Op)

            'Cas où la variable n'existe pas 
            If Me.IA.Variables.VariableExiste(StrVAR) = False Then Throw New MyErreurException("La variable " & StrVAR & " n'existe pas dans la table d'attributs de la couche " & Me.IA.NomCouche, Op)

            ' The variable checks above sit outside this Try, though their exception types would
            ' be rethrown unchanged anyway.
            Try
                mVar = Me.IA.Variables.Variable(StrVAR)
                'Cas où l'option masquer est activée, il faut rendre non visible le diagramme
                If Op.Args("MASQUER").IsInit = True Then
                    ' MASQUER clears both visibility flags and sets the layer type, but does not
                    ' call SetDiagrammesVar, so size and background stay as they were.
                    Me.IA.Variables.Variable(StrVAR).IsVariableSupplementaire = False
                    Me.IA.Variables.Variable(StrVAR).IsSupplementaire = False
                    IA.Graphs.TypeGraph = Couches.Diagrammes.MyGraphs.TypeDiagramme.Disques
                Else
                    'Ici dans les autres cas
                    Dim mLmax As Single, mHmax As Single
                    ' LMAX and HMAX default to 20 and 50 when absent; they are read as integers
                    ' and stored in Single fields.
                    mLmax = Op.Args("LMAX").GetInteger(20)
                    mHmax = Op.Args("HMAX").GetInteger(50)

                    ' The background arguments are merged onto the variable's existing background
                    ' when it has one, otherwise onto a fresh MyBackground.
                    If Me.IA.Variables.Variable(StrVAR).mBack IsNot Nothing Then
                        Me.IA.Variables.Variable(StrVAR).mBack = MyBackground.GetFromOption(Op, Me.IA.Variables.Variable(StrVAR).mBack, True)
                    Else
                        Me.IA.Variables.Variable(StrVAR).mBack = MyBackground.GetFromOption(Op, New MyBackground, True)
                    End If
                    Me.IA.Variables.Variable(StrVAR).LargeurMax = mLmax
                    Me.IA.Variables.Variable(StrVAR).HauteurMax = mHmax
                    IA.Graphs.TypeGraph = Couches.Diagrammes.MyGraphs.TypeDiagramme.Disques
                    ' Called last, after size, background and layer type are in place.
                    Me.IA.SetDiagrammesVar(StrVAR, True, False)
                End If
                ' Messages are logged after either branch completes.
                If Op.IsMessages = True Then Me.onInfoLog(Op.GetMessages)
            Catch ex As MyErreurException
                Throw ex
            Catch ex As MyAttentionException
                Throw ex
            Catch ex As Exception
                ' Non-program exceptions, such as a bad argument conversion, become a warning and
                ' leave any changes already made in place.
                Me.onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option SETDISQUES, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
            End Try


        End If


    End Sub
    ''' <summary>
    ''' Same sequence as the disk handler but selects bar diagrams; the type is again a single
    ''' layer-wide setting that overrides earlier choices.
    ''' </summary>
    Private Sub GestionSETBATONS(ByVal Op As MyOption)
        If Me.mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert.", Op)
        If Me.IA Is Nothing Then Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        If Op.IsInit Then
            Dim mVar As MyVariable
            Dim StrVAR As String

            ' VAR is mandatory and reported as an attention exception when missing.
            If Op.Args("VAR").IsInit = True Then StrVAR = Op.Args("VAR").GetString("") Else Throw New MyAttentionException("L'option SETBATONS requiert la définition d'une variable avec l'argument VAR.", Op)

            'Cas où la variable n'existe pas 
            If Me.IA.Variables.VariableExiste(StrVAR) = False Then Throw New MyErreurException("La variable " & StrVAR & " n'existe pas dans la table d'attributs de la couche " & Me.IA.NomCouche, Op)

            Try
                mVar = Me.IA.Variables.Variable(StrVAR)
                'Cas où l'option masquer est activée, il faut rendre non visible le diagramme
                If Op.Args("MASQUER").IsInit = True Then
                    Me.IA.Variables.Variable(StrVAR).IsVariableSupplementaire = False
                    Me.IA.Variables.Variable(StrVAR).IsSupplementaire = False
                    IA.Graphs.TypeGraph = Couches.Diagrammes.MyGraphs.TypeDiagramme.Batons
                Else
                    'Ici dans les autres cas
                    Dim mLmax As Single, mHmax As Single
                    ' Defaults of 20 for width and 50 for height apply when LMAX or HMAX are
                    ' omitted.
                    mLmax = Op.Args("LMAX").GetInteger(20)
                    mHmax = Op.Args("HMAX").GetInteger(50)

                    ' Background arguments are applied on top of the existing background, or on a
                    ' new one when none exists yet.
                    If Me.IA.Variables.Variable(StrVAR).mBack IsNot Nothing Then
                        Me.IA.Variables.Variable(StrVAR).mBack = MyBackground.GetFromOption(Op, Me.IA.Variables.Variable(StrVAR).mBack, True)
                    Else
                        Me.IA.Variables.Variable(StrVAR).mBack = MyBackground.GetFromOption(Op, New MyBackground, True)
                    End If
                    Me.IA.Variables.Variable(StrVAR).LargeurMax = mLmax
                    Me.IA.Variables.Variable(StrVAR).HauteurMax = mHmax
                    IA.Graphs.TypeGraph = Couches.Diagrammes.MyGraphs.TypeDiagramme.Batons
                    ' Applied after all properties above are set.
                    Me.IA.SetDiagrammesVar(StrVAR, True, False)
                End If
                If Op.IsMessages = True Then Me.onInfoLog(Op.GetMessages)

            Catch ex As MyErreurException
                Throw ex
            Catch ex As MyAttentionException
                Throw ex
            Catch ex As Exception
                ' Other exceptions are downgraded to a warning; changes made before the failure
                ' remain.
                Me.onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option SETBATONS, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
            End Try


        End If


    End Sub
    ''' <summary>
    ''' Configures VAR to be drawn as symbols, optionally loading the symbol from the file named by
    ''' SYMBOLE; unlike the other diagram handlers it sets no background.
    ''' </summary>
    Private Sub GestionSETSYMBOLES(ByVal Op As MyOption)
        If Me.mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert.", Op)
        If Me.IA Is Nothing Then Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        If Op.IsInit Then
            Dim mVar As MyVariable
            Dim StrVAR As String


            ' VAR is mandatory and reported as an attention exception when missing.
            If Op.Args("VAR").IsInit = True Then StrVAR = Op.Args("VAR").GetString("") Else Throw New MyAttentionException("L'option SETSYMBOLES requiert la définition d'une variable avec l'argument VAR.", Op)

            'Cas où la variable n'existe pas 
            If Me.IA.Variables.VariableExiste(StrVAR) = False Then Throw New MyErreurException("La variable " & StrVAR & " n'existe pas dans la table d'attributs de la couche " & Me.IA.NomCouche, Op)

            Try
                mVar = Me.IA.Variables.Variable(StrVAR)
                'Cas où l'option masquer est activée, il faut rendre non visible le diagramme
                If Op.Args("MASQUER").IsInit = True Then
                    Me.IA.Variables.Variable(StrVAR).IsVariableSupplementaire = False
                    Me.IA.Variables.Variable(StrVAR).IsSupplementaire = False
                    IA.Graphs.TypeGraph = Couches.Diagrammes.MyGraphs.TypeDiagramme.Symboles
                Else
                    'Ici dans les autres cas
                    Dim mLmax As Single, mHmax As Single
                    ' LMAX defaults to 20 and HMAX to 50.
                    mLmax = Op.Args("LMAX").GetInteger(20)
                    mHmax = Op.Args("HMAX").GetInteger(50)
                    ' Size and layer type are written before the symbol file is checked, so a
                    ' missing file still leaves them changed while SetDiagrammesVar is skipped.
                    Me.IA.Variables.Variable(StrVAR).LargeurMax = mLmax
                    Me.IA.Variables.Variable(StrVAR).HauteurMax = mHmax
                    IA.Graphs.TypeGraph = Couches.Diagrammes.MyGraphs.TypeDiagramme.Symboles
                    'La variable est elle en mode SYMBOLES; il faut alors renseigné la propriété Symbole
                    If Op.Args("SYMBOLE").IsInit = True Then
                        Dim StrSym As String = Op.Args("SYMBOLE").GetString("")
                        ' The name is resolved through RenvoiFichier with the "mis" extension
                        ' before the existence test.
                        StrSym = Config.Fonctions.RenvoiFichier(StrSym, "mis", False)
                        If System.IO.File.Exists(StrSym) = True Then
                            Me.IA.Variables.Variable(StrVAR).mSymbol = Selrazo.Utilities.Symboles.MySymbole.Open(StrSym)
                        Else
                            ' This attention exception is rethrown by the handler below rather
                            ' than logged as a warning.
                            Throw New MyAttentionException("Le fichier " & StrSym & " est introuvable.", Op)
                        End If
                    End If
                    ' Reached only when no symbol was requested or the symbol file was opened.
                    Me.IA.SetDiagrammesVar(StrVAR, True, False)
                End If
                If Op.IsMessages = True Then Me.onInfoLog(Op.GetMessages)

            Catch ex As MyErreurException
                Throw ex
            Catch ex As MyAttentionException
                Throw ex
            Catch ex As Exception
                ' Other exceptions, including failures while opening the symbol file, become a
                ' warning.
                Me.onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option SETSYMBOLES, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
            End Try


        End If

    End Sub
    ''' <summary>
    ''' Same sequence as the disk handler but selects sector diagrams, again replacing the
    ''' layer-wide diagram type.
    ''' </summary>
    Private Sub GestionSETSECTEURS(ByVal Op As MyOption)
        If Me.mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert.", Op)
        If Me.IA Is Nothing Then Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        If Op.IsInit Then
            Dim mVar As MyVariable
            Dim StrVAR As String

            ' VAR is mandatory and reported as an attention exception when missing.
            If Op.Args("VAR").IsInit = True Then StrVAR = Op.Args("VAR").GetString("") Else Throw New MyAttentionException("L'option SETSECTEURS requiert la définition d'une variable avec l'argument VAR.", Op)

            'Cas où la variable n'existe pas 
            If Me.IA.Variables.VariableExiste(StrVAR) = False Then Throw New MyErreurException("La variable " & StrVAR & " n'existe pas dans la table d'attributs de la couche " & Me.IA.NomCouche, Op)

            Try
                mVar = Me.IA.Variables.Variable(StrVAR)
                'Cas où l'option masquer est activée, il faut rendre non visible le diagramme
                If Op.Args("MASQUER").IsInit = True Then
                    Me.IA.Variables.Variable(StrVAR).IsVariableSupplementaire = False
                    Me.IA.Variables.Variable(StrVAR).IsSupplementaire = False
                    IA.Graphs.TypeGraph = Couches.Diagrammes.MyGraphs.TypeDiagramme.Secteurs
                Else
                    'Ici dans les autres cas
                    Dim mLmax As Single, mHmax As Single
                    ' LMAX defaults to 20 and HMAX to 50.
                    mLmax = Op.Args("LMAX").GetInteger(20)
                    mHmax = Op.Args("HMAX").GetInteger(50)

                    ' The background is merged onto the existing one, or onto a new MyBackground
                    ' when none is set.
                    If Me.IA.Variables.Variable(StrVAR).mBack IsNot Nothing Then
                        Me.IA.Variables.Variable(StrVAR).mBack = MyBackground.GetFromOption(Op, Me.IA.Variables.Variable(StrVAR).mBack, True)
                    Else
                        Me.IA.Variables.Variable(StrVAR).mBack = MyBackground.GetFromOption(Op, New MyBackground, True)
                    End If
                    Me.IA.Variables.Variable(StrVAR).LargeurMax = mLmax
                    Me.IA.Variables.Variable(StrVAR).HauteurMax = mHmax
                    IA.Graphs.TypeGraph = Couches.Diagrammes.MyGraphs.TypeDiagramme.Secteurs
                    ' Applied once size, background and type are set.
                    Me.IA.SetDiagrammesVar(StrVAR, True, False)
                End If
                If Op.IsMessages = True Then Me.onInfoLog(Op.GetMessages)

            Catch ex As MyErreurException
                Throw ex
            Catch ex As MyAttentionException
                Throw ex
            Catch ex As Exception
                ' Non-program exceptions become a warning; earlier changes stay applied.
                Me.onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option SETSECTEURS, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
            End Try


        End If

    End Sub
    ''' <summary>
    ''' Configures VAR for facing-sector diagrams using the same steps as the other diagram
    ''' handlers, with the layer-wide type set to SecteursAffrontes.
    ''' </summary>
    Private Sub GestionSETSECTEURSAFFRONTES(ByVal Op As MyOption)
        If Me.mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert.", Op)
        If Me.IA Is Nothing Then Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
        If Op.IsInit Then
            Dim mVar As MyVariable
            Dim StrVAR As String

            ' VAR is mandatory and reported as an attention exception when missing.
            If Op.Args("VAR").IsInit = True Then StrVAR = Op.Args("VAR").GetString("") Else Throw New MyAttentionException("L'option SETSECTEURSAFFRONTES requiert la définition d'une variable avec l'argument VAR.", Op)

            'Cas où la variable n'existe pas 
            If Me.IA.Variables.VariableExiste(StrVAR) = False Then Throw New MyErreurException("La variable " & StrVAR & " n'existe pas dans la table d'attributs de la couche " & Me.IA.NomCouche, Op)

            Try
                mVar = Me.IA.Variables.Variable(StrVAR)
                'Cas où l'option masquer est activée, il faut rendre non visible le diagramme
                If Op.Args("MASQUER").IsInit = True Then
                    Me.IA.Variables.Variable(StrVAR).IsVariableSupplementaire = False
                    Me.IA.Variables.Variable(StrVAR).IsSupplementaire = False
                    IA.Graphs.TypeGraph = Couches.Diagrammes.MyGraphs.TypeDiagramme.SecteursAffrontes
                Else
                    'Ici dans les autres cas
                    Dim mLmax As Single, mHmax As Single
                    ' LMAX defaults to 20 and HMAX to 50.
                    mLmax = Op.Args("LMAX").GetInteger(20)
                    mHmax = Op.Args("HMAX").GetInteger(50)
                    ' The variable's current background is passed directly as the base for the
                    ' merge.
                    Me.IA.Variables.Variable(StrVAR).mBack = MyBackground.GetFromOption(Op, Me.IA.Variables.Variable(StrVAR).mBack, True)
                    Me.IA.Variables.Variable(StrVAR).LargeurMax = mLmax
                    Me.IA.Variables.Variable(StrVAR).HauteurMax = mHmax
                    IA.Graphs.TypeGraph = Couches.Diagrammes.MyGraphs.TypeDiagramme.SecteursAffrontes
                    ' Applied after size, background and type.
                    Me.IA.SetDiagrammesVar(StrVAR, True, False)
                End If
                If Op.IsMessages = True Then Me.onInfoLog(Op.GetMessages)

            Catch ex As MyErreurException
                Throw ex
            Catch ex As MyAttentionException
                Throw ex
            Catch ex As Exception
                ' Other exceptions are logged as a warning.
                Me.onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option SETSECTEURSAFFRONTES, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
            End Try


        End If

    End Sub
    ''' <summary>
    ''' Adds, updates, deletes or saves map titles. A title is taken from an XML file named by
    ''' FICHIER when that file exists; otherwise it is selected by TITREID, created with AJOUTER or
    ''' built only for SAVEAS, then filled from the text, size, position and anchor arguments.
    ''' </summary>
    Private Sub GestionTITRE(ByVal Op As MyOption)

        If Mcc.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de titre.", Op)

        If Op.IsInit Then
            Dim StrFichier As String
            Dim StrTextePredefini As String
            Dim mPosition As PointF
            Dim mTitreID As Integer
            Try

                ' Resolved with the "xml" extension; the existence test below decides which of the
                ' two main paths runs.
                StrFichier = Config.Fonctions.RenvoiFichier(Op.Args("FICHIER").GetString(""), "xml", False)
                StrTextePredefini = Config.Fonctions.RenvoiFichier(Op.Args("FICHIERTXT").GetString(""), ".selrazo", False)
                ' -1 means no title ID was given; valid IDs run from 0 to Count-1.
                mTitreID = Op.Args("TITREID").GetInteger(-1)

                'POSITION
                mPosition = New PointF(Op.Args("POSITIONX").GetNumber(0), Op.Args("POSITIONY").GetNumber(0))

                ' Unlike the layer handlers, messages are logged here before any change is made.
                If Op.IsMessages = True Then Me.onInfoLog(Op.GetMessages)

                'Cas de l'option "CLEAR", on supprime juste tous les titres de la couche
                If Op.Args("CLEAR").IsInit = True Then
                    ' CLEAR empties the title list and processing continues, so CLEAR with AJOUTER
                    ' first removes every title, then adds one.
                    Mcc.mCarte.mTitre2.Clear()
                End If

                'Cas de l'ouverture d'un titre déjà créé sous forme XML
                If System.IO.File.Exists(StrFichier) = True Then
                    ' The title read from XML is either added as-is or used only as a source of
                    ' properties.
                    Dim mTitre As New MyTitre2
                    mTitre.SetOpenXML(StrFichier)

                    'Cas de l'ajout d'un nouveau titre
                    If Op.Args("AJOUTER").IsInit = True Then
                        Mcc.mCarte.mTitre2.Add(mTitre)
                        ' With AJOUTER the loaded title is added and the handler ends; TITREID is
                        ' ignored.
                        Return
                    End If

                    'ici une mise à jour est effectuée
                    If mTitreID > -1 And mTitreID < Mcc.mCarte.mTitre2.Count Then
                        Dim MyTitre2Set As MyTitre2 = Mcc.mCarte.mTitre2(mTitreID)
                        MyTitre2Set.GetProprietesFrom(mTitre)
                    End If

                    ' The XML path always ends here; text, size and anchor arguments are not
                    ' applied to file-loaded titles.
                    Return
                End If


                'Cas de la création/mise à jour d'un titre déjà existant, le seul cas à étudier est ici
                ' - Mise à jour d'un titre existant (avec TITREID)
                Dim Args As Boolean = False
                Dim mT As MyTitre2
                'si bon id, il ne peut s'agir que d'une modif (dans le cas contraire, il y a incohérence vu qu'il faudrait fournir un XML correct)
                If mTitreID > -1 And mTitreID < Mcc.mCarte.mTitre2.Count Then

                    'Cas de la suppression d'un titre
                    If Op.Args("SUPPRIMER").IsInit = True Then
                        ' SUPPRIMER takes effect only together with a valid TITREID.
                        Mcc.mCarte.mTitre2.Remove(mTitreID)
                        Return
                    End If

                    'Cas de la modification d'un titre existant
                    mT = Mcc.mCarte.mTitre2(mTitreID)
                    Args = False
                    ' An empty entry at a valid ID is replaced by a new title that will be added,
                    ' not stored back at that index.
                    If mT Is Nothing Then
                        mT = New MyTitre2
                        Args = True
                        onInfoLogATTENTION("Le titre " & mTitreID.ToString & " n'existe pas, un nouveau titre va donc être créé.")
                    End If

                    'Cas de la création d'un nouveau titre
                ElseIf Op.Args("AJOUTER").IsInit = True Then
                    ' A new title is created and flagged for adding.
                    mT = New MyTitre2
                    Args = True
                ElseIf Op.Args("SAVEAS").IsInit = True Then
                    'on ne fait rien, on est juste en train de sauvegarder un xml, l'affichage/ajout est fait ailleurs
                    mT = New MyTitre2
                Else
                    'Aucun id correct n'a été fourni
                    Me.onInfoLogATTENTION("Vous devez spécifier un des arguments SUPPRIMER, AJOUTER ou TITREID à l'option TITRE.")
                End If

                'Prise en compte d'un texte prédéfini
                If Op.Args("TEXTENOM").IsInit = True Then
                    ' TEXTENOM names an entry in the shared predefined-text dictionary; the stored
                    ' text object is assigned to the title.
                    If MyTextes.Instance.ContainsKey(Op.Args("TEXTENOM").GetString("")) Then
                        mT.mT = MyTextes.Instance.Item(Op.Args("TEXTENOM").GetString(""))
                    Else
                        onInfoLogATTENTION("Le texte prédéfini " & Op.Args("TEXTENOM").GetString("") & " n'existe pas.")
                    End If
                End If

                'Cas d'un texte prédéfini
                If System.IO.File.Exists(StrTextePredefini) Then
                    Dim TsetCaption As String
                    ' The file is opened read-only while allowing other writers, using the
                    ' encoding configured for the program.
                    Using fs As Stream = New FileStream(StrTextePredefini, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                        Using sr As StreamReader = New StreamReader(fs, System.Text.Encoding.GetEncoding(Déclarations.CONFIG.GENERAL.EncodageSELRAZO))
                            ' fs.Length is in bytes, so a file of 32000 bytes or more is replaced
                            ' by the placeholder text instead of being read.
                            If fs.Length < 32000 Then TsetCaption = sr.ReadToEnd Else TsetCaption = "Fichier trop long"
                        End Using
                    End Using
                    ' MacroTexte and Texte receive the same string.
                    mT.mT.MacroTexte = TsetCaption
                    mT.mT.Texte = TsetCaption
                ElseIf Op.Args("TEXTE").IsInit = True Then
                    'Cas d'un nom de texte prédéfini ou d'un texte normal
                    mT.mT.MacroTexte = Op.Args("TEXTE").GetString("")
                    mT.mT.Texte = Op.Args("TEXTE").GetString("")
                End If

                'tentative d'extraction de la taille à partir de la position actuelle
                Dim ST As New SizeF(Op.Args("LARGEUR").GetNumber(mT.mBounds.Width), Op.Args("HAUTEUR").GetNumber(mT.mBounds.Height))
                'coordonnées top left from center
                mT.mBounds = New Rectangle(mPosition.X - ST.Width / 2, mPosition.Y - ST.Height / 2, ST.Width, ST.Height)
                'Cas de l'option ancre'
                If Op.Args("ANCRE").IsInit = True Then
                    ' On a failed parse Enum.TryParse writes the enum's default value into Ancre,
                    ' and that value is the one the second warning reports.
                    If Not [Enum].TryParse(Op.Args("ANCRE").GetString("Flottant"), mT.Ancre) Then
                        onInfoLogATTENTION("Mauvaise valeurs pour l'argument ANCRE de l'option TITRE")
                        onInfoLogATTENTION("La valeur " & mT.Ancre.ToString & " a été utilisée")
                    End If
                End If

                ' A new title is added only when TEXTE is given, so one whose text came from
                ' FICHIERTXT or TEXTENOM alone is not added.
                If Args = True Then
                    If Op.Args("TEXTE").IsInit = True Then
                        Mcc.mCarte.mTitre2.Add(mT)
                    Else
                        onInfoLogATTENTION("Pour créer un nouveau titre, vous devez définir l'argument TEXTE.")
                    End If
                End If

                'Cas de la sauvegarde
                If Op.Args("SAVEAS").IsInit Then
                    ' SAVEAS writes the title being built to XML; a title created only for SAVEAS
                    ' is saved but never added to the map.
                    mT.SaveXML(Config.Fonctions.RenvoiFichier(Op.Args("SAVEAS").GetString(""), "xml", False))
                End If

            Catch ex As Exception
                ' Every exception, including the program's own types, becomes a warning here.
                Me.onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option TITRE, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
            End Try
        End If


    End Sub
    ''' <summary>
    ''' Updates the map's background frame: fill, frame fill and border are each rebuilt from the
    ''' option's arguments, starting from their current values.
    ''' </summary>
    Private Sub GestionARRIEREPLAN(ByVal Op As MyOption)
        If Mcc.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ajouter de couche.", Op)

        ' Fetched before Op.IsInit is checked, so a map without a background object can fail here
        ' even for an empty option.
        Dim mbg As MyCadreBackground = Mcc.mCarte.mBackGround

        If Op.IsInit Then

            Try

                ' The stored value is a clone of what GetBackFromOption returns, so mbg never
                ' holds the returned object itself.
                mbg.Back = MyInterieur.GetBackFromOption(Op, mbg.Back).Clone
                ' Called with the "CADRE" key to fill the frame's own fill; it runs after Back, so
                ' a failure here leaves Back already replaced.
                mbg.BackCadre = MyInterieur.GetBackFromOption(Op, "CADRE", mbg.BackCadre).Clone

                ' The border is built the same way under the "BORD" key and applied last.
                mbg.Bord = MyBord.GetBordFromOption(Op, "BORD", mbg.Bord).Clone

                If Op.IsMessages = True Then Me.onInfoLog(Op.GetMessages)

            Catch ex As Exception
                ' Any failure becomes a warning; parts assigned before it stay changed.
                Me.onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option ARRIEREPLAN, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
            End Try
        End If


    End Sub
    ''' <summary>
    ''' Adds one image to the map from the file named by FICHIER, positioned and sized from X, Y,
    ''' WIDTH and HEIGHT.
    ''' </summary>
    Private Sub GestionIMAGE(ByVal Op As MyOption)
        If Mcc.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de titre.", Op)

        If Op.IsInit Then

            Try
                ' The path is resolved with the ".selrazo" extension before the existence test.
                Dim StrFichier As String = Config.Fonctions.RenvoiFichier(Op.Args("FICHIER").GetString(""), ".selrazo", False)
                ' Transparency is enabled by the mere presence of ISTRANSPARENT; the colour
                ' defaults to white and OPACITE to 100.
                Dim mTransparent As Color = Op.Args("COLORTRANSPARENT").GetColor(Color.White)
                Dim mIsTransparent As Boolean = Op.Args("ISTRANSPARENT").IsInit

                Dim mOPACITE As Integer = Op.Args("OPACITE").GetInteger(100)

                ' X and Y are the top-left corner, unlike the centred position used for titles;
                ' size defaults to 400 by 300.
                Dim mPosition As Point = New Point(Op.Args("X").GetInteger(0), Op.Args("Y").GetInteger(0))
                Dim mSize As New Size(Op.Args("WIDTH").GetInteger(400), Op.Args("HEIGHT").GetInteger(300))

                If Op.IsMessages = True Then Me.onInfoLog(Op.GetMessages)

                ' When the file does not exist nothing is added and no warning is logged.
                If System.IO.File.Exists(StrFichier) = True Then
                    Dim NewImage As New MyImage
                    NewImage.ColorTransparent = mTransparent
                    NewImage.IsTransparent = mIsTransparent
                    NewImage.FullPath = StrFichier
                    NewImage.Opacite = mOPACITE
                    ' Proportions are not kept, so the image takes the given width and height
                    ' exactly.
                    NewImage.ConserveProportion = False
                    NewImage.SetBounds(New Rectangle(mPosition.X, mPosition.Y, mSize.Width, mSize.Height))
                    'Ancre
                    If Op.Args("ANCRE").IsInit Then
                        Dim NewA As String = Op.Args("ANCRE").GetString("Flottant")
                        ' As for titles, a failed parse leaves the enum's default value in Ancre,
                        ' which the second warning reports.
                        If Not [Enum].TryParse(NewA, NewImage.Ancre) Then
                            onInfoLogATTENTION("Mauvaise valeurs pour l'argument ANCRE de l'option IMAGE")
                            onInfoLogATTENTION("La valeur " & NewImage.Ancre.ToString & " a été utilisée")
                        End If
                    End If


                    ' Each call appends a new image; existing images are never replaced.
                    Me.Mcc.mCarte.mImages.Add(NewImage)
                End If


            Catch ex As Exception
                ' Any exception becomes a warning and no image is added if it occurred before this
                ' point.
                Me.onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option IMAGE, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
            End Try


        End If

    End Sub

#End Region

End Class
End Namespace
