' Converts an E00 text export into an MSH map file and a .selrazo attribute table. The constructor
' calls loadE00File, which splits the file into Lignes, finds the first ARC, LAB or PAL section
' and its precision, and turns each record into a Polygon of fPoint vertices with a bounding box.
' StockPolygones then calls GetAttributeTable, builds a layer of the matching kind from the
' polygons, fills or creates the table, and saves the MSH. The Shape and Precision fields are set
' once during loading and steer every later parse, so loadE00File must run before StockPolygones.
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches
Imports System.Math
Imports Selrazo.Data
Imports Selrazo.Parseur
Imports Selrazo.Parseur.MyVariable
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Formats.MSH

Namespace Formats.Externes
    ''' <summary>
    ''' Holds the parsed lines, the chosen section kind and precision, and the records read from
    ''' them; all work happens inside the constructor, which throws on a missing or unrecognised
    ''' file.
    ''' </summary>
    Public Class MyE00TOMSH
        ''' <summary>
        ''' Describes one attribute column from the lines after an IFO table header: its name token,
        ''' its TypeDeVariable, its fixed width in characters and the text value most recently cut
        ''' for it.
        ''' </summary>
        Public Class VarInfo
            Public Params As ArrayList
            Public mType As TypeDeVariable = TypeDeVariable.Numeric
            Public Longueur As Integer = 0
            Public Precision As PrecisionEnum = PrecisionEnum.Simples
            Public IsDouble As Boolean = False
            Public Valeur As String = ""

            ''' <summary>
            ''' Precision is set before parsing because Parse and SetTypeLength are called here and
            ''' fill Params, mType, Longueur and IsDouble from the single definition line.
            ''' </summary>
            Sub New(ByVal St As String, ByVal Precision As PrecisionEnum)
                Me.Precision = Precision
                Params = New ArrayList
                Parse(St)
                SetTypeLength()
            End Sub

            Sub Parse(ByVal St As String)
                Dim St2 As String
                Dim S() As String
                Dim NSt As String

                ' Runs of spaces are collapsed to one before splitting, so "  A   B  " gives the
                ' tokens "A" and "B"; tabs are not treated as separators, and an empty line gives
                ' one empty token.
                NSt = St.Trim
                Do While NSt.LastIndexOf("  ") > -1
                    NSt = NSt.Replace("  ", " ")
                Loop
                St2 = NSt
                S = St2.Split(CChar(" "))
                For i As Integer = 0 To S.Length - 1
                    Params.Add(S(i))
                Next
            End Sub

            ''' <summary>
            ''' The second token gives the width and a later token gives the type code, each taken
            ''' before its first "-". With 8 tokens the code is token 4; with 9 tokens it is token 5
            ''' and IsDouble is set.
            ''' </summary>
            Public Sub SetTypeLength()
                Dim St1 As String
                Dim St2 As String

                St1 = GetValueParam(CStr(Params(1)))
                ' Any other token count leaves St2 unset, so no case below matches and the
                ' defaults stay: Numeric, width 0, IsDouble unchanged.
                If Params.Count = 8 Then
                    St2 = GetValueParam(CStr(Params(4)))
                    Me.IsDouble = False
                ElseIf Params.Count = 9 Then
                    St2 = GetValueParam(CStr(Params(5)))
                    Me.IsDouble = True
                End If
                ' Only codes "20", "30", "50" and "60" change the column; "20" maps to
                ' TypeDeVariable.C, and "50" always gets width 11 whatever the second token says.
                Select Case St2
                    Case "20"
                        Me.mType = MyVariable.TypeDeVariable.C
                        Longueur = CInt(St1)
                    Case "30"
                        Me.mType = MyVariable.TypeDeVariable.Numeric
                        Me.Longueur = CInt(St1)
                    Case "50"
                        Me.mType = MyVariable.TypeDeVariable.Numeric
                        Me.Longueur = 11
                    Case "60"
                        Me.IsDouble = True
                        Me.mType = MyVariable.TypeDeVariable.Numeric
                        ' For code "60" a width token of "4" gives 14 characters; otherwise the
                        ' fourth token plus 6 is used, so a fourth token of "12-1" gives 18.
                        If St1 = "4" Then
                            Me.Longueur = 14
                        Else
                            Dim v As String = GetValueParam(CStr(Params(3)))
                            Me.Longueur = CInt(Int(v) + 6)
                        End If
                End Select
            End Sub

            ''' <summary>
            ''' Returns the text before the first "-", so "4-1" gives "4" and a token with no "-"
            ''' comes back whole.
            ''' </summary>
            Private Function GetValueParam(ByVal St As String) As String
                Dim S() As String
                Dim S2 As String

                S2 = St
                S = S2.Split(CChar("-"))
                GetValueParam = S(0)
            End Function

            ''' <summary>
            ''' Replaces "#" and "-" in the name token with "_", so "AREA-ID#" becomes "AREA_ID_";
            ''' GetAttributeTable still passes the result through GetValideVarName.
            ''' </summary>
            Public Function GetNameVar() As String
                Dim St As String

                St = CStr(Params(0))
                St = St.Replace("#", "_")
                St = St.Replace("-", "_")
                Return St
            End Function
        End Class

        ''' <summary>
        ''' Reads an IFO table header and its column definitions, then cuts fixed-width observation
        ''' records into per-column values. The third header token is the column count and the last
        ''' token is the observation count.
        ''' </summary>
        Public Class TableInfo
            Public Params As ArrayList
            Public Vars As ArrayList

            ''' <summary>
            ''' The header is at IDeb and the column definition lines follow it directly, one per
            ''' column.
            ''' </summary>
            Sub New(ByVal Lignes() As String, ByVal IDeb As Integer, ByVal Precision As PrecisionEnum)
                Params = New ArrayList
                Vars = New ArrayList

                Parse(Lignes(IDeb))
                SetVarsInfo(Lignes, IDeb + 1, Precision)
            End Sub

            Sub Parse(ByVal St As String)
                Dim St2 As String
                Dim S() As String
                Dim NSt As String

                NSt = St.Trim
                Do While NSt.LastIndexOf("  ") > -1
                    NSt = NSt.Replace("  ", " ")
                Loop
                St2 = NSt
                S = St2.Split(CChar(" "))
                For i As Integer = 0 To S.Length - 1
                    Params.Add(S(i))
                Next
            End Sub

            Sub SetVarsInfo(ByVal Lignes() As String, ByVal IDeb As Integer, ByVal Precision As PrecisionEnum)
                Dim Var As VarInfo

                ' Reads exactly GetNbVars lines after the header; a non-numeric count gives 0
                ' columns and no lines are read.
                For i As Integer = IDeb To IDeb + GetNbVars() - 1
                    Var = New VarInfo(Lignes(i), Precision)
                    Vars.Add(Var)
                Next
            End Sub

            ''' <summary>
            ''' Int truncates a decimal token, and a non-numeric third token yields 0.
            ''' </summary>
            Function GetNbVars() As Integer
                If IsNumeric(Params(2)) Then
                    Return CInt(Int(Params(2)))
                Else
                    Return 0
                End If
            End Function

            ''' <summary>
            ''' Uses the last header token, whatever the token count; a non-numeric value gives 0
            ''' observations.
            ''' </summary>
            Function GetNbObs() As Integer
                If IsNumeric(Params(Params.Count - 1)) Then
                    Return CInt(Int(Params(Params.Count - 1)))
                Else
                    Return 0
                End If
            End Function

            ''' <summary>
            ''' The sum of all column widths is the length of one full record; GetAttributeTable
            ''' cuts each assembled record to this length.
            ''' </summary>
            Function GetLongueurLigne() As Integer
                Dim V As VarInfo
                Dim Len As Integer = 0

                For i As Integer = 0 To Vars.Count - 1
                    V = CType(Vars(i), VarInfo)
                    Len += V.Longueur
                Next
                Return Len
            End Function

            ''' <summary>
            ''' Finds the smallest number of 80-character lines that holds one record, never fewer
            ''' than 1. For example, widths summing to 100 need 2 lines, 80 needs 1, and 0 still
            ''' gives 1.
            ''' </summary>
            Function GetNbLignesParObs() As Integer
                Dim Len As Integer
                Dim NbLig As Integer

                Len = GetLongueurLigne()
                NbLig = 1
                Do While (NbLig * 80) < Len
                    NbLig += 1
                Loop
                Return NbLig
            End Function

            ''' <summary>
            ''' Slices St left to right by each column's width in Vars order and trims the result,
            ''' so St must be at least GetLongueurLigne characters long.
            ''' </summary>
            Sub SetValeurs(ByVal St As String)
                Dim Pos As Integer = 0
                Dim V As VarInfo

                For i As Integer = 0 To Vars.Count - 1
                    V = CType(Vars(i), VarInfo)
                    V.Valeur = St.Substring(Pos, V.Longueur).Trim
                    Pos += V.Longueur
                Next
            End Sub

            Public Function GetValeurVar(ByVal Index As Integer) As String
                Dim V As VarInfo

                V = CType(Vars.Item(Index), VarInfo)
                ' Numeric double columns are parsed after swapping "." for ",", then printed back
                ' with ToString in the current culture. Other columns keep their trimmed raw text.
                If IsTypeNumeric(V.mType) And V.IsDouble Then
                    Return (Double.Parse(V.Valeur.Replace(".", ","))).ToString
                Else
                    Return V.Valeur
                End If
            End Function

        End Class

        ''' <summary>
        ''' Splits a record header line into whitespace tokens. The last token is read as the point
        ''' count and a first token of -1 ends the section.
        ''' </summary>
        Public Class LigneInfo
            Public Params As ArrayList

            Sub New(ByVal St As String)
                Params = New ArrayList
                Parse(St)
            End Sub

            Sub Parse(ByVal St As String)
                Dim St2 As String
                Dim S() As String
                Dim NSt As String

                NSt = St.Trim
                Do While NSt.LastIndexOf("  ") > -1
                    NSt = NSt.Replace("  ", " ")
                Loop
                St2 = NSt
                S = St2.Split(CChar(" "))
                For i As Integer = 0 To S.Length - 1
                    Params.Add(S(i))
                Next
            End Sub

            Function GetLastParam() As String
                Return CStr(Params.Item(Params.Count - 1))
            End Function

            ''' <summary>
            ''' CInt on the last token; if that token is not numeric, the record is treated as
            ''' having no points.
            ''' </summary>
            Public Function GetNbPoints() As Integer
                If IsNumeric(Params(Params.Count - 1)) Then
                    Return CInt(Params(Params.Count - 1))
                Else
                    Return 0
                End If
            End Function

            ''' <summary>
            ''' An index past the token list or a non-numeric token both give 0, so an empty header
            ''' line reads as 0 and not -1.
            ''' </summary>
            Public Function GetParam(ByVal Index As Integer) As Integer
                If Index < Params.Count Then
                    If IsNumeric(Params.Item(Index)) Then
                        Return CInt(Params.Item(Index))
                    Else
                        Return 0
                    End If
                Else
                    Return 0
                End If
            End Function

            ''' <summary>
            ''' This is the only loop exit in loadE00File; a section without a -1 header makes the
            ''' reading run past the end of Lignes.
            ''' </summary>
            Public Function IsEndShape() As Boolean
                If GetParam(0) = -1 Then Return True
                Return False
            End Function

        End Class

        Public Class fPoint
            Public x As Double
            Public y As Double

            Sub New(ByVal x As Double, ByVal y As Double)
                Me.x = x
                Me.y = y
            End Sub
        End Class

        ''' <summary>
        ''' Stores one record's vertices with a running bounding box. The bounds start at the Int32
        ''' extremes in GetNewPolygon, so any record with no parsed point keeps those extremes.
        ''' </summary>
        Public Class Polygon
            Public max_x As Double
            Public min_x As Double
            Public max_y As Double
            Public min_y As Double
            Public vertices As New ArrayList
            Public LInfo As LigneInfo
        End Class

        ''' <summary>
        ''' Aucun means no section was found; loadE00File returns False in that case.
        ''' </summary>
        Enum ShapesEnum
            Aucun
            LAB
            ARC
            PAL
        End Enum

        Enum PrecisionEnum
            Simples
            Doubles
        End Enum

        ''' <summary>
        ''' Both fields are set by SetTypeShapeAndPrecision and read by the point parsers, the line
        ''' counters, GetIFOIndex and StockPolygones.
        ''' </summary>
        Dim Precision As PrecisionEnum = PrecisionEnum.Simples
        Dim Shape As ShapesEnum = ShapesEnum.Aucun

        ''' <summary>
        ''' Holds Polygon records in file order; their position plus one becomes each map object's
        ''' identifier in StockPolygones.
        ''' </summary>
        Public polygons As New ArrayList

        ''' <summary>
        ''' The MSH path without its last extension; it names both the saved MSH and the ".selrazo"
        ''' table.
        ''' </summary>
        Public RacineMSH As String
        Public TableSELRAZO As MyTable
        Public e00content As String 'Contenu du fichier ensemble
        Public Lignes() As String 'Ligne par ligne


        Sub New(ByVal FichierE00 As String, ByVal FichierMSH As String)
            If System.IO.File.Exists(FichierE00) Then
                ' On success, the MSH path is cut at its last dot (for example "out\map.msh" gives
                ' "out\map") before StockPolygones runs; the path must contain a dot for that
                ' Substring call to work.
                If loadE00File(FichierE00) Then
                    'Construire la table SELRAZO et MSH
                    RacineMSH = FichierMSH.Substring(0, FichierMSH.LastIndexOf("."))
                    StockPolygones()
                Else
                    Throw New Exception("ERREUR:" + vbTab + "Le fichier " + FichierE00 + " n'est pas un fichier E00 valide.")
                End If
            Else
                Throw New Exception("ERREUR:" + vbTab + "Le fichier " + FichierE00 + " n'existe pas.")
            End If
        End Sub

        ''' <summary>
        ''' Lecture d'un fichier Entry00 de Esri
        ''' </summary>
        Public Function loadE00File(ByVal filename As String) As Boolean
            Dim FStream As System.IO.FileStream
            Dim Fr As System.IO.StreamReader
            Dim Curpos As Integer 'Position de lecture de ligne par lignes
            Dim LInfo As MyE00TOMSH.LigneInfo
            Dim CurPoly As Polygon 'Polygone en cours de construction
            Dim MaxPtInc As Integer
            Dim l As Integer


            ' Clears records from any earlier call so that polygons reflects only this file.
            polygons.Clear()

            ' Any error while opening or reading the file is rethrown as an InvalidCastException
            ' with a fixed message.
            Try
                FStream = New System.IO.FileStream(filename, IO.FileMode.Open, IO.FileAccess.Read)
                Fr = New System.IO.StreamReader(FStream)

                'Lire les données dans
                e00content = Fr.ReadToEnd
                'Fermer les fichiers
                Fr.Close()
                FStream.Close()
            Catch
                Throw New InvalidCastException("Impossible d'ouvrir le fichier E00!")
            End Try
            ' Splitting on LF and then removing CR lets both CRLF and LF files yield the same
            ' lines.
            Lignes = e00content.Split(CChar(vbLf))

            'Nettoyage des lignes se terminant par lf sans cr
            For j As Integer = 0 To Lignes.Length - 1
                Lignes(j) = Lignes(j).Replace(vbCr, "")
                Lignes(j) = Lignes(j).Replace(vbLf, "")
            Next

            'Si c'est un .E00 standart on vas l'interprété avec MyE00TOMSH
            Curpos = SetTypeShapeAndPrecision()
            ' SetTypeShapeAndPrecision leaves Shape at Aucun when no line starts with ARC, LAB or
            ' PAL, and the constructor then reports the file as invalid.
            If Shape = ShapesEnum.Aucun Then Return False
            ' The section line itself only carries the precision; the first record header is on
            ' the next line.
            Curpos += 1 'Va au debut de la ligne ARC
            LInfo = New MyE00TOMSH.LigneInfo(Lignes(Curpos))
            ' Each pass consumes one record and leaves LInfo on the following header, so the loop
            ' stops at the first header whose first token is -1.
            Do While Not LInfo.IsEndShape
                'Creation d'un nouveau polygone
                CurPoly = GetNewPolygon(LInfo)
                Select Case Shape
                    Case ShapesEnum.ARC, ShapesEnum.PAL
                        'Calcul du nombre de lignes à parcourir
                        MaxPtInc = GetNbLignesPolygone(CurPoly)
                        ' MaxPtInc is the number of coordinate lines after the header, from
                        ' GetNbLignesPolygone; each line adds one or two vertices through
                        ' SetPolygonValues.
                        For l = 1 To MaxPtInc
                            Curpos += 1
                            SetPolygonValues(CurPoly, Lignes(Curpos))
                        Next
                        CurPoly.vertices.TrimToSize()
                        polygons.Add(CurPoly)
                        ' After the last coordinate line, the next line is the next record header.
                        Curpos += 1 'Acces aux points de la ligne suivante.
                        LInfo = New MyE00TOMSH.LigneInfo(Lignes(Curpos))

                    ' A label's point sits on its own header line, from column 20. The lines after
                    ' it are skipped to reach the next header.
                    Case ShapesEnum.LAB
                        'Un seul coordonnné pour les labels
                        SetPointValues(CurPoly, Lignes(Curpos))
                        CurPoly.vertices.TrimToSize()
                        polygons.Add(CurPoly)
                        'Incrementer quand meme Curpos pour avoir la prochaine ligne de shapes
                        If Me.Precision = PrecisionEnum.Doubles Then
                            ' Double precision skips one more line than single precision to reach
                            ' the next label header.
                            Curpos += 3
                        Else
                            Curpos += 2
                        End If
                        LInfo = New MyE00TOMSH.LigneInfo(Lignes(Curpos))
                End Select
            Loop
            polygons.TrimToSize()
            Return True
        End Function

        ''' <summary>
        ''' The bounds start at the opposite extremes, so the first parsed point sets all four
        ''' values. LInfo is kept so that GetNbLignesPolygone can read the point count.
        ''' </summary>
        Private Function GetNewPolygon(ByVal LInfo As LigneInfo) As Polygon
            Dim P As New Polygon
            P.LInfo = LInfo
            P.max_x = Int32.MinValue
            P.min_x = Int32.MaxValue
            P.max_y = Int32.MinValue
            P.min_y = Int32.MaxValue
            'Creer les nouveau polygone
            Return P
        End Function

        ''' <summary>
        ''' Single precision packs two points per line, so the count is halved and rounded up: 5
        ''' points need Int(2.5) = 2 lines plus 1 for the odd point, giving 3. Double precision uses
        ''' one line per point.
        ''' </summary>
        Private Function GetNbLignesPolygone(ByVal P As Polygon) As Integer
            Dim NbP As Integer

            NbP = P.LInfo.GetNbPoints
            If Me.Precision = PrecisionEnum.Simples Then
                'En precision simple on trouve 2 points par ligne. Donc NbPoints/2 (plus 1 si c'est impair)
                GetNbLignesPolygone = CInt((Int(NbP / 2)))
                'Si c'est impair on a pas check avec un 1
                If NbP Mod 2 = 1 Then GetNbLignesPolygone += 1
            ElseIf Me.Precision = PrecisionEnum.Doubles Then
                GetNbLignesPolygone = NbP
            End If
        End Function


        ''' <summary>
        ''' Works by exact line length and precision. Single precision reads 14-character fields,
        ''' with one point for a 28-character line or two for a 56-character line; double precision
        ''' reads a 42-character line as two 21-character fields. Any other length adds nothing.
        ''' </summary>
        Private Function SetPolygonValues(ByRef P As Polygon, ByVal St As String)
            If St.Length = 28 And Me.Precision = PrecisionEnum.Simples Then
                Dim X As String
                Dim Y As String
                Dim dX As Double
                Dim dY As Double
                Dim pt As fPoint

                ' The dot is swapped for a comma before Double.Parse, which uses the current
                ' culture, so the value is read as a decimal where the comma is the separator.
                X = St.Substring(0, 14).Replace(".", ",")
                Y = St.Substring(14, 14).Replace(".", ",")
                dX = Double.Parse(X)
                dY = Double.Parse(Y)
                If dX > P.max_x Then P.max_x = dX
                If dX < P.min_x Then P.min_x = dX
                If dY > P.max_y Then P.max_y = dY
                If dY < P.min_y Then P.min_y = dY
                pt = New fPoint(dX, dY)
                P.vertices.Add(pt)
            ElseIf St.Length = 56 And Me.Precision = PrecisionEnum.Simples Then
                Dim X1 As String, X2 As String
                Dim Y1 As String, Y2 As String
                Dim dX1 As Double, dX2 As Double
                Dim dY1 As Double, dY2 As Double
                Dim pt1 As fPoint, pt2 As fPoint

                X1 = St.Substring(0, 14).Replace(".", ",")
                Y1 = St.Substring(14, 14).Replace(".", ",")
                X2 = St.Substring(28, 14).Replace(".", ",")
                Y2 = St.Substring(42, 14).Replace(".", ",")
                dX1 = Double.Parse(X1)
                dY1 = Double.Parse(Y1)
                dX2 = Double.Parse(X2)
                dY2 = Double.Parse(Y2)
                If dX1 > P.max_x Then P.max_x = dX1
                If dX1 < P.min_x Then P.min_x = dX1
                If dX2 > P.max_x Then P.max_x = dX2
                If dX2 < P.min_x Then P.min_x = dX2
                If dY1 > P.max_y Then P.max_y = dY1
                If dY1 < P.min_y Then P.min_y = dY1
                If dY2 > P.max_y Then P.max_y = dY2
                If dY2 < P.min_y Then P.min_y = dY2
                pt1 = New fPoint(dX1, dY1)
                pt2 = New fPoint(dX2, dY2)
                P.vertices.Add(pt1)
                P.vertices.Add(pt2)
            ElseIf St.Length = 42 And Me.Precision = PrecisionEnum.Doubles Then
                Dim X As String
                Dim Y As String
                Dim dX As Double
                Dim dY As Double
                Dim pt As fPoint

                X = St.Substring(0, 21).Replace(".", ",")
                Y = St.Substring(21, 21).Replace(".", ",")
                dX = Double.Parse(X)
                dY = Double.Parse(Y)
                If dX > P.max_x Then P.max_x = dX
                If dX < P.min_x Then P.min_x = dX
                If dY > P.max_y Then P.max_y = dY
                If dY < P.min_y Then P.min_y = dY
                pt = New fPoint(dX, dY)
                P.vertices.Add(pt)
            End If
        End Function

        ''' <summary>
        ''' Reads a label point from its header line, starting at column 20. Single precision needs
        ''' a 48-character line with 14-character fields; double precision needs a 62-character line
        ''' with 21-character fields. Any other length adds no vertex.
        ''' </summary>
        Private Function SetPointValues(ByRef P As Polygon, ByVal St As String)
            If St.Length = 48 And Me.Precision = PrecisionEnum.Simples Then
                Dim X As String
                Dim Y As String
                Dim dX As Double
                Dim dY As Double
                Dim pt As fPoint

                X = St.Substring(20, 14).Replace(".", ",")
                Y = St.Substring(34, 14).Replace(".", ",")
                dX = Double.Parse(X)
                dY = Double.Parse(Y)
                If dX > P.max_x Then P.max_x = dX
                If dX < P.min_x Then P.min_x = dX
                If dY > P.max_y Then P.max_y = dY
                If dY < P.min_y Then P.min_y = dY
                pt = New fPoint(dX, dY)
                P.vertices.Add(pt)
            ElseIf St.Length = 62 And Me.Precision = PrecisionEnum.Doubles Then
                Dim X As String
                Dim Y As String
                Dim dX As Double
                Dim dY As Double
                Dim pt As fPoint

                X = St.Substring(20, 21).Replace(".", ",")
                Y = St.Substring(41, 21).Replace(".", ",")
                dX = Double.Parse(X)
                dY = Double.Parse(Y)
                If dX > P.max_x Then P.max_x = dX
                If dX < P.min_x Then P.min_x = dX
                If dY > P.max_y Then P.max_y = dY
                If dY < P.min_y Then P.min_y = dY
                pt = New fPoint(dX, dY)
                P.vertices.Add(pt)
            End If
        End Function

        ''' <summary>
        ''' Returns the index of the first line starting with ARC, LAB or PAL, so whichever section
        ''' comes first in the file decides Shape. Without a match the function ends without Return
        ''' and gives 0, while Shape stays Aucun.
        ''' </summary>
        Private Function SetTypeShapeAndPrecision() As Integer
            Dim ITrouve As Boolean = False
            Dim Param As String
            Dim i As Integer

            For i = 0 To Lignes.Length - 1
                If Lignes(i).StartsWith("ARC") Then
                    Shape = ShapesEnum.ARC
                    ITrouve = True
                ElseIf Lignes(i).StartsWith("LAB") Then
                    Shape = ShapesEnum.LAB
                    ITrouve = True
                ElseIf Lignes(i).StartsWith("PAL") Then
                    Shape = ShapesEnum.PAL
                    ITrouve = True
                End If
                If ITrouve Then
                    ' The character at index 5 of the section line gives the precision: "2"
                    ' selects single and "3" selects double, and anything else keeps the current
                    ' value. The line must be at least six characters long for this Substring
                    ' call.
                    Param = Lignes(i).Substring(5, 1)
                    If IsNumeric(Param) Then
                        If Param = "2" Then
                            Precision = PrecisionEnum.Simples
                        ElseIf Param = "3" Then
                            Precision = PrecisionEnum.Doubles
                        End If
                    End If
                    Return i
                End If
            Next
        End Function

        ''' <summary>
        ''' Builds the data table only when an attribute table matches the shape. Otherwise
        ''' TableSELRAZO stays Nothing and StockPolygones creates one holding only an ID.
        ''' </summary>
        Public Sub GetAttributeTable()
            Dim IndiceIFO As Integer
            Dim NbObs As Integer 'Nombre dobf
            Dim Vars As MyVariables
            Dim Tab As TableInfo
            Dim St As String
            Dim Hauteur As Integer
            Dim Longueur As Integer
            Dim VarInfo As VarInfo

            'On recupere l'indice de la ligne IFO
            IndiceIFO = GetIFOIndex()

            ' Without a matching .PAT or .AAT table, TableSELRAZO is left untouched, and
            ' StockPolygones then builds an ID-only table.
            If IndiceIFO > -1 Then

                'On creer les attibuts à la carte 
                Vars = New MyVariables
                ' TableInfo reads the header at IndiceIFO and the column definitions after it, so
                ' the data lines start after those definitions.
                Tab = New TableInfo(Lignes, IndiceIFO, Me.Precision)
                For i As Integer = 1 To Tab.GetNbVars
                    VarInfo = CType(Tab.Vars(i - 1), VarInfo)
                    ' TypeDeVariable.C columns keep their width; numeric columns get the format
                    ' "0.00" when IsDouble is set and "0" otherwise.
                    If VarInfo.mType = TypeDeVariable.C Then
                        Vars.Add(Vars.GetValideVarName(VarInfo.GetNameVar), VarInfo.mType, "", "", VarInfo.Longueur)
                    Else
                        If VarInfo.IsDouble Then
                            Vars.Add(Vars.GetValideVarName(VarInfo.GetNameVar), VarInfo.mType, "0.00", "")
                        Else
                            Vars.Add(Vars.GetValideVarName(VarInfo.GetNameVar), VarInfo.mType, "0", "")
                        End If
                    End If
                Next
                ' The table is created and initialised here; it is filled row by row below and
                ' closed before StockPolygones sees it.
                Me.TableSELRAZO = New MyTable
                Me.TableSELRAZO.NouveauFichier = Me.RacineMSH + ".selrazo"
                Me.TableSELRAZO.InitTab(Vars)

                'REMPLISSAGE DE LA TABLE
                NbObs = Tab.GetNbObs()
                ' Hauteur is the number of lines per record and Longueur is the record width, both
                ' taken from the column widths.
                Hauteur = Tab.GetNbLignesParObs
                Longueur = Tab.GetLongueurLigne

                'Ici on suit et on construit a la fois

                'On incremente l'indice de la IFO pour aller directement aux données
                IndiceIFO = IndiceIFO + 1 + Tab.GetNbVars

                ' Each observation spans Hauteur lines. For example, widths summing to 100 give
                ' Hauteur 2, so two lines are each padded to 80 characters, joined into 160
                ' characters, and cut to 100.
                For i As Integer = 1 To NbObs
                    'A chaque observation on boucle le nombre de lignes
                    St = ""
                    For j As Integer = 0 To Hauteur - 1
                        Dim LCourante As String = Lignes(IndiceIFO + j)
                        ' Padding short lines keeps column offsets stable when trailing blanks
                        ' were stripped from the file.
                        If LCourante.Length < 80 Then LCourante = LCourante + Space(80 - LCourante.Length)
                        St = St + LCourante
                    Next
                    St = St.Substring(0, Longueur)
                    'Affecter les variables
                    Tab.SetValeurs(St)
                    ' Values are copied by position, which relies on Vars having been added in the
                    ' same order as Tab.Vars.
                    For j As Integer = 0 To Vars.Count - 1
                        Vars.Item(j).Valeur = Tab.GetValeurVar(j)
                    Next
                    Me.TableSELRAZO.RempliTab(Vars, False)
                    IndiceIFO += Hauteur
                Next
                Me.TableSELRAZO.RempliFin()
                Me.TableSELRAZO.CloseTable()
            End If
        End Sub


        Private Function GetNbVars(ByVal St As String) As Integer
            Dim St2 As String
            Dim S() As String
            Dim NSt As String

            NSt = St.Trim
            Do While NSt.LastIndexOf("  ") > -1
                NSt = NSt.Replace("  ", " ")
            Loop
            St2 = NSt
            S = St2.Split(CChar(" "))
        End Function

        ''' <summary>
        ''' Once a line starting with IFO is found, that line and every later one is tested. The
        ''' first whose leading token ends in ".PAT" (for LAB and PAL) or ".AAT" (for ARC) is
        ''' returned; otherwise the result is -1.
        ''' </summary>
        Private Function GetIFOIndex() As Integer
            Dim ITrouve As Boolean = False
            Dim S() As String

            For i As Integer = 0 To Lignes.Length - 1
                If Lignes(i).StartsWith("IFO") Then ITrouve = True
                If ITrouve Then
                    'On est sur l'indication
                    'On la decoupe en tableau
                    'Si c'est la table des infos on l'enregistre , on verifie si c'est celle de la couche que l'on traite actuellemen
                    S = Lignes(i).Split(CChar(" "))
                    Select Case Shape
                        Case ShapesEnum.LAB, ShapesEnum.PAL
                            If S(0).Trim.EndsWith(".PAT") Then
                                Return i
                            End If
                        Case ShapesEnum.ARC
                            If S(0).Trim.EndsWith(".AAT") Then
                                Return i
                            End If
                    End Select
                End If
            Next
            Return -1
        End Function


        ''' <summary>
        ''' GetAttributeTable est appelé avant cette fonction pour remplir la table
        ''' </summary>
        Public Sub StockPolygones()
            Dim MSH As MyMIGtoMSH
            Dim CurPoly As Polygon
            Dim CurPt As fPoint
            Dim CCartes As MyCartes
            Dim TableExistant As Boolean = False 'TRUE si une table a deja ete lue par GetAtributeTable
            Dim varCouche As String
            Dim Reseau As MyReseau
            Dim Vars As MyVariables = Nothing

            ' Runs first so that TableSELRAZO exists whenever a matching attribute table was
            ' found.
            GetAttributeTable()

            ' The map extent is the union of all record bounding boxes, computed by GetBounds.
            CCartes = New MyCartes
            CCartes.OrigineBounds = GetBounds()
            CCartes.Bounds = CCartes.OrigineBounds

            ' When GetAttributeTable found no matching table, a table holding only an ID column is
            ' made here, and it is filled inside the loop below.
            If Me.TableSELRAZO Is Nothing Then
                'Creation de la table SELRAZO avec juste l'index comme variable creation
                TableSELRAZO = New MyTable
                TableSELRAZO.NouveauFichier = Me.RacineMSH + ".selrazo"
                Vars = New MyVariables
                Vars.Add("ID", TypeDeVariable.Int32, "0", "Identifiant des polygônes")
                TableSELRAZO.InitTab(Vars)
            Else
                TableExistant = True
            End If
            'Les Points sont identifiés par leur index dans le fichier
            'Les polygones sont identifiés par leur index dans le fichier
            Dim NomCouche As String = IO.Path.GetFileName(RacineMSH)

            ' The layer kind follows Shape (ARC gives MyReseaux, LAB gives MyVilles, PAL gives
            ' MyPolygones), and it is keyed by the file name of RacineMSH, so "out\map" gives the
            ' key "map".
            Select Case Me.Shape
                Case MyE00TOMSH.ShapesEnum.ARC
                    Dim MyRes As New MyReseaux
                    MyRes.TableSELRAZO = Me.TableSELRAZO
                    MyRes.Variables.AddImport(MyRes.TableSELRAZO.VariablesAttributs)
                    CCartes.mListeCouches.Add(NomCouche, MyRes)
                Case MyE00TOMSH.ShapesEnum.LAB
                    Dim MyVil As New MyVilles
                    MyVil.TableSELRAZO = Me.TableSELRAZO
                    MyVil.Variables.AddImport(MyVil.TableSELRAZO.VariablesAttributs)
                    CCartes.mListeCouches.Add(NomCouche, MyVil)
                Case MyE00TOMSH.ShapesEnum.PAL
                    Dim MyPoly As New MyPolygones
                    MyPoly.TableSELRAZO = Me.TableSELRAZO
                    MyPoly.Variables.AddImport(MyPoly.TableSELRAZO.VariablesAttributs)
                    CCartes.mListeCouches.Add(NomCouche, MyPoly)
            End Select

            ' IndexPolyActuel + 1 gives 1-based identifiers in record order, and the same numbers
            ' fill the ID column when the table was created here.
            Dim IndexPolyActuel As Integer = 0
            For Each CurPoly In polygons
                Select Case Me.Shape
                    Case MyE00TOMSH.ShapesEnum.ARC
                        Reseau = New MyReseau
                        Reseau.Identifiant = (IndexPolyActuel + 1).ToString
                        Reseau.IndexPostionDansFichier = IndexPolyActuel + 1
                        ' Each line or polygon gets a fresh point array under key "0"; its
                        ' vertices are added by index, then its centre is computed once all points
                        ' are in.
                        Reseau.mPts("0").mOp = New MyTriPointArray

                        For i As Integer = 0 To CurPoly.vertices.Count - 1
                            CurPt = CType(CurPoly.vertices(i), fPoint)
                            Dim X As Double = CurPt.x
                            Dim Y As Double = CurPt.y
                            Reseau.mPts("0").AddPointSansRedim(X, Y, i, False)
                        Next
                        Reseau.mPts("0").CalculCentre()
                        CCartes.mListeCouches(NomCouche).AddMSH(Reseau, False, False)
                    Case MyE00TOMSH.ShapesEnum.LAB
                        Dim MyVille As New MyVille
                        MyVille.Identifiant = (IndexPolyActuel + 1).ToString
                        MyVille.IndexPostionDansFichier = IndexPolyActuel + 1
                        ' A label uses only its first vertex, so each LAB record is expected to
                        ' have received exactly one vertex from SetPointValues.
                        CurPt = CType(CurPoly.vertices(0), fPoint)
                        Dim X As Double = CurPt.x
                        Dim Y As Double = CurPt.y
                        MyVille.Coord = New MyTriPoint(X, Y)
                        CCartes.mListeCouches(NomCouche).AddMSH(MyVille, False, False)
                    Case MyE00TOMSH.ShapesEnum.PAL
                        Dim MyPoly As New MyPolygone
                        MyPoly.Identifiant = (IndexPolyActuel + 1).ToString
                        MyPoly.IndexPostionDansFichier = IndexPolyActuel + 1
                        MyPoly.mPts("0").mOp = New MyTriPointArray

                        For i As Integer = 0 To CurPoly.vertices.Count - 1
                            CurPt = CType(CurPoly.vertices(i), fPoint)
                            Dim X As Double = CurPt.x
                            Dim Y As Double = CurPt.y
                            MyPoly.mPts("0").AddPointSansRedim(X, Y, i, False)
                        Next
                        MyPoly.mPts("0").CalculCentre()
                        CCartes.mListeCouches(NomCouche).AddMSH(MyPoly, False, False)
                End Select

                ' Rows are written only for the ID-only table; a table from GetAttributeTable was
                ' already filled and closed.
                If TableExistant = False Then
                    Vars.Variable("ID").Valeur = (IndexPolyActuel + 1).ToString
                    TableSELRAZO.RempliTab(Vars, False)
                End If
                IndexPolyActuel += 1
            Next
            If TableExistant = False Then
                TableSELRAZO.RempliFin()
                TableSELRAZO.CloseTable()
            End If

            ' ENREGISTREMENT DU MSH
            MSH = New MyMIGtoMSH
            ' Exactly one of the three saves can run, because Shape has a single value. Each save
            ' links the layer list to the map with SetParentCarte first, then writes to RacineMSH
            ' with the map projection and the original bounds.
            If Me.Shape = ShapesEnum.ARC AndAlso CCartes.mListeCouches.CleExiste(NomCouche) Then
                varCouche = NomCouche
                CCartes.mListeCouches.SetParentCarte(CCartes)
                MSH.Save(Me.RacineMSH, CCartes.Reseaux(varCouche), CCartes.Projection, CCartes.OrigineBounds, False, False)
            End If

            If Me.Shape = ShapesEnum.PAL AndAlso CCartes.mListeCouches.CleExiste(NomCouche) Then
                varCouche = NomCouche
                CCartes.mListeCouches.SetParentCarte(CCartes)
                MSH.Save(Me.RacineMSH, CCartes.Polygones(varCouche), CCartes.Projection, CCartes.OrigineBounds, False, False)
            End If

            If Me.Shape = ShapesEnum.LAB AndAlso CCartes.mListeCouches.CleExiste(NomCouche) Then
                varCouche = NomCouche
                CCartes.mListeCouches.SetParentCarte(CCartes)
                ' The point layer is cast to MyVilles for this Save overload, which takes one
                ' fewer flag than the other two.
                MSH.Save(Me.RacineMSH, CType(CCartes.Points(varCouche), MyVilles), CCartes.Projection, CCartes.OrigineBounds, False)
            End If

            ' The map object is used only to build and save the layer, so it is disposed once the
            ' MSH is written.
            CCartes.Dispose()
        End Sub

        ''' <summary>
        ''' Returns the union of all record bounding boxes as a rectangle built from the lower
        ''' corner, the width and the height. For example, boxes x 0..10, y 0..5 and x 5..20, y
        ''' -2..3 give corner (0, -2), width 20 and height 7.
        ''' </summary>
        Private Function GetBounds() As MyRectangleF
            Dim Bounds As New Polygon
            Dim CurPoly As Polygon

            For i As Integer = 0 To polygons.Count - 1
                CurPoly = CType(polygons(i), Polygon)
                ' The first record seeds the union. With no records, the fields keep their default
                ' of 0 and the rectangle is empty at the origin.
                If i = 0 Then
                    Bounds.min_x = CurPoly.min_x
                    Bounds.min_y = CurPoly.min_y
                    Bounds.max_x = CurPoly.max_x
                    Bounds.max_y = CurPoly.max_y
                Else
                    If Bounds.min_x > CurPoly.min_x Then
                        Bounds.min_x = CurPoly.min_x
                    End If
                    If Bounds.min_y > CurPoly.min_y Then
                        Bounds.min_y = CurPoly.min_y
                    End If
                    If Bounds.max_x < CurPoly.max_x Then
                        Bounds.max_x = CurPoly.max_x
                    End If
                    If Bounds.max_y < CurPoly.max_y Then
                        Bounds.max_y = CurPoly.max_y
                    End If
                End If
            Next
            Return New MyRectangleF(Bounds.min_x, Bounds.min_y, Bounds.max_x - Bounds.min_x, Bounds.max_y - Bounds.min_y)
        End Function
    End Class
End Namespace
