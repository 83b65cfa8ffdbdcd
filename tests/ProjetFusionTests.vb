' Tests the flowchart project file round trip, the refusal of a file that is not a project, and
' the data-language merge of two maps with different columns. The project tests reuse the
' ProjetTests fixture: temporary folder D, window and canvas, plus Ajoute, Lie and Villes. Warning
' windows are closed by a WinForms timer, whose ticks are handled while a modal dialog pumps
' messages. This keeps a warning from blocking the test and lets the test check whether one
' appeared.
Imports System.IO
Imports SELRAZO.Config
Imports SELRAZO.Data
Imports SELRAZO.Projet
Imports SELRAZO.Projet.Formes.Controls
Imports SELRAZO.Projet.Interfaces
Imports SELRAZO.Projet.Outils
Imports Xunit

Partial Public Class ProjetTests

    ''' <summary>
    ''' A project saved, opened, saved again unchanged and opened again is the same project: its
    ''' tools and the links between them; saved once more, its file does not grow.
    ''' </summary>
    <Fact>
    Public Sub ProjetEnregistreDeuxFoisSeRouvre()
        ' Every "Attention" window seen is recorded and closed; Assert.Empty below then proves
        ' that none opened.
        Dim Messages As New List(Of String)
        Dim Minuterie As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler Minuterie.Tick,
            Sub()
                For Each F As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Text = "Attention").ToList
                    Messages.Add(F.Text)
                    F.Close()
                Next
            End Sub
        Minuterie.Start()
        Dim Table As MyTable = Villes()
        Dim Don As IOutil = Ajoute(TypeOutil.FichierDonnees, 60, 60)
        Dim Filtre As IOutil = Ajoute(TypeOutil.Filtre, 220, 60)
        Dim Stat As IOutil = Ajoute(TypeOutil.Aggregation, 380, 60)
        CType(Don, IJointurable).FichierSELRAZO = Table.Fichier
        CType(Don, IJointurable).Variables = Table.VariablesAttributs
        Lie(Don, Filtre)
        Lie(Filtre, Stat)

        ' Three separate files let the second and third saves be compared by size.
        Dim Mip As String() = {"Un", "Deux", "Trois"}.Select(Function(n) Path.Combine(D, n & ".mip")).ToArray
        Canevas.EnregistrerSous(Mip(0))
        ' Each reopen goes onto a new canvas in the same window, so what is checked was built from
        ' the file alone.
        Dim Rouvert As New MyOrganControl(Fenetre)
        Fenetre.Controls.Add(Rouvert)
        Rouvert.Ouvrir(Mip(0))
        Rouvert.EnregistrerSous(Mip(1))
        Dim Encore As New MyOrganControl(Fenetre)
        Fenetre.Controls.Add(Encore)
        Encore.Ouvrir(Mip(1))
        Encore.EnregistrerSous(Mip(2))
        Minuterie.Stop()

        Assert.Empty(Messages)
        Assert.Equal(3, Encore.mOutils.Count)
        Assert.Equal(2, Encore.mOutils.mLiens.Count)
        ' Tools are looked up by the original keys, so the keys survive save and open. Fils and
        ' Peres check that each link kept its direction.
        Dim F2 As IOutil = Encore.mOutils(Filtre.Cle)
        Assert.Same(Encore.mOutils(Stat.Cle), F2.Fils(0))
        Assert.Same(Encore.mOutils(Don.Cle), F2.Peres(0))
        ' The second and third saves are compared, not the first and second.
        Assert.Equal(New FileInfo(Mip(1)).Length, New FileInfo(Mip(2)).Length)
    End Sub

    ''' <summary>
    ''' A file that is not a project is refused with its message, and the project in place stays.
    ''' </summary>
    <Fact>
    Public Sub UnFichierQuiNEstPasUnProjetLaisseLeProjetOuvert()
        Dim Minuterie As New System.Windows.Forms.Timer With {.Interval = 100}
        ' Both "Attention" and "Sauvegarde" windows are closed without being recorded.
        AddHandler Minuterie.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(x) x.Text = "Attention" OrElse x.Text = "Sauvegarde").ToList.ForEach(Sub(F) F.Close())
        Minuterie.Start()
        ' The tool placed first lets the count of 1 after the refusal show that the open project
        ' was kept.
        Ajoute(TypeOutil.FichierDonnees, 60, 60)
        Dim Faux As String = Path.Combine(D, "Faux.mip")
        File.WriteAllText(Faux, "pas un projet")
        Assert.Throws(Of InvalidDataException)(Sub() Canevas.Ouvrir(Faux))
        Minuterie.Stop()
        Assert.Equal(1, Canevas.mOutils.Count)
    End Sub

End Class

Partial Public Class DataProceduresTests

    ''' <summary>
    ''' PROC FUSIONMSH of two maps whose tables hold different variables: the second map's rows
    ''' are missing in the variables that only the first has, and the reverse.
    ''' </summary>
    <Fact>
    Public Sub FusionMshDeTablesDifferentes()
        ' One region: a single closed polygon of 5 points, then its pen and brush. The north map
        ' uses it twice, giving two rows, and the south map once.
        Dim Carre As String() = {"Region  1", "  5", "2 47", "3 47", "3 48", "2 48", "2 47", "    Pen (1,2,0)", "    Brush (2,16777215,16777215)"}
        File.WriteAllLines(Fonctions.RenvoiFichier("Work.nord", ".mif", False),
                           {"Version 300", "Charset ""WindowsLatin1""", "Delimiter "",""", "CoordSys Earth Projection 1, 104", "Columns 3", "  CODE Char(4)", "  NOM Char(20)", "  SURFACE Float", "Data"}.Concat(Carre).Concat(Carre))
        File.WriteAllLines(Fonctions.RenvoiFichier("Work.nord", ".mid", False), {"""A1"",""NordEst"",7800", """A2"",""Nord"",5100"})
        File.WriteAllLines(Fonctions.RenvoiFichier("Work.sud", ".mif", False),
                           {"Version 300", "Charset ""WindowsLatin1""", "Delimiter "",""", "CoordSys Earth Projection 1, 104", "Columns 2", "  CODE Char(4)", "  POP Float", "Data"}.Concat(Carre))
        File.WriteAllLines(Fonctions.RenvoiFichier("Work.sud", ".mid", False), {"""B1"",320"})
        ' The steps run in order: each MIF is converted to MSH, then both MSH files are merged.
        Execute("Proc MIFTOMSH ; FichierMIF Work.nord.mif ; FichierMSH Work.nord.msh ; Finproc ;" &
                "Proc MIFTOMSH ; FichierMIF Work.sud.mif ; FichierMSH Work.sud.msh ; Finproc ;" &
                "Proc FUSIONMSH ; Fichier1MSH Work.nord.msh ; Fichier2MSH Work.sud.msh ; Sortie Fichier=Work.fusion.msh ; Finproc ;")
        ' The first map's columns come first, followed by the second map's column that the first
        ' lacks; _ID_ is left out.
        Assert.Equal({"CODE", "NOM", "SURFACE", "POP"}, Noms("Work.fusion").Where(Function(n) n <> "_ID_"))
        ' In the merged rows, a missing text value comes out empty and a missing number as ",".
        Assert.Equal({"A1|NordEst|7800|,", "A2|Nord|5100|,", "B1||,|320"}, Lignes("Work.fusion"))
    End Sub

End Class
