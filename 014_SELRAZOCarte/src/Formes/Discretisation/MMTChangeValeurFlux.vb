' Dialog that lets a user pick the variable and the rendering options of a flow layer on a map,
' and pushes each choice straight into the layer factory it was built with. Load copies the
' factory's current state into the controls while the Lock flag is still set, so the handlers for
' those controls ignore the fill and only act once Lock is cleared at the end of Load. Most
' choices end in SetvariableAnalyse, which sets the value type, schema label and analysis type on
' the factory, rebuilds values or categories for the chosen variable, and raises ChangeValeur with
' its name. Sort, bounds and schema choices call narrower factory methods, and Redraw refreshes
' the layer, the map bitmap and its panel in that order.
Imports Selrazo.Carte.Base
Imports SELRAZO.Config
Imports Selrazo.Windows.Forms
Imports Selrazo.Carte.Legendes
Imports Selrazo.Parseur.Formes
Imports Selrazo.Parseur
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Formes.Image
Imports System.Drawing.Drawing2D
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Carte.Couches

Namespace Formes.Discretisation
Public Class MMTChangeValeurFlux
    ''' <summary>
    ''' Starts True so that events fired while the designer builds the form and while Load fills it
    ''' are ignored. Handlers that rebuild lists set it around the rebuild for the same reason.
    ''' </summary>
    Private Lock As Boolean = True
    ''' <summary>
    ''' Separate guard used only by the labels list, set while InitListeEtiquettes fills and
    ''' preselects it.
    ''' </summary>
    Private IsLock As Boolean = False

    ''' <summary>
    ''' Raised with the name of the variable just analysed, or with an empty string after the
    ''' variable is unchecked and the factory values are cleared.
    ''' </summary>
    Public Event ChangeValeur(ByVal NomVar As String)

    ''' <summary>
    ''' Both references are kept for the life of the dialog. A Nothing factory turns most handlers
    ''' into no-ops and makes Fermer return Cancel.
    ''' </summary>
    Public Sub New(ByVal CC As CartesControl, ByVal IA As Selrazo.Carte.Couches.MyCoucheFactory)
        MyBase.New()

        'Cet appel est requis par le concepteur.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mIA = IA
        mCC = CC

    End Sub

    ''' <summary>
    ''' Fills the controls from the factory: sort names come from the TypeDeTri enumeration, the
    ''' variable list comes from the factory table, and the preselected variable is the one at
    ''' ValeurIndex. The sort controls stay visible for any found variable, and the two extra
    ''' buttons only for a Numeric one. Buttons and sort controls are all hidden when no variable is
    ''' found at that index. The width and type fields are read whether or not a table exists.
    ''' </summary>
    Private Sub MMTChangeValeur_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim s As String

        Tri.Items.Clear()
        For Each s In [Enum].GetNames(GetType(MyLegends.TypeDeTri))
            Tri.Items.Add(s)
        Next
        If mIA IsNot Nothing Then
            If mIA.TableSELRAZO IsNot Nothing Then
                MyListe.Open(mIA.TableSELRAZO.mVariables)
                Dim Var As MyVariable = mIA.TableSELRAZO.mVariables.Item(mIA.ValeurIndex)
                If Var IsNot Nothing Then
                    mVar = Var
                    MyListe.SetSelectedVariable(Var)
                    If Var.mType = MyVariable.TypeDeVariable.Numeric Then
                        Button1.Visible = True
                        Button2.Visible = True
                        Tri.Visible = True
                        LabelTri.Visible = True
                    Else
                        Button1.Visible = False
                        Button2.Visible = False
                        Tri.Visible = True
                        LabelTri.Visible = True
                    End If
                Else
                    Button1.Visible = False
                    Button2.Visible = False
                    Tri.Visible = False
                    LabelTri.Visible = False
                End If
            End If

            EpMax.Value = mIA.MaxWidthObjects
            EpMin.Value = mIA.MinWidthObjects

            ' If TypeAnalyse matches none of the three cases, no radio is set here, and
            ' SetvariableAnalyse then keeps the factory's current TypeAnalyse.
            Select Case mIA.TypeAnalyse
                Case MyCoucheFactory.TypeAnalyseEnum.Discret_et_Proportionnelle
                    Me.Discret_Proportion.Checked = True
                Case MyCoucheFactory.TypeAnalyseEnum.Discretisation
                    Me.Discretisation.Checked = True
                Case MyCoucheFactory.TypeAnalyseEnum.Proportionnelle
                    TailleProportionnelle.Checked = True
            End Select

            Me.IsFondEtiquette.Visible = True
            Me.IsTexteEtiquette.Visible = True
            Me.IsFleche.Visible = True
            Select Case Me.mIA.TypeParent
                Case Fonctions.TypeDeParent.Flux
                    Me.IsFleche.Visible = True
            End Select

            ' The labels list is hidden by default and shown only for the two label schema types.
            Me.ListeEtiquettes.Visible = False
            Me.LabelEtiquettes.Visible = False

            Select Case Me.mIA.TypeDeSchema
                Case Base.Divers.TypeDeSchemaEnum.FondEtiquettes
                    Me.IsFondEtiquette.Checked = True
                    Me.ListeEtiquettes.Visible = True
                    Me.LabelEtiquettes.Visible = True
                Case Base.Divers.TypeDeSchemaEnum.TexteEtiquettes
                    Me.IsTexteEtiquette.Checked = True
                    Me.ListeEtiquettes.Visible = True
                    Me.LabelEtiquettes.Visible = True
                Case Base.Divers.TypeDeSchemaEnum.Fleches
                    Me.IsFleche.Checked = True
            End Select

            ' The lists are filled before Lock is cleared, so their preselections are ignored by
            ' the handlers that check Lock. The labels list relies on IsLock instead.
            InitListeEtiquettes()
            InitListeSchemas()

            InitListeFleches(mIA.Fleche.Nom)
            InitListeBornes()

        End If
        ' From here on, the handlers act on user changes.
        Lock = False
    End Sub
    ''' <summary>
    ''' Setting DialogResult on a modally shown form closes it. The result tells the caller whether
    ''' there was a factory to work on.
    ''' </summary>
    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        If mIA Is Nothing Then
            DialogResult = System.Windows.Forms.DialogResult.Cancel
        Else
            DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private mVar As Selrazo.Parseur.MyVariable

    ''' <summary>
    ''' Only records the variable. Unlike CheckChanged, it does not re-run the analysis.
    ''' </summary>
    Private Sub MyListe_Selected(ByVal Sender As Selrazo.Parseur.Formes.MyVariableCheckCtrl) Handles MyListe.Selected
        If mIA Is Nothing Then Exit Sub
        If Sender.Checked Then
            mVar = Sender.mVar
        End If
    End Sub
    ''' <summary>
    ''' Checking a variable re-runs the full analysis for it. Unchecking clears the factory values,
    ''' hides the sort and button controls and forgets the variable, so later handlers that need
    ''' mVar exit early.
    ''' </summary>
    Private Sub MyListe_CheckChanged(ByVal Sender As Selrazo.Parseur.Formes.MyVariableCheckCtrl) Handles MyListe.CheckChanged
        If Lock Then Exit Sub
        If mIA Is Nothing Then Exit Sub
        If Sender.Checked Then
            mVar = Sender.mVar
            SetvariableAnalyse()
        Else
            mIA.ClearValeurs(True)
            Button1.Visible = False
            Button2.Visible = False
            Tri.Visible = False
            LabelTri.Visible = False
            mVar = Nothing
            RaiseEvent ChangeValeur("")
        End If
    End Sub

    ''' <summary>
    ''' SetFlecheSimple reports whether the arrow changed, and only then does the rest run. The
    ''' arrow list is rebuilt under Lock so that its reselection does not replace the factory arrow
    ''' with a catalog clone. Properties and analysis are then reapplied.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        If mIA Is Nothing Then Exit Sub
        Dim F As MyFleche = mIA.Fleche
        If F.SetFlecheSimple() Then
            Lock = True
            InitListeFleches(F.Nom)
            Lock = False
            mIA.ChangeProprietesItems()
            SetvariableAnalyse()
        End If
    End Sub

    ''' <summary>
    ''' Shared by both spinners, so each change writes both width bounds to the factory.
    ''' </summary>
    Private Sub EpMax_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EpMax.ValueChanged, EpMin.ValueChanged
        If Lock Then Exit Sub
        If mIA Is Nothing Then Exit Sub
        mIA.MaxWidthObjects = EpMax.Value
        mIA.MinWidthObjects = EpMin.Value
    End Sub

    ''' <summary>
    ''' Only names present in the arrow catalog are accepted. The factory receives the Clone result
    ''' of the catalog entry, not the entry itself.
    ''' </summary>
    Private Sub SchFleches_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchFleches.SelectedIndexChanged
        If Lock Then Exit Sub
        If MyFleches.Instance.ContainsKey(SchFleches.Text) Then
            mIA.Fleche = DirectCast(MyFleches.Instance.Item(SchFleches.Text).Clone, MyFleche)
            mIA.ChangeProprietesItems()
            SetvariableAnalyse()
        End If

    End Sub

    ''' <summary>
    ''' Shared by the three analysis type radios. SetvariableAnalyse reads which one is checked.
    ''' </summary>
    Private Sub Discretisation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Discretisation.CheckedChanged, TailleProportionnelle.CheckedChanged, Discret_Proportion.CheckedChanged
        If mIA Is Nothing Then Exit Sub

        SetvariableAnalyse()

    End Sub

    Private Sub IsDiscrete_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsDiscrete.CheckedChanged
        If mIA Is Nothing Then Exit Sub

        SetvariableAnalyse()
    End Sub

    ''' <summary>
    ''' Enum.Parse throws on text that is not a TypeDeTri name, for example an empty selection. That
    ''' case falls back to Aucun before the sort is stored on the legends and redrawn.
    ''' </summary>
    Private Sub Tri_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tri.SelectedIndexChanged
        If mIA Is Nothing Then Exit Sub

        Dim ATri As MyLegends.TypeDeTri
        Try

            ATri = [Enum].Parse(GetType(MyLegends.TypeDeTri), Tri.Text)
        Catch ex As Exception
            ATri = MyLegends.TypeDeTri.Aucun
        End Try

        mIA.Intervals.mLegends.Tri = ATri

        Redraw()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If mIA Is Nothing Then Exit Sub

        mIA.Intervals.mLegends.SetTri()
        Redraw()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If mIA Is Nothing Then Exit Sub

        mIA.Intervals.mLegends.SetTextePerso()
        Redraw()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If mIA Is Nothing Then Exit Sub
        SetValeursDistinctes()
    End Sub

    ''' <summary>
    ''' Order matters: the layer is redrawn first, then the map's final bitmap is rebuilt, then the
    ''' panel is invalidated so the next paint shows that bitmap.
    ''' </summary>
    Private Sub Redraw()
        If mIA Is Nothing Then Exit Sub
        mIA.ReDrawIA()
        mCC.mCarte.RedrawBMPFinal()
        mCC.P.Invalidate()

    End Sub
    ''' <summary>
    ''' Collects the distinct values of the selected variable from the factory table. It shows them
    ''' in a modal dialog only when there is at least one, so nothing opens when there is no
    ''' variable or no value.
    ''' </summary>
    Private Sub SetValeursDistinctes()
        If mIA Is Nothing Then Exit Sub
        If mVar Is Nothing Then Exit Sub
        Dim dis As New Selrazo.Data.MyDistinctValues(mIA.TableSELRAZO, mIA.TableSELRAZO.VariablesAttributs.Variable(mVar.Nom))

        If dis.NValues > 0 Then
            Dim vals As New Selrazo.Data.ValeursDistinct(mIA.TableSELRAZO.VariablesAttributs.Variable(mVar.Nom), dis.TableauDonnees)
            vals.ShowDialog()
            vals.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Central step behind most handlers. It does nothing while Lock is set or when the factory or
    ''' the variable is missing.
    ''' </summary>
    Private Sub SetvariableAnalyse()
        If Lock Then Exit Sub
        If mIA Is Nothing Then Exit Sub
        If mVar Is Nothing Then Exit Sub

        ' Numeric variables get the two legend buttons only in discrete mode. Categorical ones
        ' always get them.
        If MyVariable.IsTypeNumeric(mVar.mType) Then
            mIA.ValueType = Fonctions.TypeValeur.Numerique
            If IsDiscrete.Checked Then
                Button1.Visible = True
                Button2.Visible = True
            Else
                Button1.Visible = False
                Button2.Visible = False
            End If
            IsDiscrete.Visible = True

        Else
            mIA.ValueType = Fonctions.TypeValeur.Categorielle
            Button1.Visible = True
            Button2.Visible = True
            IsDiscrete.Visible = True
        End If
        ' For label schemas, the label name comes from the current list selection, which is
        ' Nothing when no item is selected.
        If mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.FondEtiquettes Or mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.TexteEtiquettes Then
            mIA.EtiquetteInterval = CStr(ListeEtiquettes.SelectedItem)
        End If
        Tri.Visible = True
        LabelTri.Visible = True
        ' If no analysis radio is checked, the previous TypeAnalyse is kept.
        If Me.Discretisation.Checked Then
            mIA.TypeAnalyse = MyCoucheFactory.TypeAnalyseEnum.Discretisation
        ElseIf TailleProportionnelle.Checked Then
            mIA.TypeAnalyse = MyCoucheFactory.TypeAnalyseEnum.Proportionnelle
        ElseIf Discret_Proportion.Checked Then
            mIA.TypeAnalyse = MyCoucheFactory.TypeAnalyseEnum.Discret_et_Proportionnelle
        End If
        ' Properties are pushed before values are rebuilt. The branch below depends only on
        ' IsDiscrete, not on the variable type. Checked builds categories and unchecked builds
        ' values, each after clearing the previous ones with ClearValeurs(False).
        mIA.ChangeProprietesItems()
        If IsDiscrete.Checked Then

            mIA.ClearValeurs(False)
            mIA.SetCategorieVar(mVar.Nom, True, True)
            RaiseEvent ChangeValeur(mVar.Nom)
        Else

            mIA.ClearValeurs(False)
            mIA.SetValeurVar(mVar.Nom, True, True)
            RaiseEvent ChangeValeur(mVar.Nom)
        End If

    End Sub

    Private mCC As CartesControl
    Private mIA As Selrazo.Carte.Couches.MyCoucheFactory

