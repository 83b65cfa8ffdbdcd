' Loads a dBase file into a working table file, shows that table in a data control for editing,
' saves a copy under a chosen name and builds program text from an embedded template. On Load,
' InitialiseDC creates the data control, InitClasseDBF passes the DBF to AssistantImportDBF and
' keeps the path of the table it returns, and InitDonnees opens that table and attaches the
' control's handlers. Whether the working file exists on disk is the shared test for "data is
' open" and for whether handlers are attached. Compile and copy requests from the control are
' re-raised as this form's own events. The working file is deleted when the form closes or when
' another DBF replaces it.
Imports System.IO
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Fonctions

Namespace Formes.Variables
Public Class DonneesImportDBF : Inherits Selrazo.Windows.Forms.MyToolBoxStyle

#Region "Variables"
    ''' <summary>
    ''' Path of the source DBF; set by the constructor and replaced each time OuvreFichier accepts a
    ''' new file.
    ''' </summary>
    Private mFicDBF As String
    ''' <summary>
    ''' Path of the working table file. File.Exists on this path decides whether data is shown,
    ''' whether handlers are attached and whether there is anything to save or delete.
    ''' </summary>
    Private mFicSELRAZO As String
    ''' <summary>
    ''' Destination of the last copy written by Button3.
    ''' </summary>
    Private mFicSELRAZOSaved As String
    Private mBdd As Selrazo.Data.Access.MyDataAccessDBase
    Private mNomVar As String = ""
#End Region

#Region " Déclaration des évènements "
    ''' <summary>
    ''' In this code it is raised only from onCompile, which always passes Forced as False.
    ''' </summary>
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event CopieFicSansDecomp(ByVal Tabin As String, ByVal TabOut As String, ByVal Keepvars As String)
    Public Event VisualiserPGM(ByVal Code As Object)
    Public Event AffichePGM(ByVal Code As Object)
