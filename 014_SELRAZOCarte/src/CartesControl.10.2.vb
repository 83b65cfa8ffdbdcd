' Loads, converts and saves point, circle and network layers for the map control, and starts the
' polygon tools (cartogram, line simplification, Voronoi, new polygon group). Imports read a
' table, find the coordinate and ID columns, project each row into the map projection when a
' transform exists, and fill a new layer registered under a unique name. A temporary file named
' TEMP.ImportPoints is shared by the import routines: the source is copied there, an ID column may
' be added to it, and it is then copied onto the layer's own attribute table. Most entry points
' require mCarte, and several read the selected object type and group from mPanelDC. With Option
' Strict Off, values such as the numeric arc distance are converted to strings implicitly.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports SELRAZO.Utilities
Imports SELRAZO.Parseur.MyVariable
Imports SELRAZO.Config.CONFIG
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Drawing
Imports SELRAZO.Utilities.MathFormule
Imports SELRAZO.Data
Imports SELRAZO.Carte.Formes
Imports SELRAZO.Parseur
Imports SELRAZO.Graph.ProjFonctions
Imports SELRAZO.Config
Imports SELRAZO.Carte.Base
Imports SELRAZO.Graph
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Fonctions
Imports SELRAZO.Carte.Formes.Dessin
Imports SELRAZO.Editeur.LuaEditor
Imports SELRAZO.Carte.Formes.Variables

Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements Base.Divers.ICarteControl

#Region "Propriétes d'accès aux composants"

#End Region

