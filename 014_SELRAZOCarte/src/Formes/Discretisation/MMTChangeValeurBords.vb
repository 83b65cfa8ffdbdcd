' A tool-box window for choosing the variable that drives a map layer's analysis and for tuning
' how that analysis is drawn. It covers the analysis kind, the object widths, the schema type
' (label background, label text or borders), the colour or border schema, the class bounds and the
' legend sort. Load copies the state of a MyCoucheFactory into the controls. After that, each
' control handler writes back to the factory, and most of them go through SetvariableAnalyse,
' which rebuilds the layer's values and raises ChangeValeur. The Lock field starts True so that
' events raised while the form is built and loaded do nothing. Load clears Lock at its end, and
' later list refills set it again around the refill.
Imports Selrazo.Parseur
Imports Selrazo.Parseur.Tables
Imports Selrazo.Utilities

Namespace Formes.Discretisation
''' <summary>
''' The window inherits its look from MyToolBoxStyle. It is closed through Fermer, which sets
''' DialogResult.
''' </summary>
Public Class MMTChangeValeurBords
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
#Region " Form initialisation "
    ''' <summary>
    ''' The map control, used by Redraw to rebuild the final bitmap and repaint the panel, and
    ''' passed to the schema editor dialogs.
    ''' </summary>
    Private mCC As CartesControl
    ''' <summary>
    ''' The layer factory that every setting is read from and written to. Most handlers return at
    ''' once when it is Nothing, and Load then leaves the controls as designed.
    ''' </summary>
    Private mIA As Selrazo.Carte.Couches.MyCoucheFactory
    ''' <summary>
    ''' Change valeur
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ChangeValeur(ByVal NomVar As String)
    ''' <summary>
    ''' InitializeComponent runs before the references are stored while Lock is still True, so
    ''' designer-raised events cannot reach the factory.
    ''' </summary>
    Sub New(ByVal CC As CartesControl, ByVal IA As Selrazo.Carte.Couches.MyCoucheFactory)
        MyBase.New()
        InitializeComponent()
        mIA = IA
        mCC = CC
    End Sub
#End Region
#Region " Open and Close "
    Private Sub MMTChangeValeur_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim TheVar As Selrazo.Parseur.MyVariable
        Dim type As String
        ' The sort combo holds the TypeDeTri enum names, so Tri_SelectedIndexChanged can turn
        ' Tri.Text back into the enum with Enum.Parse.
        Tri.Items.Clear()
        For Each type In System.Enum.GetNames(GetType(Selrazo.Carte.Legendes.MyLegends.TypeDeTri))
            Tri.Items.Add(type)
        Next
        If Not (mIA Is Nothing) Then
            If Not (mIA.TableSELRAZO Is Nothing) Then
                MyListe.Open(mIA.TableSELRAZO.mVariables)
                ' The variable at the factory's ValeurIndex becomes the current one. Buttons 1 and
                ' 2 are shown only for a type C variable, while the sort controls are shown
                ' whenever a variable is found.
                TheVar = mIA.TableSELRAZO.mVariables(mIA.ValeurIndex)
                If Not (TheVar Is Nothing) Then
                    mVar = TheVar
                    MyListe.SetSelectedVariable(TheVar)
                    If TheVar.mType = Selrazo.Parseur.MyVariable.TypeDeVariable.C Then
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
            ' Checking the radio that matches the stored analysis type raises CheckedChanged, but
            ' SetvariableAnalyse returns at once because Lock is still True.
            Select Case mIA.TypeAnalyse
                Case Selrazo.Carte.Couches.MyCoucheFactory.TypeAnalyseEnum.Proportionnelle
                    TailleProportionnelle.Checked = True
                Case Selrazo.Carte.Couches.MyCoucheFactory.TypeAnalyseEnum.Discretisation
                    Discretisation.Checked = True
                Case Selrazo.Carte.Couches.MyCoucheFactory.TypeAnalyseEnum.Discret_et_Proportionnelle
                    Discret_Proportion.Checked = True
            End Select
            ' These assignments raise ValueChanged, which Lock blocks. Each value must lie within
            ' the control's Minimum to Maximum range, or NumericUpDown throws
            ' ArgumentOutOfRangeException.
            EpMax.Value = mIA.MaxWidthObjects
            EpMin.Value = mIA.MinWidthObjects

            IsFondEtiquette.Visible = True
            IsTexteEtiquette.Visible = True
            IsBord.Visible = True
            Select Case mIA.TypeParent
                Case Fonctions.TypeDeParent.Flux
                    IsBord.Visible = True
            End Select
            ' The label interval list is hidden by default and shown only when the stored schema
            ' is label background or label text.
            ListeEtiquettes.Visible = False
            LabelEtiquettes.Visible = False
            Select Case mIA.TypeDeSchema
                Case Carte.Base.Divers.TypeDeSchemaEnum.FondEtiquettes
                    IsFondEtiquette.Checked = True
                    ListeEtiquettes.Visible = True
                    LabelEtiquettes.Visible = True
                Case Carte.Base.Divers.TypeDeSchemaEnum.TexteEtiquettes
                    IsTexteEtiquette.Checked = True
                    ListeEtiquettes.Visible = True
                    LabelEtiquettes.Visible = True
                Case Carte.Base.Divers.TypeDeSchemaEnum.Bordures
                    IsBord.Checked = True
            End Select
            ' InitListeSchemas picks colour or border schemas from the TypeDeSchema set just
            ' above, and the border list is preselected with the name of the factory's current
            ' border.
            InitListeEtiquettes()
            InitListeSchemas()
            InitListeBords(mIA.Bord.Nom)
            InitListeBornes()
        End If
        ' This is the only place Lock starts as False, and it is reached even when the factory is
        ' Nothing, so handlers rely on their own Nothing checks afterwards.
        Lock = False
    End Sub
