' A dialog that creates or edits a database index on one table. On Load it finds the index by mID,
' fills in the key name, ticks the table variables the index already uses and copies them into
' mVars. After Load clears Lock, ticking or unticking a variable in MyListe adds it to mVars or
' removes it. On confirm, CheckKey validates the name and the variable set and creates the index
' object if needed. The index columns are then rebuilt from mVars, the index is built and
' registered, and the index system file is saved.
Imports Selrazo.Data.Database

Namespace Formes.Database
Public Class DatabaseIndex
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Public IX As Index.MyDatabaseIndex
    Public mDB As MyDatabase
    Public mDBTable As MyDatabaseTable
    ''' <summary>
    ''' Stays -1 when the two-argument constructor is used; Load looks the index up by this ID.
    ''' </summary>
    Public mID As Integer = -1
    ''' <summary>
    ''' True until Load finishes, so check changes raised while the list is being filled leave mVars
    ''' untouched.
    ''' </summary>
    Private Lock As Boolean = True
    ''' <summary>
    ''' Variables chosen for the key, in the order they were ticked; on save this becomes the
    ''' index's column order.
    ''' </summary>
    Private mVars As New Selrazo.Parseur.MyVariables

    Sub New(ByVal DB As MyDatabase, ByVal DBTable As MyDatabaseTable)
        MyBase.New()
        'Cet appel est requis par le Concepteur Windows Form
        InitializeComponent()
        mDB = DB
        mDBTable = DBTable
    End Sub


    Sub New(ByVal DB As MyDatabase, ByVal DBTable As MyDatabaseTable, ByVal ID As Integer)
        MyBase.New()
        'Cet appel est requis par le Concepteur Windows Form
        InitializeComponent()
        mDB = DB
        mDBTable = DBTable
        mID = ID
    End Sub
    Private Sub DatabasePrimary_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        IX = mDB.Indexs.Item(mID)

        ' If no index exists under mID, a free key name for the table is proposed; the index
        ' object itself is only created in CheckKey.
        If IX Is Nothing Then
            Dim KeyName As String
            KeyName = mDB.Indexs.GetFreeKeyName(mDBTable.TableName)

            NomCle.Text = KeyName
        Else
            NomCle.Text = IX.KeyName
        End If

        If mDBTable.Table Is Nothing = False Then

            Me.MyListe.Open(mDBTable.Table.mVariables)
            If IX IsNot Nothing Then
                ' Builds a separate list from the index's variables, so ticking and unticking
                ' leaves the IX.mVariables list itself unchanged.
                mVars = New Selrazo.Parseur.MyVariables
                For j As Integer = 0 To IX.mVariables.Count - 1
                    mVars.Add(IX.mVariables(j))
                Next

                'Coche les variables de l'index
                Dim i As Integer
                If IX.IsUnique = True Then
                    For i = 0 To mVars.Count - 1
                        Dim xVar As Parseur.MyVariable
                        xVar = mDBTable.Table.mVariables.Variable(mVars(i).Nom)
                        MyListe.SetCheckedVariable(xVar)
                    Next
                Else
                    ' For a non-unique index the last stored variable is not ticked, though it
                    ' remains in mVars.
                    For i = 0 To mVars.Count - 2
                        Dim xVar As Parseur.MyVariable
                        xVar = mDBTable.Table.mVariables.Variable(mVars(i).Nom)
                        MyListe.SetCheckedVariable(xVar)
                    Next
                End If
                Me.IsUnique.Checked = IX.IsUnique
            End If


        End If


        Lock = False

    End Sub

    Private Sub MyListe_CheckChanged(ByVal Sender As DatabaseVariableCheckCtrl) Handles MyListe.CheckChanged
        If Lock = True Then Exit Sub

        'Un nouveau champ est créé
        If Sender.Checked = True Then
            ' The existence check keeps mVars free of duplicates if a variable is reported checked
            ' more than once.
            If mVars.VariableExiste(Sender.mVar.Nom) = False Then
                mVars.Add(Sender.mVar)
                'Il est supprimé
            End If
        Else
            If mVars.VariableExiste(Sender.mVar.Nom) = True Then
                mVars.Remove(Sender.mVar.Nom)
            End If
        End If
    End Sub

    Private Function CheckKey() As Boolean
        If NomCle.Text = "" Then
            MsgBox("Vous devez indiquer un nom de clé", MsgBoxStyle.Information, "Clé primaire")
            Return False
        End If

        ' Name uniqueness is checked only for a new index or a renamed one, so keeping the current
        ' name is not reported as a clash.
        If IX Is Nothing OrElse IX.KeyName <> NomCle.Text Then

            If mDBTable.DataBase.Indexs.KeyNameExiste(NomCle.Text) = True Then
                MsgBox("L'index " & NomCle.Text & " existe déjà dans la base", MsgBoxStyle.Information, "Index")
                Return False
            End If
        End If

        If IX Is Nothing Then
            ' Created before the variable count check, so it persists if that check fails and the
            ' next attempt reuses it.
            IX = New Index.MyDatabaseIndex(mDBTable.DataBase, NomCle.Text, mDB.Indexs.GetFreeID, mDBTable.ID_OBJECT, New ArrayList, New Index.MyOrderValueArray, Me.IsUnique.Checked)
        End If

        If mVars.Count <= 0 Then
            MsgBox("Aucune variable n'est définie comme clé primaire.", MsgBoxStyle.Information, "Index")
            Return False
        Else
            Return True

        End If

    End Function

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

        If CheckKey() = True Then
            Me.IX.KeyName = Me.NomCle.Text
            Me.IX.IsUnique = Me.IsUnique.Checked
            ' Both lists are rebuilt from scratch so they stay parallel: entry i of each describes
            ' mVars(i), always in ascending order.
            Me.IX.ColumnIDs.Clear()
            Me.IX.Orders.Clear()
            Dim i As Integer
            For i = 0 To mVars.Count - 1
                 ' Stores one more than IndiceVariable's result, so a variable at position 2 is
                 ' stored as 3.
                 Me.IX.ColumnIDs.Add(mDBTable.Table.mVariables.IndiceVariable(mVars(i).Nom) + 1)
                 Me.IX.Orders.Add(Index.MyIndexValue.SortOrder.Asc)
            Next

            IX.ConstruitIndex(True)

            ' An edited index is already registered; only a new one is added under its ID.
            If Me.mDBTable.DataBase.Indexs.KeyExiste(Me.IX.ID_OBJECT) = False Then
                mDBTable.DataBase.Indexs.Add(IX.ID_OBJECT, Me.IX)
            End If

            mDBTable.DataBase.Indexs.SaveSystemFile()

            Me.DialogResult = System.Windows.Forms.DialogResult.OK

        End If

    End Sub

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class

End Namespace
