' Holds a statistics report box painted on a Graphics surface. It reads one numeric column from a
' table file, keeps the rows that pass an optional filter, puts the values into a MyStat, and
' draws a framed box with up to three graphs plus free text items. SetStat reads the table and
' fills Stat, and RedrawGraphs then pushes Stat into mGraphs. Draw later paints the frame, the
' graphs and each MyItem, whose text is expanded from macros using Stat and the resolved variable.
' The GetSyntaxe methods turn the current state into RAPPORTSTAT script blocks that add, move or
' delete the report, and binary round trips go through the ISerializable hooks; Position is the
' box centre for hit tests, drawing and item placement alike.
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Variables
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Selrazo.Stat
Imports MyStat = Selrazo.Carte.Base.Variables.MyStat
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config
Imports Selrazo.Carte.Serialisation
Imports Selrazo.Parseur
Imports Selrazo.Data
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Namespace Couches.Rapports
    ''' <summary>
    ''' Clone, Dispose and serialization are written by hand, so a new field must be added to Clone
    ''' and to the property copy methods where relevant; both serialization hooks hand the whole
    ''' object to MySerialiseur.
    ''' </summary>
    <Serializable()> _
    Public Class MyRapportStatistique
        Implements System.ICloneable
        Implements System.IDisposable
        Implements ISerializable

        ''' <summary>
        ''' Written into the Id clause of the move and delete scripts; Clone copies it, but
        ''' SetProprietesTo and GetProprietesFromRapport do not.
        ''' </summary>
        Public ID As String
        ''' <summary>
        ''' The script builders that take no arguments read TypeParent and NomCouche through oP.oIR,
        ''' so oP must be set before they are called.
        ''' </summary>
        <NonSerialized()>
        <NonSerialisable()>
        Public oP As MyRapportStatistiques
        ''' <summary>
        ''' Text items drawn inside the box, each placed relative to Position.
        ''' </summary>
        Public Items As New MyItems
        ''' <summary>
        ''' Centre of the box, not its corner: GetBounds and Draw subtract half of Size from it, and
        ''' items are offset from it.
        ''' </summary>
        Public Position As Point = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.RappPosition
        Public Size As Size = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.RappSize
        ''' <summary>
        ''' These three flags choose which graphs are drawn, which graph sections go into the add
        ''' script and whether RedrawGraphs touches mGraphs at all; their defaults come from the
        ''' configuration.
        ''' </summary>
        Public IsRepart As Boolean = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.RappIsRepart
        Public IsHisto As Boolean = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.RappIsHisto
        Public IsMoustache As Boolean = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.RappIsMoustache
        ''' <summary>
        ''' Path of the table file that SetStat opens; when the file does not exist, SetStat leaves
        ''' Stat as it was.
        ''' </summary>
        Public Fichier As String ' lien de la table
        ''' <summary>
        ''' Holds the sampled values; its GetTexte is applied to every report and item text during
        ''' expansion.
        ''' </summary>
        Public Stat As New Base.Variables.MyStat
        ''' <summary>
        ''' Frame of the box: Interieur fills it, Bord outlines it, and the border width also sets
        ''' how far Draw grows the frame.
        ''' </summary>
        Public mBackground As New MyBackground(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.BackRapport)
        ''' <summary>
        ''' Column index of Var in each table row; it stays -1 until SetStat finds a numeric
        ''' variable.
        ''' </summary>
        <NonSerialized()> _
        <NonSerialisable()>
        Public VarIndex As Integer = -1
        ''' <summary>
        ''' Name looked up among the table's attribute variables by SetStat and written on the Var
        ''' line of the add script.
        ''' </summary>
        <NonSerialized()> _
        <NonSerialisable()>
        Public Var As String ' code de la variable
        ''' <summary>
        ''' Copy of the table variable found by SetStat, Nothing when the file or the variable is
        ''' missing; its label, name and format feed the text macros.
        ''' </summary>
        <NonSerialized()> _
        <NonSerialisable()>
        Public V As Parseur.MyVariable
        ''' <summary>
        ''' Row filter read by IsFiltreOK: FiltreVar names a column or "_N_" for the row number,
        ''' FiltreOp is =, &gt;=, &lt;=, &gt;, &lt;, &lt;&gt; or IN, and FiltreValue is the operand
        ''' or a comma list.
        ''' </summary>
        Public FiltreVar As String
        Public FiltreOp As String
        Public FiltreValue As String
        ''' <summary>
        ''' Graph renderer that RedrawGraphs refreshes from Stat; Draw, the hit tests and the script
        ''' builder skip it when it is Nothing.
        ''' </summary>
        Public mGraphs As New MyRapportBoxPlot

        ''' <summary>
        ''' The field initialisers supply every default, so this constructor has nothing to do; the
        ''' serialization constructor calls it before restoring values.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Serializes the whole report with BinaryFormatter into memory and returns the bytes; the
        ''' formatter reaches the fields through GetObjectData below.
        ''' </summary>
        Friend Function ByteSerialization() As Byte()
            Dim bf As New BinaryFormatter
            Dim ms As New System.IO.MemoryStream
            bf.Serialize(ms, Me)
            ms.Seek(0, IO.SeekOrigin.Begin)
            Dim br As New BinaryReader(ms)


            ' Serialize leaves the stream at its end, so it is rewound before ReadBytes takes the
            ' full length.
            br.BaseStream.Seek(0, SeekOrigin.Begin)
            Dim Value(br.BaseStream.Length) As Byte

            Return br.ReadBytes(br.BaseStream.Length)

        End Function
        ''' <summary>
        ''' Inverse of ByteSerialization: the bytes are copied into a fresh stream, which must be
        ''' rewound because writing left it at the end, and the formatter rebuilds the object
        ''' through the protected constructor.
        ''' </summary>
        Friend Function ByteDeSerialization(ByVal Value() As Byte) As MyRapportStatistique
            Dim bf As New BinaryFormatter
            Dim ms As New System.IO.MemoryStream
            Dim sw As New BinaryWriter(ms)
            sw.Write(Value)
            sw.Flush()
            ms.Seek(0, IO.SeekOrigin.Begin)
            Return DirectCast(bf.Deserialize(ms), MyRapportStatistique)
        End Function

        ''' <summary>
        ''' Copies this report's data and display settings onto R, leaving R's ID, oP, V and filter
        ''' fields alone. Var is copied only when it is set, so a Nothing Var keeps R's own value.
        ''' </summary>
        Public Sub SetProprietesTo(ByRef R As MyRapportStatistique)
            R.Fichier = Me.Fichier
            R.VarIndex = Me.VarIndex
            If Me.Var IsNot Nothing Then R.Var = Me.Var.Clone
            ' Background, Stat, Items and mGraphs are cloned, so later edits to R do not reach
            ' this report.
            R.mBackground = Me.mBackground.Clone
            R.Stat = Me.Stat.Clone
            R.Position = Me.Position
            R.Size = Me.Size
            R.Items = Me.Items.Clone
            If mGraphs IsNot Nothing Then
                R.mGraphs = DirectCast(Me.mGraphs.Clone, MyRapportBoxPlot)
            End If
            R.IsHisto = Me.IsHisto
            R.IsMoustache = Me.IsMoustache
            R.IsRepart = Me.IsRepart
        End Sub
        ''' <summary>
        ''' Mirror of SetProprietesTo: it takes the same fields from R into this report and likewise
        ''' leaves ID, oP, V and the filter untouched.
        ''' </summary>
        Public Sub GetProprietesFromRapport(ByRef R As MyRapportStatistique)
            Fichier = R.Fichier
            VarIndex = R.VarIndex
            If R.Var IsNot Nothing Then Var = R.Var.Clone
            mBackground = R.mBackground.Clone
            Stat = R.Stat.Clone
            Position = R.Position
            Size = R.Size
            Items = R.Items.Clone
            If R.mGraphs IsNot Nothing Then
                mGraphs = DirectCast(R.mGraphs.Clone, MyRapportBoxPlot)
            End If
            IsHisto = R.IsHisto
            IsMoustache = R.IsMoustache
            IsRepart = R.IsRepart

        End Sub
        ''' <summary>
        ''' Builds a replace script as a delete block followed by a full add block, both selecting
        ''' the same parent.
        ''' </summary>
        Public Function GetSyntaxeModifierProcRAPPORTSTAT() As String
            Dim St As String = ""

            St &= GetSyntaxeSupprimeProcRAPPORTSTAT()
            St &= GetSyntaxeProcRAPPORTSTAT()

            Return St

        End Function
        ''' <summary>
        ''' Delete block for this ID under the parent given by oP.oIR; a Carte parent is selected
        ''' without a layer name, and every other parent type is followed by "= NomCouche".
        ''' </summary>
        Public Function GetSyntaxeSupprimeProcRAPPORTSTAT() As String
            Dim St As String = ""

            St &= "Proc RAPPORTSTAT ;" & vbCrLf
            St &= "  NoRedraw ;" & vbCrLf
            Select Case oP.oIR.TypeParent
                Case TypeDeParent.Carte
                    St &= "  Select " & oP.oIR.TypeParent.ToString & " ;" & vbCrLf
                Case Else
                    St &= "  Select " & oP.oIR.TypeParent.ToString & " = " & oP.oIR.NomCouche & " ;" & vbCrLf
            End Select
            St &= "  Rapport Supprimer Id = '" & ID & "' ;" & vbCrLf
            St &= "Finproc ;" & vbCrLf

            Return St
        End Function
        ''' <summary>
        ''' Block that only moves and resizes the report. Example: Position (120, 80) and Size (200,
        ''' 150) give "Position X = 120 Y = 80 Width = 200 Height = 150 ;", which is the centre and
        ''' the full size as stored.
        ''' </summary>
        Public Function GetSyntaxeMoveProcRAPPORTSTAT() As String
            Dim St As String = ""

            St &= "Proc RAPPORTSTAT ;" & vbCrLf
            St &= "  NoRedraw ;" & vbCrLf
            Select Case oP.oIR.TypeParent
                Case TypeDeParent.Carte
                    St &= "  Select " & oP.oIR.TypeParent.ToString & " ;" & vbCrLf
                Case Else
                    St &= "  Select " & oP.oIR.TypeParent.ToString & " = " & oP.oIR.NomCouche & " ;" & vbCrLf
            End Select
            St &= "  Rapport Modifier Id = '" & ID & "' ;" & vbCrLf
            St &= "  Position X = " & Position.X.ToString
            St &= " Y = " & Position.Y.ToString
            St &= " Width = " & Size.Width.ToString
            St &= " Height = " & Size.Height.ToString
            St &= " ;" & vbCrLf

            St &= "Finproc ;" & vbCrLf

            Return St
        End Function
        ''' <summary>
        ''' Add block at the current parent and Position; the overload below takes the parent type,
        ''' layer name and position as arguments instead.
        ''' </summary>
        Public Function GetSyntaxeProcRAPPORTSTAT() As String
            Return GetSyntaxeProcRAPPORTSTAT(oP.oIR.TypeParent, oP.oIR.NomCouche, Position)
        End Function
        ''' <summary>
        ''' Assembles a complete add block: header and NoRedraw, the Select line, Var, border,
        ''' background, position and size, then the graph sections, one line per item, and Finproc.
        ''' </summary>
        Public Function GetSyntaxeProcRAPPORTSTAT(ByVal TP As TypeDeParent, ByVal NomCouche As String, ByVal Pos As Point) As String
            Dim St As String = ""

            St &= "Proc RAPPORTSTAT ;" & vbCrLf
            ' entete, couche , nowin
            St &= "  NoRedraw ;" & vbCrLf
            Select Case TP
                Case TypeDeParent.Carte
                    St &= "  Select " & TP.ToString & " ;" & vbCrLf
                Case Else
                    St &= "  Select " & TP.ToString & " = " & NomCouche & " ;" & vbCrLf
            End Select
            St &= "  Rapport Ajouter ;" & vbCrLf
            St &= "  Var " & Var & " ;" & vbCrLf
            St &= "  Border " & mBackground.Bord.GetSyntaxeCOUCHEMSH("") & " ;" & vbCrLf
            St &= "  Background " & mBackground.Interieur.GetSyntaxeCOUCHEMSH & " ;" & vbCrLf

            St &= "  Position X = " & Pos.X.ToString
            St &= " Y = " & Pos.Y.ToString
            St &= " Width = " & Size.Width.ToString
            St &= " Height = " & Size.Height.ToString
            St &= " ;" & vbCrLf

            If mGraphs IsNot Nothing Then
                ' The graph parameter line is written only when at least one graph flag is on,
                ' after the graph sections themselves.
                Dim B As Boolean = IsRepart Or IsHisto Or IsMoustache

                If IsRepart Then St &= mGraphs.GetSyntaxeRepartProcRAPPORTSTAT & vbCrLf
                If IsHisto Then St &= mGraphs.GetSyntaxeHistoProcRAPPORTSTAT & vbCrLf
                If IsMoustache Then St &= mGraphs.GetSyntaxeMoustacheProcRAPPORTSTAT & vbCrLf
                If B Then St &= mGraphs.mParams.GetSyntaxeProcRAPPORTSTAT & vbCrLf

            End If


            Dim I As Integer
            Dim Lig As MyItem

            ' Items are written in list order, the same order Draw uses.
            For I = 0 To Items.Count - 1
                Lig = Items.Item(I)
                St &= Lig.GetSyntaxeAddItemProcRAPPORT & vbCrLf
            Next

            St &= "Finproc ;" & vbCrLf

            Return St
        End Function
        ''' <summary>
        ''' Hit test against GetBounds; Rectangle.Contains counts the left and top edges as inside
        ''' and the right and bottom edges as outside.
        ''' </summary>
        Public Function IsOnRapport(ByVal x As Integer, ByVal y As Integer) As Boolean
            Return GetBounds.Contains(x, y)
        End Function
        Public Function GetBounds() As Rectangle
            ' The half sizes are Double values and are converted to Integer by rounding half to
            ' even. Example: Position (100, 50) and Size (41, 20) give X = 79.5, rounded to 80,
            ' and Y = 40, so the box is (80, 40, 41, 20).
            Dim R As New Rectangle(Me.Position.X - Me.Size.Width / 2, Me.Position.Y - Me.Size.Height / 2, Me.Size.Width, Me.Size.Height)
            Return R
        End Function
        ''' <summary>
        ''' Reloads the statistics from Fichier. VarIndex and V are reset first, so a missing file,
        ''' an unknown Var or a non-numeric variable leaves them at -1 and Nothing and keeps the
        ''' previous Stat and graphs.
        ''' </summary>
        Public Sub SetStat()
            VarIndex = -1
            V = Nothing
            If File.Exists(Fichier) Then

                Dim TaSELRAZO As New MyTable
                TaSELRAZO.Fichier = Fichier
                ' The variable list is read once and reused for the existence check, the column
                ' index and every filter call in the loop.
                Dim VsI As Parseur.MyVariables = TaSELRAZO.VariablesAttributs

                If VsI.VariableExiste(Var) Then
                    V = DirectCast(VsI.Variable(Var).Clone, Parseur.MyVariable)
                    If Parseur.MyVariable.IsTypeNumeric(V.mType) Then

                        VarIndex = VsI.IndiceVariable(V.Nom)
                        ' Stat is disposed just before it is refilled, and only once a numeric
                        ' column has been found.
                        Stat.Dispose()
                        Dim St() As String
                        Dim U As New ArrayList
                        ' Rows are numbered from 1 to N, the same numbering the "_N_" filter
                        ' tests.
                        For I As Integer = 1 To TaSELRAZO.N
                            St = TaSELRAZO.RecupLigneTexte(I)
                            If IsFiltreOK(VsI, St, I) Then
                                Dim S As String = St(VarIndex)
                                ' Cells holding only a comma are skipped. Every other cell goes
                                ' through CDbl, so text that does not parse throws out of SetStat.
                                If S <> "," Then U.Add(CDbl(S))
                            End If
                        Next

                        ' All accepted values go to Stat in one call, and the graphs are refreshed
                        ' from it.
                        Stat.AddValue(U)
                        RedrawGraphs()

                    End If

                End If
            End If

        End Sub
        ''' <summary>
        ''' Fills Stat from values already in memory, bypassing Fichier, Var and the filter;
        ''' VarIndex and V are not changed.
        ''' </summary>
        Public Sub SetStat(ByVal U() As Double)
            Stat.AddValue(U)
            RedrawGraphs()
        End Sub
        ''' <summary>
        ''' Creates mGraphs from Stat the first time a graph flag is on and otherwise refreshes the
        ''' existing one; with every flag off, mGraphs is left unchanged.
        ''' </summary>
        Public Sub RedrawGraphs()
            If Stat IsNot Nothing Then
                If IsHisto Or IsMoustache Or IsRepart Then
                    If mGraphs Is Nothing Then
                        mGraphs = New MyRapportBoxPlot(Stat, True)
                    Else
                        mGraphs.SetStat(Stat, True)
                    End If
                End If
            End If

        End Sub
        ''' <summary>
        ''' Tells whether row NumeroLigne of the table passes the filter; it reads the row itself
        ''' and otherwise follows the same rules as the overload below.
        ''' </summary>
        Public Overloads Function IsFiltreOK(ByVal TaSELRAZO As MyTable, ByVal NumeroLigne As Integer) As Boolean
            ' When FiltreVar and FiltreValue are both empty there is no filter and every row
            ' passes; VB also treats Nothing as equal to "" here.
            If FiltreVar = "" And FiltreValue = "" Then Return True
            ' Outer parentheses are stripped from the field itself, so the change persists and
            ' later calls see the bare list. Example: "(2,5)" becomes "2,5".
            If FiltreValue.StartsWith("(") And FiltreValue.EndsWith(")") Then FiltreValue = FiltreValue.Substring(1, FiltreValue.Length - 2)

            Dim V As Parseur.MyVariables = TaSELRAZO.VariablesAttributs

            If V.VariableExiste(FiltreVar) Then ' si c'est une variable

                Dim St() As String = TaSELRAZO.RecupLigneTexte(NumeroLigne)
                V.SetValues(St)
                Dim iV As Integer = V.IndiceVariable(FiltreVar)
                Dim ValV As Object = St(iV)
                Dim F As Parseur.MyVariable = V.Variable(FiltreVar)
                Dim ValF As Object
                ' Character columns are compared as text. Other columns are converted to Double
                ' after their points are replaced with commas, and a failed conversion is
                ' swallowed, so the comparison then runs on whatever the two variables hold.
                If F.mType = Parseur.MyVariable.TypeDeVariable.C Then
                    ValF = FiltreValue
                Else
                    If FiltreOp.ToUpper <> "IN" Then
                        Try
                            ValF = CDbl(Replace(FiltreValue, ".", ","))
                            ValV = CDbl(Replace(ValV, ".", ","))
                        Catch ex As Exception

                        End Try
                    End If
                End If

                ' With Object operands these comparisons are late-bound. Each case returns True on
                ' a match and otherwise falls through to the final False, as does an unknown
                ' operator.
                Select Case FiltreOp.ToUpper
                    Case "="
                        If ValV = ValF Then Return True
                    Case ">="
                        If ValV >= ValF Then Return True
                    Case "<="
                        If ValV <= ValF Then Return True
                    Case ">"
                        If ValV > ValF Then Return True
                    Case "<"
                        If ValV < ValF Then Return True
                    Case "<>"
                        If ValV <> ValF Then Return True
                    ' IN tests membership in the comma list. For numeric columns the cell was not
                    ' converted above, so each list entry is converted to Double and compared with
                    ' the raw cell, and entries that fail to convert are skipped.
                    Case "IN"
                        Dim St2() As String = FiltreValue.Split(",")
                        If F.mType = Parseur.MyVariable.TypeDeVariable.C Then
                            For I As Integer = 0 To St2.Length - 1
                                ValF = St2(I)
                                If ValV = ValF Then Return True
                            Next
                        Else
                            For I As Integer = 0 To St2.Length - 1
                                Try
                                    ValF = CDbl(Replace(St2(I), ".", ","))
                                    If ValV = ValF Then Return True
                                Catch ex As Exception

                                End Try
                            Next
                        End If

                End Select

            ElseIf FiltreVar = "_N_" Then
                ' "_N_" filters on the row number itself. Example: FiltreOp "IN" and FiltreValue
                ' "(2,5)" give the entries "2" and "5"; row 5 matches the second entry and passes,
                ' while row 3 matches neither and fails.
                Dim ValV As Object = NumeroLigne
                Dim ValF As Object

                If FiltreOp.ToUpper <> "IN" Then
                    Try
                        ValF = CDbl(Replace(FiltreValue, ".", ","))
                        ValV = CDbl(ValV)
                    Catch ex As Exception

                    End Try
                End If

                Select Case FiltreOp.ToUpper
                    Case "="
                        If ValV = ValF Then Return True
                    Case ">="
                        If ValV >= ValF Then Return True
                    Case "<="
                        If ValV <= ValF Then Return True
                    Case ">"
                        If ValV > ValF Then Return True
                    Case "<"
                        If ValV < ValF Then Return True
                    Case "<>"
                        If ValV <> ValF Then Return True
                    Case "IN"
                        Dim St2() As String = FiltreValue.Split(",")

                        For I As Integer = 0 To St2.Length - 1
                            Try
                                ValF = CDbl(Replace(St2(I), ".", ","))
                                If ValV = ValF Then Return True
                            Catch ex As Exception

                            End Try
                        Next
                End Select
            End If

            ' Reached when FiltreVar names neither a column nor "_N_", or when no case matched, so
            ' such a filter rejects the row.
            Return False
        End Function

        ''' <summary>
        ''' Same filter applied to a row already split into the cells St; Vs must describe those
        ''' cells, because IndiceVariable gives the position read from St.
        ''' </summary>
        Public Overloads Function IsFiltreOK(ByVal Vs As Parseur.MyVariables, ByVal St() As String, ByVal NumeroLigne As Integer) As Boolean
            If FiltreVar = "" And FiltreValue = "" Then Return True
            If FiltreValue.StartsWith("(") And FiltreValue.EndsWith(")") Then FiltreValue = FiltreValue.Substring(1, FiltreValue.Length - 2)

            If Vs.VariableExiste(FiltreVar) Then ' si c'est une variable

                Vs.SetValues(St)
                Dim iV As Integer = Vs.IndiceVariable(FiltreVar)
                Dim ValV As Object = St(iV)
                Dim F As Parseur.MyVariable = Vs.Variable(FiltreVar)
                Dim ValF As Object
                If F.mType = Parseur.MyVariable.TypeDeVariable.C Then
                    ValF = FiltreValue
                Else
                    If FiltreOp.ToUpper <> "IN" Then
                        Try
                            ValF = CDbl(Replace(FiltreValue, ".", ","))
                            ValV = CDbl(Replace(ValV, ".", ","))
                        Catch ex As Exception

                        End Try
                    End If
                End If

                Select Case FiltreOp.ToUpper
                    Case "="
                        If ValV = ValF Then Return True
                    Case ">="
                        If ValV >= ValF Then Return True
                    Case "<="
                        If ValV <= ValF Then Return True
                    Case ">"
                        If ValV > ValF Then Return True
                    Case "<"
                        If ValV < ValF Then Return True
                    Case "<>"
                        If ValV <> ValF Then Return True
                    Case "IN"
                        Dim St2() As String = FiltreValue.Split(",")
                        If F.mType = Parseur.MyVariable.TypeDeVariable.C Then
                            For I As Integer = 0 To St2.Length - 1
                                ValF = St2(I)
                                If ValV = ValF Then Return True
                            Next
                        Else
                            For I As Integer = 0 To St2.Length - 1
                                Try
                                    ValF = CDbl(Replace(St2(I), ".", ","))
                                    If ValV = ValF Then Return True
                                Catch ex As Exception

                                End Try
                            Next
                        End If

                End Select

            ElseIf FiltreVar = "_N_" Then
                Dim ValV As Object = NumeroLigne
                Dim ValF As Object
                If FiltreOp.ToUpper <> "IN" Then
                    Try
                        ValF = CDbl(Replace(FiltreValue, ".", ","))
                        ValV = CDbl(ValV)
                    Catch ex As Exception

                    End Try
                End If

                Select Case FiltreOp.ToUpper
                    Case "="
                        If ValV = ValF Then Return True
                    Case ">="
                        If ValV >= ValF Then Return True
                    Case "<="
                        If ValV <= ValF Then Return True
                    Case ">"
                        If ValV > ValF Then Return True
                    Case "<"
                        If ValV < ValF Then Return True
                    Case "<>"
                        If ValV <> ValF Then Return True
                    Case "IN"
                        Dim St2() As String = FiltreValue.Split(",")

                        For I As Integer = 0 To St2.Length - 1
                            Try
                                ValF = CDbl(Replace(St2(I), ".", ","))
                                If ValV = ValF Then Return True
                            Catch ex As Exception

                            End Try
                        Next
                End Select
            End If

            Return False
        End Function
        ''' <summary>
        ''' Paints the report: the frame first, then the graphs and items clipped to the inside of
        ''' the frame. The state saved after the smoothing change is restored at the end, which
        ''' removes the clip.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics)
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            Dim RB As New RectangleF(CSng(Position.X - Size.Width / 2), CSng(Position.Y - Size.Height / 2), CSng(Size.Width), CSng(Size.Height))
            ' The frame grows by half the border width plus 2 pixels on each side. Example: a 200
            ' x 150 box with a border width of 4 grows by 4 per side to 208 x 158.
            RB.Inflate(mBackground.Bord.DWidth1 / 2 + 2, mBackground.Bord.DWidth1 / 2 + 2)

            Dim G1 As GraphicsState = g.Save


            mBackground.Interieur.DrawRectangle(g, Rectangle.Round(RB))
            mBackground.Bord.DrawRectangle(g, Rectangle.Round(RB))
            ' Shrinks by the same amount back to the content rectangle, which becomes the clip so
            ' graphs and items cannot paint over the border.
            RB.Inflate(-mBackground.Bord.DWidth1 / 2 - 2, -mBackground.Bord.DWidth1 / 2 - 2)
            g.SetClip(RB, CombineMode.Replace)
            ' Graphs are drawn before items, so item text appears on top of them.
            DrawGraphs(g, Me.Position)
            Items.Draw(g, Me.Position, Me)

            g.Restore(G1)

        End Sub
        ''' <summary>
        ''' Each enabled graph is drawn around Center in a fixed order (histogram, distribution
        ''' function, box plot), so later graphs cover earlier ones where they overlap.
        ''' </summary>
        Public Sub DrawGraphs(ByVal g As Graphics, ByVal Center As Point)
            If mGraphs IsNot Nothing Then
                If IsHisto Then mGraphs.Draw(g, Center, TypeGraphEchantillon.Histogramme)
                If IsRepart Then mGraphs.Draw(g, Center, TypeGraphEchantillon.Fonction_De_Répartition)
                If IsMoustache Then mGraphs.Draw(g, Center, TypeGraphEchantillon.Boite_a_Moustaches)
            End If
        End Sub

        ''' <summary>
        ''' This and the two hit tests below delegate to mGraphs; with no mGraphs the function ends
        ''' without a Return and yields False.
        ''' </summary>
        Public Function IsOnGraphHisto(ByVal Center As Point, ByVal x As Integer, ByVal y As Integer) As Boolean
            If mGraphs IsNot Nothing Then
                Return mGraphs.IsOnGraphHisto(Center, x, y)
            End If
        End Function
        Public Function IsOnGraphRepart(ByVal Center As Point, ByVal x As Integer, ByVal y As Integer) As Boolean
            If mGraphs IsNot Nothing Then
                Return mGraphs.IsOnGraphRepart(Center, x, y)
            End If
        End Function
        Public Function IsOnGraphMoustache(ByVal Center As Point, ByVal x As Integer, ByVal y As Integer) As Boolean
            If mGraphs IsNot Nothing Then
                Return mGraphs.IsOnGraphMoustache(Center, x, y)
            End If
        End Function

        ''' <summary>
        ''' Expands macros for the report itself: &amp;label and &amp;variable from V when it is
        ''' set, then Stat's own macros, &amp;tab, and finally RemplaceFormat. Unlike
        ''' MyItem.GetTexte, there is no fallback for an empty label and no handling of &amp;format
        ''' or &amp;id.
        ''' </summary>
        Public Function GetTexte(ByVal St As String) As String
            If St = Nothing Then Return Nothing

            Dim Res As String = St

            If V IsNot Nothing Then Res = Res.Replace("&label", V.Label)
            If V IsNot Nothing Then Res = Res.Replace("&variable", V.Nom)

            Res = Stat.GetTexte(Res)


            Res = Res.Replace("&tab", vbTab)

            Res = RemplaceFormat(Res)
            Return Res
        End Function

        ''' <summary>
        ''' Stat, Items, mGraphs and V are cloned, while oP, Var and mBackground are assigned
        ''' directly. Unlike SetProprietesTo, it also carries ID and the filter.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim R As New MyRapportStatistique
            R.ID = Me.ID
            R.oP = Me.oP
            R.Fichier = Me.Fichier
            R.VarIndex = Me.VarIndex
            R.Var = Me.Var
            If V IsNot Nothing Then R.V = DirectCast(V.Clone, Parseur.MyVariable)
            R.mBackground = Me.mBackground
            R.Stat = Me.Stat.Clone
            R.Position = Me.Position
            R.Size = Me.Size
            R.Items = Me.Items.Clone
            R.FiltreOp = Me.FiltreOp
            R.FiltreVar = Me.FiltreVar
            R.FiltreValue = Me.FiltreValue
            R.IsRepart = Me.IsRepart
            R.IsMoustache = Me.IsMoustache
            R.IsHisto = Me.IsHisto
            If mGraphs IsNot Nothing Then
                R.mGraphs = DirectCast(Me.mGraphs.Clone, MyRapportBoxPlot)
            End If

            Return R
        End Function

        ''' <summary>
        ''' Disposes only mGraphs; Stat and the item fonts are left alone.
        ''' </summary>
        Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
            If mGraphs IsNot Nothing Then
                mGraphs.Dispose()
            End If
        End Sub

#Region "Items"


        ''' <summary>
        ''' Ordered list of MyItem; the list order is the drawing, hit-testing and script order.
        ''' </summary>
        <Serializable()> _
    Public Class MyItems
            Inherits System.Collections.CollectionBase
            Implements System.ICloneable
            Implements ISerializable

            Public Sub New()
            End Sub

            ''' <summary>
            ''' Read access returns Nothing instead of throwing when Index is out of range or the
            ''' entry is not a MyItem; write access still throws on a bad index.
            ''' </summary>
            Default Public Property Item(ByVal Index As Integer) As MyItem
                Get
                    Dim O As MyItem
                    Try
                        O = DirectCast(List.Item(Index), MyItem)
                    Catch ex As Exception

                    End Try
                    Return O
                End Get
                Set(ByVal value As MyItem)
                    List.Item(Index) = value
                End Set
            End Property
            ''' <summary>
            ''' Read access returns the first item with that ID, or Nothing; write access replaces
            ''' every item with that ID and does nothing when none matches.
            ''' </summary>
            Default Public Property Item(ByVal ID As String) As MyItem
                Get
                    For Each R In List
                        Dim R2 As MyItem = DirectCast(R, MyItem)
                        If R2.ID = ID Then Return R2
                    Next
                End Get
                Set(ByVal value As MyItem)
                    For I As Integer = 0 To List.Count - 1
                        Dim R2 As MyItem = DirectCast(List.Item(I), MyItem)
                        If R2.ID = ID Then List.Item(I) = value
                    Next
                End Set
            End Property
            Public Sub Add(ByVal Lig As MyItem)
                List.Add(Lig)
            End Sub

            ''' <summary>
            ''' Out-of-range indexes are ignored, and any error from RemoveAt is swallowed.
            ''' </summary>
            Public Sub Remove(ByVal Index As Integer)
                If Index > Count - 1 Or Index < 0 Then Exit Sub
                Try
                    List.RemoveAt(Index)
                Catch ex As Exception

                End Try
            End Sub
            ''' <summary>
            ''' Removes only the first item whose ID equals Nom.
            ''' </summary>
            Public Sub Remove(ByVal Nom As String)
                For I As Integer = 0 To List.Count - 1
                    If Nom = Me.Item(I).ID Then
                        Remove(I)
                        Exit For
                    End If
                Next
            End Sub
            ''' <summary>
            ''' Returns False when no item has the ID, because the function then ends without a
            ''' Return.
            ''' </summary>
            Public Function ItemExiste(ByVal ID As String) As Boolean
                For Each R In List
                    Dim R2 As MyItem = DirectCast(R, MyItem)
                    If R2.ID = ID Then Return True
                Next
            End Function
            Public Sub Draw(ByVal g As Graphics, ByVal Center As Point, ByVal oRs As MyRapportStatistique)
                Dim Itm As MyItem
                For Each Itm In List
                    Itm.Draw(g, Center, oRs)
                Next

            End Sub
            ''' <summary>
            ''' The first item in list order whose area contains the point wins: GetItem returns it,
            ''' IsOnItem only reports that one exists, and both yield the default when none does.
            ''' Items set their Bounds while drawing, so hit tests reflect the last paint.
            ''' </summary>
            Public Function IsOnItem(ByVal Center As Point, ByVal x As Integer, ByVal y As Integer) As Boolean
                Dim Itm As MyItem
                For Each Itm In List
                    If Itm.IsOnItem(Center, x, y) Then Return True
                Next
            End Function
            Public Function GetItem(ByVal Center As Point, ByVal x As Integer, ByVal y As Integer) As MyItem
                Dim Itm As MyItem
                For Each Itm In List
                    If Itm.IsOnItem(Center, x, y) Then Return Itm
                Next
            End Function
            ''' <summary>
            ''' Deep copy: each item is cloned, so the new list shares no MyItem with this one.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim R As New MyItems
                Dim Itm As MyItem

                For Each Itm In List
                    R.Add(DirectCast(Itm.Clone, MyItem))
                Next

                Return R
            End Function

            ''' <summary>
            ''' Me.New runs first so the collection is ready before MySerialiseur restores the items
            ''' as MyItem entries.
            ''' </summary>
            Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                Me.New()
                MySerialiseur.SetValues(Me, info, GetType(MyItem), True, False)
            End Sub
            Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
                MySerialiseur.GetValues(Me, info, GetType(MyItem), True, False)
            End Sub
        End Class
        <Serializable()> _
        Partial Public Class MyItem
            Implements System.ICloneable
            Implements ISerializable

            ''' <summary>
            ''' Anchor of the text box relative to its point: Middle centres the box on the point,
            ''' TopLeft puts the box's top-left corner there, TopRight its top-right corner, and Top
            ''' its top centre.
            ''' </summary>
            Public Enum TypePositionRelative As Integer
                Middle
                TopLeft
                TopRight
                Top
            End Enum

#Region "Proprietes"
            Public ID As String
            ''' <summary>
            ''' Offset of the anchor point from the centre passed to GetBounds.
            ''' </summary>
            Public Relative As Point
            Public mTypPositionRelative As TypePositionRelative
            ''' <summary>
            ''' Text box relative to the anchor, recomputed by Draw from the measured text; before
            ''' the first paint it holds the default or a cloned value.
            ''' </summary>
            Public Bounds As Rectangle
            ''' <summary>
            ''' Source text with macros such as &amp;label, &amp;format, &amp;id and &amp;tab; Texte
            ''' holds the expanded result of the last paint.
            ''' </summary>
            Public MacroTexte As String
            Public Texte As String

            Public F As Font
            Public ColNom As Color
            Public Aligne As StringAlignment
            Public mBack As MyBackground
#End Region

            ''' <summary>
            ''' Defaults: 8-point Arial, black text and a new background.
            ''' </summary>
            Public Sub New()
                F = New Font("Arial", 8)
                ColNom = Color.Black
                mBack = New MyBackground
            End Sub

            ''' <summary>
            ''' Texte is expanded from MacroTexte on every paint. Bounds takes the measured text
            ''' size, placed around the anchor as mTypPositionRelative says, then the background,
            ''' its border and the text are drawn.
            ''' </summary>
            Public Sub Draw(ByVal g As Graphics, ByVal Center As Point, ByVal oRs As MyRapportStatistique)
                Texte = GetTexte(MacroTexte, oRs)
                If Texte Is Nothing Then Exit Sub
                ' Size.Ceiling rounds the measurement up. Example: 50.3 x 13.8 becomes 51 x 14;
                ' with Top this gives Bounds (-25, 0, 51, 14), because \ truncates the integer
                ' division, and with Middle it gives (-25, -7, 51, 14).
                Dim S As Size = Size.Ceiling(g.MeasureString(Texte, F))
                Select Case mTypPositionRelative
                    Case TypePositionRelative.TopLeft
                        Bounds = New Rectangle(0, 0, S.Width, S.Height)
                    Case TypePositionRelative.TopRight
                        Bounds = New Rectangle(-S.Width, 0, S.Width, S.Height)
                    Case TypePositionRelative.Top
                        Bounds = New Rectangle(-S.Width \ 2, 0, S.Width, S.Height)
                    Case Else
                        Bounds = New Rectangle(-S.Width \ 2, -S.Height \ 2, S.Width, S.Height)
                End Select
                ' GetBounds then moves the box by Center plus Relative. Example: Center (100, 50),
                ' Relative (0, -20) and the Middle box above give (75, 23, 51, 14).
                Dim R As Rectangle = GetBounds(Center)
                mBack.Interieur.DrawRectangle(g, R)
                mBack.Bord.DrawRectangle(g, R)
                ' The brush and StringFormat are created on each paint and released by Using;
                ' Aligne sets the horizontal alignment inside the box.
                Using B As New SolidBrush(ColNom), SF As New StringFormat
                    SF.Alignment = Aligne
                    g.DrawString(Texte, F, B, R, SF)
                End Using
            End Sub



            ''' <summary>
            ''' Copies the style and macro text onto R, but not ID, Relative, Texte or Bounds; the
            ''' background is cloned, while the Font object itself is shared.
            ''' </summary>
            Public Sub SetProprietesTo(ByRef R As MyItem)
                R.MacroTexte = Me.MacroTexte
                R.F = Me.F
                R.ColNom = Me.ColNom
                R.mBack = Me.mBack.Clone
                R.Aligne = Me.Aligne
                R.mTypPositionRelative = Me.mTypPositionRelative
            End Sub
            ''' <summary>
            ''' Same copy in the other direction, with the same sharing of the Font.
            ''' </summary>
            Public Sub GetProprietesFromItem(ByRef R As MyItem)
                Me.MacroTexte = R.MacroTexte
                Me.F = R.F
                Me.ColNom = R.ColNom
                Me.mBack = R.mBack.Clone
                Me.Aligne = R.Aligne
                Me.mTypPositionRelative = R.mTypPositionRelative
            End Sub

            ''' <summary>
            ''' One item line of the add script. The macro text is written, not the expanded Texte,
            ''' escaped by SetEchappement, and the colour is written as the name
            ''' GetNearestNamedColor returns for ColNom.
            ''' </summary>
            Public Function GetSyntaxeAddItemProcRAPPORT() As String
                Dim St As String = ""
                St &= " Item Ajouter Id = '" & ID & "'"
                St &= " Texte = '" & MyCodeFonctions.SetEchappement(MacroTexte) & "'"
                St &= " TextColor = " & Base.MyColor.GetNearestNamedColor(ColNom).Name
                St &= " NomPolice = '" & F.Name & "'"
                St &= " TaillePolice = " & F.Size.ToString
                St &= " StylePolice = " & F.Style.ToString
                St &= " X = " & Relative.X.ToString
                St &= " Y = " & Relative.Y.ToString
                St &= " Ancrage = " & mTypPositionRelative.ToString
                St &= " " & mBack.GetSyntaxeCOUCHEMSH("BORD")
                St &= " ; "

                Return St
            End Function
            Public Function GetBounds(ByVal Center As Point) As Rectangle
                Dim RR As Rectangle = Me.Bounds
                RR.Offset(Center.X + Relative.X, Center.Y + Relative.Y)
                Return RR
            End Function
            Public Function IsOnItem(ByVal Center As Point, ByVal x As Integer, ByVal y As Integer) As Boolean
                Dim RR As Rectangle = GetBounds(Center)
                Return RR.Contains(x, y)
            End Function

            ''' <summary>
            ''' Returns Nothing when St or oRs is Nothing. &amp;label falls back to the variable
            ''' name when the label is empty or Nothing, because VB compares "" as equal to Nothing.
            ''' </summary>
            Public Function GetTexte(ByVal St As String, ByVal oRs As MyRapportStatistique) As String
                If St = Nothing Then Return Nothing
                If oRs Is Nothing Then Exit Function
                Dim Res As String = St

                If oRs.V IsNot Nothing Then
                    If oRs.V.Label <> Nothing Then
                        Res = Res.Replace("&label", oRs.V.Label)
                    Else
                        Res = Res.Replace("&label", oRs.V.Nom)
                    End If
                    ' &format takes the variable's own format or "0.0"; the second replacement
                    ' below covers the case with no variable, so no &format remains when Stat's
                    ' macros are applied.
                    If oRs.V.mFormat = Nothing Then
                        Res = Res.Replace("&format", "0.0")

                    Else
                        Res = Res.Replace("&format", oRs.V.mFormat)
                    End If

                End If
                Res = Res.Replace("&format", "0.0")

                If oRs.V IsNot Nothing Then Res = Res.Replace("&variable", oRs.V.Nom)

                ' Stat's macros run after &label, &format and &variable are replaced; &id and &tab
                ' follow, and RemplaceFormat runs last on the result.
                Res = oRs.Stat.GetTexte(Res)



                Res = Res.Replace("&id", ID)
                Res = Res.Replace("&tab", vbTab)
                Res = RemplaceFormat(Res)

                Return Res
            End Function

            ''' <summary>
            ''' Full copy including ID, Relative, Texte and Bounds; the Font is cloned here, unlike
            ''' in SetProprietesTo.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Dim R As New MyItem
                R.ID = ID
                R.Relative = Me.Relative
                R.MacroTexte = MacroTexte
                R.Texte = Texte
                R.F = DirectCast(F.Clone, Font)
                R.ColNom = Me.ColNom
                R.mBack = Me.mBack.Clone
                R.Aligne = Me.Aligne
                R.mTypPositionRelative = Me.mTypPositionRelative
                R.Bounds = Me.Bounds

                Return R
            End Function
            ''' <summary>
            ''' Me.New first sets the default font, colour and background, so the object is complete
            ''' before MySerialiseur restores its fields.
            ''' </summary>
            Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                Me.New()
                MySerialiseur.SetValues(Me, info)
            End Sub
            Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
                MySerialiseur.GetValues(Me, info)
            End Sub
        End Class


#End Region

        ''' <summary>
        ''' The field initialisers and Me.New run before MySerialiseur.SetValues fills in the stored
        ''' values.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()
            MySerialiseur.SetValues(Me, info)
        End Sub
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info)
        End Sub
    End Class
End Namespace
