' Imports a table of GPS longitude/latitude readings onto the open map, either as a layer of
' separate points or as a layer of paths. Both import routines follow the same sequence: check the
' file and its two numeric coordinate columns, build a transform from WGS_84 spherical coordinates
' in the chosen angle unit to the map's own projection, convert each row, then add the result to
' the map under an unused name and save it. The dialog's text boxes carry the file path and column
' names between the column-picking dialog, the optional constructor prefill and the import
' buttons. The map needs a projection already, since it is the transform's destination.
Imports SELRAZO.Parseur
Imports SELRAZO.Graph
Imports SELRAZO.Editeur.VariablesEditor
Imports SELRAZO.Requetes
Imports System.IO
Imports SELRAZO.Carte.Cartes
Imports SELRAZO.Parseur.GeoProjections.MyProjectionTransform
Imports SELRAZO.Parseur.GeoProjections

Namespace Formes.Transformations
Public Class MyImportGPS
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Map control whose map supplies the destination projection and origin rectangle, and whose
    ''' collections receive the new point or path layer.
    ''' </summary>
    Dim mCC As CartesControl

    Public Sub New(ByVal CC As CartesControl)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If CC.mCarte.mProjection Is Nothing Then
            MsgBox("Vous devez d'abord associer une projection à la carte avant d'essayer de positionner des coordonnées GPS", MsgBoxStyle.Information, "Coordonnées GPS")
            MyBase.Close()
        End If

        mCC = CC
    End Sub

    ''' <summary>
    ''' Same as the other constructor, but also prefills the file and column boxes from the given
    ''' table when it already has columns named exactly LONGITUDE and LATITUDE; otherwise the user
    ''' picks them.
    ''' </summary>
    Public Sub New(ByVal CC As CartesControl, ByVal Ta As SELRAZO.Data.MyTable)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If CC.mCarte.mProjection Is Nothing Then
            MsgBox("Vous devez d'abord associer une projection à la carte avant d'essayer de positionner des coordonnées GPS", MsgBoxStyle.Information, "Coordonnées GPS")
            MyBase.Close()
        End If

        mCC = CC

        Dim Vars As MyVariables = Ta.VariablesAttributs
        If Vars.VariableExiste("LONGITUDE") And Vars.VariableExiste("LATITUDE") Then
            Fichier.Text = Ta.Fichier
            Longitude.Text = "LONGITUDE"
            Latitude.Text = "LATITUDE"
        End If
    End Sub

    ''' <summary>
    ''' Fills the angle-unit list with every name of the UniteAngle enumeration and selects Degre;
    ''' the import routines parse the chosen name back into the enumeration.
    ''' </summary>
    Private Sub MyGPS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Unites As String
        ' récupération des unités angulaires existantes
        For Each Unites In [Enum].GetNames(GetType(IProjection.UniteAngle))
            Angle.Items.Add(Unites)
        Next

        Angle.Text = IProjection.UniteAngle.Degre.ToString
    End Sub

    ''' <summary>
    ''' Builds a point layer with one point per readable row; each point keeps the projected
    ''' coordinates as they are and gets an ID numbered by its row, so row 3 becomes "Point GPS 3".
    ''' </summary>
    Public Sub OuvrePoints()
        ' positionnement de l'extension de la carte
        Dim TaSELRAZO As New SELRAZO.Data.MyTable
        Dim Fichier2 As String
        Dim extension As FileInfo
        Dim i As Integer, iBoucle As Integer
        Dim j As Integer = -1
        Dim k As Integer = -1
        Dim ProjFin As IProjection, ProjDep As IProjection
        Dim OriginRect As MyRectangleF

        If File.Exists(Fichier.Text) = False Then
            MsgBox("Le fichier " & Fichier.Text & " n'existe pas.", MsgBoxStyle.Information, "Fichier introuvable")
            Exit Sub
        End If

        ' Assigning the path loads the table; N is then its row count, and zero means nothing
        ' usable was read.
        TaSELRAZO.Fichier = Fichier.Text

        If TaSELRAZO.N = 0 Then
            MsgBox("Le fichier " & Fichier.Text & " est vide ou n'est pas au bon format.", MsgBoxStyle.Information, "Fichier introuvable")
            Exit Sub
        End If

        Dim VarsTA As MyVariables = TaSELRAZO.VariablesAttributs
        ' Column positions are looked up by the names typed in the boxes; the checks below refuse
        ' columns of type C, which the message treats as non-numeric.
        j = VarsTA.IndiceVariable(Longitude.Text)
        k = VarsTA.IndiceVariable(Latitude.Text)

        Dim VarTa As MyVariable = VarsTA.Variable(Longitude.Text)
        If VarTa.mType = MyVariable.TypeDeVariable.C Then
            MsgBox("Les variables longitude et latitude doivent être de type numérique.", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If
        VarTa = VarsTA.Variable(Latitude.Text)
        If VarTa.mType = MyVariable.TypeDeVariable.C Then
            MsgBox("Les variables longitude et latitude doivent être de type numérique.", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If

        Dim Vn0 As New MyProjectionTransform
        ' The source projection is the WGS_84 entry switched to spherical coordinates, so each row
        ' is read as a longitude/latitude pair in the unit chosen in Angle.
        ProjDep = Declarations.Projections("WGS_84")
        ProjDep.TypeCoord = IProjection.TypeCoordonnees.Spherique
        Try
            ' A name that is not a UniteAngle member makes Parse throw, and the import then falls
            ' back to degrees.
            ProjDep.AngleUnite = System.Enum.Parse(GetType(IProjection.UniteAngle), Angle.Text)
        Catch ex As Exception
            ProjDep.AngleUnite = IProjection.UniteAngle.Degre
        End Try

        ProjFin = mCC.mCarte.mProjection

        Vn0.ProjectionSource = ProjDep
        Vn0.ProjectionDestination = ProjFin

        ' affectation des points dans une nouvelle ville
        Dim Vi As New SELRAZO.Carte.Couches.Points.MyVilles
        ' The new layer uses the source file as its table and imports its attribute columns; each
        ' point also records its row number in IndexPostionDansFichier.
        Vi.TaSELRAZO = New SELRAZO.Data.MyTable
        Vi.TaSELRAZO.Fichier = TaSELRAZO.Fichier
        Vi.Vars.AddImport(TaSELRAZO.VariablesAttributs)
        Vi.SetParentCarte(mCC.mCarte)


        OriginRect = mCC.mCarte.OriginSize
        Dim Ts As MyTriPoint
        Dim Points As String()
        Dim Vn As SELRAZO.Carte.Couches.Points.MyVille
        Dim v, x As Double

        For iBoucle = 1 To TaSELRAZO.N
            Points = TaSELRAZO.RecupLigneTexte(iBoucle)
            Try
                ' The text cells are converted implicitly to Double; a cell that cannot be
                ' converted throws, and the empty Catch drops that row only while the loop goes
                ' on.
                v = Points(j)
                x = Points(k)

                Ts = New MyTriPoint(v, x)
                Ts = Vn0.Transform(Ts)

                Vn = New SELRAZO.Carte.Couches.Points.MyVille
                Vn.IndexPostionDansFichier = iBoucle
                Vn.ID = "Point GPS " & iBoucle.ToString
                Vn.Coord = Ts
                Vi.Add(Vn)
            Catch ex As Exception

            End Try
        Next


        extension = New System.IO.FileInfo(TaSELRAZO.Fichier)
        ' This drops the extension of the file name, for example "trace.csv" becomes
        ' "trace".
        Fichier2 = Path.GetFileNameWithoutExtension(extension.Name)

        Dim NomDuChemin As String = Fichier2
        ' Picks a unique layer name: if "trace" is taken, suffixes 1, 2 and so on are tried in
        ' order, so with "trace" and "trace1" present the layer becomes "trace2".
        If mCC.mCarte.mVilles.CleExiste(Fichier2) Then
            iBoucle = 1
            While mCC.mCarte.mVilles.CleExiste(Fichier2 & iBoucle.ToString)
                iBoucle += 1
            End While
            NomDuChemin = Fichier2 & iBoucle.ToString
        End If

        mCC.mCarte.mVilles.Add(NomDuChemin, Vi)
        mCC.mCarte.mVilles(NomDuChemin).SaveAs(NomDuChemin, mCC.mCarte)

    End Sub
    ''' <summary>
    ''' Builds a path layer from the rows in file order. With an ID column chosen, consecutive rows
    ''' sharing an ID form one path and each change of ID closes the current path and starts
    ''' another, so IDs A, A, B, B, A give three paths A, B, A; without one, all rows form a single
    ''' path called "Reseau 1". Each path gets one attribute row, taken from the first row of its
    ''' group.
    ''' </summary>
    Public Sub OuvreChemins()
        ' positionnement de l'extension de la carte
        Dim TaSELRAZO As New SELRAZO.Data.MyTable
        Dim Fichier2 As String
        Dim extension As FileInfo
        Dim FichierTemp As String
        Dim i As Integer, iBoucle As Integer
        Dim j As Integer = -1
        Dim k As Integer = -1
        Dim h As Integer = -1
        Dim CleRes As String, CleResTemp As String = ""
        Dim MemeANG As Boolean = False
        Dim ProjFin As IProjection, ProjDep As IProjection
        Dim OriginRect As MyRectangleF
        Dim Reseau As Couches.Reseaux.MyReseau = Nothing
        Dim Reseaux As Couches.Reseaux.MyReseaux

        If File.Exists(Fichier.Text) = False Then
            MsgBox("Le fichier " & Fichier.Text & " n'existe pas.", MsgBoxStyle.Information, "Fichier introuvable")
            Exit Sub
        End If

        TaSELRAZO.Fichier = Fichier.Text

        If TaSELRAZO.N = 0 Then
            MsgBox("Le fichier " & Fichier.Text & " est vide ou n'est pas au bon format.", MsgBoxStyle.Information, "Fichier introuvable")
            Exit Sub
        End If

        Dim VarsTA As MyVariables = TaSELRAZO.VariablesAttributs
        j = VarsTA.IndiceVariable(Longitude.Text)
        k = VarsTA.IndiceVariable(Latitude.Text)
        ' h stays -1 when the ID box is empty or names no column, which turns grouping off.
        If ID.Text <> "" Then
            If VarsTA.VariableExiste(ID.Text) Then
                h = VarsTA.IndiceVariable(ID.Text)
            End If
        End If

        Dim VarTa As MyVariable = VarsTA.Variable(Longitude.Text)
        If VarTa.mType = MyVariable.TypeDeVariable.C Then
            MsgBox("Les variables longitude et latitude doivent être de type numérique.", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If
        VarTa = VarsTA.Variable(Latitude.Text)
        If VarTa.mType = MyVariable.TypeDeVariable.C Then
            MsgBox("Les variables longitude et latitude doivent être de type numérique.", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If

        Dim Vn0 As New MyProjectionTransform
        ProjDep = Declarations.Projections("WGS_84")
        ProjDep.TypeCoord = IProjection.TypeCoordonnees.Spherique
        Try
            ProjDep.AngleUnite = System.Enum.Parse(GetType(IProjection.UniteAngle), Angle.Text)
        Catch ex As Exception
            ProjDep.AngleUnite = IProjection.UniteAngle.Degre
        End Try

        ProjFin = mCC.mCarte.mProjection

        Vn0.ProjectionSource = ProjDep
        Vn0.ProjectionDestination = ProjFin

        ' affectation des points dans un nouveau réseau
        Reseaux = New Couches.Reseaux.MyReseaux
        Reseaux.TaSELRAZO = New SELRAZO.Data.MyTable
        ' Path attributes go to a fresh temporary file with the source columns; it gets one row
        ' per path through RempliTab, is finished with RempliFin and is closed before the layer is
        ' saved.
        FichierTemp = SELRAZO.Config.Fonctions.GetFreeFile("TEMP", "TempCheminGPS", "selrazo")
        Reseaux.TaSELRAZO.NouveauFichier = FichierTemp
        Reseaux.TaSELRAZO.InitTab(TaSELRAZO.VariablesAttributs)
        Reseaux.Vars.AddImport(TaSELRAZO.VariablesAttributs)
        Reseaux.SetParentCarte(mCC.mCarte)

        OriginRect = mCC.mCarte.OriginSize
        MemeANG = False
        ' i numbers the paths from 1 and is stored as each path's IndexPostionDansFichier,
        ' matching the order of rows in the temporary table.
        i = 1

        Dim Ts As MyTriPoint
        Dim Points As String(), VarsA As String() = Nothing
        Dim v, x As Double
        For iBoucle = 1 To TaSELRAZO.N
            Points = TaSELRAZO.RecupLigneTexte(iBoucle)
            ' MemeANG becomes True only on a row whose ID differs from the current group's key;
            ' the first row seeds the key and the attribute values VarsA.
            If h > -1 Then
                If iBoucle = 1 Then
                    CleResTemp = Points(h)
                    VarsA = Points
                    MemeANG = False
                Else
                    If Points(h) <> CleResTemp Then
                        MemeANG = True
                    Else
                        MemeANG = False
                    End If
                End If
            Else
                If iBoucle = 1 Then
                    VarsA = Points
                    MemeANG = False
                Else
                    MemeANG = False
                End If
            End If

            ' Closing a path writes its stored first-row values to the attribute table before
            ' adding the path, so table rows and paths stay in the same order; the current row
            ' then seeds the next group. This runs before the Try, so a row with unreadable
            ' coordinates still starts a new group.
            If MemeANG = True AndAlso Not Reseau Is Nothing Then
                VarsTA.SetValues(VarsA)
                Reseaux.TaSELRAZO.RempliTab(VarsTA)
                Reseaux.Add(Reseau)

                VarsA = Points
                CleResTemp = Points(h)
                MemeANG = False
                Reseau = Nothing
                i += 1
            End If

            Try
                ' A path is created on the first row of each group and named by that group's ID.
                If Reseau Is Nothing Then
                    Reseau = New Couches.Reseaux.MyReseau
                    Reseau.IsDessine = True
                    Reseau.IndexPostionDansFichier = i
                    If h > -1 Then
                        Reseau.ID = CleResTemp
                    Else
                        Reseau.ID = "Reseau 1"
                    End If
                End If

                v = Points(j)
                x = Points(k)

                Ts = New MyTriPoint(v, x)
                Ts = Vn0.Transform(Ts)

                ' Projected coordinates are stored relative to the map's origin rectangle, with Y
                ' flipped: with Left 0, Width 1000, Top 0 and Height 500, the point (250, 100)
                ' becomes (0.25, 0.8).
                Reseau.mPts("0").AddPoint((Ts.X - OriginRect.Left) / OriginRect.Width, 1 - (Ts.Y - OriginRect.Top) / OriginRect.Height, True)

            Catch ex As Exception

            End Try
        Next
        ' The last group is never closed inside the loop, so it is flushed here the same way.
        If Not Reseau Is Nothing Then
            VarsTA.SetValues(VarsA)
            Reseaux.TaSELRAZO.RempliTab(VarsTA)
            Reseaux.Add(Reseau)
        End If
        Reseaux.TaSELRAZO.RempliFin()
        Reseaux.TaSELRAZO.CloseTable()


        TaSELRAZO.CloseTable()

        extension = New System.IO.FileInfo(TaSELRAZO.Fichier)
        Fichier2 = Path.GetFileNameWithoutExtension(extension.Name)

        Dim NomDuChemin As String = Fichier2
        If mCC.mCarte.mReseaux.CleExiste(Fichier2) Then
            iBoucle = 1
            While mCC.mCarte.mReseaux.CleExiste(Fichier2 & iBoucle.ToString)
                iBoucle += 1
            End While
            NomDuChemin = Fichier2 & iBoucle.ToString
        End If

        mCC.mCarte.mReseaux.Add(NomDuChemin, Reseaux)
        mCC.mCarte.mReseaux(NomDuChemin).SaveAs(NomDuChemin, mCC.mCarte)

        ' The temporary attribute file is removed only after the layer has been saved.
        If File.Exists(FichierTemp) Then
            File.Delete(FichierTemp)
        End If

    End Sub

    ''' <summary>
    ''' Imports the file as paths.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        OuvreChemins()
    End Sub

    ''' <summary>
    ''' Imports the file as points.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        OuvrePoints()
    End Sub

    ''' <summary>
    ''' Lets the user pick a file and its longitude and latitude columns; cancelling leaves the
    ''' current entries unchanged.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim MMT As New SELRAZO.Carte.Formes.Variables.MMTChoixLongLat
        If MMT.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
        Fichier.Text = MMT.MmtOuvre1.Fichier
        Longitude.Text = MMT.LONGITUDE
        Latitude.Text = MMT.LATITUDE

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        MyBase.Close()
    End Sub
End Class
End Namespace
