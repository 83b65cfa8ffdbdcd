' Part of the map collection class: an undo/redo stack of snapshots, binary copying of the whole
' collection, aggregate queries over its map items, point gathering from the shared and per-item
' point sources, layer bounds and projection propagation, a sort entry point, watermark drawing
' and bitmap export. Snapshots are XML files written and reloaded through the Serialization
' property. SaveSnapshot pushes a snapshot, Undo and Redo move the m_CurrentSnapshot cursor, and
' EnableUndo refreshes the two enable flags after each of them. Point reads open the shared MSH
' source before the items and close it after them. Each GetBitmap overload draws the ListeBMP
' tiles, then calls both watermark routines, of which at most one draws for a given pair of
' licence flags.
Imports SELRAZO.Parseur
Imports SELRAZO.Config
Imports SELRAZO.Config.Commun
Imports SELRAZO.Carte.Formes

Namespace Base
Partial Public Class MyCartes
    Inherits CollectionBase
    Implements ICloneable
    Implements IDisposable
    Implements System.Runtime.Serialization.ISerializable
    Implements Divers.ICalque ' Les Cartes sont des calques composite, la notion de calque part en ruine avec le temps
    Implements Divers.IDiscretisable
    Implements Divers.IAttributable ' Les Cartes sont des calques composite, la notion de calque part en ruine avec le temps
    Implements Divers.ILegendable
    Implements Divers.IEtiquettable
    Implements Divers.IDrawable
    Implements Divers.IRapportable
    Implements Divers.IRequetable
    Implements Utilities.Tableaux.ITableauAble
    Implements Divers.ICarte

