' Loads one or several series into a temporary table file, shows that file in the table control DC
' for editing, and on OK rebuilds series from the table's columns and rows. Each constructor
' declares one variable per series, writes one row per value index, then calls RempliFin, so the
' file is complete before Load opens it in DC. Closing closes DC and the table, then deletes the
' file. Export and properties requests from DC are raised again as this form's own events, and
' compile and copy requests go to Fonctions.EventRaiser.
Option Strict On
Option Explicit On

Imports Selrazo.Data
Imports Selrazo.Parseur

Namespace Formes.Proprietes
Partial Public Class DataSerie
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Table behind the grid; its file comes from GetFreeFile in the constructor and is deleted
    ''' when the form closes.
    ''' </summary>
    Private mTa As MyTable
    ''' <summary>
    ''' After OK this is the last series rebuilt by SetSerie, or an empty series when the table has
    ''' no variables.
    ''' </summary>
    Public mSerie As MySerie
    Public mCanChangeRows As Boolean = True
    Public mCanChangeCols As Boolean = True

    Public Sub New(ByVal serie As MySerie)
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        Dim Fic As String = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "Serie", ".selrazo")
        mTa = New MyTable()
        mTa.NouveauFichier = Fic
        Dim v As New Parseur.MyVariables
        ' Only non-numeric types pass GetMaxlength, which gives the column a width for the longest
        ' value.
        If Parseur.MyVariable.IsTypeNumeric(serie.Type) Then
            v.Add(serie.Nom, serie.Type, serie.Format, serie.Label)
        Else
            v.Add(serie.Nom, serie.Type, serie.Format, serie.Label, serie.GetMaxlength())
        End If
        mTa.InitTab(v)
        ' The single variable v(0) is reused as a row buffer: each value is written into it and
        ' RempliTab appends it as one row.
        For i As Integer = 0 To serie.Count - 1
            Dim val As MyValue = serie(i)
            v(0).Valeur = CStr(val.Valeur)
            mTa.RempliTab(v, False, True)
        Next
        mTa.RempliFin()
        AddHandler DC.Proprietes, AddressOf DC_Proprietes
        AddHandler DC.Exporter, AddressOf DC_Exporter
    End Sub

    Public Sub New(ByVal series As MySerieS)
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        Dim Fic As String = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "Serie", ".selrazo")
        Dim i As Integer
        ' Series are stored in the collection's enumeration order, and that order fixes the column
        ' order.
        Dim s(series.Count - 1) As MySerie

        i = 0
        For Each kvp As System.Collections.DictionaryEntry In series
            s(i) = CType(kvp.Value, MySerie)
            i += 1
        Next

        mTa = New MyTable()
        mTa.NouveauFichier = Fic
        Dim v As New Parseur.MyVariables
        For i = 0 To s.Length - 1
            Dim ser As MySerie = s(i)
            If Parseur.MyVariable.IsTypeNumeric(ser.Type) Then
                v.Add(ser.Nom, ser.Type, ser.Format, ser.Label)
            Else
                v.Add(ser.Nom, ser.Type, ser.Format, ser.Label, ser.GetMaxlength())
            End If
        Next

        mTa.InitTab(v)
        ' The row count comes from the first series, and Item(j) is read on every other series for
        ' each row, so none of them may be shorter.
        For j As Integer = 0 To s(0).Count - 1
            For i = 0 To s.Length - 1
                Dim val As MyValue = s(i).Item(j)
                v(i).Valeur = CStr(val.Valeur)
            Next
            mTa.RempliTab(v, False, True)
        Next

        mTa.RempliFin()
        AddHandler DC.Proprietes, AddressOf DC_Proprietes
        AddHandler DC.Exporter, AddressOf DC_Exporter
    End Sub

    Private Sub DonneesSelection_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Opens the file the constructor filled, so this must run after RempliFin.
        DC.OuvreDonnees(mTa.Fichier)
    End Sub

    Private Sub DonneesSelection_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        DC.Close()
        mTa.CloseTable()
        Try
            ' A failed delete is ignored, so the form still closes when the file is locked or
            ' already gone.
            IO.File.Delete(mTa.Fichier)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        SetSerie()
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub


    Private Sub SetSerie()
        mTa.Fichier = mTa.Fichier
        If mTa.mVariables.Count > 0 Then
            mSeries = New MySeries
            For i As Integer = 0 To mTa.mVariables.Count - 1
                Dim v As MyVariable = mTa.mVariables(i)
                mSerie = New MySerie
                mSerie.Nom = v.Nom
                mSerie.Type = v.mType
                mSerie.Label = v.Label
                mSerie.mFormat = v.mFormat
                mSeries.Add(mSerie)
            Next
            ' Rows are numbered 1 to N. RecupLigneTexte gives one string per variable in variable
            ' order, so val(i) belongs to the series named by mVariables(i).
            For j As Integer = 1 To mTa.N
                Dim val() As String = mTa.RecupLigneTexte(j)
                For i As Integer = 0 To mTa.mVariables.Count - 1
                    Dim v As MyVariable = mTa.mVariables(i)
                    mSerie = mSeries(v.Nom)
                    mSerie.Add(val(i))
                Next
            Next
        Else
            mSerie = New MySerie
            mSeries = New MySeries
        End If
    End Sub

    Public mSeries As MySeries

    ''' <summary>
    ''' The table control's export and properties requests are passed on, as the other table
    ''' windows do; this dialog acts on neither itself.
    ''' </summary>
    Public Event ExporterTable(ByVal Path As String)
    Public Event ProprietesTable(ByVal Path As String)

    Private Sub DC_Exporter(ByVal Path As String)
        RaiseEvent ExporterTable(Path)
    End Sub

    Private Sub DC_Proprietes(ByVal Path As String)
        RaiseEvent ProprietesTable(Path)
    End Sub

    Private Sub DC_CompileSilent(ByVal StrCode As String, ByVal Silent As Boolean) Handles DC.CompileSilent
        ' The third argument is always True when the compile request comes from this dialog.
        Fonctions.EventRaiser.onCompile(StrCode, Silent, True)
        mTa.Fichier = mTa.Fichier
    End Sub

    Private Sub DC_CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String) Handles DC.CopieFicSansDecomp
        Fonctions.EventRaiser.onCopieFicSansDecomp(TabIn, TabOut, KeepVars)
    End Sub

End Class
End Namespace
