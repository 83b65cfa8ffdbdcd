' A tool window that lets the user choose the variable driving a map layer's analysis and tune how
' it is drawn: the analysis type (discretisation, proportional size or both), the min and max
' object widths, the schema kind (label background, label text or bullets), the colour or bullet
' scheme, the class-bound method and the legend sort. Changes are written straight into the
' MyCoucheFactory given to the constructor, mostly through SetvariableAnalyse, which recomputes
' the layer's values and raises ChangeValeur. Lock stays True until the Load handler has filled
' every control, so the change events fired while filling are ignored. Handlers that rebuild a
' list set Lock around the rebuild for the same reason. Redraw makes the factory and the map
' repaint.
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Parseur
Imports Selrazo.Parseur.Formes
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Schemas

Namespace Formes.Discretisation
Public Class MMTChangeValeurPoints
  Inherits Selrazo.Windows.Forms.MyToolBoxStyle
  ''' <summary>
  ''' Starts True so that events raised while the constructor and MMTChangeValeur_Load set Checked,
  ''' Value and list contents do not write back into the factory; Load sets it to False as its last
  ''' step.
  ''' </summary>
  Private Lock As Boolean = True
  ''' <summary>
  ''' Variable currently chosen; while Nothing, SetvariableAnalyse, SetValeursDistinctes and the
  ''' bound handler stop before doing any work.
  ''' </summary>
  Private mVar As MyVariable
  Private mCC As CartesControl
  Private mIA As Selrazo.Carte.Couches.MyCoucheFactory
  ''' <summary>
  ''' Raised with the variable name after the analysis is recomputed, or with "" when the variable
  ''' is unchecked and the values are cleared.
  ''' </summary>
  Public Event ChangeValeur(ByVal NomVar As String)


  ''' <summary>
  ''' Only stores its arguments; when IA is Nothing most handlers return at once and Fermer gives
  ''' Cancel.
  ''' </summary>
  Public Sub New(ByVal CC As CartesControl, ByVal IA As Selrazo.Carte.Couches.MyCoucheFactory)
    MyBase.New()
    'Cet appel est requis par le Concepteur Windows Form.
    InitializeComponent()
    'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
    mIA = IA
    mCC = CC
  End Sub

  Private Sub MMTChangeValeur_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Tri.Items.Clear()
    ' The sort list holds the TypeDeTri names, so Tri_SelectedIndexChanged can turn Tri.Text back
    ' into the enum with Enum.Parse.
    For Each s As String In [Enum].GetNames(GetType(Selrazo.Carte.Legendes.MyLegends.TypeDeTri))
      Tri.Items.Add(s)
    Next


    If mIA IsNot Nothing Then
      If mIA.TableSELRAZO IsNot Nothing Then
        MyListe.Open(mIA.TableSELRAZO.mVariables)
        ' The variable at the factory's ValeurIndex is preselected; type C shows both legend
        ' buttons and the sort list, other types show only the sort list, and no variable hides
        ' all four.
        Dim v As MyVariable = mIA.TableSELRAZO.mVariables.Item(mIA.ValeurIndex)
        If v IsNot Nothing Then
          mVar = v
          MyListe.SetSelectedVariable(v)
          If v.mType = MyVariable.TypeDeVariable.C Then
            Me.Button1.Visible = True
            Me.Button2.Visible = True
            Tri.Visible = True
            LabelTri.Visible = True
          Else
            Me.Button1.Visible = False
            Me.Button2.Visible = False
            Tri.Visible = True
            LabelTri.Visible = True
          End If
        Else
          Me.Button1.Visible = False
          Me.Button2.Visible = False
          Tri.Visible = False
          LabelTri.Visible = False
        End If
      End If

      ' Radios mirror the stored analysis type, and any other value leaves them unchecked; since
      ' Lock is still True, SetvariableAnalyse returns without recomputing.
      Select Case mIA.TypeAnalyse
        Case Couches.MyCoucheFactory.TypeAnalyseEnum.Discret_et_Proportionnelle
          Discret_Proportion.Checked = True
        Case Couches.MyCoucheFactory.TypeAnalyseEnum.Discretisation
          Discretisation.Checked = True
        Case Couches.MyCoucheFactory.TypeAnalyseEnum.Proportionnelle
          TailleProportionnelle.Checked = True
        Case Else
      End Select
      EpMax.Value = mIA.MaxWidthObjects
      EpMin.Value = mIA.MinWidthObjects
      IsFondEtiquette.Visible = True
      IsTexteEtiquette.Visible = True
      IsPuce.Visible = True
      Select Case mIA.TypeParent
        Case Fonctions.TypeDeParent.Flux
          IsPuce.Visible = True
        Case Else
      End Select
      ' The label list is visible only for the two label schemas; the bullet schema keeps it
      ' hidden.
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
        Case Carte.Base.Divers.TypeDeSchemaEnum.Puces
          IsPuce.Checked = True
      End Select
      ' Lists are filled after the schema radios, because InitListeSchemas chooses colour or
      ' bullet schemes from TypeDeSchema.
      InitListeEtiquettes()
      InitListeSchemas()
      ' The layer's current bullet name is passed as the default selection.
      InitListePuces(mIA.Puce.mPuce.Nom)
      InitListeBornes()
    End If

    ' From here on, control events update the factory.
    Lock = False
  End Sub

  ''' <summary>
  ''' Cancel when there is no factory to edit, otherwise OK.
  ''' </summary>
  Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
    If mIA Is Nothing Then
      Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Else
      Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End If

  End Sub

  ''' <summary>
  ''' Only tracks the checked variable; unlike CheckChanged it does not recompute anything.
  ''' </summary>
  Private Sub MyListe_Selected(ByVal Sender As Parseur.Formes.MyVariableCheckCtrl) Handles MyListe.Selected
    If mIA Is Nothing Then
      Exit Sub
    End If
    If Sender.Checked Then
      mVar = Sender.mVar
    End If
  End Sub
  ''' <summary>
  ''' Checking recomputes through SetvariableAnalyse; unchecking calls ClearValeurs(True), hides the
  ''' legend controls, drops mVar and raises ChangeValeur with an empty name.
  ''' </summary>
  Private Sub MyListe_CheckChanged(ByVal Sender As Parseur.Formes.MyVariableCheckCtrl) Handles MyListe.CheckChanged
    If Lock = True Then Exit Sub
    If mIA Is Nothing Then
      Exit Sub
    End If
    If Sender.Checked Then
      mVar = Sender.mVar
      SetvariableAnalyse()
    Else
      mIA.ClearValeurs(True)
      Me.Button1.Visible = False
      Me.Button2.Visible = False
      Tri.Visible = False
      LabelTri.Visible = False
      mVar = Nothing
      RaiseEvent ChangeValeur("")
    End If
  End Sub

  ''' <summary>
  ''' One handler serves both spin boxes and writes both values each time, so the factory always
  ''' gets the pair as shown on screen.
  ''' </summary>
  Private Sub EpMax_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EpMin.ValueChanged, EpMax.ValueChanged
    If Lock = True Then Exit Sub
    If mIA Is Nothing Then
      Exit Sub
    End If
    mIA.MaxWidthObjects = EpMax.Value
    mIA.MinWidthObjects = EpMin.Value
  End Sub

  Private Sub SchPuces_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchPuces.SelectedIndexChanged
    If Lock = True Then Exit Sub
    If MyPuces.Instance.ContainsKey(SchPuces.Text) Then
      ' The Clone of the registered bullet is assigned to ToVilles.Puce, then item properties are
      ' refreshed and the analysis recomputed.
      mIA.ToVilles.Puce.mPuce = DirectCast(MyPuces.Instance.Item(SchPuces.Text).Clone, MyPuce)
      mIA.ChangeProprietesItems()
      SetvariableAnalyse()
    End If
  End Sub

  ''' <summary>
  ''' Opens the current bullet's property editor; on True the bullet list is rebuilt under Lock with
  ''' the bullet's name selected, so SchPuces_SelectedIndexChanged does not replace the edited
  ''' bullet with the registry's.
  ''' </summary>
  Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
    If mIA Is Nothing Then
      Exit Sub
    End If
    Dim PF As MyPuce = mIA.ToVilles.Puce.mPuce
    If PF.SetProprietes Then
      Lock = True
      InitListePuces(PF.Nom)
      Lock = False
      mIA.ChangeProprietesItems()
      SetvariableAnalyse()
    End If
  End Sub

  Private Sub ListeType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    If mIA Is Nothing Then
      Exit Sub
    End If

    SetvariableAnalyse()
  End Sub

  Private Sub Discretisation_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Discret_Proportion.CheckedChanged, TailleProportionnelle.CheckedChanged, Discretisation.CheckedChanged
    If mIA Is Nothing Then
      Exit Sub
    End If

    SetvariableAnalyse()
  End Sub

  Private Sub IsDiscrete_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsDiscrete.CheckedChanged
    If mIA Is Nothing Then
      Exit Sub
    End If

    SetvariableAnalyse()
  End Sub

  ''' <summary>
  ''' Text that is not a TypeDeTri name falls back to Aucun; the sort is stored on the legend and
  ''' the map redrawn.
  ''' </summary>
  Private Sub Tri_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tri.SelectedIndexChanged
    If mIA Is Nothing Then
      Exit Sub
    End If
    Dim nTri As Selrazo.Carte.Legendes.MyLegends.TypeDeTri
    Try
      nTri = [Enum].Parse(GetType(Selrazo.Carte.Legendes.MyLegends.TypeDeTri), Tri.Text)
    Catch ex As Exception
      nTri = Carte.Legendes.MyLegends.TypeDeTri.Aucun
    End Try
    mIA.Intervals.mLegends.Tri = nTri

    Redraw()

  End Sub

  ''' <summary>
  ''' Button1 and Button2 act on the interval legend (sort, custom texts) and then redraw.
  ''' </summary>
  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    If mIA Is Nothing Then
      Exit Sub
    End If
    mIA.Intervals.mLegends.SetTri()
    Redraw()
  End Sub

  Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
    If mIA Is Nothing Then
      Exit Sub
    End If
    mIA.Intervals.mLegends.SetTextePerso()
    Redraw()
  End Sub

  Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
    If mIA Is Nothing Then
      Exit Sub
    End If
    SetValeursDistinctes()
  End Sub

  ''' <summary>
  ''' The order matters: the layer is redrawn first, then the map's final bitmap is rebuilt from it,
  ''' then the panel is invalidated so its next paint uses that bitmap.
  ''' </summary>
  Private Sub Redraw()
    If mIA Is Nothing Then
      Exit Sub
    End If
    mIA.ReDrawIA()
    mCC.mCarte.RedrawBMPFinal()
    mCC.P.Invalidate()
  End Sub
  ''' <summary>
  ''' Distinct values are computed over the table for the selected variable's attribute column, and
  ''' the dialog opens only when at least one value exists.
  ''' </summary>
  Private Sub SetValeursDistinctes()
    If mIA Is Nothing Then
      Exit Sub
    End If

    If mVar Is Nothing Then Exit Sub
    Dim temp As New Selrazo.Data.MyDistinctValues(mIA.TableSELRAZO, mIA.TableSELRAZO.VariablesAttributs.Variable(mVar.Nom))
    If temp.NValues > 0 Then
      Dim v As New Selrazo.Data.ValeursDistinct(mIA.TableSELRAZO.VariablesAttributs.Variable(mVar.Nom), temp.TableauDonnees)
      v.ShowDialog()
      v.Dispose()
    End If
  End Sub

  ''' <summary>
  ''' Central recompute. Numeric variables get Numerique, with the legend buttons shown only when
  ''' IsDiscrete is checked; other variables get Categorielle with the buttons shown. It then copies
  ''' the label choice for label schemas, sets the analysis type from the radios (none checked keeps
  ''' the old type), clears values and rebuilds them.
  ''' </summary>
  Private Sub SetvariableAnalyse()
    If Lock = True Then Exit Sub
    If mIA Is Nothing Then
      Exit Sub
    End If

    If mVar Is Nothing Then
      Exit Sub
    End If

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
    If mIA.TypeDeSchema = Carte.Base.Divers.TypeDeSchemaEnum.FondEtiquettes Or mIA.TypeDeSchema = Carte.Base.Divers.TypeDeSchemaEnum.TexteEtiquettes Then
      mIA.EtiquetteInterval = CStr(ListeEtiquettes.SelectedItem)
    End If
    Tri.Visible = True
    LabelTri.Visible = True

    If Me.Discretisation.Checked Then
      mIA.TypeAnalyse = Selrazo.Carte.Couches.MyCoucheFactory.TypeAnalyseEnum.Discretisation
    ElseIf Me.TailleProportionnelle.Checked Then
      mIA.TypeAnalyse = Selrazo.Carte.Couches.MyCoucheFactory.TypeAnalyseEnum.Proportionnelle
    ElseIf Me.Discret_Proportion.Checked Then
      mIA.TypeAnalyse = Selrazo.Carte.Couches.MyCoucheFactory.TypeAnalyseEnum.Discret_et_Proportionnelle
    End If

    ' A numeric variable with IsDiscrete checked is still built as categories through
    ' SetCategorieVar, while ValueType stays Numerique.
    If IsDiscrete.Checked Then
      mIA.ClearValeurs(False)
      mIA.SetCategorieVar(mVar.Nom, True, True)
    Else
      mIA.ClearValeurs(False)
      mIA.SetValeurVar(mVar.Nom, True, True)
    End If
    RaiseEvent ChangeValeur(mVar.Nom)
  End Sub

  ''' <summary>
  ''' Recomputes quartile classes, then refreshes the bound list under Lock so its handler does not
  ''' rebuild the classes a second time.
  ''' </summary>
  Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
    If mIA Is Nothing Then
      Exit Sub
    End If
    mIA.SetClasseQuartile()
    Lock = True
    InitListeBornes()
    Lock = False
  End Sub
  Public Sub InitListeBornes()
    ' "Defaut" is preselected when the layer has no intervals yet.
    Dim s As String = "Defaut"
    Dim l As List(Of String) = MyBornes.Instance.ToStrings
    Dim i As List(Of Bitmap) = MyBornes.Instance.Images
    If mIA.Intervals IsNot Nothing Then
      s = mIA.Intervals.mBornes
    End If
    SchBornes.Initialize(l, i, s)
  End Sub

  ''' <summary>
  ''' A registered bound name is always stored. Classes are rebuilt and recoloured only for a
  ''' numeric, non-discrete variable, using the colour scheme for label schemas and the bullet
  ''' scheme otherwise.
  ''' </summary>
  Private Sub SchBornes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchBornes.SelectedIndexChanged
    If mIA Is Nothing Then
      Exit Sub
    End If
    If Lock = True Then Exit Sub
    If MyBornes.Instance.ContainsKey(SchBornes.Text) Then
      mIA.Intervals.mBornes = SchBornes.Text
      If mVar Is Nothing Then
        Exit Sub
      End If
      If MyVariable.IsTypeNumeric(mVar.mType) And Not IsDiscrete.Checked Then
        mIA.CreeClasseQuartilesSansRedraw(mIA.Intervals.mBornes)
        If mIA.TypeDeSchema = Carte.Base.Divers.TypeDeSchemaEnum.FondEtiquettes Or mIA.TypeDeSchema = Carte.Base.Divers.TypeDeSchemaEnum.TexteEtiquettes Then
          mIA.OuvreSchemaCouleur(mIA.SchemaDeCouleurs, True, IsInvCol.Checked)
        Else
          mIA.OuvreSchemaPuce(mIA.SchemaDePuces, True, IsInvCol.Checked)
        End If

      End If
    End If
  End Sub

  ''' <summary>
  ''' The editor is chosen by schema type. Afterwards the scheme list is rebuilt under Lock, so the
  ''' refresh itself does not reapply a scheme.
  ''' </summary>
  Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
    If mIA Is Nothing Then
      Exit Sub
    End If
    Select Case mIA.TypeDeSchema
      Case Carte.Base.Divers.TypeDeSchemaEnum.TexteEtiquettes, Carte.Base.Divers.TypeDeSchemaEnum.FondEtiquettes
        Dim SC As New SchemaCouleurs(mCC)
        SC.ShowDialog()
        SC.Dispose()
      Case Carte.Base.Divers.TypeDeSchemaEnum.Puces
        Dim SP As New SchemaPuces(mCC)
        SP.ShowDialog()
        SP.Dispose()
    End Select
    Lock = True
    InitListeSchemas()
    Lock = False
  End Sub

  ''' <summary>
  ''' The chosen name goes into the scheme field matching the schema type and is opened at once with
  ''' the inversion checkbox's state.
  ''' </summary>
  Private Sub SchCoul_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
    If mIA Is Nothing Then
      Exit Sub
    End If
    If Lock = True Then Exit Sub
    Select Case mIA.TypeDeSchema
      Case Carte.Base.Divers.TypeDeSchemaEnum.TexteEtiquettes, Carte.Base.Divers.TypeDeSchemaEnum.FondEtiquettes
        mIA.SchemaDeCouleurs = SchCoul.Text
        mIA.OuvreSchemaCouleur(mIA.SchemaDeCouleurs, True, IsInvCol.Checked)
      Case Carte.Base.Divers.TypeDeSchemaEnum.Puces
        mIA.SchemaDePuces = SchCoul.Text
        mIA.OuvreSchemaPuce(mIA.SchemaDePuces, True, IsInvCol.Checked)
    End Select
  End Sub


  ''' <summary>
  ''' Shared by the three schema radios. The radio being unchecked is ignored, so a switch acts
  ''' once. The two label radios are told apart by their Text, so changing those captions stops the
  ''' schema from being set.
  ''' </summary>
  Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsTexteEtiquette.CheckedChanged, IsFondEtiquette.CheckedChanged, IsPuce.CheckedChanged
    If Lock = True Then Exit Sub
    If mIA Is Nothing Then
      Exit Sub
    End If

    Dim o As RadioButton = DirectCast(sender, RadioButton)
    If o.Checked = True Then
      ListeEtiquettes.Visible = False
      LabelEtiquettes.Visible = False
      Select Case o.Name.ToUpper
        Case "ISFONDETIQUETTE", "ISTEXTEETIQUETTE"
          Select Case o.Text.ToUpper
            Case "FOND ETIQUETTES"
              mIA.TypeDeSchema = Carte.Base.Divers.TypeDeSchemaEnum.FondEtiquettes
              ListeEtiquettes.Visible = True
              LabelEtiquettes.Visible = True
            Case "TEXTE ETIQUETTES"
              mIA.TypeDeSchema = Carte.Base.Divers.TypeDeSchemaEnum.TexteEtiquettes
              ListeEtiquettes.Visible = True
              LabelEtiquettes.Visible = True
          End Select
          ' Existing intervals or categories are reapplied for the new schema without a redraw
          ' before the colour scheme is opened.
          If mIA.Intervals.Count > 0 Then
            If mIA.ValueType = Fonctions.TypeValeur.Numerique Then
              mIA.AppliquerIntervallesSansRedraw()
            ElseIf mIA.ValueType = Fonctions.TypeValeur.Categorielle Then
              mIA.AppliquerCategoriesSansRedraw()
            End If
          End If
          mIA.OuvreSchemaCouleur(mIA.SchemaDeCouleurs, True, IsInvCol.Checked)
        Case "ISPUCE"
          mIA.TypeDeSchema = Carte.Base.Divers.TypeDeSchemaEnum.Puces
          If mIA.Intervals.Count > 0 Then
            If mIA.ValueType = Fonctions.TypeValeur.Numerique Then
              mIA.AppliquerIntervallesSansRedraw()
            ElseIf mIA.ValueType = Fonctions.TypeValeur.Categorielle Then
              mIA.AppliquerCategoriesSansRedraw()
            End If
          End If
          mIA.OuvreSchemaPuce(mIA.SchemaDePuces, True, IsInvCol.Checked)
        Case Else
      End Select
      ' The scheme list depends on the new schema type, so it is rebuilt, under Lock, after the
      ' switch.
      Lock = True
      InitListeSchemas()
      Lock = False
    End If
  End Sub


  ''' <summary>
  ''' Label schemas list colour schemes and the Puces schema lists bullet schemes, each with the
  ''' layer's current scheme name preselected.
  ''' </summary>
  Public Sub InitListeSchemas()
    Dim l As List(Of String)
    Dim i As List(Of Bitmap)
    Dim s As String
    Select Case mIA.TypeDeSchema
      Case Carte.Base.Divers.TypeDeSchemaEnum.TexteEtiquettes, Carte.Base.Divers.TypeDeSchemaEnum.FondEtiquettes
        l = MySchemaCouleurs.Instance.ToStrings
        i = MySchemaCouleurs.Instance.Images
        s = mIA.SchemaDeCouleurs
      Case Carte.Base.Divers.TypeDeSchemaEnum.Puces
        l = MySchemaPuces.Instance.ToStrings
        i = MySchemaPuces.Instance.Images
        s = mIA.SchemaDePuces
    End Select
    SchCoul.Initialize(l, i, s)
  End Sub
  Public Sub InitListePuces(ByVal Defaut As String)
    Dim l As List(Of String) = MyPuces.Instance.ToStrings
    Dim i As List(Of Bitmap) = MyPuces.Instance.Images
    SchPuces.Initialize(l, i, Defaut)
  End Sub
  ''' <summary>
  ''' IsLock mutes ListeEtiquettes_SelectedIndexChanged while items are added and the stored label
  ''' is restored; the label is restored only when it is in the list.
  ''' </summary>
  Public Sub InitListeEtiquettes()
    If mIA Is Nothing Then Exit Sub
    IsLock = True
    Dim t As List(Of String) = mIA.ListeEtiquettes
    Dim i As Integer
    For i = 0 To t.Count - 1
      ListeEtiquettes.Items.Add(t.Item(i))
    Next
    If t.Contains(mIA.EtiquetteInterval) Then
      ListeEtiquettes.Text = mIA.EtiquetteInterval
    End If
    IsLock = False
  End Sub
  ''' <summary>
  ''' The previous label's analysis is cleared before EtiquetteInterval is overwritten, since
  ''' ClearAnalyseEtiquettes receives the old name; then the analysis is recomputed with the new
  ''' one.
  ''' </summary>
  Private Sub ListeEtiquettes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeEtiquettes.SelectedIndexChanged
    If Lock = True Or IsLock = True Then Exit Sub
    If mIA.TypeDeSchema = Carte.Base.Divers.TypeDeSchemaEnum.FondEtiquettes Or mIA.TypeDeSchema = Carte.Base.Divers.TypeDeSchemaEnum.TexteEtiquettes Then
      mIA.ClearAnalyseEtiquettes(mIA.EtiquetteInterval, False)

      mIA.EtiquetteInterval = CStr(ListeEtiquettes.SelectedItem)
      SetvariableAnalyse()
    End If
  End Sub

  ''' <summary>
  ''' Separate from Lock and set only by InitListeEtiquettes, so filling the label list can be muted
  ''' without touching Lock.
  ''' </summary>
  Private IsLock As Boolean = False
End Class
End Namespace
