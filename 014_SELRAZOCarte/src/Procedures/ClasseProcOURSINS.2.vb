' Runs the OURSINS procedure, which opens a flux layer on the map control from an attribute table
' of origin/destination pairs, then applies its options to it. SetProcOptions is the only public
' entry point: it checks the table and the TABLE, IDORIGINE and IDDESTINATION options, and ensures
' a unique flux identifier variable. Only then does it open the layer and call the option handlers
' in a fixed order. The handlers share state through the fields: the origin and destination
' handlers fill the parent types and layer names used to open the layer, and the later handlers
' act on the resulting IA. Errors from handlers are raised as one of two private exception types
' and rethrown by SetProcOptions as InvalidCastException carrying the same message.
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Config
Imports SELRAZO.Carte.Base
Imports SELRAZO.Data
Imports SELRAZO.Parseur
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Utilities.Schemas


Namespace Procedures

    ''' <summary>
    ''' Classe qui gère la procédure OURSINS
    ''' </summary>
    Public Class ClasseProcOURSINS

        ''' <summary>
        ''' Map control that owns the map (mCarte), its layers and the drawing surface; every
        ''' handler reads it and SetProcOptions opens the layer through it.
        ''' </summary>
        Private mCC As CartesControl

        ''' <summary>
        ''' Full path of the attribute table after RenvoiFichier resolves the TABLE argument; it is
        ''' also the file overwritten when an identifier variable has to be created.
        ''' </summary>
        Private Table As String
        ''' <summary>
        ''' Names of the table variables holding origin and destination identifiers, set by
        ''' GestionIDORIGINE and GestionIDDESTINATION and checked there to exist in the table.
        ''' </summary>
        Private IDOri As String
        Private IDDest As String

        ''' <summary>
        ''' Name of the variable that identifies each flux row; replaced by a generated free name
        ''' when the requested one is absent from the table.
        ''' </summary>
        Private ID As String
        ''' <summary>
        ''' Default line colour and width, kept when PARAMETRES gives no COLOR or WIDTH. Fields
        ''' persist between calls on the same instance, so a later call starts from the previous
        ''' call's values.
        ''' </summary>
        Private Col As Color = Color.Red
        Private Width As Integer = 1
        ''' <summary>
        ''' Parent kind and layer name for the origin side; stays Carte with no layer name unless
        ''' IDORIGINE names a POLYGONE, RESEAU, POINT or CERCLE layer.
        ''' </summary>
        Private TPOri As Fonctions.TypeDeParent = Fonctions.TypeDeParent.Carte
        Private NomCoucheOri As String
        Private TPDest As Fonctions.TypeDeParent = Fonctions.TypeDeParent.Carte
        Private NomCoucheDest As String

        ''' <summary>
        ''' Layer returned by OuvreOursins; every option handler after the opening tests it for
        ''' Nothing before use.
        ''' </summary>
        Private IA As IAttributable
        Private IsRedraw As Boolean

        ''' <summary>
        ''' Infolog carries every log line of the procedure, each prefixed NOTE:, ERREUR: or
        ''' ATTENTION: followed by a tab.
        ''' </summary>
        Public Event Infolog(ByVal Info As String)
        Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)

        ''' <summary>
        ''' Error raised for conditions that stop the procedure. The constructor taking a MyOption
        ''' builds a two-line message, for example "ERREUR:&lt;tab&gt;Option TABLE. Le traitement va
        ''' être interrompu." then "ERREUR:&lt;tab&gt;" followed by the given text.
        ''' </summary>
        Private Class MyErreurException
            Inherits Exception

            Public Sub New()
                MyBase.New()
            End Sub
            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
            Public Sub New(ByVal message As String, Op As MyOption)
                MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbCrLf & "ERREUR:" & vbTab & message)
            End Sub
            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class
        ''' <summary>
        ''' Warning raised by the handlers; its option constructor formats the message like
        ''' MyErreurException, but with the ATTENTION: prefix and a line saying processing
        ''' continues.
        ''' </summary>
        Private Class MyAttentionException
            Inherits Exception

            Public Sub New()
                MyBase.New()
            End Sub
            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
            Public Sub New(ByVal message As String, Op As MyOption)
                MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf & "ATTENTION:" & vbTab & message)
            End Sub
            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        ''' <summary>
        ''' Keeps the map control; no other state is set until SetProcOptions runs.
        ''' </summary>
        Public Sub New(ByVal Gr As CartesControl)
            mCC = Gr
        End Sub

        ''' <summary>
        ''' Executes the whole procedure for one parsed command. Start and end times are logged, and
        ''' the elapsed time is formatted by Fonctions.FormatIntervalTemps.
        ''' </summary>
        Public Sub SetProcOptions(ByVal P As MyProc)
            Dim d1 As Date = Now
            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Début de la Proc OURSINS, " & d1.ToLongDateString & " " & d1.ToLongTimeString)
            onInfoLog("")
            Dim Ta As MyTable
            Try
                ' All three mandatory options must be present; otherwise only a syntax error is
                ' logged and nothing is opened or thrown.
                If P("TABLE").IsInit And P("IDORIGINE").IsInit And P("IDDESTINATION").IsInit Then
                    Table = RenvoiFichier(P("TABLE").GetString)
                    If Not IO.File.Exists(Table) Then
                        Throw New MyErreurException("La table " & Table & " n'existe pas !", P("TABLE"))
                    End If
                    Ta = New MyTable
                    Ta.Fichier = Table
                    ' A table whose N is zero is treated as unreadable or empty and rejected
                    ' before any variable is inspected.
                    If Ta.N = 0 Then
                        Throw New MyErreurException("La table " & Table & " n'est pas valide !", P("TABLE"))
                    End If

                    'Récupération de IDORIGINE
                    GestionIDORIGINE(P("IDORIGINE"), Ta)
                    'Récupération de IDDESTINATION
                    GestionIDDESTINATION(P("IDDESTINATION"), Ta)

                    Me.ID = P("IDFLUX").GetString

                    ' When the requested identifier is absent, a free name derived from "_IDFLUX"
                    ' is chosen. MyFichier writes a copy of the table with that generated
                    ' identifier variable to TEMP._FLUXID, between SetHandle and RemoveHandle on
                    ' the map control. If the copy was produced, Ta is closed so it no longer
                    ' holds the table file, then the copy overwrites the table.
                    If Not Ta.VariablesAttributs.VariableExiste(Me.ID) Then
                        ID = Ta.VariablesAttributs.GetFreeName("_IDFLUX")
                        MyFichier.SetHandle(Me.mCC)
                        MyFichier.CreateIDVar(Table, "TEMP._FLUXID", ID)
                        MyFichier.RemoveHandle(Me.mCC)
                        If IO.File.Exists(RenvoiFichier("TEMP._FLUXID")) Then
                            Ta.CloseTable()
                            IO.File.Copy(RenvoiFichier("TEMP._FLUXID"), Table, True)
                        End If
                    ElseIf Not MyFichier.IsIDVar(Table, Ta.VariablesAttributs.IndiceVariable(ID)) Then
                        Throw New MyErreurException("La variable " & Me.ID & " possède des doublons. Elle ne peut pas être définie comme identifiant !", P("IDFLUX"))
                    End If

                    ' Redrawing is on by default and only the presence of NOREDRAW turns it off.
                    Me.IsRedraw = Not P("NOREDRAW").IsInit

                    Me.IA = mCC.OuvreOursins(Table, TPOri, Me.NomCoucheOri, TPDest, Me.NomCoucheDest, Me.ID, Me.IDOri, Me.IDDest)

                    ' Order matters: PARAMETRES styles the opened layer, SETVARANALYSE picks the
                    ' variable before ANALYSE classes it, and SCHEMACOULEURS comes after ANALYSE
                    ' because it does nothing when IA.Intervals is Nothing.
                    GestionPARAMETRES(P("PARAMETRES"))

                    GestionSETVARANALYSE(P("SETVARANALYSE"))
                    GestionANALYSE(P("ANALYSE"))
                    GestionSCHEMACOULEURS(P("SCHEMACOULEURS"))

                    mCC.DataBind(False)

                    ' The layer's attribute table is closed after binding; Ta is closed separately
                    ' at the end.
                    If Not IA Is Nothing AndAlso Not IA.TableSELRAZO Is Nothing Then IA.TableSELRAZO.CloseTable()
                    ' The layer, the final bitmap and the control are redrawn in that order only
                    ' if a layer was opened and NOREDRAW was absent.
                    If Not IA Is Nothing And IsRedraw Then
                        'Rafraichissement
                        Me.IA.Redraw()
                        mCC.mCarte.RedrawBMPFinal()
                        mCC.P.Invalidate()
                    End If
                Else
                    onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc OURSINS")
                End If
            Catch ex As MyErreurException
                If Not Ta Is Nothing Then Ta.CloseTable()
                Throw New InvalidCastException(ex.Message)
            Catch ex As MyAttentionException
                If Not Ta Is Nothing Then Ta.CloseTable()
                Throw New InvalidCastException(ex.Message)
            Catch ex As Exception
                If Not Ta Is Nothing Then Ta.CloseTable()
                Throw New InvalidCastException(ex.Message)
            End Try
            If Not Ta Is Nothing Then Ta.CloseTable()
            Dim duration As TimeSpan = Date.Now.Subtract(d1)
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Fin de la Proc OURSINS, le traitement a pris : " & Fonctions.FormatIntervalTemps(duration))
            onInfoLog("")
        End Sub


#Region "Gestion Options"

        ''' <summary>
        ''' Applies COLOR and WIDTH to the flux layer; each argument falls back to the current field
        ''' value when missing.
        ''' </summary>
        Private Sub GestionPARAMETRES(ByVal Op As MyOption)
            If Not Op.IsInit Then Exit Sub
            If IA Is Nothing Then Exit Sub

            ' IA is converted to MyFlux at run time; the fill colour of the background and the
            ' border width are set, then both refresh calls push the change to the layer's items.
            Dim F As MyFlux = IA
            Me.Col = Op.Args("COLOR").GetColor(Me.Col)
            Me.Width = Op.Args("WIDTH").GetInteger(Me.Width)
            F.mBack.Back.Col1 = Me.Col
            F.mBack.Bord.DWidth1 = Me.Width
            F.ChangeProprietesItemsBordures()
            F.ChangeProprietesItemsInterieur()
        End Sub


        ''' <summary>
        ''' Builds the classes of the analysis variable on the layer without redrawing. The options
        ''' are tested in the order Q7, Q6, Q5, Q4, then PERSO, and the first one present wins.
        ''' </summary>
        Private Sub GestionANALYSE(ByVal Op As MyOption)
            If Not Op.IsInit Then Exit Sub
            If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas effectuer de discrétisation.", Op)
            If Me.IA Is Nothing Then Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
            If Me.IA.TableSELRAZO Is Nothing Then Throw New MyErreurException("Aucune table d'attributs n'est définie pour le groupe d'objets sélectionné.", Op)

            ' Q6 is only the initial value; each branch that uses Profil sets it itself.
            Dim Profil As MyIntervals.ProfilIntervalle = MyIntervals.ProfilIntervalle.Q6

            ' TYPE is parsed case-insensitively against MyFlux.TypeAnalyse. Any failure, such as
            ' an unknown name, is swallowed and the analysis type is left unchanged.
            If Op.Args("TYPE").IsInit Then
                Try
                    TryCast(IA, MyFlux).mTypeAnalyse = DirectCast([Enum].Parse(GetType(MyFlux.TypeAnalyse), Op.Args("TYPE").GetString, True), MyFlux.TypeAnalyse)
                Catch ex As Exception
                End Try
            End If

            If Op.Args("Q7").IsInit Then
                Profil = MyIntervals.ProfilIntervalle.Q7
                Me.IA.CreeClasseQuartilesSansRedraw(Profil)
            ElseIf Op.Args("Q6").IsInit Then
                Profil = MyIntervals.ProfilIntervalle.Q6
                Me.IA.CreeClasseQuartilesSansRedraw(Profil)
            ElseIf Op.Args("Q5").IsInit Then
                Profil = MyIntervals.ProfilIntervalle.Q5
                Me.IA.CreeClasseQuartilesSansRedraw(Profil)
            ElseIf Op.Args("Q4").IsInit Then
                Profil = MyIntervals.ProfilIntervalle.Q4
                Me.IA.CreeClasseQuartilesSansRedraw(Profil)
            ElseIf Op.Args("PERSO").IsInit Then
                If Op.Args("PERCENTILES").IsInit Then
                    ' Percentiles are split on commas, so a decimal inside one value must be
                    ' written with a dot. Each dot is then turned into a comma before CDbl, which
                    ' parses with the current culture; for example "0.2" becomes "0,2", read as
                    ' 0.2 under a comma-decimal culture. The string passed to GetString is the
                    ' fallback list.
                    Dim sVs() As String = Op.Args("PERCENTILES").GetString("0.05,0.2,0.4,0.6,0.8,1.01").Split(",")
                    Dim Vs(sVs.Length - 1) As Double
                    For i As Integer = 0 To sVs.Length - 1
                        Try
                            Vs(i) = CDbl(sVs(i).Replace(".", ","))
                        Catch ex As Exception
                            Throw New MyErreurException("Les valeurs de l'option percentiles doivent être numériques", Op)
                        End Try
                    Next
                    Me.IA.CreeClasseQuartilesSansRedraw(Vs)
                ElseIf Op.Args("VALEURS").IsInit Then

                    ' VALEURS gives value bounds rather than percentiles. The intervals object is
                    ' loaded with the layer's value vector, the bounds array is set, then each
                    ' bound is set again by index with the True flag. The resulting percent and
                    ' value bounds are passed together to build the classes.
                    Dim IQS As New MyIntervallesQuartiles
                    Dim Vt() As Double = Me.IA.GetVecteurValeur
                    IQS.SetValues(Vt)
                    ' The fallback list "0,5,25,75,90,100" yields six bounds, parsed the same way
                    ' as the percentiles above.
                    Dim sVs() As String = Op.Args("VALEURS").GetString("0,5,25,75,90,100").Split(",")
                    Dim Vs(sVs.Length - 1) As Double
                    For i As Integer = 0 To sVs.Length - 1
                        Try
                            Vs(i) = CDbl(sVs(i).Replace(".", ","))
                        Catch ex As Exception
                            Throw New MyErreurException("Les valeurs de l'option percentiles doivent être numériques", Op)
                        End Try
                    Next
                    IQS.SetBornesValeur(Vs)
                    For i As Integer = 0 To sVs.Length - 1
                        IQS.SetBornesValeur(i, Vs(i), True)
                    Next
                    Me.IA.CreeClasseQuartilesSansRedraw(IQS.GetBornesPCT, IQS.GetBornesValeurs)

                Else
                    ' PERSO without PERCENTILES or VALEURS, or no analysis argument at all, raises
                    ' a warning.
                    Throw New MyAttentionException("Avec l'argument PERSO, vous devez spécifier des percentiles", Op)
                End If
            Else
                Throw New MyAttentionException("Aucune analyse n'est spécifiée", Op)
            End If
        End Sub

        ''' <summary>
        ''' Selects the layer variable used by later analysis. VAR is read through Texte, and a
        ''' missing VAR is reported before the attribute table is checked.
        ''' </summary>
        Private Sub GestionSETVARANALYSE(ByVal Op As MyOption)
            If Not Op.IsInit Then Exit Sub
            If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de variable d'analyse.", Op)
            If Me.IA Is Nothing Then Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)

            Dim VarAn As String
            If Op.Args("VAR").IsInit Then
                VarAn = Op.Args("VAR").Texte
            Else
                Throw New MyAttentionException("L'option SETVARANALYSE requiert la définition d'une variable avec l'argument VAR.", Op)
            End If
            If Me.IA.TableSELRAZO Is Nothing Then Throw New MyErreurException("Aucune table d'attributs n'est définie pour le groupe d'objets sélectionné.", Op)

            ' The lookup and SetValeurVar both use the upper-cased name, so the VAR argument is
            ' matched without regard to case, as long as table names are stored in upper case.
            Dim V As MyVariable = Me.IA.TableSELRAZO.VariablesAttributs.Variable(VarAn.ToUpper)

            If Not V Is Nothing Then
                Me.IA.SetValeurVar(VarAn.ToUpper, False, False)
            Else
                Throw New MyAttentionException("La variable " & VarAn & " n'existe pas dans la table " & Me.IA.TableSELRAZO.Fichier, Op)
            End If


        End Sub

        ''' <summary>
        ''' Applies a named colour scheme to the layer's classes, with INVERSE reversing it when
        ''' present.
        ''' </summary>
        Private Sub GestionSCHEMACOULEURS(ByVal Op As MyOption)
            If Not Op.IsInit Then Exit Sub
            If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ouvrir de schéma de couleurs.", Op)
            If Me.IA Is Nothing Then Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
            If Me.IA.Intervals Is Nothing Then Exit Sub

            If Op.Args("SCHEMA").IsInit Then
                Dim N As String = Op.Args("SCHEMA").GetString
                ' An unknown scheme name only produces a warning line through Infolog, and DEFAUT
                ' is used instead of throwing.
                If Not MySchemaCouleurs.NomExist(N) Then
                    RaiseEvent Infolog("ATTENTION:" & vbTab & "Le schéma de couleur " & N & " n'existe pas. le schéma DEFAUT est utilisé par défaut.")
                    N = "DEFAUT"
                End If
                Me.IA.OuvreSchemaCouleur(N, False, Op.Args("INVERSE").IsInit)
            Else
                Throw New MyAttentionException("L'argument SCHEMA est requis !", Op)
            End If
        End Sub


        ''' <summary>
        ''' Récupère les paramètres de IDORIGINE
        ''' </summary>
        Private Sub GestionIDORIGINE(ByVal Op As MyOption, ByVal Ta As MyTable)
            ' SetProcOptions only calls this after checking IsInit, so this exit only matters for
            ' other callers.
            If Not Op.IsInit Then Exit Sub

            ' The VAR argument must name a variable of the flux table, otherwise the procedure
            ' stops.
            Me.IDOri = Op.Args("VAR").GetString

            If Not Ta.VariablesAttributs.VariableExiste(Me.IDOri) Then
                Throw New MyErreurException("La variable " & Me.IDOri & " n'est pas dans la table !", Op)
            End If

            ' The first argument present among CARTE, POLYGONE, RESEAU, POINT and CERCLE sets the
            ' origin side. With none of them, TPOri and NomCoucheOri keep their current values. A
            ' named layer must exist in mCarte and have an attribute table, otherwise a warning is
            ' raised; the layer's own NomCouche is stored.
            If Op.Args("CARTE").IsInit Then
                Me.TPOri = Fonctions.TypeDeParent.Carte
            ElseIf Op.Args("POLYGONE").IsInit Then
                Dim P As MyPolygones = mCC.mCarte.mPolygones(Op.Args("POLYGONE").GetString)
                If Not P Is Nothing Then
                    If Not P.TaSELRAZO Is Nothing Then
                        Me.TPOri = Fonctions.TypeDeParent.Polygone
                        Me.NomCoucheOri = P.NomCouche
                    Else
                        Throw New MyAttentionException("La couche de polygônes " & Op.Args("POLYGONE").GetString & " ne possède pas de table d'attributs.", Op)
                    End If
                Else
                    Throw New MyAttentionException("La couche de polygônes " & Op.Args("POLYGONE").GetString & " n'existe pas.", Op)
                End If
            ElseIf Op.Args("RESEAU").IsInit Then
                Dim R As MyReseaux = mCC.mCarte.mReseaux(Op.Args("RESEAU").GetString)
                If Not R Is Nothing Then
                    If Not R.TaSELRAZO Is Nothing Then
                        Me.TPOri = Fonctions.TypeDeParent.Reseau
                        Me.NomCoucheOri = R.NomCouche
                    Else
                        Throw New MyAttentionException("La couche de réseaux " & Op.Args("RESEAU").GetString & " ne possède pas de table d'attributs.", Op)
                    End If
                Else
                    Throw New MyAttentionException("La couche de réseaux " & Op.Args("RESEAU").GetString & " n'existe pas.", Op)
                End If
            ElseIf Op.Args("POINT").IsInit Then
                Dim P As MyVilles = mCC.mCarte.mVilles(Op.Args("POINT").GetString)
                If Not P Is Nothing Then
                    If Not P.TaSELRAZO Is Nothing Then
                        Me.TPOri = Fonctions.TypeDeParent.Point
                        Me.NomCoucheOri = P.NomCouche
                    Else
                        Throw New MyAttentionException("La couche de points " & Op.Args("POINT").GetString & " ne possède pas de table d'attributs.", Op)
                    End If
                Else
                    Throw New MyAttentionException("La couche de points " & Op.Args("POINT").GetString & " n'existe pas.", Op)
                End If
            ElseIf Op.Args("CERCLE").IsInit Then
                Dim P As MyCercles = mCC.mCarte.mCercles(Op.Args("CERCLE").GetString)
                If Not P Is Nothing Then
                    If Not P.TaSELRAZO Is Nothing Then
                        Me.TPOri = Fonctions.TypeDeParent.Cercle
                        Me.NomCoucheOri = P.NomCouche
                    Else
                        Throw New MyAttentionException("La couche de cercles " & Op.Args("CERCLE").GetString & " ne possède pas de table d'attributs.", Op)
                    End If
                Else
                    Throw New MyAttentionException("La couche de cercles " & Op.Args("CERCLE").GetString & " n'existe pas.", Op)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Récupère les paramètres de IDDESTINATION
        ''' </summary>
        Private Sub GestionIDDESTINATION(ByVal Op As MyOption, ByVal Ta As MyTable)
            ' Same as GestionIDORIGINE for the destination side, filling IDDest, TPDest and
            ' NomCoucheDest with the same validations and the same argument priority.
            If Not Op.IsInit Then Exit Sub

            Me.IDDest = Op.Args("VAR").GetString

            If Not Ta.VariablesAttributs.VariableExiste(Me.IDDest) Then
                Throw New MyErreurException("La variable " & Me.IDDest & " n'est pas dans la table !", Op)
            End If

            ' With no layer argument, TPDest and NomCoucheDest keep their current values, Carte
            ' with no name on a fresh instance.
            If Op.Args("CARTE").IsInit Then
                Me.TPDest = Fonctions.TypeDeParent.Carte
            ElseIf Op.Args("POLYGONE").IsInit Then
                Dim P As MyPolygones = mCC.mCarte.mPolygones(Op.Args("POLYGONE").GetString)
                If Not P Is Nothing Then
                    If Not P.TaSELRAZO Is Nothing Then
                        Me.TPDest = Fonctions.TypeDeParent.Polygone
                        Me.NomCoucheDest = P.NomCouche
                    Else
                        Throw New MyAttentionException("La couche de polygônes " & Op.Args("POLYGONE").GetString & " ne possède pas de table d'attributs.", Op)
                    End If
                Else
                    Throw New MyAttentionException("La couche de polygônes " & Op.Args("POLYGONE").GetString & " n'existe pas.", Op)
                End If
            ElseIf Op.Args("RESEAU").IsInit Then
                Dim R As MyReseaux = mCC.mCarte.mReseaux(Op.Args("RESEAU").GetString)
                If Not R Is Nothing Then
                    If Not R.TaSELRAZO Is Nothing Then
                        Me.TPDest = Fonctions.TypeDeParent.Reseau
                        Me.NomCoucheDest = R.NomCouche
                    Else
                        Throw New MyAttentionException("La couche de réseaux " & Op.Args("RESEAU").GetString & " ne possède pas de table d'attributs.", Op)
                    End If
                Else
                    Throw New MyAttentionException("La couche de réseaux " & Op.Args("RESEAU").GetString & " n'existe pas.", Op)
                End If
            ElseIf Op.Args("POINT").IsInit Then
                Dim P As MyVilles = mCC.mCarte.mVilles(Op.Args("POINT").GetString)
                If Not P Is Nothing Then
                    If Not P.TaSELRAZO Is Nothing Then
                        Me.TPDest = Fonctions.TypeDeParent.Point
                        Me.NomCoucheDest = P.NomCouche
                    Else
                        Throw New MyAttentionException("La couche de points " & Op.Args("POINT").GetString & " ne possède pas de table d'attributs.", Op)
                    End If
                Else
                    Throw New MyAttentionException("La couche de points " & Op.Args("POINT").GetString & " n'existe pas.", Op)
                End If
            ElseIf Op.Args("CERCLE").IsInit Then
                Dim P As MyCercles = mCC.mCarte.mCercles(Op.Args("CERCLE").GetString)
                If Not P Is Nothing Then
                    If Not P.TaSELRAZO Is Nothing Then
                        Me.TPDest = Fonctions.TypeDeParent.Cercle
                        Me.NomCoucheDest = P.NomCouche
                    Else
                        Throw New MyAttentionException("La couche de cercles " & Op.Args("CERCLE").GetString & " ne possède pas de table d'attributs.", Op)
                    End If
                Else
                    Throw New MyAttentionException("La couche de cercles " & Op.Args("CERCLE").GetString & " n'existe pas.", Op)
                End If
            End If
        End Sub

#End Region

        ''' <summary>
        ''' All log output of the procedure goes through this method.
        ''' </summary>
        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent Infolog(Info)
        End Sub

        ''' <summary>
        ''' Raises Compile with the arguments unchanged.
        ''' </summary>
        Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
            RaiseEvent Compile(Code, Silent, Forced)
        End Sub

    End Class
End Namespace
