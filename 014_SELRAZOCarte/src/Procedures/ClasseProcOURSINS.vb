' Runs the OURSINS procedure. It builds a flow layer on the open map from a .selrazo table in
' which each row links an origin identifier to a destination identifier. SetProcOptions first
' validates the table. It then works out where origins and destinations live: on the map itself,
' or in a named polygon, network, point or circle layer. Next it makes sure a unique flow
' identifier exists, asks the map control to build the layer, and applies the styling,
' analysis-variable, classification and colour-scheme options in that order. Fields carry the
' resolved settings between these steps and keep their values across calls on the same instance,
' and all messages reach the host through the Infolog event.
Imports Selrazo.Utilities
Imports Selrazo.Parseur
Imports System.Windows.Forms
Imports System.Drawing
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Base
Imports Selrazo.Config
Imports Selrazo.Graph
Imports Selrazo.Data

Namespace Procedures
Partial Public Class ClasseProcOURSINS
    ''' <summary>
    ''' Map control given to the constructor; every layer lookup, the layer build and the final
    ''' redraw go through it.
    ''' </summary>
    Private mCC As CartesControl
    ''' <summary>
    ''' Full path of the table file after RenvoiFichier resolves it; SetProcOptions declares a local
    ''' MyTable with the same name, so there the path is reached only as Me.Table.
    ''' </summary>
    Private Table As String
    ''' <summary>
    ''' Names of the origin, destination and flow identifier variables, filled in by the option
    ''' handlers and handed to OuvreOursins.
    ''' </summary>
    Private IDOri As String
    Private IDDest As String
    Private ID As String
    'PARAMETRES
    Private Col As System.Drawing.Color = Color.Red
    Private Width As Integer = 1

    ''' <summary>
    ''' Where origins are located; it stays Carte unless IDORIGINE names a layer, and NomCoucheOri
    ''' is set only for the layer kinds.
    ''' </summary>
    Private TPOri As TypeDeParent = TypeDeParent.Carte
    Private NomCoucheOri As String
    'DESTINATION
    Private TPDest As TypeDeParent = TypeDeParent.Carte
    Private NomCoucheDest As String

    ''' <summary>
    ''' True unless the NOREDRAW option is present; it gates the final redraw.
    ''' </summary>
    Private IsRedraw As Boolean
    ''' <summary>
    ''' The flow layer OuvreOursins builds; the options act on it.
    ''' </summary>
    Private IA As MyCoucheFactory

    ''' <summary>
    ''' Infolog carries every log line, each prefixed NOTE, ATTENTION or ERREUR; Compile is raised
    ''' only through onCompile.
    ''' </summary>
    Public Event Infolog(ByVal Info As String)
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Sub New(ByVal Gr As CartesControl)
        mCC = Gr
    End Sub


    ''' <summary>
    ''' Entry point: the steps below must run in this order, because OuvreOursins needs the resolved
    ''' origin, destination and flow identifier, and every later option acts on the layer it
    ''' returns.
    ''' </summary>
    Public Sub SetProcOptions(ByVal P As MyProc)
        Dim T0 As DateTime = Now
        Dim TW As TimeSpan
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc OURSINS, " & T0.ToLongDateString & " " & T0.ToLongTimeString)
        onInfoLog("")
        Dim Table As MyTable
        Try
            ' All three options are required; if one is missing, a syntax error is only logged and
            ' the method still ends with its timing note, without throwing.
            If P.Item("TABLE").IsInit And P.Item("IDORIGINE").IsInit And P.Item("IDDESTINATION").IsInit Then
                Me.Table = RenvoiFichier(P.Item("TABLE").GetString, ".selrazo")
                If Not IO.File.Exists(Me.Table) Then
                    Throw New MyErreurException("La table " & Me.Table & " n'existe pas !", P.Item("TABLE"))
                End If
                Table = New MyTable
                Table.Fichier = Me.Table
                ' A table whose N is zero is rejected before any option is examined.
                If Table.N = 0 Then
                    Throw New MyErreurException("La table " & Me.Table & " n'est pas valide !", P.Item("TABLE"))
                End If
                ' Origin and destination are resolved before the flow identifier, so an unknown
                ' VAR fails before the table file can be rewritten.
                GestionIDORIGINE(P.Item("IDORIGINE"), Table)
                GestionIDDESTINATION(P.Item("IDDESTINATION"), Table)

                ID = P.Item("IDFLUX").GetString
                ' When IDFLUX names no existing variable, a free name built from "_IDFLUX" is
                ' used. An identifier column is written into a temporary TEMP._FLUXID table, and
                ' that copy then overwrites the original file; the open table is closed first so
                ' the file can be replaced.
                If Not Table.VariablesAttributs.VariableExiste(ID) Then
                    ID = Table.VariablesAttributs.GetFreeName("_IDFLUX")
                    Base.MyFichier.SetHandle(mCC)
                    Base.MyFichier.CreateIDVar(Me.Table, "TEMP._FLUXID", ID)
                    Base.MyFichier.RemoveHandle(mCC)
                    If IO.File.Exists(RenvoiFichier("TEMP._FLUXID", ".selrazo")) Then
                        Table.CloseTable()
                        IO.File.Copy(RenvoiFichier("TEMP._FLUXID", ".selrazo"), Me.Table, True)
                    End If
                ElseIf Not Base.MyFichier.IsIDVar(Me.Table, Table.VariablesAttributs.IndiceVariable(ID)) Then
                    Throw New MyErreurException("La variable " & ID & " possède des doublons. Elle ne peut pas être définie comme identifiant !", P.Item("IDFLUX"))
                End If
                IsRedraw = Not (P.Item("NOREDRAW").IsInit)
                ' IA may come back as Nothing; each option handler and the redraw below check for
                ' that.
                IA = mCC.OuvreOursins(Me.Table, TPOri, NomCoucheOri, TPDest, NomCoucheDest, ID, IDOri, IDDest)

                ' The analysis variable is set before ANALYSE classifies, and SCHEMACOULEURS runs
                ' last because it does nothing while IA.Intervals is Nothing.
                GestionPARAMETRES(P.Item("PARAMETRES"))
                GestionSETVARANALYSE(P.Item("SETVARANALYSE"))
                GestionANALYSE(P.Item("ANALYSE"))
                GestionSCHEMACOULEURS(P.Item("SCHEMACOULEURS"))

                ' After binding, the layer's own attribute table is closed as well as the one
                ' opened here.
                mCC.DataBind(False)
                If IA IsNot Nothing Then
                    If IA.TableSELRAZO IsNot Nothing Then
                        IA.TableSELRAZO.CloseTable()
                    End If
                End If
                ' The map bitmap is rebuilt and the panel invalidated only after the layer has
                ' redrawn itself.
                If IA IsNot Nothing And IsRedraw Then
                    IA.ReDrawIA()
                    mCC.mCarte.RedrawBMPFinal()
                    mCC.P.Invalidate()
                End If
            Else
                onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc OURSINS")
            End If
        Catch ex As MyErreurException
            If Table IsNot Nothing Then Table.CloseTable()
            Throw New InvalidCastException(ex.Message)
        Catch ex As MyAttentionException
            If Table IsNot Nothing Then Table.CloseTable()
            Throw New InvalidCastException(ex.Message)
        Catch ex As Exception
            If Table IsNot Nothing Then Table.CloseTable()
            Throw New InvalidCastException(ex.Message)
        End Try
        ' Success path; the elapsed time logged below covers the whole procedure, including the
        ' layer build and redraw.
        If Table IsNot Nothing Then Table.CloseTable()
        TW = DateTime.Now.Subtract(T0)
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Fin de la Proc OURSINS, le traitement a pris : " & Fonctions.FormatIntervalTemps(TW))
        onInfoLog("")
    End Sub

#Region "C'est ici que tout se joue"


    ''' <summary>
    ''' Applies COLOR and WIDTH to the layer's fill colour and border width, then pushes both to the
    ''' drawn items. Each argument falls back to the current field value; for example, on the first
    ''' run with no COLOR argument, red is kept. IA is converted to MyFlux, so the layer must be of
    ''' that class.
    ''' </summary>
    Private Sub GestionPARAMETRES(ByVal Op As MyOption)
        If Op.IsInit AndAlso IA IsNot Nothing Then
            Dim A As MyFlux = IA
            Col = Op.Args("COLOR").GetColor(Col)
            Width = Op.Args("WIDTH").GetInteger(Width)
            A.Back.Interieur.Col1 = Col
            A.Back.Bord.DWidth1 = Width
            A.ChangeProprietesItemsBordures()
            A.ChangeProprietesItemsInterieur()
        End If
    End Sub

    ''' <summary>
    ''' Classifies the layer's analysis variable. It needs an open map, a layer and its attribute
    ''' table, and the classification is chosen by NOM; leaving NOM out raises a warning, which
    ''' still ends the procedure.
    ''' </summary>
    Private Sub GestionANALYSE(ByVal Op As MyOption)
        If Op.IsInit Then
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas effectuer de discrétisation.", Op)
            End If
            If IA Is Nothing Then
                Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
            End If
            If IA.TableSELRAZO Is Nothing Then
                Throw New MyErreurException("Aucune table d'attributs n'est définie pour le groupe d'objets sélectionné.", Op)
            End If
            If Op.Args("TYPE").IsInit Then
                Dim Tyle As String = Op.Args("TYPE").GetString
                Dim M As Boolean = True
                ' TYPE is matched to TypeAnalyseEnum ignoring case (the True argument), and the
                ' Boolean result of the parse is not checked.
                [Enum].TryParse(Of MyCoucheFactory.TypeAnalyseEnum)(Tyle, M, IA.TypeAnalyse)
            End If

            If Op.Args("NOM").IsInit Then
                ' GetString falls back to "DEFAUT"; no redraw happens here, because SetProcOptions
                ' decides on it at the end.
                IA.CreeClasseQuartilesSansRedraw(Op.Args("NOM").GetString("DEFAUT"))
            Else
                Throw New MyAttentionException("Aucune analyse n'est spécifiée", Op)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the variable that the later classification uses. VAR is required and must exist in the
    ''' layer's attribute table, and it is read through Texte rather than GetString.
    ''' </summary>
    Private Sub GestionSETVARANALYSE(ByVal Op As MyOption)
        If Op.IsInit Then
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de variable d'analyse.", Op)
            End If
            If IA Is Nothing Then
                Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
            End If
            Dim VAR As String
            If Op.Args("VAR").IsInit Then
                VAR = Op.Args("VAR").Texte
            Else
                Throw New MyAttentionException("L'option SETVARANALYSE requiert la définition d'une variable avec l'argument VAR.", Op)
            End If
            If IA.TableSELRAZO Is Nothing Then
                Throw New MyErreurException("Aucune table d'attributs n'est définie pour le groupe d'objets sélectionné.", Op)
            End If
            Dim MV As MyVariable
            ' Both the lookup and SetValeurVar use the upper-cased name, while the error message
            ' shows VAR as it was typed.
            MV = IA.TableSELRAZO.VariablesAttributs.Variable(VAR.ToUpper)
            If MV IsNot Nothing Then
                IA.SetValeurVar(VAR.ToUpper, False, False)
            Else
                Throw New MyAttentionException("La variable " & VAR & " n'existe pas dans la table " & IA.TableSELRAZO.Fichier, Op)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Colours the classes with a named scheme. It returns quietly when the layer has no intervals
    ''' yet, and raises a warning when SCHEMA is missing.
    ''' </summary>
    Private Sub GestionSCHEMACOULEURS(ByVal Op As MyOption)
        If Op.IsInit Then
            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ouvrir de schéma de couleurs.", Op)
            End If
            If IA Is Nothing Then
                Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
            End If
            If IA.Intervals Is Nothing Then Exit Sub
            If Op.Args("SCHEMA").IsInit Then
                Dim SC As String = Op.Args("SCHEMA").GetString
                ' An unknown name only raises a warning and falls back to DEFAUT; for example,
                ' SCHEMA=XYZ, if it is absent from MySchemaCouleurs.Instance, opens DEFAUT
                ' instead.
                If Not Schemas.MySchemaCouleurs.Instance.ContainsKey(SC) Then
                    RaiseEvent Infolog("ATTENTION:" & vbTab & "Le schéma de couleur " & SC & " n'existe pas. le schéma DEFAUT est utilisé par défaut.")
                    SC = "DEFAUT"
                End If
                ' INVERSE takes effect by its presence alone; any value it carries is ignored.
                IA.OuvreSchemaCouleur(SC, False, Op.Args("INVERSE").IsInit)
            Else
                Throw New MyAttentionException("L'argument SCHEMA est requis !", Op)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks that VAR exists in the flow table, then picks the origin location from the first key
    ''' present, in the order CARTE, POLYGONE, RESEAU, POINT, CERCLE. A named layer must exist on
    ''' the map and have an attribute table, and the stored name is the layer's own NomCouche. For
    ''' example, VAR=CODE_O POLYGONE=COMMUNES gives IDOri CODE_O and TPOri Polygone. If none of the
    ''' keys is given, TPOri and NomCoucheOri keep their earlier values.
    ''' </summary>
    Private Sub GestionIDORIGINE(ByVal Op As MyOption, ByVal Ta As MyTable)
        If Op.IsInit Then
            IDOri = Op.Args("VAR").GetString
            If Not Ta.VariablesAttributs.VariableExiste(IDOri) Then
                Throw New MyErreurException("La variable " & IDOri & " n'est pas dans la table !", Op)
            Else
                If Op.Args("CARTE").IsInit Then
                    TPOri = TypeDeParent.Carte
                ElseIf Op.Args("POLYGONE").IsInit Then
                    ' The layer is fetched by name from the map's layer list and converted to the
                    ' class expected for that key.
                    Dim CP As MyPolygones = mCC.mCarte.mListeCouches(Op.Args("POLYGONE").GetString)
                    If CP IsNot Nothing Then
                        If CP.TableSELRAZO IsNot Nothing Then
                            TPOri = TypeDeParent.Polygone
                            NomCoucheOri = CP.NomCouche
                        Else
                            Throw New MyAttentionException("La couche de polygônes " & Op.Args("POLYGONE").GetString & " ne possède pas de table d'attributs.", Op)
                        End If
                    Else
                        Throw New MyAttentionException("La couche de polygônes " & Op.Args("POLYGONE").GetString & " n'existe pas.", Op)
                    End If
                ElseIf Op.Args("RESEAU").IsInit Then
                    Dim CR As MyReseaux = mCC.mCarte.mListeCouches(Op.Args("RESEAU").GetString)
                    If CR IsNot Nothing Then
                        If CR.TableSELRAZO IsNot Nothing Then
                            TPOri = TypeDeParent.Reseau
                            NomCoucheOri = CR.NomCouche
                        Else
                            Throw New MyAttentionException("La couche de réseaux " & Op.Args("RESEAU").GetString & " ne possède pas de table d'attributs.", Op)
                        End If
                    Else
                        Throw New MyAttentionException("La couche de réseaux " & Op.Args("RESEAU").GetString & " n'existe pas.", Op)
                    End If
                ElseIf Op.Args("POINT").IsInit Then
                    Dim CP As MyVilles = mCC.mCarte.mListeCouches(Op.Args("POINT").GetString)
                    If CP IsNot Nothing Then
                        If CP.TableSELRAZO IsNot Nothing Then
                            TPOri = TypeDeParent.Point
                            NomCoucheOri = CP.NomCouche
                        Else
                            Throw New MyAttentionException("La couche de points " & Op.Args("POINT").GetString & " ne possède pas de table d'attributs.", Op)
                        End If
                    Else
                        Throw New MyAttentionException("La couche de points " & Op.Args("POINT").GetString & " n'existe pas.", Op)
                    End If
                ElseIf Op.Args("CERCLE").IsInit Then
                    Dim CC As MyCercles = mCC.mCarte.mListeCouches(Op.Args("CERCLE").GetString)
                    If CC IsNot Nothing Then
                        If CC.TableSELRAZO IsNot Nothing Then
                            TPOri = TypeDeParent.Cercle
                            NomCoucheOri = CC.NomCouche
                        Else
                            Throw New MyAttentionException("La couche de cercles " & Op.Args("CERCLE").GetString & " ne possède pas de table d'attributs.", Op)
                        End If
                    Else
                        Throw New MyAttentionException("La couche de cercles " & Op.Args("CERCLE").GetString & " n'existe pas.", Op)
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Does the same for the destination side, filling IDDest, TPDest and NomCoucheDest with the
    ''' same key order and the same checks.
    ''' </summary>
    Private Sub GestionIDDESTINATION(ByVal Op As MyOption, ByVal Ta As MyTable)
        If Op.IsInit Then
            IDDest = Op.Args("VAR").GetString
            If Not Ta.VariablesAttributs.VariableExiste(IDDest) Then
                Throw New MyErreurException("La variable " & IDDest & " n'est pas dans la table !", Op)
            Else
                If Op.Args("CARTE").IsInit Then
                    TPDest = TypeDeParent.Carte
                ElseIf Op.Args("POLYGONE").IsInit Then
                    Dim CP As MyPolygones = mCC.mCarte.mListeCouches(Op.Args("POLYGONE").GetString)
                    If CP IsNot Nothing Then
                        If CP.TableSELRAZO IsNot Nothing Then
                            TPDest = TypeDeParent.Polygone
                            NomCoucheDest = CP.NomCouche
                        Else
                            Throw New MyAttentionException("La couche de polygônes " & Op.Args("POLYGONE").GetString & " ne possède pas de table d'attributs.", Op)
                        End If
                    Else
                        Throw New MyAttentionException("La couche de polygônes " & Op.Args("POLYGONE").GetString & " n'existe pas.", Op)
                    End If
                ElseIf Op.Args("RESEAU").IsInit Then

                    Dim CR As MyReseaux = mCC.mCarte.mListeCouches(Op.Args("RESEAU").GetString)
                    If CR IsNot Nothing Then
                        If CR.TableSELRAZO IsNot Nothing Then
                            TPDest = TypeDeParent.Reseau
                            NomCoucheDest = CR.NomCouche
                        Else
                            Throw New MyAttentionException("La couche de réseaux " & Op.Args("RESEAU").GetString & " ne possède pas de table d'attributs.", Op)
                        End If
                    Else
                        Throw New MyAttentionException("La couche de réseaux " & Op.Args("RESEAU").GetString & " n'existe pas.", Op)
                    End If
                ElseIf Op.Args("POINT").IsInit Then
                    Dim CP As MyVilles = mCC.mCarte.mListeCouches(Op.Args("POINT").GetString)
                    If CP IsNot Nothing Then
                        If CP.TableSELRAZO IsNot Nothing Then
                            TPDest = TypeDeParent.Point
                            NomCoucheDest = CP.NomCouche
                        Else
                            Throw New MyAttentionException("La couche de points " & Op.Args("POINT").GetString & " ne possède pas de table d'attributs.", Op)
                        End If
                    Else
                        Throw New MyAttentionException("La couche de points " & Op.Args("POINT").GetString & " n'existe pas.", Op)
                    End If
                ElseIf Op.Args("CERCLE").IsInit Then
                    Dim CC As MyCercles = mCC.mCarte.mListeCouches(Op.Args("CERCLE").GetString)
                    If CC IsNot Nothing Then
                        If CC.TableSELRAZO IsNot Nothing Then
                            TPDest = TypeDeParent.Cercle
                            NomCoucheDest = CC.NomCouche
                        Else
                            Throw New MyAttentionException("La couche de cercles " & Op.Args("CERCLE").GetString & " ne possède pas de table d'attributs.", Op)
                        End If
                    Else
                        Throw New MyAttentionException("La couche de cercles " & Op.Args("CERCLE").GetString & " n'existe pas.", Op)
                    End If
                End If
            End If
        End If
    End Sub
#End Region


#Region "Raise"
    ''' <summary>
    ''' Each log line goes through this method, so a host that handles Infolog receives every
    ''' message, including blank separator lines.
    ''' </summary>
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent Infolog(Info)
    End Sub
    ''' <summary>
    ''' The only place Compile is raised.
    ''' </summary>
    Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        RaiseEvent Compile(Code, Silent, Forced)
    End Sub
#End Region


    ''' <summary>
    ''' Error that stops the procedure. The constructor that takes an option builds a two-line
    ''' message naming that option, each line prefixed ERREUR and a tab.
    ''' </summary>
    Private Class MyErreurException
        Inherits Exception
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbNewLine & "ERREUR:" & vbTab & message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class
    ''' <summary>
    ''' Warning with the same two-line layout but prefixed ATTENTION; its text says processing
    ''' continues, yet SetProcOptions catches and rethrows it like an error.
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

End Class
End Namespace
