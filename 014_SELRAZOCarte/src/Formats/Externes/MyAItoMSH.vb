' Converts one layer of an Adobe Illustrator text file into an MSH file and a .selrazo table
' holding object IDs. The constructor opens the file as ISO-8859-1 and runs Ouvre, which skips to
' the layer's first line and calls TraiteBytes. TraiteBytes scans the layer line by line; each
' %AI3_NOTE line starts an object, read by SetPoint, SetPolygone or SetReseau according to the
' layer's shape. These handlers share LigneEnCours with the main loop: each one returns with it on
' the line that stopped it, so the loop tests that line next. The filled collection of the map Cs
' is then saved and Cs disposed.
Imports SELRAZO.Carte.Base                 'Pour les classes de cartes
Imports SELRAZO.Carte.Couches.Polygones    'Pour le handling des Polygones
Imports SELRAZO.Carte.Couches.Points       'Pour le handling des Villes
Imports SELRAZO.Carte.Couches.Reseaux      'Pour le handling des Réseaux
Imports SELRAZO.Carte.Formats.MSH          'Pour le handling des MSH
Imports SELRAZO.Data                       'Pour les manips de la TAble Selrazo
Imports SELRAZO.Geocodage                  'Pour le geocodage
Imports SELRAZO.Parseur                    'Pour le parseur de variables
Imports SELRAZO.Parseur.GeoProjections     'Pour les coordonnees
Imports SELRAZO.Utilities
Imports System.Drawing
Imports System.IO

Namespace Formats.Externes
Public Class MyAItoMSH
    Public Enum ShapesEnum
        Aucun
        Point
        PLine
        PLineMultiple
        Line
        Region
    End Enum
    Public Shape As ShapesEnum = ShapesEnum.Region
    Public mRep As String               'Répertoire de sauvegarde
    Public FSAI As FileStream           'Flux du fichier AI
    Public FreadAI As StreamReader      'Lecteur
    Public TabShapeSELRAZO As MyTable       'Table SELRAZO.Data
    Public IDIndex As Integer = -1      'Index de la colonne "ID"
    Public Index As Integer = 100       'Index pour la position dans le fichier du divisionBegin
    Public Cs As MyCartes               'Carte utilisée pour les MSH
    Public AICouche As MyAICouche
    Public NbObjets As Integer = 0      'Nombre d'objets
    Public Bounds As RectangleF         'Boundingbox du fichier MI
    Public CBounds As RectangleF        'Boundingbox à charger dans la nouvelle carte
    Public Rapport As PointF            'Ratio pour redresser la carte
    Public Translate As PointF
    Public IsNewCarte As Boolean = False           'Indique la création d'un nouveau QuadTree et que l'on doit donc réinitialiser les points MIN et MAX dans MyQuadTree.Setbounds

    Public Params As New ArrayList