#Region "Propriétés d'instance (paramétrage ou statistique)"
    ''' <summary>
    ''' Builds the default report as colon-separated entries of label, key and a trailing flag (0
    ''' for the count N, 1 for every other statistic), then hands them to the list-taking overload
    ''' with the same variable, position and redraw choice.
    ''' </summary>
    Public Overloads Sub SetRapportStatistique(ByVal V As Parseur.MyVariable, ByVal x As Integer, ByVal y As Integer, ByVal Redessine As Boolean) Implements Divers.IRapportable.SetRapportStatistique
        Dim Liste As New ArrayList
        Liste.Add("Somme:somme:1")
        Liste.Add("N:n:0")
        Liste.Add("Minimum:min:1")
        Liste.Add("Maximum:max:1")
        Liste.Add("Moyenne:moyenne:1")
        Liste.Add("Ecart-type:std:1")
        Liste.Add("Variance:variance:1")
        SetRapportStatistique("", V, Liste, x, y, Redessine)
    End Sub

    ''' <summary>
    ''' Does nothing while snapshots are locked or undo/redo is unavailable, so callers can invoke
    ''' it after any edit without checking those flags.
    ''' </summary>
    Public Sub SaveSnapshot()
        If mLockSnapShot Then Exit Sub
        'efface les derniers snapshot d'une série d'undo avant de sauver un nouveau snapshot
        If Not mIsUndoRedoPossible Then Exit Sub
        ' Entries after the cursor belong to a redo branch that a new edit makes unreachable, so
        ' they are dropped before pushing.
        Do While (m_CurrentSnapshot < m_UndoStack.Count - 1)
            m_UndoStack.Remove(m_CurrentSnapshot)
        Loop
        Dim US As UndoFile
        Try
            ' A failed write shows a message and leaves the stack, the cursor and the enable flags
            ' as they were.
            US = Serialization
        Catch ex As System.Exception
            MsgBox("probléme d'écriture des données pour l'action Undo / Redo" + vbCrLf + ex.Message, MsgBoxStyle.Information, "Cartes")
            Exit Sub
        End Try
        m_UndoStack.Add(US)

        'supprime plus de 30 snapshots en back
        Do While m_UndoStack.Count > 30
            ' On exit from this loop the stack holds at most 30 snapshots, which bounds the number
            ' of temporary undo files.
            m_UndoStack.Remove(0)
        Loop
        ' The cursor is put at the stack count, so right after a save EnableUndo turns redo off;
        ' with 3 snapshots the cursor is 3, undo is on (3 > 1) and redo is off (3 < 3 is false).
        m_CurrentSnapshot = m_UndoStack.Count
        EnableUndo()
    End Sub

    Private Sub EnableUndo()
        ' Undo needs the cursor above 1 and redo needs it below the count; both flags are
        ' recomputed from the cursor alone, never toggled.
        mUndoEnabled = m_CurrentSnapshot > 1
        mRedoEnabled = m_CurrentSnapshot < m_UndoStack.Count
    End Sub

    Public Sub Undo()
        ' The cursor is decremented before the item is read, so the snapshot restored is the one
        ' at the new cursor value.
        If m_CurrentSnapshot < 1 Then Exit Sub
        m_CurrentSnapshot -= 1
        Dim US As UndoFile = m_UndoStack.Item(m_CurrentSnapshot)
        Me.Serialization = US
        ' Restoring replaces the document content, so the display is invalidated to repaint it.
        mP.P.Invalidate()
        EnableUndo()
    End Sub

    Public Sub Redo()
        ' Mirrors Undo: the cursor is advanced first, then the snapshot at the new cursor is
        ' loaded.
        If m_CurrentSnapshot >= m_UndoStack.Count Then Exit Sub
        m_CurrentSnapshot += 1
        Dim US As UndoFile = m_UndoStack.Item(m_CurrentSnapshot)
        Me.Serialization = US
        mP.P.Invalidate()
        EnableUndo()
    End Sub

    ''' <summary>
    ''' Sérialise/Désérialise les données du document dans/à partir d'un fichier temporaire UndoFile utilisé par la gestion Undo/Redo
    ''' </summary>
    ''' <remarks>
    ''' Tout ajout dans la structure de sérialisation doit être sérialisé / désérialisé ici et dans ByteSerialization/Deserialisation pour les fonctions copier/couper/coller/
    ''' </remarks>
    Friend Property Serialization() As UndoFile
        Get
            ' Each read of the getter writes a new XML snapshot file at the path the new UndoFile
            ' provides.
            Dim U As New UndoFile
            SaveXML(U.Path)
            Return U
        End Get
        Set(ByVal value As UndoFile)
            ' A missing snapshot or a failed reload is reported by message box and not rethrown,
            ' so Undo and Redo still invalidate and update the flags afterwards.
            If value Is Nothing Then
                MsgBox("probléme de lecture des données pour l'action Undo / Redo", MsgBoxStyle.Information, "Cartes")
                Exit Property
            End If
            Try
                ' The second argument is True on every undo/redo reload; other callers of
                ' SetOpenXML can pass another value.
                SetOpenXML(value.Path, True)
            Catch ex As System.Exception
                MsgBox("probléme de lecture des données pour l'action Undo / Redo" + vbCrLf + ex.Message, MsgBoxStyle.Information, "Cartes")
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Serializes the whole collection with BinaryFormatter into memory and returns the bytes, for
    ''' copy/cut/paste; the stream is rewound before reading so the whole content is returned.
    ''' </summary>
    Friend Function ByteSerialization() As Byte()
        'sérialisation binaire de l'objet en mémoire
        Dim m As System.IO.MemoryStream
        Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        m = New System.IO.MemoryStream
        bf.Serialize(m, Me)
        m.Seek(0, System.IO.SeekOrigin.Begin)
        Dim BR As System.IO.BinaryReader
        BR = New System.IO.BinaryReader(m)
        BR.BaseStream.Seek(0, IO.SeekOrigin.Begin)
        Dim Buffer(BR.BaseStream.Length) As Byte
        Return BR.ReadBytes(BR.BaseStream.Length)
    End Function

    ''' <summary>
    ''' Returns a new instance built from the bytes; the current collection is left unchanged, so
    ''' the caller decides what to do with the copy.
    ''' </summary>
    Friend Function ByteDeSerialization(ByVal Value As Byte()) As MyCartes
        'dé sérialisation binaire de l'objet en mémoire
        Dim m As System.IO.MemoryStream
        Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        m = New System.IO.MemoryStream
        Dim BW As New System.IO.BinaryWriter(m)
        BW.Write(Value)
        BW.Flush()
        ' The stream must be rewound after writing, otherwise Deserialize would start reading at
        ' the end.
        m.Seek(0, System.IO.SeekOrigin.Begin)
        Return bf.Deserialize(m)
    End Function

    Public Function HasIcones() As Boolean
        For Each MC As MyCarte In List
            ' Or does not short-circuit, so File.Exists runs even when a built-in icon type is
            ' set; an item counts when its icon flag is on and it has either a built-in icon other
            ' than AUCUNE or an icon file that exists on disk.
            If MC.mBack.Back.mIcone.IsIcone AndAlso (MC.mBack.Back.mIcone.Icone <> SELRAZO.Utilities.Dessin.MyBackIcone.TypeIcone.AUCUNE Or System.IO.File.Exists(MC.mBack.Back.mIcone.Filename)) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Gives the centre of the item's bounds as its anchor position; Nothing is returned when the
    ''' indexer yields no item.
    ''' </summary>
    Public Function GetPosition(ByVal Index As Integer) As Parseur.GeoProjections.MyTriPoint Implements Divers.IAttributable.GetPosition
        Dim MC As MyCarte = Me(Index)
        If MC IsNot Nothing Then
            Return MC.GetBounds.Centre
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Linear search returning the first item whose ID equals the given one, or -1 when none
    ''' matches.
    ''' </summary>
    Public Function GetIndexItem(ByVal ID As String) As Integer Implements Divers.IAttributable.GetIndexItem
        Dim MC As MyCarte
        For i As Integer = 0 To Me.Count - 1
            MC = Me(i)
            If MC.ID = ID Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Uses -1 as a "nothing seen yet" marker: an empty collection returns -1, and items with low
    ''' bounds 5 then 3 give 5 and then Min(5, 3) = 3.
    ''' </summary>
    Friend Function GetLowBounds() As Double
        Dim dummy As Double = -1
        Dim MC As MyCarte
        For i As Integer = 0 To Me.Count - 1
            MC = Me(i)
            If dummy = -1 Then
                dummy = MC.GetLowBounds
            Else
                dummy = Math.Min(dummy, MC.GetLowBounds)
            End If
        Next
        Return dummy
    End Function

    ''' <summary>
    ''' True only if every item has low bounds; an empty collection gives True.
    ''' </summary>
    Friend Function HasLowBounds() As Boolean
        Dim MC As MyCarte
        For i As Integer = 0 To Me.Count - 1
            MC = Me(i)
            If Not MC.HasLowBounds Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Retourne Faux si la taille des formes n'est pas homogène
    ''' </summary>
    Friend Function IsBoundsOK() As Boolean
        Dim MC As MyCarte
        For i As Integer = 0 To Me.Count - 1
            MC = Me(i)
            If Not MC.IsBoundsOK Then Return False
        Next
        Return True
    End Function
#End Region

#Region "Sources fichier PTS"
    Public Property FichierSourceMSH As String
    Get
        Return Me.mFichierSourceMSH
    End Get
    Set(ByVal value As String)
        mFichierSourceMSH = value
    End Set
    End Property

    ''' <summary>
    ''' An empty collection reports itself as open.
    ''' </summary>
    Public ReadOnly Property IsOpenPTS As Boolean
        Get
            Dim MC As MyCarte
            For Each MC In List
                If Not MC.IsOpenPTS Then
                    Return False
                End If
            Next
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Only acts when the source file exists; the shared MSH reader is created on first use and
    ''' reused, and it reads file info in the collection's projection.
    ''' </summary>
    Public Sub OpenPTS()
        If Not (System.IO.File.Exists(FichierSourceMSH)) Then Exit Sub
        If MSH Is Nothing Then MSH = New Formats.MSH.MyMSH
        MSH.GetFileInfoAlaVolee(FichierSourceMSH, mProjection)
    End Sub

    Public Sub ClosePTS()
        ' Disposal only happens while the source file still exists on disk; setting MSH to Nothing
        ' lets OpenPTS create a new reader next time.
        If Not (System.IO.File.Exists(FichierSourceMSH)) Then Exit Sub
        If MSH IsNot Nothing Then
            MSH.Dispose()
            MSH = Nothing
        End If
    End Sub
#End Region

#Region "Sources fichier PTS"
    Public Sub OpenPTSItems()
        Dim MC As MyCarte
        ' Opens each item's own point source; the shared MSH source is not touched here.
        For Each MC In Me
            MC.OpenPTS()
        Next
    End Sub

    Public Sub ClosePTSItems()
        Dim MC As MyCarte
        For Each MC In Me
            MC.ClosePTS()
        Next
    End Sub

#End Region
#Region "Points"
    ''' <summary>
    ''' Starts from every item's points (duplicates kept) and then appends layer points from
    ''' polygons, networks, towns and circles, skipping any already in the array; each Contains is a
    ''' linear scan, so cost grows with the product of the two sizes.
    ''' </summary>
    Public Function GetAllPoints() As Parseur.GeoProjections.MyTriPointArray
        Dim LocalPts As New Parseur.GeoProjections.MyTriPointArray
        ' The array created just above is replaced by the result of GetPoints.
        LocalPts = GetPoints()
        '' couches
        Dim Pts As ArrayList
        For Each DE As DictionaryEntry In mPolygones
            Dim e As SELRAZO.Carte.Couches.Polygones.MyPolygones = DE.Value
            Pts = e.GetPoints
            For i As Integer = 0 To Pts.Count - 1
                If Not LocalPts.Contains(Pts.Item(i)) Then LocalPts.Add(Pts.Item(i))
            Next
        Next

        For Each DE As DictionaryEntry In mReseaux
            Dim e As SELRAZO.Carte.Couches.Reseaux.MyReseaux = DE.Value
            Pts = e.GetPoints
            For i As Integer = 0 To Pts.Count - 1
                If Not LocalPts.Contains(Pts.Item(i)) Then LocalPts.Add(Pts.Item(i))
            Next
        Next

        For Each DE As DictionaryEntry In mVilles
            Dim e As SELRAZO.Carte.Couches.Points.MyVilles = DE.Value
            Pts = e.GetPoints
            For i As Integer = 0 To Pts.Count - 1
                If Not LocalPts.Contains(Pts.Item(i)) Then LocalPts.Add(Pts.Item(i))
            Next
        Next

        For Each DE As DictionaryEntry In mCercles
            Dim e As SELRAZO.Carte.Couches.Cercles.MyCercles = DE.Value
            Pts = e.GetPoints
            For i As Integer = 0 To Pts.Count - 1
                If Not LocalPts.Contains(Pts.Item(i)) Then LocalPts.Add(Pts.Item(i))
            Next
        Next
        Return LocalPts
    End Function
    ''' <summary>
    ''' Opens the shared source first, then opens, reads and closes each item in turn, so at most
    ''' one item's points are open at a time; points are appended as read, duplicates included.
    ''' </summary>
    Public Function GetPoints() As Parseur.GeoProjections.MyTriPointArray
        Dim LocalPts As New Parseur.GeoProjections.MyTriPointArray
        Dim OP As Parseur.GeoProjections.MyTriPointArray
        OpenPTS()
        For Each MC As MyCarte In Me
            MC.OpenPTS()
            For j As Integer = 0 To MC.mPts.Count - 1
                OP = MC.mPts.Item(j).mOp
                For i As Integer = 0 To OP.Length - 1
                    LocalPts.Add(OP(i))
                Next
            Next
            MC.ClosePTS()
        Next
        ' The shared source is closed only after every item has been read.
        ClosePTS()
        Return LocalPts
    End Function
#End Region

#Region "Dessins"
    ''' <summary>
    ''' Every layer collection except mFlux gets the map as parent before any of the six layer
    ''' collections recalculates bounds.
    ''' </summary>
    Public Sub RecalculBoundsCouches() Implements Divers.ICarte.RecalculBoundsCouches
        mPolygones.SetParentCarte(Me)
        mReseaux.SetParentCarte(Me)
        mVilles.SetParentCarte(Me)
        mCercles.SetParentCarte(Me)
        mRasters.SetParentCarte(Me)
        mPolygones.RecalculBounds()
        mReseaux.RecalculBounds()
        mVilles.RecalculBounds()
        mCercles.RecalculBounds()
        mFlux.RecalculBounds()
        mRasters.RecalculBounds()
    End Sub

    ''' <summary>
    ''' Without a projection nothing is propagated; rasters are not given the projection, unlike the
    ''' other five layer collections.
    ''' </summary>
    Public Sub SetProjectionBeforeProjecting() Implements Divers.ICarte.SetProjectionBeforeProjecting
        If mProjection Is Nothing Then Exit Sub
        mPolygones.SetProjectionBeforeProjecting(mProjection)
        mReseaux.SetProjectionBeforeProjecting(mProjection)
        mVilles.SetProjectionBeforeProjecting(mProjection)
        mCercles.SetProjectionBeforeProjecting(mProjection)
        mFlux.SetProjectionBeforeProjecting(mProjection)
    End Sub
#End Region
#Region "Tri - renumérotation des objet"
    Public Sub TriMSH()
        ' Sorting needs an attached data table and a defined identifier column; either missing
        ' cancels with a message before any dialog opens.
        If TaSELRAZO Is Nothing Then
            MsgBox("Aucun tableau de données n'est associé aux formes à trier. Vous devez d'abord enregistrer les formes au format .msh" & vbCrLf & _
                   "L'opération a été annulée !", MsgBoxStyle.Information, "Tri des données du fond de carte")
            Exit Sub
        End If
        If IDIndex = -1 Then
            MsgBox("Vous devez définir un identifiant des objets avant de procéder à cette manipulation" & vbCrLf & _
                   "L'opération a été annulée !", MsgBoxStyle.Information, "Tri des données du fond de carte")
            Exit Sub
        End If
        Dim MMT As New Carte.Formes.Variables.MMTChoixByVars(TaSELRAZO.VariablesAttributs)
        If MMT.ShowDialog = DialogResult.OK Then
            Dim S As String = MMT.ByVars
            Dim Prefixe As String = mP.SaveDialog_Prefixe(TaSELRAZO)
            ' For strings, comparing with Nothing is also true for an empty string, so an empty
            ' prefix cancels the sort too.
            If Prefixe = Nothing Then
                MsgBox("L'opération a été annulée !", MsgBoxStyle.Information, "Tri de fond de carte")
                Exit Sub
            End If
            ' The chosen variables, the output prefix, the table and the identifier index go to
            ' the overload that performs the sort.
            TriMSH(Prefixe, S, TaSELRAZO, IDIndex)
        End If
    End Sub

#End Region
#Region "Dessin protection sans licence"
    Private Sub DrawProtectionSansLicence(ByVal g As Graphics)
        ' Draws only when neither the full licence nor the evaluation flag is set, so it and
        ' DrawProtectionEvaluation never both draw.
        If mIsComplet Or mIsEvaluation Then Exit Sub
        Dim R As New RectangleF(-250, -75, 500, 150)
        Dim R1 As New RectangleF(-250, -50, 500, 40)
        Dim R2 As New RectangleF(-250, -10, 500, 20)
        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
        Dim T1 As String = "Carte réalisée avec Cynorel"
        Dim T2 As String = "Licence sur http://www.logiciel-cartes.example/"
        Dim F1 As New Font("Arial", 24, FontStyle.Bold)
        Dim F2 As New Font("Arial", 14, FontStyle.Regular)
        Dim B1 As New SolidBrush(Color.Black)
        Dim B2 As New SolidBrush(Color.Blue)
        Dim SF As New StringFormat()
        SF.LineAlignment = StringAlignment.Center
        SF.Alignment = StringAlignment.Center

        Dim j As Integer = 0
        Dim i As Integer = 0
        ' R only sets the loop limits; tiles step 300 pixels across (500 - 200) and 200 down (150
        ' + 50); for mWidth 1000 columns continue while (j - 1) * 500 < 1400, giving j = 0..3 at x
        ' = 200, 500, 800, 1100.
        Do While (j - 1) * R.Width < mWidth + 400
            Do While (i - 1) * R.Height < mHeight + 50
                Dim Ct As Drawing2D.GraphicsState
                ' Each tile saves and restores the graphics state so its translation and -45°
                ' rotation do not accumulate onto the next tile.
                Ct = g.Save()
                g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
                g.TranslateTransform(200 + j * (R.Width - 200), -50 + i * (R.Height + 50))
                g.RotateTransform(-45)
                g.DrawString(T1, F1, B1, R1, SF)
                g.DrawString(T2, F2, B2, R2, SF)
                g.Restore(Ct)
                i += 1
            Loop
            ' The row counter restarts for each new column.
            i = 0
            j += 1
        Loop
        SF.Dispose()
        F1.Dispose()
        B1.Dispose()
        F2.Dispose()
        B2.Dispose()

    End Sub
    Private Sub DrawProtectionEvaluation(ByVal g As Graphics)
        ' Draws only in evaluation mode, with smaller text and a denser grid than the unlicensed
        ' watermark.
        If Not mIsEvaluation Then Exit Sub
        Dim R As New RectangleF(-115, -75, 230, 150)
        Dim R1 As New RectangleF(-115, -75, 230, 15)
        Dim R2 As New RectangleF(-115, -60, 230, 15)
        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
        Dim T1 As String = "Carte réalisée avec Cynorel"
        Dim T2 As String = "http://www.logiciel-cartes.example/"
        Dim F1 As New Font("Arial", 12, FontStyle.Bold)
        Dim F2 As New Font("Arial", 12, FontStyle.Bold)
        Dim B1 As New SolidBrush(Color.Black)
        Dim B2 As New SolidBrush(Color.Blue)
        Dim taille As SizeF
        Dim SF As New StringFormat()
        SF.LineAlignment = StringAlignment.Center
        SF.Alignment = StringAlignment.Center
        Dim Texte As String = T1 & vbCrLf & T2

        taille = g.MeasureString(Texte, F1)
        Dim j As Integer = 0
        Dim i As Integer = 0
        ' Tiles step 130 pixels across (230 - 100) and 180 down (150 + 30); the limits add 200 and
        ' 30 pixels of margin so rotated text also covers the edges.
        Do While (j - 1) * R.Width < mWidth + 200
            Do While (i - 1) * R.Height < mHeight + 30
                Dim Ct As Drawing2D.GraphicsState
                Ct = g.Save()
                g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
                g.TranslateTransform(100 + j * (R.Width - 100), -30 + i * (R.Height + 30))
                g.RotateTransform(-45)
                g.DrawString(T1, F1, B1, R1, SF)
                g.DrawString(T2, F2, B2, R2, SF)
                g.Restore(Ct)
                i += 1
            Loop
            i = 0
            j += 1
        Loop

        SF.Dispose()
        F1.Dispose()
        B1.Dispose()
        F2.Dispose()
        B2.Dispose()

    End Sub
#End Region
#Region "Dessiner dans un bmp"
    ''' <summary>
    ''' cadre une image pour n'éxporter que la carte
    ''' </summary>
    Public Function GetBitmapContour(ByVal Width As Integer, ByVal Height As Integer, ByVal IsCadredessinOnly As Boolean) As Bitmap Implements Divers.ICarte.GetBitmapContour
        ' Bounds is swapped for the target pixel rectangle while drawing and put back before
        ' returning, so the on-screen view keeps its bounds.
        Dim OldBounds As Parseur.GeoProjections.MyRectangleF = Bounds.Clone
        Bounds = New Parseur.GeoProjections.MyRectangleF(0, 0, Width, Height)

        ' on ne veut que la partie choisie par l'utilisateur (cas d'un contour définit et uniquement le fond coloré)
        Dim B As New Bitmap(Width, Height)
        B.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
        Dim g As Graphics = Graphics.FromImage(B)
        ' A transparent background keeps only the drawn map, as the contour-only export needs.
        g.Clear(Color.Transparent)
        Dim BO As Rectangle
        Dim NbImages As Integer = Divers.MyBMPCalques.GetNbImages(Width, Height)
        For im As Integer = 1 To NbImages
            BO = Divers.MyBMPCalques.GetBoundsImage(im, Width, Height)
            ' The export mode flag is global configuration, set for each tile's drawing and
            ' cleared after it.
            Déclarations.CONFIG.CARTE.ModeExport = True
            Dim OldMatrixDom As Drawing2D.GraphicsState = g.Save
            Dim Matrix As New Drawing2D.Matrix
            ' Rasters are scaled from the map's own size to the requested size; e.g. mWidth 1000
            ' drawn at Width 500 gives a scale of 0.5.
            Matrix.Scale(Width / mWidth, Height / mHeight, Drawing2D.MatrixOrder.Append)
            g.Transform = Matrix
            'dessin des rasters
            For i As Integer = 0 To mOpenRaster.mListe.Count - 1
                If mOpenRaster.mListe.Item(i).mIsActive Then mOpenRaster.mListe.Item(i).Draw(g, im)
            Next
            g.Restore(OldMatrixDom)

            OldMatrixDom = g.Save
            ' Vector items use the map transform for the requested rectangle rather than the
            ' raster scale.
            g.Transform = GetTransformMatrix(New Parseur.GeoProjections.MyRectangleF(0, 0, Width, Height))
            g.Transform.Translate(-BO.X, -BO.Y, Drawing2D.MatrixOrder.Append)

            'Dessin des vides des items
            Dim MC As MyCarte
            Dim j As Integer
            ' All interiors are drawn before any contour so no fill covers a neighbouring item's
            ' outline.
            For j = 0 To Count - 1
                MC = Me(j)
                MC.DrawInterieur(g, MC.GetPath)
            Next
            'Dessin des contours des items
            For j = 0 To Count - 1
                Me(j).DrawContour(g)
            Next
            g.Restore(OldMatrixDom)
            Déclarations.CONFIG.CARTE.ModeExport = False
        Next

        g.Dispose()
        Bounds = OldBounds
        Return B
    End Function

    Public Function GetBitmap(ByVal Width As Integer, ByVal Height As Integer) As Bitmap Implements Divers.ICarte.GetBitmap
        Dim Bout As New Bitmap(Width, Height, Imaging.PixelFormat.Format24bppRgb)
        Bout.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
        Dim g As Graphics = Graphics.FromImage(Bout)
        g.Clear(Color.White)
        Dim Ct As Drawing2D.GraphicsState = g.Save()
        Dim matrix As New Drawing2D.Matrix()
        ' Tiles are drawn in map coordinates and scaled to the output size; the transform is
        ' restored before the watermarks, which are therefore drawn in output pixels.
        matrix.Scale(Width / mWidth, Height / mHeight, Drawing2D.MatrixOrder.Append)
        g.Transform = matrix
        Dim NbImages As Integer = Divers.MyBMPCalques.GetNbImages(mWidth, mHeight)
        For i As Integer = 1 To NbImages
            ListeBMP.DrawGROS(g, i - 1, 0, 0)
        Next
        g.Restore(Ct)
        DrawProtectionEvaluation(g)
        'signature des images pour l'évaluation
        DrawProtectionSansLicence(g)
        'signature des images pour ceux n'ayant pas de licence
        g.Dispose()
        Return Bout
    End Function
    Public Function GetBitmap() As Bitmap Implements Divers.ICarte.GetBitmap
        ' Same as the sized overload at the map's native size, so no scaling transform is needed.
        Dim Bout As New Bitmap(mWidth, mHeight, Imaging.PixelFormat.Format24bppRgb)
        Bout.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
        Dim g As Graphics = Graphics.FromImage(Bout)
        g.Clear(Color.White)
        Dim NbImages As Integer = Divers.MyBMPCalques.GetNbImages(mWidth, mHeight)
        For i As Integer = 1 To NbImages
            ListeBMP.DrawGROS(g, i - 1, 0, 0)
        Next
        DrawProtectionEvaluation(g)
        DrawProtectionSansLicence(g)
        g.Dispose()
        Return Bout
    End Function

    Public Function GetBitmap(ByVal i As Integer, ByVal Width As Integer, ByVal Height As Integer) As Bitmap Implements Divers.ICarte.GetBitmap
        Dim w As Integer = Divers.MyBMPCalques.TailleDalleX
        Dim h As Integer = Divers.MyBMPCalques.TailleDalleY
        ' The shared tile size is set temporarily to the requested dimensions so that
        ' GetBoundsImage returns tile i at that size; other code reading these values meanwhile
        ' sees them.
        Divers.MyBMPCalques.TailleDalleX = Width
        Divers.MyBMPCalques.TailleDalleY = Height
        Dim BO As Rectangle = Divers.MyBMPCalques.GetBoundsImage(i, mWidth, mHeight)
        Dim Bout As New Bitmap(BO.Width, BO.Height, Imaging.PixelFormat.Format24bppRgb)
        Bout.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
        Dim g As Graphics = Graphics.FromImage(Bout)
        ' Shifting by the tile origin puts tile i at the bitmap's top-left, so the watermarks are
        ' positioned relative to the full map.
        g.TranslateTransform(-BO.X, -BO.Y)
        g.Clear(Color.White)
        ListeBMP.DrawGROS(g, i - 1, 0, 0)
        DrawProtectionEvaluation(g)
        DrawProtectionSansLicence(g)
        g.Dispose()
        ' The previous tile size is restored before returning so later tiling uses the original
        ' dimensions.
        Divers.MyBMPCalques.TailleDalleX = w
        Divers.MyBMPCalques.TailleDalleY = h
        Return Bout
    End Function

#End Region
End Class
End Namespace
