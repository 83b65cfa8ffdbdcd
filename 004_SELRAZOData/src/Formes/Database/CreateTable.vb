' A tool window for one database table, with buttons that open dialogs to edit its structure, data
' and primary key, or to rebuild its indexes. Every handler works on the single table object kept
' in mDT. After each action it assigns that table to DTProp.DT again, so the property display is
' set from the table's current state. Changed is raised after the primary-key dialog and after a
' structure edit that returned variables.
Namespace Formes.Database
Public Class CreateTable : Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' Set once in the constructor. The dialogs and DTProp all share this same object.
    ''' </summary>
    Private mDT As Selrazo.Data.Database.MyDatabaseTable
    Public Sub New(ByVal DT As Selrazo.Data.Database.MyDatabaseTable)
        MyBase.New()
        Me.InitializeComponent()
        Me.mDT = DT
        ' The window title comes from the table name only when a table was given.
        If DT IsNot Nothing Then
            Me.Text = DT.TableName
        End If
    End Sub
    Public Event Changed()

#Region "Evenements de form -----------------------"

    Private Sub StructureVars_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim PK As Selrazo.Data.Database.MyPrimaryKey = Me.mDT.GetPrimaryKey
        ' With no primary key, the box keeps its designer text.
        If PK IsNot Nothing Then
            Me.PrimaryKey.Text = PK.ToString
        End If
        Me.DTProp.DT = Me.mDT

    End Sub
#End Region

#Region "Click des boutons --------------------------------"
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim Form As New Selrazo.Data.Formes.Database.CreateStructure(Me.mDT.DataBase, Me.mDT)
        If (Form.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
            ' Changed fires only on OK with at least one entry in Form.Vars, but DTProp is
            ' refreshed on any OK.
            If (Form.Vars.Count > 0) Then
                RaiseEvent Changed()
            End If
            DTProp.DT = Me.mDT
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Form As New Formes.Database.DatabaseDonnees(Me.mDT, Me.mDT.TableName)
        Form.ShowDialog()
        DTProp.DT = Me.mDT
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim PK As Selrazo.Data.Database.MyPrimaryKey
        Dim Form As New Formes.Database.DatabasePrimary(Me.mDT)
        Form.ShowDialog()
        ' The key is read again because the dialog may change or remove it. An empty box shows a
        ' removed key.
        PK = Me.mDT.GetPrimaryKey
        If PK IsNot Nothing Then
            Me.PrimaryKey.Text = PK.ToString
        Else
            Me.PrimaryKey.Text = ""
        End If
        ' This fires whatever result the dialog closed with.
        RaiseEvent Changed()
        DTProp.DT = Me.mDT
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.Close()
    End Sub
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        Me.mDT.ReconstruireIndexs()
        DTProp.DT = Me.mDT
    End Sub
#End Region


End Class
End Namespace
