Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Selrazo.Carte
Imports Selrazo.Carte.MenuCarte
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Xunit

''' <summary>
''' The map saved as an image from its dialog and as a raster by the script language, and
''' the hover border of the map's configuration. CartesControl is hosted as 016's map window hosts it, on tests/data
''' turned into MSH by the program's converter in a new data folder that is the library SOURCES, in the fr-FR culture.
''' A job's own dialogs are answered by the test (Reponses); any other modal window is closed and its text kept in
''' Messages, as is an exception raised in a window's event.
''' </summary>
<Collection("Config")>
Public Class CarteExportImageTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem38-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Size(900, 700)}
    Private ReadOnly CC As New CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly Reponses As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Repondus As New HashSet(Of Form)
    Private ReadOnly MenuFichier, MenuOutils As New ToolStripMenuItem

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Directory.CreateDirectory(Dossier)
        Déclarations.AppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mAppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        MyCONFIG.Load()
        MyCONFIG.LoadProcedures()
        Selrazo.Utilities.MyInstanceFactory.Instance(Selrazo.Utilities.MyInstanceFactory.TypeXMLObject.Background).Load()
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", Directory.CreateDirectory(Path.Combine(Dossier, "Temp")).FullName)
        Déclarations.CONFIG.GENERAL.mLibs.Add("SOURCES", Dossier)
        For Each F As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            File.Copy(F, Path.Combine(Dossier, Path.GetFileName(F)))
        Next
        AddHandler Gardien.Tick, AddressOf Repondre
        Gardien.Start()
        AddHandler Application.ThreadException, AddressOf Erreur

        Fenetre.Controls.Add(CC)
        Dim Barre As New MenuStrip
        Barre.Items.AddRange({MenuFichier, MenuOutils})
        Fenetre.Controls.Add(Barre)
        Fenetre.Show()
        Dim Panel As New Selrazo.Windows.Forms.MyDockFormPanelCarteNew
        Dim DC As New Selrazo.Data.DonneeControl
        Panel.AddControl(DC)
        CC.LoadControle(Fenetre, Panel, DC, True, False)
        MyMenuManager.SetMenuFichier(MenuFichier, CC)
        MyMenuManager.SetMenuOutils(MenuOutils, CC)
        Application.DoEvents()
    End Sub

    Private Sub Erreur(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        Messages.Add(e.Exception.ToString)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Gardien.Stop()
        RemoveHandler Application.ThreadException, AddressOf Erreur
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
            If F IsNot Fenetre Then F.Dispose()
        Next
        Fenetre.Dispose()
        Thread.CurrentThread.CurrentCulture = Culture
        Try
            Directory.Delete(Dossier, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Sub Repondre(ByVal sender As Object, ByVal e As EventArgs)
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
            If F.InvokeRequired OrElse Not F.Modal OrElse Repondus.Contains(F) Then Continue For
            Dim R As Action(Of Form) = Nothing
            If Reponses.TryGetValue(F.GetType, R) Then
                Reponses.Remove(F.GetType)
                Repondus.Add(F)
                F.BeginInvoke(Sub()
                                  Try
                                      R(F)
                                  Catch ex As Exception
                                      Messages.Add(F.GetType.Name & ": " & ex.ToString)
                                      F.DialogResult = DialogResult.Cancel
                                  End Try
                              End Sub)
            Else
                Dim T = F.Controls.Find("Texte", True)
                Messages.Add(F.GetType.Name & ": " & If(T.Length > 0, T(0).Text, F.Text))
                F.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    Private Shared Function Controle(Of T As Control)(ByVal F As Control, ByVal Nom As String) As T
        Return CynorelFenetresTests.Controle(Of T)(F, Nom)
    End Function

    Private Shared Sub Clique(ByVal F As Control, ByVal Nom As String)
        Controle(Of System.Windows.Forms.Button)(F, Nom).PerformClick()
        Application.DoEvents()
    End Sub

    Private Function MSH(ByVal Nom As String) As String
        Dim Fichier As String = Path.Combine(Dossier, Nom & ".msh")
        Dim Conv As New Formats.Externes.MyMIFtoMSH(Path.Combine(Dossier, Nom & ".mif"), Fichier)
        Return Fichier
    End Function

    ''' <summary>
    ''' Fichier > Enregistrer > Image, named plan, 400 pixels wide, Enregistrer: plan.bmp is written in SOURCES and the
    ''' map window keeps its map (the map-saved notice ran for every image, so the window took the picture as its map).
    ''' </summary>
    <Fact>
    Public Sub ImageEnregistreeSansDevenirLaCarteDeLaFenetre()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Dim Sauvees As New List(Of String)
        AddHandler CC.SaveMIC, AddressOf Sauvees.Add
        Reponses(GetType(Formes.Divers.ExportImage)) =
            Sub(F)
                Controle(Of Control)(F, "Nom").Text = "plan"
                Controle(Of Control)(F, "X").Text = "400"
                Clique(F, "Button2")
            End Sub
        CarteCouchesTests.Clic(MenuFichier, 2, 5)

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Empty(Reponses)
        Assert.True(File.Exists(Path.Combine(Dossier, "plan.bmp")))
        Assert.Empty(Sauvees)
    End Sub

    ''' <summary>
    ''' PROC COUCHEMSH, SAUVER FICHIER = SOURCES.carte MIR on a 600 x 450 map: the pixels go to carte.bmp and carte.mir
    ''' names that picture (the pixels were written to carte.mir, then overwritten by its own description).
    ''' </summary>
    <Fact>
    Public Sub RasterEnregistreParLeLangage()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Dim Langage As Selrazo.Langage.ClasseLangage = Selrazo.Langage.m_FonctionsDivers.TextPRG
        Dim Active As Selrazo.Langage.ClasseLangage.GetActiveCarteControlEventHandler = Sub(ByRef C As CartesControl) C = CC
        AddHandler Langage.GetActiveCarteControl, Active
        Try
            Langage.Compile("Proc Carte; TailleCadre Width = 600 Height = 450; FinProc; Proc CoucheMsh; Sauver Fichier = SOURCES.carte Mir; FinProc;")
        Finally
            RemoveHandler Langage.GetActiveCarteControl, Active
        End Try

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Using Image As New Bitmap(Path.Combine(Dossier, "carte.bmp"))
            Assert.Equal(600, Image.Width)
        End Using
        Assert.StartsWith("Fichier """, File.ReadAllLines(Path.Combine(Dossier, "carte.mir"))(0))
        Assert.EndsWith("carte.bmp""", File.ReadAllLines(Path.Combine(Dossier, "carte.mir"))(0))
    End Sub

    ''' <summary>
    ''' Outils > Configuration > Config par défaut, its map settings, another border picked for the hover and confirmed:
    ''' the hover border takes it and the selection border keeps its own (the choice went to the selection border).
    ''' </summary>
    <Fact>
    Public Sub BordDeSurvolConfigure()
        Dim Selection As String = Déclarations.CONFIG.CARTE.SelectionBord
        Dim Choisi As String = Nothing
        Reponses(GetType(Formes.Divers.ConfigOPTIONS)) =
            Sub(F)
                Clique(F, "Button5")
                F.DialogResult = DialogResult.Cancel
            End Sub
        Reponses(GetType(Formes.Divers.ConfigCarteBack)) =
            Sub(F)
                Dim Liste = Controle(Of ComboBox)(Controle(Of Control)(F, "SurvolBord"), "Liste")
                Liste.SelectedIndex = Enumerable.Range(0, Liste.Items.Count).First(
                    Function(i) Not {Déclarations.CONFIG.CARTE.SurvolBord.ToUpper, Selection.ToUpper}.Contains(Liste.GetItemText(Liste.Items(i)).ToUpper))
                Choisi = Liste.Text
                Clique(F, "Button1")
            End Sub
        CarteCouchesTests.Clic(MenuOutils, 5, 1)

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Empty(Reponses)
        Assert.Equal(Choisi, Déclarations.CONFIG.CARTE.SurvolBord)
        ' The selection's combo shows its border as the list spells it, and keeps that spelling.
        Assert.Equal(Selection, Déclarations.CONFIG.CARTE.SelectionBord, ignoreCase:=True)
    End Sub

End Class
