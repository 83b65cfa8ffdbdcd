' Produces one exported map per class of a chosen attribute, working on a clone of the host
' control's map. The user picks a layer in ListeGR and a variable in ListVar. GetListeClasses then
' has the host copy the layer's table and run a generated script that writes the distinct classes
' to TEMP._ListeClasses and the (class, identifier) pairs to TEMP._ListeID. BindListe lists the
' classes for ticking, and ticking one shows its identifiers through GetListeID and BindListeID.
' Appliquer reads TEMP._ListeID and exports a map for each ticked class. Scripts and table copies
' are delegated through the Compile and CopieFicSansDecomp events, so without handlers no
' temporary table appears and IsApplique stays False.
Imports Selrazo.Windows.Forms
Imports System.IO
Imports Selrazo.Utilities.Fonctions
Imports Selrazo.Parseur
Namespace Formes
Partial Public Class Automate2
    Inherits MyToolBoxStyle
#Region "Déclarations"
    ''' <summary>
    ''' Set by the stop button, read by Appliquer after each class, and cleared by Button1_Click
    ''' once the run returns.
    ''' </summary>
    Private Interrupt As Boolean
    ''' <summary>
    ''' Set during a run, during closing and during bulk tick changes; while it is set, ItemCheck,
    ''' Run and Close return at once.
    ''' </summary>
    Private IsLock As Boolean
    ''' <summary>
    ''' Group name under which New adds the map to its own layer list; GetFreeGroupe may replace
    ''' "CARTE" with a name not already taken.
    ''' </summary>
    Private idCarte As String = "CARTE"
    ''' <summary>
    ''' Host control: it supplies the map to clone, the initially selected layer and the picture box
    ''' the clone draws into.
    ''' </summary>
    Private mCC As CartesControl
    ''' <summary>
    ''' Clone of the host's map; Appliquer reframes, draws and exports this object, and Button2
    ''' disposes it.
    ''' </summary>
    Private mCs As SELRAZO.Carte.Base.MyCartes
    Private mCouches As Carte.Couches.MyListeCouches
    ''' <summary>
    ''' Layer whose variables fill ListVar and whose objects Appliquer filters; it starts as the
    ''' host's selection and is replaced from mCouches when ListeGR changes.
    ''' </summary>
    Private mSelectedCouches As Carte.Couches.MyCoucheFactory
    ''' <summary>
    ''' True only after GetListeClasses succeeded for the current variable; it gates Appliquer, tick
    ''' all/none and identifier queries.
    ''' </summary>
    Private IsApplique As Boolean
    ''' <summary>
    ''' Path of the last exported picture; P_Paint draws it.
    ''' </summary>
    Public ImageFilename As String
#End Region
#Region "Evènements"
    ''' <summary>
    ''' The form checks for the script's output files straight after raising this, so a handler must
    ''' have finished running Code before it returns.
    ''' </summary>
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    ''' <summary>
    ''' Asks the host to copy table TabIn to TabOut; this form always passes an empty KeepVars.
    ''' </summary>
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)

#End Region
#Region "Init"
    Sub New(ByVal CC As CartesControl)
        MyBase.New()
        'Cet appel est requis par le concepteur.
        InitializeComponent()
        'Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        mCC = CC
        If mCC IsNot Nothing Then
            ' mCouches is the clone's layer list, so the groups listed in ListeGR come from the
            ' clone.
            mCs = CType(mCC.mCarte.Clone, Carte.Base.MyCartes)
            mCouches = mCs.mListeCouches
            ' Only when the list already has layers is its parent added to it as an extra,
            ' unlegended group; Appliquer takes this group out while drawing and Button2 removes
            ' it on close.
            If mCouches.Parent.Count > 0 Then

                idCarte = mCouches.GetFreeGroupe(idCarte)
                mCouches.Parent.Legendable = False
                mCouches.Add(idCarte, mCouches.Parent)
            End If
            ' The selection comes from the host control, not from the clone.
            mSelectedCouches = mCC.GetCoucheFactorySelected()
            mCs.OpenPathMIGetMSH()
        End If
    End Sub

    Private Sub Automate2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Without a selected layer that has variables, ListVar stays empty until a layer is chosen
        ' in ListeGR.
        If mSelectedCouches IsNot Nothing Then
            If mSelectedCouches.Variables IsNot Nothing Then
                ListeVariables()
            End If
        End If
        InitListeCouches()
        ' The output folder defaults to the "CARTES" library path.
        Rep.Text = Selrazo.Config.Déclarations.CONFIG.GENERAL.Libs("CARTES")
        ' Nothing can be applied until a variable has been chosen and its classes computed.
        IsApplique = False
    End Sub
    ''' <summary>
    ''' Lists the clone's layer keys, then shows the host's selected layer, or the first key when
    ''' nothing is selected.
    ''' </summary>
    Friend Sub InitListeCouches()
        ListeGR.Text = ""
        ListeGR.Items.Clear()
        For Each kvF As KeyValuePair(Of String, Carte.Couches.MyCoucheFactory) In mCouches
            ListeGR.Items.Add(kvF.Key)
        Next
        If mSelectedCouches IsNot Nothing Then
            ListeGR.Text = mSelectedCouches.NomCouche
        ElseIf ListeGR.Items.Count > 0 Then
            ListeGR.Text = CStr(ListeGR.Items(0))
        End If

    End Sub
