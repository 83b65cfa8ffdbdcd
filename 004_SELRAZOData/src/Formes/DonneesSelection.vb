' Shows the data of one table through the DC control. The control opens the table's file on load.
' On closing, the control is closed first and then the table. The form handles nothing itself for
' export, properties, compilation or copying. It re-raises each DC event as its own event with the
' same arguments, so the owning code must subscribe to do that work.
Imports System.ComponentModel

Namespace Formes
Partial Public Class Donnees
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Private mTa As MyTable
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean)
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
    Public Event ExporterTable(ByVal Path As String)
    Public Event ProprietesTable(ByVal Path As String)

    ''' <summary>
    ''' Titre only sets the caption; the table is kept for load and close.
    ''' </summary>
    Public Sub New(ByVal Ta As MyTable, ByVal Titre As String)
        MyBase.New()
        InitializeComponent()
        mTa = Ta
        Me.Text = Titre
    End Sub

    Private Sub DonneesSelection_Load(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles MyBase.Load
        DC.OuvreDonnees(mTa.Fichier)
    End Sub

    Private Sub DonneesSelection_Closing(ByVal sender As Object, _
            ByVal e As System.ComponentModel.CancelEventArgs) _
            Handles MyBase.Closing
        ' The control is closed before the table it reads from is closed.
        DC.Close()
        mTa.CloseTable()
    End Sub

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
