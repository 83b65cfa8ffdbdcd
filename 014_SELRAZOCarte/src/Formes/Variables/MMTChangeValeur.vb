' A tool-box window where the user picks which variable of an attributed object's table drives the
' map, whether it is treated as categories or as values, how legends are sorted, and which color,
' bullet or border schema is applied. Load fills the sort list and preselects the current
' variable, schema type and schema name. After that, list, checkbox, radio, combo and button
' events push each change into the object held in mIA, and Redraw refreshes that object, the
' CartesControl's final bitmap and its panel. The Lock flag mutes some handlers while controls are
' changed from code. Selecting a variable raises ChangeValeur with its name, and unchecking it
' raises ChangeValeur with an empty name.
Imports SELRAZO.Parseur

Namespace Formes.Variables
Public Class MMTChangeValeur
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Object being edited; every handler except Load and InitListeSchemas exits early when it is
    ''' Nothing, and Fermer then returns Cancel.
    ''' </summary>
    Public mIA As Base.Divers.IAttributable

    ''' <summary>
    ''' Starts True so CheckChanged and radio events fired while Load sets up the controls are
    ''' ignored; Load clears it at its end, and it is raised again around each InitListeSchemas call
    ''' made from a handler.
    ''' </summary>
    Private Lock As Boolean = True

    ''' <summary>
    ''' Currently chosen variable, set by Load, Selected and CheckChanged; SetValeursDistinctes and
    ''' SetvariableAnalyse do nothing while it is Nothing.
    ''' </summary>
    Private mVar As MyVariable
    Private mCC As CartesControl
    Public Event ChangeValeur(ByVal NomVar As String)

    ''' <summary>
    ''' Only stores the map control and the edited object; the controls are filled later, in Load.
    ''' </summary>
    Public Sub New(ByVal CC As CartesControl, ByVal IA As Base.Divers.IAttributable)
        MyBase.New()
        'This call is required by the Windows Form Designer.

        InitializeComponent()

        mIA = IA
        mCC = CC

        'Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub MMTChangeValeur_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The sort combo holds the TypeDeTri names so Tri_SelectedIndexChanged can parse the
        ' chosen text back into the enum.
        Tri.Items.Clear()
        For Each str As String In [Enum].GetNames(GetType(Legendes.MyLegends.TypeDeTri))
            Tri.Items.Add(str)
        Next


        If mIA IsNot Nothing Then
            If mIA.Variables IsNot Nothing Then
                Me.MyListe.Open(mIA.TableSELRAZO.mVariables)
                ' The preselected variable is the one at ValeurIndex in the table's variable list.
                Dim v As MyVariable = mIA.TableSELRAZO.mVariables(mIA.ValeurIndex)
                If v IsNot Nothing Then
                    mVar = v
                    MyListe.SetSelectedVariable(v)
                    ' A numeric variable shows both legend buttons, any other type hides them but
                    ' keeps the sort controls, and no variable hides all four.
                    If v.mType = MyVariable.TypeDeVariable.Numeric Then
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

            ' Only Couleurs and Puces check a radio here; Bordures leaves the radios as they are.
            ' Lock is still True, so the radio handlers ignore these changes and the schema combo
            ' fill below does not reapply a schema.
            Select Case mIA.TypeDeSchema
                Case Base.Divers.TypeDeSchemaEnum.Couleurs
                    Me.RadioButton1.Checked = True
                Case Base.Divers.TypeDeSchemaEnum.Puces
                    Me.RadioButton2.Checked = True
            End Select
            Me.InitListeSchemas()
        End If
        Lock = False
    End Sub

    ''' <summary>
    ''' Setting DialogResult closes the window when it is shown modally; OK only when an object was
    ''' supplied.
    ''' </summary>
    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        If mIA Is Nothing Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If

    End Sub

    ''' <summary>
    ''' Selecting a row only records the variable and does not rerun the analysis; in discrete mode
    ''' it also opens the distinct values window.
    ''' </summary>
    Private Sub MyListe_Selected(ByVal Sender As SELRAZO.Parseur.Formes.MyVariableCheckCtrl) Handles MyListe.Selected
        If mIA Is Nothing Then Exit Sub
        mVar = Sender.mVar
        If IsDiscrete.Checked Then SetValeursDistinctes()
    End Sub

    Private Sub MyListe_CheckChanged(ByVal Sender As SELRAZO.Parseur.Formes.MyVariableCheckCtrl) Handles MyListe.CheckChanged
        If Lock Then Exit Sub
        If mIA Is Nothing Then Exit Sub

        ' Checking a variable runs the full analysis; unchecking calls ClearValeurs(True), hides
        ' the legend and sort controls and reports an empty name.
        If Sender.Checked Then
            mVar = Sender.mVar
            SetvariableAnalyse()
        Else
            mIA.ClearValeurs(True)
            Button1.Visible = False
            Button2.Visible = False
            Tri.Visible = False
            LabelTri.Visible = False
            RaiseEvent ChangeValeur("")

        End If
    End Sub

    ''' <summary>
    ''' Toggling the mode reruns the analysis, so the same variable is switched between category and
    ''' value handling.
    ''' </summary>
    Private Sub IsDiscrete_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsDiscrete.CheckedChanged
        If mIA Is Nothing Then Exit Sub
        SetvariableAnalyse()
    End Sub

    Private Sub Tri_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tri.SelectedIndexChanged
        If mIA Is Nothing Then Exit Sub
        Dim NewTri As SELRAZO.Carte.Legendes.MyLegends.TypeDeTri
        Try
            ' Parse fails on empty text or a name outside the enum, and the sort then falls back
            ' to Aucun.
            NewTri = [Enum].Parse(GetType(SELRAZO.Carte.Legendes.MyLegends.TypeDeTri), Tri.Text)
        Catch ex As Exception
            NewTri = SELRAZO.Carte.Legendes.MyLegends.TypeDeTri.Aucun
        End Try

        mIA.Intervals.mLegends.Tri = NewTri
        Redraw()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If mIA Is Nothing Then Exit Sub
        ' Each legend action on the intervals is followed by Redraw, so the map shows the new
        ' legend at once.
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
    ''' The object redraws first, then the final bitmap is rebuilt, then the panel is invalidated so
    ''' it repaints with that bitmap.
    ''' </summary>
    Private Sub Redraw()
        If mIA Is Nothing Then Exit Sub
        mIA.Redraw()
        mCC.mCarte.RedrawBMPFinal()
        mCC.P.Invalidate()
    End Sub


    Private Sub SetValeursDistinctes()
        If mIA Is Nothing Then Exit Sub
        If mVar Is Nothing Then Exit Sub
        ' Distinct values are read for the table column with the variable's name; the window opens
        ' only when at least one value exists.
        Dim mdv As New SELRAZO.Data.MyDistinctValues(mIA.TableSELRAZO, mIA.TableSELRAZO.VariablesAttributs.Variable(mVar.Nom))
        If mdv.NValues > 0 Then
            Dim X As New SELRAZO.Data.ValeursDistinct(mIA.TableSELRAZO.VariablesAttributs.Variable(mVar.Nom), mdv.TableauDonnees)
            X.ShowDialog()
        End If
    End Sub

    Private Sub SetvariableAnalyse()
        If mIA Is Nothing Then Exit Sub
        If mVar Is Nothing Then Exit Sub
        ' Numeric variables get the Numerique value type, show the legend buttons only in discrete
        ' mode and keep the mode checkbox visible; other types get Categorielle, always show the
        ' buttons and hide the checkbox.
        If MyVariable.IsTypeNumeric(mVar.mType) Then
            mIA.ValueType = SELRAZO.Carte.Fonctions.TypeValeur.Numerique
            If IsDiscrete.Checked Then
                Button1.Visible = True
                Button2.Visible = True
            Else
                Button1.Visible = False
                Button2.Visible = False
            End If
            IsDiscrete.Visible = True
        Else
            mIA.ValueType = SELRAZO.Carte.Fonctions.TypeValeur.Categorielle
            Button1.Visible = True
            Button2.Visible = True
            IsDiscrete.Visible = False
        End If

        Tri.Visible = True
        LabelTri.Visible = True
        ' Both branches clear the old values with ClearValeurs(False) before loading new ones;
        ' discrete mode builds categories with SetCategorieVar, the other mode uses SetValeurVar,
        ' and either way listeners get the variable name.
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

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If mIA Is Nothing Then Exit Sub
        ' Opens the editor matching the current schema type, then reloads the schema list under
        ' Lock so refilling the combo does not reapply a schema.
        Select Case mIA.TypeDeSchema

            Case Base.Divers.TypeDeSchemaEnum.Couleurs
                Dim TMPF As New SELRAZO.Carte.Formes.Discretisation.SchemaCouleurs(mCC)
                TMPF.ShowDialog()
                TMPF.Close()
            Case Base.Divers.TypeDeSchemaEnum.Puces
                Dim TMPF As New SELRAZO.Carte.Formes.Discretisation.SchemaPuces(mCC)
                TMPF.ShowDialog()
                TMPF.Close()
            Case Base.Divers.TypeDeSchemaEnum.Bordures
                Dim TMPF As New SELRAZO.Carte.Formes.Discretisation.SchemaBordures(mCC)
                TMPF.ShowDialog()
                TMPF.Close()
        End Select
        Lock = True
        InitListeSchemas()
        Lock = False
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        If mIA Is Nothing Then Exit Sub
        If Lock Then Exit Sub

        ' The chosen name is stored in the field for the current schema type and opened with
        ' IsInvCol as its third argument.
        Select Case mIA.TypeDeSchema

            Case Base.Divers.TypeDeSchemaEnum.Couleurs
                mIA.ShemaDeCouleurs = SchCoul.Text
                mIA.OuvreSchemaCouleur(mIA.ShemaDeCouleurs, True, IsInvCol.Checked)
            Case Base.Divers.TypeDeSchemaEnum.Puces
                mIA.ShemaDePuces = SchCoul.Text
                mIA.OuvreSchemaPuce(mIA.ShemaDePuces, True, IsInvCol.Checked)
            Case Base.Divers.TypeDeSchemaEnum.Bordures
                mIA.ShemaDeBordures = SchCoul.Text
                mIA.OuvreSchemaBordure(mIA.ShemaDeBordures, True, IsInvCol.Checked)
        End Select

    End Sub

    ''' <summary>
    ''' Shared by all three radios and dispatched on the upper-cased caption, so the captions must
    ''' read Couleurs, Puces and Bordures in any case; events from the radio being unchecked are
    ''' skipped, so one switch is handled once.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged, RadioButton1.CheckedChanged, RadioButton3.CheckedChanged
        If Lock Then Exit Sub
        If mIA Is Nothing Then Exit Sub
        Dim RB As RadioButton = DirectCast(sender, RadioButton)
        If RB.Checked = True Then
            Select Case RB.Text.ToUpper
                Case "COULEURS"
                    mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.Couleurs
                    ' Existing intervals are reapplied without redraw before the schema opens,
                    ' through intervals for numeric values and categories for categorical ones.
                    If mIA.Intervals.Count > 0 Then
                        If mIA.ValueType = CInt(Fonctions.TypeValeur.Numerique) Then
                            mIA.AppliquerIntervallesSansRedraw()
                        ElseIf mIA.ValueType = CInt(Fonctions.TypeValeur.Categorielle) Then
                            mIA.AppliquerCategoriesSansRedraw()
                        End If
                    End If
                    mIA.OuvreSchemaCouleur(mIA.ShemaDeCouleurs, True, IsInvCol.Checked)
                Case "PUCES"
                    mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.Puces
                    If mIA.Intervals.Count > 0 Then
                        If mIA.ValueType = CInt(Fonctions.TypeValeur.Numerique) Then
                            mIA.AppliquerIntervallesSansRedraw()
                        ElseIf mIA.ValueType = CInt(Fonctions.TypeValeur.Categorielle) Then
                            mIA.AppliquerCategoriesSansRedraw()
                        End If
                    End If
                    mIA.OuvreSchemaPuce(mIA.ShemaDePuces, True, IsInvCol.Checked)
                Case "BORDURES"
                    mIA.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.Bordures
                    If mIA.Intervals.Count > 0 Then
                        If mIA.ValueType = CInt(Fonctions.TypeValeur.Numerique) Then
                            mIA.AppliquerIntervallesSansRedraw()
                        ElseIf mIA.ValueType = CInt(Fonctions.TypeValeur.Categorielle) Then
                            mIA.AppliquerCategoriesSansRedraw()
                        End If
                    End If
                    mIA.OuvreSchemaBordure(mIA.ShemaDeBordures, True, IsInvCol.Checked)
            End Select
            Lock = True
            InitListeSchemas()
            Lock = False

        End If

    End Sub

    ''' <summary>
    ''' Has no guard on mIA, so callers must have set it. Names, preview images and the remembered
    ''' schema come from the helper class for the current type; a new ImageList sized on the first
    ''' image gives item i the image at index i, so the image list must hold at least one entry and
    ''' at least as many as there are names.
    ''' </summary>
    Public Sub InitListeSchemas()
        Dim Schema As ArrayList
        Dim ImageListeImages As ArrayList
        Dim DefaultSchema As String
        Select Case mIA.TypeDeSchema
            Case Base.Divers.TypeDeSchemaEnum.Couleurs
                Schema = SELRAZO.Utilities.Schemas.MySchemaCouleurs.GetListe(False)
                ImageListeImages = SELRAZO.Utilities.Schemas.MySchemaCouleurs.ImageListeImages
                DefaultSchema = mIA.ShemaDeCouleurs

            Case Base.Divers.TypeDeSchemaEnum.Puces
                Schema = SELRAZO.Utilities.Schemas.MySchemaPuces.GetListe(False)
                ImageListeImages = SELRAZO.Utilities.Schemas.MySchemaPuces.ImageListeImages
                DefaultSchema = mIA.ShemaDePuces

            Case Base.Divers.TypeDeSchemaEnum.Bordures
                Schema = SELRAZO.Utilities.Schemas.MySchemaBordures.GetListe(False)
                ImageListeImages = SELRAZO.Utilities.Schemas.MySchemaBordures.ImageListeImages
                DefaultSchema = mIA.ShemaDeBordures
        End Select

        'Image List
        Dim IL As New ImageList
        Dim BMP As Bitmap
        BMP = CType(ImageListeImages(0), Bitmap)
        IL.ImageSize = BMP.Size
        IL.ColorDepth = ColorDepth.Depth32Bit
        Me.SchCoul.ImageList = IL
        Me.SchCoul.ItemHeight = BMP.Height
        Me.SchCoul.Items.Clear()
        For i As Integer = 0 To Schema.Count - 1
            IL.Images.Add(ImageListeImages.Item(i))
            Me.SchCoul.Items.Add(New SELRAZO.Windows.Forms.MyComboBoxItem(CStr(Schema.Item(i)), i))
        Next
        ' The comparison is made as strings, so both Nothing and an empty name leave the combo
        ' without a selection.
        If DefaultSchema <> Nothing Then
            Me.SchCoul.Text = DefaultSchema
        End If
    End Sub

End Class
End Namespace
