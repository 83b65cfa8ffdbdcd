Imports System.IO
Imports System.Windows.Forms
Imports Selrazo.Carte
Imports Selrazo.Parseur.GeoProjections
Imports Xunit

''' <summary>The network analyses of a map window, on the host of CarteAnalysesTests.</summary>
Partial Public Class CarteAnalysesTests

    ''' <summary>
    ''' Flot maximal on a directed network: the roads of tests/data one way only (CAPAB, CAPBA all 0), V5 - V3 turned
    ''' into V3 - V5. The labelling once gave backward labels to arcs without flow and never ended.
    ''' </summary>
    <Fact>
    Public Sub FordFulkersonSurUnReseauOriente()
        Dim Lignes As New List(Of String)(File.ReadAllLines(Path.Combine(Dossier, "reseau.mif")))
        Lignes(4) = "Columns 4"
        Lignes(7) = "  CAPAB Float"
        Lignes.Insert(8, "  CAPBA Float")
        Lignes(Lignes.IndexOf("Line 2.5 45.5 4.5 45.5")) = "Line 4.5 45.5 2.5 45.5"
        File.WriteAllLines(Path.Combine(Dossier, "oriente.mif"), Lignes)
        File.WriteAllLines(Path.Combine(Dossier, "oriente.mid"), File.ReadAllLines(Path.Combine(Dossier, "reseau.mid")).Select(
            Function(L) If(L.StartsWith("""V5"""), """V3"",""V5"",40", L) & ",0"))
        Ouvre(EnMetres("oriente"), EnMetres("zones"))
        CC.SetIDORIVar("ORIGINE")
        CC.SetIDDESTVar("DESTINATION")
        Clic(MenuCouches, 2, 9)
        Dim F = Outil(Of Formes.Dessin.Reseaux.FordFulkerson)()
        Champ(Of ComboBox)(F, "NoeudA").Text = "V1"
        Champ(Of System.Windows.Forms.Button)(F, "AddA").PerformClick()
        Champ(Of ComboBox)(F, "NoeudB").Text = "V3"
        Champ(Of System.Windows.Forms.Button)(F, "AddB").PerformClick()
        Champ(Of ComboBox)(F, "VariableAversB").Text = "CAPAB"
        Champ(Of ComboBox)(F, "VariableBversA").Text = "CAPBA"
        Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
        Assert.Empty(Messages)
        ' V1 - V2 - V3 (10) and V1 - V4 - V3 (25); V5 is reached but leads nowhere.
        Assert.Contains("35", Champ(Of Label)(F, "Resultat").Text)
    End Sub

    ''' <summary>
    ''' Dijkstra from V1 to V3, then Exporter la liste: the length shown with its decimals, not through COUT's format,
    ''' and the list's row written to the table chosen in the save dialog.
    ''' </summary>
    <Fact>
    Public Sub DijkstraMontreEtExporteLesLongueurs()
        Ouvre("reseau")
        Clic(MenuCouches, 2, 8)
        Dim F = Outil(Of Formes.Dessin.Reseaux.Dijkstra)()
        Champ(Of ComboBox)(F, "Variables").Text = "COUT"
        Champ(Of ComboBox)(F, "NoeudA").Text = New MyTriPoint(2.5, 47.5).ToString
        Champ(Of ComboBox)(F, "NoeudB").Text = New MyTriPoint(4.5, 45.5).ToString
        Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
        Dim Chemin As ListViewItem = Champ(Of Selrazo.Windows.Forms.ListView)(F, "ListeChemin").Items(0)
        ' The diagonal V1 - V2 - V3, 2 x 1.41 in the map's units, in minutes at the default 90.
        Dim Longueur As String = (2 * Math.Sqrt(2) / 90 * 60).ToString("0.00")
        Dim Table As String = Nothing
        Reponses(GetType(Selrazo.Windows.Forms.Librairies.SaveFile)) =
            Sub(S)
                S.Controls.Find("Nom", True)(0).Text = "chemins"
                CType(S.Controls.Find("Button2", True)(0), System.Windows.Forms.Button).PerformClick()
                Table = CType(S, Selrazo.Windows.Forms.Librairies.SaveFile).FileName
            End Sub
        Champ(Of System.Windows.Forms.Button)(F, "Button4").PerformClick()
        Assert.Empty(Messages)
        Dim T As New Selrazo.Data.MyTable With {.Fichier = Table}
        Assert.Equal(1, T.N)
        Assert.Equal({"COUT", Longueur, Chemin.SubItems(2).Text}, T.RecupLigneTexte(1).Select(Function(V) V.Trim))
        T.CloseTable()
    End Sub
End Class

''' <summary>Points added to a trace in the GPS window's trace editor, on the host of CarteEditeurGPSTests.</summary>
Partial Public Class CarteEditeurGPSTests

    ''' <summary>
    ''' Dessiner des points after the trace's last point, then the pointer over the new point: its figures are shown
    ''' (the speeds were not rebuilt for it) and the trace keeps it.
    ''' </summary>
    <Fact>
    Public Sub EditeurAjouteUnPointApresLeDernier()
        OuvreTrace()
        Dim Trace As Couches.Traces.MyTraceGPS = Nothing
        Dim N As Integer
        Prog.Reponses(GetType(Formes.Dessin.Traces.EditTraceGPS)) =
            Sub(F)
                Dim E = CType(F, Formes.Dessin.Traces.EditTraceGPS)
                Dim P2 As Control = F.Controls.Find("P2", True)(0)
                Dim Points = CType(GetType(Formes.Dessin.Traces.EditTraceGPS).GetField("mSelPoints", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(F), MyTriPointArray)
                Trace = E.mTrace
                N = Points.Count
                Try
                    CType(F.Controls.Find("HBBand1", True)(0).Controls.Cast(Of Control).Single(Function(B) CStr(B.Tag) = "C_DESSIN"), Selrazo.Windows.Forms.HoverGradientButton).PerformClick()
                    Dim Fin As Drawing.PointF = E.GetPTPBoxFromReelCoordonnees(Points(N - 1))
                    Dim Nouveau As New Drawing.PointF(Fin.X + 20, Fin.Y - 20)
                    Clique(P2, Nouveau)
                    GetType(Control).GetMethod("OnMouseMove", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(P2, {New MouseEventArgs(MouseButtons.None, 0, CInt(Nouveau.X), CInt(Nouveau.Y), 0)})
                    CType(F.Controls.Find("Button2", True)(0), System.Windows.Forms.Button).PerformClick()
                Catch ex As Exception
                    Prog.Messages.Add(ex.ToString)
                    F.DialogResult = DialogResult.Cancel
                End Try
            End Sub
        Prog.Reponses(GetType(Formes.Dessin.Traces.DessinTraces)) =
            Sub(F)
                CType(F.Controls.Find("Button4", True)(0), System.Windows.Forms.Button).PerformClick()
                CType(F.Controls.Find("Fermer", True)(0), System.Windows.Forms.Button).PerformClick()
            End Sub
        CarteGPSTests.Clic(0, 2)
        Assert.True(Prog.Messages.Count = 0, String.Join(vbLf, Prog.Messages))
        Assert.Equal(N + 1, Trace.mOp.Count)
        Assert.Equal(N + 1, Trace.mAttributeSeries(Couches.Traces.MyTraceGPS.VAR_VITESSE).Count)
    End Sub

    ''' <summary>The elevation of a point added to a trace is asked for at its latitude, then its longitude.</summary>
    <Fact>
    Public Sub AltitudeDemandeeEnLatitudeLongitude()
        Using Serveur As New ServeurLocal
            Dim Attributs As New Couches.Traces.MyTraceAttributes
            Attributs.AddRow(New MyTriPoint(5.918, 44.91))
            Assert.Contains("latLngCollection=44.91,5.918", Serveur.Requetes())
        End Using
    End Sub
End Class
