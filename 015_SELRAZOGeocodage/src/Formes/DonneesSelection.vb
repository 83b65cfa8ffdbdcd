Imports Selrazo.Data
Imports System.ComponentModel
Namespace Formes
Partial Public Class Donnees

    'Fenêtre pour la sélection d'un zone par seléection de points
    'Utilise DonneeControl


    'Une données par fen car charger une table à chaque selection et rendre
    'ma possibilité d'avoir plusieurs tables ouvertes à la fois

    Private mTa As MyTable


    ''' <summary>
    ''' Ta must not be Nothing, since Load and Closing both use it. This window takes ownership of
    ''' the table and closes it.
    ''' </summary>
    Public Sub New(ByVal Ta As MyTable, ByVal Titre As String)
        InitializeComponent()
        mTa = Ta
        Me.Text = Titre
    End Sub

    Private Sub DonneesSelection_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The grid loads the table's file only when the form loads, not in the constructor.
        DC.OuvreDonnees(mTa.Fichier)
    End Sub

    ''' <summary>
    ''' The grid is closed before the table it reads from.
    ''' </summary>
    Private Sub DonneesSelection_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        DC.Close()
        mTa.CloseTable()
    End Sub

    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean)
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
    Public Event ExporterTable(ByVal Path As String)
    Public Event ProprietesTable(ByVal Path As String)

    ''' <summary>
    ''' Grid requests are passed on unchanged for the host to handle.
    ''' </summary>
    Private Sub DC_Exporter(ByVal Path As String) Handles DC.Exporter
        RaiseEvent ExporterTable(Path)
    End Sub
    Private Sub DC_Proprietes(ByVal Path As String) Handles DC.Proprietes
        RaiseEvent ProprietesTable(Path)
    End Sub
    Private Sub DC_CompileSilent(ByVal StrCode As String, ByVal Silent As Boolean) Handles DC.CompileSilent
        RaiseEvent Compile(StrCode, Silent)
    End Sub
    Private Sub DC_CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String) Handles DC.CopieFicSansDecomp
        RaiseEvent CopieFicSansDecomp(TabIn, TabOut, KeepVars)
    End Sub

End Class

End Namespace
