Imports System.Reflection
Imports System.Windows.Forms
Imports Selrazo.Config
Imports Xunit

''' <summary>
''' Cynorel started as Main starts it (the fixture of CynorelFenetresTests): a map's table changed from its
''' Table attributaire menu once the map's labels are drawn.
''' </summary>
<Collection("Cynorel")>
Public Class DataEtiquettesTests

    ''' <summary>
    ''' A map opened (zones.msh), Analyses > Étiquettes..., Ajouter, NOM, Appliquer; then Table attributaire >
    ''' Structure de la table..., a label changed, Appliquer: the file keeps its rows; the labels drawn again tile by tile
    ''' still read their rows, and the structure changes again after them; a second label is added.
    ''' </summary>
    <Fact>
    Public Sub LaStructureSeChangeApresLeDessinDesEtiquettes()
        Using Fenetres As New CynorelFenetresTests
            Fenetres.Reponses(GetType(Selrazo.Windows.Forms.Librairies.OpenFile)) =
                Sub(F)
                    CynorelFenetresTests.Controle(Of Control)(F, "Nom").Text = "zones.msh"
                    CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
                End Sub
            Fenetres.FermeFenetres()
            Fenetres.Fenetre(0)
            Dim CC = CynorelFenetresTests.Controle(Of Selrazo.Carte.CartesControl)(Cynorel.Champs.CC(0), "CartesControl1")
            ' Analyses > Étiquettes..., Ajouter, NOM, Appliquer.
            Dim AjouteUneEtiquette = Sub()
                Fenetres.Reponses(GetType(Selrazo.Carte.Formes.Dessin.Etiquettes.DessinEtiquettesProprietes)) =
                    Sub(F)
                        CynorelFenetresTests.Controle(Of ComboBox)(F, "ListVar").SelectedItem = "NOM"
                        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
                    End Sub
                Fenetres.Reponses(GetType(Selrazo.Carte.Formes.Dessin.Etiquettes.DessinEtiquettesModify)) =
                    Sub(F)
                        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
                        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button3").PerformClick()
                    End Sub
                Fenetres.Clic(Déclarations.NEWLANG.GetItemByNumber("Carte.4").ToString, 3)
            End Sub
            AjouteUneEtiquette()
            Dim Centre As Selrazo.Carte.Base.MyCarte = CType(CC.mCarte.Item(4), Selrazo.Carte.Base.MyCarte)
            Assert.Equal("Centre", Centre.Etiquettes("ETIQUETTES 1").Texte)
            Dim Fichier As String = CC.mCarte.TableSELRAZO.Fichier
            ' Table attributaire > Structure de la table..., the first variable's label changed, Appliquer.
            Dim ChangeLaStructure = Sub(Nouveau As String)
                Fenetres.Reponses(GetType(Selrazo.Data.Formes.Variables.StructureTable)) =
                    Sub(F)
                        Dim Label As Control = CynorelFenetresTests.Controle(Of Control)(F, "VLabel")
                        Label.Text = Nouveau
                        GetType(Control).GetMethod("OnLeave", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Label, {EventArgs.Empty})
                        Try
                            CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Appliquer").PerformClick()
                        Catch ex As Exception
                            Fenetres.Messages.Add(ex.Message)
                            F.Close()
                        End Try
                    End Sub
                Fenetres.Clic(Déclarations.NEWLANG.GetItemByNumber("Carte.3").ToString, 7)
                Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
                Dim T As New Selrazo.Data.MyTable With {.Fichier = Fichier}
                Assert.Equal(Nouveau, T.VariablesAttributs.Item(0).Label)
                Assert.Equal(9, T.N)
            End Sub
            ChangeLaStructure("Code")
            ' The labels drawn again tile by tile, as a label moved over the whole map is, then the structure changed
            ' again.
            Centre.Etiquettes("ETIQUETTES 1").Texte = ""
            CC.mCarte.mFileIDs = Selrazo.Carte.Base.Divers.MyBMPCalques.GetFileIDs(CC.mCarte.mWidth, CC.mCarte.mHeight, New System.Drawing.Rectangle(0, 0, CC.mCarte.mWidth, CC.mCarte.mHeight))
            Assert.True(CC.EtiquetteChanged("ETIQUETTES 1"))
            Assert.Equal("Centre", Centre.Etiquettes("ETIQUETTES 1").Texte)
            ChangeLaStructure("Code de zone")
            ' A second label added beside the first: the label dialog lists the others to attach it to.
            AjouteUneEtiquette()
            Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
            Assert.Equal("Centre", Centre.Etiquettes("ETIQUETTES 2").Texte)
        End Using
    End Sub
End Class
