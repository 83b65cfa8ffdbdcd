' Gives a tool window for managing the tables of one MyDatabase: it lists registered tables,
' offers unregistered .selrazo files from the database folder for import, and lets the user
' create, edit, exclude, delete, rebuild indexes, dump and re-encode. The NomTable text box holds
' the shared selection. Picking in Liste or typing fills it, and its TextChanged handler refreshes
' the table property panel. After each change to the database, InitListe, InitInfosBase and
' InitInfosTable are called in that order so that both lists and both panels show the new state.
' The AjouteTable and DeleteTable events tell the owner about added or removed tables.
Imports Selrazo.Parseur
Imports Selrazo.Windows.Forms
Imports Selrazo.Windows.Forms.MyControl
Imports System.Windows.Forms
Imports Selrazo.Data.Database
Imports Selrazo.Data.Formeur
Imports Selrazo.Config.Déclarations
Imports System.IO


Namespace Formes.Database
Partial Public Class ListeTables
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

#Region "Declarations"

    '* * * Les var pricées * * *
    Dim mDB As MyDatabase 'le nom de la table sur laquelle se base la fiche


    ' * * * Evênements exposables de la page * * *
    Public Event AjouteTable(ByVal DT As MyDatabaseTable)
    ''' <summary>
    ''' Carries no argument. It is raised after an exclusion or a deletion, before NomTable is
    ''' cleared and the lists are rebuilt.
    ''' </summary>
    Public Event DeleteTable()
#End Region

    Public Sub New(ByVal DB As MyDatabase)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()

        mDB = DB

        ' With no database, the window keeps its default caption.
        If DB IsNot Nothing Then Me.Text = DB.DatabaseName


    End Sub

#Region "Evenements Form"

    ''' <summary>
    ''' The table lists are filled first. The encoding choices come next, and the database panel
    ''' last.
    ''' </summary>
    Private Sub StructureVars_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        InitListe()

        Encodage.Items.Clear()
        Encodage.Items.Add("iso-8859-1")
        Encodage.Items.Add("UTF-7")
        Encodage.Items.Add("UTF-8")
        Encodage.Items.Add("BigEndianUnicode")
        Encodage.Items.Add("Unicode")
        Encodage.Items.Add("ASCII")

        Try

            Dim Enc As System.Text.Encoding

            If mDB IsNot Nothing Then
                Enc = mDB.Encoding
            Else
                ' With no database, the encoding named in the general configuration is shown
                ' instead.
                Enc = System.Text.Encoding.GetEncoding(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO)
            End If

            Encodage.Text = Enc.BodyName.ToString

        Catch ex As Exception
            ' If the encoding cannot be resolved, the box falls back to a code page number written
            ' as text.
            Encodage.Text = "1252"
        End Try

        InitInfosBase()
    End Sub

#End Region

#Region "Méthodes perso"

    Private Sub InitInfosBase()
        DBProp.DB = mDB
    End Sub

    Private Sub InitInfosTable()
        ' Looked up by whatever NomTable currently holds, including an empty name just after a
        ' deletion. The panel receives whatever the indexer returns.
        Dim DT As MyDatabaseTable = mDB(NomTable.Text)

        DTProp.DT = DT
    End Sub

    Private Sub InitListe()
        ' Liste shows tables already registered in the database. ListeImport shows .selrazo files
        ' on disk that are not registered yet.
        Liste.Items.Clear()
        ListeImport.Items.Clear()

        If mDB Is Nothing Then Exit Sub

        ' The database enumerates as DictionaryEntry pairs whose values are the table objects.
        For Each de As DictionaryEntry In mDB
            Dim DT As MyDatabaseTable = de.Value
            Liste.Items.Add(DT.TableName)
        Next

        Dim di As New DirectoryInfo(mDB.Path)
        ' Only the top level of the database folder is searched.
        Dim fis() As FileInfo = di.GetFiles("*.selrazo")
        Dim fi As FileInfo
        Dim i As Integer
        Dim NomTable As String

        For i = 0 To fis.Length - 1
            fi = fis(i)

            'si c'est pas la fichier pointeur de version
            If Not fi.Name.ToUpper.StartsWith("MIGDB.") Then
                NomTable = fi.Name


                ' Strips the 8-character extension case-insensitively, so "Clients.SELRAZO"
                ' becomes "Clients".
                If NomTable.ToUpper.EndsWith(".SELRAZO") Then NomTable = NomTable.Remove(NomTable.Length - 8, 8)

                ' Only .selrazo files not already registered as tables are offered for import.
                If Not mDB.TableExiste(NomTable) Then
                    ListeImport.Items.Add(NomTable)
                End If

            End If
        Next


    End Sub