#End Region
    ''' <summary>
    ''' Cancel is returned when no factory was given, and OK otherwise. Settings are already written
    ''' to the factory as the controls change, so OK applies nothing more.
    ''' </summary>
    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        If mIA Is Nothing Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Exit Sub
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    ''' <summary>
    ''' The currently chosen variable. SetvariableAnalyse, SetValeursDistinctes and the bounds
    ''' handler do nothing, or stop early, while it is Nothing.
    ''' </summary>
    Private mVar As Selrazo.Parseur.MyVariable
    ''' <summary>
    ''' A checked selection only updates the current variable. Reanalysis happens in CheckChanged,
    ''' not here.
    ''' </summary>
    Private Sub MyListe_Selected(ByVal Sender As Selrazo.Parseur.Formes.MyVariableCheckCtrl) Handles MyListe.Selected
        If mIA Is Nothing Then Exit Sub
        If Sender.Checked Then mVar = Sender.mVar
    End Sub
    ''' <summary>
    ''' Checking a variable runs the full analysis for it. Unchecking clears the factory's values,
    ''' hides the sort and legend buttons, forgets the variable and raises ChangeValeur with an
    ''' empty name.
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
    ''' Both up-down controls share this handler, so a change to either one writes both widths,
    ''' converted from Decimal to Single.
    ''' </summary>
    Private Sub EpMax_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EpMax.ValueChanged, EpMin.ValueChanged
        If Lock Then Exit Sub
        If mIA Is Nothing Then Exit Sub
        mIA.MaxWidthObjects = System.Convert.ToSingle(EpMax.Value)
        mIA.MinWidthObjects = System.Convert.ToSingle(EpMin.Value)
    End Sub
    ''' <summary>
    ''' Only a name found in the MyBords registry is applied. The registry entry is cloned before it
    ''' is assigned to the factory, then the items are updated and the analysis is rerun.
    ''' </summary>
    Private Sub SchBords_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchBords.SelectedIndexChanged
        If Lock Then Exit Sub
        If Global.SELRAZO.Utilities.Dessin.MyBords.Instance.ContainsKey(SchBords.Text) Then
            mIA.Bord = Global.SELRAZO.Utilities.Dessin.MyBords.Instance.Item(SchBords.Text).Clone
            mIA.ChangeProprietesItems()
            SetvariableAnalyse()
        End If
    End Sub
    ''' <summary>
    ''' When SetBordureSimple returns True, the border list is rebuilt under Lock with the border's
    ''' name preselected, so SchBords_SelectedIndexChanged does not reapply it. Properties and
    ''' analysis are then refreshed by hand.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If mIA Is Nothing Then Exit Sub
        Dim ref As Global.SELRAZO.Utilities.Dessin.MyBord = mIA.Bord
        If ref.SetBordureSimple Then
            Lock = True
            InitListeBords(ref.Nom)
            Lock = False
            mIA.ChangeProprietesItems()
            SetvariableAnalyse()
        End If
    End Sub
    Private Sub ListeType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If mIA Is Nothing Then Exit Sub
        SetvariableAnalyse()
    End Sub
    Private Sub Discretisation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Discretisation.CheckedChanged, TailleProportionnelle.CheckedChanged, Discret_Proportion.CheckedChanged
        If mIA Is Nothing Then Exit Sub
        SetvariableAnalyse()
    End Sub
    Private Sub IsDiscrete_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsDiscrete.CheckedChanged
        If mIA Is Nothing Then Exit Sub
        SetvariableAnalyse()
    End Sub
    ''' <summary>
    ''' Text that is not an enum name falls back to Aucun. For example, an empty Tri.Text makes
    ''' Enum.Parse throw ArgumentException, and the sort becomes Aucun before redrawing.
    ''' </summary>
    Private Sub Tri_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tri.SelectedIndexChanged
        If mIA Is Nothing Then Exit Sub
        Dim type As Carte.Legendes.MyLegends.TypeDeTri
        Try
            type = [Enum].Parse(GetType(Carte.Legendes.MyLegends.TypeDeTri), Tri.Text)
        Catch ex As Exception
            type = Carte.Legendes.MyLegends.TypeDeTri.Aucun
        End Try
        mIA.Intervals.mLegends.Tri = type
        Redraw()
    End Sub
    ''' <summary>
    ''' Runs SetTri on the factory's interval legends and then redraws the map.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If mIA Is Nothing Then Exit Sub
        mIA.Intervals.mLegends.SetTri()
        Redraw()
    End Sub
    ''' <summary>
    ''' Runs SetTextePerso on the factory's interval legends and then redraws the map.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If mIA Is Nothing Then Exit Sub
        mIA.Intervals.mLegends.SetTextePerso()
        Redraw()
    End Sub
    ''' <summary>
    ''' Shows the distinct values of the current variable. Nothing happens when no variable is
    ''' chosen.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If mIA Is Nothing Then Exit Sub
        SetValeursDistinctes()
    End Sub
    ''' <summary>
    ''' The order matters: the factory redraws its layer first, then the map rebuilds its final
    ''' bitmap from the layers, and only then is the panel invalidated so it repaints that bitmap.
    ''' </summary>
    Private Sub Redraw()
        If mIA Is Nothing Then Exit Sub
        mIA.ReDrawIA()
        mCC.mCarte.RedrawBMPFinal()
        mCC.P.Invalidate()
    End Sub
    Private Sub SetValeursDistinctes()
        If mIA Is Nothing Then Exit Sub
        If (mVar Is Nothing) Then Exit Sub
        ' The attribute variable is looked up by the current variable's name in the factory's
        ' table. The dialog is shown only if at least one distinct value exists.
        Dim Val As New Selrazo.Data.MyDistinctValues(mIA.TableSELRAZO, mIA.TableSELRAZO.VariablesAttributs().Variable(mVar.Nom))
        If Val.NValues > 0 Then
            Dim frm As New Selrazo.Data.ValeursDistinct(mIA.TableSELRAZO.VariablesAttributs().Variable(mVar.Nom), Val.TableauDonnees)
            frm.ShowDialog()
            frm.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Central reanalysis step. It sets the value type from the variable's type and the analysis
    ''' type from whichever radio is checked; with none checked, TypeAnalyse is unchanged. It then
    ''' updates the items, clears the values and rebuilds them. For example, a numeric variable with
    ''' IsDiscrete checked becomes Numerique but is rebuilt through SetCategorieVar, with Buttons 1
    ''' and 2 shown.
    ''' </summary>
    Private Sub SetvariableAnalyse()
        If Lock Then Exit Sub
        If mIA Is Nothing Then Exit Sub
        If (mVar Is Nothing) Then Exit Sub
        If Selrazo.Parseur.MyVariable.IsTypeNumeric(mVar.mType) Then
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
        ' The label interval is taken from the list only for the two label schemas. If nothing is
        ' selected, SelectedItem is Nothing and that is what gets stored.
        If mIA.TypeDeSchema = Carte.Base.Divers.TypeDeSchemaEnum.FondEtiquettes Or mIA.TypeDeSchema = Carte.Base.Divers.TypeDeSchemaEnum.TexteEtiquettes Then
            mIA.EtiquetteInterval = ListeEtiquettes.SelectedItem
        End If
        Tri.Visible = True
        LabelTri.Visible = True
        If Me.Discretisation.Checked Then
            mIA.TypeAnalyse = Carte.Couches.MyCoucheFactory.TypeAnalyseEnum.Discretisation
        ElseIf Me.TailleProportionnelle.Checked Then
            mIA.TypeAnalyse = Carte.Couches.MyCoucheFactory.TypeAnalyseEnum.Proportionnelle
        ElseIf Me.Discret_Proportion.Checked Then
            mIA.TypeAnalyse = Carte.Couches.MyCoucheFactory.TypeAnalyseEnum.Discret_et_Proportionnelle
        End If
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
    ''' <summary>
    ''' Opens the colour schema editor for label schemas, or the border schema editor for Bordures,
    ''' and then refills the schema list under Lock so the refill does not write a schema back to
    ''' the factory.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        If mIA Is Nothing Then Exit Sub
        Dim Frm As Form
        Select Case mIA.TypeDeSchema
            Case Carte.Base.Divers.TypeDeSchemaEnum.FondEtiquettes, Carte.Base.Divers.TypeDeSchemaEnum.TexteEtiquettes
                Frm = New SchemaCouleurs(mCC)
                Frm.ShowDialog()
                Frm.Dispose()
            Case Carte.Base.Divers.TypeDeSchemaEnum.Bordures
                Frm = New SchemaBords(mCC)
                Frm.ShowDialog()
                Frm.Dispose()
        End Select
        Lock = True
        InitListeSchemas()
        Lock = False
    End Sub
    ''' <summary>
    ''' Builds quartile classes, then refills the bounds list under Lock so its preselection does
    ''' not trigger a rebuild.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If mIA Is Nothing Then Exit Sub
        mIA.SetClasseQuartile()
        Lock = True
        InitListeBornes()
        Lock = False
    End Sub
    ''' <summary>
    ''' The default name "Defaut" is used only when the factory has no intervals; otherwise the
    ''' factory's stored bounds name is preselected.
    ''' </summary>
    Public Sub InitListeBornes()
        Dim defaut As String = "Defaut"
        Dim lst As List(Of String) = Global.SELRAZO.Utilities.Dessin.MyBornes.Instance.ToStrings
        Dim Images As List(Of System.Drawing.Bitmap) = Global.SELRAZO.Utilities.Dessin.MyBornes.Instance.Images
        If Not mIA.Intervals Is Nothing Then defaut = mIA.Intervals.mBornes
        SchBornes.Initialize(lst, Images, defaut)
    End Sub
    ''' <summary>
    ''' The bounds name is stored even without a variable, but classes are rebuilt only for a
    ''' numeric variable that is not treated as discrete. The colour schema is reopened for the
    ''' label schemas and the border schema for any other schema type, inverted when IsInvCol is
    ''' checked.
    ''' </summary>
    Private Sub SchBornes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchBornes.SelectedIndexChanged
        If mIA Is Nothing Then Exit Sub
        If Lock Then Exit Sub
        If Global.SELRAZO.Utilities.Dessin.MyBornes.Instance.ContainsKey(SchBornes.Text) Then
            mIA.Intervals.mBornes = SchBornes.Text
            If (mVar Is Nothing) Then Exit Sub
            If Selrazo.Parseur.MyVariable.IsTypeNumeric(mVar.mType) And Not IsDiscrete.Checked Then
                mIA.CreeClasseQuartilesSansRedraw(mIA.Intervals.mBornes)
                If mIA.TypeDeSchema = Carte.Base.Divers.TypeDeSchemaEnum.FondEtiquettes Or mIA.TypeDeSchema = Carte.Base.Divers.TypeDeSchemaEnum.TexteEtiquettes Then
                    mIA.OuvreSchemaCouleur(mIA.SchemaDeCouleurs, True, IsInvCol.Checked)
                Else
                    mIA.OuvreSchemaBordure(mIA.SchemaDeBordures, True, IsInvCol.Checked)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The chosen name is stored as the colour schema for Couleurs and the label schemas, or as the
    ''' border schema for Bordures, and then opened with the inversion flag from IsInvCol.
    ''' </summary>
    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        If mIA Is Nothing Then Exit Sub
        If Lock Then Exit Sub
        Select Case mIA.TypeDeSchema
            Case Carte.Base.Divers.TypeDeSchemaEnum.Couleurs, Carte.Base.Divers.TypeDeSchemaEnum.TexteEtiquettes, Carte.Base.Divers.TypeDeSchemaEnum.FondEtiquettes
                mIA.SchemaDeCouleurs = SchCoul.Text
                mIA.OuvreSchemaCouleur(mIA.SchemaDeCouleurs, True, IsInvCol.Checked)
            Case Carte.Base.Divers.TypeDeSchemaEnum.Bordures
                mIA.SchemaDeBordures = SchCoul.Text
                mIA.OuvreSchemaBordure(mIA.SchemaDeBordures, True, IsInvCol.Checked)
        End Select
    End Sub
    ''' <summary>
    ''' Both the radio being checked and the one being unchecked raise this event, and only the
    ''' checked one is acted on. The case is chosen from the control's upper-cased Name and, for
    ''' label radios, from its upper-cased Text, so a label radio whose Text matches neither case
    ''' leaves TypeDeSchema unchanged.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsTexteEtiquette.CheckedChanged, IsFondEtiquette.CheckedChanged, IsBord.CheckedChanged
        If Lock Then Exit Sub
        If mIA Is Nothing Then Exit Sub
        Dim Rb As RadioButton = DirectCast(sender, System.Windows.Forms.RadioButton)
        If Rb.Checked Then
            ListeEtiquettes.Visible = False
            LabelEtiquettes.Visible = False
            Select Case Rb.Name.ToUpper
                Case "ISFONDETIQUETTE", "ISTEXTEETIQUETTE"
                    Select Case Rb.Text.ToUpper
                        Case "FOND ETIQUETTES"
                            mIA.TypeDeSchema = Carte.Base.Divers.TypeDeSchemaEnum.FondEtiquettes
                            ListeEtiquettes.Visible = True
                            LabelEtiquettes.Visible = True
                        Case "TEXTE ETIQUETTES"
                            mIA.TypeDeSchema = Carte.Base.Divers.TypeDeSchemaEnum.TexteEtiquettes
                            ListeEtiquettes.Visible = True
                            LabelEtiquettes.Visible = True
                    End Select
                    ' Existing intervals or categories are reapplied without redrawing before the
                    ' schema is opened. This is skipped when the factory has no intervals.
                    If mIA.Intervals.Count > 0 Then
                        If mIA.ValueType = Fonctions.TypeValeur.Numerique Then
                            mIA.AppliquerIntervallesSansRedraw()
                        ElseIf mIA.ValueType = Fonctions.TypeValeur.Categorielle Then
                            mIA.AppliquerCategoriesSansRedraw()
                        End If
                    End If
                    mIA.OuvreSchemaCouleur(mIA.SchemaDeCouleurs, True, IsInvCol.Checked)
                Case "ISBORD"
                    mIA.TypeDeSchema = Carte.Base.Divers.TypeDeSchemaEnum.Bordures
                    If mIA.Intervals.Count > 0 Then
                        If mIA.ValueType = Fonctions.TypeValeur.Numerique Then
                            mIA.AppliquerIntervallesSansRedraw()
                        ElseIf mIA.ValueType = Fonctions.TypeValeur.Categorielle Then
                            mIA.AppliquerCategoriesSansRedraw()
                        End If
                    End If
                    mIA.OuvreSchemaBordure(mIA.SchemaDeBordures, True, IsInvCol.Checked)
                Case "ISBORDURE"
                    mIA.TypeDeSchema = Carte.Base.Divers.TypeDeSchemaEnum.Bordures
                    If mIA.Intervals.Count > 0 Then
                        If mIA.ValueType = Fonctions.TypeValeur.Numerique Then
                            mIA.AppliquerIntervallesSansRedraw()
                        ElseIf mIA.ValueType = Fonctions.TypeValeur.Categorielle Then
                            mIA.AppliquerCategoriesSansRedraw()
                        End If
                    End If
                    mIA.OuvreSchemaBordure(mIA.SchemaDeBordures, True, IsInvCol.Checked)
            End Select
            ' The schema list is refilled because its source, colour or border schemas, depends on
            ' the schema type just chosen. Lock stops the refill from writing back.
            Lock = True
            InitListeSchemas()
            Lock = False
        End If
    End Sub
    ''' <summary>
    ''' Fills the schema picker with colour schemas for the label schema types or border schemas for
    ''' Bordures, preselecting the factory's current schema of that kind.
    ''' </summary>
    Public Sub InitListeSchemas()
        Dim lst As List(Of String)
        Dim Images As List(Of System.Drawing.Bitmap)
        Dim defaut As String
        Select Case mIA.TypeDeSchema
            Case Carte.Base.Divers.TypeDeSchemaEnum.FondEtiquettes, Carte.Base.Divers.TypeDeSchemaEnum.TexteEtiquettes
                lst = Schemas.MySchemaCouleurs.Instance.ToStrings()
                Images = Schemas.MySchemaCouleurs.Instance.Images
                defaut = mIA.SchemaDeCouleurs
            Case Carte.Base.Divers.TypeDeSchemaEnum.Bordures
                lst = Schemas.MySchemaBords.Instance.ToStrings()
                Images = Schemas.MySchemaBords.Instance.Images
                defaut = mIA.SchemaDeBordures
        End Select
        SchCoul.Initialize(lst, Images, defaut)

    End Sub
    ''' <summary>
    ''' Fills the border picker from the MyBords registry with its preview images and preselects the
    ''' given name.
    ''' </summary>
    Public Sub InitListeBords(ByVal Defaut As String)
        Dim lst As List(Of String) = Global.SELRAZO.Utilities.Dessin.MyBords.Instance.ToStrings()
        Dim Images As List(Of System.Drawing.Bitmap) = Global.SELRAZO.Utilities.Dessin.MyBords.Instance.Images
        SchBords.Initialize(lst, Images, Defaut)
    End Sub
    ''' <summary>
    ''' Adds the factory's label interval names to the list and selects the stored one only if it is
    ''' among them.
    ''' </summary>
    Public Sub InitListeEtiquettes()
        If Not mIA Is Nothing Then
            IsLock = True
            Dim LstEt As List(Of String) = mIA.ListeEtiquettes
            Dim I As Integer
            For I = 0 To LstEt.Count - 1
                ListeEtiquettes.Items.Add(LstEt(I))
            Next
            ' Setting Text to a listed item raises SelectedIndexChanged. IsLock is True here, so
            ' the handler reached that way returns at once.
            If LstEt.Contains(mIA.EtiquetteInterval) Then
                ListeEtiquettes.Text = mIA.EtiquetteInterval
            End If
            IsLock = False
        End If
    End Sub
    ''' <summary>
    ''' Guard used only while InitListeEtiquettes fills the label list. It is kept apart from Lock.
    ''' </summary>
    Private IsLock As Boolean = False
    ''' <summary>
    ''' For label schemas, the analysis for the previous label interval is cleared before the new
    ''' interval is stored and the analysis is rerun.
    ''' </summary>
    Private Sub ListeEtiquettes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListeEtiquettes.SelectedIndexChanged
        If IsLock Or Lock Then Exit Sub
        If mIA.TypeDeSchema = Carte.Base.Divers.TypeDeSchemaEnum.FondEtiquettes Or mIA.TypeDeSchema = Carte.Base.Divers.TypeDeSchemaEnum.TexteEtiquettes Then
            mIA.ClearAnalyseEtiquettes(mIA.EtiquetteInterval, False)
            mIA.EtiquetteInterval = ListeEtiquettes.SelectedItem
            SetvariableAnalyse()
        End If
    End Sub
    ''' <summary>
    ''' Starts True so that every handler raised during construction and Load returns early. Load
    ''' sets it to False at its end.
    ''' </summary>
    Private Lock As Boolean = True
End Class
End Namespace