#Region "Objets (shapes) et couches (layers)"
    ''' <summary>
    ''' A line starting with this text, in any case, opens a new object; an optional ID follows a
    ''' single colon.
    ''' </summary>
    Const BaliseOBJET As String = "%AI3_NOTE"
    Const BaliseENDOBJET As String = "S"
    ''' <summary>
    ''' Any object handler stops reading when it meets this line.
    ''' </summary>
    Const BaliseENDLAYER As String = "%AI5_ENDLAYER"
#End Region

    ''' <summary>
    ''' The line under examination; it is shared between TraiteBytes and the object handlers.
    ''' </summary>
    Private LigneEnCours As String = ""
    ''' <summary>
    ''' Counts the lines read so far, including those skipped by Ouvre, and is compared with the
    ''' layer's IndexFin.
    ''' </summary>
    Private IndiceLecture As Integer = 0
    ''' <summary>
    ''' The whole conversion runs here, and the Finally block closes the reader even when Ouvre
    ''' throws. An error in OpenReader is raised before the Try, so it reaches the caller directly.
    ''' </summary>
    Sub New(ByVal PathAI As String, ByVal RacineMSH As String, AICouche As MyAICouche)
        Me.AICouche = AICouche
        mRep = RacineMSH
        OpenReader(PathAI)
        Try
            Ouvre()
        Finally
            FreadAI.Close()
        End Try
    End Sub
    Private Sub OpenReader(ByVal Path As String)
        Dim inFI As New System.IO.FileInfo(Path)

        FSAI = New FileStream(Path, FileMode.Open, FileAccess.Read)
        FreadAI = New StreamReader(FSAI, System.Text.Encoding.GetEncoding("iso-8859-1"))
    End Sub
    ''' <summary>
    ''' Discards the first IndexDeb lines, so the next read returns the line at zero-based position
    ''' IndexDeb. IndiceLecture then equals the number of lines consumed.
    ''' </summary>
    Public Sub Ouvre()

        For i = 0 To AICouche.IndexDeb - 1
            FreadAI.ReadLine()
        Next
        IndiceLecture = AICouche.IndexDeb

        TraiteBytes()
    End Sub
    Public Function GetLigne() As String
        Dim mystring As String
        mystring = FreadAI.ReadLine
        ' With string comparison, Nothing also matches "", so an end-of-stream read becomes "".
        ' The counter below still grows at the end of the file, which lets the IndexFin test in
        ' TraiteBytes end the loop.
        If mystring = Nothing Then
            mystring = ""
        End If
        IndiceLecture += 1
        Return mystring
    End Function
    Public Sub TraiteBytes()
        Bounds = AICouche.Bounds
        Cs = New MyCartes()


        IsNewCarte = True
        IsNewCarte = False

        Dim myC As New MyCarte

        myC.ID = "Cadre"
        ' A closed five-point frame around the layer bounds, with its first corner repeated, is
        ' the map's only content when SetOrigineBounds runs. Cs.OrigineBounds is then passed to
        ' each Save below.
        myC.mPts("0").AddPoint(Bounds.Left, Bounds.Top, False)
        myC.mPts("0").AddPoint(Bounds.Right, Bounds.Top, False)
        myC.mPts("0").AddPoint(Bounds.Right, Bounds.Bottom, False)
        myC.mPts("0").AddPoint(Bounds.Left, Bounds.Bottom, False)
        myC.mPts("0").AddPoint(Bounds.Left, Bounds.Top, True)
        Cs.Add(myC, False)
        Cs.SetOrigineBounds()

        TabShapeSELRAZO = New MyTable()
        ' The attribute table is written as <mRep>\<LayerName>.selrazo, with a single text ID
        ' column of width LongueurID.
        TabShapeSELRAZO.NouveauFichier = mRep & "\" & AICouche.LayerName & ".selrazo"

        Dim Vars7 As New MyVariables
        Vars7.Add("ID", MyVariable.TypeDeVariable.C, "", "", AICouche.LongueurID)
        TabShapeSELRAZO.InitTab(Vars7)

        ' Primes LigneEnCours. Each pass of the loop either hands this line to an object handler
        ' or replaces it with the next line.
        LigneEnCours = GetLigne()

        'LECTURE DES LIGNES
        While IndiceLecture < AICouche.IndexFin
            Dim IndiceAvant As Integer = IndiceLecture
            Try
                If LigneEnCours.ToUpper.StartsWith(BaliseOBJET) Then
                    'Insert TabByte
                    Dim Char1() As Char = {":"}
                    Dim TabS() As String = LigneEnCours.Split(Char1)
                    ' For example, "%AI3_Note:12" splits into two parts, so the ID is "12" and a
                    ' row is added to the table. With no colon, or with two or more colons, the ID
                    ' is the object count as text and no row is added.
                    Dim IDObjet As String = NbObjets.ToString
                    If TabS.Length = 2 Then
                        Dim TabSnew(0) As String
                        TabSnew(0) = TabS(1)
                        IDObjet = TabS(1)
                        TabShapeSELRAZO.InsertRow(TabSnew)
                    End If
                    Select Case AICouche.Shape
                        Case MyAICouche.ShapesEnum.Point

                            Me.SetPoint(IDObjet)
                        Case MyAICouche.ShapesEnum.Polygone
                            Me.SetPolygone(IDObjet)
                        ' The Reseau, PLineMultiple and Line shapes are all read as networks. Any
                        ' other shape leaves LigneEnCours unchanged, so the same line is tested
                        ' again on the next pass.
                        Case MyAICouche.ShapesEnum.Reseau, MyAICouche.ShapesEnum.PLineMultiple, MyAICouche.ShapesEnum.Line
                            Me.SetReseau(IDObjet)
                    End Select
                Else
                    LigneEnCours = GetLigne()
                    ' A %%EOF line ends the scan even if IndexFin has not been reached.
                    If LigneEnCours.ToUpper = "%%EOF" Then
                        Exit While
                    End If
                    Continue While
                End If
                'FIN DE LA LECTURE DES OBJETS DE LA COUCHEs

            Catch ex As Exception
                System.Diagnostics.Trace.WriteLine(ex.ToString())
                ' If the failure happened before any line was consumed, the loop advances one line
                ' itself, so the same line is not retried forever.
                If IndiceLecture = IndiceAvant Then
                    LigneEnCours = GetLigne()
                End If
            End Try
        End While

        'Sauvegarde de la couche 
        Dim MyExportMSH As New MyMIGtoMSH
        'Sauve les Réseaux
        'Sauvegarde les Objets
        If (AICouche.Shape = MyAICouche.ShapesEnum.Reseau OrElse AICouche.Shape = MyAICouche.ShapesEnum.PLineMultiple OrElse AICouche.Shape = MyAICouche.ShapesEnum.Line) AndAlso Cs.mReseaux.CleExiste(AICouche.LayerName) Then
            Cs.mReseaux.SetParentCarte(Cs)

            MyExportMSH.Save(mRep & "\" & AICouche.LayerName & ".msh", Cs.mReseaux(AICouche.LayerName), Cs.mProjection, Cs.OrigineBounds, False, False)
        End If

        If AICouche.Shape = MyAICouche.ShapesEnum.Polygone AndAlso Cs.mPolygones.CleExiste(AICouche.LayerName) Then
            Cs.mPolygones.SetParentCarte(Cs)

            MyExportMSH.Save(mRep & "\" & AICouche.LayerName & ".msh", Cs.mPolygones(AICouche.LayerName), Cs.mProjection, Cs.OrigineBounds, False, False)
        End If

        If AICouche.Shape = MyAICouche.ShapesEnum.Point AndAlso Cs.mVilles.CleExiste(AICouche.LayerName) Then
            Cs.mVilles.SetParentCarte(Cs)

            MyExportMSH.Save(mRep & "\" & AICouche.LayerName & ".msh", Cs.mVilles(AICouche.LayerName), Cs.mProjection, Cs.OrigineBounds, False)
        End If

        Cs.Dispose()
    End Sub

    Public Sub SetPolygone(ByVal Id As String)
        ' The collection is created by the first object. It shares TabShapeSELRAZO, so its
        ' attributes come from the ID table.
        If Not Cs.mPolygones.CleExiste(AICouche.LayerName) Then
            Dim NewPolygones As New MyPolygones
            NewPolygones.TaSELRAZO = New MyTable
            NewPolygones.TaSELRAZO = Me.TabShapeSELRAZO

            NewPolygones.Vars.AddImport(NewPolygones.TaSELRAZO.VariablesAttributs)

            Cs.mPolygones.Add(AICouche.LayerName, NewPolygones)
        End If

        ' IndexPostionDansFichier is the object's 1-based position among the objects of this
        ' layer.
        Dim CurrentPolygone As New MyPolygone
        CurrentPolygone.ID = Id
        CurrentPolygone.IndexPostionDansFichier = NbObjets + 1
        Dim PointByLine As Integer = 0
        ' A contour is a run of points that begins at an "M" (moveto) line and continues through
        ' the "L" (lineto) lines after it. Because IndexContour starts at 0, every "M" line
        ' flushes the points collected so far.
        Dim IndexContour As Integer = 0


        LigneEnCours = GetLigne()


#Region "Traitement du curseur point"
        Dim CurrentPoint As MyPoint
        Dim CurrentDimClick As New MyTriPointArray
        Dim TabS() As String
        While Not (LigneEnCours.ToUpper.StartsWith(BaliseOBJET) Or LigneEnCours.ToUpper.StartsWith(BaliseENDLAYER) Or (LigneEnCours = "" AndAlso FreadAI.EndOfStream))

            'Crerr les POINTs si Nouvelle ligne
            If LigneEnCours.ToUpper.EndsWith(" M") Then
                If IndexContour >= 0 Then
                    ' A contour with two points or fewer is dropped and does not become a ring of
                    ' the polygon.
                    If CurrentDimClick.Count > 2 Then
                        CurrentPoint = New MyPoint
                        CurrentPoint.mOp = CurrentDimClick
                        CurrentPoint.CalculCentre()

                        CurrentPolygone.mPts.Add(CurrentPoint)
                    End If

                End If

                PointByLine = 0
                IndexContour += 1
                CurrentDimClick = New MyTriPointArray
            End If

            'Crerr les POINTs si Nouvelle ligne
            If LigneEnCours.ToUpper.EndsWith(" M") Or LigneEnCours.ToUpper.EndsWith(" L") Then
                Dim Chars() As Char = {" "}
                TabS = LigneEnCours.Split(Chars)


                ' A coordinate line must split into exactly three parts, as in "12.5 40 L", which
                ' gives {"12,5","40","L"}. A line with extra spaces is ignored.
                If TabS.Length = 3 Then
                    ' The decimal point is replaced with a comma before IsNumeric and CDbl, which
                    ' parse according to the current culture.
                    TabS(0) = TabS(0).Replace(".", ",")
                    TabS(1) = TabS(1).Replace(".", ",")

                    If IsNumeric(TabS(0)) And IsNumeric(TabS(1)) Then
                        Dim PX As Double = CDbl(TabS(0))
                        Dim PY As Double = CDbl(TabS(1))

                        CurrentDimClick.AddSansBounds(New MyTriPoint(PX, PY))

                        PointByLine += 1
                    End If
                End If
            End If

            LigneEnCours = GetLigne()
        End While

        ' Flushes the last contour, because no further "M" line follows it.
        If IndexContour >= 0 Then
            If CurrentDimClick.Count > 2 Then
                CurrentPoint = New MyPoint
                CurrentPoint.mOp = CurrentDimClick
                CurrentPoint.CalculCentre()

                CurrentPolygone.mPts.Add(CurrentPoint)
            End If

        End If
#End Region

        ' A polygon with no ring of three or more points is not stored. NbObjets is still
        ' incremented, so the positions of later objects still count it.
        If CurrentPolygone.mPts.Count > 0 Then
            Cs.mPolygones(AICouche.LayerName).AddMSH(CurrentPolygone, False, False)
        End If
        NbObjets += 1
    End Sub

    Public Sub SetReseau(ByVal Id As String)
        If Not Cs.mReseaux.CleExiste(AICouche.LayerName) Then
            Dim NewReseaux As New MyReseaux
            NewReseaux.TaSELRAZO = New MyTable
            NewReseaux.TaSELRAZO = Me.TabShapeSELRAZO
            NewReseaux.Vars.AddImport(NewReseaux.TaSELRAZO.VariablesAttributs)
            Cs.mReseaux.Add(AICouche.LayerName, NewReseaux)
        End If

        Dim CurrentReseau As New MyReseau

        CurrentReseau.ID = Id
        CurrentReseau.IndexPostionDansFichier = NbObjets + 1
        Dim PointByLine As Integer = 0
        ' IndexContour starts at -1, so the first "M" line creates part "0" and has no previous
        ' part to finish. An "L" point that comes before any "M" is added to part "-1".
        Dim IndexContour As Integer = -1
        LigneEnCours = GetLigne()

        CurrentReseau.mPts(IndexContour.ToString).mOp = New MyTriPointArray

#Region "Traitement du curseur point"
        While Not (LigneEnCours.ToUpper.StartsWith(BaliseOBJET) Or LigneEnCours.ToUpper.StartsWith(BaliseENDLAYER) Or (LigneEnCours = "" AndAlso FreadAI.EndOfStream))
            'AVec ces données on crée les POINTs
            If LigneEnCours.ToUpper.EndsWith(" M") Then
                'Crerr les POINTs si Nouvelle ligne
                If IndexContour >= 0 Then
                    'Calcul du centre de gravité
                    CurrentReseau.mPts(IndexContour.ToString).CalculCentre()
                End If

                PointByLine = 0

                IndexContour += 1
                CurrentReseau.mPts(IndexContour.ToString).mOp = New MyTriPointArray
            End If

            If LigneEnCours.ToUpper.EndsWith(" M") Or LigneEnCours.ToUpper.EndsWith(" L") Then
                Dim Chars() As Char = {" "}
                Dim TabS() As String
                TabS = LigneEnCours.Split(Chars)


                If TabS.Length = 3 Then
                    TabS(0) = TabS(0).Replace(".", ",")
                    TabS(1) = TabS(1).Replace(".", ",")

                    If IsNumeric(TabS(0)) And IsNumeric(TabS(1)) Then
                        Dim PX As Double = CDbl(TabS(0))
                        Dim PY As Double = CDbl(TabS(1))
                        ' PointByLine gives each point's position within its part and is reset at
                        ' each "M" line.
                        CurrentReseau.mPts(IndexContour.ToString).AddPointSansRedim(PX, PY, PointByLine, False)

                        PointByLine += 1
                    End If
                End If
            End If

            LigneEnCours = GetLigne()

        End While 'WHILE DES POINTs

        ' Computes the centre of the last part, which no later "M" line has finished.
        If IndexContour >= 0 Then
            'Calcul du centre de gravité
            CurrentReseau.mPts(IndexContour.ToString).CalculCentre()
        End If

#End Region
        ' The network is stored even if no coordinates were read.
        Cs.mReseaux(AICouche.LayerName).AddMSH(CurrentReseau, False, False)
        NbObjets += 1
    End Sub

    Public Sub SetPoint(ByVal Id As String)
        If Not Cs.mVilles.CleExiste(AICouche.LayerName) Then
            Dim NewVilles As New MyVilles
            NewVilles.TaSELRAZO = New MyTable
            NewVilles.TaSELRAZO = Me.TabShapeSELRAZO
            NewVilles.Vars.AddImport(NewVilles.TaSELRAZO.VariablesAttributs)

            Cs.mVilles.Add(AICouche.LayerName, NewVilles)
        End If

        Dim CurrentVille As New MyVille

        CurrentVille.ID = Id
        CurrentVille.IndexPostionDansFichier = NbObjets + 1

        LigneEnCours = GetLigne()

#Region "Traitement du curseur point"
        While Not (LigneEnCours.ToUpper.StartsWith(BaliseOBJET) Or LigneEnCours.ToUpper.StartsWith(BaliseENDLAYER) Or (LigneEnCours = "" AndAlso FreadAI.EndOfStream))
            ' Only "M" lines set the point, so when an object has several of them the last valid
            ' one gives its position. "L" lines are skipped.
            If LigneEnCours.ToUpper.EndsWith(" M") Then
                Dim Chars() As Char = {" "}
                Dim TabS() As String
                TabS = LigneEnCours.Split(Chars)


                If TabS.Length = 3 Then
                    TabS(0) = TabS(0).Replace(".", ",")
                    TabS(1) = TabS(1).Replace(".", ",")

                    If IsNumeric(TabS(0)) And IsNumeric(TabS(1)) Then
                        Dim PX As Double = CDbl(TabS(0))
                        Dim PY As Double = CDbl(TabS(1))
                        CurrentVille.Coord = New MyTriPoint(PX, PY)

                    End If
                End If
            End If

            LigneEnCours = GetLigne()

        End While 'WHILE DES POINTs
        ' The point is stored even if no valid coordinate line was found.
        Cs.mVilles(AICouche.LayerName).AddMSH(CurrentVille, False, False)


#End Region
        NbObjets += 1
    End Sub
End Class
End Namespace
