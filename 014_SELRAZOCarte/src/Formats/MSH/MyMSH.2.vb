' Reads a binary .msh shape file and turns its records either into map layers or into point sets
' loaded one item at a time. In the full-read path, Lance stores the layer name, GetFileInfo finds
' the .selrazo attribute table and .msx index beside the file, and Ouvre loads the whole file into
' B. TraiteBytes then decodes the 100-byte header and scans the body for records of the declared
' shape, passing each to a Get* reader that returns the offset just past the record. These readers
' share B, Index and the per-kind counters. They add items to a fresh MyCartes for polygon files
' opened without a usable target map, or else to uniquely named layers of the given one. In the
' on-demand path, GetFileInfoAlaVolee reads only the header; GetPoints, GetPoint, GetCercle or
' GetPointsCarte then load one record through the .msx offsets and decode it with the readers
' suffixed 2.
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Data
Imports SELRAZO.Parseur
Imports SELRAZO.Config
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Utilities
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Utilities.Dessin

Namespace Formats.MSH
''' <summary>
''' One instance reads one file: counters, Index and the layer keys are never reset, so a second
''' Lance on the same instance continues numbering from the first file's counts. Dispose closes the
''' on-demand reader.
''' </summary>
Public Class MyMSH
    Implements IDisposable

    ''' <summary>
    ''' These are the shape codes stored as an Int32 at header offset 32 and again at the start of
    ''' each record. The scan in TraiteBytes compares every aligned Int32 against the header code to
    ''' find records, so these values must match the file format exactly.
    ''' </summary>
    Enum ShapesEnum
        Point = 1
        PolyLine = 3
        Polygon = 5
        Cercle = 6
        Flux = 7
        PolyLine3D = 9
        Point3D = 10

    End Enum
    ''' <summary>
    ''' Polygon is only a default; TraiteBytes overwrites it from the header before any record is
    ''' read.
    ''' </summary>
    Public Shape As ShapesEnum = ShapesEnum.Polygon
    ''' <summary>
    ''' mRep ends with a backslash and mName has no extension, so "mRep + mName + extension" builds
    ''' the paths of the .msh, .msx and .selrazo files. mNomCouche is stored upper-cased and becomes
    ''' the base of every layer key.
    ''' </summary>
    Public mName, mNomCouche, mRep As String
    Public mProjection As IProjection

    ''' <summary>
    ''' Int32 at header offset 0. Every coordinate reader flips Y inside Bounds when this is below
    ''' 91 and the bounds have positive width and height.
    ''' </summary>
    Public Version As Integer

    ' Déclaration d'un lecteur binaire de flux
    Public mFR As IO.FileStream
    ''' <summary>
    ''' mFR and mSR are opened only by OpenReader for on-demand reads and are set to Nothing by
    ''' CloseReader after each item.
    ''' </summary>
    Public mSR As IO.BinaryReader
    ''' <summary>
    ''' File length captured by GetFileInfoAlaVolee. SetByteArray uses it as the end offset of the
    ''' last indexed item, so it stays 0 unless that method ran first.
    ''' </summary>
    Public mSRLength As Integer = 0


    ''' <summary>
    ''' Set when the .msx index was loaded into TabByteIndex; without it SetByteArray returns False
    ''' and every on-demand getter returns Nothing.
    ''' </summary>
    Public IsMSX As Boolean

    ''' <summary>
    ''' IsSELRAZO is set when a .selrazo table exists beside the file; the readers then attach that
    ''' table to each new layer and take item IDs from it.
    ''' </summary>
    Public IsSELRAZO As Boolean
    Public IsDB As Boolean = False

    ''' <summary>
    ''' Zero-based column of the identifier in the attribute table. The readers pass IDIndex + 1 to
    ''' Cell, so the table's columns are one-based. While it stays -1, item IDs are the record
    ''' counters as strings.
    ''' </summary>
    Public IDIndex As Integer = -1

    ''' <summary>
    ''' When True, polygon parts that are not clockwise are reversed after reading, in both GetCarte
    ''' and the on-demand readers.
    ''' </summary>
    Public IsChangeOrientationPoints As Boolean = False
    ' Tableau de Bytes
    Public TabByteIndex() As Byte
    Public TabIndex() As Integer

    ''' <summary>
    ''' Row n of this table supplies the ID of the nth record of each kind. TraiteBytes closes it
    ''' once the scan has finished.
    ''' </summary>
    Public TabShapeSELRAZO As New MyTable
    Public mDT As SELRAZO.Data.Database.MyDatabaseTable

    ''' <summary>
    ''' Holds the whole .msh file in the full-read path, or only the 100-byte header and then a
    ''' single record in the on-demand path. Every offset used by the readers is an offset into this
    ''' array.
    ''' </summary>
    Public B() As Byte
    ''' <summary>
    ''' Shared read cursor. Each reader sets it to the end of the record it decoded and returns it,
    ''' and the scan loop in TraiteBytes continues from that value.
    ''' </summary>
    Public Index As Integer = 100

    ''' <summary>
    ''' Cs is the map that receives the decoded items; TraiteBytes may replace it with a new
    ''' MyCartes.
    ''' </summary>
    Public Cs As MyCartes
    ''' <summary>
    ''' Counts of records read per kind. Each serves as the default item ID, and count + 1 is the
    ''' file position and the attribute-table row of the next item.
    ''' </summary>
    Public NbCartes As Integer = 0
    Public NbReseaux As Integer = 0
    Public NbPolys As Integer = 0
    Public NbVilles As Integer = 0
    Public NbFlux As Integer = 0
    Public NbCercles As Integer = 0
    ''' <summary>
    ''' Extent read from header offsets 36 to 67, used for the Y flip of files below version 91 and
    ''' for the frame built around non-polygon files.
    ''' </summary>
    Public Bounds As MyRectangleF


    ''' <summary>
    ''' Bounds of the target map. TraiteBytes adds layers to an existing map only when this has
    ''' positive width and height.
    ''' </summary>
    Public CBounds As MyRectangleF

    Public Rapport, Translate As PointF

    ''' <summary>
    ''' Layer keys per kind in Cs, made unique by appending "_0", "_1" and so on to the base name.
    ''' </summary>
    Public GRPoints, GRCercles, GRReseaux, GRPolys, GRFlux As String
    ''' <summary>
    ''' Layer or map that received the items. After the scan, TraiteBytes closes its attribute table
    ''' and rebuilds its spatial index.
    ''' </summary>
    Public IA As IAttributable
    ''' <summary>
    ''' True when TraiteBytes built a new MyCartes whose zones are the file's polygons. The point,
    ''' polyline, flow and circle readers then skip records by returning Pos + 4.
    ''' </summary>
    Public IsNewCarte As Boolean = False

    ''' <summary>
    ''' Entry point without a target map: Cs stays Nothing, so TraiteBytes builds a new map. A path
    ''' that does not exist makes the call do nothing.
    ''' </summary>
    Public Sub Lance(ByVal Path As String, ByVal NomCouche As String, ByVal ChangeOrientation As Boolean)
        ' Orientation is set before the existence check, so it stays in force even when the file
        ' is missing.
        Me.IsChangeOrientationPoints = ChangeOrientation
        If IO.File.Exists(Path) Then
            Me.mNomCouche = NomCouche.ToUpper
            Dim MFich As New MyTable
            MFich.Fichier = Path.ToLower.Replace(".msh", ".selrazo")
            Me.GetFileInfo(Path)
            Me.Ouvre()
        End If
    End Sub

    ''' <summary>
    ''' Entry point that adds the file's content to an existing map. Cs must be stored before Ouvre,
    ''' because TraiteBytes reads its bounds, projection and existing layer keys.
    ''' </summary>
    Public Sub Lance(ByVal Cs As MyCartes, ByVal Path As String, ByVal NomCouche As String)
        If IO.File.Exists(Path) Then
            Me.mNomCouche = NomCouche.ToUpper
            Me.Cs = Cs
            Me.GetFileInfo(Path)
            Me.Ouvre()
        End If
    End Sub


    ''' <summary>
    ''' Loads the whole .msx index into TabByteIndex. When the file is absent no Return runs, so the
    ''' function yields the Boolean default False.
    ''' </summary>
    Private Function GetMSX() As Boolean
        If IO.File.Exists(mRep + mName + ".msx") Then
            TabByteIndex = GetByteArray(mRep + mName + ".msx")
            Return True
        End If
    End Function

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Reads a whole file into a new array. The stream is opened with FileShare.ReadWrite so other
    ''' open handles do not block the read. The local mFR and mSR shadow the fields of the same
    ''' names, so this call never touches the on-demand reader.
    ''' </summary>
    Friend Function GetByteArray(ByVal Path As String) As Byte()
        Dim mFR As New System.IO.FileStream(Path, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
        mFR.Seek(0, IO.SeekOrigin.Begin)
        Dim mSR As New IO.BinaryReader(mFR)
        mSR.BaseStream.Seek(0, IO.SeekOrigin.Begin)
        Dim Len As Integer
        Len = (mSR.BaseStream.Length)
        Dim B(Len) As Byte
        ' The array returned by ReadBytes replaces the one declared above, so the result's length
        ' equals the number of bytes actually read.
        B = mSR.ReadBytes(mSR.BaseStream.Length)
        mSR.Close()
        mFR.Close()

        Return B
    End Function

    ''' <summary>
    ''' Prepares the name, the directory and the side files; it must run before Ouvre, which builds
    ''' the .msh path from mRep and mName. No value is returned.
    ''' </summary>
    Friend Function GetFileInfo(ByVal Path As String)
        Dim FI As New System.IO.FileInfo(Path)
        ' The name is the file name without its last extension. The .selrazo attribute table and
        ' the .msx index are looked up beside the file under that name.
        Me.mName = FI.Name.Substring(0, FI.Name.LastIndexOf("."))
        Me.mRep = FI.DirectoryName + "\"
        If System.IO.File.Exists(Me.mRep + Me.mName + ".selrazo") Then
            Me.TabShapeSELRAZO.Fichier = Me.mRep + Me.mName + ".selrazo"
            If Not Me.TabShapeSELRAZO Is Nothing Then
                ' GetIDVar supplies the identifier column first. For a database table with exactly
                ' one primary-key column, that column's index replaces it; composite or absent
                ' keys keep the GetIDVar value.
                Me.IDIndex = MyFichier.GetIDVar(Me.TabShapeSELRAZO.Fichier)
                Me.IsSELRAZO = True
                If Me.TabShapeSELRAZO.IsDataBaseTable Then
                    Me.mDT = Me.TabShapeSELRAZO.DataBaseTable
                    Dim IDS As MyVariables = Me.mDT.GetPrimaryKeyVariables
                    If IDS.Count = 1 Then
                        Me.IDIndex = Me.TabShapeSELRAZO.mVariables.IndiceVariable(IDS(0).Nom)
                    End If
                End If
            End If
        End If
        If System.IO.File.Exists(Me.mRep + Me.mName + ".msx") Then
            If Me.GetMSX() Then
                Me.IsMSX = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Loads the whole .msh into B and decodes it; mRep and mName must already be set by
    ''' GetFileInfo.
    ''' </summary>
    Public Sub Ouvre()
        Me.B = GetByteArray(Me.mRep & Me.mName & ".msh")
        TraiteBytes()
    End Sub

    ''' <summary>
    ''' Header offsets used here and by the helpers: Int32 version at 0, Int16 symbol sizes at 18
    ''' and 20, byte 22, Int16 projection ID at 24 with unit bytes at 26 to 28, style flag bytes 29
    ''' and 30, Int32 shape at 32, four doubles of bounds from 36, fill bytes 69 to 77, border bytes
    ''' 80 to 99. Records start at offset 100.
    ''' </summary>
    Public Sub TraiteBytes()
        ' Bounds must be read first, because the record readers use them for the Y flip.
        Me.GetBounds()
        Version = BitConverter.ToInt32(B, 0)

        ' The Int32 code is stored into the enum without a range check; a code outside the enum
        ' matches no Case in the scan below.
        Me.Shape = BitConverter.ToInt32(B, 32)
        ' IsNewCarte is still False on a fresh instance here, so this check only raises when a
        ' caller set it to True before opening.
        If IsNewCarte And Not Shape = ShapesEnum.Polygon Then
            Throw New InvalidCastException("Le fichier " & Me.mRep & Me.mName & ".msh n'est pas une fichier de polygones")
        End If

        ' CBounds stays an empty rectangle without a target map, which sends the code into the
        ' new-map branch below.
        Me.CBounds = New MyRectangleF
        If Not Me.Cs Is Nothing Then
            Me.CBounds = Me.Cs.Bounds
            If Not Me.Cs.mProjection Is Nothing Then
                Me.mProjection = Me.Cs.mProjection.Clone
            End If

        End If

        ' A positive projection ID makes the file's own projection, with its angle unit, unit and
        ' coordinate type from bytes 26 to 28, replace the clone of the map's projection. An empty
        ' map that has no projection also adopts it.
        Dim IDProj As Int16 = BitConverter.ToInt16(B, 24)
        If IDProj > 0 Then
            mProjection = Declarations.Projections.ProjByID(IDProj).Clone
            mProjection.AngleUnite = B(26)
            mProjection.Unite = B(27)
            mProjection.TypeCoord = B(28)
            If (Not Me.Cs Is Nothing) AndAlso ((Me.Cs.Count = 0) And (Me.Cs.mProjection Is Nothing)) Then
                Me.Cs.mProjection = Me.mProjection
            End If
        End If
        ' VB's And evaluates all three operands even when Cs is Nothing; this is harmless only
        ' because CBounds was assigned above in every case.
        If Not Me.Cs Is Nothing And Me.CBounds.Width > 0 And Me.CBounds.Height > 0 Then
            ' An empty layer name falls back to the file name without its extension.
            If Me.mNomCouche = "" Then Me.mNomCouche = Me.mName
            Me.GRReseaux = Me.mNomCouche
            Dim s As String = Me.GRReseaux
            Dim i As Integer = 0
            ' Example: with base "ROADS" and keys "ROADS" and "ROADS_0" already taken, the loop
            ' tries "ROADS_0" and then settles on "ROADS_1". Each suffix is appended to the saved
            ' base s, not to the previous attempt.
            While Me.Cs.mReseaux.CleExiste(Me.GRReseaux)
                Me.GRReseaux = s & "_" & i.ToString
                i += 1
            End While
            Me.GRFlux = Me.mNomCouche
            s = Me.GRFlux
            i = 0
            While Me.Cs.mFlux.CleExiste(Me.GRFlux)
                Me.GRFlux = s & "_" & i.ToString
                i += 1
            End While
            Me.GRCercles = Me.mNomCouche
            s = Me.GRCercles
            i = 0
            While Me.Cs.mCercles.CleExiste(Me.GRCercles)
                Me.GRCercles = s & "_" & i.ToString
                i += 1
            End While

            Me.GRPolys = Me.mNomCouche
            s = Me.GRPolys
            i = 0
            While Me.Cs.mPolygones.CleExiste(Me.GRPolys)
                Me.GRPolys = s & "_" & i.ToString
                i += 1
            End While

            Me.GRPoints = Me.mNomCouche
            s = Me.GRPoints
            i = 0
            While Me.Cs.mVilles.CleExiste(Me.GRPoints)
                Me.GRPoints = s & "_" & i.ToString
                i += 1
            End While
            ' Existing-map mode: every reader adds to the keyed layers chosen above.
            Me.IsNewCarte = False
        Else
            ' New-map mode: the map itself holds the attribute table, the ID column, the
            ' projection, a default zone style and the path of the source file.
            Me.Cs = New MyCartes
            If Me.IsSELRAZO Then
                Me.Cs.TaSELRAZO = New MyTable
                Me.Cs.TaSELRAZO.Fichier = Me.TabShapeSELRAZO.Fichier
                Me.Cs.Vars.AddImport(Me.Cs.TaSELRAZO.VariablesAttributs())
                Me.Cs.mIDIndex = Me.IDIndex
                Me.Cs.PathTaSELRAZO = Me.TabShapeSELRAZO.Fichier
            End If
            Me.Cs.mProjection = Me.mProjection
            Me.Cs.mBack = New MyPathBackground(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.DefautZone)
            Me.Cs.FichierSourceMSH = Me.mRep + Me.mName + ".msh"
            Me.Cs.OpenPTS()
            Me.IsNewCarte = True

        End If

        ' A new map built from a file that is not a polygon file is refused unless the user
        ' accepts an artificial frame map. Both paths require the header bounds to have positive
        ' width and height.
        If Me.IsNewCarte And Not Shape = ShapesEnum.Polygon Then
            If Me.Bounds.Width <= 0 Or Me.Bounds.Height <= 0 Then
                Throw New Exception("Le fichier .msh ne comporte pas de dimensions, le format n'est pas correct!")
            End If
            If MsgBox("Le fichier importé est un fichier de " & Me.Shape.ToString & " et non de polygônes." & vbNewLine _
                      & "Voulez-vous créer un fond de carte fictif à la dimension de la zone encadrant les formes ?", MsgBoxStyle.OkCancel, "Avertissement") = MsgBoxResult.Ok Then
                ' This second MyCartes replaces the one built in the new-map branch, so the
                ' attribute table, projection and source path set there are not carried over. Keys
                ' here use mName rather than mNomCouche, and no polygon key is needed because the
                ' shape is not Polygon.
                Me.Cs = New MyCartes
                Me.GRReseaux = Me.mName
                Dim s As String = Me.GRReseaux
                Dim i As Integer = 0
                While Me.Cs.mReseaux.CleExiste(Me.GRReseaux)
                    Me.GRReseaux = s & "_" & i.ToString
                    i += 1
                End While
                Me.GRFlux = Me.mName
                s = Me.GRFlux
                i = 0
                While Me.Cs.mFlux.CleExiste(Me.GRFlux)
                    Me.GRFlux = s & "_" & i.ToString
                    i += 1
                End While
                Me.GRCercles = Me.mName
                s = Me.GRCercles
                i = 0
                While Me.Cs.mCercles.CleExiste(Me.GRCercles)
                    Me.GRCercles = s & "_" & i.ToString
                    i += 1
                End While
                Me.GRPoints = Me.mName
                s = Me.GRPoints
                i = 0
                While Me.Cs.mVilles.CleExiste(Me.GRPoints)
                    Me.GRPoints = s & "_" & i.ToString
                    i += 1
                End While
                ' Clearing IsNewCarte lets the point, line, flow and circle readers add their
                ' records as layers on the frame map.
                Me.IsNewCarte = False

                ' The frame zone "Cadre" is one closed ring around the header bounds: four corners
                ' and then the first corner again.
                Dim MC As New MyCarte
                MC.ID = "Cadre"

                MC.mPts("0").AddPoint(Me.Bounds.Left, Me.Bounds.Top, False)
                MC.mPts("0").AddPoint(Me.Bounds.Right, Me.Bounds.Top, False)
                MC.mPts("0").AddPoint(Me.Bounds.Right, Me.Bounds.Bottom, False)
                MC.mPts("0").AddPoint(Me.Bounds.Left, Me.Bounds.Bottom, False)
                MC.mPts("0").AddPoint(Me.Bounds.Left, Me.Bounds.Top, True)
                Me.Cs.Add(MC, False)
                ' The origin bounds are fixed from the frame before the vertical reflection within
                ' Bounds is applied.
                Me.Cs.SetOrigineBounds()
                Me.Cs.RotateSansRedraw(Fonctions.TypeRotation.ReflectionVerticale, Me.Bounds.X, Me.Bounds.Y, Me.Bounds.Width, Me.Bounds.Height)
            Else
                Throw New InvalidCastException("Le fichier " & Me.mRep & Me.mName & ".msh n'est pas une fichier de polygones" & vbNewLine & _
                                                "c'est un fichier de " & Me.Shape.ToString)
            End If
        End If

        ' Scans the body four bytes at a time, from offset 100 up to Length - 8, for an Int32
        ' equal to the header's shape code. A reader returns the offset after its record, and the
        ' "- 4" cancels the loop's own step. Example: a polygon record at 100 with 2 parts and 10
        ' points ends at 100 + 44 + 8 + 160 = 312; i1 becomes 308, and Next moves it to 312. A
        ' rejected record returns Pos + 4, so scanning resumes at the next word.
        Dim i1, l As Integer
        For i1 = 100 To B.Length - 8 Step 4
            l = BitConverter.ToInt32(B, i1)
            If Shape = l Then
                Select Case Shape
                    Case ShapesEnum.Point
                        i1 = GetPoint(i1, Me.Cs.OrigineBounds) - 4
                    Case ShapesEnum.Point3D
                        i1 = GetPoint3D(i1, Me.Cs.OrigineBounds) - 4

                    ' Polygons become map zones in new-map mode, or items of the polygon layer in
                    ' existing-map mode.
                    Case ShapesEnum.Polygon
                        If Me.IsNewCarte Then
                            i1 = GetCarte(i1) - 4
                        Else
                            i1 = GetPolygone(i1) - 4
                        End If
                    Case ShapesEnum.PolyLine
                        i1 = GetPolyLine(i1) - 4

                    Case ShapesEnum.PolyLine3D
                        i1 = GetPolyLine3D(i1) - 4

                    Case ShapesEnum.Flux
                        i1 = GetPolyLineFlu(i1) - 4

                    Case ShapesEnum.Cercle
                        i1 = GetCercle(i1, Me.Cs.OrigineBounds) - 4
                End Select
            End If
        Next

        ' The attribute table is closed only after the scan, since every reader looks up IDs in it
        ' by row.
        If Not Me.TabShapeSELRAZO Is Nothing Then
            Me.TabShapeSELRAZO.CloseTable()
        End If

        ' In existing-map mode the layer of the file's shape, if any record created it, gets
        ' default configuration styles, parents and point caches. It then becomes IA.
        If Not Me.IsNewCarte Then
            If ((Me.Shape = ShapesEnum.PolyLine) Or (Me.Shape = ShapesEnum.PolyLine3D)) AndAlso Me.Cs.mReseaux.CleExiste(Me.GRReseaux) Then
                Me.Cs.mReseaux(Me.GRReseaux).Trait = New MyBordReseau(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.DefautBord)
                Me.Cs.mReseaux(Me.GRReseaux).ChangeProprietesItems()
                Me.Cs.mReseaux.SetParentCarte(Me.Cs)
                Me.Cs.mReseaux(Me.GRReseaux).mIs3D = Me.Shape = ShapesEnum.PolyLine3D
                Me.Cs.mReseaux(Me.GRReseaux).OpenPTS()
                Me.Cs.mReseaux(Me.GRReseaux).OpenPTSItems()
                IA = Cs.mReseaux(Me.GRReseaux)
            End If
            ' Flow lines are given no origin or destination parent, and take their fill and border
            ' from header bytes 29 and 30 through GetBack and GetBord.
            If Me.Shape = ShapesEnum.Flux AndAlso Me.Cs.mFlux.CleExiste(Me.GRFlux) Then
                Me.Cs.mFlux(Me.GRFlux).TypeDeFluORI = Fonctions.TypeDeParent.Aucun
                Me.Cs.mFlux(Me.GRFlux).TypeDeFluDEST = Fonctions.TypeDeParent.Aucun
                Me.Cs.mFlux(Me.GRFlux).mBack.Back = GetBack()
                Me.Cs.mFlux(Me.GRFlux).mBack.Bord = GetBord()
                Me.Cs.mFlux(Me.GRFlux).ChangeProprietesItems()
                Me.Cs.mFlux.SetParentCarte(Me.Cs)
                IA = Cs.mFlux(Me.GRFlux)
            End If

            If Me.Shape = ShapesEnum.Cercle AndAlso Me.Cs.mCercles.CleExiste(Me.GRCercles) Then
                Me.Cs.mCercles(Me.GRCercles).mBack = New MyPathBackground(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.DefautPolygone)
                Me.Cs.mCercles(Me.GRCercles).ChangeProprietesItems()
                Me.Cs.mCercles.SetParentCarte(Me.Cs)
                IA = Cs.mCercles(Me.GRCercles)
            End If
            If Me.Shape = ShapesEnum.Polygon AndAlso Me.Cs.mPolygones.CleExiste(Me.GRPolys) Then
                Me.Cs.mPolygones(Me.GRPolys).mBack = New MyPathBackground(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.DefautPolygone)
                Me.Cs.mPolygones(Me.GRPolys).ChangeProprietesItems()
                Me.Cs.mPolygones.SetParentCarte(Me.Cs)
                Me.Cs.mPolygones(Me.GRPolys).OpenPTS()
                Me.Cs.mPolygones(Me.GRPolys).OpenPTSItems()
                IA = Cs.mPolygones(Me.GRPolys)
            End If

            ' Points get the configured default symbol, and their 3D flag follows the shape code.
            If (Me.Shape = ShapesEnum.Point) Or (Me.Shape = ShapesEnum.Point3D) Then
                If Me.Cs.mVilles.CleExiste(Me.GRPoints) Then
                    Me.Cs.mVilles(Me.GRPoints).Puce.mPuce = New MyPuce(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.DefautPuce)
                    Me.Cs.mVilles(Me.GRPoints).ChangeProprietesItems()
                    Me.Cs.mVilles.SetParentCarte(Me.Cs)
                    Me.Cs.mVilles(Me.GRPoints).mIs3D = (Me.Shape = ShapesEnum.Point3D)
                    IA = Cs.mVilles(Me.GRPoints)
                End If
            End If

        Else
            ' A new zone map builds its item properties and its ID index, and then becomes IA
            ' itself.
            If Me.IsNewCarte Then
                Me.Cs.ChangeProprietesItems()
                Me.Cs.ConstruitIDIndex()
                IA = Me.Cs
            End If

        End If

        ' IA is normally assigned above. A file with no record of its declared shape creates no
        ' layer and reaches here with IA still Nothing, leaving nothing to close or index.
        If Me.IA Is Nothing Then Exit Sub
        ' Closing the table and rebuilding the spatial index come last, after every item has been
        ' added to IA.
        If Not Me.IA.TableSELRAZO Is Nothing Then
            Me.IA.TableSELRAZO.CloseTable()
        End If
        Me.IA.ReBuildSpatialIndex()
    End Sub

    ''' <summary>
    ''' Reads XMin, YMin, XMax and YMax as doubles at offsets 36, 44, 52 and 60. Example: 10, 5, 30,
    ''' 25 gives a rectangle at (10, 5) of size 20 by 20; inverted values give a negative size,
    ''' which disables the Y flip.
    ''' </summary>
    Private Sub GetBounds()
        Dim XMin, YMin, XMax, YMax As Double
        XMin = BitConverter.ToDouble(B, 36)
        YMin = BitConverter.ToDouble(B, 44)
        XMax = BitConverter.ToDouble(B, 52)
        YMax = BitConverter.ToDouble(B, 60)
        Me.Bounds = New MyRectangleF(XMin, YMin, XMax - XMin, YMax - YMin)
    End Sub

    ''' <summary>
    ''' Int16 at header offset 20; a stored 0 is replaced by 6.
    ''' </summary>
    Private Function GetLargeurPuce() As Int16
        Dim H As Int16
        H = BitConverter.ToInt16(B, 20)
        If H = 0 Then H = 6
        Return H
    End Function

    ''' <summary>
    ''' Int16 at header offset 18; a stored 0 is replaced by 6.
    ''' </summary>
    Private Function GetHauteurPuce() As Int16
        Dim H As Int16
        H = BitConverter.ToInt16(B, 18)
        If H = 0 Then H = 6
        Return H
    End Function

    ''' <summary>
    ''' Raw byte 22 of the header, returned unconverted.
    ''' </summary>
    Private Function GetTypePuce() As Byte
        Return B(22)
    End Function

    ''' <summary>
    ''' Builds a fill from header byte 29, split into flags by MyConvert.GetBool. Flag 0 says a fill
    ''' is stored, flag 1 sets IsBack, flags 2 and 3 turn the two colours transparent, and flags 4
    ''' and 5 set hatching and gradient. Colours come from RGB bytes 69 to 74, and the gradient,
    ''' hatch type and opacity from bytes 75 to 77. Without flag 0 the default object is only named.
    ''' The local B shadows the buffer, hence Me.B below.
    ''' </summary>
    Private Function GetBack() As MyBackPathInterieur
        Dim B2() As Boolean
        Dim B As New MyBackPathInterieur
        B2 = MyConvert.GetBool(Me.B(29))
        If B2(0) Then
            B.IsBack = B2(1)
            B.Col1 = Color.FromArgb(Me.B(69), Me.B(70), Me.B(71))
            B.Col2 = Color.FromArgb(Me.B(72), Me.B(73), Me.B(74))
            If B2(2) Then B.Col1 = System.Drawing.Color.Transparent
            If B2(3) Then B.Col2 = System.Drawing.Color.Transparent
            B.IsHachure = B2(4)
            B.IsDegrade = B2(5)
            B.BackDegrade = Me.B(75)
            B.TypeHachure = Me.B(76)
            B.Opacite = Me.B(77)
        End If
        B.Nom = MyBackPathInterieur.GetName(B)
        Return B
    End Function

    ''' <summary>
    ''' Builds a border from header byte 30 in the same way. Flag 0 says a border is stored and flag
    ''' 1 sets IsBord. The two RGB colours are at 80 to 85, six Int16 widths and spacings at 86 to
    ''' 96, and the dash type and border type are bytes 98 and 99.
    ''' </summary>
    Private Function GetBord() As MyBordReseau
        Dim B2() As Boolean
        Dim T As New MyBordReseau

        B2 = MyConvert.GetBool(Me.B(30))
        If B2(0) Then
            T.IsBord = B2(1)
            T.Color1 = Color.FromArgb(Me.B(80), Me.B(81), Me.B(82))
            T.Color2 = Color.FromArgb(Me.B(83), Me.B(84), Me.B(85))
            T.DWidth1 = BitConverter.ToInt16(Me.B, 86)
            T.DWidth2 = BitConverter.ToInt16(Me.B, 88)
            T.Espace1 = BitConverter.ToInt16(Me.B, 90)
            T.Espace2 = BitConverter.ToInt16(Me.B, 92)
            T.EspaceDot = BitConverter.ToInt16(Me.B, 94)
            T.LongueurDot = BitConverter.ToInt16(Me.B, 96)
            T.Pointille = Me.B(98)
            T.mType = Me.B(99)
        End If
        T.Nom = MyBordReseau.GetName(T)
        Return T
    End Function

    ''' <summary>
    ''' Reads one polygon record at Pos as a zone of the map. Layout: shape code at Pos, one
    ''' exclusion byte per part from Pos + 4, part count Int32 at Pos + 36, point count Int32 at Pos
    ''' + 40, Int32 part start indices from Pos + 44, then 16 bytes (two doubles) per point. Counts
    ''' out of range, or a record running past the buffer, return Pos + 4 so the scan steps over it.
    ''' </summary>
    Public Function GetCarte(ByVal Pos As Integer) As Integer
        Dim Carte As MyCarte
        Dim Len As Integer = BitConverter.ToInt32(B, Pos + 36)
        Dim NbPoints As Integer = BitConverter.ToInt32(B, Pos + 40)
        If (Len > 10000) Or (Len < 0) Then
            Return Pos + 4
        End If
        If (NbPoints > 100000) Or (NbPoints < 0) Then
            Return Pos + 4
        End If
        If (Pos + 44 + Len * 4 + NbPoints * 16) > Me.B.Length Then
            Return Pos + 4
        End If
        ' With zero parts TPart is empty, PosPart never advances, and all points go into part "0".
        Dim TPart(Len - 1) As Integer
        Dim i, j As Integer
        For i = 0 To Len - 1
            TPart(i) = BitConverter.ToInt32(Me.B, Pos + 44 + 4 * i)
        Next
        j = 0
        Carte = New MyCarte
        Carte.ID = NbCartes.ToString
        Carte.IndexPostionDansFichier = NbCartes + 1
        ' The attribute-table ID is used only when the row exists, that is, when the record's
        ' number does not exceed the table's row count N.
        If IsSELRAZO AndAlso IDIndex > -1 AndAlso NbCartes + 1 <= Me.TabShapeSELRAZO.N Then
            Carte.ID = Me.TabShapeSELRAZO.Cell(Me.NbCartes + 1, IDIndex + 1)
        End If
        Dim PosPart As Integer = 0
        Dim NbPointPerPart As Integer
        Dim ii As Integer = 0
        Me.Index = Pos + 44 + Len * 4
        Dim X, Y As Double
        ' Part keys are one-based strings. Example: starts {0, 4} with 9 points put points 0 to 3
        ' in part "1" and points 4 to 8 in part "2". A part's exclusion byte equal to 1 marks it
        ' as excluded.
        For ii = 0 To NbPoints - 1
            If PosPart < TPart.Length Then
                If ii >= TPart(PosPart) Then
                    PosPart += 1
                    NbPointPerPart = NbPts(PosPart - 1, TPart, NbPoints)

                    Carte.mPts(PosPart.ToString).mOp = New MyTriPointArray
                    Carte.mPts(PosPart.ToString).IsExclude = False

                    If B(Pos + 4 + PosPart - 1) = 1 Then
                        Carte.mPts(PosPart.ToString).IsExclude = True
                    End If
                    j = 0
                End If
            End If

            X = BitConverter.ToDouble(B, Me.Index + ii * 16)
            Y = BitConverter.ToDouble(B, Me.Index + 8 + ii * 16)
            ' Flips Y within the header bounds for files below version 91. Example: Bounds.Y = 0
            ' and Bottom = 100 turn Y = 30 into 70.
            If Version < 91 AndAlso (Me.Bounds.Width > 0 And Me.Bounds.Height > 0) Then
                Y = Me.Bounds.Bottom - (Y - Me.Bounds.Y)
            End If
            Carte.mPts(PosPart.ToString).AddPointSansRedim(X, Y, j, False)
            Carte.mIsOpenPTS = True
            j += 1
        Next

        ' Centres are computed first. A reversed part then recomputes its centroid and area,
        ' because reversal changes the orientation those depend on.
        For Each P As MyPoint In Carte.mPts
            P.CalculCentre()
            If IsChangeOrientationPoints And Not P.mOp.IsOrientedClockwise Then
                P.mOp.Reverse()
                P.mOp.CalculCentroidArea()
            End If
        Next

        Carte.SetReelBounds()
        Carte.IsOpenPTS = True
        ' Index pointed at the first point; moving it past all NbPoints × 16 bytes gives the
        ' offset of the next record.
        Me.Index += NbPoints * 16
        Me.Cs.Add(Carte, False)
        NbCartes += 1
        Return Me.Index
    End Function

    ''' <summary>
    ''' Returns how many points belong to zero-based part Partition. With one part, all points
    ''' belong to it. A middle part is the difference of the next start and its own start. The last
    ''' part is the total minus every earlier part's length. Example: starts {0, 4} with 9 points
    ''' give 4 for part 0 and 9 − 4 = 5 for part 1. A Partition past the end falls through and
    ''' returns 0.
    ''' </summary>
    Private Function NbPts(ByVal Partition As Integer, ByVal DebPart() As Integer, ByVal NbPoints As Integer) As Integer
        If DebPart.Length = 1 Then
            Return NbPoints
        End If
        If Partition < DebPart.Length - 1 Then
            Return DebPart(Partition + 1) - DebPart(Partition)
        End If
        If Partition = (DebPart.Length - 1) Then
            Dim S As Integer = NbPoints
            For i As Integer = 0 To Partition - 1
                S -= (DebPart(i + 1) - DebPart(i))
            Next
            Return S
        End If
    End Function

    ''' <summary>
    ''' Adds one item to the polygon layer without decoding its points. The item carries only its ID
    ''' and its 1-based position in the file, and the point block is skipped. The layer is created
    ''' on the first record, with the file's projection, the source path and the attribute table.
    ''' </summary>
    Public Function GetPolygone(ByVal Pos As Integer) As Integer
        Dim Polygone As MyPolygone
        Dim Len As Integer = BitConverter.ToInt32(B, Pos + 36)
        Dim NbPts As Integer = BitConverter.ToInt32(B, Pos + 40)
        If (Len > 10000) Or (Len < 0) Then
            Return Pos + 4
        End If
        If (NbPts > 100000) Or (NbPts < 0) Then
            Return Pos + 4
        End If
        If (Pos + 44 + Len * 4 + NbPts * 16) > Me.B.Length Then
            Return Pos + 4
        End If

        Dim TPart(Len - 1) As Integer
        Dim i As Integer
        For i = 0 To Len - 1
            TPart(i) = BitConverter.ToInt32(Me.B, Pos + 44 + 4 * i)
        Next

        Dim PosPart As Integer = 0

        If Not Me.Cs.mPolygones.CleExiste(Me.GRPolys) Then
            Dim ops As New MyPolygones
            If Not Me.mProjection Is Nothing Then
                ops.mProjection = Me.mProjection
            End If
            ops.FichierSourceMSH = Me.mRep + Me.mName + ".msh"
            If Me.IsSELRAZO Then
                ops.TaSELRAZO = New MyTable
                ops.TaSELRAZO.Fichier = Me.mRep + Me.mName + ".selrazo"
                ops.Vars.AddImport(ops.TaSELRAZO.VariablesAttributs())
            End If
            Me.Cs.mPolygones.Add(Me.GRPolys, ops)
        End If

        Polygone = New MyPolygone
        Polygone.ID = NbPolys.ToString
        Polygone.IndexPostionDansFichier = NbPolys + 1
        If IsSELRAZO AndAlso IDIndex > -1 AndAlso NbPolys + 1 <= Me.TabShapeSELRAZO.N Then
            Polygone.ID = Me.TabShapeSELRAZO.Cell(Me.NbPolys + 1, IDIndex + 1)
        End If
        Dim j As Integer = 0

        ' The point block is skipped by its size in bytes, 16 per point, to reach the next record.
        Me.Index = Pos + 44 + Len * 4
        Me.Index += NbPts * 16

        Me.Cs.mPolygones(Me.GRPolys).AddMSH(Polygone, False, False)
        NbPolys += 1
        Return Me.Index
    End Function

    ''' <summary>
    ''' Same validation and skipping as GetPolygone, but for the network layer; in zone-map mode the
    ''' record is ignored.
    ''' </summary>
    Public Function GetPolyLine(ByVal Pos As Integer) As Integer
        If Me.IsNewCarte Then Return Pos + 4


        Dim Reseau As MyReseau
        Dim Len As Integer = BitConverter.ToInt32(B, Pos + 36)
        Dim NbPts As Integer = BitConverter.ToInt32(B, Pos + 40)
        If (Len > 10000) Or (Len < 0) Then
            Return Pos + 4
        End If
        If (NbPts > 100000) Or (NbPts < 0) Then
            Return Pos + 4
        End If
        If (Pos + 44 + Len * 4 + NbPts * 16) > Me.B.Length Then
            Return Pos + 4
        End If


        Dim TPart(Len - 1) As Integer
        Dim i As Integer
        For i = 0 To Len - 1
            TPart(i) = BitConverter.ToInt32(Me.B, Pos + 44 + 4 * i)
        Next

        Dim PosPart As Integer = 0
        If Not Me.Cs.mReseaux.CleExiste(Me.GRReseaux) Then
            Dim ops As New MyReseaux
            If Not Me.mProjection Is Nothing Then
                ops.mProjection = Me.mProjection
            End If
            ops.FichierSourceMSH = Me.mRep + Me.mName + ".msh"
            If Me.IsSELRAZO Then
                ops.TaSELRAZO = New MyTable
                ops.TaSELRAZO.Fichier = Me.TabShapeSELRAZO.Fichier
                ops.Vars.AddImport(ops.TaSELRAZO.VariablesAttributs())
            End If
            Me.Cs.mReseaux.Add(Me.GRReseaux, ops)
        End If

        Reseau = New MyReseau
        Reseau.ID = NbReseaux.ToString
        Reseau.IndexPostionDansFichier = NbReseaux + 1
        If IsSELRAZO AndAlso IDIndex > -1 AndAlso NbReseaux + 1 <= Me.TabShapeSELRAZO.N Then
            Reseau.ID = Me.TabShapeSELRAZO.Cell(Me.NbReseaux + 1, IDIndex + 1)
        End If

        Dim j As Integer
        j = 0
        Me.Index = Pos + 44 + Len * 4
        Me.Index += NbPts * 16
        Me.Cs.mReseaux(Me.GRReseaux).AddMSH(Reseau, False, False)
        NbReseaux += 1
        Return Me.Index
    End Function

    ''' <summary>
    ''' Three-dimensional variant: each point takes 24 bytes (X, Y, Z), so both the bounds check and
    ''' the skip use 24 instead of 16.
    ''' </summary>
    Public Function GetPolyLine3D(ByVal Pos As Integer) As Integer
        If Me.IsNewCarte Then Return Pos + 4

        Dim Reseau As MyReseau
        Dim Len As Integer = BitConverter.ToInt32(B, Pos + 36)
        Dim NbPts As Integer = BitConverter.ToInt32(B, Pos + 40)
        If (Len > 10000) Or (Len < 0) Then
            Return Pos + 4
        End If
        If (NbPts > 100000) Or (NbPts < 0) Then
            Return Pos + 4
        End If
        If (Pos + 44 + Len * 4 + NbPts * 24) > Me.B.Length Then
            Return Pos + 4
        End If
        Dim TPart(Len - 1) As Integer
        Dim i As Integer
        For i = 0 To Len - 1
            TPart(i) = BitConverter.ToInt32(Me.B, Pos + 44 + 4 * i)
        Next

        Dim PosPart As Integer = 0
        If Not Me.Cs.mReseaux.CleExiste(Me.GRReseaux) Then
            Dim ops As New MyReseaux
            If Not Me.mProjection Is Nothing Then
                ops.mProjection = Me.mProjection
            End If
            ops.FichierSourceMSH = Me.mRep + Me.mName + ".msh"
            If Me.IsSELRAZO Then
                ops.TaSELRAZO = New MyTable
                ops.TaSELRAZO.Fichier = Me.TabShapeSELRAZO.Fichier
                ops.Vars.AddImport(ops.TaSELRAZO.VariablesAttributs())
            End If
            Me.Cs.mReseaux.Add(Me.GRReseaux, ops)
        End If

        Reseau = New MyReseau
        Reseau.ID = NbReseaux.ToString
        Reseau.IndexPostionDansFichier = NbReseaux + 1
        If IsSELRAZO AndAlso IDIndex > -1 AndAlso NbReseaux + 1 <= Me.TabShapeSELRAZO.N Then
            Reseau.ID = Me.TabShapeSELRAZO.Cell(Me.NbReseaux + 1, IDIndex + 1)
        End If

        Dim j As Integer
        j = 0
        Me.Index = Pos + 44 + Len * 4
        Me.Index = Me.Index + NbPts * 24
        Me.Cs.mReseaux(Me.GRReseaux).AddMSH(Reseau, False, False)
        NbReseaux += 1
        Return Me.Index
    End Function


    ''' <summary>
    ''' Reads one flow record and, unlike the polygon and polyline readers, decodes its points. The
    ''' path array is created only when the first part starts, so the points of every part are
    ''' appended to one single path in file order.
    ''' </summary>
    Public Function GetPolyLineFlu(ByVal Pos As Integer) As Integer
        If Me.IsNewCarte Then Return Pos + 4


        Dim Flux As MyFlu
        Dim Len As Integer = BitConverter.ToInt32(B, Pos + 36)
        Dim NbPoints As Integer = BitConverter.ToInt32(B, Pos + 40)
        If (Len > 10000) Or (Len < 0) Then
            Return Pos + 4
        End If
        If (NbPoints > 100000) Or (NbPoints < 0) Then
            Return Pos + 4
        End If
        If (Pos + 44 + Len * 4 + NbPoints * 16) > Me.B.Length Then
            Return Pos + 4
        End If


        Dim TPart(Len - 1) As Integer
        Dim i As Integer
        For i = 0 To Len - 1
            TPart(i) = BitConverter.ToInt32(Me.B, Pos + 44 + 4 * i)
        Next

        Dim PosPart As Integer = 0
        If Not Me.Cs.mFlux.CleExiste(Me.GRFlux) Then
            Dim F As New MyFlux
            If Not Me.mProjection Is Nothing Then
                F.mProjection = Me.mProjection
            End If
            F.FichierSourceMSH = Me.mRep + Me.mName + ".msh"
            If Me.IsSELRAZO Then
                F.TaSELRAZO = New MyTable
                F.TaSELRAZO.Fichier = Me.TabShapeSELRAZO.Fichier
                F.Vars.AddImport(F.TaSELRAZO.VariablesAttributs())
            End If
            Me.Cs.mFlux.Add(Me.GRFlux, F)
        End If

        Flux = New MyFlu
        Flux.ID = NbFlux.ToString
        Flux.IndexPostionDansFichier = NbFlux + 1
        If IsSELRAZO AndAlso IDIndex > -1 AndAlso NbFlux + 1 <= Me.TabShapeSELRAZO.N Then
            Flux.ID = Me.TabShapeSELRAZO.Cell(Me.NbFlux + 1, IDIndex + 1)
        End If

        Dim j, k As Integer

        Me.Index = Pos + 44 + Len * 4

        j = 0
        k = 0
        For i = 0 To NbPoints - 1
            If PosPart < TPart.Length Then
                If i >= TPart(PosPart) Then
                    PosPart += 1
                    Dim NbPointPerPart As Integer = NbPts(PosPart - 1, TPart, NbPoints)
                    If PosPart = 1 Then Flux.PtsChemin = New MyTriPointArray

                    j = 0
                End If
            End If
            ' Flow coordinates are taken as stored, with no Y flip and no projection change.
            Dim x As Double = BitConverter.ToDouble(B, Me.Index + i * 16)
            Dim y As Double = BitConverter.ToDouble(B, Me.Index + 8 + i * 16)

            Flux.PtsChemin.Add(New MyTriPoint(x, y))
            j += 1
        Next
        Me.Index = Me.Index + NbPoints * 16
        Me.Cs.mFlux(Me.GRFlux).AddMSH(Flux, False, False)
        NbFlux += 1
        Return Me.Index
    End Function

    ''' <summary>
    ''' Reads a point record: shape code at Pos, then X and Y as doubles at Pos + 4 and Pos + 12, so
    ''' the returned offset is Pos + 20. The default ID is the current item count of the layer
    ''' rather than NbVilles, while the file position and table row still use NbVilles.
    ''' </summary>
    Public Function GetPoint(ByVal Pos As Integer, ByVal OrigineBounds As MyRectangleF) As Integer
        If Me.IsNewCarte Then Return Pos + 4

        Dim MV As MyVille
        If Not Me.Cs.mVilles.CleExiste(Me.GRPoints) Then
            Dim ops As New MyVilles

            If Not Me.mProjection Is Nothing Then
                ops.mProjection = Me.mProjection
            End If
            ops.FichierSourceMSH = Me.mRep + Me.mName + ".msh"
            If Me.IsSELRAZO Then
                ops.TaSELRAZO = New MyTable
                ops.TaSELRAZO.Fichier = Me.TabShapeSELRAZO.Fichier
                ops.Vars.AddImport(ops.TaSELRAZO.VariablesAttributs())
                ops.mIDIndex = IDIndex
            End If

            Me.Cs.mVilles.Add(Me.GRPoints, ops)
        End If

        Dim j As Integer = -1
        Me.Index = Pos + 4

        MV = New MyVille
        MV.ID = Me.Cs.mVilles(Me.GRPoints).Count.ToString
        MV.IndexPostionDansFichier = NbVilles + 1

        If IsSELRAZO AndAlso IDIndex > -1 AndAlso NbVilles + 1 <= Me.TabShapeSELRAZO.N Then
            MV.ID = Me.TabShapeSELRAZO.Cell(Me.NbVilles + 1, IDIndex + 1)
        End If

        Dim X As Double = BitConverter.ToDouble(B, Me.Index)
        Dim Y As Double = BitConverter.ToDouble(B, Me.Index + 8)
        ' Version-below-91 flip written as Y + Bottom − Y. Example: Bounds.Y = 0 and Bottom = 100
        ' turn 30 into 70, the same result as GetCarte's formula.
        If Version < 91 AndAlso (Me.Bounds.Width > 0 And Me.Bounds.Height > 0) Then
            Y = Me.Bounds.Y + (Me.Bounds.Bottom - Y)
        End If

        Dim IsTransformed As Boolean = False
        ' Coordinates are converted from the file projection to the map projection only when both
        ' exist; otherwise they stay in file units.
        If (Not Me.Cs.mProjection Is Nothing) AndAlso (Not Me.mProjection Is Nothing) Then
            Dim T As New MyProjectionTransform
            T.ProjectionSource = Me.mProjection
            T.ProjectionDestination = Me.Cs.mProjection
            With T.Transform(New PointF(X, Y))
                X = .X
                Y = .Y
            End With
            IsTransformed = T.HasTransformed
        End If

        MV.Coord = New MyTriPoint(X, Y)
        Me.Cs.mVilles(GRPoints).AddMSH(MV, False, False)

        Index = Index + 16

        Me.NbVilles = NbVilles + 1
        Return Me.Index
    End Function

    ''' <summary>
    ''' As GetPoint, with a Z double at Pos + 20, so the record ends at Pos + 28. Z is neither
    ''' flipped nor projected.
    ''' </summary>
    Public Function GetPoint3D(ByVal Pos As Integer, ByVal OrigineBounds As MyRectangleF) As Integer
        If Me.IsNewCarte Then Return Pos + 4

        Dim MV As MyVille
        If Not Me.Cs.mVilles.CleExiste(Me.GRPoints) Then
            Dim ops As New MyVilles

            If Not Me.mProjection Is Nothing Then
                ops.mProjection = Me.mProjection
            End If
            ops.FichierSourceMSH = Me.mRep + Me.mName + ".msh"
            If Me.IsSELRAZO Then
                ops.TaSELRAZO = New MyTable
                ops.TaSELRAZO.Fichier = Me.TabShapeSELRAZO.Fichier
                ops.Vars.AddImport(ops.TaSELRAZO.VariablesAttributs())
                ops.mIDIndex = IDIndex
            End If

            Me.Cs.mVilles.Add(Me.GRPoints, ops)
        End If

        Dim j As Integer = -1
        Me.Index = Pos + 4

        MV = New MyVille
        MV.ID = Me.Cs.mVilles(Me.GRPoints).Count.ToString
        MV.IndexPostionDansFichier = NbVilles + 1

        If IsSELRAZO AndAlso IDIndex > -1 AndAlso NbVilles + 1 <= Me.TabShapeSELRAZO.N Then
            MV.ID = Me.TabShapeSELRAZO.Cell(Me.NbVilles + 1, IDIndex + 1)
        End If

        Dim X As Double = BitConverter.ToDouble(B, Me.Index)
        Dim Y As Double = BitConverter.ToDouble(B, Me.Index + 8)
        Dim Z As Double = BitConverter.ToDouble(B, Me.Index + 16)
        If Version < 91 AndAlso (Me.Bounds.Width > 0 And Me.Bounds.Height > 0) Then
            Y = Me.Bounds.Y + (Me.Bounds.Bottom - Y)
        End If

        Dim IsTransformed As Boolean = False
        If (Not Me.Cs.mProjection Is Nothing) AndAlso (Not Me.mProjection Is Nothing) Then
            Dim T As New MyProjectionTransform
            T.ProjectionSource = Me.mProjection
            T.ProjectionDestination = Me.Cs.mProjection

            With T.Transform(New PointF(X, Y))
                X = .X
                Y = .Y
            End With
            IsTransformed = T.HasTransformed
        End If

        MV.Coord = New MyTriPoint(X, Y, Z)

        Me.Cs.mVilles(GRPoints).AddMSH(MV, False, False)

        Index = Index + 24

        Me.NbVilles = NbVilles + 1
        Return Me.Index
    End Function


    ''' <summary>
    ''' Reads a circle stored as two corners (X1, Y1) and (X2, Y2) after the shape code, so the
    ''' record ends at Pos + 36. The centre is the midpoint of the corners, and the radius is half
    ''' their horizontal distance, kept both in Rayon and in the centre's Z. Example: corners (0, 0)
    ''' and (10, 10) give centre (5, 5) and radius 5.
    ''' </summary>
    Public Function GetCercle(ByVal Pos As Integer, ByVal OrigineBounds As MyRectangleF) As Integer
        If Me.IsNewCarte Then Return Pos + 4

        Dim Rayon As Double
        Dim MC As MyCercle
        If Not Me.Cs.mCercles.CleExiste(Me.GRCercles) Then
            Dim ops As New MyCercles
            If Not Me.mProjection Is Nothing Then
                ops.mProjection = Me.mProjection
            End If
            ops.FichierSourceMSH = Me.mRep + Me.mName + ".msh"
            If Me.IsSELRAZO Then
                ops.TaSELRAZO = New MyTable
                ops.TaSELRAZO.Fichier = Me.TabShapeSELRAZO.Fichier
                ops.Vars.AddImport(ops.TaSELRAZO.VariablesAttributs())
                ops.mIDIndex = Me.IDIndex
            End If
            Me.Cs.mCercles.Add(Me.GRCercles, ops)
        End If
        Dim j As Integer = -1
        Me.Index = Pos + 4

        MC = New MyCercle
        MC.ID = Me.Cs.mCercles(Me.GRCercles).Count.ToString
        MC.IndexPostionDansFichier = NbCercles + 1
        If IsSELRAZO AndAlso IDIndex > -1 AndAlso NbCercles + 1 <= Me.TabShapeSELRAZO.N Then
            MC.ID = Me.TabShapeSELRAZO.Cell(Me.NbCercles + 1, IDIndex + 1)
        End If
        Dim X1 As Double = BitConverter.ToDouble(B, Me.Index)
        Dim Y1 As Double = BitConverter.ToDouble(B, Me.Index + 8)

        Dim X2 As Double = BitConverter.ToDouble(B, Me.Index + 16)
        Dim Y2 As Double = BitConverter.ToDouble(B, Me.Index + 24)

        If Version < 91 AndAlso (Me.Bounds.Width > 0 And Me.Bounds.Height > 0) Then
            Y1 = Me.Bounds.Y + (Me.Bounds.Bottom - Y1)
            Y2 = Me.Bounds.Y + (Me.Bounds.Bottom - Y2)
        End If

        'Projection
        Dim IsTransformed As Boolean = False
        If (Not Me.Cs.mProjection Is Nothing) AndAlso (Not Me.mProjection Is Nothing) Then
            Dim TR As New MyProjectionTransform
            TR.ProjectionSource = Me.mProjection
            TR.ProjectionDestination = Me.Cs.mProjection
            Dim PF1 As MyTriPoint = TR.Transform(New PointF(X1, Y1))
            Dim PF2 As MyTriPoint = TR.Transform(New PointF(X2, Y2))
            X1 = PF1.X
            Y1 = PF1.Y
            X2 = PF2.X
            Y2 = PF2.Y
            IsTransformed = TR.HasTransformed
        End If

        ' Both points use Y1, so only the X difference counts toward the radius.
        Rayon = MyTriPoint.Distance(New MyTriPoint(X1, Y1), New MyTriPoint(X2, Y1)) / 2
        MC.Coord = New MyTriPoint((X1 + X2) / 2, (Y1 + Y2) / 2, Rayon)
        MC.Rayon = Rayon

        Me.Cs.mCercles(Me.GRCercles).AddMSH(MC, False, False)

        Me.Index = Me.Index + 32
        Me.NbCercles += 1
        Return Me.Index
    End Function

    ''' <summary>
    ''' On-demand reader: B holds one record starting with its shape code, so offsets are those of
    ''' GetCarte with Pos = 0. After the optional Y flip and projection, ReflectFactor -1 mirrors Y
    ''' against OrigineBounds.Bottom. Example: Bottom 200 turns 70 into 130. It returns Nothing when
    ''' the counts fail validation.
    ''' </summary>
    Public Function GetPolygone2(ByVal OrigineBounds As MyRectangleF, ByVal ProjectionCarte As IProjection, ByVal ReflectFactor As Integer) As MyPoints
        Dim Len As Integer = BitConverter.ToInt32(B, 36)
        Dim NbPoints As Integer = BitConverter.ToInt32(B, 40)
        If (Len > 10000) Or (Len < 0) Then
            Return Nothing
        End If
        If (NbPoints > 100000) Or (NbPoints < 0) Then
            Return Nothing
        End If
        If (44 + Len * 4 + NbPoints * 16) > Me.B.Length Then
            Return Nothing
        End If

        Dim TPart(Len - 1) As Integer
        Dim i As Integer
        For i = 0 To Len - 1
            TPart(i) = BitConverter.ToInt32(Me.B, 44 + 4 * i)
        Next

        Dim PosPart As Integer = 0
        Dim MP As New MyPoints

        Dim J As Integer = 0
        Index = 44 + Len * 4
        Dim j2 As Integer = 0
        ' One transform serves every point, but it is applied only when both the file and map
        ' projections are set.
        Dim T As New MyProjectionTransform
        T.ProjectionSource = Me.mProjection
        T.ProjectionDestination = ProjectionCarte
        For IIJ As Integer = 0 To NbPoints - 1
            If J < TPart.Length Then
                If IIJ >= TPart(J) Then
                    J += 1
                    Dim NbPointPerPart As Integer = NbPts(J - 1, TPart, NbPoints)
                    MP(J.ToString).mOp = New MyTriPointArray
                    MP(J.ToString).IsExclude = False
                    If B(4 + J - 1) = 1 Then MP(J.ToString).IsExclude = True
                    j2 = 0
                End If
            End If
            Dim X As Double = BitConverter.ToDouble(B, Index + IIJ * 16)
            Dim Y As Double = BitConverter.ToDouble(B, Index + 8 + IIJ * 16)
            If Version < 91 AndAlso (Me.Bounds.Width > 0 And Me.Bounds.Height > 0) Then
                Y = Me.Bounds.Y + (Me.Bounds.Bottom - Y)
            End If
            Dim IsTransformed As Boolean = False

            If (Not ProjectionCarte Is Nothing) AndAlso (Not Me.mProjection Is Nothing) Then
                With T.Transform(New MyTriPoint(X, Y))
                    X = .X
                    Y = .Y
                End With
                IsTransformed = T.HasTransformed
            End If
            If ReflectFactor = -1 Then
                Y = OrigineBounds.Bottom - Y
            End If
            MP(J.ToString).AddPointSansRedim(X, Y, j2, False)
            j2 += 1
        Next

        ' Unlike GetCarte, parts are reversed before their centres are computed, so the centre
        ' reflects the final order.
        For Each P As MyPoint In MP
            If IsChangeOrientationPoints And Not P.mOp.IsOrientedClockwise Then
                P.mOp.Reverse()
            End If
            P.CalculCentre()
        Next

        Return MP

    End Function

    ''' <summary>
    ''' As GetPolygone2, but without exclusion flags, and a new transform object is built for each
    ''' point.
    ''' </summary>
    Public Function GetPolyLine2(ByVal OrigineBounds As MyRectangleF, ByVal ProjectionCarte As IProjection, ByVal ReflectFactor As Integer) As MyPoints
        Dim Len As Integer = BitConverter.ToInt32(B, 36)
        Dim NbPoints As Integer = BitConverter.ToInt32(B, 40)
        If (Len > 10000) Or (Len < 0) Then
            Return Nothing
        End If
        If (NbPoints > 100000) Or (NbPoints < 0) Then
            Return Nothing
        End If
        If (44 + Len * 4 + NbPoints * 16) > Me.B.Length Then
            Return Nothing
        End If

        Dim TPart(Len - 1) As Integer
        Dim i As Integer
        For i = 0 To Len - 1
            TPart(i) = BitConverter.ToInt32(Me.B, 44 + 4 * i)
        Next

        Dim PosPart As Integer = 0
        Dim MP As New MyPoints

        Dim J As Integer = 0
        Index = 44 + Len * 4
        Dim j2 As Integer = 0
        For IIJ As Integer = 0 To NbPoints - 1
            If J < TPart.Length Then
                If IIJ >= TPart(J) Then
                    J += 1
                    Dim NbPointPerPart As Integer = NbPts(J - 1, TPart, NbPoints)
                    MP(J.ToString).mOp = New MyTriPointArray
                    j2 = 0
                End If
            End If
            Dim X As Double = BitConverter.ToDouble(B, Me.Index + IIJ * 16)
            Dim Y As Double = BitConverter.ToDouble(B, Me.Index + 8 + IIJ * 16)
            If Version < 91 AndAlso (Me.Bounds.Width > 0 And Me.Bounds.Height > 0) Then
                Y = Me.Bounds.Y + (Me.Bounds.Bottom - Y)
            End If
            Dim IsTransformed As Boolean = False

            If (Not ProjectionCarte Is Nothing) AndAlso (Not Me.mProjection Is Nothing) Then
                Dim T As New MyProjectionTransform
                T.ProjectionSource = Me.mProjection
                T.ProjectionDestination = ProjectionCarte
                With T.Transform(New PointF(X, Y))
                    X = .X
                    Y = .Y
                End With
                IsTransformed = T.HasTransformed
            End If
            If ReflectFactor = -1 Then
                Y = OrigineBounds.Bottom - Y
            End If
            MP(J.ToString).AddPointSansRedim(X, Y, j2, False)
            j2 += 1
        Next

        For Each P As MyPoint In MP

            If IsChangeOrientationPoints And Not P.mOp.IsOrientedClockwise Then
                P.mOp.Reverse()
            End If
            P.CalculCentre()
        Next
        Return MP

    End Function


    ''' <summary>
    ''' As GetPolyLine2 with 24-byte points; Z is kept but neither projected nor mirrored.
    ''' </summary>
    Public Function GetPolyLine3D2(ByVal OrigineBounds As MyRectangleF, ByVal ProjectionCarte As IProjection, ByVal ReflectFactor As Integer) As MyPoints
        Dim Len As Integer = BitConverter.ToInt32(B, 36)
        Dim NbPoints As Integer = BitConverter.ToInt32(B, 40)
        If (Len > 10000) Or (Len < 0) Then
            Return Nothing
        End If
        If (NbPoints > 100000) Or (NbPoints < 0) Then
            Return Nothing
        End If
        If (44 + Len * 4 + NbPoints * 24) > Me.B.Length Then
            Return Nothing
        End If

        Dim TPart(Len - 1) As Integer
        Dim i As Integer
        For i = 0 To Len - 1
            TPart(i) = BitConverter.ToInt32(Me.B, 44 + 4 * i)
        Next

        Dim PosPart As Integer = 0
        Dim MP As New MyPoints

        Dim J As Integer = 0
        Index = 44 + Len * 4
        Dim j2 As Integer = 0
        For IIJ As Integer = 0 To NbPoints - 1
            If J < TPart.Length Then
                If IIJ >= TPart(J) Then
                    J += 1
                    Dim NbPointPerPart As Integer = NbPts(J - 1, TPart, NbPoints)
                    MP(J.ToString).mOp = New MyTriPointArray
                    j2 = 0
                End If
            End If
            Dim X As Double = BitConverter.ToDouble(B, Me.Index + IIJ * 24)
            Dim Y As Double = BitConverter.ToDouble(B, Me.Index + 8 + IIJ * 24)
            Dim Z As Double = BitConverter.ToDouble(B, Me.Index + 16 + IIJ * 24)
            If Version < 91 AndAlso (Me.Bounds.Width > 0 And Me.Bounds.Height > 0) Then
                Y = Me.Bounds.Y + (Me.Bounds.Bottom - Y)
            End If
            Dim IsTransformed As Boolean = False

            If (Not ProjectionCarte Is Nothing) AndAlso (Not Me.mProjection Is Nothing) Then
                Dim Tr As New MyProjectionTransform
                Tr.ProjectionSource = Me.mProjection
                Tr.ProjectionDestination = ProjectionCarte
                With Tr.Transform(New PointF(X, Y))
                    X = .X
                    Y = .Y
                End With
                IsTransformed = Tr.HasTransformed
            End If
            If ReflectFactor = -1 Then
                Y = OrigineBounds.Bottom - Y
            End If
            MP(J.ToString).AddPointSansRedim(New MyTriPoint(X, Y, Z), j2, False)
            j2 += 1
        Next

        For Each P As MyPoint In MP

            If IsChangeOrientationPoints And Not P.mOp.IsOrientedClockwise Then
                P.mOp.Reverse()
            End If
            P.CalculCentre()
        Next

        Return MP
    End Function

    ''' <summary>
    ''' Decodes the single point record loaded in B: X and Y follow the 4-byte shape code, then go
    ''' through the flip, projection and mirror steps of the other on-demand readers.
    ''' </summary>
    Public Function GetPoint2(ByVal OrigineBounds As MyRectangleF, ByVal ProjectionCarte As IProjection, ByVal ReflectFactor As Integer) As MyTriPoint
        Index = 4
        Dim X As Double = BitConverter.ToDouble(B, Index)
        Dim Y As Double = BitConverter.ToDouble(B, Index + 8)
        If Version < 91 AndAlso (Me.Bounds.Width > 0 And Me.Bounds.Height > 0) Then
            Y = Me.Bounds.Y + (Me.Bounds.Bottom - Y)
        End If
        Dim IsTransformed As Boolean = False
        If (Not ProjectionCarte Is Nothing) AndAlso (Not Me.mProjection Is Nothing) Then
            Dim T As New MyProjectionTransform
            T.ProjectionSource = Me.mProjection
            T.ProjectionDestination = ProjectionCarte
            With T.Transform(New PointF(X, Y))
                X = .X
                Y = .Y
            End With
            IsTransformed = T.HasTransformed
        End If
        If ReflectFactor = -1 Then
            Y = OrigineBounds.Bottom - Y
        End If

        Return New MyTriPoint(X, Y)

    End Function

    ''' <summary>
    ''' Same as GetPoint2, with Z read at offset 20 and returned unchanged.
    ''' </summary>
    Public Function GetPoint3D2(ByVal OrigineBounds As MyRectangleF, ByVal ProjectionCarte As IProjection, ByVal ReflectFactor As Integer) As MyTriPoint
        Index = 4
        Dim X As Double = BitConverter.ToDouble(B, Index)
        Dim Y As Double = BitConverter.ToDouble(B, Index + 8)
        Dim Z As Double = BitConverter.ToDouble(B, Index + 16)

        If Version < 91 AndAlso (Me.Bounds.Width > 0 And Me.Bounds.Height > 0) Then
            Y = Me.Bounds.Y + (Me.Bounds.Bottom - Y)
        End If
        Dim IsTransformed As Boolean = False
        If (Not ProjectionCarte Is Nothing) AndAlso (Not Me.mProjection Is Nothing) Then
            Dim T As New MyProjectionTransform
            T.ProjectionSource = Me.mProjection
            T.ProjectionDestination = ProjectionCarte
            With T.Transform(New PointF(X, Y))
                X = .X
                Y = .Y
            End With
            IsTransformed = T.HasTransformed
        End If

        If ReflectFactor = -1 Then
            Y = OrigineBounds.Bottom - Y
        End If


        Return New MyTriPoint(X, Y, Z)

    End Function

    ''' <summary>
    ''' Circle from the record in B. Both corner Y values are flipped, projected and mirrored before
    ''' the centre and radius are derived as in GetCercle.
    ''' </summary>
    Public Function GetCercle2(ByVal OrigineBounds As MyRectangleF, ByVal ProjectionCarte As IProjection, ByVal ReflectFactor As Integer) As MyTriPoint
        Me.Index = 4
        Dim Rayon As Double
        Dim MC As MyTriPoint

        Dim X1 As Double = BitConverter.ToDouble(Me.B, Me.Index)
        Dim Y1 As Double = BitConverter.ToDouble(Me.B, Me.Index + 8)

        Dim X2 As Double = BitConverter.ToDouble(Me.B, Me.Index + 16)
        Dim Y2 As Double = BitConverter.ToDouble(Me.B, Me.Index + 24)

        If Version < 91 AndAlso (Me.Bounds.Width > 0 And Me.Bounds.Height > 0) Then
            Y1 = Me.Bounds.Y + (Me.Bounds.Bottom - Y1)
            Y2 = Me.Bounds.Y + (Me.Bounds.Bottom - Y2)
        End If

        Dim IsTransformed As Boolean = False
        If (Not ProjectionCarte Is Nothing) AndAlso (Not Me.mProjection Is Nothing) Then
            Dim T As New MyProjectionTransform
            T.ProjectionSource = Me.mProjection
            T.ProjectionDestination = ProjectionCarte
            Dim P1 As MyTriPoint = T.Transform(New PointF(X1, Y1))
            Dim P2 As MyTriPoint = T.Transform(New PointF(X2, Y2))
            X1 = P1.X
            Y1 = P1.Y
            X2 = P2.X
            Y2 = P2.Y
            IsTransformed = T.HasTransformed
        End If

        If ReflectFactor = -1 Then
            Y1 = OrigineBounds.Bottom - Y1
            Y2 = OrigineBounds.Bottom - Y2
        End If

        Rayon = MyTriPoint.Distance(New MyTriPoint(X1, Y1), New MyTriPoint(X2, Y1)) / 2
        MC = New MyTriPoint((X1 + X2) / 2, (Y1 + Y2) / 2, Rayon)
        Return MC
    End Function

    ''' <summary>
    ''' Zone reader for the record in B. It applies the version flip but no projection or mirroring,
    ''' and returns Nothing when validation fails.
    ''' </summary>
    Private Function GetCarteAlaVolee2() As MyPoints
        Dim Len As Integer = BitConverter.ToInt32(B, 36)
        Dim NbPoints As Integer = BitConverter.ToInt32(B, 40)
        If (Len > 10000) Or (Len < 0) Then
            Return Nothing
        End If
        If (NbPoints > 100000) Or (NbPoints < 0) Then
            Return Nothing
        End If
        If (44 + Len * 4 + NbPoints * 16) > Me.B.Length Then
            Return Nothing
        End If

        Dim TPart(Len - 1) As Integer
        Dim i As Integer
        For i = 0 To Len - 1
            TPart(i) = BitConverter.ToInt32(Me.B, 44 + 4 * i)
        Next

        Dim PosPart As Integer = 0
        Dim MP As New MyPoints

        Dim j As Integer = 0

        Me.Index = 44 + Len * 4

        Dim j2 As Integer = 0
        Dim X, Y As Double
        For ii As Integer = 0 To NbPoints - 1
            If PosPart < TPart.Length Then
                If ii >= TPart(PosPart) Then
                    PosPart += 1
                    Dim NbPointPerPart As Integer = NbPts(PosPart - 1, TPart, NbPoints)
                    MP(PosPart.ToString).mOp = New MyTriPointArray
                    MP(PosPart.ToString).IsExclude = False
                    If B(4 + PosPart - 1) = 1 Then MP(PosPart.ToString).IsExclude = True
                    j2 = 0
                End If
            End If
            X = BitConverter.ToDouble(B, Me.Index + ii * 16)
            Y = BitConverter.ToDouble(B, Me.Index + 8 + ii * 16)
            If Version < 91 AndAlso (Me.Bounds.Width > 0 And Me.Bounds.Height > 0) Then
                Y = Me.Bounds.Bottom - (Y - Me.Bounds.Y)
            End If
            MP(PosPart.ToString).AddPointSansRedim(X, Y, j2, False)
            j2 += 1
        Next

        For Each P As MyPoint In MP
            If IsChangeOrientationPoints And Not P.mOp.IsOrientedClockwise Then
                P.mOp.Reverse()
            End If
            P.CalculCentre()
        Next

        Return MP

    End Function

    ''' <summary>
    ''' Loads item NumItem through the .msx index and then decodes it as the given shape. A failed
    ''' load, or a shape outside these three cases, reaches the end without a Return, so the result
    ''' is Nothing.
    ''' </summary>
    Public Function GetPoints(ByVal Fichier As String, ByVal NumItem As Integer, ByVal OrigineBounds As MyRectangleF, ByVal ShapeType As ShapesEnum, ByVal ProjectionCarte As IProjection, ByVal ReflectFactor As Integer) As MyPoints
        If Me.SetByteArray(NumItem) Then
            Select Case ShapeType
                Case ShapesEnum.Polygon
                    Return GetPolygone2(OrigineBounds, ProjectionCarte, ReflectFactor)
                Case ShapesEnum.PolyLine
                    Return GetPolyLine2(OrigineBounds, ProjectionCarte, ReflectFactor)
                Case ShapesEnum.PolyLine3D
                    Return GetPolyLine3D2(OrigineBounds, ProjectionCarte, ReflectFactor)
            End Select
        End If
    End Function

    ''' <summary>
    ''' Point counterpart of GetPoints; it returns Nothing for shapes other than Point and Point3D
    ''' or when the item cannot be loaded.
    ''' </summary>
    Public Function GetPoint(ByVal Fichier As String, ByVal NumItem As Integer, ByVal OrigineBounds As MyRectangleF, ByVal ShapeType As ShapesEnum, ByVal ProjectionCarte As IProjection, ByVal ReflectFactor As Integer) As MyTriPoint
        If Me.SetByteArray(NumItem) Then
            Select Case ShapeType
                Case ShapesEnum.Point
                    Return GetPoint2(OrigineBounds, ProjectionCarte, ReflectFactor)
                Case ShapesEnum.Point3D
                    Return GetPoint3D2(OrigineBounds, ProjectionCarte, ReflectFactor)
            End Select
        End If
    End Function

    ''' <summary>
    ''' Decodes the loaded record as a circle whatever ShapeType says.
    ''' </summary>
    Public Function GetCercle(ByVal Fichier As String, ByVal NumItem As Integer, ByVal OrigineBounds As MyRectangleF, ByVal ShapeType As ShapesEnum, ByVal ProjectionCarte As IProjection, ByVal ReflectFactor As Integer) As MyTriPoint
        If Me.SetByteArray(NumItem) Then
            Return GetCercle2(OrigineBounds, ProjectionCarte, ReflectFactor)
        End If
    End Function

    ''' <summary>
    ''' Loads item NumItem and returns its parts as map zones, using the file's own coordinates.
    ''' </summary>
    Public Function GetPointsCarte(ByVal Fichier As String, ByVal NumItem As Integer, ByVal OrigineBounds As MyRectangleF, ByVal NewBounds As Rectangle) As MyPoints
        If Me.SetByteArray(NumItem) Then
            Return Me.GetCarteAlaVolee2()
        End If
    End Function

    Public Function GetPointsCarte(ByVal NumItem As Integer) As MyPoints
        If Me.SetByteArray(NumItem) Then
            Return Me.GetCarteAlaVolee2()
        End If
    End Function

    ''' <summary>
    ''' Loads item NumItem (1-based) into B. Its start is the Int32 at 8 × (NumItem − 1) + 4 of the
    ''' .msx, and its end is the next entry's start at 8 × NumItem + 4, or mSRLength for the last
    ''' entry. Example: item 2 starts at the Int32 at offset 12 and ends at the one at offset 20 if
    ''' the index holds at least 24 bytes. Out-of-range entries or offsets return False and leave B
    ''' unchanged.
    ''' </summary>
    Private Function SetByteArray(ByVal NumItem As Integer) As Boolean
        If Me.IsMSX Then
            If Me.TabByteIndex Is Nothing OrElse NumItem < 1 Then Return False
            Dim OffsetDebut As Long = 8L * (NumItem - 1) + 4
            If OffsetDebut + 4 > Me.TabByteIndex.Length Then Return False
            Dim PositionDebutItem As Integer = BitConverter.ToInt32(Me.TabByteIndex, CInt(OffsetDebut))
            Dim PositionFinItem As Integer = Me.mSRLength
            ' The next entry exists only when its four bytes fit in the index, that is, when 8 ×
            ' NumItem + 8 ≤ length.
            If 8L * NumItem + 8 <= Me.TabByteIndex.Length Then
                PositionFinItem = BitConverter.ToInt32(Me.TabByteIndex, CInt(8L * NumItem + 4))
            End If
            Dim LengthItem As Long = CLng(PositionFinItem) - PositionDebutItem
            Me.OpenReader()
            Dim LongueurFichier As Long = Me.mSR.BaseStream.Length
            ' The range is checked against the real file length before reading, so a corrupt index
            ' entry returns False instead of reading past the end.
            If PositionDebutItem < 0 OrElse LengthItem < 0 OrElse CLng(PositionDebutItem) + LengthItem > LongueurFichier Then
                Me.CloseReader()
                Return False
            End If
            Me.B = GetByteArrayAlaVolee(PositionDebutItem, CInt(LengthItem))
            Me.CloseReader()
            Return True
        End If
    End Function

    ''' <summary>
    ''' Opening step of the on-demand path. It stores the caller's projection, records the file
    ''' length in mSRLength, and keeps only the 100-byte header in B for the version and bounds. It
    ''' then loads the .msx index. The attribute table is not opened here.
    ''' </summary>
    Friend Function GetFileInfoAlaVolee(ByVal Path As String, ByVal P As IProjection)
        Me.mProjection = P
        Dim FI As New System.IO.FileInfo(Path)
        Me.mName = FI.Name.Substring(0, FI.Name.LastIndexOf("."))
        Me.mRep = FI.DirectoryName + "\"
        OpenReader()
        Me.mSRLength = CType(mSR.BaseStream.Length, Integer)
        Me.B = GetByteArrayAlaVolee(0, 100)
        Me.CloseReader()
        Me.Version = BitConverter.ToInt32(Me.B, 0)
        GetBounds()

        If IO.File.Exists(Me.mRep + Me.mName + ".msx") Then
            If Me.GetMSX() Then
                Me.IsMSX = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Requires an open reader. BinaryReader.ReadBytes returns fewer bytes when the stream ends
    ''' early, and that shorter array is what is returned.
    ''' </summary>
    Private Function GetByteArrayAlaVolee(ByVal Index As Integer, ByVal length As Integer) As Byte()
        Me.mSR.BaseStream.Seek(Index, IO.SeekOrigin.Begin)
        Dim B(length - 1) As Byte
        B = Me.mSR.ReadBytes(length)
        Return B
    End Function

    ''' <summary>
    ''' Any previous stream is closed first, so repeated calls do not leave handles open. This
    ''' FileStream constructor opens the file for reading and writing with read-only sharing, unlike
    ''' the shared read used by GetByteArray.
    ''' </summary>
    Private Sub OpenReader()
        If Not Me.mFR Is Nothing Then
            CloseReader()
        End If
        Me.mFR = New IO.FileStream(Me.mRep & Me.mName & ".msh", IO.FileMode.Open)
        Me.mSR = New System.IO.BinaryReader(Me.mFR)
    End Sub

    ''' <summary>
    ''' Both objects are closed and set to Nothing, so OpenReader, SetByteArray and Dispose may call
    ''' this repeatedly.
    ''' </summary>
    Private Sub CloseReader()
        If Not Me.mFR Is Nothing Then
            Me.mFR.Close()
        End If
        If Not Me.mSR Is Nothing Then
            Me.mSR.Close()
        End If
        Me.mFR = Nothing
        Me.mSR = Nothing
    End Sub

    ''' <summary>
    ''' Writes a table with one row per vertex, holding the item ID, X, Y and the part's zone, for a
    ''' zone map or a polygon layer. For point and network parents only the cast happens and no row
    ''' is written. The attribute table of IA is then copied beside the export.
    ''' </summary>
    Public Shared Sub ExportXY(ByVal IA As IAttributable, ByVal SavePath As String, ByVal OrigineBounds As MyRectangleF, ByVal CBOunds As MyRectangleF)
        Dim FichTabSelrazo As New MyTable
        FichTabSelrazo.NouveauFichier = SavePath

        Dim Vars As New MyVariables
        Vars.Add("ID", MyVariable.TypeDeVariable.C, "", "Identifiant", 64)
        Vars.Add("X", MyVariable.TypeDeVariable.Numeric, "0.00", "X")
        Vars.Add("Y", MyVariable.TypeDeVariable.Numeric, "0.00", "Y")
        Vars.Add("IDZONE", MyVariable.TypeDeVariable.Numeric, "0.00", "IDZONE", 64)
        FichTabSelrazo.InitTab(Vars)

        Select Case IA.TypeParent
            Case Fonctions.TypeDeParent.Carte
                Dim Cs As MyCartes = CType(IA, MyCartes)
                For Each Carte As MyCarte In Cs

                    ' The same MyVariables is reused for every row: the ID is set once per item,
                    ' IDZONE once per part, and X and Y for each vertex before RempliTab writes
                    ' the row.
                    Vars(0).Valeur = Carte.ID
                    For Each a As MyPoint In Carte.mPts
                        Vars(3).Valeur = a.mZone
                        For m As Integer = 0 To a.mOp.Count - 1
                            Dim P As MyTriPoint = a.mOp(m)
                            Vars(1).Valeur = P.X.ToString
                            Vars(2).Valeur = P.Y.ToString
                            FichTabSelrazo.RempliTab(Vars, False)
                        Next
                    Next
                Next
                ' RempliFin runs once, after all rows of the zone map have been written.
                FichTabSelrazo.RempliFin()
            Case Fonctions.TypeDeParent.Point
                Dim VL As MyVilles = CType(IA, MyVilles)
            Case Fonctions.TypeDeParent.Polygone
                Dim VL As MyPolygones = CType(IA, MyPolygones)
                For Each Poly As MyPolygone In VL
                    Vars(0).Valeur = Poly.ID
                    For Each a As MyPoint In Poly.mPts
                        Vars(3).Valeur = a.mZone
                        For m As Integer = 0 To a.mOp.Count - 1
                            Dim P As MyTriPoint = a.mOp(m)
                            Vars(1).Valeur = P.X.ToString
                            Vars(2).Valeur = P.Y.ToString
                            FichTabSelrazo.RempliTab(Vars, False)
                        Next
                    Next
                Next
                FichTabSelrazo.RempliFin()
            Case Fonctions.TypeDeParent.Reseau
                Dim VL As MyReseaux = CType(IA, MyReseaux)
        End Select

        ' The output table is closed in every case, including the parent types that wrote no rows.
        FichTabSelrazo.CloseTable()

        If Not IA.TableSELRAZO Is Nothing Then
            Try
                ' The attribute table is copied beside the export as "<name>_Data.selrazo", built
                ' by dropping the last four characters of SavePath, so "out.csv" gives
                ' "out_Data.selrazo". A failed copy is ignored.
                IO.File.Copy(IA.TableSELRAZO.Fichier, SavePath.Substring(0, SavePath.Length - 4) & "_Data.selrazo", True)
            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' The buffers are shrunk to one element rather than set to Nothing, and the on-demand reader
    ''' is closed if it is still open.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not IsNothing(Me.B) Then
            ReDim B(0)
        End If
        If Not IsNothing(Me.TabByteIndex) Then
            ReDim Me.TabByteIndex(0)
        End If
        Me.CloseReader()
    End Sub
End Class
End Namespace