#End Region

#Region "Boutons"

    Private Sub ListeBases_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Liste.SelectedIndexChanged

        For I As Integer = 0 To Liste.Items.Count - 1
            Dim NomTable As String = Liste.Items(Liste.SelectedIndex)

            'si la table existe
            If mDB.TableExiste(NomTable) Then

                Dim DT As MyDatabaseTable = mDB(NomTable)

                ' Setting this text fires NomTable_TextChanged, which already refreshes the table
                ' panel before the call below.
                Me.NomTable.Text = DT.TableName
            End If
        Next


        InitInfosTable()
    End Sub

    ''' <summary>
    ''' Exclusion differs from the deletion in Button8_Click only by the second argument to
    ''' DeleteTABLE, which is True here and False there.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        'si la table existe
        If mDB.TableExiste(NomTable.Text) Then

            If MsgBox("Etes-vous sûr de vouloir exclure la table " & NomTable.Text & " de la base " & mDB.DatabaseName & " ?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                mDB.DeleteTABLE(NomTable.Text, True, True)

                RaiseEvent DeleteTable()

                ' Clearing the name fires TextChanged, so the table panel is refreshed with an
                ' empty name before the lists are rebuilt.
                NomTable.Text = ""

                InitListe()

                InitInfosBase()
                InitInfosTable()
            End If

        End If

    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        'si la table existe
        If mDB.TableExiste(NomTable.Text) Then

            If MsgBox("Etes-vous sûr de vouloir supprimer la table " & NomTable.Text & " de la base " & mDB.DatabaseName & " ?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then

                mDB.DeleteTABLE(NomTable.Text, False, True)

                RaiseEvent DeleteTable()

                NomTable.Text = ""

                InitListe()

                InitInfosBase()
                InitInfosTable()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Imports the file selected in ListeImport. It is rechecked on disk because the list may be
    ''' stale.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        If ListeImport.SelectedIndex > -1 Then

            Dim nomImport As String = ListeImport.Items(ListeImport.SelectedIndex)

            If System.IO.File.Exists(mDB.Path & "\" & nomImport & ".selrazo") Then

                'fichier
                Dim f As New MyTable
                ' The MyTable is used only to read the file's variable attributes. They are read
                ' after CloseTable.
                f.Fichier = mDB.Path & "\" & nomImport & ".selrazo"
                f.CloseTable()

                ' The structure dialog opens pre-filled with the file's variables, and the user
                ' can adjust them before confirming.
                Dim str As New CreateStructure(mDB, f.VariablesAttributs)

                If str.ShowDialog = DialogResult.OK Then
                    ' A confirmed but empty structure adds no table and triggers no refresh.
                    If str.Vars.Count > 0 Then

                        mDB.AddTable(nomImport, str.Vars, False, True)

                        ' The event gets the table just registered, looked up again by name.
                        RaiseEvent AjouteTable(mDB(nomImport))

                        NomTable.Text = nomImport

                        InitListe()

                        InitInfosBase()
                        InitInfosTable()

                    End If
                End If
            Else
                MsgBox("Le nom de table Cynorel à importer n'est pas valide !", MsgBoxStyle.Information, "Base de données")
            End If
        Else
            MsgBox("Le nom de table Cynorel à importer n'est pas valide !", MsgBoxStyle.Information, "Base de données")
        End If

    End Sub

    ''' <summary>
    ''' There are three paths. An existing table has its structure edited. A valid new name with a
    ''' matching .selrazo file is imported. A valid new name with no file gets a new empty
    ''' structure.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click

        ' An empty name does nothing and shows no message.
        If NomTable.Text <> "" Then
            'si la table existe
            If mDB.TableExiste(NomTable.Text) Then

                ' An existing table is edited in a modal dialog, and both panels are refreshed
                ' whatever its result.
                Dim str As New CreateTable(mDB(NomTable.Text))
                str.ShowDialog()

                InitInfosBase()
                InitInfosTable()

            ElseIf Selrazo.Parseur.MyVariable.IsValidNomVariable(NomTable.Text) Then

                ' A valid new name that matches a file on disk is imported with the file's
                ' structure instead of starting empty.
                If System.IO.File.Exists(mDB.Path & "\" & NomTable.Text & ".selrazo") Then

                    'fichier
                    Dim f As New MyTable
                    f.Fichier = mDB.Path & "\" & NomTable.Text & ".selrazo"
                    f.CloseTable()

                    Dim str As New CreateStructure(mDB, f.VariablesAttributs)

                    If str.ShowDialog = DialogResult.OK Then
                        If str.Vars.Count > 0 Then

                            mDB.AddTable(NomTable.Text, str.Vars, False, True)

                            RaiseEvent AjouteTable(mDB(NomTable.Text))
                        End If
                    End If
                Else

                    ' No file exists for this name, so the structure starts empty.
                    Dim F As New CreateStructure(mDB)

                    If F.ShowDialog = DialogResult.OK Then
                        If F.Vars.Count > 0 Then

                            ' A table built from a new structure passes True as the third
                            ' argument. Imports of an existing .selrazo file pass False.
                            mDB.AddTable(NomTable.Text, F.Vars, True, True)

                            RaiseEvent AjouteTable(mDB(NomTable.Text))
                        End If
                    End If
                End If

                ' Runs for both the import and the create paths, even when the dialog was
                ' cancelled.
                InitListe()

                InitInfosBase()
                InitInfosTable()
            Else

                MsgBox("Le nom de table Cynorel n'est pas valide !", MsgBoxStyle.Information, "Base de données")
            End If
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.Close()
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click

        Dim d As New DumpBase(mDB)
        d.ShowDialog()

    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        ' Rebuilding indexes changes what the panels report, so both are reloaded.
        mDB.ReconstruireIndexs()

        InitInfosBase()
        InitInfosTable()
    End Sub

    ''' <summary>
    ''' Only previews the chosen encoding. The database is changed only through Button10_Click,
    ''' which reads CodePage.
    ''' </summary>
    Private Sub Encodage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Encodage.SelectedIndexChanged
        Try

            ' GetEncoding throws for unknown names, so an invalid choice becomes a message in
            ' InfoEncode.
            Dim Enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(Encodage.Text)

            CodePage.Text = Enc.CodePage.ToString
            InfoEncode.Text = Enc.EncodingName & " / " & Enc.HeaderName

        Catch ex As Exception
            InfoEncode.Text = "Encodage " & Encodage.Text & " invalide"
        End Try
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click

        Dim l As New ListeEncodings

        If l.ShowDialog = DialogResult.OK Then

            ' The picked code page goes through CodePage's text and is parsed back. For example,
            ' 1252 fills CodePage with "1252", and the encoding's names are then shown.
            CodePage.Text = l.Enc.CodePage

            Try

                Dim n As Integer = CInt(CodePage.Text)

                Dim Enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(n)

                CodePage.Text = Enc.CodePage.ToString
                InfoEncode.Text = Enc.EncodingName & " / " & Enc.HeaderName


            Catch ex As Exception
                InfoEncode.Text = "Code Page " & CodePage.Text & " invalide"
            End Try

        End If
    End Sub

    Private Sub SaveEncoding()

        'Récupère le code page
        Dim n As Integer
        ' Works from the CodePage box, not the Encodage combo. Non-numeric text returns silently
        ' without asking.
        If Not Integer.TryParse(CodePage.Text, n) Then Exit Sub

        Dim E As System.Text.Encoding = System.Text.Encoding.GetEncoding(n)

        ' Without a database there is nothing to convert, so no confirmation is shown.
        If mDB IsNot Nothing Then
            If MsgBox("Etes-vous sûr de vouloir changer l'encodage de la base ?", MsgBoxStyle.OkCancel, "Encodage") = MsgBoxResult.Ok Then
                '* * * On applique le changement * * *
                mDB.ChangeEncoding(E)

                InitInfosBase()
                InitInfosTable()
            End If
        End If

    End Sub


    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        SaveEncoding()
    End Sub

#End Region

#Region "Proprietes"

    Private Sub NomTable_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NomTable.TextChanged
        ' Runs on every change to the name, whether typed or set in code, so the panel always
        ' follows NomTable.
        InitInfosTable()
    End Sub

#End Region



End Class
End Namespace