#Region "Courbe de flux"


    ''' <summary>
    ''' Recomputes the quartile classes, then reloads the bounds list under Lock so its reselection
    ''' does not trigger SchBornes_SelectedIndexChanged.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If mIA Is Nothing Then Exit Sub

        mIA.SetClasseQuartile()
        Lock = True
        InitListeBornes()
        Lock = False

    End Sub

    ''' <summary>
    ''' Preselects the factory's current bounds name, or "Defaut" while the factory has no intervals
    ''' object. Callers reach it only when a factory is present.
    ''' </summary>
    Sub InitListeBornes()

        Dim Defaut As String = "Defaut"

        Dim keys As List(Of String) = MyBornes.Instance.ToStrings
        Dim images As List(Of Bitmap) = MyBornes.Instance.Images

        If mIA.Intervals IsNot Nothing Then
            Defaut = mIA.Intervals.mBornes
        End If

        Me.SchBornes.Initialize(keys, images, Defaut)

    End Sub

    ''' <summary>
    ''' The chosen bounds name is stored even when no variable is selected. Classes are recomputed
    ''' only for a numeric variable in non-discrete mode. The matching colour or arrow schema is
    ''' then reopened so it applies to the new classes, following the inverted colours box.
    ''' </summary>
    Private Sub SchBornes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchBornes.SelectedIndexChanged
        If mIA Is Nothing Then Exit Sub
        If Lock Then Exit Sub
        If MyBornes.Instance.ContainsKey(SchBornes.Text) Then
            mIA.Intervals.mBornes = SchBornes.Text
            If mVar Is Nothing Then Exit Sub
            If MyVariable.IsTypeNumeric(mVar.mType) And Not (Me.IsDiscrete.Checked) Then

                mIA.CreeClasseQuartilesSansRedraw(mIA.Intervals.mBornes)
                If mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.FondEtiquettes Or mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.TexteEtiquettes Then
                    mIA.OuvreSchemaCouleur(mIA.SchemaDeCouleurs, True, IsInvCol.Checked)
                Else
                    mIA.OuvreSchemaFleche(mIA.SchemaDeFleches, True, IsInvCol.Checked)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the colour or arrow schema editor that matches the schema type. Afterwards it reloads
    ''' the schema list under Lock, so entries added or changed in the editor appear without the
    ''' reload being taken as a choice.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If mIA Is Nothing Then Exit Sub
        Select Case mIA.TypeDeSchema
            Case Base.Divers.TypeDeSchemaEnum.FondEtiquettes, Base.Divers.TypeDeSchemaEnum.TexteEtiquettes
                Dim M As New SchemaCouleurs(mCC)
                M.ShowDialog()
                M.Close()
                M.Dispose()
            Case Base.Divers.TypeDeSchemaEnum.Fleches
                Dim M As New SchemaFleches(mCC)
                M.ShowDialog()
                M.Close()
                M.Dispose()
        End Select
        Lock = True
        InitListeSchemas()
        Lock = False
    End Sub

    ''' <summary>
    ''' SchCoul holds colour schemas for the label types and arrow schemas for the arrow type, so
    ''' the chosen name goes to the matching factory field.
    ''' </summary>
    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        If mIA Is Nothing Then Exit Sub
        If Lock Then Exit Sub
        Select Case mIA.TypeDeSchema
            Case Base.Divers.TypeDeSchemaEnum.FondEtiquettes, Base.Divers.TypeDeSchemaEnum.TexteEtiquettes

                mIA.SchemaDeCouleurs = SchCoul.Text
                mIA.OuvreSchemaCouleur(mIA.SchemaDeCouleurs, True, IsInvCol.Checked)

            Case Base.Divers.TypeDeSchemaEnum.Fleches
                mIA.SchemaDeFleches = SchCoul.Text
                mIA.OuvreSchemaFleche(mIA.SchemaDeFleches, True, IsInvCol.Checked)
        End Select

    End Sub


    ''' <summary>
    ''' Shared by the three schema radios, and only the newly checked one acts. The radio's Name
    ''' picks the branch. For label radios, its Text compared in upper case picks background or text
    ''' labels; any other text leaves TypeDeSchema unchanged and the labels list hidden. Existing
    ''' intervals or categories are reapplied without redraw before the schema opens. The schema
    ''' list is then rebuilt because its catalog depends on the schema type.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsFondEtiquette.CheckedChanged, IsFleche.CheckedChanged, IsTexteEtiquette.CheckedChanged
        If Lock Then Exit Sub
        If mIA Is Nothing Then Exit Sub
        Dim RB As RadioButton = sender
        If RB.Checked Then
            ListeEtiquettes.Visible = False
            LabelEtiquettes.Visible = False
            Select Case RB.Name.ToUpper
                Case "ISFONDETIQUETTE", "ISTEXTEETIQUETTE"
                    Select Case CType(RB.Text, String).ToUpper
                        Case "FOND ETIQUETTES"
                            mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.FondEtiquettes
                            ListeEtiquettes.Visible = True
                            LabelEtiquettes.Visible = True
                        Case "TEXTE ETIQUETTES"
                            mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.TexteEtiquettes
                            ListeEtiquettes.Visible = True
                            LabelEtiquettes.Visible = True

                    End Select
                    If mIA.Intervals.Count > 0 Then
                        If mIA.ValueType = Fonctions.TypeValeur.Numerique Then
                            mIA.AppliquerIntervallesSansRedraw()
                        ElseIf mIA.ValueType = Fonctions.TypeValeur.Categorielle Then
                            mIA.AppliquerCategoriesSansRedraw()
                        End If
                    End If
                    mIA.OuvreSchemaCouleur(mIA.SchemaDeCouleurs, True, IsInvCol.Checked)
                Case "ISFLECHE"
                    mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.Fleches
                    If mIA.Intervals.Count > 0 Then
                        If mIA.ValueType = Fonctions.TypeValeur.Numerique Then
                            mIA.AppliquerIntervallesSansRedraw()
                        ElseIf mIA.ValueType = Fonctions.TypeValeur.Categorielle Then
                            mIA.AppliquerCategoriesSansRedraw()
                        End If
                    End If
                    mIA.OuvreSchemaFleche(mIA.SchemaDeFleches, True, IsInvCol.Checked)
            End Select
            Lock = True
            InitListeSchemas()
            Lock = False
        End If

    End Sub

    ''' <summary>
    ''' Loads colour schemas for the label types and arrow schemas for arrows, preselecting the
    ''' factory's current name. For any other type, the three locals stay Nothing when passed on.
    ''' </summary>
    Sub InitListeSchemas()
        Dim Keys As List(Of String)
        Dim Images As List(Of Bitmap)
        Dim Defaut As String
        Select Case mIA.TypeDeSchema
            Case Base.Divers.TypeDeSchemaEnum.FondEtiquettes, Base.Divers.TypeDeSchemaEnum.TexteEtiquettes
                Keys = MySchemaCouleurs.Instance.ToStrings
                Images = MySchemaCouleurs.Instance.Images
                Defaut = mIA.SchemaDeCouleurs
            Case Base.Divers.TypeDeSchemaEnum.Fleches
                Keys = MySchemaFleches.Instance.ToStrings
                Images = MySchemaFleches.Instance.Images
                Defaut = mIA.SchemaDeFleches
        End Select
        Me.SchCoul.Initialize(Keys, Images, Defaut)

    End Sub
    ''' <summary>
    ''' Reloads the arrow catalog names and images with the given name preselected.
    ''' </summary>
    Sub InitListeFleches(ByVal Defaut As String)

        Dim keys As List(Of String) = MyFleches.Instance.ToStrings
        Dim images As List(Of Bitmap) = MyFleches.Instance.Images

        Me.SchFleches.Initialize(keys, images, Defaut)

    End Sub
    ''' <summary>
    ''' Appends the factory's label names to the list, which is not cleared first. It preselects the
    ''' current label only when that label is among them.
    ''' </summary>
    Sub InitListeEtiquettes()
        If mIA Is Nothing Then Exit Sub
        IsLock = True
        Dim L As List(Of String) = mIA.ListeEtiquettes
        Dim i As Integer
        For i = 0 To L.Count - 1
            ListeEtiquettes.Items.Add(L.Item(i))
        Next
        If L.Contains(mIA.EtiquetteInterval) Then
            ListeEtiquettes.Text = mIA.EtiquetteInterval
        End If
        IsLock = False
    End Sub



    ''' <summary>
    ''' The old label's analysis is cleared before EtiquetteInterval is overwritten, since the clear
    ''' takes the old name. SetvariableAnalyse then rebuilds the analysis with the new label.
    ''' </summary>
    Private Sub ListeEtiquettes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeEtiquettes.SelectedIndexChanged
        If IsLock Then Exit Sub
        If mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.FondEtiquettes Or mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.TexteEtiquettes Then
            mIA.ClearAnalyseEtiquettes(mIA.EtiquetteInterval, False)

            mIA.EtiquetteInterval = CStr(ListeEtiquettes.SelectedItem)
            SetvariableAnalyse()
        End If

    End Sub


#End Region

End Class
End Namespace
