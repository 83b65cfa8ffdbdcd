' Filters the areas of a loaded map on a test against one attribute and writes the areas that pass
' to a new outline file. On load, the map's variables are cloned into Vars and listed. Clicking a
' row fills in the variable name and a sample value. The save button checks the three inputs and
' then calls SauveFond. SauveFond copies the passing areas and their table rows. Save then reloads
' each kept area's points from the .msh beside the current table and writes them as polygons.
Imports System.IO
Imports System.IO.Directory
Imports System.IO.Path

Imports Microsoft.VisualBasic

Imports SELRAZO.Config
Imports SELRAZO.Config.Déclarations

Imports SELRAZO.Geocodage
Imports SELRAZO.Geocodage.Déclarations


Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.MyVariable

Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Objets.Polygones
Imports SELRAZO.Carte.Base.Variables


Imports SELRAZO.Carte.Téléchargement.Déclarations

Imports SELRAZO.Carte.Formats.MSH

Imports SELRAZO.Carte.Legende
Imports SELRAZO.Carte.Themes
Imports SELRAZO.Carte.Legende.Déclarations
Imports SELRAZO.Carte.Themes.Déclarations
Imports SELRAZO.Carte.Formes.Déclarations
Imports SELRAZO.Data

Namespace Formes.Fonds
''' <summary>
''' Dialog that keeps only the areas of mCarte whose value for one variable passes the chosen test,
''' and writes them as a new .msh outline with a .selrazo table beside it.
''' </summary>
Public Class FondFiltre
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Working copy of the map's variables, filled only at Load. If the map has no variables it
    ''' stays empty, and so does the list.
    ''' </summary>
    Private Vars As New SELRAZO.Carte.Base.Variables.MyVariables

    'Parent=Carte
    Public mCarte As mycartes

    ''' <summary>
    ''' Only the map reference is stored here. Its variables are read in the Load handler, so the
    ''' map must be set before the form is shown.
    ''' </summary>
    Public Sub New(ByVal Cs As mycartes)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()

        Me.mCarte = Cs

    End Sub

    Private Sub MMTListeVariablesPolygones_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.mCarte.Variables IsNot Nothing Then
            Me.Vars = Me.mCarte.Variables.Clone
            ListeVariables()
        End If

    End Sub

    ''' <summary>
    ''' Walks every row and acts on each selected one. SetValeurTest receives the Vars index and
    ''' uses it as a ListVar row index, which relies on rows being added in Vars order.
    ''' </summary>
    Private Sub ListVar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListVar.Click
        Dim i As Integer
        For i = 0 To Me.ListVar.Items.Count - 1
            Dim IndiceVar As Integer
            Dim V As SELRAZO.Carte.Base.Variables.MyVariable
            If Me.ListVar.Items(i).Selected Then

                IndiceVar = Me.Vars.IndiceVariable(Me.ListVar.Items(i).Text)
                Me.SetValeurTest(IndiceVar)
                V = Me.Vars.Item(IndiceVar)
                If V IsNot Nothing Then
                    ' VAR and Var name the same control, since Visual Basic ignores case.
                    ' SauveFond later looks up the variable by this text.
                    Me.VAR.Text = V.Nom
                End If

            End If
        Next i
    End Sub

    ''' <summary>
    ''' Only emptiness is checked here. An unknown variable, a path without an extension or a value
    ''' that does not parse is not caught at this point; it only makes SauveFond or FiltreOK do
    ''' nothing.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        If Me.Fic.Text = "" Then
            MsgBox("Vous devez spécifier un fichier pour la sauvegarde", MsgBoxStyle.Information, "Attention")
            Exit Sub
        ElseIf Me.Var.Text = "" Then
            MsgBox("Vous devez spécifier une variable pour le filtre", MsgBoxStyle.Information, "Attention")
            Exit Sub
        ElseIf Me.Value.Text = "" Then
            MsgBox("Vous devez spécifier une valeur pour le filtre", MsgBoxStyle.Information, "Attention")
            Exit Sub

        End If
        Me.SauveFond()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim Sav As New SELRAZO.Windows.Forms.Librairies.SaveFile()

        Sav.InitialDirectory = SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        Sav.Filter = "Fichier de formes Cynorel (*.msh)|*.MSH"
        Sav.IsValideNameCouche = True
        If Sav.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Me.Fic.Text = Sav.FileName
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the columns and rows from Vars. Only variables of type "N" (image 0) or "C" (image
    ''' 1) are added; any other type gets no row. The function always returns Nothing.
    ''' </summary>
    Private Function ListeVariables()
        Dim i As Integer
        Dim Lab2, Color As String

        Me.ListVar.Columns.Clear()


        Me.ListVar.BeginUpdate()
        Me.ListVar.Items.Clear()
        Me.ListVar.Columns.Add("Variables", 100, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add("Type", 50, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add("Format", 50, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add("Label", 150, HorizontalAlignment.Left)

        Dim NomIdVar As String = ""
        ' An mIDIndex of -1 means no identifier variable. The name comes from the table's own
        ' variables, not from Vars, and the matching row is drawn in red.
        If Me.mCarte.mIDIndex > -1 Then
            NomIdVar = Me.mCarte.TableSELRAZO.mVariables.Item(Me.mCarte.mIDIndex).Nom
        End If

        For i = 0 To Me.Vars.Count - 1
            Dim Item As ListViewItem
            Lab2 = Me.Vars.Item(i).Nom
            Item = New ListViewItem(Lab2)
            If Lab2 = NomIdVar Then
                Item.ForeColor = System.Drawing.Color.Red
            End If
            Color = Me.Vars.Item(i).mType.ToString
            Item.SubItems.Add(Color)
            Item.SubItems.Add(Me.Vars.Item(i).mFormat)
            Item.SubItems.Add(Me.Vars.Item(i).Label)
            If Color = "N" Then
                Me.ListVar.Items.Add(Item).ImageIndex = 0
            ElseIf Color = "C" Then
                Me.ListVar.Items.Add(Item).ImageIndex = 1
            End If

        Next i
        Me.ListVar.EndUpdate()

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns True when every area has a distinct value in this variable's column. With values
    ''' "A", "B", "A" it returns False at the third area. It also returns False, the Boolean
    ''' default, when the map is empty, the table is missing or the variable is unknown.
    ''' </summary>
    Private Function IsIDVar(ByVal V As SELRAZO.Carte.Base.Variables.MyVariable) As Boolean
        Dim IndiceVar As Integer
        Dim Isic As Integer
        Dim Valeurs As ArrayList
        If Me.mCarte.Count > 0 And Me.mCarte.TableSELRAZO IsNot Nothing Then
            If Me.mCarte.Variables.VariableExiste(V.Nom) Then
                Dim C As MyCarte
                IndiceVar = Me.mCarte.Variables.IndiceVariable(V.Nom)
                Valeurs = New ArrayList
                For Isic = 0 To Me.mCarte.Count - 1
                    C = Me.mCarte.Item(Isic)
                    ' Table columns are offset by one from variable indices, so variable 0 is read
                    ' from column 1.
                    Dim Vbis As String = Me.mCarte.TableSELRAZO.Cell(C.IndexPostionDansFichier, IndiceVar + 1)
                    If Valeurs.Contains(Vbis) Then
                        Return False
                    Else
                        Valeurs.Add(Vbis)
                    End If
                Next
                Valeurs.Clear()
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Makes the variable the map's identifier, then copies each area's cell into its Identifiant.
    ''' The function has no Return, so it always gives False.
    ''' </summary>
    Private Function SetIDVar(ByVal V As SELRAZO.Carte.Base.Variables.MyVariable) As Boolean
        Dim IndiceVar As Integer
        Dim Isic As Integer
        If Me.mCarte.Count > 0 And Me.mCarte.TableSELRAZO IsNot Nothing Then
            If Me.mCarte.Variables.VariableExiste(V.Nom) Then
                Dim C As MyCarte
                IndiceVar = Me.mCarte.Variables.IndiceVariable(V.Nom)
                Me.mCarte.SetIDIndex(IndiceVar)
                For Isic = 0 To Me.mCarte.Count - 1
                    C = Me.mCarte.Item(Isic)
                    Dim Vbis As String = Me.mCarte.TableSELRAZO.Cell(C.IndexPostionDansFichier, IndiceVar + 1)
                    Me.mCarte.Item(Isic).Identifiant = Vbis
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Any failure, such as an out-of-range row or an unknown name, is swallowed and ValTest keeps
    ''' its previous text.
    ''' </summary>
    Private Sub SetValeurTest(ByVal Index As Integer)
        Try
            Dim MAV As SELRAZO.Carte.Base.Variables.MyVariable = Me.Vars.Variable(Me.ListVar.Items(Index).Text)
            Me.ValTest.Text = MAV.Valeur
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing, without any message, when the map is empty, the table is missing, the variable
    ''' is unknown, or the path has no dot after its first character ("zone" or ".msh").
    ''' </summary>
    Private Function SauveFond()
        If Me.mCarte.Count > 0 And Me.mCarte.TableSELRAZO IsNot Nothing Then
            If Me.mCarte.Variables.VariableExiste(Me.VAR.Text) Then
                If Me.Fic.Text.IndexOf(".") > 0 Then
                    ' Strips the last extension: "C:\a.b\zone.msh" gives "C:\a.b\zone", and the
                    ' table goes to "C:\a.b\zone.selrazo".
                    Dim RepertoireDest As String = Me.Fic.Text.Substring(0, Me.Fic.Text.LastIndexOf("."))
                    Dim i As Integer
                    Dim TaSELRAZO As New Data.MyTable
                    ' The new table takes the destination's base name and the same attribute
                    ' variables as the current table.
                    TaSELRAZO.NouveauFichier = RepertoireDest & ".selrazo"
                    TaSELRAZO.InitTab(Me.mCarte.TableSELRAZO.VariablesAttributs)
                    Dim Cs As New mycartes
                    Dim IndiceVar As Integer = Me.mCarte.Variables.IndiceVariable(Me.VAR.Text)
                    ' The type used for the test comes from the cloned Vars, while the column
                    ' index comes from the map's own variables.
                    Dim V As SELRAZO.Carte.Base.Variables.MyVariable = Me.Vars.Variable(Me.VAR.Text)
                    Dim Parseur As SELRAZO.Parseur.MyVariables = Me.mCarte.TableSELRAZO.VariablesAttributs

                    ' With matching encodings, rows are copied raw. Otherwise each row goes
                    ' through its text values and the shared Parseur before being appended.
                    If Me.mCarte.TableSELRAZO.EncodeIN.Equals(TaSELRAZO.EncodeOUT) Then
                        For i = 0 To Me.mCarte.Count - 1
                            Dim C As MyCarte = CType(Me.mCarte.Item(i).Clone, MyCarte)
                            Dim o As String = Me.mCarte.TableSELRAZO.Cell(C.IndexPostionDansFichier, IndiceVar + 1)
                            If Me.FiltreOK(o, V.mType) Then
                                Dim j, k As Integer
                                For j = 0 To C.mPts.Count - 1
                                    Dim P As MyPoint = C.mPts.Item(j)

                                    For k = 0 To P.mOp.Length - 1
                                        ' Rewrites the clone's mOp entries with
                                        ' GetReelCoordonneesFromPTPBox. Save later replaces mPts
                                        ' with points read from the source file.
                                        P.mOp(k) = Me.mCarte.GetReelCoordonneesFromPTPBox(P.mOp(k).ToPointF)
                                    Next
                                Next
                                Cs.Add(C, False)
                                TaSELRAZO.RempliBrut(Me.mCarte.TableSELRAZO.RecupLigne(C.IndexPostionDansFichier))
                            End If
                        Next
                    Else
                        For i = 0 To Me.mCarte.Count - 1
                            Dim C As MyCarte = CType(Me.mCarte.Item(i).Clone, MyCarte)
                            Dim o As String = Me.mCarte.TableSELRAZO.Cell(C.IndexPostionDansFichier, IndiceVar + 1)
                            If Me.FiltreOK(o, V.mType) Then
                                Dim j, k As Integer
                                For j = 0 To C.mPts.Count - 1
                                    Dim P As MyPoint = C.mPts.Item(j)

                                    For k = 0 To P.mOp.Length - 1
                                        P.mOp(k) = Me.mCarte.GetReelCoordonneesFromPTPBox(P.mOp(k).ToPointF)
                                    Next
                                Next
                                Cs.Add(C, False)
                                Dim TValues() As String = Me.mCarte.TableSELRAZO.RecupLigneTexte(C.IndexPostionDansFichier)
                                ' Parseur is the source table's own VariablesAttributs, so each
                                ' row overwrites the values set by the previous one.
                                Parseur.SetValues(TValues)
                                TaSELRAZO.RempliTab(Parseur, True)
                            End If
                        Next
                    End If

                    ' Called once, after all rows are appended and before the outline is written.
                    ' The identifier index of the new collection is built from the kept areas
                    ' only.
                    TaSELRAZO.RempliFin()
                    Cs.ConstruitIDIndex()

                    Me.Save(Cs, Me.Fic.Text)
                    Me.Info.Text = RepertoireDest & vbCrLf & "est créé"
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Exits without a message when there are no areas, the table is missing, or the table file or
    ''' the .msh beside it does not exist.
    ''' </summary>
    Private Sub Save(ByVal Cs As MyCartes, ByVal Path As String)
        If Cs Is Nothing Then Exit Sub
        If Cs.Count = 0 Then Exit Sub
        Dim Source As New MyMSH
        If Me.mCarte.TableSELRAZO Is Nothing Then
            Exit Sub
        End If
        If Not File.Exists(Me.mCarte.TableSELRAZO.Fichier) Then
            Exit Sub
        End If
        Dim myFile As New FileInfo(Me.mCarte.TableSELRAZO.Fichier)
        ' The source outline must sit beside the table with the same base name:
        ' "D:\data\com.selrazo" gives "D:\data\com.msh".
        Dim FileSrc As String = myFile.DirectoryName & "\" & myFile.Name.Substring(0, myFile.Name.LastIndexOf(".")) & ".msh"
        If Not File.Exists(FileSrc) Then
            Exit Sub
        End If
        ' The file is opened with the map's projection before any points are read. Each kept area
        ' is then matched to its source geometry by IndexPostionDansFichier, and Source is
        ' disposed only after the loop.
        Source.GetFileInfoAlaVolee(FileSrc, Me.mCarte.mProjection)
        Dim c As MyCarte
        For Each c In Cs
            c.mPts = Source.GetPointsCarte(c.IndexPostionDansFichier)
        Next
        Source.Dispose()

        ' Bounds are recomputed from the reloaded points before the write.
        Cs.SetOrigineBounds()

        Dim DEST As New MyMIGtoMSH
        ' Progress text from the writer is shown in the Info label while saving.
        AddHandler DEST.Infolog, AddressOf onInfolog
        Try
            ' The writer gets the path without its extension. For example, "C:\out\zone.msh"
            ' becomes "C:\out\zone". Any error is shown in a message rather than passed up.
            DEST.Save(Path.Substring(0, Path.LastIndexOf(".")), Cs, MyMIGtoMSH.ShapesEnum.Polygon, False)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Avertissement")
        End Try
    End Sub


    ''' <summary>
    ''' A "C" variable is compared as text, so with "&lt;" the value "10" is below "9". Any other
    ''' type has commas replaced by dots and is parsed in the invariant culture: "12,5" against
    ''' "&gt;= 10" gives 12.5 &gt;= 10, which is True. A value that does not parse gives False.
    ''' </summary>
    Public Function FiltreOK(ByVal Valeur As String, ByVal T As SELRAZO.Parseur.MyVariable.TypeDeVariable) As Boolean
        Dim Arg1 As Object
        Dim Arg2 As Object
        If T = TypeDeVariable.C Then
            Arg1 = Valeur
            Arg2 = Me.Value.Text
        Else
            Try
                Arg1 = Double.Parse(Valeur.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
                Arg2 = Double.Parse(Me.Value.Text.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
            Catch ex As Exception
                Return False
            End Try
        End If
        ' The operator text must match exactly. An unknown operator, or a failed comparison, falls
        ' through to the Boolean default, False.
        Select Case Me.Op.Text
            Case "="
                If Arg1 = Arg2 Then
                    Return True
                End If
            Case ">="
                If Arg1 >= Arg2 Then
                    Return True
                End If
            Case "<="
                If Arg1 <= Arg2 Then
                    Return True
                End If
            Case ">"
                If Arg1 > Arg2 Then
                    Return True
                End If
            Case "<"
                If Arg1 < Arg2 Then
                    Return True
                End If
            Case "<>"
                If Arg1 <> Arg2 Then
                    Return True
                End If
            Case Else
        End Select
    End Function

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        ' Setting DialogResult closes the dialog when it is shown modally.
        Me.DialogResult = DialogResult.OK
    End Sub
    Private Sub onInfolog(ByVal Info As String)
        Me.Info.Text = Info
    End Sub

End Class
End Namespace