#End Region
    ''' <summary>
    ''' Stays True until Load has finished all three initialisation steps.
    ''' </summary>
    Private IsLock As Boolean = True
    Public Sub New(ByVal Fic As String)
        'Appel requis par le Concepteur Windows Forms
        InitializeComponent()
        ' Only the path is stored here; nothing is read until Load.
        mFicDBF = Fic
    End Sub

    Private Sub DonneesPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The control must exist before InitDonnees calls DDBF.OuvreDonnees, so this order cannot
        ' change.
        InitialiseDC()
        InitClasseDBF()
        InitDonnees(False)
        IsLock = False
    End Sub
#Region "Initialisation des fonctions de contrôles des données"
    Private Sub InitialiseDC()
        Me.DDBF = New Selrazo.Data.DonneeControl
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.PanelDBF.SuspendLayout()
        Me.Panel3.SuspendLayout()

        ' DDBF is added before Panel3, which puts Panel3 last in the collection, so WinForms docks
        ' Panel3 to the top first and DDBF fills the remaining space.
        Me.PanelDBF.Controls.Add(Me.DDBF)
        Me.PanelDBF.Controls.Add(Me.Panel3)

        '
        'Label1
        '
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
        'DDBF
        '
        Me.DDBF.AllowDrop = True
        Me.DDBF.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DDBF.Location = New System.Drawing.Point(0, 0)
        Me.DDBF.Name = "DDBF"
        Me.DDBF.Size = New System.Drawing.Size(664, 461)
        Me.DDBF.TabIndex = 0
        Me.PanelDBF.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
    End Sub
    Private Sub InitClasseDBF()
        ' When the source or the assistant result is missing, mFicSELRAZO stays Nothing.
        ' File.Exists returns False for it, so every later check treats it as no file opened.
        If IO.File.Exists(mFicDBF) Then
            mBdd = Selrazo.Data.Access.MyDataAccessDBase.AssistantImportDBF(mFicDBF)
            If mBdd IsNot Nothing Then
                If mBdd.Table IsNot Nothing Then
                    ' The returned table's file, not the DBF itself, becomes the working file that
                    ' is edited, copied on save and later deleted.
                    mFicSELRAZO = mBdd.Table.Fichier
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sortie chooses what happens when the DBF is missing. Load passes False, so a bad constructor
    ''' path opens the file dialog. OuvreFichier passes True, so a chosen file that no longer exists
    ''' closes the form.
    ''' </summary>
    Private Sub InitDonnees(ByVal Sortie As Boolean)
        If File.Exists(mFicDBF) Then
            If File.Exists(mFicSELRAZO) Then
                DDBF.OuvreDonnees(mFicSELRAZO)
                DDBF.IsFond = False
                ' Handlers are attached only under this condition, and CloseDExcel and the Closing
                ' handler detach them under the same test, so each attach is paired with one
                ' detach.
                AddHandler DDBF.CompileSilent, AddressOf onCompile
                AddHandler DDBF.CopieFicSansDecomp, AddressOf onCopieFicSansDecomp
            End If
        ElseIf Sortie Then
            Me.Close()
        Else
            OuvreFichier()
        End If
    End Sub

    ''' <summary>
    ''' Detaches the handlers, closes the control and then deletes the working file. Delete errors
    ''' are swallowed so that closing always completes.
    ''' </summary>
    Private Sub DonneesPanel_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If File.Exists(mFicSELRAZO) Then
            RemoveHandler DDBF.CompileSilent, AddressOf onCompile
            RemoveHandler DDBF.CopieFicSansDecomp, AddressOf onCopieFicSansDecomp
        End If
        DDBF.Close()
        If File.Exists(mFicSELRAZO) Then
            Try
                File.Delete(mFicSELRAZO)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        ' When the form is shown as a dialog, setting DialogResult closes it, which runs the
        ' Closing cleanup.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        OuvreFichier()
    End Sub
    ''' <summary>
    ''' Cancelling the dialog changes nothing. On OK, the old working path is saved, the handlers
    ''' are detached, the state is reset and the load is run again.
    ''' </summary>
    Private Sub OuvreFichier()
        Dim Find As New Selrazo.Windows.Forms.Librairies.OpenFile

        Find.Filter = "Fichier DBase (*.dbf)|*.dbf"
        If Find.ShowDialog = DialogResult.OK Then
            Dim Ancien As String = mFicSELRAZO
            CloseDExcel()
            mFicDBF = Find.FileName
            ' Clearing the path means that if the assistant returns no table, File.Exists("") is
            ' False and no data counts as open.
            mFicSELRAZO = ""
            InitClasseDBF()
            InitDonnees(True)
            ' The old file is deleted only if it differs from the new one, so the file that was
            ' just opened is never removed.
            If File.Exists(Ancien) AndAlso Ancien <> mFicSELRAZO Then
                Try
                    File.Delete(Ancien)
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If File.Exists(mFicSELRAZO) Then
            DDBF.AjouteVar()
        End If
    End Sub
    ''' <summary>
    ''' Checks are made in order: working file present, output name chosen, then a table built on
    ''' the working file whose N is not 0. The first failure shows a warning and returns False.
    ''' </summary>
    Public Function IsValide() As Boolean
        If Not File.Exists(mFicSELRAZO) Then
            LANGMESSAGES.GetAvertissement("Aucun fichier n'est ouvert.")
            Return False
        End If
        If String.IsNullOrEmpty(FichierSELRAZO.Text) Then
            LANGMESSAGES.GetAvertissement("Vous devez choisir un fichier de sortie.")
            Return False
        End If
        Dim Tab As New Selrazo.Data.MyTable
        Tab.Fichier = mFicSELRAZO
        If Tab.N = 0 Then
            LANGMESSAGES.GetAvertissement("Aucune données disponible dans la table importée.")
            Return False
        End If
        Return True
    End Function
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If IsValide() Then
            ' RenvoiFichier turns the chosen name into a .selrazo path. File.Copy overwrites any
            ' file already there.
            mFicSELRAZOSaved = RenvoiFichier(FichierSELRAZO.Text, ".selrazo", False)
            File.Copy(mFicSELRAZO, mFicSELRAZOSaved, True)
            LANGMESSAGES.GetAvertissement("Data.32", "FICHIER", FichierSELRAZO.Text)
            Dim Code As String = GetSyntaxe()
            ' Generated code is passed on only when the Genere box is checked and the template
            ' produced text.
            If Code <> "" And Genere.Checked Then
                RaiseEvent AffichePGM(Code)
            End If
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim Find As New Selrazo.Windows.Forms.Librairies.SaveFile

        Find.Filter = "Fichier Cynorel (*.selrazo)|*.selrazo"
        Find.IsValideNameCouche = True
        If Find.ShowDialog = DialogResult.OK Then
            ' FichierSELRAZO is disabled in the designer, so this dialog is the only way to fill
            ' it. It holds the value from Get_Librairie_Dot_Nom_FromFileWithOutExtension, not the
            ' chosen path.
            FichierSELRAZO.Text = Get_Librairie_Dot_Nom_FromFileWithOutExtension(Find.FileName)
        End If
    End Sub

    Private Sub Syntaxe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Syntaxe.Click
        If IsValide() Then
            Dim Code As String = GetSyntaxe()
            If Code <> "" Then
                onVisualiserPGM(Code)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Protected, so derived forms can raise VisualiserPGM through the same path.
    ''' </summary>
    Protected Sub onVisualiserPGM(ByVal Code As String)
        RaiseEvent VisualiserPGM(Code)
    End Sub
    ''' <summary>
    ''' Builds a header with the current date and time, appends the embedded ImportDBF.mat template,
    ''' then fills the placeholders. For example, with FichierSELRAZO set to "Lib.Nom", "##SORTIE##"
    ''' becomes "Lib.Nom", and "##SOURCE##" becomes the name derived from mFicDBF.
    ''' </summary>
    Public Function GetSyntaxe() As String
        Dim Txt As String = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbNewLine & vbNewLine
        Dim ASM As System.Reflection.Assembly
        Dim MyStreamReader As StreamReader
        Dim Stream As Stream
        Txt &= vbNewLine
        ASM = System.Reflection.Assembly.GetExecutingAssembly
        ' The resource name must match exactly; if it does not, the stream is Nothing and the
        ' StreamReader constructor throws.
        Stream = ASM.GetManifestResourceStream("Selrazo.Data.PGM.ImportDBF.mat")
        MyStreamReader = New StreamReader(Stream)
        Txt &= MyStreamReader.ReadToEnd
        MyStreamReader.Close()

        Txt = Txt.Replace("##SORTIE##", FichierSELRAZO.Text)
        Txt = Txt.Replace("##SOURCE##", Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(mFicDBF))
        Return Txt
    End Function
    ''' <summary>
    ''' Only detaches the handlers. It neither closes the control nor deletes the working file;
    ''' OuvreFichier does the deletion.
    ''' </summary>
    Private Sub CloseDExcel()
        If File.Exists(mFicSELRAZO) Then
            RemoveHandler DDBF.CompileSilent, AddressOf onCompile
            RemoveHandler DDBF.CopieFicSansDecomp, AddressOf onCopieFicSansDecomp
        End If
    End Sub
    ''' <summary>
    ''' Adds Forced = False when relaying the control's two-argument request.
    ''' </summary>
    Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean)
        RaiseEvent Compile(Code, Silent, False)
    End Sub
    ''' <summary>
    ''' Passes the control's copy request through unchanged.
    ''' </summary>
    Public Sub onCopieFicSansDecomp(ByVal Tabin As String, ByVal TabOut As String, ByVal Keepvars As String)
        RaiseEvent CopieFicSansDecomp(Tabin, TabOut, Keepvars)
    End Sub
#End Region

End Class
End Namespace
