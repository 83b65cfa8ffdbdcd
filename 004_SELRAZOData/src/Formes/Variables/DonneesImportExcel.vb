' Lets the user pick an Excel workbook and a sheet, turns that sheet into a temporary table file
' shown in an embedded DonneeControl, then copies the table to a chosen output file and can build
' program text for the import. Load creates the control, reads the workbook through
' MyDataAccessExcel and opens the table; IsLock keeps the sheet list's change handler idle until
' then. mFicSELRAZO is the shared temporary table path: a sheet change or new workbook detaches
' DExcel's handlers and deletes the old file first, and closing deletes it too. DExcel's events
' are relayed outward through Compile and CopieFicSansDecomp.
Imports Selrazo.Data.Access
Imports Selrazo.Windows.Forms.Librairies
Imports System.ComponentModel
Imports Selrazo.Windows.Forms
Imports Selrazo.Config.Déclarations

Namespace Formes.Variables
Public Class DonneesImportExcel
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Private mFicExcel As String
    ''' <summary>
    ''' Path of the temporary table for the current sheet; reset to empty when a new workbook is
    ''' chosen or the chosen sheet yields no rows, which makes the existence checks below fail.
    ''' </summary>
    Private mFicSELRAZO As String
    Private mBdd As MyDataAccessExcel
    Private mNomVar As String = ""

    ''' <summary>
    ''' Starts True so that filling LFeuilles during Load cannot run LFeuilles_SelectedIndexChanged
    ''' and regenerate the table before the form is ready.
    ''' </summary>
    Private IsLock As Boolean = True
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event CopieFicSansDecomp(ByVal Tabin As String, ByVal TabOut As String, ByVal Keepvars As String)
    Public Event VisualiserPGM(ByVal Code)
    Public Event AffichePGM(ByVal Code)
    Public Sub New(ByVal Fic As String)
        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call

        Me.mFicExcel = Fic
    End Sub

    Public Property FicExcel As String
        Get
            Return mFicExcel
        End Get
        Set(value As String)
            mFicExcel = value
        End Set
    End Property
    Public ReadOnly Property FichierSELRAZOSortie As String
        Get
            Return FichierSELRAZO.Text
        End Get
    End Property
    Public ReadOnly Property Feuille As String
        Get
            Return LFeuilles.Text
        End Get
    End Property
    ''' <summary>
    ''' Order matters: DExcel must exist before InitDonnees opens data into it, and InitClasseExcel
    ''' must set mFicSELRAZO first.
    ''' </summary>
    Private Sub DonneesPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.InitialiseDC()
        Me.InitClasseExcel()
        Me.InitDonnees(False)
        IsLock = False
    End Sub
    ''' <summary>
    ''' Builds the data control and its header strip in code; DExcel fills PanelExcel while Panel3,
    ''' docked to the top, carries the Label2 caption.
    ''' </summary>
    Private Sub InitialiseDC()
        DExcel = New DonneeControl
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.PanelExcel.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.PanelExcel.Controls.Add(Me.DExcel)
        Me.PanelExcel.Controls.Add(Me.Panel3)

        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Firebrick
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(216, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Données du fond de carte"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Firebrick
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(216, 24)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Données à importer"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(784, 24)
        Me.Panel3.TabIndex = 1
        '
        'DExcel
        '
        Me.DExcel.AllowDrop = True
        Me.DExcel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DExcel.Location = New System.Drawing.Point(0, 0)
        Me.DExcel.Name = "DExcel"
        Me.DExcel.Size = New System.Drawing.Size(664, 461)
        Me.DExcel.TabIndex = 0
        Me.PanelExcel.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Does nothing when the workbook path does not exist, leaving mBdd as it was. A Nothing result
    ''' from the import assistant warns and cancels the dialog; otherwise the sheet list is refilled
    ''' and the current sheet is selected through Text.
    ''' </summary>
    Private Sub InitClasseExcel()
        If System.IO.File.Exists(mFicExcel) Then
            mBdd = MyDataAccessExcel.AssistantImportExcel(mFicExcel)
            If (Not mBdd Is Nothing) Then
                If (Not mBdd.Table Is Nothing) Then
                    mFicSELRAZO = mBdd.Table.Fichier
                End If
                LFeuilles.Items.Clear()
                For i As Integer = 0 To mBdd.LTables.Count - 1
                    LFeuilles.Items.Add(mBdd.LTables(i))
                Next
                LFeuilles.Text = mBdd.Feuille
            Else
                LANGMESSAGES.GetAvertissement("Data.30", "FICHIER", mFicExcel)
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sortie separates the first call from a retry: with no workbook, the Load call (False) opens
    ''' the file picker, whose own call passes True and closes the form instead of asking again, so
    ''' this cannot loop. A workbook without a table file opens nothing.
    ''' </summary>
    Private Sub InitDonnees(ByVal Sortie As Boolean)
        If System.IO.File.Exists(mFicExcel) Then
            If System.IO.File.Exists(mFicSELRAZO) Then
                DExcel.OuvreDonnees(mFicSELRAZO)
                DExcel.IsFond = False
                ' Handlers are attached each time a table opens; CloseDExcel removes them before
                ' the next attach, so each stays subscribed once.
                AddHandler DExcel.CompileSilent, AddressOf onCompile
                AddHandler DExcel.CopieFicSansDecomp, AddressOf onCopieFicSansDecomp

            End If
        ElseIf Sortie Then
            Me.Close()
        Else
            OuvreFichier()
        End If
    End Sub

    Private Sub DonneesPanel_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Handlers were attached only when the table file existed, so removal uses the same test.
        If System.IO.File.Exists(mFicSELRAZO) Then
            RemoveHandler DExcel.CompileSilent, AddressOf onCompile
            RemoveHandler DExcel.CopieFicSansDecomp, AddressOf onCopieFicSansDecomp
        End If
        DExcel.Close()
        If System.IO.File.Exists(mFicSELRAZO) Then
            Try
                ' Delete failures are ignored so closing is never blocked.
                System.IO.File.Delete(mFicSELRAZO)
            Catch ex As Exception
            End Try
        End If
    End Sub
    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        OuvreFichier()
    End Sub
    ''' <summary>
    ''' Cancelling the picker leaves the current workbook and table untouched.
    ''' </summary>
    Private Sub OuvreFichier()
        Dim fic As New OpenFile
        fic.Filter = "Fichier Excel (*.xls)|*.xls"
        If fic.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            CloseDExcel()
            If System.IO.File.Exists(mFicSELRAZO) Then
                Try
                    System.IO.File.Delete(mFicSELRAZO)
                Catch ex As Exception
                End Try
            End If
            mFicExcel = fic.FileName
            ' Cleared so that, if the new workbook supplies no table, InitDonnees opens nothing
            ' rather than a stale file.
            mFicSELRAZO = ""
            Dim Verrou As Boolean = IsLock
            ' Locked while the sheet list is refilled so the change handler does not build a
            ' second table; the previous lock state is restored afterwards.
            IsLock = True
            Me.InitClasseExcel()
            IsLock = Verrou
            InitDonnees(True)
        End If
    End Sub
    ''' <summary>
    ''' Adding a variable is only offered while a table is open.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If (System.IO.File.Exists(mFicSELRAZO)) Then
            DExcel.AjouteVar()
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim fic As New SaveFile
        fic.Filter = "Fichier Cynorel (*.selrazo)|*.selrazo"
        fic.IsValideNameCouche = True
        If fic.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Stores the library-dot-name form without extension rather than the full path;
            ' Button3 and GetSyntaxe turn it back into a file name.
            FichierSELRAZO.Text = Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(fic.FileName)
        End If
    End Sub
    ''' <summary>
    ''' Checks in order: an open table, a chosen output name, then a non-zero N on a MyTable built
    ''' over the temporary file; each failure shows a warning and returns False.
    ''' </summary>
    Public Function IsValide() As Boolean
        If Not System.IO.File.Exists(mFicSELRAZO) Then
            LANGMESSAGES.GetAvertissement("Aucune feuille n'est ouverte.")
            Return False
        End If
        If String.IsNullOrEmpty(FichierSELRAZO.Text) Then
            LANGMESSAGES.GetAvertissement("Vous devez choisir un fichier de sortie.")
            Return False
        End If
        Dim Tab As New MyTable
        Tab.Fichier = mFicSELRAZO
        If Tab.N = 0 Then
            LANGMESSAGES.GetAvertissement("Aucune données disponible dans la table importée, choisissez une autre feuille.")
            Return False
        End If
        Return True
    End Function
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Me.IsValide Then
            ' RenvoiFichier resolves the stored name to a .selrazo file, and the copy overwrites
            ' any existing file of that name.
            Dim Sortie As String = Selrazo.Config.Fonctions.RenvoiFichier(FichierSELRAZO.Text, ".selrazo", False)
            System.IO.File.Copy(mFicSELRAZO, Sortie, True)
            LANGMESSAGES.GetAvertissement("Data.32", "FICHIER", FichierSELRAZO.Text)
            Dim Code As String = Me.GetSyntaxe
            ' Program text is raised only when the Genere box is checked and the template produced
            ' text.
            If Code <> "" And Genere.Checked Then
                RaiseEvent AffichePGM(Code)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows the generated code without copying the table.
    ''' </summary>
    Private Sub Syntaxe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Syntaxe.Click
        If Me.IsValide Then
            Dim Code As String = Me.GetSyntaxe
            If Code <> "" Then onVisualiserPGM(Code)
        End If
    End Sub
    Protected Sub onVisualiserPGM(Code As String)
        RaiseEvent VisualiserPGM(Code)
    End Sub

    ''' <summary>
    ''' Prefixes a comment line with the current date and time to the ImportExcel.mat resource
    ''' template, then fills its placeholders. ##SOURCE## comes from the workbook path with its
    ''' extension changed to .selrazo. A sheet named " Feuil1 " yields "Feuille = 'Feuil1'", since
    ''' the name is trimmed. mBdd must be set before this runs.
    ''' </summary>
    Public Function GetSyntaxe() As String

        Dim Texte As String = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
        Texte = Texte & vbCrLf

        Dim Assemblage As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim s As System.IO.Stream = Assemblage.GetManifestResourceStream("Selrazo.Data.PGM.ImportExcel.mat")
        Dim sr As New System.IO.StreamReader(s)

        Texte &= sr.ReadToEnd()
        sr.Close()

        Texte = Texte.Replace("##SORTIE##", FichierSELRAZO.Text)
        Texte = Texte.Replace("##SOURCE##", Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Selrazo.Config.Fonctions.RenvoiFichier(mFicExcel, ".selrazo", False)))
        Texte = Texte.Replace("##NOMS##", "NomsDansPremiereLigne")
        Texte = Texte.Replace("##FEUILLE##", "Feuille = '" & mBdd.Feuille.Trim & "'")

        Return Texte

    End Function

    Private Sub DonneesImport_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

    End Sub

    Private Sub LFeuilles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LFeuilles.SelectedIndexChanged
        ' Ignored during Load and while OuvreFichier refills the list.
        If IsLock Then Exit Sub
        If Not mBdd Is Nothing Then
            If System.IO.File.Exists(mFicSELRAZO) Then
                Me.CloseDExcel()
                Try
                    System.IO.File.Delete(mFicSELRAZO)
                Catch ex As Exception

                End Try
            End If
            ' Builds a fresh temporary table for the newly selected sheet after the previous one
            ' has been detached and deleted.
            mFicSELRAZO = mBdd.GetTableCynorel(LFeuilles.Items(LFeuilles.SelectedIndex))
            Dim Tab As New MyTable
            Tab.Fichier = mFicSELRAZO
            ' A table with N of zero is deleted and the path cleared, so IsValide reports that no
            ' sheet is open.
            If Tab.N > 0 Then
                InitDonnees(False)
            Else
                Try
                    System.IO.File.Delete(mFicSELRAZO)
                Catch ex As Exception
                End Try
                mFicSELRAZO = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only detaches DExcel's handlers; DExcel itself is closed only when the form closes. The
    ''' guard uses file existence, so this must run before the table file is deleted.
    ''' </summary>
    Private Sub CloseDExcel()
        If System.IO.File.Exists(mFicSELRAZO) Then

            RemoveHandler DExcel.CompileSilent, AddressOf onCompile
            RemoveHandler DExcel.CopieFicSansDecomp, AddressOf onCopieFicSansDecomp

        End If
    End Sub
    ''' <summary>
    ''' Relays DExcel's silent compile request, always passing False for Forced.
    ''' </summary>
    Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean)
        RaiseEvent Compile(Code, Silent, False)
    End Sub
    Public Sub onCopieFicSansDecomp(ByVal Tabin As String, ByVal TabOut As String, ByVal Keepvars As String)
        RaiseEvent CopieFicSansDecomp(Tabin, TabOut, Keepvars)
    End Sub

End Class
End Namespace
