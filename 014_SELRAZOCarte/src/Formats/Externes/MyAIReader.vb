' Converts the layers of an Adobe Illustrator text file into MSH map files with .selrazo attribute
' tables, in two passes over the same file. MyAIReader scans the whole file once and records a
' MyAICouche for each layer tag: its name, object count, widest identifier, coordinate bounds,
' shape kind and the range of line numbers it spans. For each recorded layer it then builds a
' MyAItoMSH, which reopens the file, skips to that layer's first line and reads the objects again.
' Each object becomes a polygon, network or point in a MyCartes, and the layer is then saved. The
' two passes stay in step because both number lines by counting reads from the start of the file,
' so the range found by the first pass is valid for the second.
Imports System.Drawing
Imports System.IO
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Formats.MSH
Imports Selrazo.Config
Imports Selrazo.Data
Namespace Formats.Externes
Partial Public Class MyAIReader

    Public mName As String
    ''' <summary>
    ''' Output folder, handed unchanged to every MyAItoMSH as the place for its .msh and .selrazo
    ''' files.
    ''' </summary>
    Public mRep As String
    Public FSAI As FileStream
    Public FReadAI As StreamReader
    ''' <summary>
    ''' Filled by GetLayer in file order, and only with layers that hold at least one object header.
    ''' </summary>
    Public AICouches As New MyAICoucheArray

    Const BaliseLAYER As String = "%AI5_BEGINLAYER"
    Const BaliseOBJET As String = "%AI3_NOTE"
    Const BaliseENDOBJET As String = "S"
    Const BaliseENDOBJET2 As String = "S"
    Const BaliseENDLAYER As String = "%AI5_ENDLAYER"
    ''' <summary>
    ''' Counts GetLigne calls, including calls made after the end of the stream; IndexDeb and
    ''' IndexFin are values of this counter.
    ''' </summary>
    Private IndiceLecture As Integer = 0
    ''' <summary>
    ''' The scan must finish before any conversion starts, because each MyAItoMSH needs the line
    ''' range and shape found by GetInfoCouches. If PathAI is missing, the constructor returns with
    ''' no layers and no output.
    ''' </summary>
    Public Sub New(ByVal PathAI As String, ByVal RacineMSH As String)

        mRep = RacineMSH
        If Not System.IO.File.Exists(PathAI) Then Exit Sub
        'récup des infos des couches
        OpenReader(PathAI)
        GetInfoCouches()

        'création des MSH
        Dim i As Integer
        For i = 0 To AICouches.Count - 1
            Dim AItoMSH As New MyAItoMSH(PathAI, mRep, AICouches.Item(i))
        Next
    End Sub
    ''' <summary>
    ''' Latin-1 maps each byte to one character. The stream and reader stay open in the fields until
    ''' GetInfoCouches closes them.
    ''' </summary>
    Private Function OpenReader(ByVal Path As String)

        Dim FI As New FileInfo(Path)
        FSAI = New FileStream(Path, FileMode.Open, FileAccess.Read)
        FReadAI = New StreamReader(FSAI, System.Text.Encoding.GetEncoding("iso-8859-1"))
    End Function
    ''' <summary>
    ''' Needs a reader that is still open, since GetInfoCouches closes it when the scan ends.
    ''' </summary>
    Public Sub Ouvre()
        GetInfoCouches()
        FReadAI.Close()
        FSAI.Close()
    End Sub
    ''' <summary>
    ''' Reads line by line and hands control to GetLayer at each layer tag. GetLayer consumes lines
    ''' through the matching end tag, so the next read here is the line after that layer.
    ''' </summary>
    Public Sub GetInfoCouches()

        Dim NbLignesVide As Integer = 0
        Dim Ligne As String = GetLigne()
        While 1

            'get layer
            If Ligne.ToUpper.StartsWith(BaliseLAYER) Then GetLayer()
            Try
                Ligne = GetLigne()
                ' In VB string comparison Nothing equals "", so a blank line counts the same as a
                ' read past the end. Eleven such lines in a row end the scan.
                If Ligne = Nothing Then
                    Ligne = ""
                    NbLignesVide += 1

                Else
                    NbLignesVide = 0
                End If

                ' Matching is done on the uppercased line, so a final line such as "%%EOF" stops
                ' the scan even with leading text.
                If Ligne.ToUpper.EndsWith("%%EOF") Or NbLignesVide > 10 Then Exit While
            Catch ex As Exception
                Exit While
            End Try
        End While

        FReadAI.Close()
        FSAI.Close()
    End Sub
    ''' <summary>
    ''' Grows a bounding box point by point. X and Y give its lower corner, and Width and Height
    ''' give its extent. A box that never received a point stays all zero.
    ''' </summary>
    Private Class MyMINMAX
        Friend MinX, MaxX, MinY, MaxY As Double
        Friend IsInit As Boolean = False
        Friend ReadOnly Property X As Double
            Get
                X = MinX
            End Get
        End Property
        Friend ReadOnly Property Y As Double
            Get
                Y = MinY
            End Get
        End Property
        Friend ReadOnly Property Width As Double
            Get
                Width = MaxX - MinX
            End Get
        End Property
        Friend ReadOnly Property Height As Double
            Get
                Height = MaxY - MinY
            End Get
        End Property

        ''' <summary>
        ''' The first point sets both corners, and later points only widen the box. For example,
        ''' (2,5) then (7,1) give X=2, Y=1, Width=5, Height=4.
        ''' </summary>
        Friend Sub SetMinMax(ByVal x As Double, ByVal y As Double)
            If Not IsInit Then
                MinX = x
                MaxX = x
                MinY = y
                MaxY = y
                IsInit = True
            Else
                If x < MinX Then MinX = x
                If x > MaxX Then MaxX = x
                If y < MinY Then MinY = y
                If y > MaxY Then MaxY = y
            End If
        End Sub
        ''' <summary>
        ''' Merges another box into this one; a box that is Nothing or was never set changes
        ''' nothing.
        ''' </summary>
        Friend Sub SetMinMax(ByVal M As MyMINMAX)
            If M Is Nothing Then Exit Sub
            If Not M.IsInit Then Exit Sub
            If Not IsInit Then
                MinX = M.MinX
                MaxX = M.MaxX
                MinY = M.MinY
                MaxY = M.MaxY
                IsInit = True
            Else
                If M.MinX < MinX Then MinX = M.MinX
                If M.MaxX > MaxX Then MaxX = M.MaxX
                If M.MinY < MinY Then MinY = M.MinY
                If M.MaxY > MaxY Then MaxY = M.MaxY
            End If
        End Sub

    End Class
    ''' <summary>
    ''' Reads one layer, from the line after its begin tag to its end tag: the name of its "(Name)
    ''' Ln" line, the objects (one a "%AI3_Note:ID" header), the longest identifier, the bounds of
    ''' every "x y m|l|c" point and the line range the converter reads again. A layer whose first
    ''' object has a single point holds points, one whose first object is filled or closed
    ''' (f, F, b, B, s) holds polygons, any other holds networks.
    ''' </summary>
    Private Sub GetLayer()
        Dim C As New MyAICouche
        Dim MM As New MyMINMAX
        Dim NbPts As Integer = 0
        ' The counter already includes the begin-tag line, so skipping IndexDeb lines later lands
        ' on the line right after it.
        C.IndexDeb = IndiceLecture
        ' The fallback name numbers only the layers kept so far. With two layers already added,
        ' this one becomes "Calque3" unless a "(Name) Ln" line renames it.
        C.LayerName = "Calque" & (AICouches.Count + 1).ToString
        Dim Ligne As String = GetLigne()
        While Ligne IsNot Nothing AndAlso Not Ligne.ToUpper.StartsWith(BaliseENDLAYER)
            Dim L As String = Ligne.Trim
            ' The name is taken from between the first character and the last ")". For example,
            ' "(Roads) Ln" gives "Roads", which is then made valid as a file name because the
            ' converter uses it for the .msh and .selrazo names.
            If L.EndsWith(" Ln") And L.StartsWith("(") And L.LastIndexOf(")") > 1 Then
                C.LayerName = Config.Fonctions.GetValideNomFichier(L.Substring(1, L.LastIndexOf(")") - 1))
            ElseIf L.ToUpper.StartsWith(BaliseOBJET) Then
                C.NbObjets += 1
                NbPts = 0
                ' Keeps the longest text after the first colon. For example, "%AI3_Note:A12" gives
                ' 3. This becomes the width of the ID column in the converter's table.
                If L.Contains(":") Then C.LongueurID = Math.Max(C.LongueurID, L.Substring(L.IndexOf(":") + 1).Length)
            ElseIf C.NbObjets > 0 Then
                Dim ss() As String = L.Split(" "c)
                ' The operator is the last token, and x and y are the two before it. For a curve
                ' ("c") line this is its final point.
                If ss.Length >= 3 AndAlso (ss(ss.Length - 1) = "m" Or ss(ss.Length - 1) = "l" Or ss(ss.Length - 1) = "c") Then
                    Dim x, y As Double
                    ' Parsed with the invariant culture, so "10.5 20 l" gives x=10.5 and y=20 on
                    ' any machine.
                    If Double.TryParse(ss(ss.Length - 3), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, x) And Double.TryParse(ss(ss.Length - 2), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, y) Then
                        MM.SetMinMax(x, y)
                        NbPts += 1
                    End If
                ElseIf C.Shape = MyAICouche.ShapesEnum.Aucun And ss.Length = 1 And "fFbBsS".Contains(L) And L.Length = 1 Then
                    If NbPts = 1 Then
                        C.Shape = MyAICouche.ShapesEnum.Point
                    ElseIf L = "S" Then
                        C.Shape = MyAICouche.ShapesEnum.Reseau
                    Else
                        C.Shape = MyAICouche.ShapesEnum.Polygone
                    End If
                End If
            End If
            Ligne = GetLigne()
        End While
        ' Holds the counter after the end-tag line was read (or after a read past the end). The
        ' converter loops while its own counter is below this value.
        C.IndexFin = IndiceLecture
        C.Bounds = New RectangleF(CSng(MM.X), CSng(MM.Y), CSng(MM.Width), CSng(MM.Height))
        ' A layer without objects is dropped, although its lines were still counted.
        If C.NbObjets > 0 Then AICouches.Add(C)
    End Sub

    ''' <summary>
    ''' Returns Nothing at end of stream but still advances the counter, so line numbers stay
    ''' aligned with the converter's skip.
    ''' </summary>
    Public Function GetLigne() As String
        GetLigne = FReadAI.ReadLine
        IndiceLecture += 1
    End Function

    ''' <summary>
    ''' Compares the uppercased start of the line, so any line beginning with "S" or "s" counts as
    ''' an object end.
    ''' </summary>
    Public Function IsEndOBJET(ByVal St As String) As Boolean
        If St.ToUpper.StartsWith(BaliseENDOBJET) Then Return True
        If St.ToUpper.StartsWith(BaliseENDOBJET2) Then Return True
        Return False
    End Function


