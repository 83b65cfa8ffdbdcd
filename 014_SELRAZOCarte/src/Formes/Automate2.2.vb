' Splits the loaded map into one map per class of a chosen attribute and saves an image of each.
' The control's map is cloned once at construction, and every pass starts from a fresh copy of
' that clone. Choosing a variable builds class and ID tables by raising Compile with generated
' scripts; ticking a class lists its IDs. Appliquer then keeps only each ticked class's zones,
' reloads their outlines, rescales and centres them to the original extent, and exports the
' images. It finally puts a fresh copy of the clone back into the control.
Imports SELRAZO.Parseur
Imports System.IO
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Formes.Divers
Imports SELRAZO.Carte.Base.Divers
Imports System.Windows.Forms
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Config.Fonctions
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Formats.MSH
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Data
Namespace Formes

Public Class Automate2
    Inherits Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Set by the stop button and read only at the end of each class pass. DoEvents calls in
    ''' Appliquer let that click be handled while the loop runs.
    ''' </summary>
    Private Interrupt As Boolean
    ''' <summary>
    ''' Guards against re-entry while Appliquer runs. It also makes ListeClasses_ItemCheck return at
    ''' once while the tick-all and untick-all buttons change many items.
    ''' </summary>
    Private IsLock As Boolean
    Private mCC As CartesControl
    ''' <summary>
    ''' True only after the last call to GetListeClasses produced a class table. It gates Appliquer,
    ''' the tick-all buttons and the ID listing.
    ''' </summary>
    Private IsApplique As Boolean
    ''' <summary>
    ''' Path of the last bmp or jpg written by Appliquer. If both formats are ticked, the jpg path
    ''' wins. P_Paint draws this file.
    ''' </summary>
    Public ImageFilename As String

    ''' <summary>
    ''' Handlers run synchronously inside RaiseEvent. Callers therefore test for the expected output
    ''' file right after raising it and treat its presence as success.
    ''' </summary>
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    ''' <summary>
    ''' Raised with the source table file, a target table name and an empty KeepVars. The caller
    ''' expects the target table to exist once the event returns.
    ''' </summary>
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)

    ''' <summary>
    ''' Keeps a clone of the control's map in mCs so that every pass and the final restore can start
    ''' from an unmodified map. OpenPathMIGetMSH is called on the clone straight away, as on every
    ''' later copy.
    ''' </summary>
    Public Sub New(ByVal CC As CartesControl)
        InitializeComponent()
        mCC = CC
        mCs = CType(mCC.mCarte.Clone, SELRAZO.Carte.Base.MyCartes)
        mCs.OpenPathMIGetMSH()
    End Sub

#Region "Intialisation"

    Private Sub Automate2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not mCs Is Nothing AndAlso Not mCs.Vars Is Nothing Then
            ListeVariables()
        End If
        ' The output folder defaults to the path of the CARTES library. Appliquer also accepts a
        ' library name typed here.
        Rep.Text = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.Chemin("CARTES")
        IsApplique = False
    End Sub

    ''' <summary>
    ''' Fills ListVar with the name of every variable in mCs.Vars, in order. The computed v plays no
    ''' part in the list.
    ''' </summary>
    Private Function ListeVariables()
        ListVar.BeginUpdate()
        ListVar.Items.Clear()

        Dim v As String = ""
        If mCs.mIDIndex > -1 Then
            v = mCs.TaSELRAZO.mVariables(mCs.mIDIndex).Nom
        End If



        Dim j As Integer
        For j = 0 To mCs.Vars.Count - 1
            Dim N As String = mCs.Vars(j).Nom
            ListVar.Items.Add(N)
        Next

        ListVar.EndUpdate()


    End Function

#End Region

    ''' <summary>
    ''' Builds TEMP._ListeClasses and TEMP._ListeID for the variable chosen in ListVar and returns
    ''' whether the class table was produced. The result becomes IsApplique. The zone ID variable is
    ''' the one at mCs.mIDIndex.
    ''' </summary>
    Public Function GetListeClasses() As Boolean
        Dim Variable As SELRAZO.Carte.Base.Variables.MyVariable = mCs.Vars(mCs.mIDIndex)
        If Variable Is Nothing Then
            MsgBox("Pour pouvoir lancer une automatisation, vous devez sélectionner une variable" & vbCrLf & "comme identifiant des zones. Pour cela, vous devez fermer cette fenêtre.", MsgBoxStyle.Information, "Réessayez")
            Return False
        End If

        ' The chosen variable must be a column of the table behind the map, because the script
        ' below sorts and groups on it by name.
        If mCs.TaSELRAZO.VariablesAttributs.VariableExiste(ListVar.Text) = False Then
            MsgBox("Vous devez sélectionner une variable appartenant" & vbCrLf & "à la table associée au fond de carte !", MsgBoxStyle.Information, "Réessayez")
            Return False
        End If


        Dim VarClasse As SELRAZO.Carte.Base.Variables.MyVariable = mCs.Vars.Variable(ListVar.Text)

        ' A numeric variable can yield one class per distinct value. The user may cancel here, and
        ' the method then returns False without touching any file.
        If MyVariable.IsTypeNumeric(VarClasse.mType) Then
            If MsgBox("La variable sélectionnée est de type numérique." & vbCrLf & "Cela peut générer un grand nombre de classes." & vbCrLf & "Voulez-vous continuer ?", MsgBoxStyle.Information Or MsgBoxStyle.OkCancel, "Réessayez") = MsgBoxResult.Cancel Then
                Return False
            End If
        End If

        Dim NomID As String = Variable.Nom

        ' Removing old outputs first means their presence after Compile reflects only this run.
        IO.File.Delete(RenvoiFichier("TEMP._ListeClasses"))
        IO.File.Delete(RenvoiFichier("TEMP._ListeID"))

        ' Works on a copy so that the sort below does not reorder the map's own table.
        RaiseEvent CopieFicSansDecomp(mCs.TaSELRAZO.Fichier, "TEMP._TempAuto", "")

        ' The script sorts the copy by the chosen variable, then gives every row a constant _K_ of
        ' 1.
        Dim Cmd As String
        Cmd = "Proc TRI ;" & vbCrLf
        Cmd = Cmd & "  Table TEMP._TempAuto ;" & vbCrLf
        Cmd = Cmd & "  By " & ListVar.Text & " ;" & vbCrLf
        Cmd = Cmd & "Finproc ;" & vbCrLf

        Cmd = Cmd & "Tab TEMP._TempAuto ;" & vbCrLf
        Cmd = Cmd & "  Ouvre TEMP._TempAuto ;" & vbCrLf
        Cmd = Cmd & "  _K_ = 1 ;" & vbCrLf
        Cmd = Cmd & "Fintab ;" & vbCrLf

        ' Summing _K_ per class gives one row per class, with the class value in the first column
        ' that BindListe reads.
        Cmd = Cmd & "Proc STAT ;" & vbCrLf
        Cmd = Cmd & "  Table TEMP._TempAuto ;" & vbCrLf
        Cmd = Cmd & "  Var _K_ ;" & vbCrLf
        Cmd = Cmd & "  Class " & ListVar.Text & " ;" & vbCrLf
        Cmd = Cmd & "  TabOut TEMP._ListeClasses ;" & vbCrLf
        Cmd = Cmd & "  Fonctions SUM ;" & vbCrLf
        Cmd = Cmd & "Finproc ;" & vbCrLf

        ' A second pass classed by both the chosen variable and the ID variable gives one row per
        ' class and zone pair. Appliquer filters on this table.
        Cmd = Cmd & "Proc STAT ;" & vbCrLf
        Cmd = Cmd & "  Table TEMP._TempAuto ;" & vbCrLf
        Cmd = Cmd & "  Var _K_ ;" & vbCrLf
        Cmd = Cmd & "  Class " & ListVar.Text & " " & NomID & " ;" & vbCrLf
        Cmd = Cmd & "  TabOut TEMP._ListeID ;" & vbCrLf
        Cmd = Cmd & "  Fonctions SUM ;" & vbCrLf
        Cmd = Cmd & "Finproc ;" & vbCrLf

        RaiseEvent Compile(Cmd, False, False)

        IO.File.Delete(RenvoiFichier("TEMP._TempAuto"))

        ' The copy is already deleted, so only the outputs remain. A failed compile leaves the
        ' lists untouched and returns False.
        If IO.File.Exists(RenvoiFichier("TEMP._ListeClasses")) Then
            BindListe()
        End If
        Return IO.File.Exists(RenvoiFichier("TEMP._ListeClasses"))
    End Function

    ''' <summary>
    ''' Rebuilds the class list from TEMP._ListeClasses with a single column. Each row's first field
    ''' becomes an unticked item, rows being read from 1 to N. The ID list is emptied because it
    ''' belonged to the previous choice.
    ''' </summary>
    Private Function BindListe()
        ListeClasses.BeginUpdate()
        ListeClasses.Items.Clear()
        ListeIDClasse.Items.Clear()

        Dim Table As New MyTable
        Table.Fichier = RenvoiFichier("TEMP._ListeClasses")

        ' Shows the class count against the zone count of the cloned map, e.g. 4 classes for 96
        ' zones.
        NbClasses.Text = "Nombre de classes: " & Table.N.ToString & " pour " & mCs.Count.ToString & " zones"

        ListeClasses.Columns.Clear()
        ListeClasses.Columns.Add("Liste des classes", ListeClasses.Width - 30, HorizontalAlignment.Left)

        Dim I As Integer
        For I = 1 To Table.N
            Dim Ligne() As String = Table.RecupLigneTexte(I)
            Dim LVI As New ListViewItem(Ligne(0))
            ListeClasses.Items.Add(LVI)
        Next
        Table.CloseTable()

        ListeClasses.EndUpdate()
    End Function

    ''' <summary>
    ''' Writes TEMP._ListeIDClasse with the ID of every zone whose class equals Classe, then shows
    ''' them. It returns False if TEMP._ListeID does not exist or the script yields nothing.
    ''' </summary>
    Public Function GetListeID(ByVal Classe As String) As Boolean
        If IO.File.Exists(RenvoiFichier("TEMP._ListeID")) = False Then Return False

        Dim Cmd As String
        Cmd = "Tab TEMP._ListeIDClasse ;" & vbCrLf
        Cmd = Cmd & "  Ouvre TEMP._ListeID ;" & vbCrLf

        Dim Variable As SELRAZO.Carte.Base.Variables.MyVariable = mCs.Vars(mCs.mIDIndex)


        Dim VarClasse As SELRAZO.Carte.Base.Variables.MyVariable = mCs.Vars.Variable(ListVar.Text)

        ' A numeric class has its decimal comma swapped for a point, so 3,5 becomes 3.5 in the
        ' script. Any other class value is wrapped in single quotes.
        If MyVariable.IsTypeNumeric(VarClasse.mType) Then
            Cmd = Cmd & "  Where " & ListVar.Text & " = " & Classe.Replace(",", ".") & " ;" & vbCrLf
        Else
            Cmd = Cmd & "  Where " & ListVar.Text & " = '" & Classe & "' ;" & vbCrLf
        End If


        ' Only the ID column is kept, so BindListeID can read the ID from the first field.
        Cmd = Cmd & "  Keep " & Variable.Nom & " ;" & vbCrLf
        Cmd = Cmd & "Fintab ;" & vbCrLf

        ' Deleted beforehand so that the existence test below only sees this run's output.
        IO.File.Delete(RenvoiFichier("TEMP._ListeIDClasse"))

        RaiseEvent Compile(Cmd, False, False)

        If IO.File.Exists(RenvoiFichier("TEMP._ListeIDClasse")) Then
            BindListeID()
        End If
        Return IO.File.Exists(RenvoiFichier("TEMP._ListeIDClasse"))
    End Function

    ''' <summary>
    ''' Lists the first field of each row of TEMP._ListeIDClasse and shows how many zones of the
    ''' whole map fall in the class.
    ''' </summary>
    Private Function BindListeID()
        ListeIDClasse.BeginUpdate()
        ListeIDClasse.Items.Clear()

        Dim Table As New MyTable
        Table.Fichier = RenvoiFichier("TEMP._ListeIDClasse")

        NbID.Text = "Nombre d'ID dans la classe: " & Table.N.ToString & " sur " & mCs.Count.ToString & " zones"

        Dim I As Integer
        For I = 1 To Table.N
            Dim Ligne() As String = Table.RecupLigneTexte(I)
            Dim LVI As New ListViewItem(Ligne(0))
            ListeIDClasse.Items.Add(LVI)
        Next
        Table.CloseTable()

        ListeIDClasse.EndUpdate()
    End Function

    ''' <summary>
    ''' Builds and exports one map per ticked class, in list order, then restores the map from mCs.
    ''' The zone-to-class table read here is the TEMP._ListeID made by GetListeClasses, and both
    ''' temporary tables are deleted at the end whatever happened.
    ''' </summary>
    Public Function Appliquer()
        If IsApplique = False Then Exit Function

        Dim Table As New MyTable
        Table.Fichier = RenvoiFichier("TEMP._ListeID")

        Dim I As Integer
        ' Unticked classes are skipped entirely.
        For I = 0 To ListeClasses.Items.Count - 1
            Dim LVIClasse As ListViewItem = ListeClasses.Items(I)
            If LVIClasse.Checked Then
                Dim NomFondCarte As String = LVIClasse.Text
                TInfo.Text = "Traitement en cours, patientez ..."
                Info.Text = vbTab & "Region" & vbTab & "= " & NomFondCarte
                Application.DoEvents()
                Me.Invalidate(True)
                ' Each pass throws away the previous pass's map and starts again from the
                ' untouched clone, so zones removed for one class are back for the next.
                If Not mCC.mCarte Is Nothing Then
                    mCC.mCarte.Dispose()
                End If
                mCC.mCarte = CType(mCs.Clone, SELRAZO.Carte.Base.MyCartes)
                mCC.mCarte.OpenPathMIGetMSH()
                mCC.mCarte.SetPictureBox(mCC)


                Dim Variable As SELRAZO.Carte.Base.Variables.MyVariable = mCC.mCarte.Vars(mCs.mIDIndex)

                ' Column positions are looked up by name in TEMP._ListeID, so the ID and class
                ' columns do not need fixed places.
                Dim iColID As Integer = Table.VariablesAttributs.IndiceVariable(Variable.Nom)
                Dim iColClasse As Integer = Table.VariablesAttributs.IndiceVariable(ListVar.Text)

                Info.Text = vbTab & "Region" & vbTab & "= " & NomFondCarte
                Info.Text &= vbCrLf & vbTab & "Constitution du fond de carte"
                Application.DoEvents()
                Me.Invalidate(True)

                Dim ArrID As New ArrayList

                Dim J As Integer
                ' Every zone of another class is collected for removal. For class Nord with rows
                ' Nord/12, Sud/13 and Nord/14, only 13 is collected. A zone listed under several
                ' classes is removed if any of its rows names another class.
                For J = 1 To Table.N
                    Dim Ligne() As String = Table.RecupLigneTexte(J)
                    Dim ID As String = Ligne(iColID)
                    Dim ClasseIDFiltre As String = Ligne(iColClasse)
                    If ClasseIDFiltre <> NomFondCarte Then ArrID.Add(ID)
                Next

                mCC.mCarte.Remove(ArrID, True)

                ' Removal changes the zone set, so the ID index is rebuilt before the outlines are
                ' reloaded.
                mCC.mCarte.ConstruitIDIndex()


                Info.Text = vbTab & "Region" & vbTab & "= " & NomFondCarte
                Info.Text &= vbCrLf & vbTab & "Ajustement et positionnement des objets"
                Application.DoEvents()
                Me.Invalidate(True)
                Dim MSH As New MyMSH
                If mCs.TaSELRAZO Is Nothing Then Exit For
                If Not File.Exists(mCs.TaSELRAZO.Fichier) Then Exit For
                Dim FInfo As New FileInfo(mCs.TaSELRAZO.Fichier)
                ' The mesh file sits beside the table and has the same base name, for example
                ' zones.tab gives zones.msh. If the table or this file is missing, the loop
                ' stops at once, and the restore and deletions at the end still run.
                Dim FichierMSH As String = FInfo.DirectoryName & "\" & FInfo.Name.Substring(0, FInfo.Name.LastIndexOf(".")) & ".msh"
                If Not File.Exists(FichierMSH) Then Exit For
                ' Outline points are read per zone from its position in the table, using the
                ' current map's projection.
                MSH.GetFileInfoAlaVolee(FichierMSH, mCC.mCarte.mProjection)
                For Each C As MyCarte In mCC.mCarte
                    C.mPts = MSH.GetPointsCarte(C.IndexPostionDansFichier)
                Next
                MSH.Dispose()

                ' Bounds are recomputed from the reloaded points of the remaining zones only.
                mCC.mCarte.SetOrigineBounds()


                Info.Text = vbTab & "Region" & vbTab & "= " & NomFondCarte
                Info.Text &= vbCrLf & vbTab & "Calculs des analyses et diagrammes"
                Application.DoEvents()
                Me.Invalidate(True)

                ' A class with no zones left skips analysis, drawing, export and the interrupt
                ' test.
                If mCC.mCarte.Count > 0 Then
                    ' Analysis is redone only when the option is ticked and not every remaining
                    ' value is missing, so the classes and colours fit the subset.
                    If mCC.mCarte.IsAllMissingValues = False And Ana.Checked = True Then 'CONTROLE Si pas valeur manquante
                        If mCC.mCarte.mInterval.Count > 0 Then
                            ' Numeric values recompute the existing interval set from the subset's
                            ' value vector.
                            If mCC.mCarte.ValueType = Fonctions.TypeValeur.Numerique Then
                                mCC.mCarte.mInterval.ChangeTableau(mCC.mCarte.GetVecteurValeur)
                            Else
                                ' Other values get a new interval set with one category per
                                ' remaining zone, taken from the table cell at the zone's row and
                                ' column mValeurIndex + 1.
                                mCC.mCarte.mInterval.Clear()
                                mCC.mCarte.mInterval = New MyIntervals
                                Dim K As Integer
                                For K = 0 To mCC.mCarte.Count - 1
                                    Dim c As String = mCC.mCarte.TaSELRAZO.Cell(mCC.mCarte(K).IndexPostionDansFichier, mCC.mCarte.mValeurIndex + 1)
                                    Dim it As New SELRAZO.Carte.Base.Discretisation.MyInterval
                                    it.Categorie = c
                                    mCC.mCarte.mInterval.AddCategorie(it)
                                Next

                            End If
                            ' The colour scheme is reopened, then intervals or categories are
                            ' applied without redrawing, because drawing happens once after
                            ' positioning.
                            With CType(mCC.mCarte, SELRAZO.Carte.Base.Divers.IAttributable)
                                .OuvreSchemaCouleur(mCC.mCarte.mSchemaCouleur, False, False)
                                If .ValueType = Fonctions.TypeValeur.Numerique Then
                                    .AppliquerIntervallesSansRedraw()
                                ElseIf .ValueType = Fonctions.TypeValeur.Categorielle Then
                                    .AppliquerCategoriesSansRedraw()
                                End If
                            End With
                        End If
                    End If
                    mCC.mCarte.ReplaceALOrigineSansRedraw()

                    ' R1 is the subset's extent and R2 the full map's extent. R is 1 divided by
                    ' the larger ratio, so the relatively largest side is scaled to the full
                    ' extent. For R1 of 50 by 20 and R2 of 200 by 100, Rw is 0.25, Rh is 0.2 and R
                    ' is 4.
                    Dim R1 As MyRectangleF = mCC.mCarte.Bounds
                    Dim R2 As MyRectangleF = mCs.Bounds
                    Dim Rw As Double = R1.Width / R2.Width
                    Dim Rh As Double = R1.Height / R2.Height
                    Dim R As Double

                    If Rw > 1.0# Or Rh > 1.0# Then
                        R = 1.0# / Math.Max(Rw, Rh)
                    Else
                        R = 1.0# / Math.Max(Rw, Rh)
                    End If

                    mCC.mCarte.ChangeRapportSansRedraw(R, False, False)

                    ' Moves the scaled map to the full map's corner. Bounds are then read again
                    ' for centring.
                    mCC.mCarte.TranslateSansRedraw(R2.Left, R2.Top)

                    R1 = mCC.mCarte.Bounds

                    ' Centres on the spare room: with the 200 by 100 extent and a scaled map of
                    ' 200 by 80, the shift is 0 across and 10 down.
                    mCC.mCarte.TranslateSansRedraw((R2.Width - R1.Width) / 2.0#, (R2.Height - R1.Height) / 2.0#)


                    Info.Text = vbTab & "Region" & vbTab & "= " & NomFondCarte
                    Info.Text &= vbCrLf & vbTab & "Dessin de la carte"
                    Application.DoEvents()
                    Me.Invalidate(True)

                    ' Each layer is told to draw only what intersects, after which the map is
                    ' drawn once for export.
                    mCC.mCarte.mPolygones.IsDrawOnlyIntersect = True
                    mCC.mCarte.mReseaux.IsDrawOnlyIntersect = True
                    mCC.mCarte.mVilles.IsDrawOnlyIntersect = True
                    mCC.mCarte.mFlux.IsDrawOnlyIntersect = True
                    mCC.mCarte.mCercles.IsDrawOnlyIntersect = True

                    mCC.mCarte.ReDraw()
                    mCC.P.Invalidate()

                    Info.Text = vbTab & "Region" & vbTab & "= " & NomFondCarte
                    Info.Text &= vbCrLf & "Sauvegarde des fichiers ..."
                    Application.DoEvents()
                    Me.Invalidate(True)

                    Dim Rep As String = Me.Rep.Text

                    ' A library name typed as the folder is replaced by that library's path. Any
                    ' other text is used as a folder path.
                    If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Rep) Then Rep = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin(Rep)

                    Info.Text = Nothing
                    ' Files are named after the class in upper case, with backquotes turned into
                    ' apostrophes, then " - " and the prefix: class Nord with prefix pop gives
                    ' NORD - pop.bmp. Each format is written only if ticked.
                    If bmp.Checked Then
                        If Divers.ExportImage.Exporter(Rep & "\" & NomFondCarte.ToUpper.Replace("`", "'") & " - " & Pref.Text & ".bmp", mCC.mCarte) Then
                            Info.Text &= vbCrLf & vbTab & NomFondCarte.ToUpper.Replace("`", "'") & " - " & Pref.Text & ".bmp"
                            Application.DoEvents()
                            Me.Invalidate(True)
                            ImageFilename = Rep & "\" & NomFondCarte.ToUpper.Replace("`", "'") & " - " & Pref.Text & ".bmp"
                            P.Invalidate()
                        End If
                    End If

                    If jpg.Checked Then
                        If Divers.ExportImage.Exporter(Rep & "\" & NomFondCarte.ToUpper.Replace("`", "'") & " - " & Pref.Text & ".jpg", mCC.mCarte) Then
                            Info.Text &= vbCrLf & vbTab & NomFondCarte.ToUpper.Replace("`", "'") & " - " & Pref.Text & ".jpg"
                            Application.DoEvents()
                            Me.Invalidate(True)
                            ImageFilename = Rep & "\" & NomFondCarte.ToUpper.Replace("`", "'") & " - " & Pref.Text & ".jpg"
                            P.Invalidate()
                        End If
                    End If

                    ' A mic export is reported in Info but does not change ImageFilename.
                    If mic.Checked Then
                        If Divers.ExportImage.Exporter(Rep & "\" & NomFondCarte.ToUpper.Replace("`", "'") & " - " & Pref.Text & ".mic", mCC.mCarte) Then
                            Info.Text &= vbCrLf & vbTab & NomFondCarte.ToUpper.Replace("`", "'") & " - " & Pref.Text & ".mic"
                            Application.DoEvents()
                            Me.Invalidate(True)
                        End If
                    End If

                    P.Invalidate()

                    Application.DoEvents()
                    Me.Invalidate(True)


                    ' The stop request is only honoured after a class is fully exported, so the
                    ' current class is never left half saved.
                    If Interrupt Then

                        TInfo.Text = "Traitement interrompu !"
                        Info.Text = "Vous pouvez recommencer un traitement ou fermer la fenêtre."
                        Exit For
                    End If

                End If

            End If
        Next

        ' Runs on normal end, on interrupt and on the early exits when the table or mesh file is
        ' missing.
        Table.CloseTable()

        TInfo.Text = "Fin du traitement."

        IO.File.Delete(RenvoiFichier("TEMP._ListeClasses"))
        IO.File.Delete(RenvoiFichier("TEMP._ListeID"))

        ' Puts a fresh copy of the untouched clone back into the control, so it shows the whole
        ' map again.
        If Not mCC.mCarte Is Nothing Then
            mCC.mCarte.Dispose()
        End If
        mCC.mCarte = CType(mCs.Clone, SELRAZO.Carte.Base.MyCartes)
        mCC.mCarte.OpenPathMIGetMSH()
        mCC.mCarte.SetPictureBox(mCC)
        mCC.mCarte.ReDraw()
        mCC.p.Invalidate()
    End Function

    ''' <summary>
    ''' Draws the last exported image stretched to the control. The file is opened and released on
    ''' each paint, so the file is not held open between paints.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        If File.Exists(ImageFilename) Then
            Using Img As New Bitmap(ImageFilename)
                e.Graphics.DrawImage(Img, 0, 0, P.Width, P.Height)
            End Using
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        Interrupt = True
        Button6.Visible = False
    End Sub

#Region "Click Appliquer et cloturer"

    ''' <summary>
    ''' Shows the stop button only while Appliquer runs, then clears the lock and any pending stop
    ''' request so the next run starts clean.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        If IsLock Then Exit Sub
        IsLock = True
        Button6.Visible = True
        Appliquer()
        Button6.Visible = False
        IsLock = False
        Interrupt = False
    End Sub

    ''' <summary>
    ''' Does nothing while a run is in progress. Otherwise it removes every temporary table this
    ''' form can create, disposes the clone and closes with OK.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        If IsLock Then Exit Sub

        IO.File.Delete(RenvoiFichier("TEMP._TempAuto"))
        IO.File.Delete(RenvoiFichier("TEMP._ListeClasses"))
        IO.File.Delete(RenvoiFichier("TEMP._ListeID"))
        IO.File.Delete(RenvoiFichier("TEMP._ListeIDClasse"))

        If Not mCs Is Nothing Then mCs.Dispose()

        Me.DialogResult = DialogResult.OK
    End Sub

#End Region

#Region "Click bouton Parcourir"

    ''' <summary>
    ''' The chosen path replaces the folder only when the dialog is confirmed and the path is not
    ''' empty.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        FD.SelectedPath = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.Chemin("CARTES")
        Dim DR As DialogResult = FD.ShowDialog
        If FD.SelectedPath <> "" And DR = DialogResult.OK Then
            Rep.Text = FD.SelectedPath
        End If

    End Sub

#End Region


#Region "Cocher tout et Décocher tout"

    ''' <summary>
    ''' Only acts once a class list exists. IsLock is raised so that ticking many items does not
    ''' trigger an ID query for each, then its previous value is restored.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        If IsApplique Then
            Dim WasLock As Boolean = IsLock
            IsLock = True
            Dim I As Integer
            For I = 0 To ListeClasses.Items.Count - 1
                ListeClasses.Items(I).Checked = True
            Next
            IsLock = WasLock
        End If
    End Sub

    ''' <summary>
    ''' Same guard as ticking all: the lock stops ItemCheck from clearing and reloading the ID list
    ''' for each item.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        If IsApplique Then
            Dim WasLock As Boolean = IsLock
            IsLock = True
            Dim I As Integer
            For I = 0 To ListeClasses.Items.Count - 1
                ListeClasses.Items(I).Checked = False
            Next
            IsLock = WasLock
        End If
    End Sub

#End Region

#Region "Evènement choix de la classe"

    ''' <summary>
    ''' The choice is disabled while the scripts run, and the result decides whether later actions
    ''' are allowed.
    ''' </summary>
    Private Sub ListVar_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListVar.SelectedIndexChanged
        NbClasses.Text = "Nombre de classes: 0 pour " & mCs.Count.ToString & " zones"

        ListVar.Enabled = False
        Cursor.Current = Cursors.WaitCursor
        IsApplique = GetListeClasses()
        Cursor.Current = Cursors.Default
        ListVar.Enabled = True
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the item's state changes, so Checked = False here means the item is
    ''' being ticked. The ID list is cleared on every change, but IDs are queried only when a class
    ''' becomes ticked.
    ''' </summary>
    Private Sub ListeClasses_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ListeClasses.ItemCheck
        If IsLock Then Exit Sub
        NbID.Text = ""
        ListeIDClasse.Clear()

        Dim LVI As ListViewItem = ListeClasses.Items(e.Index)
        If IsApplique And LVI.Checked = False Then
            ListeClasses.Enabled = False
            Cursor.Current = Cursors.WaitCursor
            GetListeID(LVI.Text)
            Cursor.Current = Cursors.Default
            ListeClasses.Enabled = True

        End If

    End Sub

#End Region


End Class
End Namespace
