' A tool window that lets the user pick a variable of the factory's table and drives the factory's
' analysis of it: discrete or continuous mode, sort order, schema type, colour scheme, class
' bounds and label field. Load fills the sort and variable lists, sets control visibility from the
' variable type and schema type, then fills the scheme, bounds and label lists. Most handlers
' either call SetvariableAnalyse, which sets the value type, rebuilds values or categories and
' raises ChangeValeur, or change the legends and call Redraw. The Lock flag starts True and is
' cleared at the end of Load, so handlers that test it ignore events fired while controls are set
' from code.
Imports Selrazo.Windows.Forms
Imports System.Windows.Forms
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Symbologie
Imports Selrazo.Carte.Legendes
Imports Selrazo.Config
Imports Selrazo.Data
Imports Selrazo.Parseur
Imports Selrazo.Parseur.Formes
Imports Selrazo.Carte.Formes.Suggestion
Imports System.Drawing
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Schemas
Namespace Formes.Discretisation
Public Class MMTChangeValeur
    Inherits MyToolBoxStyle
    ''' <summary>
    ''' While True, handlers that test it return at once; besides Load, it is raised around the
    ''' refills of the scheme and bounds lists.
    ''' </summary>
    Private Lock As Boolean = True
    ''' <summary>
    ''' Variable currently chosen: set in Load from the factory's ValeurIndex and by the list's
    ''' Selected and CheckChanged events; SetvariableAnalyse and SetValeursDistinctes do nothing
    ''' while it is Nothing.
    ''' </summary>
    Private mVar As MyVariable
    Dim mCC As CartesControl
    Dim mIA As MyCoucheFactory
    ''' <summary>
    ''' Raised with the variable name after the analysis is rebuilt, or with an empty string after a
    ''' variable is unchecked and the values are cleared.
    ''' </summary>
    Public Event ChangeValeur(ByVal NomVar As String)
    ''' <summary>
    ''' IA may be Nothing; Load then leaves the controls as designed and closing gives Cancel.
    ''' </summary>
    Public Sub New(ByVal CC As CartesControl, ByVal IA As MyCoucheFactory)
        MyBase.New()
        InitializeComponent()
        mIA = IA
        mCC = CC
    End Sub
    ''' <summary>
    ''' Chargement de la forme
    ''' </summary>
    Private Sub MMTChangeValeur_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The sort list holds the TypeDeTri member names, so Tri_SelectedIndexChanged can turn the
        ' chosen text back into the enum with Enum.Parse.
        Tri.Items.Clear()
        For Each cname As String In [Enum].GetNames(GetType(MyLegends.TypeDeTri))
            Tri.Items.Add(cname)
        Next

        If Not mIA Is Nothing Then
            If Not mIA.TableSELRAZO Is Nothing Then
                Me.MyListe.Open(mIA.TableSELRAZO.mVariables)
                ' The variable at the factory's ValeurIndex becomes the initial selection.
                Dim vvar As MyVariable = mIA.TableSELRAZO.mVariables.Item(mIA.ValeurIndex)
                If Not vvar Is Nothing Then
                    mVar = vvar
                    Me.MyListe.SetSelectedVariable(vvar)
                    ' The sort and custom-text buttons are shown only for type C variables; the
                    ' sort list is shown whenever a variable was found and hidden when none was.
                    If vvar.mType = MyVariable.TypeDeVariable.C Then
                        Me.Button1.Visible = True
                        Me.Button2.Visible = True
                        Me.Tri.Visible = True
                        Me.LabelTri.Visible = True
                    Else
                        Me.Button1.Visible = False
                        Me.Button2.Visible = False
                        Me.Tri.Visible = True
                        Me.LabelTri.Visible = True
                    End If
                Else
                    Me.Button1.Visible = False
                    Me.Button2.Visible = False
                    Me.Tri.Visible = False
                    Me.LabelTri.Visible = False
                End If
            End If

            ' IsCouleur is hidden then shown again, so all three schema radio buttons end visible;
            ' the label list is shown below only for the two label schema types.
            Me.IsCouleur.Visible = False
            Me.IsFondEtiquette.Visible = True
            Me.IsTexteEtiquette.Visible = True
            Me.IsCouleur.Visible = True
            Me.ListeEtiquettes.Visible = False
            Me.LabelEtiquettes.Visible = False
            ' Setting Checked here fires RadioButton2_CheckedChanged, but Lock is still True, so
            ' the factory is not changed.
            Select Case mIA.TypeDeSchema
                Case Base.Divers.TypeDeSchemaEnum.Couleurs
                    Me.IsCouleur.Checked = True
                Case Base.Divers.TypeDeSchemaEnum.FondEtiquettes
                    Me.IsFondEtiquette.Checked = True
                    Me.ListeEtiquettes.Visible = True
                    Me.LabelEtiquettes.Visible = True
                Case Base.Divers.TypeDeSchemaEnum.TexteEtiquettes
                    Me.IsTexteEtiquette.Checked = True
                    Me.ListeEtiquettes.Visible = True
                    Me.LabelEtiquettes.Visible = True
            End Select

            ' These refills run while Lock is still True, so the lists' SelectedIndexChanged
            ' handlers return early.
            Me.InitListeEtiquettes()
            Me.InitListeSchemas()
            Me.InitListeBornes()
        End If
        ' From here on, control events drive the factory.
        Lock = False
    End Sub
#Region "Menu principal"
    ''' <summary>
    ''' The result is OK whenever a factory was given and Cancel otherwise; no other state is
    ''' checked.
    ''' </summary>
    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        'si tout c'est bien passé
        If mIA Is Nothing Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If

    End Sub

    ''' <summary>
    ''' Selecting only records the variable; the analysis is rebuilt only when a variable is
    ''' checked.
    ''' </summary>
    Private Sub MyListe_Selected(ByVal Sender As Selrazo.Parseur.Formes.MyVariableCheckCtrl) Handles MyListe.Selected
        If mIA Is Nothing Then Exit Sub
        mVar = Sender.mVar
    End Sub
    ''' <summary>
    ''' Checking a variable rebuilds the analysis with it; unchecking clears the factory's values
    ''' with True, hides the sort controls and raises ChangeValeur with an empty name.
    ''' </summary>
    Private Sub MyListe_CheckChanged(ByVal Sender As Selrazo.Parseur.Formes.MyVariableCheckCtrl) Handles MyListe.CheckChanged
        If Lock Then Exit Sub
        If mIA Is Nothing Then Exit Sub
        If Sender.Checked Then
            mVar = Sender.mVar
            SetvariableAnalyse()
        Else
            mIA.ClearValeurs(True)
            Me.Button1.Visible = False
            Me.Button2.Visible = False
            Me.Tri.Visible = False
            Me.LabelTri.Visible = False
            RaiseEvent ChangeValeur("")
        End If
    End Sub
    ''' <summary>
    ''' Switching between discrete and continuous rebuilds the analysis for the current variable.
    ''' </summary>
    Private Sub IsDiscrete_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsDiscrete.CheckedChanged
        If mIA Is Nothing Then Exit Sub
        SetvariableAnalyse()
    End Sub
    Private Sub Tri_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tri.SelectedIndexChanged
        If mIA Is Nothing Then Exit Sub
        Dim Tri As MyLegends.TypeDeTri
        ' If the text is not a member name, for example empty when nothing is chosen, Parse throws
        ' and the sort falls back to Aucun.
        Try
            Tri = [Enum].Parse(GetType(MyLegends.TypeDeTri), Me.Tri.Text)
        Catch ex As Exception
            Tri = MyLegends.TypeDeTri.Aucun
        End Try
        mIA.Intervals.mLegends.Tri = Tri
        Me.Redraw()

    End Sub
    ''' <summary>
    ''' Applies the factory's legend sort, then redraws.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If mIA Is Nothing Then Exit Sub
        mIA.Intervals.mLegends.SetTri()
        Me.Redraw()
    End Sub
    ''' <summary>
    ''' Applies custom legend texts, then redraws.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If mIA Is Nothing Then Exit Sub
        mIA.Intervals.mLegends.SetTextePerso()
        Me.Redraw()
    End Sub
    ''' <summary>
    ''' Opens the distinct-values dialog for the current variable.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If mIA Is Nothing Then Exit Sub
        SetValeursDistinctes()
    End Sub
