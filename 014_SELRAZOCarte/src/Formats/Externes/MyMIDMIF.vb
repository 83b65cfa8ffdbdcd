' Imports a pair of MIF/MID text files into the map objects. The MIF header gives the attribute
' columns, the MID file gives one attribute row per object, and the MIF data section gives the
' geometry. The constructor runs everything at once: GetFileInfo opens the MIF and, when a MID
' file sits beside it, GetMID reads the header up to the DATA line while GetColumns loads every
' MID row into a MyTable. Ouvre then runs TraiteBytes on the same MIF reader, so the header is
' consumed before the geometry is read. TraiteBytes reads one line at a time and hands each
' REGION, PLINE or POINT header to a reader that consumes that object's lines and returns the
' shape of the line it stopped on. The readers share the position of FReadMif, the object
' counters, the map Cs and the layer names chosen in TraiteBytes.
Imports Selrazo.Data
Imports Selrazo.Parseur

Namespace Formats.Externes
    ''' <summary>
    ''' Fonction de lecture du fichier MID/MIF
    ''' </summary>
    Public Partial Class MyMIDMIF
        ''' <summary>
        ''' Starts as Region, so the guard at the top of TraiteBytes cannot fire on a first run;
        ''' TraiteBytes then overwrites it with each shape it reads.
        ''' </summary>
        Public Shape As ShapesEnum = ShapesEnum.Region

        ''' <summary>
        ''' le nom du fichier sans extension
        ''' </summary>
        Public mName As String

        ''' <summary>
        ''' le répertoire contenant le fichier
        ''' </summary>
        Public mRep As String

        ''' <summary>
        ''' le délimiteur de champs pour le fichier MID
        ''' </summary>
        Public Delimiter As String = vbTab

        ''' <summary>
        ''' indique si le fichier MIF est accompagné d'un fichier MID (True)
        ''' </summary>
        Public IsMID As Boolean

        ''' <summary>
        ''' la table des données issues du fichier MID
        ''' </summary>
        Public TabMID As MyTable

        ''' <summary>
        ''' Le stram du fichier MIF
        ''' </summary>
        Public FSMif As IO.FileStream

        ''' <summary>
        ''' Le stram du fichier MID
        ''' </summary>
        Public FSMid As IO.FileStream

        ''' <summary>
        ''' Le lecteur de Flux du MIF
        ''' </summary>
        Public FReadMif As IO.StreamReader

        ''' <summary>
        ''' Le lecteur de Flux du MID
        ''' </summary>
        Public FReadMid As IO.StreamReader

        ''' <summary>
        ''' Running counts used to build identifiers: each reader uses its counter as a 0-based
        ''' Identifiant and, for layer objects, the counter plus one as the position in the file.
        ''' </summary>
        Public NbCartes As Integer = 0
        Public NbReseaux As Integer = 0
        Public NbPolys As Integer = 0
        ''' <summary>
        ''' Starts at 1, unlike the other counters, so the first point gets IndexPostionDansFichier
        ''' 2.
        ''' </summary>
        Public NbVilles As Integer = 1

        Public Bounds As GeoProjections.MyRectangleF
        ''' <summary>
        ''' Filled from Cs.Bounds when a map is already present in Cs.
        ''' </summary>
        Public CBounds As GeoProjections.MyRectangleF
        ' Les portions utiles à construire des éléments carges

        ''' <summary>
        ''' RApport destiné à repasser les coordonnées en métres
        ''' </summary>
        Public Rapport As PointF
        Public Translate As PointF
        ''' <summary>
        ''' Layer keys for points, networks and polygons; TraiteBytes derives them from the file
        ''' name so they do not clash with keys already in Cs.
        ''' </summary>
        Public GRPoints As String
        Public GRReseaux As String
        Public GRPolys As String
        ''' <summary>
        ''' True when TraiteBytes had to create its own map because Cs was Nothing; regions then
        ''' become MyCarte objects and the point and polyline readers return at once.
        ''' </summary>
        Public IsNewCarte As Boolean = False
        Public Cs As Base.MyCartes
        ''' <summary>
        ''' Output path without its extension; GetColumns appends .selrazo to it.
        ''' </summary>
        Public RacineMSH As String


        Public Sub New(ByVal PathMIF As String, ByVal PathMSH As String)
            ' PathMSH must contain a dot, otherwise LastIndexOf gives -1 and Substring throws;
            ' when the MIF file is missing nothing is opened and every field keeps its default.
            RacineMSH = PathMSH.Substring(0, PathMSH.LastIndexOf("."))
            If IO.File.Exists(PathMIF) Then
                GetFileInfo(PathMIF)
                Ouvre()
            End If
        End Sub
        ''' <summary>
        ''' Renvoie la représentation du MID sous la forme d'un table en mémoire
        ''' </summary>
        Private Function GetMID() As MyTable
            Dim St As String
            ' Reads header lines until DATA, which leaves the MIF reader on the first geometry
            ' line for TraiteBytes; the function result stays Nothing unless a COLUMNS line was
            ' found, and GetFileInfo relies on that to set IsMID.
            St = FReadMif.ReadLine
            While St <> Nothing
                'Lecture des paramètres
                If St.ToUpper.StartsWith("DELIMITER") Then SetDelimiter(St)
                If St.ToUpper.StartsWith("COLUMNS") Then
                    Dim s() As String = St.Split(" ")
                    If s.Length > 0 Then
                        ' The second token is the column count, so 'Columns 3' gives 3; the
                        ' conversion is implicit, so a non-numeric count throws.
                        Dim Nb As Integer = s(1)
                        ' GetColumns reads the column lines itself, so this loop resumes on the
                        ' line after the column list.
                        GetMID = GetColumns(GetMID, Nb)
                    End If
                End If
                If St.ToUpper.Trim = "DATA" Then
                    Exit While
                End If
                Try
                    St = FReadMif.ReadLine
                Catch ex As Exception
                    Exit While
                End Try
            End While


        End Function

        ''' <summary>
        ''' renvoie les colonnes issues du fichier mif sous forme d'une table.
        ''' </summary>
        Public Function GetColumns(ByVal Table As MyTable, ByVal Nb As Integer) As MyTable
            ' Reads Nb column declarations from the MIF, then the whole MID file into a new table,
            ' one row per line; if no declaration parses, the table passed in is returned
            ' unchanged.
            Dim V As New MyVariables
            Dim St As String
            Dim Var As MyVariable
            ' Every line read here counts toward Nb, even when GetVar rejects it.
            For i As Integer = 0 To Nb - 1
                St = FReadMif.ReadLine
                Var = GetVar(St)
                If Var IsNot Nothing Then
                    V.Add(Var)
                End If
            Next

            If V.Count > 0 Then
                Table = New MyTable
                Table.NouveauFichier = RacineMSH & ".selrazo"
                'Remplissage de la table
                Dim StM, T() As String
                StM = FReadMid.ReadLine
                While StM <> Nothing
                    ' Quotes are dropped before splitting, so a quoted text value that contains a
                    ' comma ends up as two fields.
                    StM = StM.Replace("""", "")
                    If StM <> Nothing Then
                        T = StM.Split(",")
                        ' Values are matched to columns by position: extra fields are ignored, and
                        ' because the same MyVariables is reused for every row, a missing field
                        ' keeps the value from the previous row.
                        For i As Integer = 0 To V.Count - 1
                            If i < T.Length Then
                                If V(i).mType = MyVariable.TypeDeVariable.C Then
                                    V(i).Valeur = T(i)
                                Else
                                    V(i).Valeur = T(i)
                                End If
                            End If
                        Next
                        Table.RempliTab(V, True)
                    End If
                    Try
                        StM = FReadMid.ReadLine
                    Catch ex As Exception
                        Exit While
                    End Try
                End While
                Table.RempliFin()
                Table.CloseTable()
                Table.Fichier = Table.Fichier
            End If
            Return Table
        End Function

        ''' <summary>
        ''' crée une table de variables à partir d'une variable en forme
        ''' INI 10
        ''' </summary>
        Public Function GetVar(ByVal St As String) As MyVariable
            'SI=10
            Dim S() As String = St.Trim.Split(" ")
            ' Example: 'Nom Char(30)' gives NOM, type C, width 30; 'Commentaire Text' has no
            ' parentheses, so the second Substring gets length -1, throws, and the width falls
            ' back to 64. A line with a single token returns Nothing.
            If S.Length > 1 Then
                Dim Nom As String = S(0).ToUpper
                Dim T As String = GetTypeVar(S(1))
                Dim V As New Parseur.MyVariable
                If T = "C" Then
                    Try
                        Dim i As String = S(1).Substring(S(1).IndexOf("(") + 1)
                        i = i.Substring(0, i.IndexOf(")"))
                        V.SetParams(Nom, "C", CInt(i))
                    Catch ex As Exception
                        V.SetParams(Nom, "C", 64)
                    End Try
                Else
                    V.SetParams(Nom, T)
                End If
                Return V
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' retourne le type de la varible Minimap parmi N C ou D
        ''' </summary>
        Public Function GetTypeVar(ByVal St As String) As String
            ' The checks run in order on the upper-cased type, so 'Integer' and 'SmallInt' give N,
            ' while any type not matched, such as Date, Logical or Decimal, falls through to C.
            If St.ToUpper.IndexOf("INT") >= 0 Then
                Return "N"
            ElseIf St.ToUpper.IndexOf("DOUBLE") >= 0 Then
                Return "N"
            ElseIf St.ToUpper.IndexOf("SINGLE") >= 0 Then
                Return "N"
            ElseIf St.ToUpper.IndexOf("CHAR") >= 0 Then
                Return "C"
            ElseIf St.ToUpper.IndexOf("TEXT") >= 0 Then
                Return "C"
            Else
                Return "C"
            End If
        End Function

        ''' <summary>
        ''' renseigne la variable delimiter
        ''' </summary>
        Public Sub SetDelimiter(ByVal St As String)
            ' Only the exact casing 'Delimiter' is removed; the quotes are stripped next, so a
            ' header line 'Delimiter ","' leaves the comma preceded by the space that followed the
            ' keyword.
            St = St.Replace("Delimiter", "")
            St = St.Replace("""", "")
            Delimiter = St
        End Sub

        Private Sub GetFileInfo(ByVal Path As String)
            Dim IFile As New IO.FileInfo(Path)
            ' mName keeps everything before the last dot, so 'zone.v2.mif' gives 'zone.v2'.
            mName = IFile.Name.Substring(0, IFile.Name.LastIndexOf("."))
            mRep = IFile.DirectoryName & IO.Path.DirectorySeparatorChar
            'Ouverture du fichier MIF
            FSMif = New IO.FileStream(mRep & mName & ".mif", IO.FileMode.Open, IO.FileAccess.Read)
            ' Both files are read as ISO-8859-1 text.
            FReadMif = New IO.StreamReader(FSMif, System.Text.Encoding.GetEncoding("iso-8859-1"))
            If IO.File.Exists(mRep & mName & ".mid") Then
                'Ouverture du fichier MID
                FSMid = New IO.FileStream(mRep & mName & ".mid", IO.FileMode.Open, IO.FileAccess.Read)
                FReadMid = New IO.StreamReader(FSMid, System.Text.Encoding.GetEncoding("iso-8859-1"))
                ' GetMID reads the MIF header through FReadMif, so the MIF reader ends up past the
                ' DATA line; without a MID file the header stays unread, and TraiteBytes passes
                ' over it because GetShape returns Aucun for those lines.
                TabMID = GetMID()
                If TabMID IsNot Nothing Then IsMID = True
                ' TabMID now holds the whole MID content, so its streams can be closed here, while
                ' the MIF stays open for Ouvre.
                FReadMid.Close()
                FSMid.Close()
            End If

        End Sub
        ''' <summary>
        ''' Lancement de la lecture des données carte 
        ''' </summary>
        Public Sub Ouvre()
            ' TraiteBytes reads from FReadMif, so it has to run before the MIF streams are closed.
            TraiteBytes()
            FReadMif.Close()
            FSMif.Close()
        End Sub

        ''' <summary>
        ''' traitement des autres coordonnées en fixant la variable BORNES 
        ''' </summary>
        Public Sub TraiteBytes()
            ' On efface d'abord le tableau et on établi un rapport pour traiter ensuite cette derniere
            If IsNewCarte And Shape <> ShapesEnum.Region Then
                Throw New System.InvalidCastException("Le fichier " & mRep & mName & ".shp n'est pas une fichier de polygones")
            End If
            ' With a map already in Cs, the layer keys are derived from the file name: if 'routes'
            ' exists, 'routes 0', then 'routes 1' and so on are tried until one is free. None of
            ' the three keys is added here, so all three can end up equal.
            If Cs IsNot Nothing Then
                CBounds = Cs.Bounds
                GRReseaux = mName
                Dim Grplus As String = GRReseaux
                Dim i As Integer = 0
                While Cs.mListeCouches.CleExiste(GRReseaux)
                    GRReseaux = Grplus & " " & i.ToString
                    i += 1
                End While
                GRPolys = mName
                Grplus = GRPolys
                i = 0
                While Cs.mListeCouches.CleExiste(GRPolys)
                    GRPolys = Grplus & " " & i.ToString
                    i += 1
                End While
                GRPoints = mName
                Grplus = GRPoints
                i = 0
                While Cs.mListeCouches.CleExiste(GRPoints)
                    GRPoints = Grplus & " " & i.ToString
                    i += 1
                End While
                IsNewCarte = False
            Else
                ' Without a map, a new one is created and regions are read as MyCarte objects
                ' through GetCarte.
                Cs = New Carte.Base.MyCartes
                IsNewCarte = True
            End If
            '*****************************************************************************************
            If TabMID IsNot Nothing Then TabMID.Fichier = TabMID.Fichier
            'Lecture de la ligne de coco
            Dim St As String
            ' This is the first geometry line when GetMID consumed the header, or the first header
            ' line otherwise.
            St = FReadMif.ReadLine
            Shape = GetShape(St)
            ' Each reader consumes its object's lines and returns the shape of the line it stopped
            ' on; when Aucun comes back, the next line is read below and classified.
            While True
                Select Case Shape
                    Case ShapesEnum.Point : Shape = GetPoint(St)
                    Case ShapesEnum.Region
                        If IsNewCarte Then
                            Shape = GetCarte(St)
                        Else
                            Shape = GetPolygone(St)
                        End If
                    Case ShapesEnum.PLine : Shape = GetPolyLine(St)
                End Select
                Select Case Shape
                    Case ShapesEnum.Aucun
                        ' The loop ends only here: at end of file ReadLine returns Nothing,
                        ' St.Trim in GetShape throws, and the Catch leaves the loop.
                        Try
                            St = FReadMif.ReadLine
                            Shape = GetShape(St)
                            If Shape <> ShapesEnum.Aucun Then
                                'Traitement de la forme
                            End If
                        Catch ex As Exception
                            Exit While
                        End Try
                End Select
            End While
            ' Lien de l'objet avec la carte si ca n'est pas une nouvelle carte
            If Not IsNewCarte Then
                If Shape = ShapesEnum.PLine AndAlso Cs.mListeCouches.CleExiste(GRReseaux) Then Cs.mListeCouches.SetParentCarte(Cs)
                If Shape = ShapesEnum.Region AndAlso Cs.mListeCouches.CleExiste(GRPolys) Then Cs.mListeCouches.SetParentCarte(Cs)
                If Shape = ShapesEnum.Point AndAlso Cs.mListeCouches.CleExiste(GRPoints) Then Cs.mListeCouches.SetParentCarte(Cs)
            End If


        End Sub

        ''' <summary>
        ''' retourne le type de forme lu dans la chaine St
        ''' </summary>
        Private Function GetShape(ByVal St As String) As ShapesEnum
            ' Only the start of the trimmed, upper-cased line counts, so style lines such as Pen
            ' or Brush and coordinate lines give Aucun.
            St = St.Trim.ToUpper
            If St.StartsWith("REGION") Then Return ShapesEnum.Region
            If St.StartsWith("PLINE") Then Return ShapesEnum.PLine
            If St.StartsWith("POINT") Then Return ShapesEnum.Point
            Return ShapesEnum.Aucun
        End Function

        ''' <summary>
        ''' Recois une chaine contenant le nbre de ligne et le premeir pointage 
        ''' </summary>
        Public Function GetCarte(ByVal St As String) As ShapesEnum
            ' The header gives the ring count, e.g. 'Region 2', and the next line gives the point
            ' count of the first ring; a non-numeric count returns Nothing, which is Aucun.
            Dim Nb As Integer = CInt(St.ToUpper.Replace("REGION", "").Trim)
            St = FReadMif.ReadLine
            If Not IsNumeric(St.Trim) Then Return Nothing
            Dim NbPts As Integer = CInt(St.Trim)

            'Creation d'un poly msh
            Dim P As New Carte.Base.MyCarte
            P.Identifiant = NbCartes.ToString
            If IsMID Then
                'Traitement des attributs
            End If
            Dim i As Integer = 0
            ' Each ring i is stored under key i.ToString and closed with CalculCentre. After a
            ' ring, the next line is either the point count of the next ring or, when non-numeric,
            ' the line after the object. Example: 'Region 2', '4', four coordinate lines, '3',
            ' three lines, 'Pen (1,2,0)' gives rings '0' and '1' and stops on the Pen line.
            While i < Nb
                For j As Integer = 0 To NbPts - 1
                    St = FReadMif.ReadLine
                    ' Runs of spaces are collapsed so that the split yields the X and Y tokens at
                    ' positions 0 and 1.
                    While (St.IndexOf("  ") > -1)
                        St = St.Replace("  ", " ")
                    End While
                    Dim S() As String = St.Split(" ")

                    ' CDbl follows the current culture; replacing the dot by a comma makes '12.5'
                    ' parse as 12.5 where the comma is the decimal separator.
                    Dim X As Double = CDbl(S(0).Replace(".", ","))
                    Dim Y As Double = CDbl(S(1).Replace(".", ","))

                    P.mPts(i.ToString).AddPoint(X, Y, False)
                Next
                P.mPts(i.ToString).CalculCentre()
                i += 1
                St = FReadMif.ReadLine
                ' fin de l'objet
                If Not IsNumeric(St.Trim) Then Exit While
                NbPts = CInt(St.Trim)
            End While

            'ajout reseau
            Cs.Add(P, False)
            ' incrémentation des cartes
            NbCartes += 1
            ' Récupération de la nouvelle forme
            Return GetShape(St)
        End Function

        ''' <summary>
        ''' Recois une chaine contenant un polygone 
        ''' </summary>
        Public Function GetPolygone(ByVal St As String) As ShapesEnum
            If IsNewCarte Then Return Nothing
            Dim Nb As Integer = CInt(St.ToUpper.Replace("REGION", "").Trim)
            St = FReadMif.ReadLine
            If Not IsNumeric(St.Trim) Then Return Nothing
            Dim NbPts As Integer = CInt(St.Trim)
            ' The polygon layer is created with the first region; when a MID table exists, the
            ' layer's attribute table points at the same file as TabMID and its variables are
            ' imported from it.
            If Not Cs.mListeCouches.CleExiste(GRPolys) Then
                Dim Poly As New Carte.Couches.MyPolygones
                If IsMID Then
                    Poly.TableSELRAZO = New MyTable
                    Poly.TableSELRAZO.Fichier = TabMID.Fichier
                    Poly.Variables.AddImport(Poly.TableSELRAZO.VariablesAttributs)
                End If
                Cs.mListeCouches.Add(GRPolys, Poly)
            End If
            Dim P As New Carte.Couches.MyPolygone
            P.Identifiant = NbPolys.ToString
            ' Identifiant is 0-based and the file position 1-based, so the third polygon gets '2'
            ' and 3.
            P.IndexPostionDansFichier = NbPolys + 1
            Dim i As Integer = 0
            While i < Nb
                For j As Integer = 0 To NbPts - 1
                    St = FReadMif.ReadLine
                    While (St.IndexOf("  ") > -1)
                        St = St.Replace("  ", " ")
                    End While
                    Dim S() As String = St.Split(" ")

                    Dim X As Double = CDbl(S(0).Replace(".", ","))
                    Dim Y As Double = CDbl(S(1).Replace(".", ","))

                    P.mPts(i.ToString).AddPoint(X, Y, False)
                Next
                P.mPts(i.ToString).CalculCentre()
                i += 1
                St = FReadMif.ReadLine
                ' fin de l'objet
                If Not IsNumeric(St.Trim) Then Exit While
                NbPts = CInt(St.Trim)
            End While

            ' The ring loop above matches the one in GetCarte; the finished polygon goes into the
            ' layer keyed GRPolys rather than directly onto the map.
            Cs.mListeCouches(GRPolys).AddMSH(P, False, False)
            ' incrémentation polygone
            NbPolys += 1
            ' Récupération de la nouvelle forme
            Return GetShape(St)
        End Function

        ''' <summary>
        ''' Recois une chaine contenant un réseau
        ''' </summary>
        Public Function GetPolyLine(ByVal St As String) As ShapesEnum
            If IsNewCarte Then Return Nothing
            ' The PLINE header carries the point count directly, e.g. 'Pline 4' followed by four
            ' coordinate lines, and all of those points are stored in the single ring '0'.
            Dim Nb As Integer = CInt(St.ToUpper.Replace("PLINE", "").Trim)
            If Not Cs.mListeCouches.CleExiste(GRReseaux) Then
                Dim Reseaux As New Carte.Couches.MyReseaux
                If IsMID Then
                    Reseaux.TableSELRAZO = New MyTable
                    Reseaux.TableSELRAZO.Fichier = TabMID.Fichier
                    Reseaux.Variables.AddImport(Reseaux.TableSELRAZO.VariablesAttributs)
                End If
                Cs.mListeCouches.Add(GRReseaux, Reseaux)
            End If
            Dim P As New Carte.Couches.MyReseau
            P.Identifiant = NbReseaux.ToString
            P.IndexPostionDansFichier = NbReseaux + 1
            For j As Integer = 0 To Nb - 1
                St = FReadMif.ReadLine
                While (St.IndexOf("  ") > -1)
                    St = St.Replace("  ", " ")
                End While
                Dim S() As String = St.Split(" ")

                Dim X As Double = CDbl(S(0).Replace(".", ","))
                Dim Y As Double = CDbl(S(1).Replace(".", ","))

                P.mPts("0").AddPoint(X, Y, False)
            Next
            ' The last line read is a coordinate line, so the GetShape call below gives Aucun and
            ' TraiteBytes reads the following header itself.
            P.mPts("0").CalculCentre()
            'ajout reseau
            Cs.mListeCouches(GRReseaux).Add(P)
            ' incrémentation réseaux
            NbReseaux += 1
            ' Récupération de la nouvelle forme
            Return GetShape(St)
        End Function

        ''' <summary>
        ''' Recois une chaine contenant une ville 
        ''' </summary>
        Public Function GetPoint(ByVal St As String) As ShapesEnum
            If IsNewCarte Then Return Nothing
            If Not Cs.mListeCouches.CleExiste(GRPoints) Then
                Dim Villes As New Carte.Couches.MyVilles
                If IsMID Then
                    Villes.TableSELRAZO = New MyTable
                    Villes.TableSELRAZO.Fichier = TabMID.Fichier
                    Villes.Variables.AddImport(Villes.TableSELRAZO.VariablesAttributs)
                End If
                Cs.mListeCouches.Add(GRPoints, Villes)
            End If

            ' A point takes a single line, 'Point x y', so the coordinates are taken from St
            ' itself once the keyword is removed.
            Dim D As String = St.ToUpper.Replace("POINT", "").Trim
            While (D.IndexOf("  ") > -1)
                D = D.Replace("  ", " ")
            End While

            Dim S() As String = D.Split(" ")
            Dim V As New Carte.Couches.MyVille
            ' Identifiant is the layer's count before the add, while the file position comes from
            ' NbVilles.
            V.Identifiant = Cs.mListeCouches(GRPoints).Count.ToString
            V.IndexPostionDansFichier = NbVilles + 1
            Dim X As Double = CDbl(S(0).Replace(".", ","))
            Dim Y As Double = CDbl(S(1).Replace(".", ","))

            V.Coord = New GeoProjections.MyTriPoint(X, Y)
            Cs.mListeCouches(GRPoints).Add(V)
            ' incrémentation villes
            NbVilles += 1
            ' Récupération de la nouvelle forme
            Return GetShape(St)
        End Function

        ''' <summary>
        ''' Aucun is 0, which is also the value the readers return through Return Nothing.
        ''' </summary>
        Public Enum ShapesEnum
            Aucun = 0
            Point = 1
            PLine = 3
            Region = 5
        End Enum
    End Class
End Namespace
