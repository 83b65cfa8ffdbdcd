' Shared file and table utilities for map layers: checks on file names and table layouts, merging
' several MSH layers into one, adding a row-number ID column, left joins, stacking, order-keeping
' sorts and writing one value into selected rows. Most table work is done by building script text
' and passing it to onCompile, which raises the Compile event. Only a CartesControl attached
' through SetHandle runs that script, so SetHandle must be called before these methods can produce
' results. Scripts create temporary tables in the TEMP library, and the methods here delete them
' after onCompile returns.
Imports System.IO
Imports Selrazo.Config
Imports Selrazo.Config.Fonctions
Imports Selrazo.Data
Imports Selrazo.Utilities
Imports Selrazo.Data.Database.Index

Namespace Base
Public Class MyFichier

    ''' <summary>
    ''' Carries a script to run, whether to run it silently and whether to force it; onCompile is
    ''' the only place that raises it.
    ''' </summary>
    Public Shared Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    ''' <summary>
    ''' Set while a CartesControl handler is attached; one flag is shared by every caller of
    ''' SetHandle and RemoveHandle.
    ''' </summary>
    Public Shared IsHandled As Boolean = False

    ''' <summary>
    ''' Attaches the control's onCompile to Compile only when no handler is attached yet, so
    ''' repeated calls never subscribe twice and a script never runs twice.
    ''' </summary>
    Public Shared Sub SetHandle(mCC As CartesControl)
        If IsHandled = False Then
            AddHandler Compile, AddressOf mCC.onCompile
            IsHandled = True
        End If
    End Sub
    ''' <summary>
    ''' Detaches the control's handler and clears the flag, so a later SetHandle can attach again.
    ''' </summary>
    Public Shared Sub RemoveHandle(mCC As CartesControl)
        If IsHandled = True Then
            RemoveHandler Compile, AddressOf mCC.onCompile
            IsHandled = False
        End If
    End Sub


    ''' <summary>
    ''' Shows the library save dialog with the given filter and returns the chosen name without
    ''' folder or extension, or an empty string when the dialog ends with anything but OK.
    ''' </summary>
    Public Shared Function SaveDialog_Prefixe(ByVal Filtre As String) As String
        Dim r As DialogResult
        Dim Dlg As New Selrazo.Windows.Forms.Librairies.SaveFile
        Dlg.Filter = Filtre
        r = Dlg.ShowDialog
        If (r = DialogResult.OK) Then
            Dim TmpPrefixe As String = Dlg.FileNameWithoutExtension
            Return TmpPrefixe
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Accepts a path only when it has a directory separator after its first character and a
    ''' non-empty base name made of allowed characters. Example: "Roads.msh" has no separator and is
    ''' rejected; "C:\Maps\Roads.msh" is checked as "Roads".
    ''' </summary>
    Public Shared Function IsValidePathMSHorSELRAZO(ByVal Path As String) As Boolean
        If Path = "" Then Return False
        If Path.LastIndexOf(IO.Path.DirectorySeparatorChar) <= 0 Then Return False
        Dim NameWithOutExt As String = System.IO.Path.GetFileNameWithoutExtension(Path)
        If NameWithOutExt = "" Then Return False
        Return IsValidNomFichier(NameWithOutExt)
    End Function
    ''' <summary>
    ''' Works on the upper-cased name, so case never matters. Every character must be a letter A to
    ''' Z or an underscore, and digits are allowed from the second character on. Example: "road_2"
    ''' passes, "2ROAD" fails on its first character, and "A-B" fails on the dash. An empty name
    ''' passes because the loop never runs.
    ''' </summary>
    Public Shared Function IsValidNomFichier(ByVal Name As String) As Boolean

        Dim i As Integer
        Dim c As Integer
        Dim Car As String

        Name = Name.ToUpper
        For i = 0 To Name.Length - 1
            Car = Name.Substring(i, 1)
            c = Asc(Car)
            ' 65 to 90 are the ASCII codes of A to Z, 95 is the underscore, and 48 to 57 are the
            ' digits.
            If (c < 65 Or c > 90) And (c <> 95) Then
                If i = 0 Then Return False
                If (c < 48 Or c > 57) Then Return False
            End If
        Next

        Return True

    End Function
    ''' <summary>
    ''' Polls until the file can be opened for exclusive read and write, with sharing set to None.
    ''' After each failed attempt it sleeps 500 ms. The eleventh failure returns False, so a file
    ''' that stays locked costs about five seconds of waiting. A missing file also fails each time,
    ''' because FileMode.Open throws.
    ''' </summary>
    Public Shared Function WaitForFile(ByVal fullPath As String) As Boolean
        Dim numTries As Integer = 0
        While True
            numTries += 1
            Try
                ' Attempt to open the file exclusively.
                Using fs As New FileStream(fullPath, _
                    FileMode.Open, FileAccess.ReadWrite, _
                    FileShare.None, 100)
                    ' Reading one byte shows that the exclusive handle actually works; the Using
                    ' block then releases it right away.
                    fs.ReadByte()

                    ' If we got this far the file is ready
                    Exit While
                End Using
            Catch ex As Exception
                ' Checked before sleeping, so the last failed attempt returns at once without
                ' waiting again.
                If numTries > 10 Then Return False

                ' Wait for the lock to be released
                System.Threading.Thread.Sleep(500)
            End Try
        End While
        Return True

    End Function
    ''' <summary>
    ''' Merges at least two MSH layers of the same shape into one output layer. The first file sets
    ''' the shape and the bounds, and every existing file is loaded into one MyCartes. The first
    ''' layer's table is then copied to the output table, and each further layer's table is appended
    ''' to it. Any error while loading shows a warning and abandons the merge. Files that do not
    ''' exist are skipped without notice.
    ''' </summary>
    Friend Shared Sub FusionMSH(ByVal PathOUT As String, ByVal Paths As ArrayList)
        Dim msh0 As Formats.MSH.MyMSHInfo
        Dim PathSELRAZO As String
        Dim PathMSH As String
        Dim PathFirstMSH As String
        Dim Projection As MyCartes

        ' A merge needs at least two inputs, and an invalid output path makes the call do nothing.
        If Paths.Count < 2 Then Exit Sub
        If IsValidePathMSHorSELRAZO(PathOUT) = False Then Exit Sub

        ' Example: "C:\Maps\Roads.msh" gives table "C:\Maps\Roads.selrazo" and layer path
        ' "C:\Maps\Roads". A path without ".msh" is used as given for both.
        If PathOUT.ToUpper.EndsWith(".MSH") Then
            PathSELRAZO = PathOUT.Remove(PathOUT.Length - 4, 4) + ".selrazo"
            PathMSH = PathOUT.Remove(PathOUT.Length - 4, 4)
        Else
            PathSELRAZO = PathOUT + ".selrazo"
            PathMSH = PathOUT
        End If

        ' Only the first path is probed for shape and bounds; the others are assumed to match it.
        PathFirstMSH = Paths(0)
        If System.IO.File.Exists(PathFirstMSH) = False Then Exit Sub


        Try
            msh0 = New Formats.MSH.MyMSHInfo
            msh0.Lance(PathFirstMSH)
        Catch ex As Exception
            Déclarations.LANGMESSAGES.GetAvertissement(ex.Message)
            Exit Sub
        End Try
        Dim ShapeEnum As Formats.MSH.MyMSHInfo.ShapesEnum = Formats.MSH.MyMSHInfo.ShapesEnum.Aucun
        ShapeEnum = msh0.Shape
        Projection = New MyCartes

        ' Every merged layer is projected into the first layer's bounds, and the export below uses
        ' those same bounds.
        Projection.OrigineBounds = msh0.Bounds
        Projection.Bounds = msh0.Bounds

        ' Each file is loaded under its own key, "FUSION0", "FUSION1" and so on, so the layers
        ' stay separate entries in the Projection collections. The merge below goes through those
        ' entries.
        For i As Integer = 0 To Paths.Count - 1
            PathFirstMSH = Paths(i)
            If System.IO.File.Exists(PathFirstMSH) = True Then
                Dim msh As New Formats.MSH.MyMSH
                Try
                    msh.Lance(Projection, PathFirstMSH, "FUSION" & i)
                Catch ex As Exception
                    Déclarations.LANGMESSAGES.GetAvertissement(ex.Message)
                    Exit Sub
                End Try
            End If
        Next


        Dim Exporteur As Selrazo.Carte.Formats.MSH.MyMIGtoMSH


        ' The branch is chosen by the first file's shape. A shape other than point, polyline or
        ' polygon writes nothing.
        Select Case msh0.Shape
            Case Formats.MSH.MyMSHInfo.ShapesEnum.Point

                ' Merging takes place only when more than one point layer was actually loaded.
                If Projection.Points.Count > 1 Then
                    Dim MasterVille As Couches.MyVilles

                    Dim k As Integer = 0
                    For Each vDE As DictionaryEntry In Projection.Points
                        Dim VilleDE As DictionaryEntry = vDE
                        Dim Ville As Couches.MyVilles = VilleDE.Value
                        If k = 0 Then
                            MasterVille = Ville
                            ' The first layer becomes the master, and its table is copied over any
                            ' existing output table.
                            File.Copy(Ville.TableSELRAZO.Fichier, PathSELRAZO, True)
                            k = 1
                        Else
                            Dim ta As New Data.MyTable
                            ta.Fichier = PathSELRAZO
                            ' Row count of the output table before this layer's rows are appended.
                            ' The positions of the new items are shifted by this count.
                            Dim N As Integer = ta.N
                            ta.CloseTable()

                            ' Appends the layer's rows to the output table, which is both input
                            ' and output here.
                            EmpileTables(PathSELRAZO, Ville.TableSELRAZO.Fichier, PathSELRAZO)
                            For Each ville3 As Couches.MyVille In Ville
                                ' Moves the item's row position past the rows already stacked.
                                ' Example: with 120 rows in the output, an item at position 5
                                ' becomes 125, on the assumption that the appended rows follow the
                                ' existing ones.
                                ville3.IndexPostionDansFichier += N

                                ' An identifier already held by the master is replaced with a free
                                ' one derived from it, so the merged layer keeps unique IDs.
                                If MasterVille.ItemExiste(ville3.Identifiant) Then
                                    ville3.Identifiant = MasterVille.GetFreeID(ville3.Identifiant)
                                End If
                                MasterVille.AddMSH(ville3, False, False)
                            Next
                        End If
                    Next
                    Exporteur = New Formats.MSH.MyMIGtoMSH

                    ' Writes the merged point layer to the output path without its ".msh"
                    ' extension, using the first layer's projection and bounds.
                    Exporteur.Save(PathMSH, MasterVille, Projection.Projection, Projection.OrigineBounds, False)
                End If


            Case Formats.MSH.MyMSHInfo.ShapesEnum.PolyLine, Formats.MSH.MyMSHInfo.ShapesEnum.PolyLine3D
                If Projection.Reseaux.Count > 1 Then
                    Dim Master As Couches.MyReseaux

                    Dim k As Integer = 0
                    For Each vDE As DictionaryEntry In Projection.Reseaux
                        Dim VilleDE As DictionaryEntry = vDE
                        Dim Reseaux As Couches.MyReseaux = VilleDE.Value
                        ' Point files of network layers are opened before reading or adding items,
                        ' and closed again for every layer after the export.
                        Reseaux.OpenPTS()
                        Reseaux.OpenPTSItems()
                        If k = 0 Then
                            Master = Reseaux
                            File.Copy(Reseaux.TableSELRAZO.Fichier, PathSELRAZO, True)
                            k = 1
                        Else
                            Dim ta As New Data.MyTable
                            ta.Fichier = PathSELRAZO
                            ' Same offset rule as for points: the row count is taken before
                            ' appending.
                            Dim N As Integer = ta.N
                            ta.CloseTable()

                            EmpileTables(PathSELRAZO, Reseaux.TableSELRAZO.Fichier, PathSELRAZO)
                            For Each ville3 As Couches.MyReseau In Reseaux
                                ville3.IndexPostionDansFichier += N

                                If Master.ItemExiste(ville3.Identifiant) Then
                                    ville3.Identifiant = Master.GetFreeID(ville3.Identifiant)
                                End If
                                Master.AddMSH(ville3, False, False)
                            Next
                        End If
                    Next
                    Exporteur = New Formats.MSH.MyMIGtoMSH
                    ' Exports the master network, which now holds every layer's items.
                    Exporteur.Save(PathMSH, Master, Projection.Projection, Projection.OrigineBounds, False, True)
                    ' Closes the point files in the reverse order of opening, for every layer
                    ' including the master.
                    For Each vDE As DictionaryEntry In Projection.Reseaux
                        Dim VilleDE As DictionaryEntry = vDE
                        Dim Reseaux As Couches.MyReseaux = VilleDE.Value
                        Reseaux.ClosePTSItems()
                        Reseaux.ClosePTS()
                    Next

                End If
            Case Formats.MSH.MyMSHInfo.ShapesEnum.Polygon
                If Projection.Polygones.Count > 1 Then
                    Dim Master As Couches.MyPolygones

                    Dim k As Integer = 0
                    For Each vDE As DictionaryEntry In Projection.Polygones
                        Dim VilleDE As DictionaryEntry = vDE
                        Dim Polygone As Couches.MyPolygones = VilleDE.Value
                        ' Polygon layers follow the same open, stack, renumber, export and close
                        ' sequence as networks.
                        Polygone.OpenPTS()
                        Polygone.OpenPTSItems()
                        If k = 0 Then
                            Master = Polygone
                            File.Copy(Polygone.TableSELRAZO.Fichier, PathSELRAZO, True)
                            k = 1
                        Else
                            Dim ta As New Data.MyTable
                            ta.Fichier = PathSELRAZO
                            ' Row count of the output table before the append, used to shift the
                            ' incoming positions.
                            Dim N As Integer = ta.N
                            ta.CloseTable()

                            EmpileTables(PathSELRAZO, Polygone.TableSELRAZO.Fichier, PathSELRAZO)
                            For Each ville3 As Couches.MyPolygone In Polygone
                                ville3.IndexPostionDansFichier += N

                                If Master.ItemExiste(ville3.Identifiant) Then
                                    ville3.Identifiant = Master.GetFreeID(ville3.Identifiant)
                                End If
                                Master.AddMSH(ville3, False, False)
                            Next
                        End If
                    Next
                    Exporteur = New Formats.MSH.MyMIGtoMSH
                    Exporteur.Save(PathMSH, Master, Projection.Projection, Projection.OrigineBounds, False, True)
                    ' Releases the point files opened for each polygon layer after the export.
                    For Each vDE As DictionaryEntry In Projection.Polygones
                        Dim VilleDE As DictionaryEntry = vDE
                        Dim Polygone As Couches.MyPolygones = VilleDE.Value
                        Polygone.ClosePTSItems()
                        Polygone.ClosePTS()
                    Next

                End If
        End Select

    End Sub
    ''' <summary>
    ''' Returns True only when the table holds all of the variables ID, X, Y and IDZONE, that is,
    ''' when IsVarInTab leaves Libelle empty for that list.
    ''' </summary>
    Public Shared Function IsFichierFondDeCarte(ByVal Path As String) As Boolean
        Dim Libelle As String

        Dim t As New Data.MyTable
        t.Fichier = Path
        t.IsVarInTab("ID X Y IDZONE", Libelle)
        If Libelle <> "" Then Return False

        Return True
    End Function
    ''' <summary>
    ''' Same test with the variables ID, X and Y.
    ''' </summary>
    Public Shared Function IsFichierDePoint(ByVal Path As String) As Boolean
        Dim Libelle As String

        Dim t As New Data.MyTable
        t.Fichier = Path
        t.IsVarInTab("ID X Y", Libelle)
        If Libelle <> "" Then Return False

        Return True

    End Function
    ''' <summary>
    ''' Same test with the variables ID and VALEUR.
    ''' </summary>
    Public Shared Function IsFichierValeur(ByVal Path As String) As Boolean
        Dim Libelle As String

        Dim t As New Data.MyTable
        t.Fichier = Path
        t.IsVarInTab("ID VALEUR", Libelle)
        If Libelle <> "" Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Tells whether the variable at the zero-based position Indice has unique values. It builds a
    ''' temporary, non-unique, ascending index named TEMPKEY on that single column and asks it to
    ''' check uniqueness. Index columns are numbered from 1, so Indice 0 becomes column 1. An empty
    ''' table or an Indice outside 0 to P-1 returns False.
    ''' </summary>
    Public Shared Function IsIDVar(ByVal Fichier As String, ByVal Indice As Integer) As Boolean
        Dim Tab As New Data.MyTable
        Tab.Fichier = Fichier
        If Tab.N > 0 Then
            If Indice >= 0 And Indice < Tab.P Then
                'On regarde si c'est une valeur unique
                Dim TempKey As New MyDatabaseIndex
                Dim V As Selrazo.Parseur.MyVariables = Tab.VariablesAttributs
                TempKey.mTa = Tab
                TempKey.IsUnique = False
                TempKey.KeyName = "TEMPKEY"

                Dim TempColl As New ArrayList
                TempColl.Add(Indice + 1)
                TempKey.ColumnIDs = TempColl

                Dim TempOrders As New MyOrderValueArray
                TempOrders.Add(MyIndexValue.SortOrder.Asc)
                TempKey.Orders = TempOrders

                Return TempKey.IsUniqueKeySingleColumn(True)
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns the zero-based position of the first variable whose values are unique, or -1 when
    ''' there is none or the table is empty. IsIDVar opens the same file again for each variable it
    ''' checks.
    ''' </summary>
    Public Shared Function GetIDVar(ByVal Fichier As String) As Integer
        Dim IndexID As Integer = -1

        Dim Tab As New Data.MyTable
        Tab.Fichier = Fichier
        If Tab.N > 0 Then
            Dim V As Selrazo.Parseur.MyVariables = Tab.mVariables

            For i = 0 To V.Count - 1
                If IsIDVar(Fichier, i) Then
                    IndexID = i
                    Exit For
                End If
            Next
            Tab.CloseTable()
        End If

        Return IndexID
    End Function
    ''' <summary>
    ''' Copies Fic1 into TEMP._TempID, adds the variable NomVar set to _N_, copies the result to
    ''' DestFile and runs the script at once. The variable name actually used is returned, since it
    ''' may differ from the one asked for.
    ''' </summary>
    Public Shared Function CreateIDVar(ByVal Fic1 As String, ByVal DestFile As String, ByVal NomVar As String) As String
        Dim S As String = ""

        'Copie du fichier
        S += "Proc COPIE ;" + vbCrLf
        S += "  TabIn '" + Fic1 + "' ;" + vbCrLf
        S += "  TabOut 'TEMP._TempID' ;" + vbCrLf
        S += "  Replace ;" + vbCrLf
        S += "Finproc ;" + vbCrLf
        S += vbCrLf

        'Creation d'une variable valide 
        Dim TabFic1 As New Data.MyTable
        TabFic1.Fichier = Fic1
        ' A new name is turned into a valid variable name, and a name already in the table is
        ' swapped for a free one, so existing data is never overwritten.
        If TabFic1.VariablesAttributs.VariableExiste(NomVar) = False Then
            NomVar = TabFic1.VariablesAttributs.GetValideVarName(NomVar)
        Else
            NomVar = TabFic1.VariablesAttributs.GetFreeName(NomVar)
        End If
        TabFic1.CloseTable()

        S += "Tab TEMP._TempID ;" + vbCrLf
        S += "  Ouvre TEMP._TempID ;" + vbCrLf
        S += "  " + NomVar + " = _N_ ;" + vbCrLf
        S += "Fintab ;" + vbCrLf
        S += vbCrLf

        'Copie du fichier
        S += "Proc COPIE ;" + vbCrLf
        S += "  TabIn 'TEMP._TempID' ;" + vbCrLf
        S += "  TabOut '" + DestFile + "' ;" + vbCrLf
        S += "  Replace ;" + vbCrLf
        S += "Finproc ;" + vbCrLf
        S += vbCrLf

        ' RaiseEvent calls handlers synchronously, so the temporary table exists by the time the
        ' delete below runs, provided a handler is attached.
        onCompile(S, True, True)

        File.Delete(RenvoiFichier("TEMP._TEMPID", ".selrazo", False))
        Return NomVar
    End Function
    ''' <summary>
    ''' Builds the same script as CreateIDVar and returns it without running it. The caller must run
    ''' it and then delete TEMP._TempID. The adjusted variable name is not returned.
    ''' </summary>
    Public Shared Function GetSyntaxeCreateIDVar(ByVal Fic1 As String, ByVal DestFile As String, ByVal NomVar As String) As String
        Dim S As String = ""

        'Copie du fichier
        S += "Proc COPIE ;" + vbCrLf
        S += "  TabIn '" + Fic1 + "' ;" + vbCrLf
        S += "  TabOut 'TEMP._TempID' ;" + vbCrLf
        S += "  Replace ;" + vbCrLf
        S += "Finproc ;" + vbCrLf
        S += vbCrLf

        'Creation d'une variable valide 
        Dim TabFic1 As New Data.MyTable
        TabFic1.Fichier = Fic1
        If TabFic1.VariablesAttributs.VariableExiste(NomVar) = False Then
            NomVar = TabFic1.VariablesAttributs.GetValideVarName(NomVar)
        Else
            NomVar = TabFic1.VariablesAttributs.GetFreeName(NomVar)
        End If
        TabFic1.CloseTable()

        S += "Tab TEMP._TempID ;" + vbCrLf
        S += "  Ouvre TEMP._TempID ;" + vbCrLf
        S += "  " + NomVar + " = _N_ ;" + vbCrLf
        S += "Fintab ;" + vbCrLf
        S += vbCrLf

        'Copie du fichier
        S += "Proc COPIE ;" + vbCrLf
        S += "  TabIn 'TEMP._TempID' ;" + vbCrLf
        S += "  TabOut '" + DestFile + "' ;" + vbCrLf
        S += "  Replace ;" + vbCrLf
        S += "Finproc ;" + vbCrLf
        S += vbCrLf

        Return S
    End Function


    ''' <summary>
    ''' Left-joins the values of Ta2 into the layer's table, matching IDFic1 in the layer with
    ''' IDFic2 in Ta2. When the layer's table belongs to a database, an index is built on Ta2 and an
    ''' Update with an inner join is run. Otherwise file scripts copy, join and overwrite the
    ''' layer's table.
    ''' </summary>
    Public Shared Sub JointureGaucheID(ByVal IA As Couches.MyCoucheFactory, ByVal Ta2 As Data.MyTable, ByVal IDFic1 As String, ByVal IDFic2 As String, ByVal Forced As Boolean)
        Dim Fic1, Fic2 As String

        Fic1 = IA.TableSELRAZO.Fichier
        Fic2 = Ta2.Fichier

        Dim Info1, Info2 As System.IO.FileInfo
        Info1 = New FileInfo(Fic1)
        Info2 = New FileInfo(Fic2)

        ' The table name is the file name up to its first dot. Example: "Roads.v2.selrazo" gives
        ' "Roads".
        Dim NomTableBase As String = Info1.Name.Substring(0, Info1.Name.IndexOf("."))
        Dim IsTableInDB As Boolean = False

        ' The layer's table counts as a database table when a database is registered for its
        ' folder and holds a table of that name.
        Dim DB As Data.Database.MyDatabase = Data.DataBases.GetDatabase(Info1.DirectoryName)
        If DB IsNot Nothing Then
            If DB.TableExiste(NomTableBase) Then
                IsTableInDB = True
            End If
        End If


        Dim S As String
        Dim mTA As Data.Database.MyDatabaseTable
        If IsTableInDB Then
            '1 - on crée un index sur ID2
            Dim IsTempTable As Boolean = False
            Dim KeyName As String

            '======================== RECUPERATION d'une Table ========================
            If DB.TableFilenameExiste(Ta2.Fichier) Then
                mTA = DB.GetTableFromFilename(Ta2.Fichier)
                KeyName = DB.Indexs.GetFreeKeyName(mTA.TableName)

                Dim TempColl As New ArrayList
                TempColl.Add((Ta2.mVariables.IndiceVariable(IDFic2) + 1))


                Dim TempOrders As New MyOrderValueArray
                TempOrders.Add(MyIndexValue.SortOrder.Asc)

                DB.Indexs.Add(DB, KeyName, DB.Indexs.GetFreeID, mTA.ID_OBJECT, TempColl, TempOrders, False)


                Dim mKey As MyDatabaseIndex = DB.Indexs(KeyName)
                If mKey IsNot Nothing Then
                    mKey.ConstruitIndex(True)
                End If


            Else
                ' Ta2 is not in the database, so a copy under a free temporary name is attached
                ' and indexed. Ta2 is repointed to that copy, and the copy is deleted after the
                ' update.
                Dim TempTA As String = Database.MyDatabaseTable.GetFreeTemporaireTableName(DB)
                Dim TempFile As String = GetFreeFile(DB.Path, TempTA, ".selrazo")
                System.IO.File.Copy(Ta2.Fichier, TempFile, True)
                Ta2.Fichier = TempFile
                IsTempTable = True
                DB.AttacheTablePourTraitementTemporaire(Ta2, TempTA)
                mTA = DB(TempTA)

                KeyName = DB.Indexs.GetFreeKeyName(TempTA)

                Dim TempColl As New ArrayList
                ' Index column numbers are 1-based, hence the +1 on the variable position.
                TempColl.Add((Ta2.mVariables.IndiceVariable(IDFic2) + 1))


                Dim TempOrders As New MyOrderValueArray
                TempOrders.Add(MyIndexValue.SortOrder.Asc)

                DB.Indexs.Add(DB, KeyName, DB.Indexs.GetFreeID, mTA.ID_OBJECT, TempColl, TempOrders, False)


                Dim mKey As MyDatabaseIndex = DB.Indexs(KeyName)
                If mKey IsNot Nothing Then
                    mKey.ConstruitIndex(True)
                End If
            End If
            '2'on rempli IDENIMAGE avec ID2 grace à la table TEMP

            Dim TMPAlter As String = ""
            Dim TMPUpdateSET As String = "Set "
            Dim KK As Integer = 0

            Dim Va As Parseur.MyVariable
            ' Each Ta2 column other than IDFic2 becomes an assignment from the joined row and,
            ' when the layer lacks it, an added column. Example: Ta2 columns ID2, POP and NAME
            ' with IDFic2 = ID2 give "Set POP = B.POP,NAME = B.NAME". Numeric columns keep their
            ' type, and any other column becomes Varchar of its length.
            For i As Integer = 0 To mTA.Table.mVariables.Count - 1
                Va = mTA.Table.mVariables(i)
                If Va.Nom.ToUpper <> IDFic2.ToUpper Then
                    'Rajouter les Valeurs dans la table
                    'On Rempli IDENIMAGE avec les deux id qui corres
                    If KK = 0 Then
                        TMPUpdateSET += Va.Nom + " = " + "B." + Va.Nom
                        KK += 1
                    Else
                        TMPUpdateSET += "," + Va.Nom + " = " + "B." + Va.Nom
                    End If

                    If IA.TableSELRAZO.mVariables.VariableExiste(Va.Nom) = False Then
                        If Parseur.MyVariable.IsTypeNumeric(Va.mType) Then
                            TMPAlter += "Alter Table " + NomTableBase + " Add Column " + Va.Nom.ToUpper + " " + Va.mType.ToString + ";"
                        Else
                            TMPAlter += "Alter Table " + NomTableBase + " Add Column " + Va.Nom.ToUpper + " Varchar(" + Va.Longueur.ToString + ");"
                        End If
                    End If
                End If
            Next


            S += "Database " + DB.DatabaseName + " ;" + vbCrLf
            S += TMPAlter
            ' Rows of the layer's table without a match in Ta2 keep their values, because the
            ' update goes through an inner join.
            S += "  Update " + NomTableBase + " " + TMPUpdateSET + " FROM " + NomTableBase + " As A" + " Inner Join " + mTA.TableName + " As B"
            S += " On A." + IDFic1 + " = " + "B." + IDFic2 + ";" + vbCrLf
            S += "FinDatabase ;" + vbCrLf

            ' Run with Silent False and the caller's Forced flag, unlike the file scripts in this
            ' class.
            onCompile(S, False, Forced)

            If IsTempTable Then
                DB.DeleteTABLE(mTA.TableName, False, True)
            End If

        Else
            'Copie des fichiers possiblement en read seulement
            S += "Proc COPIE ;" + vbCrLf
            S += "  TabIn '" + Fic1 + "' ;" + vbCrLf
            S += "  TabOut 'TEMP._TempID' ;" + vbCrLf
            S += "  Replace ;" + vbCrLf
            S += "Finproc ;" + vbCrLf
            S += vbCrLf

            S += "Proc COPIE ;" + vbCrLf
            S += "  TabIn '" + Fic2 + "' ;" + vbCrLf
            S += "  TabOut 'TEMP._TEMPCOPIEVALEURS' ;" + vbCrLf
            S += "  Replace ;" + vbCrLf
            S += "Finproc ;" + vbCrLf
            S += vbCrLf

            'Création d'une librairie pour la jointure
            S += "Proc LIB ;" + vbCrLf
            S += "  Nom _TEMP1 ;" + vbCrLf
            S += "  Chem " + Info1.DirectoryName + " ;" + vbCrLf
            S += "Finproc ;" + vbCrLf
            S += vbCrLf

            Dim IndexTaSelrazo As Integer
            Dim NomFic As String
            Dim StrDropVars1 As String = ""

            Dim Ta As New Data.MyTable
            Ta.Fichier = Fic2
            ' Columns of Fic2 other than the two IDs are collected and dropped from the copy of
            ' Fic1, so the joined output takes those columns from Fic2.
            For IndexTaSelrazo = 0 To Ta.mVariables.Count - 1
                NomFic = Ta.mVariables(IndexTaSelrazo).Nom
                If NomFic.ToUpper <> IDFic2.ToUpper And NomFic.ToUpper <> IDFic1.ToUpper Then
                    StrDropVars1 += " " + NomFic
                End If
            Next
            S += "Tab TEMP._TempID ;" + vbCrLf
            S += "  Ouvre TEMP._TempID ;" + vbCrLf
            ' Adds the placeholder _VARTEMP, which is dropped again once the join is done.
            S += "  _VARTEMP = 1 ;" + vbCrLf
            If StrDropVars1 <> "" Then
                S += "  Drop " + StrDropVars1 + " ;" + vbCrLf
            End If

            S += "Fintab ;" + vbCrLf
            S += vbCrLf

            Dim V2 As Selrazo.Parseur.MyVariable = Ta.VariablesAttributs.Variable(IDFic2)
            S += "Tab TEMP._TEMPVALEURS ;" + vbCrLf
            S += "  Ouvre TEMP._TEMPCOPIEVALEURS ;" + vbCrLf
            ' The key in the values copy is renamed to IDFic1 so that both tables share the By
            ' variable. For character keys the length is set first to IDFic2's length.
            If IDFic1.ToUpper <> IDFic2.ToUpper Then
                If V2.mType = Parseur.MyVariable.TypeDeVariable.C Then
                    S += "  Length " + IDFic1 + " = " + V2.Longueur.ToString + " ;" + vbCrLf
                End If
                S += "  " + IDFic1 + " = " + IDFic2 + " ;" + vbCrLf
                S += "  Drop " + IDFic2 + " ;" + vbCrLf
            End If
            S += "Fintab ;" + vbCrLf
            S += vbCrLf

            ' LEFTMERGE keeps every row of the layer's copy, and KeepOrder keeps their original
            ' order.
            S += "Proc JOINTURE ;" + vbCrLf
            S += "  Table1 TEMP._TempID ;" + vbCrLf
            S += "  Table2 TEMP._TEMPVALEURS ;" + vbCrLf
            S += "  TabOut _TEMP1." + Info1.Name + " ;" + vbCrLf
            S += "  By " + IDFic1 + " ;" + vbCrLf
            S += "  KeepOrder ;" + vbCrLf
            S += "  Type LEFTMERGE ;" + vbCrLf
            S += "Finproc ;" + vbCrLf
            S += vbCrLf

            S += "Tab _TEMP1." + Info1.Name + " ;" + vbCrLf
            S += "  Ouvre _TEMP1." + Info1.Name + " ;" + vbCrLf
            S += "  Drop _VARTEMP ;" + vbCrLf
            S += "Fintab ;" + vbCrLf
            S += vbCrLf

            ' Removes the _TEMP1 library definition once the join is written.
            S += "Proc LIB ;" + vbCrLf
            S += "  Nom _TEMP1 ;" + vbCrLf
            S += "  Efface ;" + vbCrLf
            S += "Finproc ;" + vbCrLf
            S += vbCrLf

            onCompile(S, True, Forced)

            ' Deletes all three TEMP tables the script created, after the synchronous run.
            File.Delete(RenvoiFichier("TEMP._TEMPCOPIEVALEURS", ".selrazo", False))
            File.Delete(RenvoiFichier("TEMP._TEMPVALEURS", ".selrazo", False))
            File.Delete(RenvoiFichier("TEMP._TEMPID", ".selrazo", False))

        End If
    End Sub
    ''' <summary>
    ''' Converts the three paths into library.name form and runs a script that opens Fic1 and Fic2
    ''' together into FicOut. It returns True whatever the script does. FusionMSH passes the same
    ''' file as Fic1 and FicOut to append in place.
    ''' </summary>
    Public Shared Function EmpileTables(ByVal Fic1 As String, ByVal Fic2 As String, ByVal FicOut As String) As Boolean
        Fic1 = Get_Librairie_Dot_Nom_FromFileWithOutExtension(Fic1)
        Fic2 = Get_Librairie_Dot_Nom_FromFileWithOutExtension(Fic2)
        FicOut = Get_Librairie_Dot_Nom_FromFileWithOutExtension(FicOut)


        Dim S As String
        S += "Tab " + FicOut + " ;" + vbCrLf
        S += "  Ouvre " + Fic1 + " " + Fic2 + " ;" + vbCrLf
        S += "Fintab ;" + vbCrLf

        onCompile(S, True, True)
        Return True
    End Function

    ''' <summary>
    ''' Checks that the source file exists, that ByVars is not empty and that each space-separated
    ''' variable is in the table. Any failed check throws InvalidCastException. It then fills the
    ''' embedded TriKeepOrder script with the source, a free TEMP table and the sort variables, runs
    ''' it and returns the library.name of the sorted temporary table.
    ''' </summary>
    Public Shared Function TriKeepOrder(ByVal Fic1 As String, ByVal ByVars As String, ByVal IsOrderVar As Boolean) As String
        'Estce que la source existe ?
        If File.Exists(Fic1) = False Then Throw New System.InvalidCastException("Le fichier " + Fic1 + " n'existe pas.")
        If ByVars = "" Then Throw New System.InvalidCastException("Aucune variable de classe n'est spécifiée pour le tri.")

        Dim mTA As New MyTable
        Dim TempTable As String
        Dim mAs As System.Reflection.Assembly
        Dim Str As System.IO.StreamReader
        Dim input As System.IO.Stream
        Dim S As String

        mTA.Fichier = Fic1
        Dim mVAs As Parseur.MyVariables = mTA.VariablesAttributs
        Dim DD = ByVars.Split(" "c)
        For i As Integer = 0 To DD.Length - 1
            If mVAs.VariableExiste(DD(i)) = False Then
                Throw New System.InvalidCastException("La variable " + DD(i) + " n'est pas dans la table " + Fic1 + ".")
            End If
        Next

        ' The sort script is an embedded resource of this assembly. Its placeholders ##SOURCE##,
        ' ##TEMPTABLE## and ##BYVARS## are replaced below.
        mAs = System.Reflection.Assembly.GetExecutingAssembly()
        input = mAs.GetManifestResourceStream("Selrazo.Carte.PGM.TriKeepOrder.mat")
        Str = New System.IO.StreamReader(input)
        S = Str.ReadToEnd()
        Str.Close()

        S = S.Replace("##SOURCE##", Get_Librairie_Dot_Nom_FromFileWithOutExtension(Fic1))
        TempTable = GetFreeFile("TEMP", "_TriKeepOrder", ".selrazo")

        S = S.Replace("##TEMPTABLE##", Get_Librairie_Dot_Nom_FromFileWithOutExtension(TempTable))
        S = S.Replace("##BYVARS##", ByVars)

        ' The temporary table is left in place for the caller, who receives its name.
        onCompile(S, True, True)
        Return Get_Librairie_Dot_Nom_FromFile(TempTable)

    End Function
    ''' <summary>
    ''' Raises Compile with the script. When no handler is attached, nothing runs and no error is
    ''' reported.
    ''' </summary>
    Public Shared Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        RaiseEvent Compile(Code, Silent, Forced)
    End Sub
    ''' <summary>
    ''' Rewrites the table with V.Valeur written into variable V of the selected rows. SelectedIDs
    ''' holds zero-based row numbers and rows are read from 1, so row i is changed when i-1 is
    ''' selected; for example, {0, 2} changes rows 1 and 3. The result is built in
    ''' TEMP._TEMPAFFECTE, then copied over the source and deleted.
    ''' </summary>
    Public Shared Sub AffecterValeurSelection(ByVal TaSelrazo As Selrazo.Data.MyTable, ByVal V As Selrazo.Parseur.MyVariable, ByVal SelectedIDs As Selrazo.Config.Index.MyRowIDArray)
        Dim Vs As Selrazo.Parseur.MyVariables

        Vs = TaSelrazo.VariablesAttributs
        Dim TaTemp As New Selrazo.Data.MyTable
        TaTemp.NouveauFichier = RenvoiFichier("TEMP._TEMPAFFECTE", ".selrazo", False)
        TaTemp.InitTab(Vs)
        Dim IndexNumVar As Integer = Vs.IndiceVariable(V.Nom)
        Dim ValuesLigne() As String

        Dim Ligne As Byte()

        ' When the temporary table reads the same encoding that the source writes, unchanged rows
        ' are copied as raw bytes. Otherwise every row is decoded to text and written again.
        If TaTemp.EncodeIN.Equals(TaSelrazo.EncodeOUT) Then
            For i As Integer = 1 To TaSelrazo.N
                If SelectedIDs.Contains(i - 1) Then
                    ValuesLigne = TaSelrazo.RecupLigneTexte(i)
                    ValuesLigne(IndexNumVar) = V.Valeur
                    Vs.SetValues(ValuesLigne)
                    TaTemp.RempliTab(Vs, False)
                Else
                    Ligne = TaSelrazo.RecupLigne(i)
                    TaTemp.RempliBrut(Ligne)
                End If
            Next
        Else
            For i As Integer = 1 To TaSelrazo.N
                If SelectedIDs.Contains(i - 1) Then
                    ValuesLigne = TaSelrazo.RecupLigneTexte(i)
                    ValuesLigne(IndexNumVar) = V.Valeur
                    Vs.SetValues(ValuesLigne)
                    TaTemp.RempliTab(Vs, False)
                Else
                    ValuesLigne = TaSelrazo.RecupLigneTexte(i)
                    Vs.SetValues(ValuesLigne)
                    TaTemp.RempliTab(Vs, False)
                End If
            Next
        End If


        ' The temporary table is finished and both tables are closed before the copy, so neither
        ' file is held open when the source is overwritten.
        TaTemp.RempliFin()
        TaTemp.CloseTable()
        TaSelrazo.CloseTable()

        Dim FicInfo As New FileInfo(TaSelrazo.Fichier)
        System.IO.File.Copy(RenvoiFichier("TEMP._TEMPAFFECTE", ".selrazo", False), TaSelrazo.Fichier, True)
        File.Delete(RenvoiFichier("TEMP._TEMPAFFECTE", ".selrazo", False))
    End Sub

End Class
End Namespace
