' Adds a numeric potential column to a source layer, computed for each source record from the
' records of a second layer (the map itself or a named layer) according to their distance from the
' source record's centre. The load handler fills the choice lists and sets up a default output
' variable. The group handlers change which layers IASource and IA refer to. The apply handler
' validates the inputs, accumulates a sum or a weighted mean per source record in two hashtables,
' rewrites the source table file with the extra column and redraws the layer. The numerator and
' weight formulas are parsed against IA's variables plus a distance variable _D_, and the Lock
' flag keeps the change handlers idle until loading has finished.
Imports System.IO
Imports System.Windows.Forms
Imports Selrazo.Carte.Couches
Namespace Formes.Dessin.Points
''' <summary>
''' Classe pour le calcul d'une variable de potentiel à partir de 2 couches
''' </summary>
''' <remarks></remarks>
Public Class PotentielPoints
    Inherits Windows.Forms.MyToolBoxStyle
#Region "Initialisation"
    ''' <summary>
    ''' Host control; its map (mCarte) supplies distances, coordinate conversion, the projection and
    ''' progress reporting.
    ''' </summary>
    Private mCC As CartesControl
    ''' <summary>
    ''' Unit in which distances are compared with Rayon and written to _D_; defaults to metres and
    ''' follows the Unite list once Lock is released.
    ''' </summary>
    Private mUnite As Parseur.GeoProjections.IProjection.UniteLongueur = Parseur.GeoProjections.IProjection.UniteLongueur.METRES
    ''' <summary>
    ''' Output variable to append to the source table; it becomes Nothing after a non-numeric choice
    ''' in the variable dialog, and IsValide then refuses to run.
    ''' </summary>
    Private VAdd As Parseur.MyVariable
    ''' <summary>
    ''' Layer whose records are summed or averaged around each source record; it starts as the map
    ''' and is replaced when a group is picked in GRORI.
    ''' </summary>
    Private IA As Carte.Couches.MyCoucheFactory
    ''' <summary>
    ''' Layer that receives the new column, with one value per record of its table.
    ''' </summary>
    Private IASource As Carte.Couches.MyCoucheFactory

    ''' <summary>
    ''' When CC is Nothing, none of the fields are set.
    ''' </summary>
    Sub New(ByVal CC As CartesControl, ByVal IASource As Carte.Couches.MyCoucheFactory)
        InitializeComponent()
        If CC IsNot Nothing Then
            mCC = CC
            IA = CC.mCarte
            Me.IASource = IASource
        End If
    End Sub

    ''' <summary>
    ''' Closes the form when there is no map or the source layer has no table, because both the
    ''' distances and the output column depend on them.
    ''' </summary>
    Private Sub NPointsZones_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If mCC.mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir un fond de carte Cynorel (.msh) avant de continuer", MsgBoxStyle.Information, "Pondération")
            Me.Close()
            Exit Sub
        End If
        If IASource.TableSELRAZO Is Nothing Then
            MsgBox("Vous devez d'abord enregistrer la couche au format Cynorel (.msh) avant de continuer", MsgBoxStyle.Information, "Pondération")
            Me.Close()
            Exit Sub
        End If

        ParentSource.Items.Clear()
        Dim nAct As String

        ' Each list is filled with enum names, so the handlers can turn the selected text back
        ' into a value with Enum.Parse.
        For Each nAct In [Enum].GetNames(GetType(TypeDeParent))
            ParentSource.Items.Add(nAct)
        Next
        ' Lock is still True here, so setting the list text does not rebind the groups through the
        ' change handler; BindNomGroupesSource is therefore called explicitly.
        ParentSource.Text = IASource.TypeParent.ToString
        BindNomGroupesSource()
        GRSource.Text = IASource.NomCouche.ToString

        ParentORI.Items.Clear()

        For Each nAct In [Enum].GetNames(GetType(TypeDeParent))
            ParentORI.Items.Add(nAct)
        Next
        ParentORI.Text = TypeDeParent.Carte.ToString

        TInter.Items.Clear()
        For Each nAct In [Enum].GetNames(GetType(TypeIntersection))
            TInter.Items.Add(nAct)
        Next
        TInter.Text = TypeIntersection.Centroid.ToString

        Unite.Items.Clear()
        For Each nAct In [Enum].GetNames(GetType(Selrazo.Parseur.GeoProjections.IProjection.UniteLongueur))
            Unite.Items.Add(nAct)
        Next
        Unite.Text = mUnite.ToString

        SetVariablesCouche()

        VAdd = New Selrazo.Parseur.MyVariable

        ' The default name comes from GetValideVarName on the source table's variables, starting
        ' from _POTENTIEL_; the format "0.0" keeps one decimal.
        VAdd.Nom = IASource.TableSELRAZO.VariablesAttributs.GetValideVarName("_POTENTIEL_")
        VAdd.Label = "Variable de potentiel " & VAdd.Nom
        NomVar.Text = VAdd.Nom & ", '" & VAdd.Label & "'"
        VAdd.mType = Selrazo.Parseur.MyVariable.TypeDeVariable.Numeric
        VAdd.mFormat = "0.0"

        ' A default weight formula of 1 gives every in-range record the same weight in a mean.
        SyntPoids.Text = "1"

        ' Released last, so that the list assignments above did not run the change handlers.
        Lock = False
    End Sub


    ''' <summary>
    ''' Gives the weight-variable control the attribute variables of the current IA layer; does
    ''' nothing when IA has no table.
    ''' </summary>
    Private Sub SetVariablesCouche()
        If IA.TableSELRAZO IsNot Nothing Then
            Dim V As Parseur.MyVariables = IA.TableSELRAZO.VariablesAttributs
            VPoids.Variables = V
        End If
    End Sub

    ''' <summary>
    ''' Returns False with a message at the first failed check. Both layers must have tables, the
    ''' output variable must exist and must not already be in the source table, and the formulas
    ''' must parse against IA's variables extended with _D_.
    ''' </summary>
    Private Function IsValide() As Boolean
        If IASource Is Nothing Then Return False
        If IASource.TableSELRAZO Is Nothing Then
            MsgBox("Vous devez d'abord enregistrer la couche " & IASource.NomCouche & " au format Cynorel (.msh) avant de continuer", MsgBoxStyle.Information, "Pondération")
            Return False
        End If
        If IA Is Nothing Then Return False
        If IA.TableSELRAZO Is Nothing Then
            MsgBox("Vous devez d'abord enregistrer la couche " & IA.NomCouche & " au format Cynorel (.msh) avant de continuer", MsgBoxStyle.Information, "Pondération")
            Return False
        End If
        If VAdd Is Nothing Then
            MsgBox("Vous devez paramétrer une variable potentiel de type numérique.", MsgBoxStyle.Information, "Variable Potentiel")
            Return False
        Else
            Dim VsSource As Parseur.MyVariables = IASource.TableSELRAZO.VariablesAttributs
            If VsSource.VariableExiste(VAdd.Nom) Then
                MsgBox("La variable " & VAdd.Nom & " existe déjà, choisissez un autre nom.", MsgBoxStyle.Information, "Variable Potentiel")
                Return False
            End If
        End If

        Dim V As Parseur.MyVariables = IA.TableSELRAZO.VariablesAttributs
        Dim VT As Parseur.MyVariables = IA.TableSELRAZO.VariablesAttributs
        ' _D_ is appended so that formulas can refer to the distance; in Appliquer_Click its value
        ' fills the extra last slot of each record line.
        VT.Add("_D_", Parseur.MyVariable.TypeDeVariable.Numeric, "0.0", "Distance")

        If Synt.Text <> "" Then

            Dim P As New Parseur.ClasseParseur
            P.PasseVariables(VT, IA.TableSELRAZO.EncodeIN)
            P.Phrase = Synt.Text
            ' A numerator that fails to convert is rejected here only when weighting by variable
            ' is selected; BY_N with an empty numerator counts records instead.
            If (Not P.IsConvert Or Synt.Text = "") And BY_Var.Checked Then
                MsgBox("Vous devez saisir une variable ou une formule valide pour le numérateur.", MsgBoxStyle.Information, "Variable Potentiel")
                Return False
            End If
        End If

        If BY_Var.Checked Then
            Dim Pondere As String = SyntPoids.Text
            ' An empty weight formula is treated as the constant 1, as in Appliquer_Click.
            If SyntPoids.Text = "" Then Pondere = "1"
            Dim PV As New Parseur.ClasseParseur
            PV.PasseVariables(VT, IA.TableSELRAZO.EncodeIN)
            PV.Phrase = Pondere
            If Not PV.IsConvert And BY_Var.Checked Then
                MsgBox("Vous devez saisir une variable ou une formule valide pour la pondération.", MsgBoxStyle.Information, "Variable Potentiel")
                Return False
            End If
        End If
        Return True
    End Function

    Private Sub Appliquer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Appliquer.Click
        If Not IsValide() Then Exit Sub

        ' HPoids holds the running numerator total and HCount the running count or weight total;
        ' both are keyed by source record number from 1 to N and start at 0.
        Dim HPoids As New Hashtable
        Dim P As Parseur.ClasseParseur
        Dim PP As Parseur.ClasseParseur
        Dim HCount As New Hashtable
        For k As Integer = 1 To IASource.TableSELRAZO.N
            HPoids.Add(k, 0)
            HCount.Add(k, 0)
        Next
        Dim VT As Parseur.MyVariables = IA.TableSELRAZO.VariablesAttributs
        Dim VT2 As Parseur.MyVariables = IA.TableSELRAZO.VariablesAttributs
        VT2.Add("_D_", Parseur.MyVariable.TypeDeVariable.Numeric, "0.0", "Distance")
        Dim SyntP As String = Synt.Text
        Dim SyntPP As String = SyntPoids.Text
        If SyntPoids.Text = "" Then SyntPP = "1"
        P = New Parseur.ClasseParseur
        PP = New Parseur.ClasseParseur
        ' P gets a phrase only when a numerator exists, and PP only when weighting by variable, so
        ' later calls on each are guarded by the same conditions.
        If SyntP <> "" Then
            P.PasseVariables(VT2, IA.TableSELRAZO.EncodeIN)
            P.Phrase = SyntP
        End If
        If BY_Var.Checked Then
            PP.PasseVariables(VT2, IA.TableSELRAZO.EncodeIN)
            PP.Phrase = SyntPP
        End If
        ' The progress bar advances once per source record inside the loop.
        mCC.InitialiseProgressBar(IASource.TableSELRAZO.N)
        mCC.ProgressInfoText("Calcul des potentiels")
        ' And binds tighter than Or, so the computation runs when the numerator is non-empty and
        ' converts, or whenever counting by records is chosen.
        If P.IsConvert And Synt.Text <> "" Or BY_N.Checked Then
            Select Case IA.TypeParent
                Case Fonctions.TypeDeParent.Polygone
                    ' Polygon geometry and map paths are opened before distances are measured; the
                    ' polygon points are closed again after the loop.
                    CType(IA, Couches.MyPolygones).OpenPTS()
                    CType(IA, Couches.MyPolygones).OpenPaths()
                Case Fonctions.TypeDeParent.Carte
                    CType(IA, Carte.Base.MyCartes).OpenPaths()
            End Select

            ' The intersection type is read from the TInter list text, which Load sets to
            ' Centroid.
            Dim Ti As Fonctions.TypeIntersection = [Enum].Parse(GetType(Fonctions.TypeIntersection), TInter.Text)
            For i As Integer = 1 To IASource.TableSELRAZO.N
                mCC.PerformStep()
                ' The source record's centre is converted to the map's box coordinates.
                ' GetDistance then measures it against every IA object with the chosen
                ' intersection type, and GetDistanceReelle returns real distances keyed from 0,
                ' hence k - 1.
                Dim PointP As Parseur.GeoProjections.MyTriPoint = Carte.Base.MyIntersection.GetCentreIA(mCC.mCarte, IASource, i)
                PointP = New Parseur.GeoProjections.MyTriPoint(mCC.mCarte.GetPTPBoxFromReelCoordonnees(PointP))
                Dim TD As Hashtable = Carte.Base.MyIntersection.GetDistance(PointP, IA, mCC.mCarte, Ti, True)
                Dim HTD As Hashtable = Carte.Base.MyIntersection.GetDistanceReelle(TD, mCC.mCarte)
                For k As Integer = 1 To IA.TableSELRAZO.N
                    Dim Dis As Double = HTD(k - 1)
                    If mCC.mCarte.Projection IsNot Nothing Then
                        ' With a projection, the distance goes through ConversionDistancesEntree
                        ' with the projection's unit and ConversionDistancesSortie with mUnite,
                        ' and the X component is kept, so Rayon is compared in the unit chosen in
                        ' Unite.
                        Dim PG As Parseur.GeoProjections.MyTriPoint = Parseur.GeoProjections.MyDISTANCE.ConversionDistancesEntree(New Selrazo.Parseur.GeoProjections.MyTriPoint(Dis, Dis), mCC.mCarte.Projection.Unite)
                        PG = Parseur.GeoProjections.MyDISTANCE.ConversionDistancesSortie(PG, mUnite)
                        Dis = PG.X
                    End If
                    ' Without IsRayon every IA record contributes; with it, only records at a
                    ' distance of Rayon or less contribute.
                    If Dis <= Rayon.Value Or Not IsRayon.Checked Then
                        Dim lg As String() = IA.TableSELRAZO.RecupLigneTexte(k)
                        ' The record line gets one extra slot for _D_, matching the variable
                        ' appended to VT2. Distances below 1 are stored as 1, so _D_ never drops
                        ' under 1; for example, 0.3 becomes 1.
                        ReDim Preserve lg(lg.Length)
                        lg(lg.Length - 1) = Dis
                        If Dis < 1 Then
                            lg(lg.Length - 1) = 1
                        End If
                        Dim NR As Double = 0
                        ' Counting mode with no numerator adds 1 per record, so Somme gives the
                        ' number of in-range records; otherwise a non-numeric formula result
                        ' counts as 0.
                        If BY_N.Checked And SyntP = "" Then
                            NR = 1
                        Else
                            P.PasseValues(lg)
                            P.Calcule()
                            If IsNumeric(P.Resultat) Then
                                NR = P.Resultat
                            End If
                        End If
                        'Application de la ponderation
                        If Somme.Checked Then
                            ' Somme adds NR and counts one record; HCount then only decides
                            ' whether the result is written.
                            HCount(i) += 1
                            HPoids(i) = HPoids(i) + NR
                        ElseIf Moyenne.Checked Then
                            ' In Moyenne the weight NP is 1 in counting mode or for a distance
                            ' under 1, otherwise 0, and the weight formula overrides it when
                            ' weighting by variable. For example, NR 10 at weight 1 and NR 20 at
                            ' weight 3 give HPoids 70 and HCount 4, a mean of 17.5.
                            Dim NP As Double = 0
                            If Dis < 1 Or BY_N.Checked Then
                                NP = 1
                            End If
                            If BY_Var.Checked And Moyenne.Checked Then
                                PP.PasseValues(lg)
                                PP.Calcule()
                                If IsNumeric(PP.Resultat) Then
                                    NP = PP.Resultat
                                End If

                            End If
                            HCount(i) = HCount(i) + NP
                            HPoids(i) = HPoids(i) + NR * NP
                        End If
                    End If
                Next
            Next
            ' Releases the polygon points opened before the loop.
            Select Case IA.TypeParent
                Case Fonctions.TypeDeParent.Polygone
                    CType(IA, Couches.MyPolygones).ClosePTS()
            End Select
        Else
            ' Neither a usable numerator nor counting mode is set, so nothing is computed and the
            ' source table is left unchanged.
            MsgBox("Vous devez spécifier une variable de poids ou une syntaxe.", MsgBoxStyle.Information, "Pondération")
            Exit Sub
        End If
        mCC.onFinProgress()
        ' The result is written to a free temporary file with the source variables plus VAdd, then
        ' copied over the source file.
        Dim TableT As New Data.MyTable
        TableT.NouveauFichier = Config.Fonctions.GetFreeFile("TEMP", "_TempPondere", "selrazo")
        Dim V As Parseur.MyVariables = IASource.TableSELRAZO.VariablesAttributs
        ' V is the source table's variable list; adding VAdd gives each written line one more
        ' column.
        V.Add(VAdd)
        TableT.InitTab(V)

        For i As Integer = 1 To IASource.TableSELRAZO.N
            Dim LGn As String() = IASource.TableSELRAZO.RecupLigneTexte(i)
            ' Each source line gets the new slot. When HCount is 0 (no contributing record, or all
            ' weights 0) the slot stays empty rather than 0; in Moyenne, HPoids 70 with HCount 4
            ' writes 17.5.
            ReDim Preserve LGn(LGn.Length)
            If Somme.Checked Then
                If HCount(i) <> 0 Then
                    LGn(LGn.Length - 1) = HPoids(i)
                End If
            ElseIf Moyenne.Checked Then
                If HCount(i) <> 0 Then
                    Dim MoyP As Double = HPoids(i) / HCount(i)
                    LGn(LGn.Length - 1) = MoyP
                End If
            End If
            ' V's values are set from the extended line and appended to the temporary table as one
            ' record.
            V.SetValues(LGn)
            TableT.RempliTab(V, False)
        Next
        TableT.RempliFin()

        ' Both tables are closed before the temporary file replaces the source file; the temporary
        ' file is then deleted, and the data is reopened and rebound from the same path.
        IASource.TableSELRAZO.CloseTable()
        TableT.CloseTable()
        File.Copy(TableT.Fichier, IASource.TableSELRAZO.Fichier, True)
        File.Delete(TableT.Fichier)
        IASource.TableSELRAZO.Fichier = IASource.TableSELRAZO.Fichier
        mCC.mDC.OuvreDonnees(IASource.TableSELRAZO.Fichier)
        IASource.DataBind(False)
        ' Map, polygon and circle layers display the new variable as values; other layer types
        ' show it as disk diagrams.
        Select Case IASource.TypeParent
            Case TypeDeParent.Carte, TypeDeParent.Polygone, TypeDeParent.Cercle
                IASource.SetValeurVar(VAdd.Nom, False, False)
            Case Else
                IASource.Graphs.TypeGraph = Couches.Diagrammes.MyGraphs.TypeDiagramme.Disques
                IASource.SetDiagrammesVar(VAdd.Nom, False, False)
        End Select

        IASource.ReDrawIA()

        mCC.mCarte.RedrawBMPFinal()

        mCC.ActiverCouche(IASource.TableSELRAZO.Fichier)
        mCC.DCBind()
        mCC.P.Invalidate()
        ' Setting DialogResult reports success to the caller and closes a modally shown form.
        DialogResult = DialogResult.OK
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Opens the phrase assistant on IA's variables plus _D_ and puts the resulting formula into
    ''' the numerator box.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If IA Is Nothing Then Exit Sub
        If IA.TableSELRAZO Is Nothing Then Exit Sub
        Dim V As Parseur.MyVariables = IA.TableSELRAZO.VariablesAttributs
        V.Add("_D_", Parseur.MyVariable.TypeDeVariable.Numeric, "0.0", "Distance")
        Dim As1 As New Data.AssistPHRASE(V)
        If As1.ShowDialog = DialogResult.OK Then
            Synt.Text = As1.GetSyntaxe
        End If
        As1.Close()
    End Sub
    ''' <summary>
    ''' Same assistant, but the result becomes the weight formula.
    ''' </summary>
    Private Sub SyntButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SyntButton1.Click
        If IA Is Nothing Then Exit Sub
        If IA.TableSELRAZO Is Nothing Then Exit Sub
        Dim V As Parseur.MyVariables = IA.TableSELRAZO.VariablesAttributs
        V.Add("_D_", Parseur.MyVariable.TypeDeVariable.Numeric, "0.0", "Distance")
        Dim As1 As New Data.AssistPHRASE(V)
        If As1.ShowDialog = DialogResult.OK Then
            SyntPoids.Text = As1.GetSyntaxe
        End If
        As1.Close()
    End Sub

    ''' <summary>
    ''' Counting mode hides the weight controls and BY_Var shows them again; each handler only acts
    ''' when its own button becomes checked.
    ''' </summary>
    Private Sub BY_N_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BY_N.CheckedChanged
        If BY_N.Checked Then
            GRSyntPonderation.Visible = False
            GRPonderation.Visible = False
        End If
    End Sub

    Private Sub BY_Var_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BY_Var.CheckedChanged
        If BY_Var.Checked Then
            GRSyntPonderation.Visible = True
            GRPonderation.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The radius box is shown only while the radius filter is on.
    ''' </summary>
    Private Sub IsRayon_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsRayon.CheckedChanged
        Rayon.Visible = IsRayon.Checked
    End Sub

    ''' <summary>
    ''' Ignored while loading; otherwise the chosen unit drives the distance conversion in
    ''' Appliquer_Click.
    ''' </summary>
    Private Sub Unite_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Unite.SelectedIndexChanged
        If Lock Then Exit Sub
        mUnite = [Enum].Parse(GetType(Selrazo.Parseur.GeoProjections.IProjection.UniteLongueur), Unite.Text)
    End Sub

    Private Sub ParentSource_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParentSource.SelectedIndexChanged
        If Lock Then Exit Sub
        BindNomGroupesSource()
    End Sub

    Private Sub ParentORI_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParentORI.SelectedIndexChanged
        If Lock Then Exit Sub
        BindNomGroupesORI()
    End Sub
    ''' <summary>
    ''' Rebuilds the group list for the layer type chosen in ParentORI. Carte hides the list and
    ''' resets IA to the map; other types list the keys of the map's matching collection and
    ''' preselect the first one.
    ''' </summary>
    Public Sub BindNomGroupesORI()
        If mCC.mCarte Is Nothing Then Exit Sub
        Dim TP As TypeDeParent = [Enum].Parse(GetType(TypeDeParent), ParentORI.Text)
        GRORI.Items.Clear()
        Select Case TP
            Case TypeDeParent.Carte
                GRORI.Visible = False
                LORI.Visible = False
                ' IA changes here only for Carte; for other types it changes when a group is
                ' selected in GRORI.
                IA = mCC.mCarte
                SetVariablesCouche()
            Case Else
                GRORI.Visible = True
                LORI.Visible = True
        End Select
        Select Case TP
            Case TypeDeParent.Carte
            Case TypeDeParent.Point
                Dim x As DictionaryEntry
                For Each x In mCC.mCarte.Points
                    GRORI.Items.Add(x.Key)
                Next
            Case TypeDeParent.Cercle
                Dim x As DictionaryEntry
                For Each x In mCC.mCarte.Cercles
                    GRORI.Items.Add(x.Key)
                Next
            Case TypeDeParent.Flux
                Dim x As DictionaryEntry
                For Each x In mCC.mCarte.Flux
                    GRORI.Items.Add(x.Key)
                Next
            Case TypeDeParent.Polygone
                Dim x As DictionaryEntry
                For Each x In mCC.mCarte.Polygones
                    GRORI.Items.Add(x.Key)
                Next
            Case TypeDeParent.Reseau
                Dim x As DictionaryEntry
                For Each x In mCC.mCarte.Reseaux
                    GRORI.Items.Add(x.Key)
                Next
        End Select
        If GRORI.Items.Count > 0 Then
            GRORI.Text = GRORI.Items(0)
        End If
    End Sub
    ''' <summary>
    ''' Same listing as BindNomGroupesORI for the source side, except that choosing Carte leaves
    ''' IASource unchanged.
    ''' </summary>
    Public Sub BindNomGroupesSource()
        If mCC.mCarte Is Nothing Then Exit Sub
        Dim TP As TypeDeParent = [Enum].Parse(GetType(TypeDeParent), ParentSource.Text)
        GRSource.Items.Clear()
        Select Case TP
            Case TypeDeParent.Carte
                GRSource.Visible = False
                LSource.Visible = False
            Case Else
                GRSource.Visible = True
                LSource.Visible = True
        End Select
        Select Case TP
            Case TypeDeParent.Carte
            Case TypeDeParent.Point
                Dim x As DictionaryEntry
                For Each x In mCC.mCarte.Points
                    GRSource.Items.Add(x.Key)
                Next
            Case TypeDeParent.Cercle
                Dim x As DictionaryEntry
                For Each x In mCC.mCarte.Cercles
                    GRSource.Items.Add(x.Key)
                Next
            Case TypeDeParent.Flux
                Dim x As DictionaryEntry
                For Each x In mCC.mCarte.Flux
                    GRSource.Items.Add(x.Key)
                Next
            Case TypeDeParent.Polygone
                Dim x As DictionaryEntry
                For Each x In mCC.mCarte.Polygones
                    GRSource.Items.Add(x.Key)
                Next
            Case TypeDeParent.Reseau
                Dim x As DictionaryEntry
                For Each x In mCC.mCarte.Reseaux
                    GRSource.Items.Add(x.Key)
                Next
        End Select
        If GRSource.Items.Count > 0 Then
            GRSource.Text = GRSource.Items(0)
        End If
    End Sub

    ''' <summary>
    ''' Replaces IA with the named layer of the chosen type and refreshes the weight variables; the
    ''' Carte case is handled by BindNomGroupesORI.
    ''' </summary>
    Private Sub GRORI_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GRORI.SelectedIndexChanged
        If Lock Then Exit Sub
        Dim TP As TypeDeParent = [Enum].Parse(GetType(TypeDeParent), ParentORI.Text)
        Select Case TP
            Case TypeDeParent.Carte
            Case Else
                IA = mCC.GetCoucheFactory(TP, GRORI.Text)
                SetVariablesCouche()
        End Select
    End Sub
    ''' <summary>
    ''' Replaces IASource with the named layer; VAdd keeps its name, and IsValide checks it against
    ''' the new layer's variables at apply time.
    ''' </summary>
    Private Sub GRSOURCE_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GRSource.SelectedIndexChanged
        If Lock Then Exit Sub
        Dim TP As TypeDeParent = [Enum].Parse(GetType(TypeDeParent), ParentSource.Text)
        Select Case TP
            Case TypeDeParent.Carte
            Case Else
                IASource = mCC.GetCoucheFactory(TP, GRSource.Text)
        End Select
    End Sub

    ''' <summary>
    ''' Lets the user edit VAdd in the variable dialog against the source variables. A non-numeric
    ''' choice clears VAdd and its label, so the apply step is refused until a numeric variable is
    ''' set.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim AjV As New Selrazo.Data.AjouterVariable(IASource.TableSELRAZO.VariablesAttributs, False)
        AjV.SetVariable(VAdd, "")
        If AjV.ShowDialog = DialogResult.OK Then
            Dim VAdN As Parseur.MyVariable = AjV.GetVariable
            If Not Selrazo.Parseur.MyVariable.IsTypeNumeric(VAdN.mType) Then
                MsgBox("La variable à créer doit être de type numérique.", MsgBoxStyle.Information, "Variable Potentiel")
                NomVar.Text = ""
                VAdd = Nothing
            Else
                VAdd = AjV.GetVariable
                NomVar.Text = VAdd.Nom
                If VAdd.Label <> "" Then NomVar.Text &= vbNewLine & VAdd.Label
            End If
        End If


    End Sub
    ''' <summary>
    ''' Starts True, so change events raised while Load fills the lists are ignored; Load clears it
    ''' at its end.
    ''' </summary>
    Private Lock As Boolean = True

#End Region


    ''' <summary>
    ''' Tests the numerator on IA's first record with _D_ set to 1. The user edits the values of the
    ''' variables the formula uses, and the result, or NaN, is shown. IA needs at least one record.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Not IsValide() Then Exit Sub
        Dim V As Parseur.MyVariables = IA.TableSELRAZO.VariablesAttributs
        Dim VT As Parseur.MyVariables = IA.TableSELRAZO.VariablesAttributs
        VT.Add("_D_", Parseur.MyVariable.TypeDeVariable.Numeric, "0.0", "Distance")
        Dim lg = IA.TableSELRAZO.RecupLigneTexte(1)
        ReDim Preserve lg(lg.Length)
        lg(lg.Length - 1) = 1
        VT.SetValues(lg)
        Dim Syntx As String = Synt.Text
        Dim P As New Parseur.ClasseParseur
        If Syntx <> "" Then
            P.PasseVariables(VT, IA.TableSELRAZO.EncodeIN)
            P.Phrase = Syntx
            Dim MVV As New Data.Formes.Variables.MyVariablesValeurs(P.mVarsArrayUsed)
            If MVV.ShowDialog = DialogResult.OK Then
                ' Copies the edited values by name into VT, then hands VT's values to the parser
                ' before computing.
                For j As Integer = 0 To P.mVarsArrayUsed.Count - 1
                    VT.Variable(P.mVarsArrayUsed(j).Nom).Valeur = P.mVarsArrayUsed(j).Valeur
                Next
                P.PasseVariablesValues(VT)
                P.Calcule()
                If IsNumeric(P.Resultat) Then
                    Numerateur.Text = P.Resultat.ToString
                Else
                    Numerateur.Text = "NaN"
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same test for the weight formula, with the result shown in Denominateur; an empty formula
    ''' does nothing.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If Not IsValide() Then Exit Sub
        Dim V As Parseur.MyVariables = IA.TableSELRAZO.VariablesAttributs
        Dim VT As Parseur.MyVariables = IA.TableSELRAZO.VariablesAttributs
        VT.Add("_D_", Parseur.MyVariable.TypeDeVariable.Numeric, "0.0", "Distance")
        Dim lg = IA.TableSELRAZO.RecupLigneTexte(1)
        ReDim Preserve lg(lg.Length)
        lg(lg.Length - 1) = 1
        VT.SetValues(lg)
        Dim Syntx As String = SyntPoids.Text
        Dim P As New Parseur.ClasseParseur
        If Syntx <> "" Then
            P.PasseVariables(VT, IA.TableSELRAZO.EncodeIN)
            P.Phrase = Syntx
            Dim MVV As New Data.Formes.Variables.MyVariablesValeurs(P.mVarsArrayUsed)
            If MVV.ShowDialog = DialogResult.OK Then
                For j As Integer = 0 To P.mVarsArrayUsed.Count - 1
                    VT.Variable(P.mVarsArrayUsed(j).Nom).Valeur = P.mVarsArrayUsed(j).Valeur
                Next
                P.PasseVariablesValues(VT)
                P.Calcule()
                If IsNumeric(P.Resultat) Then
                    Denominateur.Text = P.Resultat.ToString
                Else
                    Denominateur.Text = "NaN"
                End If
            End If
        End If
    End Sub
End Class
End Namespace
