' Converts ESRI shapefiles into .msh tables, either one file at a time or, through a generated
' SHPTOMSH script, a whole directory. One MySHPBuffer held in SHP carries state between the
' buttons: Init opens a .shp and counts its objects, ChargeDonnees loads the attributes that fill
' the variable combo, Filtre and SetFiltreTable restrict and export rows, and SaveAs writes the
' result. The projection in mProjection is shown on the form, written into the script and handed
' to the buffer just before saving. The filter, distinct-value and view handlers do nothing while
' TabShapeSELRAZO is Nothing, and only Button11's handler calls ChargeDonnees.
Imports Selrazo.Config
Imports Selrazo.Carte.Formes
Imports Selrazo.Carte.Formats.Externes
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Data
Imports Selrazo.Config.Fonctions
Imports Selrazo.Config.Déclarations
Imports Selrazo.Windows.Forms.Librairies

Namespace Formes.Assistants
    Public Class AssistSHPTOMSH
#Region "Evénements"
        ''' <summary>
        ''' Raised with the generated script when the source is a directory, so the caller compiles
        ''' it instead of the form converting anything itself.
        ''' </summary>
        Public Event Compile(ByVal Code As String)
        ''' <summary>
        ''' Raised with the same script, whichever mode is used, only when the Genere box is
        ''' checked.
        ''' </summary>
        Public Event AffichePGM(ByVal Code As String)
        ''' <summary>
        ''' Current projection, shown by SetProjection, written into each script by GetSyntaxe and
        ''' given to SHP before SaveAs.
        ''' </summary>
        Private mProjection As Selrazo.Parseur.GeoProjections.IProjection
        ''' <summary>
        ''' Shared by every handler; re-initialised whenever the source .shp path changes.
        ''' </summary>
        Private SHP As New MySHPBuffer

#End Region

        Public Sub New()
            MyBase.New()
            'This call is required by the Windows Form Designer.
            InitializeComponent()
            ' A default projection is picked by its ID and set to Cartesian coordinates, then
            ' displayed so the labels are filled before the user changes anything.
            mProjection = Selrazo.Parseur.GeoProjections.Declarations.Projections.ProjByID(1000)
            mProjection.TypeCoord = IProjection.TypeCoordonnees.CARTESIENNES
            SetProjection()
            'Add any initialization after the InitializeComponent() call

        End Sub

        Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
            Dim mFic As New Selrazo.Windows.Forms.Librairies.OpenFile
            mFic.Filter = "ESRI Shapefiles (*.shp)|*.shp"
            If mFic.ShowDialog() = DialogResult.OK Then
                'CHARGEMENT DES CONTROLS
                FSource.Text = Get_Librairie_Dot_Nom_FromFile(mFic.FileName)
                'INITIALISE LA CLASSE
                Me.SHP.Init(mFic.FileName)
                'INITIALISE LE COMBO
                NbObjets.Text = Me.SHP.mOffsetIndex.Count.ToString
                ' Attributes of the new file are not loaded yet, so the combo keeps only the blank
                ' entry that means no filter; Button11 fills it.
                VSchema.Items.Clear()
                VSchema.Items.Add("")
            End If
        End Sub

        Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
            If Not (Me.SHP.TabShapeSELRAZO Is Nothing) AndAlso IO.File.Exists(Me.SHP.TabShapeSELRAZO.Fichier) Then
                Me.SHP.Filtre(VSchema.Text, Valeur.Text, IsIndex.Checked)
                ' A blank variable means no filter, so the count falls back to the full object
                ' index.
                If VSchema.Text <> "" Then
                    NbObjets.Text = Me.SHP.FiltreIndex.Count.ToString
                Else
                    NbObjets.Text = Me.SHP.mOffsetIndex.Count.ToString
                End If
            End If
        End Sub

        Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
            ' The variable must exist in the loaded attribute table, otherwise Variable would have
            ' nothing to return.
            If Not (Me.SHP.TabShapeSELRAZO Is Nothing) AndAlso IO.File.Exists(Me.SHP.TabShapeSELRAZO.Fichier) AndAlso Me.SHP.TabShapeSELRAZO.VariablesAttributs().VariableExiste(VSchema.Text) Then
                'TYPER LES VALEURS
                Dim D As New MyDistinctValues(Me.SHP.TabShapeSELRAZO, Me.SHP.TabShapeSELRAZO.VariablesAttributs.Variable(VSchema.Text))
                ' The dialog is skipped when the column has no distinct values.
                If D.NValues > 0 Then
                    Dim F As New Selrazo.Data.ValeursDistinct(Me.SHP.TabShapeSELRAZO.VariablesAttributs.Variable(Me.VSchema.Text), D.TableauDonnees)
                    F.ShowDialog()
                End If
            End If
        End Sub

        Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
            If Not (Me.SHP.TabShapeSELRAZO Is Nothing) Then
                ' The filter is reapplied first so the rows viewed match the current combo and
                ' value text.
                Me.Button8_Click(Nothing, Nothing)
                If VSchema.Text <> "" Then
                    ' The filtered rows go to a temporary .selrazo file that is deleted once the
                    ' viewer returns.
                    Dim mFichierTemp As String = GetFreeFile("TEMP", "_TempFiltreShp", ".selrazo")
                    'APPLIQUER LE FILTRE A LA TABLE TEMPORAIRE
                    Me.SHP.SetFiltreTable(mFichierTemp)
                    If IO.File.Exists(mFichierTemp) Then
                        Dim Ts As New MyTable
                        Ts.Fichier = mFichierTemp
                        ' The viewer title repeats the filter, e.g. variable NOM and value Paris
                        ' give "NOM = Paris".
                        Ts.ViewData(Me.VSchema.Text & " = " & Me.Valeur.Text)
                        Ts.EffaceFichier()
                    End If
                Else
                    'IMPRESSION DES DONNEES TOTALES
                    Me.SHP.TabShapeSELRAZO.ViewData("Données")
                End If
            End If
        End Sub

        Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
            Dim Charge As Boolean = False
            'RECUPERE DES MODIFICATIONS SUR LE CHEMIN D'ACCES
            If Me.SHP.TabShapeSELRAZO Is Nothing Then
                ' With no table loaded, the buffer is re-initialised from the text box only when
                ' its own path is gone; if its path still exists and equals the text box path, the
                ' open file is reused.
                If Not IO.File.Exists(Me.SHP.mPathSHP) And IO.File.Exists(RenvoiFichier(Me.FSource.Text, ".shp", False)) Then
                    'Chargement à partir de ce que contient la zone de texte
                    Me.SHP.Init(RenvoiFichier(Me.FSource.Text, ".shp", False))
                    Me.NbObjets.Text = Me.SHP.mOffsetIndex.Count.ToString
                    Charge = True
                ElseIf IO.File.Exists(Me.SHP.mPathSHP) And Me.SHP.mPathSHP.ToUpper = RenvoiFichier(Me.FSource.Text, ".shp", False).ToUpper Then
                    Charge = True
                End If
            ElseIf Me.SHP.mPathSHP.ToUpper <> RenvoiFichier(Me.FSource.Text, ".shp", False).ToUpper And IO.File.Exists(RenvoiFichier(Me.FSource.Text, ".shp", False)) Then
                'Chargement à partir de ce que contient la zone de texte
                Me.SHP.Init(RenvoiFichier(Me.FSource.Text, ".shp", False))
                Me.NbObjets.Text = Me.SHP.mOffsetIndex.Count.ToString
                Charge = True
            End If
            If Charge Then
                'CHARGEMENT DES DONNEES ATTRIBUTAIRES
                Me.SHP.ChargeDonnees()

                'INITIALISE LE COMBO
                VSchema.Items.Clear()
                ' The blank first entry lets the user clear the filter.
                VSchema.Items.Add("")
                'Initialise le combo
                For i As Integer = 0 To Me.SHP.TabShapeSELRAZO.VariablesAttributs.Count - 1
                    VSchema.Items.Add(Me.SHP.TabShapeSELRAZO.VariablesAttributs.Item(i).Nom)
                Next
                VSchema.Text = ""
            End If
        End Sub

        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            Dim mFic As New Selrazo.Windows.Forms.Librairies.SaveFile
            mFic.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
            ' The chosen name must be valid as a layer name; the box stores it as library-dot-name
            ' like the source.
            mFic.IsValideNameCouche = True
            If mFic.ShowDialog() = DialogResult.OK Then
                FDest.Text = Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(mFic.FileName)
            End If
        End Sub

        Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
            Dim mFRep As New Selrazo.Windows.Forms.Librairies.OpenFile
            mFRep.Filter = "ESRI Shapefiles (*.shp)|*.shp"
            ' Directory mode fills RSource, which makes GetSyntaxe produce the directory form of
            ' the script.
            mFRep.ModeDirectory = True
            If mFRep.ShowDialog() = DialogResult.OK Then
                RSource.Text = mFRep.InitialLibrairie
            End If
        End Sub

        Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
            Dim mFRep As New Selrazo.Windows.Forms.Librairies.OpenFile
            mFRep.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
            mFRep.ModeDirectory = True
            If mFRep.ShowDialog() = DialogResult.OK Then
                RDest.Text = mFRep.InitialLibrairie
            End If
        End Sub
        Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
            If Me.SHP IsNot Nothing Then
                ' Sets DialogResult, which closes the form when it was opened with ShowDialog.
                Me.SHP.Dispose()
            End If
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub

        Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
            Dim Code As String = GetSyntaxe()
            ' Comparing with Nothing also treats an empty string as no script, so a missing source
            ' stops here after GetSyntaxe's warning.
            If Code <> Nothing Then
                ' A direct conversion happens only when no source directory exists; since
                ' GetSyntaxe returned a script, the Else branch is reached only in directory mode
                ' and hands the work to the caller.
                If Not IO.Directory.Exists(RenvoiPath(RSource.Text)) AndAlso System.IO.File.Exists(RenvoiFichier(FSource.Text, ".shp", False)) Then
                    If FDest.Text <> "" Then
                        ' Re-initialises only when the buffer's file is gone or differs from the
                        ' text box, keeping any filter state of an already open file.
                        If Not IO.File.Exists(Me.SHP.mPathSHP) OrElse Me.SHP.mPathSHP.ToUpper <> RenvoiFichier(FSource.Text, ".shp", False).ToUpper Then
                            Me.SHP.Init(RenvoiFichier(FSource.Text, ".shp", False))
                            Me.NbObjets.Text = Me.SHP.mOffsetIndex.Count.ToString
                        End If
                        If Not (Me.mProjection Is Nothing) Then Me.SHP.mProjection = Me.mProjection
                        Try
                            Me.SHP.SaveAs(RenvoiFichier(FDest.Text, ".msh", False))
                        Catch ex As Exception
                            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Sauvegarde")
                            ' On failure the success message and the script event are both
                            ' skipped.
                            Exit Sub
                        End Try
                        If Genere.Checked Then
                            RaiseEvent AffichePGM(Code)
                        End If
                        MsgBox("Sauvegarde effectuée avec succès !" & vbCrLf & FDest.Text, MsgBoxStyle.Information, "Sauvegarde")
                    Else
                        MsgBox("Vous devez choisir un nom de fichier .msh", MsgBoxStyle.Exclamation, "Sauvegarde")
                    End If
                Else
                    If Genere.Checked Then
                        RaiseEvent AffichePGM(Code)
                    End If
                    RaiseEvent Compile(Code)
                End If
            End If
        End Sub

        Private Function GetSyntaxe() As String
            ' Directory mode takes priority: a valid RSource wins even if FSource also names an
            ' existing file.
            If IO.Directory.Exists(RenvoiPath(RSource.Text)) Then
                Dim retour As String = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
                retour &= "Proc SHPTOMSH ;" & vbCrLf
                retour &= "  RepSource " & RSource.Text & " ;" & vbCrLf
                ' RepDest is written only for an existing directory; otherwise the script has no
                ' destination line.
                If IO.Directory.Exists(RenvoiPath(RDest.Text)) Then
                    retour &= "  RepDest " & RDest.Text & " ;" & vbCrLf
                End If
                ' Projection settings go on one line, e.g. "Projection ID = n COORDONNEES =
                ' CARTESIENNES UNITE = ... ANGLE = ... ;".
                retour &= "  Projection ID = " & mProjection.ProjID.ToString
                retour &= " COORDONNEES = " & mProjection.TypeCoord.ToString
                retour &= " UNITE = " & mProjection.Unite.ToString
                retour &= " ANGLE = " & mProjection.AngleUnite.ToString
                retour &= " ;" & vbCrLf
                retour &= "Finproc ;" & vbCrLf
                Return retour
            ElseIf IO.File.Exists(RenvoiFichier(FSource.Text, ".shp", False)) Then
                Dim retour As String = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
                retour &= "Proc SHPTOMSH ;" & vbCrLf
                retour &= "  FichierSHP " & Get_Librairie_Dot_Nom_FromFile(FSource.Text) & " ;" & vbCrLf
                ' FichierMSH is optional in the script, unlike the direct save, which demands a
                ' destination.
                If FDest.Text <> Nothing Then
                    retour &= "  FichierMSH " & Get_Librairie_Dot_Nom_FromFile(FDest.Text) & " ;" & vbCrLf
                End If
                retour &= "  Projection ID = " & mProjection.ProjID.ToString
                retour &= " COORDONNEES = " & mProjection.TypeCoord.ToString
                retour &= " UNITE = " & mProjection.Unite.ToString
                retour &= " ANGLE = " & mProjection.AngleUnite.ToString
                retour &= " ;" & vbCrLf
                retour &= "Finproc ;" & vbCrLf
                Return retour
            Else
                MsgBox("Un nom de table .shp source est requis", MsgBoxStyle.Exclamation, LANGMESSAGES.GetStringByNumber("Avertissement"))
            End If
            ' Reached only after the warning; callers read Nothing as no usable source.
            Return Nothing
        End Function
        Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
            ChangeProjection()
        End Sub

        Private Sub ChangeProjection()
            ' Without a projection the chooser has nothing to start from, so the button does
            ' nothing.
            If Me.mProjection Is Nothing Then
                Return
            End If
            Dim RP As New Selrazo.Carte.Formes.Transformations.ChoixProj(Me.mProjection)
            If RP.ShowDialog() = DialogResult.OK Then
                ' The chosen projection is cloned from the dialog's mPr, then the labels are
                ' refreshed.
                Me.mProjection = RP.mPr.Clone
                Me.SetProjection()
            End If
        End Sub

        Private Sub SetProjection()
            If Me.mProjection Is Nothing Then Return

            Me.ProjectionSource.Text = Me.mProjection.Nom
            CoordSource.Text = mProjection.TypeCoord.ToString
            ' The unit is shown through the factory's text form rather than its raw value.
            Unite.Text = MyProjectionFactory.ToStringUnite(Me.mProjection.Unite)
        End Sub

    End Class
End Namespace
