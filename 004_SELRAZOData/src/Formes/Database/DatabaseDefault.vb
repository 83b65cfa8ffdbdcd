' Edits or creates a default value tied to one column of a database table, shown as a dialog. The
' constructors store the database, the table and an optional default ID. Load fetches or builds
' the MyDefaultValue in DF, fills the fields and variable list, then clears Lock so ticks update
' mVar. CheckKey validates the input, and OK writes it into DF, adds a new DF to the collection
' and saves the system file.
Imports Selrazo.Windows.Forms
Imports Selrazo.Parseur
Imports Selrazo.Data.Database

Namespace Formes.Database
Public Class DatabaseDefault
    Inherits MyToolBoxStyle

    Public DF As MyDefaultValue
    Public mDB As MyDatabase
    Public mDBTable As MyDatabaseTable
    ''' <summary>
    ''' ID of the default to edit; stays -1 with the two-argument constructor.
    ''' </summary>
    Public mID As Integer = -1
    ''' <summary>
    ''' Starts True so check events raised while Load fills the list are ignored.
    ''' </summary>
    Private Lock As Boolean = True
    ''' <summary>
    ''' Variable chosen as the column for this default; Nothing when none is ticked.
    ''' </summary>
    Private mVar As New MyVariable

    Sub New(ByVal DB As MyDatabase, ByVal DBTable As MyDatabaseTable)

        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mDB = DB
        mDBTable = DBTable

    End Sub

    Sub New(ByVal DB As MyDatabase, ByVal DBTable As MyDatabaseTable, ByVal ID As Integer)

        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mDB = DB
        mDBTable = DBTable
        mID = ID

    End Sub

    Private Sub DatabasePrimary_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        DF = mDB.DefaultValues.Item(mID)


        ' No default found for mID: build a new one with a free key name based on the table name,
        ' a free ID, column -1 and an empty value.
        If DF Is Nothing Then

            'nom de la cle
            Dim Cle As String = mDB.DefaultValues.GetFreeKeyName(mDBTable.TableName)
            NomCle.Text = Cle

            DF = New MyDefaultValue(mDBTable.DataBase, mDB.DefaultValues.GetFreeID, Cle, mDBTable.ID, -1, "")

        Else

            NomCle.Text = DF.KeyName

        End If


        If mDBTable.Table IsNot Nothing Then

            MyListe.Open(mDBTable.Table.mVariables)

            ' Only a default already in the collection has a stored value and column to show.
            If mDB.DefaultValues.KeyExiste(DF.ID_OBJECT) Then

                Valeurdefaut.Text = DF.DefaultValue
                ' ColumnID is 1-based, so ColumnID 3 selects the variable at index 2.
                mVar = mDBTable.Table.mVariables.Item(DF.ColumnID - 1)
                MyListe.SetCheckedVariable(mVar)


            End If


        End If

        Lock = False

    End Sub

    Private Sub MyListe_CheckChanged(ByVal Sender As DatabaseVariableCheckCtrl) Handles MyListe.CheckChanged

        If Lock Then Exit Sub

        If Sender.Checked Then
            mVar = Sender.mVar

        Else

            mVar = Nothing

        End If

    End Sub

    Private Function CheckKey() As Boolean

        If NomCle.Text = "" Then

            MsgBox("Vous devez indiquer un nom de clé.", MsgBoxStyle.Information, "Valeur par défaut")
            Return False

        End If

        If Valeurdefaut.Text = "" Then

            MsgBox("Vous devez indiquer une valeur par défaut.", MsgBoxStyle.Information, "Valeur par défaut")
            Return False

        End If


        If DF IsNot Nothing Then

            ' Uniqueness is checked only for a changed name, so keeping the current name,
            ' including a fresh free one, passes.
            If DF.KeyName <> NomCle.Text Then

                'test si nom de clé n'existe pas déjà
                If mDBTable.DataBase.DefaultValues.KeyNameExiste(NomCle.Text) Then
                    MsgBox("La clé " & NomCle.Text & " existe déjà dans la base", MsgBoxStyle.Information, "Valeur par défaut")
                    Return False
                End If

            End If

        End If

        ' Fails when no variable is ticked or the ticked one is no longer in the table.
        If mVar IsNot Nothing Then

            If mDBTable.Table.mVariables.VariableExiste(mVar.Nom) Then
                Return True
            Else
                MsgBox("Aucune variable n'est définie.", MsgBoxStyle.Information, "Valeur par défaut")
                Return False
            End If

        Else

            MsgBox("Aucune variable n'est définie.", MsgBoxStyle.Information, "Valeur par défaut")
            Return False

        End If


    End Function


    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

        If Not Me.CheckKey Then Exit Sub

        DF.KeyName = NomCle.Text
        ' Stored 1-based: the variable at index 0 gives ColumnID 1.
        DF.ColumnID = mDBTable.Table.mVariables.IndiceVariable(mVar.Nom) + 1
        DF.DefaultValue = Valeurdefaut.Text

        ' Only a newly built default is added; an existing one was edited in place, and the
        ' collection is saved either way.
        If Not mDBTable.DataBase.DefaultValues.KeyExiste(DF.ID_OBJECT) Then

            mDBTable.DataBase.DefaultValues.Add(DF.ID_OBJECT, DF)

        End If

        mDBTable.DataBase.DefaultValues.SaveSystemFile()

        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

    End Sub

End Class
End Namespace
