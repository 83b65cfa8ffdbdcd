Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Selrazo.Config
Imports Xunit

''' <summary>
''' Jobs that follow one another in the running program, on the main window started as Main starts it (the fixture of
''' CynorelFenetresTests): the databases' end of loading during the start's dialogs, a script's steps after a DATABASE
''' block, the map window activated again after a data window.
''' </summary>
<Collection("Cynorel")>
Public Class CynorelEnchainementsTests

    ''' <summary>
    ''' A dialog of the start still up at the end of the main window's load (as the "Attention" box of a .mip named on
    ''' the command line), until the databases' end of loading, which looks for the window each second, has come: the
    ''' database tree is filled on the window's thread.
    ''' </summary>
    <Fact>
    Public Sub DatabasesLoadedWhileAStartDialogIsUpFillTheTreeOnTheWindowsThread()
        Dim Remplissages As New List(Of Integer)
        Dim Avant As Cynorel.MyParent = Cynorel.Champs.Maman
        ' The main window, once the start has made it and before it is shown.
        Dim Guet As New Thread(Sub()
                                   While Cynorel.Champs.Maman Is Avant
                                       Thread.Sleep(1)
                                   End While
                                   Dim Maman As Cynorel.MyParent = Cynorel.Champs.Maman
                                   AddHandler CynorelFenetresTests.Controle(Of Selrazo.Data.Formes.Database.DatabaseExplo)(Maman, "TreeBDD").TreeView1.AfterExpand,
                                       Sub() Remplissages.Add(Thread.CurrentThread.ManagedThreadId)
                                   AddHandler Maman.Load, Sub()
                                                              Dim Fin As Date = Now.AddSeconds(5)
                                                              While Remplissages.Count = 0 And Now < Fin
                                                                  Attendre(50)
                                                              End While
                                                          End Sub
                               End Sub) With {.IsBackground = True}
        Guet.Start()
        Using Fenetres As New CynorelFenetresTests
            Assert.Equal({Thread.CurrentThread.ManagedThreadId}, Remplissages.Distinct)
        End Using
    End Sub

    ''' <summary>A TAB step after a DATABASE ... FINDATABASE block of the same script makes its table.</summary>
    <Fact>
    Public Sub TabStepAfterADatabaseBlockMakesItsTable()
        Using Fenetres As New CynorelFenetresTests
            Selrazo.Langage.m_FonctionsDivers.TextPRG.Compile("Database SOURCES ; CREATE TABLE AVANT (X DOUBLE) ; FinDatabase ;" &
                " Tab Work.Apres ; X = 6 ; Stock ; FinTab ;", True)
            Dim T As New Selrazo.Data.MyTable
            T.Fichier = Path.Combine(Déclarations.CONFIG.GENERAL.mLibs("WORK"), "Apres.selrazo")
            Assert.Equal(1, T.N)
            T.CloseTable()
        End Using
    End Sub

    ''' <summary>
    ''' The data window that a script opens on the table of its PROC SQL (on the MariaDB base of tests/mariadb.env), then
    ''' the map window of the start, which has no data, clicked in the window bar: it becomes the active window.
    ''' </summary>
    <Fact>
    Public Sub MapWindowActivatedAfterTheDataWindowOfAProcSql()
        Dim M As Dictionary(Of String, String) = DataTests.MariaDB()
        Using Fenetres As New CynorelFenetresTests
            Selrazo.Langage.m_FonctionsDivers.TextPRG.Compile("Proc SQL ; CreateTable Work.Lue ; Pilote MYSQL ; Serveur " & M("SERVEUR") &
                " ; Base " & M("BASE") & " ; Utilisateur " & M("UTILISATEUR") & " ; MotDePasse " & M("MOTDEPASSE") &
                " ; Requete Texte = 'Select 6 AS X' ; FinProc ; Proc Affiche ; Table Work.Lue ; FinProc ;", True)
            Assert.Equal(1, Cynorel.Champs.DonC.Count)
            Dim Maman As Cynorel.MyParent = Cynorel.Champs.Maman
            CynorelFenetresTests.Controle(Of ToolStrip)(Maman, "ToolStripFenetre").Items.Cast(Of ToolStripItem).First(Function(I) I.Text.StartsWith("Carte")).PerformClick()
            Application.DoEvents()
            Assert.Same(Cynorel.Champs.CC(0), Maman.ActiveMdiChild)
        End Using
    End Sub
End Class
