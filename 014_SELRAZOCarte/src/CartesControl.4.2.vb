' Loading, replacing, adding and saving map layers in the mesh (.msh) format and in XML, and
' finding the open layer that goes with a file on disk. OuvreMSH is the central loader. A polygon
' file becomes the whole map in mCarte, and any other shape type is loaded into a fresh map built
' from the header bounds. The choice, save-as and sort routines all end by calling OuvreMSH or
' AjouteMSH. The prefix dialogs return a path without extension and copy the attribute table
' beside it, so later saves under that prefix find their ".selrazo" file. Wait cursors and
' progress events bracket the long loads.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Math
Imports SELRAZO.Carte.Formes.Traces
Imports SELRAZO.Config
Imports SELRAZO.Config.Déclarations

Imports SELRAZO.Carte.Formes.Transformations

Imports SELRAZO.Geocodage
Imports System.Reflection.Assembly
Imports SELRAZO.Carte.Fonctions
Imports SELRAZO.Carte.Formats.GPX
Imports SELRAZO.Utilities.Arrays
Imports SELRAZO.Utilities.Fichiers
Imports SELRAZO.Utilities.Maths
Imports SELRAZO.Carte.Formats
Imports SELRAZO.Data


Partial Public Class CartesControl
    Inherits UserControl
    Implements SELRAZO.Carte.Base.Divers.ICarteControl