#End Region

    ''' <summary>
    ''' Redessine la légende s'il y en a une et les couches
    ''' </summary>
    Private Sub Redraw()
        ' Order matters: the factory redraws its layer first, then the map rebuilds its final
        ' bitmap from it, then invalidating panel P repaints the screen.
        If mIA Is Nothing Then Exit Sub
        mIA.ReDrawIA()
        mCC.mCarte.RedrawBMPFinal()
        mCC.P.Invalidate()
    End Sub
   
    Private Sub SetValeursDistinctes()
        If mIA Is Nothing Then Exit Sub
        If mVar Is Nothing Then Exit Sub
        ' The variable is looked up by name among the table's attribute variables; the dialog
        ' opens only if at least one distinct value is found, and it is disposed once the modal
        ' dialog closes.
        Dim mMD As New MyDistinctValues(mIA.TableSELRAZO, mIA.TableSELRAZO.VariablesAttributs.Variable(mVar.Nom))
        If mMD.NValues > 0 Then
            Dim VDf As New ValeursDistinct(mIA.TableSELRAZO.VariablesAttributs.Variable(mVar.Nom), mMD.TableauDonnees)
            VDf.ShowDialog()
            VDf.Dispose()
        End If

    End Sub
    ''' <summary>
    ''' Central rebuild: numeric variables get Numerique and show the two legend buttons only in
    ''' discrete mode; other types get Categorielle and always show them. Example: a numeric
    ''' variable with IsDiscrete unchecked gives Numerique, hidden buttons and SetValeurVar;
    ''' checking IsDiscrete gives shown buttons and SetCategorieVar.
    ''' </summary>
    Private Sub SetvariableAnalyse()
        If mIA Is Nothing Then Exit Sub
        If mVar Is Nothing Then Exit Sub
        If MyVariable.IsTypeNumeric(mVar.mType) Then
            mIA.ValueType = Fonctions.TypeValeur.Numerique
            If IsDiscrete.Checked Then
                Me.Button1.Visible = True
                Me.Button2.Visible = True
            Else
                Me.Button1.Visible = False
                Me.Button2.Visible = False
            End If
            IsDiscrete.Visible = True
        Else
            mIA.ValueType = Fonctions.TypeValeur.Categorielle
            Me.Button1.Visible = True
            Me.Button2.Visible = True
            IsDiscrete.Visible = True
        End If
        If mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.FondEtiquettes _
            Or mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.TexteEtiquettes Then
            ' For the two label schema types, the label field is read from the list before the
            ' values are rebuilt.
            mIA.EtiquetteInterval = Me.ListeEtiquettes.SelectedItem
        End If
        Me.Tri.Visible = True
        Me.LabelTri.Visible = True
        ' ClearValeurs gets False here, while unchecking a variable passes True.
        If Me.IsDiscrete.Checked Then
            mIA.ClearValeurs(False)
            mIA.SetCategorieVar(mVar.Nom, True, True)
            RaiseEvent ChangeValeur(mVar.Nom)
        Else
            mIA.ClearValeurs(False)
            mIA.SetValeurVar(mVar.Nom, True, True)
            RaiseEvent ChangeValeur(mVar.Nom)
        End If


    End Sub

    ''' <summary>
    ''' Opens the colour scheme editor modally with the map control, then refills the scheme list
    ''' under Lock so SchCoul's handler does not reapply a scheme.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If mIA Is Nothing Then Exit Sub
        Dim f As New SchemaCouleurs(mCC)
        f.ShowDialog()
        f.Close()
        f.Dispose()
        Lock = True
        Me.InitListeSchemas()
        Lock = False
    End Sub

    ''' <summary>
    ''' Recomputes the classes, then refills the bounds list under Lock so SchBornes' handler does
    ''' not recompute them again.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        mIA.SetClasseQuartile()
        Lock = True
        Me.InitListeBornes()
        Lock = False

    End Sub

    Private Sub SchBornes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchBornes.SelectedIndexChanged

        If mIA Is Nothing Then Exit Sub

        If Lock Then Exit Sub
        ' Only a name known to the MyBornes singleton is taken; it is stored on the intervals even
        ' with no variable chosen, and the classes are rebuilt and the scheme reapplied only for a
        ' numeric variable in continuous mode.
        If MyBornes.Instance.ContainsKey(SchBornes.Text) Then
            mIA.Intervals.mBornes = SchBornes.Text
            If mVar Is Nothing Then Exit Sub
            If MyVariable.IsTypeNumeric(mVar.mType) And Not IsDiscrete.Checked Then
                mIA.CreeClasseQuartilesSansRedraw(mIA.Intervals.mBornes)
                mIA.OuvreSchemaCouleur(mIA.SchemaDeCouleurs, True, IsInvCol.Checked)
            End If
        End If
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged

        If mIA Is Nothing Then Exit Sub

        If Lock Then Exit Sub
        ' Stores the scheme name, then reopens it, reversed when IsInvCol is checked.
        mIA.SchemaDeCouleurs = SchCoul.Text
        mIA.OuvreSchemaCouleur(mIA.SchemaDeCouleurs, True, IsInvCol.Checked)
    End Sub
    ''' <summary>
    ''' The schema type comes from the button's caption, not its name; a caption other than the
    ''' three upper-case strings keeps the type but still reapplies the classes and scheme.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsCouleur.CheckedChanged, IsFondEtiquette.CheckedChanged, IsTexteEtiquette.CheckedChanged
        If Lock Then Exit Sub
        If mIA Is Nothing Then Exit Sub

        Dim rd As RadioButton = sender
        ' Unchecking a button also raises the event; only the newly checked one acts, so the work
        ' runs once per switch.
        If rd.Checked Then
            Me.ListeEtiquettes.Visible = False
            Me.LabelEtiquettes.Visible = False
            Select Case rd.Name.ToUpper
                Case "ISCOULEUR", "ISFONDETIQUETTE", "ISTEXTEETIQUETTE"
                    Select Case rd.Text.ToUpper
                        Case "COULEURS"
                            mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.Couleurs
                        Case "FOND ETIQUETTES"
                            mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.FondEtiquettes
                            Me.ListeEtiquettes.Visible = True
                            Me.LabelEtiquettes.Visible = True
                        Case "TEXTE ETIQUETTES"
                            mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.TexteEtiquettes
                            Me.ListeEtiquettes.Visible = True
                            Me.LabelEtiquettes.Visible = True
                    End Select

                    'Raz Couleurs classe
                    If mIA.Intervals.Count > 0 Then
                        If mIA.ValueType = Fonctions.TypeValeur.Numerique Then
                            mIA.AppliquerIntervallesSansRedraw()
                        ElseIf mIA.ValueType = Fonctions.TypeValeur.Categorielle Then
                            mIA.AppliquerCategoriesSansRedraw()
                        End If
                    End If
                    mIA.OuvreSchemaCouleur(mIA.SchemaDeCouleurs, True, IsInvCol.Checked)
                Case "ISPUCE"
                    mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.Puces
                    'Raz Couleurs classe
                    If mIA.Intervals.Count > 0 Then
                        If mIA.ValueType = Fonctions.TypeValeur.Numerique Then
                            mIA.AppliquerIntervallesSansRedraw()
                        ElseIf mIA.ValueType = Fonctions.TypeValeur.Categorielle Then
                            mIA.AppliquerCategoriesSansRedraw()
                        End If
                    End If
                    mIA.OuvreSchemaPuce(mIA.SchemaDePuces, True, IsInvCol.Checked)
                Case "ISBORDURE"
                    mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.Bordures
                    'Raz Couleurs classe
                    If mIA.Intervals.Count > 0 Then
                        If mIA.ValueType = Fonctions.TypeValeur.Numerique Then
                            mIA.AppliquerIntervallesSansRedraw()
                        ElseIf mIA.ValueType = Fonctions.TypeValeur.Categorielle Then
                            mIA.AppliquerCategoriesSansRedraw()
                        End If
                    End If
                    mIA.OuvreSchemaBordure(mIA.SchemaDeBordures, True, IsInvCol.Checked)
                Case "ISFLECHE"
                    mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.Fleches
                    'Raz Couleurs classe
                    If mIA.Intervals.Count > 0 Then
                        If mIA.ValueType = Fonctions.TypeValeur.Numerique Then
                            mIA.AppliquerIntervallesSansRedraw()
                        ElseIf mIA.ValueType = Fonctions.TypeValeur.Categorielle Then
                            mIA.AppliquerCategoriesSansRedraw()
                        End If
                    End If
                    mIA.OuvreSchemaFleche(mIA.SchemaDeFleches, True, IsInvCol.Checked)
            End Select
            ' The scheme list is refilled under Lock so its handler does not reapply the scheme.
            Lock = True
            Me.InitListeSchemas()
            Lock = False
        End If
    End Sub

    Sub InitListeSchemas()

        ' Names and images come from the MySchemaCouleurs singleton, and the factory's current
        ' scheme is preselected; every caller reaches this only with a factory set.
        Dim liste As List(Of String) = MySchemaCouleurs.Instance.ToStrings
        Dim images As List(Of Bitmap) = MySchemaCouleurs.Instance.Images
        Dim Txt As String = mIA.SchemaDeCouleurs
        SchCoul.Initialize(liste, images, Txt)
    End Sub
    Sub InitListeBornes()
        ' Defaut is preselected when the factory has no intervals.
        Dim Txt As String = "Defaut"
        Dim liste As List(Of String) = MyBornes.Instance.ToStrings()
        Dim images As List(Of Bitmap) = MyBornes.Instance.Images()

        If Not mIA.Intervals Is Nothing Then
            Txt = mIA.Intervals.mBornes
        End If

        SchBornes.Initialize(liste, images, Txt)

    End Sub
    ''' <summary>
    ''' Separate flag, raised only while the label list is filled.
    ''' </summary>
    Dim IsLock As Boolean = False
    Sub InitListeEtiquettes()
        If mIA Is Nothing Then Exit Sub
        IsLock = True
        Dim list As List(Of String) = mIA.ListeEtiquettes
        ' Each call appends the factory's label names; only Load calls it.
        For t = 0 To list.Count - 1
            Me.ListeEtiquettes.Items.Add(list(t))
        Next
        ' The current label field is shown only if it is among the names.
        If list.Contains(mIA.EtiquetteInterval) Then
            Me.ListeEtiquettes.Text = mIA.EtiquetteInterval
        End If

        IsLock = False
    End Sub

    Private Sub ListeEtiquettes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeEtiquettes.SelectedIndexChanged
        ' For the label schema types, the analysis on the old field is cleared before the new
        ' field is stored, since ClearAnalyseEtiquettes receives the previous name; the analysis
        ' is then rebuilt.
        If Lock Or IsLock Then Exit Sub
        If mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.FondEtiquettes _
            Or mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.TexteEtiquettes Then
            mIA.ClearAnalyseEtiquettes(mIA.EtiquetteInterval, False)
            mIA.EtiquetteInterval = Me.ListeEtiquettes.SelectedItem
            SetvariableAnalyse()
        End If

    End Sub
End Class
End Namespace
