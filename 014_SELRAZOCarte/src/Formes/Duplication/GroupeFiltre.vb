' A tool window that builds a named group of map zones by filtering on one variable. On load it
' clones the map's variables and fills the list view, and clicking a row copies that variable's
' name into the variable box. The create button checks that a group name, a variable and a value
' are all filled in. CreeGroupeZones then removes the group name from every zone that already has
' it and adds it back to each zone whose table cell passes FiltreOK for the chosen operator and
' value.
Imports System.Windows.Forms
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Base

Namespace Formes.Duplication

Partial Public Class GroupeFiltre
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' Vars holds a clone taken at load, so the list and the type lookups read a copy. The table
    ''' column index still comes from mCarte.Variables.
    ''' </summary>
    Private Vars As New MyVariables
    Public mCarte As MyCartes

    Public Sub New(ByVal Cs As MyCartes)
        Me.InitializeComponent()
        mCarte = Cs
    End Sub

    Private Sub MMTListeVariablesPolygones_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' If the map has no variables, Vars stays empty and the list is not filled.
        If mCarte.Variables Is Nothing = False Then
            Me.Vars = mCarte.Variables.Clone
            ListeVariables()
        End If

    End Sub

    Private Sub ListVar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ListVar.Click
        Dim I As Int32, Num As Int32
        Dim v As MyVariable
        ' When several rows are selected, the last selected one wins, because each selected row
        ' overwrites VAR.Text.
        For I = 0 To Me.ListVar.Items.Count - 1
            If Me.ListVar.Items(I).Selected Then
                Num = Me.Vars.IndiceVariable(ListVar.Items(I).Text)
                v = Me.Vars.Item(Num)
                If v Is Nothing = False Then
                    Me.VAR.Text = v.Nom
                End If
            End If
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        If Me.NomGr.Text = "" Then
            MsgBox("Vous devez spécifier un nom de groupe", MsgBoxStyle.Information, "Attention")
        ElseIf Me.VAR.Text = "" Then
            MsgBox("Vous devez spécifier une variable pour le filtre", MsgBoxStyle.Information, "Attention")
        ElseIf Me.Value.Text = "" Then
            MsgBox("Vous devez spécifier une valeur pour le filtre", MsgBoxStyle.Information, "Attention")
        Else
            CreeGroupeZones()
        End If
    End Sub

    Private Sub ListeVariables()
        Dim I As Int32
        Dim CurrentItem As ListViewItem, TXTForme As String, NomVar As String
        Dim NomZone As String = ""

        Me.ListVar.Columns.Clear()
        Me.ListVar.BeginUpdate()

        Me.ListVar.Items.Clear()
        Me.ListVar.Columns.Add("Variables", 100, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add("Type", 50, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add("Format", 50, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add("Label", 150, HorizontalAlignment.Left)

        ' The variable at mIDIndex is drawn in red. A negative index leaves NomZone empty, so no
        ' row is marked.
        If mCarte.mIDIndex > -1 Then NomZone = mCarte.TableSELRAZO.mVariables(mCarte.mIDIndex).Nom
        For I = 0 To Me.Vars.Count - 1
            NomVar = Me.Vars(I).Nom
            CurrentItem = New ListViewItem(NomVar)
            If NomVar = NomZone Then CurrentItem.ForeColor = Color.Red
            TXTForme = Me.Vars(I).mType.ToString
            CurrentItem.SubItems.Add(TXTForme)
            CurrentItem.SubItems.Add(Me.Vars(I).mFormat)
            CurrentItem.SubItems.Add(Me.Vars(I).Label)
            ' A row whose type text is neither "N" nor "C" is built but never added, so it cannot
            ' be picked.
            If TXTForme = "N" Then
                Me.ListVar.Items.Add(CurrentItem).ImageIndex = 0
            ElseIf TXTForme = "C" Then
                Me.ListVar.Items.Add(CurrentItem).ImageIndex = 1
            End If
        Next
        Me.ListVar.EndUpdate()
    End Sub

    Private Sub CreeGroupeZones()
        Dim I As Int32, Num As Int32
        Dim ColonneV As Int32
        Dim v As MyVariable
        Dim T As String
        Dim Z As MyCarte

        'Si le groupe de zones existe déjà, on le retire des zones
        If mCarte.Count > 0 And mCarte.TableSELRAZO Is Nothing = False Then
            If mCarte.Variables.VariableExiste(Me.VAR.Text) Then
                If mCarte.GRExiste(Me.NomGr.Text) Then
                    For Each Z In mCarte
                        If Z.Groupes.Contains(Me.NomGr.Text) Then
                            Z.Groupes.Remove(Me.NomGr.Text)
                        End If
                    Next
                End If

                ColonneV = mCarte.Variables.IndiceVariable(Me.VAR.Text)
                v = Me.Vars.Variable(Me.VAR.Text)
                For I = 0 To mCarte.Count - 1
                    Z = mCarte.Item(I)
                    ' Table columns are offset by one from variable indices, so the variable at
                    ' index 0 is read from column 1. The row is the zone's
                    ' IndexPostionDansFichier.
                    T = mCarte.TableSELRAZO.Cell(Z.IndexPostionDansFichier, ColonneV + 1)
                    ' Zones that fail the filter stay outside the group, so running again with a
                    ' new filter replaces the old membership rather than adding to it.
                    If FiltreOK(T, v.mType) Then
                        Z.Groupes.Add(Me.NomGr.Text)
                    End If
                Next
                Me.Info.Text = "Le groupe de zones " & Me.NomGr.Text & " est créé"
            End If
        End If
    End Sub

    Public Function FiltreOK(ByVal Valeur As String, ByVal T As SELRAZO.Parseur.MyVariable.TypeDeVariable) As Boolean
        Dim V As Object, Vf As Object
        ' Variables of type C compare as text. Other types parse both sides as Double after
        ' turning commas into dots, so "3,5" and "3.5" both give 3.5.
        If T = SELRAZO.Parseur.MyVariable.TypeDeVariable.C Then
            V = Valeur
            Vf = Me.Value.Text
        Else
            Try
                V = Double.Parse(Valeur.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
                Vf = Double.Parse(Me.Value.Text.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
            Catch ex As Exception
                ' A cell or filter value that does not parse makes the zone fail the filter
                ' instead of raising an error.
                Return False
            End Try
        End If
        ' Any operator text outside these six returns False for every zone, which leaves the group
        ' empty.
        Select Case Me.Op.Text
            Case "=" : If V = Vf Then Return True
            Case ">=" : If V >= Vf Then Return True
            Case "<=" : If V <= Vf Then Return True
            Case ">" : If V > Vf Then Return True
            Case "<" : If V < Vf Then Return True
            Case "<>" : If V <> Vf Then Return True
        End Select
        Return False
    End Function

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Shows a status message in the same Info label that CreeGroupeZones writes to on success.
    ''' </summary>
    Private Sub onInfolog(ByVal Info As String)
        Me.Info.Text = Info
    End Sub
End Class
End Namespace