#Region "IOMSH"
    ''' <summary>
    ''' Returns the open layer whose attribute table is the ".SELRAZO" file beside the given file.
    ''' It returns Nothing when no map is open or the header cannot be read.
    ''' </summary>
    Public Function GetIAFromPathMSH(ByVal Path As String) As SELRAZO.Carte.Base.Divers.IAttributable
        ' With no map open there are no layers to search, so the header is never read.
        If mCarte Is Nothing Then Return Nothing
        Dim MSHInfo As New Formats.MSH.MyMSHInfo
        Try
            ' Only the header is read here, to learn the shape type, which picks the layer
            ' collection to search.
            MSHInfo.Lance(Path)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Lang.GetString("CarteControl.Message10"))
            Exit Function
        End Try

        ' Assumes a four-character extension such as ".msh": "C:\data\dep.msh" becomes
        ' "C:\DATA\DEP.SELRAZO". Every comparison below upper-cases the stored file name too, so
        ' the match ignores case. A path shorter than four characters throws here.
        Path = Path.Substring(0, Path.Length - 4).ToUpper & ".SELRAZO"
        ' A polygon file can belong to the map itself or to one of its polygon layers, so the
        ' map's own table is checked before the layer dictionary.
        If MSHInfo.Shape = Formats.MSH.MyMSHInfo.ShapesEnum.Polygon Then
            If Not mCarte.TableSELRAZO Is Nothing AndAlso mCarte.TableSELRAZO.Fichier.ToUpper = Path Then Return mCarte

            For Each e As DictionaryEntry In mCarte.mPolygones
                Dim Dalle As SELRAZO.Carte.Couches.Polygones.MyPolygones = e.Value
                If Not Dalle.TableSELRAZO Is Nothing AndAlso Dalle.TableSELRAZO.Fichier.ToUpper = Path Then Return Dalle
            Next
        ElseIf MSHInfo.Shape = Formats.MSH.MyMSHInfo.ShapesEnum.Point Then
            For Each e As DictionaryEntry In mCarte.mVilles
                Dim Ville As SELRAZO.Carte.Couches.Points.MyVilles = e.Value
                If Not Ville.TableSELRAZO Is Nothing AndAlso Ville.TableSELRAZO.Fichier.ToUpper = Path Then Return Ville
            Next
        ElseIf MSHInfo.Shape = Formats.MSH.MyMSHInfo.ShapesEnum.Cercle Then
            For Each e As DictionaryEntry In mCarte.mCercles
                Dim Cercle As SELRAZO.Carte.Couches.Cercles.MyCercles = e.Value
                If Not Cercle.TableSELRAZO Is Nothing AndAlso Cercle.TableSELRAZO.Fichier.ToUpper = Path Then Return Cercle
            Next
        ElseIf MSHInfo.Shape = Formats.MSH.MyMSHInfo.ShapesEnum.PolyLine Or MSHInfo.Shape = Formats.MSH.MyMSHInfo.ShapesEnum.PolyLine3D Then
            For Each e As DictionaryEntry In mCarte.mReseaux
                Dim Reseau As SELRAZO.Carte.Couches.Reseaux.MyReseaux = e.Value
                If Not Reseau.TableSELRAZO Is Nothing AndAlso Reseau.TableSELRAZO.Fichier.ToUpper = Path Then Return Reseau
            Next
        ElseIf MSHInfo.Shape = Formats.MSH.MyMSHInfo.ShapesEnum.Flux Then
            For Each e As DictionaryEntry In mCarte.mFlux
                Dim Flux As SELRAZO.Carte.Couches.Flux.MyFlux = e.Value
                If Not Flux.TableSELRAZO Is Nothing AndAlso Flux.TableSELRAZO.Fichier.ToUpper = Path Then Return Flux
            Next
        End If
        ' Also reached when the shape type matches none of the branches above.
        Return Nothing
    End Function

    ''' <summary>
    ''' Opens one or more mesh files. When no map is open, the first path becomes the map and the
    ''' rest are added to it, so Path must hold at least one entry.
    ''' </summary>
    Public Sub OuvreChoixMSH(ByVal Path As List(Of String), ByVal msg As Boolean)
        If mCarte Is Nothing Then
            P.Cursor = Cursors.WaitCursor

            If Path.Count = 1 Then
                OuvreMSH(Path(0), "", True)
            Else
                OuvreMSH(Path(0), "", True)
            End If
            For i As Integer = 1 To Path.Count - 1
                If i < Path.Count - 1 Then
                    AjouteMSH(Path(i), "", True)
                Else
                    AjouteMSH(Path(i), "", True)
                End If
            Next
            P.Cursor = Cursors.Default
        Else
            ' With a map already open, the user chooses between replacing the map (Add1), adding
            ' every file as a layer (Add2) or the Add3 option.
            Dim f As New ChoixOuvertureMSH
            If f.ShowDialog() = DialogResult.OK Then
                If f.Add1.Checked Then
                    ' When msg is True, the user is asked first and can save the current map under
                    ' a new name before it is replaced.
                    If msg Then If MsgBox(Lang.GetString("CarteControl.Message11"), MsgBoxStyle.YesNo, Lang.GetString("CarteControl.Message12")) = MsgBoxResult.Yes Then EnregistrerMICSous()
                    P.Cursor = Cursors.WaitCursor
                    If Path.Count = 1 Then
                        OuvreMSH(Path(0), "", True)
                    Else
                        OuvreMSH(Path(0), "", True)
                    End If
                    For i As Integer = 1 To Path.Count - 1
                        If i < Path.Count - 1 Then
                            AjouteMSH(Path(i), "", True)
                        Else
                            AjouteMSH(Path(i), "", True)
                        End If
                    Next
                    P.Cursor = Cursors.Default
                ElseIf f.Add2.Checked Then
                    P.Cursor = Cursors.WaitCursor
                    ' Add2 starts at index 0 because the current map stays and every file becomes
                    ' a layer.
                    For i As Integer = 0 To Path.Count - 1
                        If i < Path.Count - 1 Then
                            AjouteMSH(Path(i), "", True)
                        Else
                            AjouteMSH(Path(i), "", True)
                        End If
                    Next
                    P.Cursor = Cursors.Default
                ElseIf f.Add3.Checked Then
                    MsgBox(Lang.GetString("CarteControl.Message14"), MsgBoxStyle.YesNo, Lang.GetString("CarteControl.Message15"))
                End If
            End If
        End If
    End Sub
#End Region

