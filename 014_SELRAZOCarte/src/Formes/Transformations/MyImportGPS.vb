' Imports a text table of GPS readings into the current map, either as a layer of separate points
' or as a layer of polylines. The dialog's fields (file, longitude column, latitude column,
' optional ID column, angle unit) are filled by the second constructor or by the picker behind
' Button1, then read by OuvrePoints or OuvreChemins. Both imports reject a missing or empty file
' and character-typed coordinate columns. They then build a transform from a configured source
' projection into the map's projection, convert every row, and register the new layer under a name
' derived from the file name before saving it.
Imports Selrazo.Config
Imports Selrazo.Data
Imports Selrazo.Parseur

Namespace Formes.Transformations

''' <summary>
''' Control d'importation de points GPS.
''' ex de fichier GPS : gps.selrazo
''' 0	0	SudOuest	46.10723572	0.414191079	1	8.91431608850143E-17	-7.18904657102553	-28343.752311034	168442.273087241		-(SudOuest.Ouest()*dessinTransversal/10.) FAIRE dessinTransversal = Exp(Log(20.)+(-(SudOuest.Ouest()*dessinTransversal/10.)-Log(1.))\Log(1.1)*Log(1.2))\1
''' 1	0	SudOuest	46.1075366545107	0.413433014453081	1	8.91431608850143E-17	-7.18904657102553	-28267.0037748549	168417.688286136		-(SudOuest.Ouest()*dessinTransversal/10.) FAIRE dessinTransversal = Exp(Log(20.)+(-(SudOuest.Ouest()*dessinTransversal/10.)-Log(1.))\Log(1.1)*Log(1.2))\1
''' </summary>
Partial Public Class MyImportGPS
    ''' <summary>
    ''' Supplies, through its map, the destination projection, the origin bounds and the layer list
    ''' that both imports use.
    ''' </summary>
    Dim mCC As CartesControl

    ''' <summary>
    ''' Initializes a new instance of the <see cref="MyImportGPS"/> class.
    ''' </summary>
    ''' <param name="CC">The CC.</param>
    Public Sub New(ByVal CC As CartesControl)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' A Nothing argument is accepted here and leaves mCC unset. A map without a projection
        ' raises the warning and requests a close, because the imports need that projection as
        ' their destination.
        If CC IsNot Nothing Then
            If CC.mCarte.Projection Is Nothing Then
                Déclarations.LANGMESSAGES.GetAvertissement("Carte.95")
                Me.Close()
            End If
            mCC = CC
        End If
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="MyImportGPS"/> class.
    ''' </summary>
    ''' <param name="CC">The CC.</param>
    ''' <param name="Ta">The Ta.</param>
    Public Sub New(ByVal CC As CartesControl, ByVal Ta As Data.MyTable)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        If CC.mCarte.Projection Is Nothing Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.95")
            Me.Close()
        End If
        mCC = CC

        'Ici on initialise tous les controles de la boite de dialogue (ex : Me.TextBox1.Text=Machin
        Dim V As Parseur.MyVariables = Ta.VariablesAttributs
        ' The fields are pre-filled only when the table already declares both LONGITUDE and
        ' LATITUDE. VB's And evaluates both checks.
        If V.VariableExiste("LONGITUDE") And V.VariableExiste("LATITUDE") Then
            Me.Fichier.Text = Ta.Fichier
            Me.Longitude.Text = "LONGITUDE"
            Me.Latitude.Text = "LATITUDE"
        End If
    End Sub

    Private Sub MyGPS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim St As String
        ' Every enum name is listed so that the Enum.Parse calls in the imports can map the chosen
        ' text back to a unit. Decimal degrees is the default.
        For Each St In [Enum].GetNames(GetType(Parseur.GeoProjections.IProjection.UniteAngle))
            Angle.Items.Add(St)
        Next
        Angle.Text = Parseur.GeoProjections.IProjection.UniteAngle.DEGRESDECIMAUX.ToString
    End Sub

    ''' <summary>
    ''' Creates one MyVille per readable row, named "Point GPS n" where n is the 1-based row number,
    ''' all placed in one new layer.
    ''' </summary>
    Public Sub OuvrePoints()
        Dim indexLong, indexLat As Integer
        Dim T As New Data.MyTable
        indexLat = -1
        indexLong = -1
        If Not IO.File.Exists(Fichier.Text) Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.96", "FICHIER", Fichier.Text)
            Exit Sub
        End If
        T.Fichier = Fichier.Text
        ' The loop below runs from 1 to N, so a table with no rows has nothing to import and is
        ' reported instead.
        If T.N = 0 Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.148", "FICHIER", Fichier.Text)
            Exit Sub
        End If
        Dim TLect As String()
        Dim V As Parseur.MyVariables = T.VariablesAttributs
        ' These positions index into the text array returned for each row.
        indexLong = V.IndiceVariable(Longitude.Text)
        indexLat = V.IndiceVariable(Latitude.Text)

        Dim V1 As Parseur.MyVariable = V.Variable(Longitude.Text)
        ' A character-typed column is refused up front because each cell is assigned to a Double
        ' in the loop.
        If V1.mType = Parseur.MyVariable.TypeDeVariable.C Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.147")
            Exit Sub
        End If
        V1 = V.Variable(Latitude.Text)
        If V1.mType = Parseur.MyVariable.TypeDeVariable.C Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.147")
            Exit Sub
        End If

        Dim LaTrans As Parseur.GeoProjections.MyProjectionTransform
        LaTrans = New Parseur.GeoProjections.MyProjectionTransform
        ' The source starts from the projection returned by ProjByID(1000) through Clone. It is
        ' then marked as holding longitude/latitude pairs in the unit chosen in Angle.
        Dim ProjSource As Parseur.GeoProjections.IProjection = CType(Parseur.GeoProjections.Declarations.Projections.ProjByID(1000).Clone, Parseur.GeoProjections.IProjection)

        ProjSource.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES


        Try
            ' Enum.Parse throws on empty or unknown text, such as a value typed by hand, and in
            ' that case the unit falls back to decimal degrees.
            ProjSource.AngleUnite = [Enum].Parse(GetType(Parseur.GeoProjections.IProjection.UniteAngle), Angle.Text)
        Catch ex As Exception
            ProjSource.AngleUnite = Parseur.GeoProjections.IProjection.UniteAngle.DEGRESDECIMAUX
        End Try


        Dim ProjDest As Parseur.GeoProjections.IProjection = mCC.mCarte.Projection


        LaTrans.ProjectionSource = ProjSource
        LaTrans.ProjectionDestination = ProjDest


        ' The point layer's table refers to the same file as the source, and it imports the source
        ' variables, so row attributes stay available.
        Dim FVille As New COUCHES.MyVilles
        FVille.TableSELRAZO = New Data.MyTable
        FVille.TableSELRAZO.Fichier = T.Fichier
        FVille.Variables.AddImport(T.VariablesAttributs)
        FVille.SetParentCarte(mCC.mCarte)
        Dim FonctionVille As COUCHES.MyVille
        Dim X, Y As Double
        Dim TP As GeoProjections.MyTriPoint
        Dim rectDestOrigine As Parseur.GeoProjections.MyRectangleF = mCC.mCarte.OrigineBounds
        ' Any row whose cells fail the conversion to Double, or whose point fails to transform, is
        ' skipped by the empty Catch. The layer can therefore hold fewer points than rows, while
        ' IndexPostionDansFichier still keeps each point's original row number.
        For i As Integer = 1 To T.N
            TLect = T.RecupLigneTexte(i)
            Try
                X = TLect(indexLong)
                Y = TLect(indexLat)
                TP = New GeoProjections.MyTriPoint(X, Y)
                TP = LaTrans.Transform(TP)
                FonctionVille = New COUCHES.MyVille
                FonctionVille.IndexPostionDansFichier = i
                FonctionVille.Identifiant = "Point GPS " & i.ToString
                FonctionVille.Coord = TP
                FVille.AddIfNotExist(FonctionVille)
            Catch ex As Exception

            End Try
        Next

        Dim FileName As String = New IO.FileInfo(T.Fichier).Name
        ' This drops the extension of the file name: "gps.selrazo" gives "gps".
        Dim ShortName = IO.Path.GetFileNameWithoutExtension(FileName)
        Dim NomFichier As String = ShortName
        ' Finds a free layer key. For example, if "gps" and "gps1" are both taken, the loop stops
        ' at i=2 and the key is "gps2".
        If mCC.mCarte.mListeCouches.CleExiste(ShortName) Then
            Dim i As Integer = 1
            While mCC.mCarte.mListeCouches.CleExiste(ShortName & i.ToString)
                i = i + 1
            End While
            NomFichier = ShortName & i.ToString
        End If

        ' The layer is registered under the free key and then saved through that same key.
        mCC.mCarte.mListeCouches.Add(NomFichier, FVille)
        mCC.mCarte.mListeCouches.Item(NomFichier).SaveAs(NomFichier, mCC.mCarte, False, True)
    End Sub

    ''' <summary>
    ''' Builds polylines from consecutive rows. Rows sharing a value in the ID column form one
    ''' network, and without an ID column all rows form a single network called "Reseau 1". Each
    ''' network's attribute record is taken from its first row.
    ''' </summary>
    Public Sub OuvreChemins()
        Dim Fichier2, NomFichier As String
        Dim TLect As String()
        Dim indexLong, indexLat, indexIDReseau As Integer
        Dim M As MyTable
        M = New MyTable
        Dim ValeurId As String
        indexLat = -1
        indexLong = -1
        indexIDReseau = -1
        If Not IO.File.Exists(Fichier.Text) Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.96", "FICHIER", Fichier.Text)
            Exit Sub
        End If
        M.Fichier = Fichier.Text
        If M.N = 0 Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.148", "FICHIER", Fichier.Text)
            Exit Sub
        End If
        Dim V As Parseur.MyVariables = M.VariablesAttributs
        indexLong = V.IndiceVariable(Longitude.Text)
        indexLat = V.IndiceVariable(Latitude.Text)
        ' The ID column is optional. An empty or unknown name leaves indexIDReseau at -1, which
        ' selects single-network mode.
        If ID.Text <> "" Then
            If V.VariableExiste(ID.Text) Then indexIDReseau = V.IndiceVariable(ID.Text)
        End If

        Dim V1 As Parseur.MyVariable = V.Variable(Longitude.Text)
        If V1.mType = Parseur.MyVariable.TypeDeVariable.C Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.147")
            Exit Sub
        End If
        V1 = V.Variable(Latitude.Text)
        If V1.mType = Parseur.MyVariable.TypeDeVariable.C Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.147")
            Exit Sub
        End If

        Dim LaTrans As Parseur.GeoProjections.MyProjectionTransform
        LaTrans = New Parseur.GeoProjections.MyProjectionTransform


        Dim ProjSource As Parseur.GeoProjections.IProjection = CType(Parseur.GeoProjections.Declarations.Projections.ProjByID(1000).Clone, Parseur.GeoProjections.IProjection)
        ProjSource.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
        Try
            ProjSource.AngleUnite = [Enum].Parse(GetType(Parseur.GeoProjections.IProjection.UniteAngle), Angle.Text)
        Catch ex As Exception
            ProjSource.AngleUnite = Parseur.GeoProjections.IProjection.UniteAngle.DEGRESDECIMAUX
        End Try

        Dim ProjDest As Parseur.GeoProjections.IProjection = mCC.mCarte.Projection


        LaTrans.ProjectionSource = ProjSource
        LaTrans.ProjectionDestination = ProjDest


        Dim Reseaux As New COUCHES.MyReseaux
        Reseaux.TableSELRAZO = New MyTable
        ' The networks' table is written to a free temporary file with the source variables. That
        ' file is deleted once the layer has been saved.
        Fichier2 = Fonctions.GetFreeFile("TEMP", "TempCheminGPS", "selrazo")
        Reseaux.TableSELRAZO.NouveauFichier = Fichier2
        Reseaux.TableSELRAZO.InitTab(M.VariablesAttributs)
        Reseaux.Variables.AddImport(M.VariablesAttributs)
        Reseaux.SetParentCarte(mCC.mCarte)

        Dim Reseau As COUCHES.MyReseau = Nothing
        Dim FirstInstance As Boolean = False
        Dim X, Y As Double
        Dim TP As GeoProjections.MyTriPoint
        Dim rectDestOrigine As Parseur.GeoProjections.MyRectangleF = mCC.mCarte.OrigineBounds
        Dim i, IndexReseau As Integer
        IndexReseau = 1
        Dim firstValuesReseau As String()
        For i = 1 To M.N
            'On recupere la ligne du point en cours
            'Une ligne = les infomations d'un sommet du reseau en cours
            TLect = M.RecupLigneTexte(i)
            'Cas d'un reseau avec une cle variable (ex : vallee, matriochka de reseau) et donc un seul reseau a la fois dans le fichier
            If indexIDReseau > -1 Then
                ' Row 1 opens the first network and its values are kept as attributes. Later, a
                ' change in the ID value flags the start of a new network. For example, with IDs
                ' A, A, B, rows 1–2 form network A and row 3 closes A and opens B.
                If i = 1 Then
                    ValeurId = TLect(indexIDReseau)
                    firstValuesReseau = TLect
                    FirstInstance = False
                Else
                    If TLect(indexIDReseau) <> ValeurId Then
                        FirstInstance = True
                        ValeurId = TLect(indexIDReseau)
                    Else
                        FirstInstance = False
                    End If
                End If
                'Cas d'un reseau unique dans le fichier .selrazo
            Else
                If i = 1 Then
                    firstValuesReseau = TLect
                    FirstInstance = False
                Else
                    FirstInstance = False
                End If
            End If
            ' Closing a network writes its saved first row as the attribute record and adds the
            ' network. The current row then becomes the next network's first row. This happens
            ' before the current row's point is added, so that point goes into the new network,
            ' and IndexReseau moves on, giving B the position 2.
            If FirstInstance = True AndAlso Reseau IsNot Nothing Then
                V.SetValues(firstValuesReseau)
                Reseaux.TableSELRAZO.RempliTab(V, False)
                Reseaux.AddIfNotExist(Reseau)
                firstValuesReseau = TLect
                FirstInstance = False
                Reseau = Nothing
                IndexReseau = IndexReseau + 1
            End If
            Try

                ' A network is created only when none is open. Its identifier is the current ID
                ' value, or a fixed name in single-network mode.
                If Reseau Is Nothing Then
                    Reseau = New COUCHES.MyReseau
                    Reseau.IsDessine = True
                    Reseau.IndexPostionDansFichier = IndexReseau
                    If indexIDReseau > -1 Then
                        Reseau.Identifiant = ValeurId
                    Else
                        Reseau.Identifiant = "Reseau 1"
                    End If
                End If

                X = TLect(indexLong)
                Y = TLect(indexLat)
                TP = New GeoProjections.MyTriPoint(X, Y)
                TP = LaTrans.Transform(TP)
                ' Points are stored relative to the map's origin bounds, with the vertical axis
                ' flipped. For example, with Left=0, Width=1000 and X=250, x is 0.25; with Top=0,
                ' Height=500 and Y=100, y is 1−0.2=0.8. Rows that fail conversion are skipped, as
                ' in OuvrePoints.
                Reseau.mPts.Item("0").AddPoint((TP.X - rectDestOrigine.Left) / rectDestOrigine.Width, 1 - (TP.Y - rectDestOrigine.Top) / rectDestOrigine.Height, True)
            Catch ex As Exception

            End Try
        Next


        ' No ID change follows the last network, so it is flushed here the same way as inside the
        ' loop.
        If Reseau IsNot Nothing Then
            V.SetValues(firstValuesReseau)
            Reseaux.TableSELRAZO.RempliTab(V, False)
            Reseaux.AddIfNotExist(Reseau)
        End If
        ' The temporary table is finished and closed, and the source table is closed, before the
        ' layer is registered and saved.
        Reseaux.TableSELRAZO.RempliFin()
        Reseaux.TableSELRAZO.CloseTable()
        M.CloseTable()


        Dim FileName As String = New IO.FileInfo(M.Fichier).Name
        Dim ShortName = IO.Path.GetFileNameWithoutExtension(FileName)
        Dim ClefTable As String = ShortName
        ' Same free-key search as in OuvrePoints, for example "gps", then "gps1", "gps2" and so
        ' on.
        If mCC.mCarte.mListeCouches.CleExiste(ShortName) Then
            Dim Indice As Integer = 1
            While mCC.mCarte.mListeCouches.CleExiste(ShortName & Indice.ToString)
                Indice = Indice + 1
            End While
            ClefTable = ShortName & Indice.ToString
        End If

        mCC.mCarte.mListeCouches.Add(ClefTable, Reseaux)
        mCC.mCarte.mListeCouches.Item(ClefTable).SaveAs(ClefTable, mCC.mCarte, False, True)
        ' The temporary table file is removed only after SaveAs has run.
        If IO.File.Exists(Fichier2) Then IO.File.Delete(Fichier2)
    End Sub

    ''' <summary>
    ''' Imports the file as networks of linked points.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        OuvreChemins()
    End Sub

    ''' <summary>
    ''' Imports the file as separate points.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        OuvrePoints()
    End Sub


    ''' <summary>
    ''' Opens the column picker. Cancel leaves the current fields unchanged; otherwise the chosen
    ''' file and the longitude and latitude column names replace them.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim MMT As New Formes.Variables.MMTChoixLongLat
        Dim R As DialogResult = MMT.ShowDialog
        If R = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
        Fichier.Text = MMT.MmtOuvre1.Fichier
        Longitude.Text = MMT.LONGITUDE
        Latitude.Text = MMT.LATITUDE


    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
End Namespace
