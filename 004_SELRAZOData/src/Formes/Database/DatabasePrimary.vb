' A dialog that defines the primary key of one table. On Load it fetches the table's key, or
' creates an unregistered key object with a free name, and ticks the variables the table reports
' as its key, while Lock keeps those ticks from changing mVars. Later ticks add variables to mVars
' or remove them. On confirm, CheckKey requires a name no other key uses and a variable set with
' no duplicates in the table data. The key's columns are then rebuilt from mVars, the key is
' registered if new, its index is built, and both system files are saved.
Imports Selrazo.Data.Database

Namespace Formes.Database
Public Class DatabasePrimary
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Public PK As Selrazo.Data.Database.MyPrimaryKey
    Public mDBTable As MyDatabaseTable
    Private mVars As New Selrazo.Parseur.MyVariables
    ''' <summary>
    ''' Stays True during Load, so check changes raised while the list is being filled are ignored.
    ''' </summary>
    Private Lock As Boolean = True

    Sub New(ByVal DBTable As MyDatabaseTable)
        MyBase.New()
        'Cet appel est requis par le Concepteur Windows Form
        InitializeComponent()
        mDBTable = DBTable
    End Sub

    Private Sub DatabasePrimary_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Primary keys are looked up by the table's ID, not by a key ID.
        PK = mDBTable.DataBase.PrimaryKeys.Item(mDBTable.ID)

        If PK Is Nothing Then
            Dim KeyName As String
            KeyName = mDBTable.DataBase.PrimaryKeys.GetFreeKeyName(mDBTable.TableName)


            NomCle.Text = KeyName
            ' Unlike in the index dialog, the key object is created at once so CheckKey can
            ' compare its name; it is only added to the collection on save.
            PK = New Selrazo.Data.Database.MyPrimaryKey(mDBTable.DataBase, KeyName, mDBTable.ID, New ArrayList, False)
        Else
            NomCle.Text = PK.KeyName
        End If

        If mDBTable.Table Is Nothing = False Then
            Me.MyListe.Open(mDBTable.Table.mVariables)
            ' Replaces the empty list with the table's current key variables, which start ticked.
            mVars = mDBTable.GetPrimaryKeyVariables

            'Coche les clés primaires de la table
            Dim i As Integer
            For i = 0 To mVars.Count - 1
                Dim xVar As Parseur.MyVariable
                xVar = mDBTable.Table.mVariables.Variable(mVars(i).Nom)
                MyListe.SetCheckedVariable(xVar)
            Next

        End If


        Lock = False

    End Sub

    Private Sub MyListe_CheckChanged(ByVal Sender As DatabaseVariableCheckCtrl) Handles MyListe.CheckChanged
        If Lock = True Then Exit Sub

        'Un nouveau champ est créé
        If Sender.Checked = True Then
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
        Else

            ' Only a changed name is checked against existing keys, so saving under the current
            ' name passes.
            If PK.KeyName <> NomCle.Text Then
                If mDBTable.DataBase.PrimaryKeys.KeyNameExiste(NomCle.Text) = True Then
                    MsgBox("La clé " & NomCle.Text & " existe déjà dans la base", MsgBoxStyle.Information, "Clé primaire")
                    Return False
                End If
            End If

        End If

        If mVars.Count > 0 Then
            ' As its message says, a False result means the chosen variables have duplicate values
            ' in the table, so the key is refused.
            If Selrazo.Data.Database.MyPrimaryKey.IsPrimaryKey(mDBTable.Table, mVars) = False Then
                MsgBox("La clé définie possède des doublons", MsgBoxStyle.Information, "Clé primaire")
                Return False
            End If
            Return True
        Else
            MsgBox("Aucune variable n'est définie comme clé primaire.", MsgBoxStyle.Information, "Clé primaire")
            Return False
        End If

    End Function

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

        If CheckKey() = True Then
            Me.PK.KeyName = Me.NomCle.Text
            Me.PK.ColumnIDs.Clear()
            Dim i As Integer
            For i = 0 To mVars.Count - 1
                ' As in the index dialog, columns are stored as one more than IndiceVariable's
                ' result, in the order the variables were ticked.
                Me.PK.ColumnIDs.Add(mDBTable.Table.mVariables.IndiceVariable(mVars(i).Nom) + 1)
            Next

            If mDBTable.DataBase.PrimaryKeys.KeyExiste(PK.ID_OBJECT) = False Then
                 mDBTable.DataBase.PrimaryKeys.Add(PK.ID_OBJECT, PK)
            End If
            ' Builds or updates the key's index once the key is registered; the key and index
            ' system files are then both saved.
            PK.CreateOrModifyTableauIndex(True)
            mDBTable.DataBase.PrimaryKeys.SaveSystemFile()
            mDBTable.DataBase.Indexs.SaveSystemFile()

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If

     
    End Sub

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        ' Closes without saving; a key object created on Load stays unregistered.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