#Region "Cercles, Villes, Caroyages, Regressions spatiales"
    ''' <summary>
    ''' Writes a network to a user-chosen .msh file, then rebuilds the attribute table next to it.
    ''' The rebuilt table keeps each existing column and adds origin node, destination node and
    ''' distance, with a new layer opened from the result.
    ''' </summary>
    Private Sub EnregistrerReseauxSous(ByVal Rs As Couches.Reseaux.MyReseaux)
        Dim SF As New SELRAZO.Windows.Forms.Librairies.SaveFile
        SF.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        SF.Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
        SF.IsValideNameCouche = True

        If (SF.ShowDialog() = DialogResult.OK) Then
            ' The extension is dropped so every companion file shares one base path, e.g.
            ' "reseau.msh" gives "reseau", then "reseau.msh" and the table beside it.
            Dim PathIn As String = SF.FileName.Substring(0, SF.FileName.LastIndexOf("."))

            Dim MyMIGtoMSHs As New Formats.MSH.MyMIGtoMSH
            AddHandler MyMIGtoMSHs.Infolog, AddressOf onInfoLog
            Try
                Dim MaxNOri, MaxNDest As Integer
                MaxNDest = 0
                MaxNOri = 0

                'Savoir la longueur max du nom du noeud pour le dimentionnement 
                'du champ, pour le format Cynorel
                For i As Integer = 0 To Rs.Count - 1
                    ' Positions are 1-based so that arc i matches table row i + 1, which the row
                    ' loop below reads back through Rs.Item(i - 1).
                    Rs.Item(i).IndexPostionDansFichier = i + 1
                    ' The longest origin and destination names set the widths of the two character
                    ' columns, so no node name is cut off.
                    If MaxNOri < Rs.Item(i).mNoeudOri.Length Then MaxNOri = Rs.Item(i).mNoeudOri.Length
                    If MaxNDest < Rs.Item(i).mNoeudDest.Length Then MaxNDest = Rs.Item(i).mNoeudDest.Length
                Next


                MyMIGtoMSHs.Save(PathIn, Rs, mCarte.mProjection, mCarte.OrigineBounds, True, False)

                ' The table is only rebuilt when the save actually produced the .msh file.
                If IO.File.Exists(PathIn & ".msh") Then

                    Dim Tab As New MyTable
                    Tab.Fichier = PathIn & ".selrazo"
                    Dim VS As MyVariables = Tab.VariablesAttributs

                    ' GetFreeName is applied against the existing columns, so the three new
                    ' columns are added after those already in the table.
                    VS.Add(VS.GetFreeName("ORIGINE"), TypeDeVariable.C, "", "Noeud d'origine de l'arc", MaxNOri)
                    VS.Add(VS.GetFreeName("DESTINATION"), TypeDeVariable.C, "", "Noeud de destination de l'arc", MaxNDest)
                    If Not mCarte.mProjection Is Nothing Then
                        VS.Add(VS.GetFreeName("DISTANCE"), TypeDeVariable.Numeric, "0.0", "Distance entre les points en " & mCarte.mProjection.Unite.ToString)
                    Else
                        VS.Add(VS.GetFreeName("DISTANCE"), TypeDeVariable.Numeric, "0.0", "Distance entre les points")
                    End If


                    Dim MyTab As New MyTable
                    ' Rows are written to a separate temporary table because the original table is
                    ' still being read row by row.
                    MyTab.NouveauFichier = GetFreeFile("TEMP", "Reseaux", ".selrazo")
                    MyTab.InitTab(VS)
                    For i As Integer = 1 To Tab.N
                        Dim ValsString() As String = Tab.RecupLigneTexte(i)
                        ' Raising the upper bound by 2 adds three slots. A row of 4 values becomes
                        ' 7, and indices 4, 5 and 6 then receive origin, destination and distance,
                        ' in the same order as the columns added above.
                        ReDim Preserve ValsString(ValsString.Length + 2)

                        ValsString(ValsString.Length - 3) = Rs.Item(i - 1).mNoeudOri
                        ValsString(ValsString.Length - 2) = Rs.Item(i - 1).mNoeudDest
                        ValsString(ValsString.Length - 1) = Rs.Item(i - 1).DistanceOriDest
                        ' Each row is loaded into the variable set and appended to the new table,
                        ' so the value order must match the column order given to InitTab.
                        VS.SetValues(ValsString)
                        MyTab.RempliTab(VS, True)
                    Next

                    MyTab.RempliFin()
                    MyTab.CloseTable()
                    ' Both tables are closed before the temporary file replaces the original one
                    ' and is then deleted.
                    Tab.CloseTable()
                    System.IO.File.Copy(MyTab.Fichier, Tab.Fichier, True)
                    System.IO.File.Delete(MyTab.Fichier)

                    ' The rewritten network is then opened as a layer on the map.
                    AjouteMSH(PathIn & ".msh", "", True)
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, "Avertissement")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds a network from the point group named in the panel and sends it straight to the save
    ''' dialog. This is done only when the panel's object type is Point; the type text must parse as
    ''' a TypeDeParent name.
    ''' </summary>
    Public Sub CreerReseauxFromPoints()
        If mCarte Is Nothing Then Exit Sub
        Select Case CType(System.Enum.Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
            Case TypeDeParent.Point
                Dim NomGroupe As String = mPanelDC.NomGroupe.Text
                Dim o As Couches.Points.MyVilles = mCarte.mVilles.Item(NomGroupe)
                Dim Os As Couches.Reseaux.MyReseaux = o.CreerReseauxFromPoints()
                EnregistrerReseauxSous(Os)
        End Select
    End Sub

#End Region


#Region "Générations de cartes"
#Region "Points"
    ' Par 'illustration des points
    Public Sub EnregistrerGroupePointsSelectionne()
        If mCarte Is Nothing Then Exit Sub

        Select Case CType(System.Enum.Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
            Case TypeDeParent.Point
                ' The form is created only when none exists yet. The group name is saved before
                ' the form is built and shown, and restored afterwards, so the save applies to the
                ' group the user chose.
                If DVilles Is Nothing Then
                    Dim T As String = mPanelDC.NomGroupe.Text
                    DVilles = New Formes.Dessin.Points.DessinVilles(AppliForm)
                    AddHandler DVilles.Compile, AddressOf onCompile
                    DVilles.SetCarteControl(Me)
                    DVilles.Show()
                    DVilles.Visible = False
                    mPanelDC.NomGroupe.Text = T
                End If

                DVilles.EnregistrerPointsGroupeSous(mPanelDC.NomGroupe.Text)

                DVilles.Close()
            Case Else
                If mCarte.mVilles.Count > 0 Then
                    MsgBox("Aucun groupe de points n'est sélectionné." & vbCrLf & vbCrLf & _
                            "Pour sélectionner un groupe de points, sélectionné 'Point' dans la liste déroulante 'Objet' de l'éditeur de données, " & vbCrLf & _
                            "puis votre groupe de points dans la liste déroulante 'Groupe'", MsgBoxStyle.Information, "Enregistrement")

                Else
                    MsgBox("Aucun groupe de points n'est ouvert." & vbCrLf & vbCrLf & _
                           "Pour ouvrir un groupe de points, utilisez le menu Couches --> Points --> Ajouter un groupe de points (.msh)." & vbCrLf & _
                           "Vous pouvez aussi dessiner vos points et les enregistrer au format Cynorel (.msh).", _
                           MsgBoxStyle.Information, "Enregistrement")
                End If
        End Select


    End Sub

    ''' <summary>
    ''' Imports attribute values into the selected point group through the same hidden drawing form,
    ''' with the same checks and messages as the save.
    ''' </summary>
    Public Sub OuvreValeursPointsGroupeSelectionne()
        If mCarte Is Nothing Then Exit Sub
        Select Case CType(System.Enum.Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
            Case TypeDeParent.Point

                If DVilles Is Nothing Then
                    Dim T As String = mPanelDC.NomGroupe.Text
                    DVilles = New Formes.Dessin.Points.DessinVilles(AppliForm)
                    AddHandler DVilles.Compile, AddressOf onCompile
                    DVilles.SetCarteControl(Me)

                    DVilles.Show()
                    DVilles.Visible = False
                    mPanelDC.NomGroupe.Text = T
                End If

                DVilles.OuvreValeursPoints(mPanelDC.NomGroupe.Text)

                DVilles.Close()
            Case Else
                If mCarte.mVilles.Count > 0 Then
                    MsgBox("Aucun groupe de points n'est sélectionné." & vbCrLf & vbCrLf & _
                            "Pour sélectionner un groupe de point, sélectionné 'Point' dans la liste déroulante 'Objet' de l'éditeur de données, " & vbCrLf & _
                            "puis votre groupe de points dans la liste déroulante 'Groupe'", MsgBoxStyle.Information, "Importation de valeurs")
                Else
                    MsgBox("Aucun groupe de points n'est ouvert." & vbCrLf & vbCrLf & _
                           "Pour ouvrir un groupe de point, utilisez le menu Couches --> Points --> Ajouter un groupe de points (.msh)." & vbCrLf & _
                           "Vous pouvez aussi dessiner vos points et les enregistrer au format Cynorel (.msh), vous pourrez ensuite importer des valeurs.", _
                           MsgBoxStyle.Information, "Importation de valeurs")
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Saves every point group of the map into one .msh file at Path. Nothing happens when there is
    ''' no map, no point group, or when IsExpire returns True.
    ''' </summary>
    Public Sub SauverVillesMSH(ByVal Path As String)
        If mCarte Is Nothing Then Exit Sub
        If mCarte.mVilles.Count = 0 Then Exit Sub

        If IsExpire(False) = True Then Exit Sub

        Dim MSH As New Formats.MSH.MyMIGtoMSH
        AddHandler MSH.Infolog, AddressOf onInfoLog
        Try
            MSH.Save(Path, mCarte.mVilles, mCarte.mProjection, mCarte.OrigineBounds)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Avertissement")
        End Try
    End Sub
#Region "NEW VERSION"
    ''' <summary>
    ''' Runs the geocoding dialog and, on OK, loads its output file as a point layer in direct mode.
    ''' Loading needs a map that has a projection.
    ''' </summary>
    Public Sub GeocodeVilles()

        If AccesModuleGeocodage = TypeAcces.ProVersion Then
            MsgBox("Votre version ne vous permet pas d'accéder au géocodage.Plus d'infos sur www.logiciel-cartographie.example.", _
             MsgBoxStyle.Exclamation, "Avertissement")
        End If

        Dim F As New Geocodage.Formes.Geocodage(AppliForm)
        AddHandler F.Compile, AddressOf onCompile
        AddHandler F.AffichePGM, AddressOf onAffichePGM
        If F.ShowDialog() = DialogResult.OK Then
            If mCarte Is Nothing Then

                MsgBox("Le fichier est géocodé, mais vous devez commencer par importer un fond de carte" & vbCrLf & _
                               "avant d'ouvrir un jeu de positions de points.", MsgBoxStyle.Exclamation, "Avertissement")
                Exit Sub
            ElseIf mCarte.mProjection Is Nothing Then
                MsgBox("Le fichier est géocodé, mais il n'a pas été importé sur la carte car celle si n'a pas de projection associée.", _
                 MsgBoxStyle.Exclamation, "Avertissement")
                Exit Sub
            End If

            ' Direct mode finds the columns by their longitude and latitude names and projects
            ' from the default projection.
            OuvrePositionsVillesSELRAZO(F.FileOut, True, True)
        End If
        RemoveHandler F.Compile, AddressOf onCompile
        F.Close()
    End Sub
#End Region
    ' DIRECT/Direct!!! Version
    Public Function OuvrePositionsVillesSELRAZO(ByVal Path As String, ByVal Redessine As Boolean, Direct As Boolean) As Base.Divers.IAttributable
        Dim Pr As GeoProjections.MyProjectionTransform
        Dim Tab As Data.MyTable
        Dim VS As MyVariables
        Dim IID As Integer
        Dim IX As Integer
        Dim IY As Integer
        If Direct Then
            ' With no map projection, Pr stays Nothing and coordinates are kept unchanged.
            If Not mCarte.mProjection Is Nothing Then
                Pr = New Parseur.GeoProjections.MyProjectionTransform
                Pr.ProjectionSource = Parseur.GeoProjections.MyProjections.GetDefautProjection
                Pr.ProjectionDestination = mCarte.mProjection
            End If

            ' The source is copied to the shared temporary file, which may receive an added ID
            ' column and later becomes the layer's table.
            IO.File.Copy(Path, RenvoiFichier("TEMP.ImportPoints"), True)

            Tab = New Data.MyTable
            Tab.Fichier = Path
            VS = Tab.VariablesAttributs

            ' Names are compared in upper case and the first match is kept. For columns "id, lat,
            ' lng", IX is 2 and IY is 1; if neither name is found the index stays -1.
            IX = -1
            IY = -1
            For i As Integer = 0 To VS.Count - 1
                Select Case VS(i).Nom.ToUpper
                    Case "LONGITUDE", "LNG", "LONG"
                        IX = i
                        Exit For
                End Select
            Next

            For i As Integer = 0 To VS.Count - 1
                Select Case VS(i).Nom.ToUpper
                    Case "LATITUDE", "LAT"
                        IY = i
                        Exit For
                End Select
            Next
        Else
            Dim F As New Formes.Variables.MMTChoixXYID
            F.MmtOuvre1.Fichier = Path
            ' Cancelling the column choice returns Nothing before any file is touched.
            If F.ShowDialog = DialogResult.Cancel Then Exit Function

            ' A transform is built only when both the chosen source projection and the map
            ' projection exist.
            If Not (F.PR Is Nothing) And Not (mCarte.mProjection Is Nothing) Then
                Pr = New Parseur.GeoProjections.MyProjectionTransform
                Pr.ProjectionSource = F.PR
                Pr.ProjectionDestination = mCarte.mProjection
            End If

            IO.File.Copy(F.MmtOuvre1.Fichier, RenvoiFichier("TEMP.ImportPoints"), True)

            Tab = New Data.MyTable
            Tab.Fichier = F.MmtOuvre1.Fichier
            VS = Tab.VariablesAttributs

            IID = VS.IndiceVariable(F.ID)
            IX = VS.IndiceVariable(F.IX)
            IY = VS.IndiceVariable(F.IY)
        End If
        If IX < 0 Or IY < 0 Then
            MsgBox("Le table doit contenir des variables X,LNG,LONG,LONGITUDE et Y,LAT,LATITUDE.", MsgBoxStyle.Information, "Importer des points")
            Tab.CloseTable()
        ElseIf Not IsTypeNumeric(Tab.mVariables(IX).mType) Or Not IsTypeNumeric(Tab.mVariables(IY).mType) Then
            MsgBox("Le type des variables " & Tab.mVariables(IX).Nom & " et " & Tab.mVariables(IY).Nom & " doit être numérique.", MsgBoxStyle.Information, "Importer des points")
            Tab.CloseTable()
        Else
            ' In direct mode IID keeps its default of 0, so the first column is the one tested as
            ' an ID. When the test fails, an ID column is written into the temporary copy, and the
            ' table is reopened on that copy to find the new column's index.
            If Not MyFichier.IsIDVar(Tab.Fichier, IID) Then
                MyFichier.SetHandle(Me)
                Dim NomID As String = MyFichier.CreateIDVar(Tab.Fichier, "TEMP.ImportPoints", "ID")
                MyFichier.RemoveHandle(Me)
                Tab.CloseTable()
                Tab.Fichier = RenvoiFichier("TEMP.ImportPoints")
                VS = Tab.VariablesAttributs
                IID = VS.IndiceVariable(NomID)
            End If

            Dim TheFichier As New IO.FileInfo(Path)
            ' The layer name is the file name in upper case without its extension. If "VILLES" is
            ' taken, the loop tries "VILLES0", then "VILLES1", until it finds a free key.
            Dim Nom As String = TheFichier.Name.ToUpper.Substring(0, TheFichier.Name.LastIndexOf("."))
            Dim NomDef As String = Nom
            Dim Indice As Integer = 0
            Do While mCarte.mVilles.CleExiste(NomDef)
                NomDef = Nom & Indice.ToString
                Indice = Indice + 1
            Loop

            Dim L As New Couches.Points.MyVilles
            mCarte.mVilles.Add(NomDef, L)

            For i As Integer = 1 To Tab.N
                Dim Vals() As String = Tab.RecupLigneTexte(i)
                Try
                    ' CDbl follows the current culture, so a row whose decimal separator does not
                    ' match it fails here and is skipped by the Catch.
                    Dim X As Double = CDbl(Vals(IX))
                    Dim Y As Double = CDbl(Vals(IY))

                    If Not (Pr Is Nothing) Then
                        Dim c As New GeoProjections.MyTriPoint(X, Y)
                        c = Pr.Transform(c)
                        X = c.X : Y = c.Y
                    End If

                    Dim V As String = Vals(IID)

                    Dim Lv As New Couches.Points.MyVille
                    Lv.IsDessine = True
                    ' Each point keeps a reference to its group.
                    Lv.oVs = L

                    Lv.ID = V

                    Lv.Coord = New GeoProjections.MyTriPoint(X, Y)
                    L.Add(Lv)
                Catch ex As Exception
                    'Sinon on passe à la ligne suivante
                End Try

            Next

            L.SetParentCarte(mCarte)
            ' The spatial index is rebuilt only after all rows are added.
            L.ReBuildSpatialIndex()
            Tab.CloseTable()
            L.SaveAs(NomDef, mCarte, False, True)

            L.IDIndex = IID

            ' The temporary table, holding any added ID column, is copied onto the table file of
            ' the saved layer.
            RaiseEvent CopieFicSansDecomp("TEMP.ImportPoints", L.TableSELRAZO.Fichier, "")

            L.TableSELRAZO.Fichier = L.TableSELRAZO.Fichier
            ' The panel is switched to the new group before the rebind so that it becomes the
            ' selected object.
            mPanelDC.ListeGroupe.Text = TypeDeParent.Point.ToString
            mPanelDC.NomGroupe.Text = L.NomCouche

            DataBind(Redessine)

            L.TableSELRAZO.CloseTable()

            Return L

        End If

    End Function

    ''' <summary>
    ''' Creates a circle or point layer from a table using named columns, saves it as PathMSH, and
    ''' gives it the temporary table as attributes. Circles take their radius from VarRayon or from
    ''' DefaultRayon.
    ''' </summary>
    Public Function OuvrePositionsVillesCercles(ByVal Path As String, ByVal PathMSH As String, ByVal VarX As String, ByVal VarY As String, ByVal Pr As GeoProjections.IProjection _
                                      , ByVal IsCercle As Boolean, ByVal VarRayon As String, ByVal DefaultRayon As Double, ByVal Redessine As Boolean) As Base.Divers.IAttributable
        Dim TR As GeoProjections.MyProjectionTransform
        Dim C As Couches.Cercles.MyCercles
        Dim Villes As Couches.Points.MyVilles
        If Not (Pr Is Nothing) And Not (mCarte.mProjection Is Nothing) Then
            TR = New Parseur.GeoProjections.MyProjectionTransform
            TR.ProjectionSource = Pr
            TR.ProjectionDestination = mCarte.mProjection
        End If

        IO.File.Copy(Path, RenvoiFichier("TEMP.ImportPoints"), True)

        Dim Tab As New Data.MyTable
        Tab.Fichier = Path
        Dim VS As MyVariables = Tab.VariablesAttributs

        ' IY holds the index of VarX and IX that of VarY. Because X is read through IY below, X
        ' still comes from VarX and Y from VarY.
        Dim IY As Integer = VS.IndiceVariable(VarX)
        Dim IX As Integer = VS.IndiceVariable(VarY)
        Dim IR As Integer
        If IsCercle Then
            ' IR is only looked up for circles. For points it stays 0 and is never read.
            IR = VS.IndiceVariable(VarRayon)
        End If
        ' Unlike OuvrePositionsVillesSELRAZO, an ID column is always created here, whatever the
        ' table already holds.
        MyFichier.SetHandle(Me)
        Dim NomID As String = MyFichier.CreateIDVar(Tab.Fichier, "TEMP.ImportPoints", "ID")
        MyFichier.RemoveHandle(Me)
        Tab.CloseTable()
        Tab.Fichier = RenvoiFichier("TEMP.ImportPoints")
        VS = Tab.VariablesAttributs
        Dim IID As Integer = VS.IndiceVariable(NomID)


        ' The layer name comes from the upper-cased file part of PathMSH, after the last backslash
        ' and without its extension.
        Dim TheFichier As String = PathMSH.ToUpper.Substring(PathMSH.LastIndexOf("\") + 1)
        Dim NomOri As String = TheFichier.Substring(0, TheFichier.LastIndexOf("."))
        Dim Nom As String = NomOri
        Dim Indice As Integer = 0

        '#Cercle
        If IsCercle Then
            Do While mCarte.mCercles.CleExiste(Nom)
                Nom = NomOri & Indice.ToString
                Indice = Indice + 1
            Loop
            C = New Couches.Cercles.MyCercles
            mCarte.mCercles.Add(Nom, C)
        Else
            Do While mCarte.mVilles.CleExiste(Nom)
                Nom = NomOri & Indice.ToString
                Indice = Indice + 1
            Loop
            Villes = New Couches.Points.MyVilles
            mCarte.mVilles.Add(Nom, Villes)
        End If


        For i As Integer = 1 To Tab.N
            Dim Vals() As String = Tab.RecupLigneTexte(i)
            Try
                Dim X As Double = CDbl(Vals(IY))
                Dim Y As Double = CDbl(Vals(IX))

                If Not (TR Is Nothing) Then
                    Dim cT As New GeoProjections.MyTriPoint(X, Y)
                    cT = TR.Transform(cT)
                    X = cT.X : Y = cT.Y
                End If

                Dim V As String = Vals(IID)

                If IsCercle Then
                    Dim Lv As New Couches.Cercles.MyCercle
                    Lv.IsDessine = True
                    Lv.oP = C
                    Lv.ID = V
                    Lv.Coord = New GeoProjections.MyTriPoint(X, Y)

                    ' A negative radius column index means the radius column was not found, so
                    ' every circle gets DefaultRayon.
                    If IR > -1 Then
                        Dim R As Double = CDbl(Vals(IR))
                        Lv.SetRayon(R)
                    Else
                        Lv.SetRayon(DefaultRayon)
                    End If

                    C.Add(Lv)
                Else
                    Dim Lv As New Couches.Points.MyVille
                    Lv.IsDessine = True
                    Lv.oVs = Villes
                    Lv.ID = V
                    Lv.Coord = New GeoProjections.MyTriPoint(X, Y)
                    Villes.Add(Lv)
                End If
            Catch ex As Exception
                'Sinon on passe à la ligne suivante
            End Try
        Next

        Tab.CloseTable()
        If IsCercle Then
            C.SetParentCarte(mCarte)
            ' The .msh file is written before the temporary table is copied to the table file of
            ' the same base name.
            C.SauverMSH(PathMSH)
        Else
            Villes.SetParentCarte(mCarte)
            Villes.SauverMSH(PathMSH)
        End If
        RaiseEvent CopieFicSansDecomp("TEMP.ImportPoints", PathMSH.Substring(0, PathMSH.LastIndexOf(".")) & ".selrazo", "")
        Dim L As Base.Divers.IAttributable
        If IsCercle Then
            L = C
        Else
            L = Villes
        End If

        L.ReBuildSpatialIndex()

        ' The layer's table is attached to the .selrazo file written beside PathMSH, then closed
        ' until it is needed.
        L.TableSELRAZO = New Data.MyTable
        L.TableSELRAZO.Fichier = PathMSH.Substring(0, PathMSH.LastIndexOf(".")) & ".selrazo"
        L.TableSELRAZO.CloseTable()

        L.IDIndex = IID
        mPanelDC.ListeGroupe.Text = L.TypeParent.ToString
        mPanelDC.NomGroupe.Text = L.NomCouche

        DataBind(False)

        ' The layer and the final bitmap are rebuilt and the panel repainted only when Redessine
        ' is set.
        If Redessine Then
            L.Redraw()
            mCarte.RedrawBMPFinal()
            P.Invalidate()
        End If
        Return L

    End Function

    ''' <summary>
    ''' Opens the point drawing form without blocking, after a message and no action when no map is
    ''' loaded. A new form replaces any earlier DVilles reference each time.
    ''' </summary>
    Public Function DessinGestionVilles()
        If mCarte Is Nothing Then MsgBox("Vous devez commencer par importer un fond de carte " & vbCrLf & "avant de manipuler les positions de points.", MsgBoxStyle.Exclamation, "Avertissement") : Exit Function
        DVilles = New Formes.Dessin.Points.DessinVilles(AppliForm)
        AddHandler DVilles.Compile, AddressOf onCompile
        DVilles.SetCarteControl(Me)
        DVilles.Show()
    End Function

#End Region
#Region "Polygones"

    ''' <summary>
    ''' Runs a Dorling cartogram on the selected object when it is the base map or a polygon layer.
    ''' The variable comes from the dialog's list, and the panel is repainted whatever the dialog
    ''' result.
    ''' </summary>
    Public Sub Cartogram()
        If mCarte Is Nothing Then Exit Sub
        Dim F As Formes.Transformations.MyCartogram
        Dim o As Base.Divers.IAttributable = GetIAttributableSelected()
        If o.TypeParent = TypeDeParent.Carte Or o.TypeParent = TypeDeParent.Polygone Then
            F = New Formes.Transformations.MyCartogram(Me, o)
            Dim R As DialogResult = F.ShowDialog()
            If (R = DialogResult.OK) Then
                Dim c As New MyCartogram(Me, o, F.ListVar.Text, MyCartogram.TypeCartogramme.Dorling)
                c.Execute()
            End If
            P.Invalidate()
        End If

    End Sub
    ''' <summary>
    ''' Line simplification is done by the dialog itself; this method only repaints when it returns
    ''' OK.
    ''' </summary>
    Public Sub DouglasPeuker()
        If mCarte Is Nothing Then Exit Sub
        Dim F As New Formes.Transformations.MyDouglasPeuker(Me)
        Dim R As DialogResult = F.ShowDialog()
        If (R = DialogResult.OK) Then
            P.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Opens the Voronoi dialog for the selected point group. Other object types get a message, and
    ''' an unknown group name does nothing.
    ''' </summary>
    Public Sub Voronoi()
        If mCarte Is Nothing Then Exit Sub
        Select Case CType(System.Enum.Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
            Case TypeDeParent.Point
                Dim nomgroupe As String = mPanelDC.NomGroupe.Text
                Dim o As Couches.Points.MyVilles = mCarte.mVilles.Item(nomgroupe)
                If Not o Is Nothing Then
                    Dim F As New Formes.Transformations.MyVoronoi(Me, o)
                    Dim R As DialogResult = F.ShowDialog()
                    If (R = DialogResult.OK) Then
                        P.Invalidate()
                    End If
                End If
            Case Else
                MsgBox("Vous devez activer une couche de points avant de lancer cette option.", MsgBoxStyle.Information, "Conversion en cercles")
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' Creates a polygon group in two dialogs, one for the name and one for display properties.
    ''' After both are accepted, it opens the identifier form for the new group without blocking.
    ''' </summary>
    Public Sub CreerCouchePolygones()
        If mCarte Is Nothing Then Exit Sub
        Dim AddGroupe As New Formes.Dessin.Polygones.AddGroupe(mCarte.mPolygones)
        If AddGroupe.ShowDialog() = DialogResult.OK Then
            Dim mVonn As New Couches.Polygones.MyPolygones
            Dim DProp As New Formes.Dessin.Polygones.DessinPolygonesProprietes(mCarte, mVonn)
            If (DProp.ShowDialog() = DialogResult.OK) Then
                ' Properties are copied from the dialog's working polygons before those are
                ' disposed.
                mVonn.GetProprietesFromPolygones(DProp.mPolys)
                DProp.mPolys.Dispose()
                mVonn.SetParentCarte(mCarte)
                mCarte.mPolygones.Add(AddGroupe.NomGR.Text, mVonn)
                ' The layer is read back from the collection by the chosen name, so the identifier
                ' form works on the registered group.
                Dim DPI As New Formes.Dessin.Polygones.DessinPolygonesIdentifiant(Nothing, AppliForm, Me, mCarte.mPolygones(AddGroupe.NomGR.Text))
                DPI.Show()
            End If
        End If
    End Sub
#End Region
#End Region
End Class