#End Region

#Region "Evènements"
    Private Sub ListeGR_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListeGR.SelectedIndexChanged
        If mCouches Is Nothing Then Exit Sub
        ' Text that is not an existing key is ignored, leaving the current layer and its variables
        ' unchanged.
        If mCouches.CleExiste(ListeGR.Text) Then
            mSelectedCouches = mCouches(ListeGR.Text)
            ListeVariables()
        End If
    End Sub

    ''' <summary>
    ''' Refills ListVar with the selected layer's variable names in index order; BeginUpdate and
    ''' EndUpdate keep the list from redrawing after each item.
    ''' </summary>
    Private Function ListeVariables()
        ListVar.BeginUpdate()
        ListVar.Items.Clear()
        Dim var As String = ""
        If mSelectedCouches.IDIndex > -1 Then
            var = mSelectedCouches.TableSELRAZO.mVariables(mSelectedCouches.IDIndex).Nom
        End If
        For I As Integer = 0 To mSelectedCouches.Variables.Count - 1
            Dim Nom As String = mSelectedCouches.Variables(I).Nom
            ListVar.Items.Add(Nom)
        Next
        ListVar.EndUpdate()
    End Function
    ''' <summary>
    ''' Checks the layer and variable, has the host build the class tables, lists the classes and
    ''' returns True only if TEMP._ListeClasses exists afterwards. A False result leaves IsApplique
    ''' False.
    ''' </summary>
    Function GetListeClasses() As Boolean
        Dim Var As String
        Dim VarV As Carte.Base.Variables.MyVariable
        ' IDIndex selects the variable that identifies the zones; v being Nothing means no
        ' identifier has been set.
        Dim Idx As Integer = mSelectedCouches.IDIndex
        Dim v As Carte.Base.Variables.MyVariable = mSelectedCouches.Variables(Idx)
        If v Is Nothing Then
            MsgBox("Pour pouvoir lancer une automatisation, vous devez sélectionner une variable" & vbCrLf & _
                 "comme identifiant des zones. Pour cela, vous devez fermer cette fenêtre.", MsgBoxStyle.Information, "Réessayez")
            Return False
        End If

        ' The class variable must be a column of the table behind the layer, because the script
        ' sorts and groups that table by it.
        If mSelectedCouches.TableSELRAZO.VariablesAttributs().VariableExiste(ListVar.Text) = False Then
            MsgBox("Vous devez sélectionner une variable appartenant" & vbCrLf & _
                   "à la table associée au fond de carte !", MsgBoxStyle.Information, "Réessayez")
            Return False
        End If
        VarV = mSelectedCouches.Variables.Variable(ListVar.Text)
        ' Every distinct numeric value becomes its own class; choosing Cancel returns False before
        ' any file is touched.
        If MyVariable.IsTypeNumeric(VarV.mType) Then
            Dim Rép As MsgBoxResult = MsgBox("La variable sélectionnée est de type numérique." & vbCrLf & _
                   "Cela peut générer un grand nombre de classes." & vbCrLf & _
                   "Voulez-vous continuer ?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, "Réessayez")
            If Rép = MsgBoxResult.Cancel Then Return False
        End If
        Var = v.Nom

        ' Old outputs are deleted first, so the existence test at the end reflects this run only.
        File.Delete(Selrazo.Config.Fonctions.RenvoiFichier("TEMP._ListeClasses", ".selrazo", False))
        File.Delete(Selrazo.Config.Fonctions.RenvoiFichier("TEMP._ListeID", ".selrazo", False))
        ' The script sorts and edits TEMP._TempAuto, the host's copy of the table, rather than the
        ' table's own file.
        RaiseEvent CopieFicSansDecomp(mSelectedCouches.TableSELRAZO.Fichier, "TEMP._TempAuto", "")

        ' The script sorts the copy by the class variable and sets _K_ = 1 on every row. The first
        ' STAT sums _K_ per class into TEMP._ListeClasses, one row per class. The second STAT sums
        ' it per class and identifier into TEMP._ListeID.
        Dim SELRAZOCode As String = "Proc TRI ;" & vbCrLf
        SELRAZOCode &= "  Table TEMP._TempAuto ;" & vbCrLf
        SELRAZOCode &= "  By " & ListVar.Text & " ;" & vbCrLf
        SELRAZOCode &= "Finproc ;" & vbCrLf
        SELRAZOCode &= "Tab TEMP._TempAuto ;" & vbCrLf
        SELRAZOCode &= "  Ouvre TEMP._TempAuto ;" & vbCrLf
        SELRAZOCode &= "  _K_ = 1 ;" & vbCrLf
        SELRAZOCode &= "Fintab ;" & vbCrLf
        SELRAZOCode &= "Proc STAT ;" & vbCrLf
        SELRAZOCode &= "  Table TEMP._TempAuto ;" & vbCrLf
        SELRAZOCode &= "  Var _K_ ;" & vbCrLf
        SELRAZOCode &= "  Class " & ListVar.Text & " ;" & vbCrLf
        SELRAZOCode &= "  TabOut TEMP._ListeClasses ;" & vbCrLf
        SELRAZOCode &= "  Fonctions SUM ;" & vbCrLf
        SELRAZOCode &= "Finproc ;" & vbCrLf
        SELRAZOCode &= "Proc STAT ;" & vbCrLf
        SELRAZOCode &= "  Table TEMP._TempAuto ;" & vbCrLf
        SELRAZOCode &= "  Var _K_ ;" & vbCrLf
        ' Grouping by both variables gives one row per (class, identifier) pair; GetListeID
        ' filters these rows and Appliquer reads them into ClasseDe.
        SELRAZOCode &= "  Class " & ListVar.Text & " " & Var & " ;" & vbCrLf
        SELRAZOCode &= "  TabOut TEMP._ListeID ;" & vbCrLf
        SELRAZOCode &= "  Fonctions SUM ;" & vbCrLf
        SELRAZOCode &= "Finproc ;" & vbCrLf
        RaiseEvent Compile(SELRAZOCode, False, False)
        ' Only the working copy is removed; both output tables stay for GetListeID and Appliquer
        ' until Button2 deletes them.
        File.Delete(Selrazo.Config.Fonctions.RenvoiFichier("TEMP._TempAuto", ".selrazo", False))
        If System.IO.File.Exists(Selrazo.Config.Fonctions.RenvoiFichier("TEMP._ListeClasses", ".selrazo", False)) Then BindListe()
        Return System.IO.File.Exists(Selrazo.Config.Fonctions.RenvoiFichier("TEMP._ListeClasses", ".selrazo", False))
    End Function
    ''' <summary>
    ''' Loads TEMP._ListeClasses into ListeClasses, rows 1 to N, and clears the identifier list,
    ''' which belonged to the previous class list.
    ''' </summary>
    Private Function BindListe()

        ListeClasses.BeginUpdate()
        ListeClasses.Items.Clear()
        ListeIDClasse.Items.Clear()
        Dim TableSelrazo As New Selrazo.Data.MyTable
        TableSelrazo.Fichier = Selrazo.Config.Fonctions.RenvoiFichier("TEMP._ListeClasses", ".selrazo", False)
        ' Compares the number of classes with the number of zones in the clone.
        NbClasses.Text = "Nombre de classes: " & TableSelrazo.N.ToString & " pour " & mCs.Count.ToString & " zones"
        ListeClasses.Columns.Clear()
        ListeClasses.Columns.Add(Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.ListeClasses"), ListeClasses.Width - 30, System.Windows.Forms.HorizontalAlignment.Left)
        For I As Integer = 1 To TableSelrazo.N
            Dim L() As String = TableSelrazo.RecupLigneTexte(I)
            ' The first field of each row is the class label; GetListeID and Appliquer compare
            ' against this text.
            Dim LV As New System.Windows.Forms.ListViewItem(L(0))
            ListeClasses.Items.Add(LV)
        Next
        TableSelrazo.CloseTable()
        ListeClasses.EndUpdate()
    End Function
    ''' <summary>
    ''' Lists the identifiers of one class. When TEMP._ListeID is missing, Exit Function returns the
    ''' Boolean default, False, without running a query.
    ''' </summary>
    Function GetListeID(ByVal Classe As String) As Boolean
        If File.Exists(Selrazo.Config.Fonctions.RenvoiFichier("TEMP._ListeID", ".selrazo", False)) = False Then Exit Function
        Dim SELRAZOCode As String = "Tab TEMP._ListeIDClasse ;" & vbCrLf
        SELRAZOCode &= "  Ouvre TEMP._ListeID ;" & vbCrLf

        Dim v As Carte.Base.Variables.MyVariable = mSelectedCouches.Variables(mSelectedCouches.IDIndex)
        Dim Atr As Carte.Base.Variables.MyVariable = mSelectedCouches.Variables.Variable(ListVar.Text)
        ' Numeric classes are compared unquoted with a dot as separator, so "2,5" becomes 2.5;
        ' other classes are wrapped in single quotes.
        If MyVariable.IsTypeNumeric(Atr.mType) Then
            SELRAZOCode &= "  Where " & ListVar.Text & " = " & Classe.Replace(",", ".") & " ;" & vbCrLf
        Else
            SELRAZOCode &= "  Where " & ListVar.Text & " = " & Chr(39) & Classe & Chr(39) & " ;" & vbCrLf
        End If
        ' Only the identifier column is kept, so BindListeID's first field is the identifier.
        SELRAZOCode &= "  Keep " & v.Nom & " ;" & vbCrLf
        SELRAZOCode &= "Fintab ;" & vbCrLf
        ' Deleting the previous class's output lets the existence test below tell whether this
        ' query produced a table.
        File.Delete(Selrazo.Config.Fonctions.RenvoiFichier("TEMP._ListeIDClasse", ".selrazo", False))
        RaiseEvent Compile(SELRAZOCode, False, False)
        If File.Exists(Selrazo.Config.Fonctions.RenvoiFichier("TEMP._ListeIDClasse", ".selrazo", False)) Then BindListeID()
        Return File.Exists(Selrazo.Config.Fonctions.RenvoiFichier("TEMP._ListeIDClasse", ".selrazo", False))
    End Function
    ''' <summary>
    ''' Loads TEMP._ListeIDClasse into ListeIDClasse, taking the first field of rows 1 to N.
    ''' </summary>
    Private Function BindListeID()

        ListeIDClasse.BeginUpdate()
        ListeIDClasse.Items.Clear()
        Dim TableSelrazo As New Selrazo.Data.MyTable
        TableSelrazo.Fichier = Selrazo.Config.Fonctions.RenvoiFichier("TEMP._ListeIDClasse", ".selrazo", False)
        ' The count is compared with the number of objects in the selected layer.
        NbID.Text = "Nombre d'ID dans la classe: " & TableSelrazo.N.ToString & " sur " & mSelectedCouches.Count.ToString & " zones"
        For I As Integer = 1 To TableSelrazo.N
            Dim L() As String = TableSelrazo.RecupLigneTexte(I)
            Dim LV As New System.Windows.Forms.ListViewItem(L(0))
            ListeIDClasse.Items.Add(LV)
        Next
        TableSelrazo.CloseTable()
        ListeIDClasse.EndUpdate()
    End Function

    ''' <summary>
    ''' One map a ticked class: the chosen layer of the copy mCs keeps only the objects whose
    ''' identifier TEMP._ListeID puts in that class, the view is fitted to them (and, with Ana, the
    ''' layer's classes are computed again on them), and the map is written to Rep as
    ''' "CLASS - suffix" in each ticked format; the preview shows the last image written. The
    ''' layer gets all its objects, its classes and the view back at the end. Interrupt is read
    ''' after each class; DoEvents lets its button be clicked.
    ''' </summary>
    Public Sub Appliquer()
        ' Runs only after a class list has been built.
        If IsApplique = False OrElse mSelectedCouches Is Nothing Then Exit Sub
        Dim Fichier As String = Selrazo.Config.Fonctions.RenvoiFichier("TEMP._ListeID", ".selrazo", False)
        If Not File.Exists(Fichier) Then Exit Sub

        ' Class of each identifier, from the (class, identifier) rows of TEMP._ListeID.
        Dim Table As New Selrazo.Data.MyTable
        Table.Fichier = Fichier
        ' Both columns are found by name, since TEMP._ListeID holds the class and identifier
        ' columns together.
        Dim iColID As Integer = Table.VariablesAttributs.IndiceVariable(mSelectedCouches.Variables(mSelectedCouches.IDIndex).Nom)
        Dim iColClasse As Integer = Table.VariablesAttributs.IndiceVariable(ListVar.Text)
        Dim ClasseDe As New Dictionary(Of String, String)
        For J As Integer = 1 To Table.N
            Dim Ligne() As String = Table.RecupLigneTexte(J)
            ' An identifier listed under several classes keeps the class of its last row;
            ' identifiers missing from the table never appear on any map.
            ClasseDe(Ligne(iColID)) = Ligne(iColClasse)
        Next
        Table.CloseTable()

        ' A library name typed in the folder box stands for its folder.
        Dim Dossier As String = Rep.Text
        ' NomExist checks whether the text is a library name; any other text is used as a path.
        If Selrazo.Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(Dossier) Then Dossier = Selrazo.Config.Déclarations.CONFIG.GENERAL.Libs(Dossier)

        ' The group added in New is mCs itself: it stays out of the list while the map is drawn
        ' and saved, since it would draw and write the map inside itself.
        Dim IsGroupe As Boolean = mCouches.CleExiste(idCarte)
        If IsGroupe Then mCouches.RemoveCarte(idCarte)
        mCs.SetPictureBox(mCC)
        ' A snapshot of the objects, a clone of the intervals, and the view, zoom and intersect
        ' setting, so the end of the run can restore them whatever happens to the classes.
        Dim Tous As New List(Of Carte.Couches.MyCoucheItemFactory)(mSelectedCouches)
        Dim IntervallesTous As Carte.Base.Discretisation.MyIntervals = CType(mSelectedCouches.Intervals.Clone, Carte.Base.Discretisation.MyIntervals)
        Dim BoundsTous As Parseur.GeoProjections.MyRectangleF = mCs.Bounds
        Dim ZoomTous As Double = mCs.ZoomFactor
        Dim IsIntersectTous As Boolean = mCs.mListeCouches.IsDrawOnlyIntersect

        For Each LV As System.Windows.Forms.ListViewItem In ListeClasses.Items
            ' Only ticked classes are processed, in list order.
            If Not LV.Checked Then Continue For
            Dim Classe As String = LV.Text
            TInfo.Text = "Traitement en cours, patientez ..."
            Info.Text = vbTab & "Region" & vbTab & "= " & Classe & vbCrLf & vbTab & "Constitution du fond de carte"
            System.Windows.Forms.Application.DoEvents()

            ' The layer is refilled from the snapshot for each class, so filtering always starts
            ' from the full set.
            mSelectedCouches.Clear()
            For Each It As Carte.Couches.MyCoucheItemFactory In Tous
                Dim C As String = Nothing
                If ClasseDe.TryGetValue(It.Identifiant, C) AndAlso C = Classe Then mSelectedCouches.Add(It)
            Next
            ' A class with no matching object writes no file and skips the Interrupt check below.
            If mSelectedCouches.Count = 0 Then Continue For
            ' The identifier index is rebuilt only when the filtered layer is the map object
            ' itself.
            If mSelectedCouches Is mCs Then mCs.ConstruitIDIndex()
            mSelectedCouches.ReBuildSpatialIndex()

            Info.Text = vbTab & "Region" & vbTab & "= " & Classe & vbCrLf & vbTab & "Calculs des analyses"
            System.Windows.Forms.Application.DoEvents()
            ' Analyses are recomputed only if the layer already has intervals and not every value
            ' is missing. Numeric layers rebuild their intervals from the remaining values; other
            ' layers reapply their categories.
            If Ana.Checked AndAlso mSelectedCouches.Intervals.Count > 0 AndAlso Not mSelectedCouches.IsAllMissingValues Then
                If mSelectedCouches.ValueType = Fonctions.TypeValeur.Numerique Then
                    mSelectedCouches.Intervals.ChangeTableau(mSelectedCouches.GetVecteurValeur())
                    mSelectedCouches.AppliquerIntervallesSansRedraw()
                Else
                    mSelectedCouches.AppliquerCategoriesSansRedraw()
                End If
            End If

            ' The class's objects fill the frame of the whole map, centred, keeping their aspect:
            ' the view is scaled about the picture origin, which scales their box S by R, then
            ' moved so that box sits in the middle of the map's frame.
            mCs.Bounds = BoundsTous
            ' Each class is measured from the whole-map view, not from the previous class's
            ' reframed view.
            mCs.ZoomFactor = ZoomTous
            Dim S As RectangleF = mCs.GetBoundsPBoxFromReelCoordonnees(mSelectedCouches.GetReelBounds())
            ' A box without width or height, such as a single point, keeps the whole-map view.
            If S.Width > 0 AndAlso S.Height > 0 Then
                ' With a 800 x 600 frame and a 200 x 100 box, the ratios are 0.25 and about 0.167,
                ' so R = 4. The box becomes 800 x 400 and is offset 100 from the frame's top.
                Dim R As Double = 1.0# / Math.Max(S.Width / BoundsTous.Width, S.Height / BoundsTous.Height)
                mCs.ChangeRapportSansRedraw(R, False, False)
                mCs.TranslateSansRedraw(BoundsTous.X + (BoundsTous.Width - S.Width * R) / 2.0# - S.X * R, BoundsTous.Y + (BoundsTous.Height - S.Height * R) / 2.0# - S.Y * R)
            End If

            Info.Text = vbTab & "Region" & vbTab & "= " & Classe & vbCrLf & vbTab & "Dessin de la carte"
            System.Windows.Forms.Application.DoEvents()
            ' Only objects intersecting the view are drawn for the export.
            mCs.mListeCouches.IsDrawOnlyIntersect = True
            mCs.ReDraw()

            ' File name: the class in upper case with ` made ', then " - " and the suffix; class
            ' "nord" with suffix "v1" gives "NORD - v1.bmp".
            Dim Nom As String = IO.Path.Combine(Dossier, Classe.ToUpper.Replace("`", "'") & " - " & Pref.Text)
            Info.Text = "Sauvegarde des fichiers ..."
            ' Formats are tried in the order bmp, jpg, png, mic.
            Dim Formats As New Dictionary(Of String, Boolean) From {{".bmp", bmp.Checked}, {".jpg", jpg.Checked}, {".png", png.Checked}, {".mic", mic.Checked}}
            For Each Ext As KeyValuePair(Of String, Boolean) In Formats
                ' A format whose Exporter call returns False is left out of the listed names and
                ' does not change the preview.
                If Ext.Value AndAlso Divers.ExportImage.Exporter(Nom & Ext.Key, mCs, False) Then
                    Info.Text &= vbCrLf & vbTab & IO.Path.GetFileName(Nom & Ext.Key)
                    ' A map file has no picture to preview.
                    If Ext.Key <> ".mic" Then ImageFilename = Nom & Ext.Key
                    P.Invalidate()
                    System.Windows.Forms.Application.DoEvents()
                End If
            Next

            ' Checked only after the class's files are written, so the current class always
            ' completes.
            If Interrupt Then
                TInfo.Text = "Traitement interrompu !"
                Info.Text = "Vous pouvez recommencer un traitement ou fermer la fenêtre."
                Exit For
            End If
        Next
        If Not Interrupt Then TInfo.Text = "Fin du traitement."

        ' Restores the full layer, its intervals and symbols, the view and the intersect setting,
        ' then puts the group back under the same name.
        mSelectedCouches.Clear()
        mSelectedCouches.AddRange(Tous)
        If mSelectedCouches Is mCs Then mCs.ConstruitIDIndex()
        mSelectedCouches.ReBuildSpatialIndex()
        mSelectedCouches.Intervals = IntervallesTous
        If IntervallesTous.Count > 0 Then
            If mSelectedCouches.ValueType = Fonctions.TypeValeur.Numerique Then
                mSelectedCouches.AppliquerIntervallesSansRedraw()
            Else
                mSelectedCouches.AppliquerCategoriesSansRedraw()
            End If
        End If
        mCs.Bounds = BoundsTous
        mCs.ZoomFactor = ZoomTous
        mCs.mListeCouches.IsDrawOnlyIntersect = IsIntersectTous
        If IsGroupe Then mCouches.Add(idCarte, mCs)
    End Sub

    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        ' Before the first export ImageFilename is Nothing and File.Exists is False, so nothing is
        ' painted.
        If File.Exists(ImageFilename) Then
            ' The Using block disposes the Bitmap after drawing, releasing its hold on the file so
            ' a later export can overwrite it.
            Using Bmp As New Bitmap(ImageFilename)
                e.Graphics.Clear(Color.White)
                e.Graphics.DrawImage(Bmp, 0, 0, P.Width, P.Height)
            End Using
        End If
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Hiding the button lets the stop request be made only once per run.
        Interrupt = True
        Button6.Visible = False
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' DoEvents during a run lets clicks through, and IsLock stops them from starting a second
        ' run.
        If IsLock = True Then Exit Sub
        IsLock = True
        Button6.Visible = True
        Appliquer()
        Button6.Visible = False
        IsLock = False
        ' Interrupt is cleared only after the run returns, so a stop request never carries over to
        ' the next run.
        Interrupt = False
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' While a run holds IsLock, closing is refused.
        If IsLock = True Then Exit Sub
        IsLock = True
        ' Deletes all four temporary tables, removes the group added in New and disposes the clone
        ' before returning OK.
        File.Delete(Selrazo.Config.Fonctions.RenvoiFichier("TEMP._TempAuto", ".selrazo", False))
        File.Delete(Selrazo.Config.Fonctions.RenvoiFichier("TEMP._ListeClasses", ".selrazo", False))
        File.Delete(Selrazo.Config.Fonctions.RenvoiFichier("TEMP._ListeID", ".selrazo", False))
        File.Delete(Selrazo.Config.Fonctions.RenvoiFichier("TEMP._ListeIDClasse", ".selrazo", False))
        If mCouches IsNot Nothing AndAlso mCouches.CleExiste(idCarte) Then
            mCouches.RemoveCarte(idCarte)
        End If
        If mCs IsNot Nothing Then mCs.Dispose()
        IsLock = False

        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' The dialog always opens on the "CARTES" library; Rep changes only on OK with a non-empty
        ' path.
        FD.SelectedPath = Selrazo.Config.Déclarations.CONFIG.GENERAL.Libs("CARTES")
        Dim Resultat As System.Windows.Forms.DialogResult = FD.ShowDialog()
        If FD.SelectedPath <> "" And Resultat = System.Windows.Forms.DialogResult.OK Then Rep.Text = FD.SelectedPath
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If IsApplique = False Then Exit Sub
        ' IsLock stops ItemCheck from running one identifier query per item. A run in progress
        ' keeps its own lock.
        Dim WasLock As Boolean = IsLock
        IsLock = True
        For I As Integer = 0 To ListeClasses.Items.Count - 1
            ListeClasses.Items(I).Checked = True
        Next
        IsLock = WasLock
    End Sub
    ''' <summary>
    ''' Unticks every class, under the same lock handling as Button3.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        If IsApplique = False Then Exit Sub
        Dim WasLock As Boolean = IsLock
        IsLock = True
        For I As Integer = 0 To ListeClasses.Items.Count - 1
            ListeClasses.Items(I).Checked = False
        Next
        IsLock = WasLock
    End Sub

    Private Sub ListVar_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListVar.SelectedIndexChanged
        ' The count is reset before the query, and ListVar is disabled so no other variable can be
        ' chosen while the host runs the script.
        NbClasses.Text = "Nombre de classes: 0 pour " & mCs.Count.ToString & " zones"
        ListVar.Enabled = False
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        IsApplique = GetListeClasses()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ListVar.Enabled = True
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the state changes, so LV.Checked being False means the item is being
    ''' ticked. Identifiers are queried only on ticking, and ListView.Clear removes the columns as
    ''' well as the items.
    ''' </summary>
    Private Sub ListeClasses_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ListeClasses.ItemCheck
        If IsLock = True Then Exit Sub
        NbID.Text = ""
        ListeIDClasse.Clear()
        Dim LV As System.Windows.Forms.ListViewItem = ListeClasses.Items(e.Index)
        If IsApplique = True And LV.Checked = False Then
            ListeClasses.Enabled = False
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            GetListeID(LV.Text)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ListeClasses.Enabled = True
        End If
    End Sub

#End Region

End Class
End Namespace
