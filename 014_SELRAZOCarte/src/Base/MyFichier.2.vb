' Shared helpers for map and table files: checking file names, merging several MSH files into one
' map, testing a table for required variables, finding or adding a unique ID column, left-joining
' two tables, stacking tables, sorting, and setting a value on selected rows. Most operations
' build a script in the application's table language as text and pass it to onCompile. onCompile
' raises the shared Compile event, so SetHandle must first have subscribed a CartesControl; with
' no handler the scripts do nothing. Scripts work through copies in the TEMP library, and the
' caller deletes those files once the event returns.
Imports SELRAZO.Data.Database
Imports SELRAZO.Data.Database.Index
Imports SELRAZO.Parseur

Imports SELRAZO.Carte.Base.Divers

Namespace Base
    Public Class MyFichier
        ''' <summary>
        ''' Shared by every caller; true while a handler added through SetHandle is subscribed, so
        ''' at most one control receives Compile at a time.
        ''' </summary>
        Public Shared IsHandled As Boolean = False
        ''' <summary>
        ''' Carries the script text plus the Silent and Forced flags to the subscribed control;
        ''' raised only from onCompile.
        ''' </summary>
        Public Shared Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)

        ''' <summary>
        ''' A second call while subscribed is ignored, even for a different control; call
        ''' RemoveHandle first to switch controls.
        ''' </summary>
        Public Shared Sub SetHandle(ByVal mCC As CartesControl)
            If IsHandled Then Exit Sub
            AddHandler Compile, AddressOf mCC.onCompile
            IsHandled = True
        End Sub
        ''' <summary>
        ''' Does nothing if no handler was added; clearing the flag lets SetHandle subscribe again.
        ''' </summary>
        Public Shared Sub RemoveHandle(ByVal mCC As CartesControl)
            If IsHandled = False Then Exit Sub
            RemoveHandler Compile, AddressOf mCC.onCompile
            IsHandled = False
        End Sub

        ''' <summary>
        ''' Opens in the last visited directory and returns the chosen path without its last
        ''' extension, e.g. "C:\d\out.msh" gives "C:\d\out"; returns "" when the dialog is not
        ''' confirmed with OK.
        ''' </summary>
        Public Shared Function SaveDialog_Prefixe(ByVal Filtre As String) As String
            Dim SaveFileDialog1 As New SELRAZO.Windows.Forms.Librairies.SaveFile
            SaveFileDialog1.InitialDirectory = Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            SaveFileDialog1.Filter = Filtre
            Dim result As System.Windows.Forms.DialogResult = SaveFileDialog1.ShowDialog()
            If result = System.Windows.Forms.DialogResult.OK Then
                Dim NomFichier As String = SaveFileDialog1.FileName.Substring(0, SaveFileDialog1.FileName.LastIndexOf("."))
                Return NomFichier
            Else
                Return ""
            End If

        End Function

        ''' <summary>
        ''' The path needs a backslash after its first character. Only a ".MSH" suffix is stripped,
        ''' so "map.selrazo" fails on the dot. "C:\x\Map_1.msh" is checked as "MAP_1".
        ''' </summary>
        Public Shared Function IsValidePathMSHorSELRAZO(ByVal Path As String) As Boolean
            ' An empty path is rejected before any index arithmetic.
            If Path = "" Then Return False
            If Path.IndexOf("\") <= 0 Then Return False
            Dim FileName As String = Path.Substring(Path.LastIndexOf("\") + 1)
            ' A path ending in a backslash leaves no file name and is rejected.
            If FileName = "" Then Return False
            ' Upper-casing makes the ".MSH" test case-insensitive, so ".msh" is stripped too.
            FileName = FileName.ToUpper
            If FileName.EndsWith(".MSH") Then FileName = FileName.Remove(FileName.Length - 4, 4)
            Return IsValidNomFichier(FileName)

        End Function
        ''' <summary>
        ''' The first character must be a letter A-Z or "_", and later characters may also be digits
        ''' 0-9; the test runs on the upper-cased name, so lowercase letters pass. "_A1" is valid,
        ''' "1A" fails on the first character, and "A-B" fails on the dash. An empty name returns
        ''' True because the loop never runs.
        ''' </summary>
        Public Shared Function IsValidNomFichier(ByVal Name As String) As Boolean
            Name = Name.ToUpper
            Dim i, code As Integer
            Dim C As String
            For i = 0 To Name.Length - 1
                C = Name.Substring(i, 1)
                code = Asc(C)
                ' A character outside A-Z that is not "_" fails at position 0; at any later
                ' position it must be a digit.
                If ((code < Asc("A")) Or (code > Asc("Z"))) And (code <> Asc("_")) Then
                    If i = 0 Then
                        Return False
                    Else
                        If (code < Asc("0")) Or (code > Asc("9")) Then Return False
                    End If
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Merges the layers of two or more MSH files into one base map, saved as PathOUT's name
        ''' plus ".selrazo" and as MSH under refPath. It exits without output if there are fewer
        ''' than two paths, the output name is invalid or the first file is missing.
        ''' </summary>
        Friend Shared Sub FusionMSH(ByVal PathOUT As String, ByVal Paths As ArrayList)
            ' At least two inputs are needed to merge anything.
            If Paths.Count < 2 Then Exit Sub
            If IsValidePathMSHorSELRAZO(PathOUT) = False Then Exit Sub
            Dim NomOut, refPath As String
            ' "C:\m\out.msh" gives NomOut "C:\m\out.selrazo" and refPath "C:\m\out"; a name
            ' without ".msh" just gets ".selrazo" appended.
            If PathOUT.ToUpper.EndsWith(".MSH") Then
                NomOut = PathOUT.Remove(PathOUT.Length - 4, 4) & ".selrazo"
                refPath = PathOUT.Remove(PathOUT.Length - 4, 4)
            Else
                NomOut = PathOUT & ".selrazo"
                refPath = PathOUT
            End If

            'on affecte à CartesCalques la bounds du fichier MSH (MyCartes)
            Dim CartesCalques As MyCartes
            ' Only the first file is read for its header: its shape picks the merge branch below,
            ' and its bounds become the bounds of the merged map.
            Dim f As String = Paths(0)
            If System.IO.File.Exists(f) = False Then Exit Sub
            Dim Msh As New SELRAZO.Carte.Formats.MSH.MyMSHInfo
            Try
                ' If the header cannot be read, a message is shown and the merge stops before any
                ' file is written.
                Msh.Lance(f)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, Fonctions.Lang.GetString("CarteControl.Message10"))
                Exit Sub
            End Try

            Dim Shp As SELRAZO.Carte.Formats.MSH.MyMSHInfo.ShapesEnum = Carte.Formats.MSH.MyMSHInfo.ShapesEnum.Aucun
            Shp = Msh.Shape
            CartesCalques = New MyCartes
            CartesCalques.OrigineBounds = Msh.Bounds
            CartesCalques.Bounds = Msh.Bounds

            'On parcours les fichiers MSH pour les ajoutés à MyCartes
            Dim i As Integer
            ' The loop starts at 0, so the first file is loaded again as a layer like the others.
            ' Missing files are skipped silently, and a load error aborts the whole merge before
            ' any output exists.
            For i = 0 To Paths.Count - 1
                f = Paths(i)
                If System.IO.File.Exists(f) = False Then GoTo Suivant
                Dim MyMSH_toMyCartes As New SELRAZO.Carte.Formats.MSH.MyMSH
                Try
                    MyMSH_toMyCartes.Lance(CartesCalques, f, "")
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Information, Fonctions.Lang.GetString("CarteControl.Message10"))
                    Exit Sub
                End Try

Suivant:
            Next


            'Selon le type de Shape des MSH on sauvegarde dans un fichier selrazo de fond de carte.
            Select Case Msh.Shape
                Case Carte.Formats.MSH.MyMSHInfo.ShapesEnum.Point
                    ' With one layer or none loaded there is nothing to merge; the Point branch
                    ' exits here, and the other branches jump to ONMAJ with the same effect.
                    If CartesCalques.mVilles.Count <= 1 Then Exit Sub
                    Dim a As Integer = 0
                    Dim MyCouchePoint As Carte.Couches.Points.MyVilles
                    Dim Pvilles As Carte.Couches.Points.MyVilles
                    For Each entry As DictionaryEntry In CartesCalques.mVilles
                        Pvilles = entry.Value
                        If a = 0 Then
                            MyCouchePoint = Pvilles
                            ' Overwrite is allowed, so an existing NomOut is replaced by the first
                            ' layer's table.
                            System.IO.File.Copy(Pvilles.TableSELRAZO.Fichier, NomOut, True)
                            a = 1
                        Else
                            Dim TA As New SELRAZO.Data.MyTable
                            TA.Fichier = NomOut
                            ' shift is NomOut's row count before stacking. Each appended item's
                            ' file position is moved past those rows, e.g. with 120 rows already
                            ' present, position 5 becomes 125.
                            Dim shift As Integer = TA.N
                            ' The table is closed before the stacking script rewrites the same
                            ' file.
                            TA.CloseTable()

                            ' NomOut is both the first input and the output, so the layer's rows
                            ' are appended to the file in place.
                            EmpileTables(NomOut, Pvilles.TableSELRAZO.Fichier, NomOut)
                            For Each ville As Carte.Couches.Points.MyVille In Pvilles
                                ville.IndexPostionDansFichier += shift
                                ' An ID already used in the combined layer is replaced with one
                                ' from GetFreeID, so IDs stay unique after the merge.
                                If MyCouchePoint.ItemExiste(ville.ID) Then
                                    ville.ID = MyCouchePoint.GetFreeID(ville.ID)
                                End If
                                MyCouchePoint.AddMSH(ville, False, False)
                            Next

                        End If

                    Next

                    Dim SELRAZO_to_MSH As New SELRAZO.Carte.Formats.MSH.MyMIGtoMSH
                    ' The MSH is written with the projection of the loaded map and the bounds
                    ' taken from the first file.
                    SELRAZO_to_MSH.Save(refPath, MyCouchePoint, CartesCalques.mProjection, CartesCalques.OrigineBounds)

                Case Carte.Formats.MSH.MyMSHInfo.ShapesEnum.PolyLine, Carte.Formats.MSH.MyMSHInfo.ShapesEnum.PolyLine3D
                    If CartesCalques.mReseaux.Count <= 1 Then GoTo ONMAJ
                    Dim a As Integer = 0
                    Dim MyCoucheReseaux As Carte.Couches.Reseaux.MyReseaux
                    Dim Rs As Carte.Couches.Reseaux.MyReseaux
                    For Each entry As DictionaryEntry In CartesCalques.mReseaux
                        Rs = entry.Value
                        ' Every layer's point files are opened before merging and stay open until
                        ' the loop after the save closes them.
                        Rs.OpenPTS()
                        Rs.OpenPTSItems()
                        If a = 0 Then
                            MyCoucheReseaux = Rs

                            System.IO.File.Copy(Rs.TableSELRAZO.Fichier, NomOut, True)
                            a = 1
                        Else
                            Dim TA As New SELRAZO.Data.MyTable
                            TA.Fichier = NomOut
                            Dim shift As Integer = TA.N
                            TA.CloseTable()

                            EmpileTables(NomOut, Rs.TableSELRAZO.Fichier, NomOut)
                            For Each Re As Carte.Couches.Reseaux.MyReseau In Rs
                                Re.IndexPostionDansFichier += shift
                                If MyCoucheReseaux.ItemExiste(Re.ID) Then
                                    Re.ID = MyCoucheReseaux.GetFreeID(Re.ID)
                                End If
                                MyCoucheReseaux.AddMSH(Re, False, False)
                            Next

                        End If

                    Next

                    Dim SELRAZO_to_MSH As New SELRAZO.Carte.Formats.MSH.MyMIGtoMSH
                    SELRAZO_to_MSH.Save(refPath, MyCoucheReseaux, CartesCalques.mProjection, CartesCalques.OrigineBounds, False)
                    ' Closes what the merge loop opened, for every layer including the first.
                    For Each entry As DictionaryEntry In CartesCalques.mReseaux
                        Rs = entry.Value
                        Rs.ClosePTSItems()
                        Rs.ClosePTS()
                    Next


                Case Carte.Formats.MSH.MyMSHInfo.ShapesEnum.Polygon
                    If CartesCalques.mPolygones.Count <= 1 Then GoTo ONMAJ
                    Dim a As Integer = 0
                    Dim ZeCoucheDePolygones As Carte.Couches.Polygones.MyPolygones
                    Dim Zone As Carte.Couches.Polygones.MyPolygones
                    For Each entry As DictionaryEntry In CartesCalques.mPolygones
                        Zone = entry.Value
                        ' Opened here for each polygon layer and closed after the save, as in the
                        ' polyline branch.
                        Zone.OpenPTS()
                        Zone.OpenPTSItems()
                        If a = 0 Then
                            ZeCoucheDePolygones = Zone
                            System.IO.File.Copy(Zone.TableSELRAZO.Fichier, NomOut, True)
                            a = 1
                        Else
                            Dim TA As New SELRAZO.Data.MyTable
                            TA.Fichier = NomOut
                            Dim shift As Integer = TA.N
                            TA.CloseTable()

                            EmpileTables(NomOut, Zone.TableSELRAZO.Fichier, NomOut)
                            For Each PG As Carte.Couches.Polygones.MyPolygone In Zone
                                PG.IndexPostionDansFichier += shift
                                If ZeCoucheDePolygones.ItemExiste(PG.ID) Then
                                    PG.ID = ZeCoucheDePolygones.GetFreeID(PG.ID)
                                End If
                                ZeCoucheDePolygones.AddMSH(PG, False, False)
                            Next

                        End If

                    Next

                    Dim SELRAZO_to_MSH As New SELRAZO.Carte.Formats.MSH.MyMIGtoMSH
                    SELRAZO_to_MSH.Save(refPath, ZeCoucheDePolygones, CartesCalques.mProjection, CartesCalques.OrigineBounds, False)
                    For Each entry As DictionaryEntry In CartesCalques.mPolygones
                        Zone = entry.Value
                        Zone.ClosePTSItems()
                        Zone.ClosePTS()
                    Next


            End Select


' Common exit for the branches that have nothing to merge.
ONMAJ:

        End Sub

        ''' <summary>
        ''' Returns True only when IsVarInTab leaves GetVar empty for the list "ID X Y IDZONE"; any
        ''' text placed in GetVar makes it False. If GetVar stays Nothing, VB compares it equal to
        ''' "", so the result is True.
        ''' </summary>
        Public Shared Function IsFichierFondDeCarte(ByVal Path As String) As Boolean
            Dim GetVar As String
            Dim TA As New SELRAZO.Data.MyTable
            TA.Fichier = Path
            TA.IsVarInTab("ID X Y IDZONE", GetVar)
            TA.CloseTable()
            If GetVar <> "" Then Return False
            Return True
        End Function
        ''' <summary>
        ''' Same test as IsFichierFondDeCarte, with only "ID X Y" required.
        ''' </summary>
        Public Shared Function IsFichierDePoint(ByVal Path As String) As Boolean
            Dim GetVar As String
            Dim TA As New SELRAZO.Data.MyTable
            TA.Fichier = Path
            TA.IsVarInTab("ID X Y", GetVar)
            TA.CloseTable()
            If GetVar <> "" Then Return False
            Return True
        End Function
        ''' <summary>
        ''' Same test, requiring "ID VALEUR".
        ''' </summary>
        Public Shared Function IsFichierValeur(ByVal Path As String) As Boolean
            Dim GetVar As String
            Dim TA As New SELRAZO.Data.MyTable
            TA.Fichier = Path
            TA.IsVarInTab("ID VALEUR", GetVar)
            TA.CloseTable()
            If GetVar <> "" Then Return False
            Return True
        End Function
        ''' <summary>
        ''' True when the text values in column Indice are distinct across rows 1 to N. It returns
        ''' False for an empty table, an index outside 0 to P-1, or at the first repeat; "A","B","A"
        ''' fails at row 3. ArrayList.Contains scans the list, so the cost grows with the square of
        ''' the row count.
        ''' </summary>
        Public Shared Function IsIDVar(ByVal Fichier As String, ByVal Indice As Integer) As Boolean
            Dim TA As New SELRAZO.Data.MyTable
            TA.Fichier = Fichier
            If TA.N <= 0 Then Return False
            If Indice < 0 Or Indice >= TA.P Then Return False
            Dim Lig() As String
            Dim Vars As MyVariables = TA.VariablesAttributs
            Dim IsMemoire As New ArrayList
            For i As Integer = 1 To TA.N
                Lig = TA.RecupLigneTexte(i)
                If IsMemoire.Contains(Lig(Indice)) Then
                    IsMemoire.Clear()
                    TA.CloseTable()
                    Return False
                Else
                    IsMemoire.Add(Lig(Indice))
                End If
            Next
            IsMemoire.Clear()
            TA.CloseTable()
            Return True

        End Function
        ''' <summary>
        ''' Returns the first column index whose values are all distinct, or -1. If column 0 repeats
        ''' and column 1 does not, the result is 1. Each candidate reopens the file through IsIDVar.
        ''' </summary>
        Public Shared Function GetIDVar(ByVal Fichier As String) As Integer
            Dim DefID As Integer = -1
            Dim TA As New SELRAZO.Data.MyTable
            TA.Fichier = Fichier
            If TA.N <= 0 Then Return DefID
            With TA.mVariables
                For i As Integer = 0 To .Count - 1
                    If IsIDVar(Fichier, i) Then
                        DefID = i
                        Exit For
                    End If
                Next
            End With

            TA.CloseTable()
            Return DefID

        End Function

        ''' <summary>
        ''' Copies Fic1 to TEMP._TempID, adds column NomVar set to _N_, copies the result to
        ''' DestFile, runs the script and returns the column name actually used.
        ''' </summary>
        Public Shared Function CreateIDVar(ByVal Fic1 As String, ByVal DestFile As String, ByVal NomVar As String) As String
            Dim Syntaxe As String = ""
            Syntaxe &= "Proc COPIE ;" & vbCrLf
            Syntaxe &= "  TabIn '" & Fic1 & "' ;" & vbCrLf
            Syntaxe &= "  TabOut 'TEMP._TempID' ;" & vbCrLf
            Syntaxe &= "  Replace ;" & vbCrLf
            Syntaxe &= "Finproc ;" & vbCrLf
            Syntaxe &= vbCrLf
            Dim TA As New SELRAZO.Data.MyTable
            TA.Fichier = Fic1
            ' A new name is passed through GetValideVarName; a name already in the table is
            ' replaced by GetFreeName so the existing column is not overwritten.
            If TA.VariablesAttributs.VariableExiste(NomVar) = False Then
                NomVar = TA.VariablesAttributs.GetValideVarName(NomVar)
            Else
                NomVar = TA.VariablesAttributs.GetFreeName(NomVar)
            End If
            TA.CloseTable()
            Syntaxe &= "Tab TEMP._TempID ;" & vbCrLf
            Syntaxe &= "  Ouvre TEMP._TempID ;" & vbCrLf
            Syntaxe &= "  " & NomVar & " = _N_ ;" & vbCrLf
            Syntaxe &= "Fintab ;" & vbCrLf
            Syntaxe &= vbCrLf
            Syntaxe &= "Proc COPIE ;" & vbCrLf
            Syntaxe &= "  TabIn 'TEMP._TempID' ;" & vbCrLf
            Syntaxe &= "  TabOut '" & DestFile & "' ;" & vbCrLf
            Syntaxe &= "  Replace ;" & vbCrLf
            Syntaxe &= "Finproc ;" & vbCrLf
            Syntaxe &= vbCrLf
            ' RaiseEvent calls the handler synchronously, so the temporary copy is deleted only
            ' after the handler returns.
            onCompile(Syntaxe, True, True)
            System.IO.File.Delete(Config.Fonctions.RenvoiFichier("TEMP._TEMPID"))
            Return NomVar

        End Function
        ''' <summary>
        ''' Builds the same script as CreateIDVar but does not run it. The adjusted column name
        ''' appears only inside the script, and running the script and deleting TEMP._TempID are
        ''' left to the caller.
        ''' </summary>
        Public Shared Function GetSyntaxeCreateIDVar(ByVal Fic1 As String, ByVal DestFile As String, ByVal NomVar As String) As String
            Dim Syntaxe As String = ""
            Syntaxe &= "Proc COPIE ;" & vbCrLf
            Syntaxe &= "  TabIn '" & Fic1 & "' ;" & vbCrLf
            Syntaxe &= "  TabOut 'TEMP._TempID' ;" & vbCrLf
            Syntaxe &= "  Replace ;" & vbCrLf
            Syntaxe &= "Finproc ;" & vbCrLf
            Syntaxe &= vbCrLf
            Dim TA As New SELRAZO.Data.MyTable
            TA.Fichier = Fic1
            If TA.VariablesAttributs.VariableExiste(NomVar) = False Then
                NomVar = TA.VariablesAttributs.GetValideVarName(NomVar)
            Else
                NomVar = TA.VariablesAttributs.GetFreeName(NomVar)
            End If
            TA.CloseTable()
            Syntaxe &= "Tab TEMP._TempID ;" & vbCrLf
            Syntaxe &= "  Ouvre TEMP._TempID ;" & vbCrLf
            Syntaxe &= "  " & NomVar & " = _N_ ;" & vbCrLf
            Syntaxe &= "Fintab ;" & vbCrLf
            Syntaxe &= vbCrLf
            Syntaxe &= "Proc COPIE ;" & vbCrLf
            Syntaxe &= "  TabIn 'TEMP._TempID' ;" & vbCrLf
            Syntaxe &= "  TabOut '" & DestFile & "' ;" & vbCrLf
            Syntaxe &= "  Replace ;" & vbCrLf
            Syntaxe &= "Finproc ;" & vbCrLf
            Syntaxe &= vbCrLf
            Return Syntaxe

        End Function

        ''' <summary>
        ''' Copies every column of the second table except its ID into the first table's file,
        ''' matching rows where the column IDFic1 equals IDFic2. When the first file is a table of a
        ''' known database, a database Update with an inner join is used; otherwise a script copies
        ''' both tables to TEMP, merges them and writes the result back over the first file.
        ''' </summary>
        Public Shared Sub JointureGaucheID(ByVal IA As IAttributable, ByVal Ta2 As SELRAZO.Data.MyTable, ByVal IDFic1 As String, ByVal IDFic2 As String, ByVal Forced As Boolean)
            Dim Fic1, Fic2 As String
            With IA.TableSELRAZO
                Fic1 = .Fichier
            End With
            With Ta2
                Fic2 = .Fichier
            End With
            Dim MyFich1 As New IO.FileInfo(Fic1)
            Dim MyFich2 As New IO.FileInfo(Fic2)

            Dim IsDataBase As Boolean
            ' Table name is the file name without its extension, e.g. "roads.selrazo" gives
            ' "roads".
            Dim TableDestination As String = MyFich1.Name.Substring(0, MyFich1.Name.LastIndexOf("."))
            IsDataBase = False
            ' The database is looked up by the directory holding the first file.
            Dim MyDatabase As MyDatabase = Data.Declarations.DataBases.GetDatabase(MyFich1.DirectoryName)
            If MyDatabase Is Nothing = False Then
                If MyDatabase.TableExiste(TableDestination) Then IsDataBase = True
            End If


            ' Starts as Nothing; VB's & treats it as an empty string.
            Dim Syntaxe As String
            If IsDataBase Then
                Dim IsTableTemp As Boolean = False
                Dim MyTable2 As MyDatabaseTable
                ' If the second file already belongs to the database, the index is built on it
                ' directly. Otherwise it is copied into the database directory under a free
                ' temporary name and attached first.
                If MyDatabase.TableFilenameExiste(Ta2.Fichier) Then
                    MyTable2 = MyDatabase.GetTableFromFilename(Ta2.Fichier)
                    Dim KeyName2 As String = MyDatabase.Indexs.GetFreeKeyName(MyTable2.TableName)

                    Dim List2 As New ArrayList
                    ' IndiceVariable is the zero-based position also used to index row arrays; the
                    ' index column list takes it plus one, so the first column is 1.
                    List2.Add(Ta2.mVariables.IndiceVariable(IDFic2) + 1)
                    Dim VOrderValue2 As New MyOrderValueArray
                    VOrderValue2.Add(MyIndexValue.SortOrder.Croissant)
                    MyDatabase.Indexs.Add(MyDatabase, KeyName2, MyDatabase.Indexs.GetFreeID, MyTable2.ID_OBJECT, List2, VOrderValue2)
                    Dim idx2 As MyDatabaseIndex = MyDatabase.Indexs.Item(KeyName2)
                    If Not (idx2 Is Nothing) Then idx2.ConstruitIndex(True)

                Else
                    Dim IndiceTemporaireTable As String = MyDatabaseTable.GetFreeTemporaireTableName(MyDatabase)
                    Dim TemporaireFile As String = Config.Fonctions.GetFreeFile(MyDatabase.Path, IndiceTemporaireTable, ".selrazo")
                    System.IO.File.Copy(Ta2.Fichier, TemporaireFile)
                    ' The passed table object is pointed at the temporary copy and keeps pointing
                    ' there after this method returns.
                    Ta2.Fichier = TemporaireFile
                    IsTableTemp = True

                    MyDatabase.AttacheTablePourTraitementTemporaire(Ta2, IndiceTemporaireTable)
                    MyTable2 = MyDatabase.Item(IndiceTemporaireTable)
                    Dim KeyName2 As String = MyDatabase.Indexs.GetFreeKeyName(IndiceTemporaireTable)

                    Dim List2 As New ArrayList
                    List2.Add(Ta2.mVariables.IndiceVariable(IDFic2) + 1)
                    Dim VOrderValue2 As New MyOrderValueArray
                    VOrderValue2.Add(MyIndexValue.SortOrder.Croissant)
                    MyDatabase.Indexs.Add(MyDatabase, KeyName2, MyDatabase.Indexs.GetFreeID, MyTable2.ID_OBJECT, List2, VOrderValue2)
                    Dim idx2 As MyDatabaseIndex = MyDatabase.Indexs.Item(KeyName2)
                    If Not (idx2 Is Nothing) Then idx2.ConstruitIndex(True)

                End If


                Dim AlterSyntaxe As String = ""
                Dim SetVars As String = "Set "
                Dim i As Integer = 0
                Dim n As Integer = 0
                ' Builds "Set X = B.X,Y = B.Y" from every second-table column except IDFic2,
                ' compared without case. Each column missing from the destination gets an "Alter
                ' Table ... Add Column" statement: a numeric column keeps its type name, and any
                ' other type becomes Varchar of its length.
                For Each vvv As MyVariable In MyTable2.Table.mVariables
                    If vvv.Nom.ToUpper = IDFic2.ToUpper Then GoTo Suivant
                    If n = 0 Then
                        SetVars &= vvv.Nom & " = B." & vvv.Nom
                        n += 1
                    Else
                        SetVars &= "," & vvv.Nom & " = B." & vvv.Nom
                    End If
                    If IA.TableSELRAZO.mVariables.VariableExiste(vvv.Nom) = False Then
                        If MyVariable.IsTypeNumeric(vvv.mType) Then
                            AlterSyntaxe &= "Alter Table " & TableDestination & " Add Column " & vvv.Nom.ToUpper & " " & vvv.mType.ToString & ";"
                        Else
                            AlterSyntaxe &= "Alter Table " & TableDestination & " Add Column " & vvv.Nom.ToUpper & " Varchar(" & vvv.Longueur.ToString & ");"
                        End If
                    End If
Suivant:
                    i += 1
                Next vvv
                Syntaxe &= "Database " & MyDatabase.DatabaseName & " ;" & vbCrLf
                Syntaxe &= AlterSyntaxe
                ' A is the destination and B the second table, so every matched destination row
                ' takes B's values.
                Syntaxe &= "  Update " & TableDestination & " " & SetVars & " FROM " & TableDestination & " As A Inner Join " & MyTable2.TableName & " As B"
                Syntaxe &= " On A." & IDFic1 & " = B." & IDFic2 & ";" & vbCrLf
                Syntaxe &= "FinDatabase ;" & vbCrLf
                onCompile(Syntaxe, False, Forced)
                ' Only a table attached here as temporary is removed; a table that already
                ' belonged to the database is kept.
                If IsTableTemp Then MyDatabase.DeleteTABLE(MyTable2.TableName, False, True)


            Else

                'COPIE du fichier en premier arguement
                Syntaxe &= "Proc COPIE ;" & vbCrLf
                Syntaxe &= "  TabIn '" & Fic1 & "' ;" & vbCrLf
                Syntaxe &= "  TabOut 'TEMP._TempID' ;" & vbCrLf
                Syntaxe &= "  Replace ;" & vbCrLf
                Syntaxe &= "Finproc ;" & vbCrLf
                Syntaxe &= vbCrLf

                'COPIE du fichier en deuxieme arguement
                Syntaxe &= "Proc COPIE ;" & vbCrLf
                Syntaxe &= "  TabIn '" & Fic2 & "' ;" & vbCrLf
                Syntaxe &= "  TabOut 'TEMP._TEMPCOPIEVALEURS' ;" & vbCrLf
                Syntaxe &= "  Replace ;" & vbCrLf
                Syntaxe &= "Finproc ;" & vbCrLf
                Syntaxe &= vbCrLf

                ' Alias _TEMP1 points at the first file's directory, so the join output below
                ' replaces the original file; the alias is released at the end of the script.
                Syntaxe &= "Proc LIB ;" & vbCrLf
                Syntaxe &= "  Nom _TEMP1 ;" & vbCrLf
                Syntaxe &= "  Chem " & MyFich1.DirectoryName & " ;" & vbCrLf
                Syntaxe &= "Finproc ;" & vbCrLf
                Syntaxe &= vbCrLf

                'Récupération de la liste des variable du deuxieme fichier sauf l'ID
                Dim TableVALEUR As New SELRAZO.Data.MyTable
                TableVALEUR.Fichier = Fic2
                Dim Lvars As String = ""
                Dim v As String
                For i As Integer = 0 To TableVALEUR.mVariables.Count - 1
                    v = TableVALEUR.mVariables(i).Nom
                    If v.ToUpper = IDFic2.ToUpper Then GoTo NextV
                    If v.ToUpper = IDFic1.ToUpper Then GoTo NextV

                    Lvars &= " " & v
NextV:
                Next

                'AFFECTATION DE LA VARIABLE _VARTEMP = 1
                Syntaxe &= "Tab TEMP._TempID ;" & vbCrLf
                Syntaxe &= "  Ouvre TEMP._TempID ;" & vbCrLf
                Syntaxe &= "  _VARTEMP = 1 ;" & vbCrLf
                If Lvars <> "" Then

                    Syntaxe &= "  Drop " & Lvars & " ;" & vbCrLf
                End If
                Syntaxe &= "Fintab ;" & vbCrLf
                Syntaxe &= vbCrLf

                'Determine si VALEUR(Letypage)
                Dim MyIDVAL As MyVariable = TableVALEUR.VariablesAttributs.Variable(IDFic2)

                'Syntaxe a appliquer en cas de variable de type Text
                Syntaxe &= "Tab TEMP._TEMPVALEURS ;" & vbCrLf
                Syntaxe &= "  Ouvre TEMP._TEMPCOPIEVALEURS ;" & vbCrLf
                ' When the key names differ, the second copy's ID is renamed to IDFic1 so both
                ' tables share the By key. With IDFic1 "CODE" and a character IDFic2 "ID" of
                ' length 5, this writes "Length CODE = 5", then "CODE = ID", then "Drop ID".
                If IDFic1.ToUpper <> IDFic2.ToUpper Then
                    If MyIDVAL.mType = MyVariable.TypeDeVariable.C Then
                        Syntaxe &= "  Length " & IDFic1 & " = " & MyIDVAL.Longueur.ToString & " ;" & vbCrLf
                    End If
                    Syntaxe &= "  " & IDFic1 & " = " & IDFic2 & " ;" & vbCrLf
                    Syntaxe &= "  Drop " & IDFic2 & " ;" & vbCrLf
                End If
                Syntaxe &= "Fintab ;" & vbCrLf
                Syntaxe &= vbCrLf

                'Jointure Entre les deux fichier
                Syntaxe &= "Proc JOINTURE ;" & vbCrLf
                Syntaxe &= "  Table1 TEMP._TempID ;" & vbCrLf
                Syntaxe &= "  Table2 TEMP._TEMPVALEURS ;" & vbCrLf
                Syntaxe &= "  TabOut _TEMP1." & MyFich1.Name & " ;" & vbCrLf
                Syntaxe &= "  By " & IDFic1 & " ;" & vbCrLf
                Syntaxe &= "  KeepOrder ;" & vbCrLf
                Syntaxe &= "  Type LEFTMERGE ;" & vbCrLf
                Syntaxe &= "Finproc ;" & vbCrLf
                Syntaxe &= vbCrLf

                'Suppression de la variable temporaire _VARTEMP
                Syntaxe &= "Tab _TEMP1." & MyFich1.Name & " ;" & vbCrLf
                Syntaxe &= "  Ouvre _TEMP1." & MyFich1.Name & " ;" & vbCrLf
                Syntaxe &= "  Drop _VARTEMP ;" & vbCrLf
                Syntaxe &= "Fintab ;" & vbCrLf
                Syntaxe &= vbCrLf

                'Déverouillage de LIB _TEMP1
                Syntaxe &= "Proc LIB ;" & vbCrLf
                Syntaxe &= "  Nom _TEMP1 ;" & vbCrLf
                Syntaxe &= "  Efface ;" & vbCrLf
                Syntaxe &= "Finproc ;" & vbCrLf
                Syntaxe &= vbCrLf
                ' Unlike the database branch, this script runs silently.
                onCompile(Syntaxe, True, Forced)

                ' The three TEMP copies are removed once the handler has run the script.
                System.IO.File.Delete(Config.Fonctions.RenvoiFichier("TEMP._TEMPCOPIEVALEURS"))
                System.IO.File.Delete(Config.Fonctions.RenvoiFichier("TEMP._TEMPVALEURS"))
                System.IO.File.Delete(Config.Fonctions.RenvoiFichier("TEMP._TEMPID"))

            End If


        End Sub
        ''' <summary>
        ''' Writes a script that opens Fic1 then Fic2 into one table FicOut, using the aliases
        ''' _TEMP1, _TEMP2 and _TEMP3 for the three directories. It returns False only when FicOut's
        ''' directory does not exist, before anything runs; otherwise it returns True whatever the
        ''' script does. File names are used without their extension.
        ''' </summary>
        Public Shared Function EmpileTables(ByVal Fic1 As String, ByVal Fic2 As String, ByVal FicOut As String) As Boolean
            'emplisage des fichiers
            Dim CHEM1 As String
            Dim MyFich1 As New IO.FileInfo(Fic1)
            Dim MyFich2 As New IO.FileInfo(Fic2)

            Dim Syntaxe As String
            Syntaxe &= "Proc LIB ;" & vbCrLf
            Syntaxe &= "  Nom _TEMP1 ;" & vbCrLf
            Syntaxe &= "  Chem " & MyFich1.DirectoryName & " ;" & vbCrLf
            Syntaxe &= "Finproc ;" & vbCrLf
            Syntaxe &= vbCrLf

            Syntaxe &= "Proc LIB ;" & vbCrLf
            Syntaxe &= "  Nom _TEMP2 ;" & vbCrLf
            Syntaxe &= "  Chem " & MyFich2.DirectoryName & " ;" & vbCrLf
            Syntaxe &= "Finproc ;" & vbCrLf
            Syntaxe &= vbCrLf

            ' "C:\m\out.selrazo" gives CHEM1 "C:\m" and FicOut "out.selrazo", and the table name
            ' becomes "out".
            CHEM1 = FicOut.Substring(0, FicOut.LastIndexOf("\"))
            FicOut = FicOut.Substring(FicOut.LastIndexOf("\") + 1)
            If System.IO.Directory.Exists(CHEM1) Then
                Syntaxe &= "Proc LIB ;" & vbCrLf
                Syntaxe &= "  Nom _TEMP3 ;" & vbCrLf
                Syntaxe &= "  Chem " & CHEM1 & " ;" & vbCrLf
                Syntaxe &= "Finproc ;" & vbCrLf
                Syntaxe &= vbCrLf
            Else
                Return False
            End If

            Syntaxe &= "Tab _TEMP3." & FicOut.Substring(0, FicOut.LastIndexOf(".")) & " ;" & vbCrLf
            Syntaxe &= "  Ouvre _TEMP1." & MyFich1.Name.Substring(0, MyFich1.Name.LastIndexOf(".")) & " _TEMP2." & MyFich2.Name.Substring(0, MyFich2.Name.LastIndexOf(".")) & " ;" & vbCrLf
            Syntaxe &= "Fintab ;" & vbCrLf
            Syntaxe &= vbCrLf

            ' All three aliases are released so later scripts can reuse the names.
            Syntaxe &= "Proc LIB ;" & vbCrLf
            Syntaxe &= "  Nom _TEMP1 ;" & vbCrLf
            Syntaxe &= "  Efface ;" & vbCrLf
            Syntaxe &= "Finproc ;" & vbCrLf
            Syntaxe &= vbCrLf

            Syntaxe &= "Proc LIB ;" & vbCrLf
            Syntaxe &= "  Nom _TEMP2 ;" & vbCrLf
            Syntaxe &= "  Efface ;" & vbCrLf
            Syntaxe &= "Finproc ;" & vbCrLf
            Syntaxe &= vbCrLf

            Syntaxe &= "Proc LIB ;" & vbCrLf
            Syntaxe &= "  Nom _TEMP3 ;" & vbCrLf
            Syntaxe &= "  Efface ;" & vbCrLf
            Syntaxe &= "Finproc ;" & vbCrLf
            Syntaxe &= vbCrLf
            ' Runs silently without Forced, unlike the other generated scripts.
            onCompile(Syntaxe, True, False)
            Return True
        End Function

        ''' <summary>
        ''' Checks the input, fills an embedded script template with the source table, a new
        ''' temporary table and the sort variables, and runs it. It returns the temporary table as
        ''' "library.name"; that table is left in place for the caller.
        ''' </summary>
        Public Shared Function TriKeepOrder(ByVal Fic1 As String, ByVal ByVars As String, ByVal IsOrderVar As Boolean) As String
            ' The errors are raised as InvalidCastException with French messages: missing file,
            ' empty variable list, or a variable not in the table.
            If System.IO.File.Exists(Fic1) = False Then Throw New InvalidCastException("Le fichier " & Fic1 & " n'existe pas.")
            If ByVars = "" Then Throw New InvalidCastException("Aucune variable de classe n'est spécifiée pour le tri.")


            Dim TA As New SELRAZO.Data.MyTable
            TA.Fichier = Fic1
            Dim MyVariables As SELRAZO.Parseur.MyVariables = TA.VariablesAttributs
            ' Sort variables are separated by single spaces, and each one must exist in the table.
            Dim NomClasses() As String = ByVars.Split(" "c)
            Dim i As Integer
            For i = 0 To NomClasses.Length - 1
                If MyVariables.VariableExiste(NomClasses(i)) = False Then Throw New InvalidCastException("La variable " & NomClasses(i) & " n'est pas dans la table " & Fic1 & ".")

            Next
            TA.CloseTable()

            Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim myStream As System.IO.Stream = myAssembly.GetManifestResourceStream("SELRAZO.Carte.PGM.TriKeepOrder.mat")
            Dim myStr As System.IO.StreamReader = New System.IO.StreamReader(myStream)
            Dim strpgm As String = myStr.ReadToEnd
            myStr.Close()

            strpgm = strpgm.Replace("##SOURCE##", Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Fic1))
            ' A free file name in TEMP starting with "_TriKeepOrder" keeps repeated sorts from
            ' overwriting each other.
            Dim TempTable As String = Config.Fonctions.GetFreeFile("TEMP", "_TriKeepOrder", ".selrazo")
            strpgm = strpgm.Replace("##TEMPTABLE##", Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(TempTable))
            strpgm = strpgm.Replace("##BYVARS##", ByVars)
            onCompile(strpgm, True, True)
            Return Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(TempTable)

        End Function

        ''' <summary>
        ''' The single point where generated scripts leave this class; with no subscribed handler,
        ''' the event has no effect.
        ''' </summary>
        Public Shared Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
            RaiseEvent Compile(Code, Silent, Forced)
        End Sub


        'AFFECTATION DE VALEURS A DES SELECTIONS
        Public Shared Sub AffecterValeurSelection(ByVal TaSelrazo As SELRAZO.Data.MyTable, ByVal V As Parseur.MyVariable, ByVal A As ArrayList)
            Dim Vars As MyVariables = TaSelrazo.VariablesAttributs
            Dim TaOutSELRAZO As New Data.MyTable
            TaOutSELRAZO.NouveauFichier = Config.Fonctions.RenvoiFichier("TEMP._TEMPAFFECTE")
            TaOutSELRAZO.InitTab(Vars)

            Dim i As Integer
            Dim Lig() As String
            Dim Ref As Integer = Vars.IndiceVariable(V.Nom)
            Dim ligE() As Byte
            ' When the output encoding matches the source, unselected rows are copied as raw bytes
            ' without decoding; otherwise every row is decoded and rewritten through Vars.
            If TaOutSELRAZO.EncodeIN.Equals(TaSelrazo.EncodeOUT) Then
                For i = 1 To TaSelrazo.N
                    If A.Contains(i) Then
                        Lig = TaSelrazo.RecupLigneTexte(i)
                        Lig(Ref) = V.Valeur
                        Vars.SetValues(Lig)
                        TaOutSELRAZO.RempliTab(Vars, False)
                    Else
                        ligE = TaSelrazo.RecupLigne(i)
                        TaOutSELRAZO.RempliBrut(ligE)
                    End If
                Next
            Else


                For i = 1 To TaSelrazo.N
                    If A.Contains(i) Then
                        Lig = TaSelrazo.RecupLigneTexte(i)
                        Lig(Ref) = V.Valeur
                        Vars.SetValues(Lig)
                        TaOutSELRAZO.RempliTab(Vars, False)
                    Else
                        Lig = TaSelrazo.RecupLigneTexte(i)
                        Vars.SetValues(Lig)
                        TaOutSELRAZO.RempliTab(Vars, False)
                    End If
                Next
            End If

            ' The output is finished and closed, and the source is closed too, before its file is
            ' overwritten by the copy.
            TaOutSELRAZO.RempliFin()
            TaOutSELRAZO.CloseTable()
            TaSelrazo.CloseTable()
            Dim MyFichier As New System.IO.FileInfo(TaSelrazo.Fichier)
            System.IO.File.Copy(Config.Fonctions.RenvoiFichier("TEMP._TEMPAFFECTE"), TaSelrazo.Fichier, True)
            System.IO.File.Delete(Config.Fonctions.RenvoiFichier("TEMP._TEMPAFFECTE"))

        End Sub
    End Class
End Namespace