End Class
''' <summary>
''' Holds what the scan learns about one layer and what the converter needs from it. IndexDeb and
''' IndexFin stay -1 until GetLayer sets them, and LongueurID starts at 1 so the ID column is never
''' zero wide.
''' </summary>
Public Class MyAICouche
    Public NbObjets As Int32
    Public LayerName As String
    Public Bounds As RectangleF
    Public LongueurID As Int32 = 1
    Public IndexDeb As Int32 = -1
    Public IndexFin As Int32 = -1
    Public Shape As ShapesEnum = ShapesEnum.Aucun
    ''' <summary>
    ''' The numbers match MyAItoMSH.ShapesEnum Point, PLineMultiple and Region.
    ''' </summary>
    Public Enum ShapesEnum
        Aucun = 0
        Point = 1
        Reseau = 3
        Polygone = 5
    End Enum
End Class
''' <summary>
''' Typed access over ArrayList, used to hold the layers found by the scan.
''' </summary>
Public Class MyAICoucheArray
    Inherits ArrayList
    Default Public Property Item(ByVal Index As Integer) As MyAICouche
        Get
            ' Throws InvalidCastException if an item of another type was stored through the base
            ' ArrayList members.
            Item = CType(MyBase.Item(Index), MyAICouche)
        End Get
        Set(ByVal Value As MyAICouche)
            MyBase.Item(Index) = Value
        End Set
    End Property
    Overloads Sub Add(ByVal AICouche As MyAICouche)
        MyBase.Add(AICouche)
    End Sub

End Class
Partial Public Class MyAItoMSH
    Public Enum ShapesEnum
        Aucun = 0
        Point = 1
        PLine = 2
        PLineMultiple = 3
        Line = 4
        Region = 5
    End Enum
    Public Shape As ShapesEnum = ShapesEnum.Region
    Public mRep As String
    Public FSAI As FileStream
    Public FreadAI As StreamReader

    ''' <summary>
    ''' One table per layer, shared by the layer object that the first Set* call creates, so every
    ''' object's ID row goes into the same .selrazo file.
    ''' </summary>
    Public TabShapeSELRAZO As MyTable
    Public IDIndex As Integer = -1
    Public Index As Integer = 100


    Const BaliseOBJET As String = "%AI3_NOTE"
    Const BaliseENDOBJET As String = "S"
    Const BaliseENDLAYER As String = "%AI5_ENDLAYER"

    ''' <summary>
    ''' Holds the line read but not yet handled. The Set* methods return with it on the next object
    ''' or layer-end tag, or empty at the end of the file, so TraiteBytes must not read past it.
    ''' </summary>
    Private LigneEnCours As String = ""
    Private IndiceLecture As Integer = 0

    Public AICouche As MyAICouche
    Public Cs As MyCartes
    ''' <summary>
    ''' Counts converted objects. It gives each object's IndexPostionDansFichier and the fallback Id
    ''' when a header has no usable identifier.
    ''' </summary>
    Public NbObjets As Integer = 0

    Public Bounds As RectangleF
    Public CBounds As RectangleF
    Public Rapport, Translate As PointF

    Public IsNewCarte As Boolean = False
    Public Params As New ArrayList
    ''' <summary>
    ''' Converts exactly one layer. The reader is closed in Finally even if conversion throws, and
    ''' closing the StreamReader also closes FSAI.
    ''' </summary>
    Public Sub New(ByVal PathAI As String, ByVal RacineMSH As String, ByVal AICouche As MyAICouche)
        Me.AICouche = AICouche
        mRep = RacineMSH

        'OUVERTURE DU FICHIER
        OpenReader(PathAI)
        Try
            Ouvre()
        Finally
            FreadAI.Close()
        End Try
    End Sub
    Private Sub OpenReader(ByVal Path As String)

        Dim FI As New FileInfo(Path)
        FSAI = New FileStream(Path, FileMode.Open, FileAccess.Read)
        FreadAI = New StreamReader(FSAI, System.Text.Encoding.GetEncoding("iso-8859-1"))
    End Sub
    Public Sub Ouvre()

        'on se cale sur l'index début !
        Dim i As Integer
        ' Skips IndexDeb lines without going through GetLigne, so the next read is the first line
        ' inside the layer.
        For i = 0 To AICouche.IndexDeb - 1
            FreadAI.ReadLine()
        Next
        ' Sets the counter by hand so it carries the same value the scan had at this point, which
        ' keeps the IndexFin comparison valid.
        IndiceLecture = AICouche.IndexDeb
        TraiteBytes()
    End Sub
    ''' <summary>
    ''' Turns the end of the stream into "", so the StartsWith calls never get Nothing. The Set*
    ''' loops therefore pair "" with EndOfStream to detect the end.
    ''' </summary>
    Public Function GetLigne() As String
        GetLigne = FreadAI.ReadLine
        If GetLigne = Nothing Then GetLigne = ""
        IndiceLecture += 1
    End Function

    ''' <summary>
    ''' Sets up a map, a frame and the ID table, then walks the layer's lines, dispatching each
    ''' object header to the Set* method for the layer's shape. At the end it saves the one
    ''' collection that was filled.
    ''' </summary>
    Public Sub TraiteBytes()


        Bounds = AICouche.Bounds

        'création carte
        Cs = New MyCartes
        IsNewCarte = True
        IsNewCarte = False


        'setting cadre
        Dim C As New MyCarte
        ' The frame is a closed rectangle over the scanned layer bounds: five points that return
        ' to the first corner.
        C.Identifiant = "Cadre"
        C.mPts("0").AddPoint(Bounds.Left, Bounds.Top, False)
        C.mPts("0").AddPoint(Bounds.Right, Bounds.Top, False)
        C.mPts("0").AddPoint(Bounds.Right, Bounds.Bottom, False)
        C.mPts("0").AddPoint(Bounds.Left, Bounds.Bottom, False)
        C.mPts("0").AddPoint(Bounds.Left, Bounds.Top, True)
        C.SetReelBounds()
        Cs.Add(C, False)
        ' The frame is in Cs before SetOrigineBounds runs, and Cs.OrigineBounds is what each Save
        ' below receives.
        Cs.SetOrigineBounds()

        'creation des tablemig
        TabShapeSELRAZO = New MyTable
        ' The attribute table is written to "<mRep>\<LayerName>.selrazo", beside the .msh file.
        TabShapeSELRAZO.NouveauFichier = IO.Path.Combine(mRep, AICouche.LayerName & ".selrazo")

        Dim V As New MyVariables
        ' A character column whose width is the longest identifier found by the scan.
        V.Add("ID", MyVariable.TypeDeVariable.C, "", "", AICouche.LongueurID)
        TabShapeSELRAZO.InitTab(V)

        'DEBUT DE L'ANALYSE
        LigneEnCours = GetLigne()
        While IndiceLecture < AICouche.IndexFin
            ' Lets the Catch tell whether this pass read any line before it failed.
            Dim IndiceAvant As Integer = IndiceLecture
            Try
                If LigneEnCours.ToUpper.StartsWith(BaliseOBJET) Then
                    Dim ss() As String = (LigneEnCours.Split(CChar(":")))
                    Dim Id As String = NbObjets.ToString
                    ' A row is inserted only when the header has exactly one colon. Otherwise Id
                    ' is the object count so far, such as "0" for the first object, and no row is
                    ' added.
                    If ss.Length = 2 Then
                        Dim xx() As String = {ss(1)}
                        Id = ss(1)
                        TabShapeSELRAZO.InsertRow(xx)
                    End If
                    ' Each Set* reads on until the next header, the end tag or the end of the
                    ' file, and leaves that line in LigneEnCours, so this branch does no read of
                    ' its own.
                    Select Case AICouche.Shape
                        Case MyAICouche.ShapesEnum.Point
                            SetPoint(Id)
                        Case MyAICouche.ShapesEnum.Polygone
                            ' C'est une polygonn
                            SetPolygone(Id)
                        Case MyAICouche.ShapesEnum.Reseau
                            ' C'est un réseau
                            SetReseau(Id)

                    End Select

                Else
                    LigneEnCours = GetLigne()
                    ' Unlike the scan, which matches the end of a line, this needs the whole line
                    ' to be "%%EOF".
                    If LigneEnCours.ToUpper = "%%EOF" Then Exit While

                End If

            Catch ex As Exception
                ' An object that fails before any line was read is passed over, so the loop
                ' moves on.
                If IndiceLecture = IndiceAvant Then LigneEnCours = GetLigne()
            End Try
        End While


        'écriture des objets
        Dim MSH As New MyMIGtoMSH
        ' The layer entry exists only if some Set* call created it, so a layer with no converted
        ' object writes no .msh file.
        If AICouche.Shape = MyAICouche.ShapesEnum.Reseau Then
            If Cs.mListeCouches.CleExiste(AICouche.LayerName) Then
                Cs.mListeCouches.SetParentCarte(Cs)
                MSH.Save(IO.Path.Combine(mRep, AICouche.LayerName & ".msh"), Cs.Reseaux(AICouche.LayerName), Cs.Projection, Cs.OrigineBounds, False, False)
            End If
        End If
        If AICouche.Shape = MyAICouche.ShapesEnum.Polygone Then
            If Cs.mListeCouches.CleExiste(AICouche.LayerName) Then
                Cs.mListeCouches.SetParentCarte(Cs)
                MSH.Save(IO.Path.Combine(mRep, AICouche.LayerName & ".msh"), Cs.Polygones(AICouche.LayerName), Cs.Projection, Cs.OrigineBounds, False, False)
            End If
        End If
        If AICouche.Shape = MyAICouche.ShapesEnum.Point Then
            If Cs.mListeCouches.CleExiste(AICouche.LayerName) Then
                Cs.mListeCouches.SetParentCarte(Cs)
                ' Points are saved through the Save overload with one argument fewer.
                MSH.Save(IO.Path.Combine(mRep, AICouche.LayerName & ".msh"), Cs.Points(AICouche.LayerName), Cs.Projection, Cs.OrigineBounds, False)
            End If
        End If

        ' Cs is disposed once the file is written, so the collections it holds are only valid
        ' inside this method.
        Cs.Dispose()

    End Sub

    ''' <summary>
    ''' Collects the rings of one object. Each moveto starts a ring, and the rings are added to the
    ''' polygon as MyPoint entries whose mOp is the ring.
    ''' </summary>
    Public Sub SetPolygone(ByVal Id As String)

        'création couche dans cs
        If Not Cs.mListeCouches.CleExiste(AICouche.LayerName) Then
            Dim L As New MyPolygones
            L.TableSELRAZO = New MyTable
            L.TableSELRAZO = TabShapeSELRAZO
            L.Variables.AddImport(L.TableSELRAZO.VariablesAttributs)
            Cs.mListeCouches.Add(AICouche.LayerName, L)
        End If

        'création du polygone
        Dim Polygone As New MyPolygone
        Polygone.Identifiant = Id
        ' One-based position among the objects handled so far, including objects that were not
        ' added.
        Polygone.IndexPostionDansFichier = NbObjets + 1

        'récupération données
        Dim Obj As Integer = 0
        Dim Pt As Integer = 0
        LigneEnCours = GetLigne()
        Dim RG As New MyTriPointArray

        ' Stops on the next header, the end tag, or "" at the end of the stream. A blank line in
        ' the middle of the file does not stop it.
        While Not (LigneEnCours.ToUpper.StartsWith(BaliseOBJET) Or LigneEnCours.ToUpper.StartsWith(BaliseENDLAYER) Or (LigneEnCours = "" AndAlso FreadAI.EndOfStream))

            ' Uppercasing makes the lowercase "m" operator match. The previous ring is closed
            ' before the new one starts.
            If LigneEnCours.ToUpper.EndsWith(" M") Then

                ' On valide le Region complet construit précédemment
                If Pt >= 0 Then
                    ' A ring needs at least three points to be kept. Shorter rings are dropped
                    ' silently.
                    If RG.Count > 2 Then
                        Dim Pto As New MyPoint
                        Pto.mOp = RG
                        Pto.CalculCentre()
                        Polygone.mPts.Add(Pto)
                    End If
                End If

                ' Init : On Efface la region en cours de traitement
                Obj = 0
                Pt = Pt + 1
                RG = New MyTriPointArray
            End If

            ' A moveto line also adds its point, so it becomes the first point of the ring just
            ' started.
            If LigneEnCours.ToUpper.EndsWith(" M") Or LigneEnCours.ToUpper.EndsWith(" L") Then
                Dim ss() As String = (LigneEnCours.Split(CChar(" ")))
                ' Only "x y op" lines with exactly three tokens are read; curve lines are not read
                ' here, although the scan counted them in the bounds.
                If ss.Length = 3 Then
                    ' The current culture parses the value after dots become commas. For example,
                    ' "10.5" reads as 10.5 where the comma is the decimal separator.
                    ss(0) = ss(0).Replace(".", ",")
                    ss(1) = ss(1).Replace(".", ",")
                    If IsNumeric(ss(0)) And IsNumeric(ss(1)) Then
                        Dim x As Double = CDbl(ss(0))
                        Dim y As Double = CDbl(ss(1))
                        RG.AddSansBounds(New MyTriPoint(x, y))
                        Obj += 1
                    End If
                End If
            End If
            LigneEnCours = GetLigne()
        End While
        ' On enregistre la dernière valide region
        If Pt >= 0 Then
            If RG.Count > 2 Then
                Dim Pto As New MyPoint
                Pto.mOp = RG
                Pto.CalculCentre()
                Polygone.mPts.Add(Pto)
            End If
        End If

        ' On l'ajout à la cs
        If Polygone.mPts.Count > 0 Then
            Cs.mListeCouches.Item(AICouche.LayerName).AddMSH(Polygone, False, False)
        End If

        NbObjets += 1
    End Sub

    ''' <summary>
    ''' Builds one network from line parts. Each moveto starts a new part keyed "0", "1" and so on
    ''' in mPts.
    ''' </summary>
    Public Sub SetReseau(ByVal Id As String)
        'création couche dans cs
        If Not Cs.mListeCouches.CleExiste(AICouche.LayerName) Then
            Dim L As New MyReseaux
            L.TableSELRAZO = New MyTable
            L.TableSELRAZO = TabShapeSELRAZO
            L.Variables.AddImport(L.TableSELRAZO.VariablesAttributs)
            Cs.mListeCouches.Add(AICouche.LayerName, L)
        End If

        'création du Reseau
        Dim Reseau As New MyReseau
        Reseau.Identifiant = Id
        Reseau.IndexPostionDansFichier = NbObjets + 1

        'récupération données
        Dim Obj As Integer = 0
        ' Starting at -1 means points that come before the first moveto go to the part keyed "-1",
        ' which never gets CalculCentre.
        Dim Pt As Integer = -1
        LigneEnCours = GetLigne()
        Reseau.mPts(Pt.ToString).mOp = New MyTriPointArray
        While Not (LigneEnCours.ToUpper.StartsWith(BaliseOBJET) Or LigneEnCours.ToUpper.StartsWith(BaliseENDLAYER) Or (LigneEnCours = "" AndAlso FreadAI.EndOfStream))

            ' On repère les rupture de réseau
            If LigneEnCours.ToUpper.EndsWith(" M") Then

                ' On ferme le réseau précécement ouvert
                If Pt >= 0 Then
                    Reseau.mPts(Pt.ToString).CalculCentre()
                End If

                ' On prépare un nouveau réseau
                Obj = 0
                Pt = Pt + 1
                Reseau.mPts(Pt.ToString).mOp = New MyTriPointArray
            End If

            If LigneEnCours.ToUpper.EndsWith(" M") Or LigneEnCours.ToUpper.EndsWith(" L") Then
                Dim ss() As String = (LigneEnCours.Split(CChar(" ")))
                If ss.Length = 3 Then
                    ss(0) = ss(0).Replace(".", ",")
                    ss(1) = ss(1).Replace(".", ",")
                    If IsNumeric(ss(0)) And IsNumeric(ss(1)) Then
                        Dim x As Double = CDbl(ss(0))
                        Dim y As Double = CDbl(ss(1))
                        ' Obj is the point's index within its part and goes back to 0 at each
                        ' moveto.
                        Reseau.mPts(Pt.ToString).AddPointSansRedim(x, y, Obj, False)
                        Obj += 1
                    End If
                End If
            End If
            LigneEnCours = GetLigne()
        End While

        ' On ferme le réseau en cours de traitement
        If Pt >= 0 Then
            Reseau.mPts(Pt.ToString).CalculCentre()
        End If

        'ajout du réseau à la cs
        Cs.mListeCouches.Item(AICouche.LayerName).AddMSH(Reseau, False, False)

        NbObjets += 1
    End Sub

    ''' <summary>
    ''' Builds one point object from its moveto lines.
    ''' </summary>
    Public Sub SetPoint(ByVal Id As String)


        'création couche dans cs
        If Not Cs.mListeCouches.CleExiste(AICouche.LayerName) Then
            Dim L As New MyVilles
            L.TableSELRAZO = New MyTable
            L.TableSELRAZO = TabShapeSELRAZO
            L.Variables.AddImport(L.TableSELRAZO.VariablesAttributs)
            Cs.mListeCouches.Add(AICouche.LayerName, L)
        End If

        'création du Point
        Dim Ville As New MyVille
        Ville.Identifiant = Id
        Ville.IndexPostionDansFichier = NbObjets + 1

        'récupération données
        LigneEnCours = GetLigne()
        While Not (LigneEnCours.ToUpper.StartsWith(BaliseOBJET) Or LigneEnCours.ToUpper.StartsWith(BaliseENDLAYER) Or (LigneEnCours = "" AndAlso FreadAI.EndOfStream))
            ' Each moveto overwrites Coord, so the last one wins. For example, "1 2 m" then "3 4
            ' m" gives (3,4).
            If LigneEnCours.ToUpper.EndsWith(" M") Then
                Dim ss() As String = (LigneEnCours.Split(CChar(" ")))
                If ss.Length = 3 Then
                    ss(0) = ss(0).Replace(".", ",")
                    ss(1) = ss(1).Replace(".", ",")
                    If IsNumeric(ss(0)) And IsNumeric(ss(1)) Then
                        Dim x As Double = CDbl(ss(0))
                        Dim y As Double = CDbl(ss(1))
                        Ville.Coord = New MyTriPoint(x, y)
                    End If
                End If
            End If
            LigneEnCours = GetLigne()
        End While

        'ajout du point à la cs
        Cs.mListeCouches.Item(AICouche.LayerName).AddMSH(Ville, False, False)

        NbObjets += 1
    End Sub



End Class
End Namespace
