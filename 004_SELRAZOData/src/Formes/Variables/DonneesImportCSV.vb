' A dialog that imports a semicolon-separated CSV file into a temporary table, shows it in a data
' control, and lets the user copy that table to a chosen output and generate a matching script. On
' Load the display control is built in code, the CSV is converted into a temporary file held in
' mFicSELRAZO, and that file is opened in the control with its events hooked. Choosing another CSV
' unhooks and deletes the old temporary table before importing again, and closing does the same
' cleanup. Events from the control are passed on through the form's own events.
Imports Selrazo.Windows.Forms
Imports System.Windows.Forms
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config

Namespace Formes.Variables
Public Class DonneesImportCSV

    ''' <summary>
    ''' Path of the source CSV. It may point to a missing file, in which case Load asks the user to
    ''' pick one.
    ''' </summary>
    Private mFicCSV As String
    ''' <summary>
    ''' Path of the temporary converted table. It is empty or missing when no usable import exists,
    ''' and every later step checks for the file first.
    ''' </summary>
    Private mFicSELRAZO As String
    ''' <summary>
    ''' Full path of the last file the temporary table was copied to by Button3.
    ''' </summary>
    Private mFicSELRAZOSaved As String
    Private mNomVar As String = ""
    ''' <summary>
    ''' Starts True and is cleared only once Load has finished initialising.
    ''' </summary>
    Private IsLock As Boolean = True
    ''' <summary>
    ''' Raised by onCompile, which always passes Forced as False.
    ''' </summary>
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event CopieFicSansDecomp(ByVal Tabin As String, ByVal TabOut As String, ByVal Keepvars As String)
    Public Event VisualiserPGM(ByVal Code)
    Public Event AffichePGM(ByVal Code)

    Public Sub New(ByVal Fic As String)
        InitializeComponent()
        mFicCSV = Fic
    End Sub

    Public Property FicCSV() As String
        Get
            Return mFicCSV
        End Get
        Set(ByVal Value As String)
            mFicCSV = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the output name as shown in the text box: a library-dot-name without extension when
    ''' set through Button4, not a file path.
    ''' </summary>
    Public ReadOnly Property FichierSELRAZOSortie() As String
        Get
            Return FichierSELRAZO.Text
        End Get
    End Property

    ''' <summary>
    ''' The order matters: DCSV must exist before InitDonnees uses it, and InitClasseCSV must set
    ''' mFicSELRAZO before InitDonnees checks for that file.
    ''' </summary>
    Private Sub DonneesPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        InitialiseDC()
        InitClasseCSV()
        InitDonnees(False)
        IsLock = False

    End Sub

    Private Sub InitialiseDC()
        DCSV = New DonneeControl
        Label1 = New System.Windows.Forms.Label
        Label2 = New System.Windows.Forms.Label
        Panel3 = New System.Windows.Forms.Panel
        ' Layout stays suspended while the controls are configured and is resumed at the end
        ' without forcing an immediate layout pass.
        PanelCSV.SuspendLayout()
        Panel3.SuspendLayout()
        PanelCSV.Controls.Add(DCSV)
        PanelCSV.Controls.Add(Panel3)

        '
        'Label1
        '
        Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label1.ForeColor = System.Drawing.Color.Firebrick
        Label1.Location = New System.Drawing.Point(0, 0)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(216, 24)
        Label1.TabIndex = 0
        Label1.Text = "Données du fond de carte"
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label2.ForeColor = System.Drawing.Color.Firebrick
        Label2.Location = New System.Drawing.Point(0, 0)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(216, 24)
        Label2.TabIndex = 1
        Label2.Text = "Données à importer"
        Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel3
        '
        Panel3.Controls.Add(Label2)
        Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Panel3.Location = New System.Drawing.Point(0, 0)
        Panel3.Name = "Panel3"
        Panel3.Size = New System.Drawing.Size(784, 24)
        Panel3.TabIndex = 1
        '
        'DCSV
        '
        DCSV.AllowDrop = True
        DCSV.Dock = System.Windows.Forms.DockStyle.Fill
        DCSV.Location = New System.Drawing.Point(0, 0)
        DCSV.Name = "DExcel"
        DCSV.Size = New System.Drawing.Size(664, 461)
        DCSV.TabIndex = 0
        PanelCSV.ResumeLayout(False)
        Panel3.ResumeLayout(False)

    End Sub

    Private Sub InitClasseCSV()

        ' With no readable CSV this does nothing, and mFicSELRAZO keeps its previous value.
        If IO.File.Exists(mFicCSV) = False Then Exit Sub

        Dim tmp As New CreationTable
        tmp.FichierSource = mFicCSV
        ' The converter scans 1000 lines, splits on ';' and reads variable names from the file. It
        ' writes to a free temporary name returned by GetFreeFile.
        tmp.LongueurScan = 1000
        tmp.SepVar = ";"
        tmp.IsNameInFic = True
        tmp.FichierSortie = Config.Fonctions.GetFreeFile("TEMP", "_ImportCSV", "selrazo")

        ' Exceptions from the conversion are ignored. Success is judged only by whether the output
        ' file exists.
        Try
            tmp.Execute()
        Catch ex As Exception

        End Try

        If System.IO.File.Exists(tmp.FichierSortie) = True Then
            Dim T As New MyTable
            T.Fichier = tmp.FichierSortie
            ' A table with no rows is not kept, so mFicSELRAZO stays empty and the later steps do
            ' nothing.
            If T.N > 0 Then
                mFicSELRAZO = tmp.FichierSortie
            Else
                Try
                    IO.File.Delete(tmp.FichierSortie)
                Catch ex As Exception

                End Try
            End If
        Else
            ' No output file means the import failed. Setting DialogResult closes the form when it
            ' is shown modally.
            LANGMESSAGES.GetAvertissement("Data.31", "FICHIER", mFicCSV)
            Me.DialogResult = DialogResult.Cancel
        End If

    End Sub

    ''' <summary>
    ''' Undoes the AddHandler calls in InitDonnees, under the same file-existence condition under
    ''' which they were added.
    ''' </summary>
    Private Sub CloseDCSV()
        If IO.File.Exists(mFicSELRAZO) = False Then Exit Sub
        RemoveHandler DCSV.CompileSilent, AddressOf onCompile
        RemoveHandler DCSV.CopieFicSansDecomp, AddressOf onCopieFicSansDecomp
    End Sub

    ''' <summary>
    ''' Sortie selects what happens when the CSV is missing. True, used after a file was picked,
    ''' closes the form. False, used from Load, opens the file picker, which re-enters here with
    ''' True.
    ''' </summary>
    Private Sub InitDonnees(ByVal Sortie As Boolean)

        If IO.File.Exists(mFicCSV) = False Then
            If Sortie = True Then
                Me.Close()
            Else
                OuvreFichier()
            End If
            Exit Sub
        End If

        If IO.File.Exists(mFicSELRAZO) = False Then Exit Sub

        ' Handlers are hooked only after the table is opened, so the control's events reach this
        ' form only while a temporary table is in use.
        DCSV.OuvreDonnees(mFicSELRAZO)
        DCSV.IsFond = False
        AddHandler DCSV.CompileSilent, AddressOf onCompile
        AddHandler DCSV.CopieFicSansDecomp, AddressOf onCopieFicSansDecomp

    End Sub

    ''' <summary>
    ''' Cleanup order: unhook the events, close the control, then delete the temporary table.
    ''' Deletion errors are ignored, so a locked file may remain on disk.
    ''' </summary>
    Private Sub DonneesPanel_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        If IO.File.Exists(mFicSELRAZO) = True Then
            RemoveHandler DCSV.CompileSilent, AddressOf onCompile
            RemoveHandler DCSV.CopieFicSansDecomp, AddressOf onCopieFicSansDecomp
        End If

        DCSV.Close()

        If IO.File.Exists(mFicSELRAZO) = True Then
            Try
                IO.File.Delete(mFicSELRAZO)
            Catch ex As Exception

            End Try
        End If

    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        OuvreFichier()
    End Sub

    Private Sub OuvreFichier()

        ' A cancelled picker leaves the current CSV and table untouched.
        Dim [of] As New Selrazo.Windows.Forms.Librairies.OpenFile
        [of].Filter = "Fichier CSV (*.csv)|*.csv"
        If [of].ShowDialog = DialogResult.OK Then
            ' The previous temporary table is unhooked and deleted before the new import. Clearing
            ' mFicSELRAZO stops a failed import from reusing the old path.
            If IO.File.Exists(mFicSELRAZO) = True Then
                CloseDCSV()
                Try
                    IO.File.Delete(mFicSELRAZO)
                Catch ex As Exception

                End Try
            End If
            ' Example: picking a file that fails to convert leaves mFicSELRAZO empty, so
            ' InitDonnees skips opening data and the control keeps no hooks.
            mFicCSV = [of].FileName
            mFicSELRAZO = ""
            InitClasseCSV()
            InitDonnees(True)
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Adding a variable is possible only while a temporary table exists.
        If IO.File.Exists(mFicSELRAZO) = False Then Exit Sub
        DCSV.AjouteVar()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Dim FicSave As New Selrazo.Windows.Forms.Librairies.SaveFile
        FicSave.Filter = "Fichier Cynorel (*.selrazo)|*.selrazo"
        ' Only the library-dot-name of the chosen file is stored, with its extension removed.
        FicSave.IsValideNameCouche = True
        If FicSave.ShowDialog = DialogResult.OK Then
            FichierSELRAZO.Text = Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(FicSave.FileName)
        End If

    End Sub

    ''' <summary>
    ''' Checks run in order: an open table, an output name, then a non-zero T.N on a fresh read of
    ''' the temporary table. Each failure shows one warning and returns False.
    ''' </summary>
    Public Function IsValide() As Boolean

        If IO.File.Exists(mFicSELRAZO) = False Then
            LANGMESSAGES.GetAvertissement("Aucun fichier n'est ouvert.")
            Return False
        End If

        If String.IsNullOrEmpty(FichierSELRAZO.Text) = True Then
            LANGMESSAGES.GetAvertissement("Vous devez choisir un fichier de sortie.")
            Return False
        End If

        Dim T As New MyTable
        T.Fichier = mFicSELRAZO
        If T.N = 0 Then
            LANGMESSAGES.GetAvertissement("Aucune données disponible dans la table importée.")
            Return False
        End If

        Return True

    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        If IsValide() = False Then Return

        ' The output name is turned back into a .selrazo path, and any existing file there is
        ' overwritten by the copy.
        mFicSELRAZOSaved = Config.Fonctions.RenvoiFichier(FichierSELRAZO.Text, ".selrazo", False)
        IO.File.Copy(mFicSELRAZO, mFicSELRAZOSaved, True)
        LANGMESSAGES.GetAvertissement("Data.32", "FICHIER", FichierSELRAZO.Text)

        Dim ms As String = GetSyntaxe()
        ' The script is sent for display only when the Genere box is checked.
        If ms <> "" And Genere.Checked = True Then RaiseEvent AffichePGM(ms)

    End Sub

    Private Sub Syntaxe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Syntaxe.Click
        If IsValide() = False Then Return
        Dim ms As String = GetSyntaxe()
        If ms <> "" Then onVisualiserPGM(ms)
    End Sub

    Protected Sub onVisualiserPGM(ByVal Code As String)
        RaiseEvent VisualiserPGM(Code)
    End Sub

    ''' <summary>
    ''' Builds the script from a header holding the current date and time, followed by the embedded
    ''' template text. Each ##...## placeholder in the template is then replaced.
    ''' </summary>
    Public Function GetSyntaxe() As String

        Dim retour As String

        retour = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
        retour = retour & vbCrLf

        Dim A As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        ' The template is read from the running assembly's embedded resources under this exact
        ' manifest name.
        Dim Mys As IO.Stream = A.GetManifestResourceStream("Selrazo.Data.PGM.CreationTable.mat")
        Dim sr As New IO.StreamReader(Mys)
        retour = retour & sr.ReadToEnd
        sr.Close()

        retour = retour.Replace("##SORTIE##", FichierSELRAZO.Text)
        ' The source is written as a library-dot-name derived from the CSV path.
        retour = retour.Replace("##SOURCE##", Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(mFicCSV))
        Dim msepvar As String = "  SeparateurVar = 'COMMA'"
        retour = retour.Replace("##SEPVAR##", msepvar)
        Dim mvars As String = "  NomsDansFichier"
        retour = retour.Replace("##LVARS##", mvars)
        retour = retour.Replace("##LTYPES##", "")
        ' The scan length matches the 1000 lines used by InitClasseCSV.
        retour = retour.Replace("##LSCAN##", " LongueurScan = 1000")

        Return retour

    End Function

    Private Sub DonneesImport_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

    End Sub

    ''' <summary>
    ''' Relays the control's CompileSilent event, matched by AddHandler in InitDonnees.
    ''' </summary>
    Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean)
        RaiseEvent Compile(Code, Silent, False)
    End Sub

    ''' <summary>
    ''' Passes the control's copy request on unchanged to whoever handles this form's event.
    ''' </summary>
    Public Sub onCopieFicSansDecomp(ByVal Tabin As String, ByVal TabOut As String, ByVal Keepvars As String)
        RaiseEvent CopieFicSansDecomp(Tabin, TabOut, Keepvars)
    End Sub

End Class
End Namespace
