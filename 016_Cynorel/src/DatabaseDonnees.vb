' Shows one database table in a window. Loading adds the window to the main window's toolbar, adds
' a blank row if the table is empty, and passes the table to DC.OuvreDonnees. Closing closes DC
' and the table, then deletes the table from its database if it was marked temporary. Once closed,
' the window's toolbar button and an entry of Champs.BDDData are removed.
Imports System.ComponentModel
Public Class DatabaseDonnees
    Inherits Selrazo.Windows.Forms.MyForme

#Region "Champs"

    Private mDTTable As Selrazo.Data.Database.MyDatabaseTable
    Private mDBs As Selrazo.Data.Database.MyDatabases = Nothing
    Private mIsTemporaire As Boolean

#End Region

    ''' <summary>
    ''' Window on a table of a database, titled Nom. A temporary table is deleted when the window
    ''' closes.
    ''' </summary>
    Public Sub New(ByVal DT As Selrazo.Data.Database.MyDatabaseTable, ByVal Nom As String, ByVal IsTemporaire As Boolean)
        InitializeComponent()
        mDTTable = DT
        mIsTemporaire = IsTemporaire
        Me.Text = Nom
    End Sub

    Private Sub DonneesSelection_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '---- Mise à jour du menu
        If Champs.Maman IsNot Nothing Then Champs.Maman.ToolStripFenetre.AddButton(Me)
        '---- Chargement des données
        If mDTTable.Table.N = 0 Then
            Dim larow(mDTTable.Table.mVariables.Count - 1) As String
            mDTTable.AddRow(larow)
        End If
        DC.OuvreDonnees(mDTTable)
        DC.Pold.Focus()
    End Sub

    Private Sub DonneesSelection_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        DC.Close()
        ' The table is closed before a temporary table is deleted.
        If mDTTable.Table IsNot Nothing Then
            mDTTable.Table.CloseTable()
            If mIsTemporaire Then
                mDTTable.DataBase.DeleteTABLE(mDTTable.TableName, False, True)
            End If
        End If
    End Sub

    Private Sub BaseDeDonnees_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Removes the entry at the active index, so this window's entry must be the active one.
        Champs.BDDData.Remove(Champs.BDDData.ActiveIndex)
        Champs.Maman.ToolStripFenetre.RemoveButton(Me)
    End Sub


#Region "Propriétés"

    ''' <summary>
    ''' The setter ignores values, so the image key is always DatabaseTable.
    ''' </summary>
    Public Overrides Property ImageString() As String
        Get
            Return "DatabaseTable"
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Overrides ReadOnly Property TypeFenetre() As Selrazo.Windows.Forms.ToolStrip.TypeDeFenetre
        Get
            Return Selrazo.Windows.Forms.ToolStrip.TypeDeFenetre.BaseDeDonneesData
        End Get
    End Property

#End Region

End Class
