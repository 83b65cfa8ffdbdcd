Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Selrazo.Carte
Imports Selrazo.Carte.MenuCarte
Imports Xunit

''' <summary>
''' The map after the 3D view, and dialogs of the map window closed and opened again,
''' in the map windows of CarteCouchesTests and CarteAnalysesTests.
''' </summary>
Partial Public Class CarteCouchesTests

    ''' <summary>
    ''' Carte > Vue 3D, turned about X, Appliquer à la carte: the map window is painted again once the map is drawn with
    ''' its 3D layer (it was painted as the dialog closed, before; then only where something covered it).
    ''' </summary>
    <Fact>
    Public Sub VueEn3DAppliqueeRepeintLaCarte()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Dim Repeinte As Boolean = False
        AddHandler CC.mCarte.DessinChanged, Sub() Repeinte = False
        AddHandler CC.P.Invalidated, Sub() Repeinte = True
        Reponses(GetType(Formes.Transformations.MyVueRotation)) =
            Sub(F)
                CynorelFenetresTests.Controle(Of NumericUpDown)(F, "Pas").Value = 45
                Dim Moins As Control = CynorelFenetresTests.Controle(Of Control)(F, "XMoins")
                CarteGeorefTests.Souris(Moins, "OnMouseDown", 1, 1, MouseButtons.Left)
                For i As Integer = 1 To 100
                    If CynorelFenetresTests.Controle(Of Control)(F, "RX").Text <> "0" Then Exit For
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                Next
                CarteGeorefTests.Souris(Moins, "OnMouseUp", 1, 1, MouseButtons.Left)
                Clique(F, "Button3")
            End Sub
        Clic(MenuCarte, 20)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.True(CC.mCarte.mCarte3D.IsAffiche)
        Assert.True(Repeinte)
    End Sub

    ''' <summary>
    ''' Couches > Icônes: a group of 20-pixel badges added, the window closed; opened again, the group made 40 pixels
    ''' wide, Appliquer: the group takes it. Couches > Objets > Dessin: a group and an identifier added, the window
    ''' closed; opened again, Commencer le dessin: the map draws that object. (Opened again, both windows showed no
    ''' selected group nor identifier, and did nothing.)
    ''' </summary>
    <Fact>
    Public Sub IconesEtObjetsRouvertsGardentLeurGroupe()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Dim Badge As String = Path.Combine(Dossier, "badge.png")
        Using B As New Bitmap(16, 16)
            B.Save(Badge, Imaging.ImageFormat.Png)
        End Using
        Clic(MenuCouches, 8)
        Dim Icones = Outils(Of Formes.Dessin.Icones.DessinIcones).Single
        CynorelFenetresTests.Controle(Of NumericUpDown)(Icones, "L").Value = 20
        CynorelFenetresTests.Controle(Of Control)(Icones, "AddGR").Text = "ICO1"
        CynorelFenetresTests.Controle(Of Control)(Icones, "Fic").Text = Badge
        Clique(Icones, "Button1")
        Clique(Icones, "Fermer")
        Clic(MenuCouches, 8)
        Icones = Outils(Of Formes.Dessin.Icones.DessinIcones).Single
        CynorelFenetresTests.Controle(Of NumericUpDown)(Icones, "L").Value = 40
        Clique(Icones, "Button3")
        Assert.Equal(40, CC.mCarte.mIcones("ICO1").Width)

        Reponses(GetType(Formes.Dessin.Objets.DessinObjetsProprietes)) = Sub(D) D.DialogResult = DialogResult.OK
        Clic(MenuCouches, 6, 3)
        Dim Objets = Outils(Of Formes.Dessin.Objets.DessinObjets).Single
        CynorelFenetresTests.Controle(Of CheckBox)(Objets, "IsMessage").Checked = False
        CynorelFenetresTests.Controle(Of Control)(Objets, "AddGR").Text = "OBJ1"
        Clique(Objets, "Button1")
        CynorelFenetresTests.Controle(Of Control)(Objets, "AddID").Text = "A1"
        Clique(Objets, "Button2")
        Clique(Objets, "Fermer")
        Clic(MenuCouches, 6, 3)
        Objets = Outils(Of Formes.Dessin.Objets.DessinObjets).Single
        CynorelFenetresTests.Controle(Of CheckBox)(Objets, "IsMessage").Checked = False
        Clique(Objets, "Button4")
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(Fonctions.ModificationMode.DessinObjets, CC.Mode)
    End Sub

End Class

Partial Public Class CarteAnalysesTests

    ''' <summary>
    ''' Analyses > Discrétisation > Choix des variables on the towns, then Fermer: the window closes (it stayed open over
    ''' the map until the program ended).
    ''' </summary>
    <Fact>
    Public Sub VariableDAnalyseSeFerme()
        Ouvre("villes")
        Reponses(GetType(Formes.Discretisation.MMTChangeValeur)) = Sub(F) Champ(Of System.Windows.Forms.Button)(F, "Fermer").PerformClick()
        Clic(MenuAnalyses, 0, 1)
        Application.DoEvents()
        Assert.Empty(Messages)
        Assert.Empty(Application.OpenForms.OfType(Of Formes.Discretisation.MMTChangeValeur))
    End Sub

End Class