#Region "IOMap"
    ''' <summary>
    ''' Does nothing when no map is open.
    ''' </summary>
    Private Sub SaveXML(ByVal Path As String)
        If mCarte Is Nothing Then Exit Sub
        mCarte.SaveXML(Path)
    End Sub

    Private Sub OuvreXML(ByVal Path As String)
        ' A map is created on demand, so an XML map can be opened into an empty control.
        If mCarte Is Nothing Then
            mCarte = New SELRAZO.Carte.Base.MyCartes
            mCarte.SetPictureBox(Me)
        End If

        onDemarreProgress()
        Try
            ' The zoom control is updated only after a successful load. On failure the progress
            ' bar is still closed, and the message shows the exception and its stack trace.
            mCarte.SetOpenXML(Path, False)
            SetZoomPotarValue()
            onFinProgress()
        Catch ex As Exception
            onFinProgress()
            MsgBox("La carte n'est pas au bon format. Cynorel ne peut pas l'ouvrir" & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.Exclamation, "Ouverture de carte .xml")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the loaded layer (MSH.IA) on success. If the file is missing it returns the current
    ''' map unchanged, and if the header or load fails it returns Nothing.
    ''' </summary>
    Public Function OuvreMSH(ByVal Path As String, ByVal NomCouche As String, ByVal Redessine As Boolean) As SELRAZO.Carte.Base.Divers.IAttributable
        If Not IO.File.Exists(Path) Then
            MsgBox("Le fichier " & Path & " n'existe pas !", MsgBoxStyle.Information, "Ouverture")
            Return mCarte
        End If
        Dim MSH As Formats.MSH.MyMSH

        Dim MSHInfo As New Formats.MSH.MyMSHInfo
        Try
            MSHInfo.Lance(Path)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Lang.GetString("CarteControl.Message10"))
            Exit Function
        End Try
        MSH = New Formats.MSH.MyMSH

        onDemarreProgress()
        ' Polygon files produce a complete map object (MSH.Cs) that replaces mCarte. Every other
        ' shape is loaded as a layer into a new empty map.
        If MSHInfo.Shape = Formats.MSH.MyMSHInfo.ShapesEnum.Polygon Then
            Try
                ' The load runs before anything is reset, so a failure leaves the current map
                ' untouched.
                MSH.Lance(Path, NomCouche, False)
                GenereSyntaxeFONDDECARTE(Path, NomCouche)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, Lang.GetString("CarteControl.Message10"))
                onFinProgress()
                Exit Function
            End Try

            ' The old map is disposed only once the new one has loaded, then the new map is wired
            ' to this control before its bounds and frame are computed.
            Reset()
            If Not mCarte Is Nothing Then mCarte.Dispose()
            mCarte = MSH.Cs
            mCarte.SetLibrairieEtNom()
            mCarte.SetParentCarte()
            SetFonctionnement()
            mCarte.SetPictureBox(Me)

            mCarte.SetOrigineBounds()

            AjusteCarteTailleCadre()
            onProjectionChanged()

            If Redessine Then
                mCarte.ReDraw(Me.Width, Me.Height)
                P.Invalidate()
            End If

            ' When the map has an attribute table, the data panel is shown and rebound to it.
            If Not mCarte.TaSELRAZO Is Nothing Then
                onAfficheDonnees(Me, mCarte.TaSELRAZO.Fichier)
                DCBind()
            End If
        Else
            ' The previous map is kept so it can be restored if loading fails.
            Dim AncienneCarte As SELRAZO.Carte.Base.MyCartes = mCarte
            mCarte = New SELRAZO.Carte.Base.MyCartes
            SetFonctionnement()
            mCarte.SetPictureBox(Me)

            mDC.Close()
            ' The header bounds seed both the origin and current bounds, because an empty map has
            ' no geometry to measure before the layer loads.
            mCarte.OrigineBounds = MSHInfo.Bounds
            mCarte.Bounds = MSHInfo.Bounds
            Try
                MSH.Lance(mCarte, Path, NomCouche)
                GenereSyntaxeFONDDECARTE(Path, NomCouche)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, Lang.GetString("CarteControl.Message10"))
                mCarte.Dispose()
                ' On failure the new map is disposed and the old one is reattached and repainted,
                ' so the user keeps the previous view.
                mCarte = AncienneCarte
                If Not mCarte Is Nothing Then
                    SetFonctionnement()
                    mCarte.SetPictureBox(Me)
                    P.Invalidate()
                End If
                onFinProgress()
                Exit Function
            End Try
            ' The old map is disposed only after the load succeeded.
            If Not AncienneCarte Is Nothing Then AncienneCarte.Dispose()

            AjusteCarteTailleCadre()
            onProjectionChanged()

            If Redessine Then
                mCarte.ReDraw(Me.Width, Me.Height)
                P.Invalidate()
            End If

            ' The data panel's group selector is set to the parent type matching the loaded shape.
            ' TriMSH later parses this text back into TypeDeParent.
            Select Case MSHInfo.Shape
                Case SELRAZO.Carte.Formats.MSH.MyMSHInfo.ShapesEnum.Point
                    mPanelDC.ListeGroupe.Text = TypeDeParent.Point.ToString

                Case SELRAZO.Carte.Formats.MSH.MyMSHInfo.ShapesEnum.Cercle
                    mPanelDC.ListeGroupe.Text = TypeDeParent.Cercle.ToString

                Case SELRAZO.Carte.Formats.MSH.MyMSHInfo.ShapesEnum.PolyLine,
                     SELRAZO.Carte.Formats.MSH.MyMSHInfo.ShapesEnum.PolyLine3D
                    mPanelDC.ListeGroupe.Text = TypeDeParent.Reseau.ToString

                Case SELRAZO.Carte.Formats.MSH.MyMSHInfo.ShapesEnum.Polygon
                    If Not mCarte.TaSELRAZO Is Nothing Then
                        onAfficheDonnees(Me, mCarte.TaSELRAZO.Fichier)
                        DCBind()
                    End If
            End Select
        End If

        SetZoomPotarValue()
        onFinProgress()
        ' The zoom control and progress are updated on both branches before the loaded layer is
        ' returned.
        Return MSH.IA
    End Function


    ''' <summary>
    ''' Asks for an output name and returns it without its extension, for example "C:\out\dep.msh"
    ''' gives "C:\out\dep". On cancel it returns Nothing, which callers test with "= Nothing".
    ''' </summary>
    Friend Function SaveDialog_Prefixe() As String
        Dim s As DialogResult
        Dim t As String
        Dim sD As New Windows.Forms.Librairies.SaveFile
        sD.InitialDirectory = SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        sD.Filter = Lang.GetString("CarteControl.Message16")
        sD.IsValideNameCouche = True
        s = sD.ShowDialog
        If s = DialogResult.OK Then
            t = sD.FileName.Substring(0, sD.FileName.LastIndexOf("."))

            ' The map's table is copied beside the chosen name only when that name differs from
            ' its current file, compared without case. Copying a file onto itself is not
            ' attempted.
            If Not mCarte.TaSELRAZO Is Nothing Then If (t.ToLower & ".selrazo") <> mCarte.TaSELRAZO.Fichier.ToLower Then _
                          System.IO.File.Copy(mCarte.TaSELRAZO.Fichier, t & ".selrazo", True)

            Return t
        Else
            Return t
        End If
    End Function

    ''' <summary>
    ''' Same as the parameterless overload, but copies the given table instead of the map's own
    ''' table.
    ''' </summary>
    Friend Function SaveDialog_Prefixe(ByVal TaSelrazo As SELRAZO.Data.MyTable) As String
        Dim s As DialogResult
        Dim t As String
        Dim sD As New Windows.Forms.Librairies.SaveFile
        sD.InitialDirectory = SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        sD.Filter = Lang.GetString("CarteControl.Message16")
        sD.IsValideNameCouche = True

        s = sD.ShowDialog
        If s = DialogResult.OK Then
            t = sD.FileName.Substring(0, sD.FileName.LastIndexOf("."))

            ' The check skips the copy when the target already is this table's file, and an
            ' existing target is overwritten.
            If (t.ToLower & ".selrazo") <> TaSelrazo.Fichier.ToLower Then _
                          System.IO.File.Copy(TaSelrazo.Fichier, t & ".selrazo", True)
            Return t
        Else
            Return t
        End If
    End Function

    ''' <summary>
    ''' Writes the current map as a polygon mesh under the prefix, then reopens the written ".msh"
    ''' through OuvreMSH. The on-screen map is rebuilt from the saved file.
    ''' </summary>
    Friend Sub SaveDialog_Prefixe(ByVal Pref As String)
        Dim m As New Formats.MSH.MyMIGtoMSH
        AddHandler m.Infolog, AddressOf onInfoLog
        Try
            ' The final flag passed to Save depends on whether the map has an attribute table.
            If Not mCarte.TaSELRAZO Is Nothing Then
                m.Save(Pref, mCarte, mCarte.Bounds, Formats.MSH.MyMIGtoMSH.ShapesEnum.Polygon, False)
            Else
                m.Save(Pref, mCarte, mCarte.Bounds, Formats.MSH.MyMIGtoMSH.ShapesEnum.Polygon, True)
            End If
            OuvreMSH(Pref & ".msh", "", True)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Lang.GetString("CarteControl.Message10"))
        End Try
    End Sub

    ''' <summary>
    ''' Loads a polygon file into a separate map (MSH.Cs) instead of merging it at once. The
    ''' AjoutFondCarte dialog then works on that map while the control is in CsToAddDeplacement
    ''' mode.
    ''' </summary>
    Public Sub AjouterFondDeCarteMSH(ByVal Path As String, ByVal NomCouche As String)
        If mCarte Is Nothing Then Exit Sub
        Dim MSH As New Formats.MSH.MyMSH
        Try
            MSH.Lance(Path, NomCouche, False)
            ' The added map gets its own origin bounds before the dialog uses it.
            MSH.Cs.SetOrigineBounds()
            GenereSyntaxeAJOUTERCOUCHE(Path, NomCouche)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Lang.GetString("CarteControl.Message10"))
            Exit Sub
        End Try
        ' The mode is set before the modal dialog opens, so it is in effect for the whole dialog.
        mMode = ModificationMode.CsToAddDeplacement
        MSH.Cs.OpenPTS()
        Dim f As New Formes.Transformations.AjoutFondCarte(AppliForm, Me, MSH.Cs)
        f.ShowDialog()
    End Sub

    Friend Sub AddCSToCartes()
        ' The prefix dialog also copies the current table to Pref & ".selrazo". The later stacking
        ' overwrites that copy.
        Dim Pref As String = SaveDialog_Prefixe()
        ' Stops when the prefix dialog was cancelled.
        If Pref = Nothing Then
            MsgBox(Lang.GetString("CarteControl.Message17"), MsgBoxStyle.Information, Lang.GetString("CarteControl.Message15"))
            Exit Sub
        End If
        ' Merging stops when the added map has no attribute table.
        If CsToAdd.TableSELRAZO Is Nothing Then Exit Sub

        If Not mCarte.TableSELRAZO Is Nothing Then
            SELRAZO.Carte.Base.MyFichier.SetHandle(Me)
            ' The two tables are stacked into Pref & ".selrazo": the current map's rows first,
            ' then the added map's rows.
            SELRAZO.Carte.Base.MyFichier.EmpileTables(mCarte.TaSELRAZO.Fichier, CsToAdd.TaSELRAZO.Fichier, Pref & ".selrazo")
            SELRAZO.Carte.Base.MyFichier.RemoveHandle(Me)
            ' If stacking produced no file, the routine stops before the map is changed.
            If Not IO.File.Exists(Pref & ".selrazo") Then Exit Sub
            ' Each added shape's row index is shifted past the current table's rows. With 100 rows
            ' in the current table, index 3 becomes 103, matching the stacked file.
            For Each e As SELRAZO.Carte.Base.MyCarte In CsToAdd
                e.IndexPostionDansFichier += mCarte.TaSELRAZO.N
            Next

        Else
            ' With no table on the current map, the added table is adopted and copied under the
            ' prefix.
            mCarte.TableSELRAZO = CsToAdd.TableSELRAZO
            IO.File.Copy(CsToAdd.TableSELRAZO.Fichier, Pref & ".selrazo", True)
        End If

        ' A clone without the spatial index is added, so the source map can be disposed right
        ' after. The origin bounds are then recomputed to include it.
        mCarte.Add(CsToAdd.CloneSansSpatialIndex, True, True)
        mCarte.SetOrigineBounds()
        CsToAdd.Dispose()
        CsToAdd = Nothing
        ' Saving under the prefix and reopening turns the merged map into a mesh file on disk.
        SaveDialog_Prefixe(Pref)
    End Sub

    Public Sub SauverMSH(ByVal Path As String)
        Dim m As New Formats.MSH.MyMIGtoMSH
        AddHandler m.Infolog, AddressOf onInfoLog
        Try
            ' The map's IsOpenPTS state is passed to the writer.
            m.Save(Path, mCarte, mCarte.IsOpenPTS)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, Lang.GetString("CarteControl.Message10"))
        End Try
    End Sub

    ''' <summary>
    ''' Sorts the attribute data of the map or of one layer. The group type and group name in the
    ''' data panel choose the table and its ID column.
    ''' </summary>
    Public Sub TriMSH()
        If mCarte Is Nothing Then Exit Sub
        Dim IDIndex As Integer = -1
        Dim TA As SELRAZO.Data.MyTable = Nothing
        ' Enum.Parse throws when the panel text is not a TypeDeParent name. Types not listed leave
        ' TA at Nothing and are reported below.
        Select Case CType(System.Enum.Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
            Case TypeDeParent.Carte
                TA = mCarte.TaSELRAZO
                IDIndex = mCarte.mIDIndex
            Case TypeDeParent.Point
                ' Layers are looked up by the name in NomGroupe, and a missing name leaves TA at
                ' Nothing.
                Dim v As SELRAZO.Carte.Couches.Points.MyVilles = mCarte.mVilles.Item(mPanelDC.NomGroupe.Text)
                If Not v Is Nothing Then TA = v.TaSELRAZO : IDIndex = v.mIDIndex
            Case TypeDeParent.Polygone
                Dim Dalle As SELRAZO.Carte.Couches.Polygones.MyPolygones = mCarte.mPolygones.Item(mPanelDC.NomGroupe.Text)
                If Not Dalle Is Nothing Then TA = Dalle.TaSELRAZO : IDIndex = Dalle.mIDIndex
            Case TypeDeParent.Cercle
                Dim c As SELRAZO.Carte.Couches.Cercles.MyCercles = mCarte.mCercles.Item(mPanelDC.NomGroupe.Text)
                If Not c Is Nothing Then TA = c.TaSELRAZO : IDIndex = c.mIDIndex
            Case TypeDeParent.Reseau
                Dim Reseau As SELRAZO.Carte.Couches.Reseaux.MyReseaux = mCarte.mReseaux.Item(mPanelDC.NomGroupe.Text)
                If Not Reseau Is Nothing Then TA = Reseau.TaSELRAZO : IDIndex = Reseau.mIDIndex
            Case Else
        End Select
        If TA Is Nothing Then
            MsgBox(Lang.GetString("CarteControl.Message18") & vbCrLf _
                   & Lang.GetString("CarteControl.Message19"), MsgBoxStyle.Information, Lang.GetString("CarteControl.Message20"))
            Exit Sub
        End If

        ' -1 is kept when the chosen table has no ID column, and sorting stops.
        If IDIndex = -1 Then
            MsgBox(Lang.GetString("CarteControl.Message21") & vbCrLf _
                   & Lang.GetString("CarteControl.Message19"), MsgBoxStyle.Information, Lang.GetString("CarteControl.Message20"))
            Exit Sub
        End If

        ' The user picks the sort variables from the table's attributes. A prefix is then asked
        ' for, and the table is copied there unless it already lives there.
        Dim f As New Formes.Variables.MMTChoixByVars(TA.VariablesAttributs)
        If f.ShowDialog = DialogResult.OK Then
            Dim s As String = f.ByVars
            Dim ff As String = SaveDialog_Prefixe(TA)
            If ff = Nothing Then
                MsgBox(Lang.GetString("CarteControl.Message19"), MsgBoxStyle.Information, Lang.GetString("CarteControl.Message22"))
                Exit Sub
            End If
            ' The five-argument TriMSH overload does the sorting with the chosen variables, output
            ' prefix, table and ID column.
            TriMSH(ff, s, TA, IDIndex, True)
        End If

    End Sub

#End Region

End Class
