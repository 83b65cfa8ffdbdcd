Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Selrazo.Carte
Imports Selrazo.Carte.MenuCarte
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Selrazo.Parseur.GeoProjections
Imports Xunit

''' <summary>
''' The mouse, button and timer events of the map's tool windows, each raised as its control raises it (through the
''' control's own On... method) on the window the program opens, over the zones of tests/data as the map. The job's
''' dialogs are answered by the test (Reponses); any other modal window is closed and its text kept in Messages.
''' </summary>
<Collection("Config")>
Public Class EvenementsTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "evenements-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Size(900, 700)}
    Private ReadOnly CC As New CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly Reponses As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Repondus As New HashSet(Of Form)

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Directory.CreateDirectory(Dossier)
        Déclarations.AppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mAppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        MyCONFIG.Load()
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", Directory.CreateDirectory(Path.Combine(Dossier, "Temp")).FullName)
        Déclarations.CONFIG.GENERAL.mLibs.Add("IMAGES", Dossier)
        For Each F As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            File.Copy(F, Path.Combine(Dossier, Path.GetFileName(F)))
        Next
        AddHandler Gardien.Tick, AddressOf Repondre
        Gardien.Start()
        AddHandler Application.ThreadException, AddressOf Erreur

        Fenetre.Controls.Add(CC)
        Fenetre.Show()
        Dim Panel As New Selrazo.Windows.Forms.MyDockFormPanelCarteNew
        Dim DC As New Selrazo.Data.DonneeControl
        Panel.AddControl(DC)
        CC.LoadControle(Fenetre, Panel, DC, True, False)
        Dim Calques As New Formes.Calques.CalqueControl With {.Dock = DockStyle.Right}
        Fenetre.Controls.Add(Calques)
        CC.AddCalqueControl(Calques)
        MyMenuManager.SetMenuFichier(New ToolStripMenuItem, CC)
        Application.DoEvents()
    End Sub

    Private Sub Erreur(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        Messages.Add(e.Exception.ToString)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Gardien.Stop()
        RemoveHandler Application.ThreadException, AddressOf Erreur
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
            F.Close()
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
            If Not F.Modal OrElse Repondus.Contains(F) Then Continue For
            Dim R As Action(Of Form) = Nothing
            If Reponses.TryGetValue(F.GetType, R) Then
                Reponses.Remove(F.GetType)
                Repondus.Add(F)
                ' Answered from the window's own message loop, so that a dialog the answer opens gets its turn; a
                ' failed answer closes the window.
                F.BeginInvoke(Sub()
                                  Try
                                      R(F)
                                  Catch ex As Exception
                                      Messages.Add(ex.ToString)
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

    ''' <summary>The map of tests/data's zones, the other files given as its layers, turned into MSH and opened.</summary>
    Private Sub Ouvre(ByVal ParamArray Noms() As String)
        Dim Fichiers As New List(Of String)
        For Each Nom As String In {"zones"}.Concat(Noms)
            Fichiers.Add(Path.Combine(Dossier, Nom & ".msh"))
            Dim Conv As New Formats.Externes.MyMIFtoMSH(Path.Combine(Dossier, Nom & ".mif"), Fichiers.Last)
        Next
        MyMenuManager.MenuOuvreMSH(Fichiers)
    End Sub

    Private Shared Function Champ(Of T As Control)(ByVal F As Control, ByVal Nom As String) As T
        Return CType(F.Controls.Find(Nom, True)(0), T)
    End Function

    ''' <summary>A field of the window, private ones included.</summary>
    Private Shared Function Prive(ByVal O As Object, ByVal Nom As String) As Object
        Dim T As Type = O.GetType
        Do Until T.GetField(Nom, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance) IsNot Nothing
            T = T.BaseType
        Loop
        Return T.GetField(Nom, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(O)
    End Function

    ''' <summary>Raises the event as the control does, through its protected On... method.</summary>
    Private Shared Sub Lance(ByVal C As Object, ByVal Methode As String, ByVal e As EventArgs)
        Dim T As Type = C.GetType
        Do Until T.GetMethod(Methode, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType}, Nothing) IsNot Nothing
            T = T.BaseType
        Loop
        T.GetMethod(Methode, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType}, Nothing).Invoke(C, {e})
    End Sub

    Private Shared Sub Souris(ByVal C As Control, ByVal Methode As String, ByVal x As Integer, ByVal y As Integer,
                              Optional ByVal Bouton As MouseButtons = MouseButtons.Left, Optional ByVal Molette As Integer = 0)
        Lance(C, Methode, New MouseEventArgs(Bouton, If(Bouton = MouseButtons.None, 0, 1), x, y, Molette))
    End Sub

    ''' <summary>A press at (x1, y1), a drag to (x2, y2) and the release there.</summary>
    Private Shared Sub Glisse(ByVal C As Control, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Souris(C, "OnMouseDown", x1, y1)
        Souris(C, "OnMouseMove", x2, y2)
        Souris(C, "OnMouseUp", x2, y2)
    End Sub

    ''' <summary>A click on the tool button that bears the tag.</summary>
    Private Shared Sub Outil(ByVal F As Form, ByVal Tag As String)
        Dim Tous As New List(Of Control) From {F}
        For i As Integer = 0 To Integer.MaxValue
            If CStr(Tous(i).Tag) = Tag Then
                CType(Tous(i), System.Windows.Forms.Button).PerformClick()
                Exit Sub
            End If
            Tous.AddRange(Tous(i).Controls.Cast(Of Control))
        Next
    End Sub

    ''' <summary>Waits for the window's map to be drawn by its thread.</summary>
    Private Shared Sub Attend(ByVal F As Form)
        Dim Th As Thread = CType(Prive(F, "thRedraw"), Thread)
        If Th IsNot Nothing Then Th.Join()
    End Sub

    ''' <summary>A trace of four points over the zones, made as the GPX reader makes one, on the map's traces.</summary>
    Private Function Trace() As Couches.Traces.MyTraceGPS
        Ouvre()
        Dim T As New Couches.Traces.MyTraceGPS With {.oParent = CC.mCarte.mTracesGPS}
        Dim Altitudes As New ArrayList From {100.0, 150.0, 120.0, 200.0}
        Dim Heures As New ArrayList
        For i As Integer = 0 To 3
            T.mOp.AddSansBounds(New MyTriPoint(2.2 + i * 0.5, 46.2 + i * 0.5, CDbl(Altitudes(i))))
            Heures.Add(New Date(2020, 5, 1, 10, i * 10, 0))
        Next
        T.mOp.CalculBounds()
        T.mAttributeSeries = New Couches.Traces.MyTraceAttributes(Altitudes, Heures, New ArrayList From {0, 0, 0, 0})
        T.SetAttributsData()
        Return T
    End Function

    <Fact>
    Public Sub GeoreferencementDesPointsDeLImage()
        Ouvre()
        Using B As New Bitmap(200, 150)
            B.Save(Path.Combine(Dossier, "plan.png"), Imaging.ImageFormat.Png)
        End Using
        CC.GeoReferencerImage()
        Dim F = Application.OpenForms.OfType(Of Formes.Dessin.Images.DessinImagesRasters).Single
        Champ(Of CheckBox)(F, "msg").Checked = False
        Reponses(GetType(Selrazo.Windows.Forms.Librairies.OpenFile)) =
            Sub(D)
                Champ(Of Control)(D, "Nom").Text = "plan.png"
                Champ(Of System.Windows.Forms.Button)(D, "Button2").PerformClick()
            End Sub
        Champ(Of System.Windows.Forms.Button)(F, "Button6").PerformClick()
        Dim P As Control = Champ(Of Control)(F, "P")
        Dim Pts As ArrayList = CType(Prive(F, "mPts"), ArrayList)

        ' A click on the image, then one on the map, then the button: a pair of points. Twice.
        For Each Pt As Point In {New Point(30, 40), New Point(120, 90)}
            Souris(P, "OnMouseMove", Pt.X, Pt.Y, MouseButtons.None)
            Souris(P, "OnMouseUp", Pt.X, Pt.Y)
            Souris(CC.Picture, "OnMouseUp", Pt.X * 2, Pt.Y * 2)
            Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
        Next
        Assert.Equal({New PointF(30, 40), New PointF(120, 90)}, Pts.Cast(Of PointF))
        Assert.Same(Pts, Prive(P, "mPts"))
        Dim Refs As MyTriPointArray = CType(Prive(F, "mPtsRef"), MyTriPointArray)
        Dim Attendu As MyTriPoint = CC.mCarte.GetReelCoordonneesFromPTPBox(240, 180)
        Assert.Equal(Attendu.X, Refs(1).X, 6)
        Assert.Equal(Attendu.Y, Refs(1).Y, 6)

        ' The last pair removed; then the first one deleted in the point list.
        Champ(Of System.Windows.Forms.Button)(F, "Button3").PerformClick()
        Assert.Equal(1, Refs.Count)
        Reponses(GetType(Formes.Dessin.Images.ListePoints)) =
            Sub(L)
                Dim Liste = Champ(Of Control)(L, "ListPts").Controls.OfType(Of ListView).Single
                Liste.Items(0).Selected = True
                Lance(Liste, "OnClick", EventArgs.Empty)
                Lance(Liste, "OnKeyUp", New KeyEventArgs(Keys.Delete))
                Champ(Of System.Windows.Forms.Button)(L, "Button1").PerformClick()
            End Sub
        Champ(Of System.Windows.Forms.Button)(F, "Button10").PerformClick()
        Assert.Empty(Pts)
        Assert.Equal(0, Refs.Count)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
    End Sub

    <Fact>
    Public Sub TracesDeplaceesEtZoomeesALaSouris()
        Ouvre()
        CC.OuvreGPX(Path.Combine(Dossier, "trace.gpx"), True)
        Dim Avant, Deplace, Zoome As MyRectangleF
        Dim Centre As PointF
        Dim Milieu As Point
        Reponses(GetType(Formes.Dessin.Traces.DessinTraces)) =
            Sub(F)
                Dim D = CType(F, Formes.Dessin.Traces.DessinTraces)
                Dim P As Control = Champ(Of Control)(F, "P")
                Attend(F)
                Avant = D.CadreBounds.Clone
                Glisse(P, 100, 100, 130, 110)
                Deplace = D.CadreBounds.Clone
                Attend(F)
                ' The point under the wheel comes to the middle of the drawing.
                Dim Sous As MyTriPoint = D.GetReelCoordonneesFromPTPBox(50, 60)
                Souris(P, "OnMouseWheel", 50, 60, MouseButtons.None, 120)
                Zoome = D.CadreBounds.Clone
                Centre = D.GetPTPBoxFromReelCoordonnees(Sous)
                Milieu = New Point(CInt(P.Width / 2), CInt(P.Height / 2))
                Attend(F)
                F.Close()
            End Sub
        CC.DessinTraces()
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(Avant.X + 30, Deplace.X, 3)
        Assert.Equal(Avant.Y + 10, Deplace.Y, 3)
        Assert.Equal(Deplace.Width * 1.1, Zoome.Width, 1)
        Assert.Equal(Milieu.X, Centre.X, 0)
        Assert.Equal(Milieu.Y, Centre.Y, 0)
    End Sub

    <Fact>
    Public Sub EditionDUnPointDeLaTrace()
        Dim Pixel As PointF
        Dim Place As New Point(200, 150)
        Dim Largeurs(1) As Double
        Reponses(GetType(Formes.Dessin.Traces.EditTraceGPS)) =
            Sub(F)
                Dim E = CType(F, Formes.Dessin.Traces.EditTraceGPS)
                Dim P2 As Control = Champ(Of Control)(F, "P2")
                Attend(F)
                ' With the move tool, a click picks the second point, a second click puts it down.
                Outil(F, "C_DEPLACER")
                Dim Pts As MyTriPointArray = CType(Prive(F, "mSelPoints"), MyTriPointArray)
                Dim Ici As PointF = E.GetPTPBoxFromReelCoordonnees(Pts(1))
                Glisse(P2, CInt(Ici.X), CInt(Ici.Y), CInt(Ici.X), CInt(Ici.Y))
                Glisse(P2, Place.X, Place.Y, Place.X, Place.Y)
                Pixel = E.GetPTPBoxFromReelCoordonnees(Pts(1))
                Attend(F)
                Largeurs(0) = E.CadreBounds.Width
                Souris(P2, "OnMouseWheel", 40, 40, MouseButtons.None, -120)
                Largeurs(1) = E.CadreBounds.Width
                Attend(F)
                F.DialogResult = DialogResult.Cancel
            End Sub
        ' As the traces window opens it for the trace chosen.
        Dim Edition As New Formes.Dessin.Traces.EditTraceGPS(Trace()) With {.DefaultOrigineBounds = CC.GetLongLatBounds}
        Edition.ShowDialog()
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(Place.X, Pixel.X, 0)
        Assert.Equal(Place.Y, Pixel.Y, 0)
        Assert.Equal(Largeurs(0) * 0.8, Largeurs(1), 1)
    End Sub

    <Fact>
    Public Sub ProfilDeTraceSuitLaSouris()
        Dim It = Trace()
        Dim Ici, Lu, Quitte As Point
        Dim Distance As String = Nothing
        Dim Avant, Deplace, Apres As MyRectangleF
        Reponses(GetType(Formes.Dessin.Traces.ProfilTraceGPS)) =
            Sub(F)
                Dim Pr = CType(F, Formes.Dessin.Traces.ProfilTraceGPS)
                Dim P As Control = Champ(Of Control)(F, "P")
                Dim P2 As Control = Champ(Of Control)(F, "P2")
                Attend(F)
                ' Along the chart: the position of the trace there is shown, and cleared on leaving.
                Ici = New Point(CInt(P.Width * 0.6), CInt(P.Height / 2))
                Souris(P, "OnMouseMove", Ici.X, Ici.Y, MouseButtons.None)
                Lu = Pr.mPointDist
                Distance = Champ(Of Control)(F, "Distance1").Text
                Lance(P, "OnMouseLeave", EventArgs.Empty)
                Quitte = Pr.mPointDist
                Avant = Pr.CadreBounds.Clone
                Glisse(P2, 60, 60, 40, 70)
                Deplace = Pr.CadreBounds.Clone
                Attend(F)
                Souris(P2, "OnMouseWheel", 40, 70, MouseButtons.None, 120)
                Apres = Pr.CadreBounds.Clone
                Attend(F)
                F.DialogResult = DialogResult.Cancel
            End Sub
        CC.ProfilTrace(It)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(Ici, Lu)
        Assert.Equal(Point.Empty, Quitte)
        Assert.NotEqual("", Distance)
        Assert.Equal(Avant.X - 20, Deplace.X, 3)
        Assert.Equal(Avant.Y + 10, Deplace.Y, 3)
        Assert.Equal(Avant.Width * 1.1, Apres.Width, 1)
    End Sub

    <Fact>
    Public Sub ProfilDUnReseauSuitLaSouris()
        Ouvre("reseau")
        Dim Reseau = CType(CType(CC.mCarte.mListeCouches("reseau"), Couches.MyCoucheFactory)(0), Couches.MyReseau)
        Dim F As New Formes.Transformations.ProfilTrack(CC, Reseau.mPts(0).mOp)
        F.Show()
        Application.DoEvents()
        Dim P As Control = Champ(Of Control)(F, "P")
        Dim P2 As Control = Champ(Of Control)(F, "P2")
        ' Along the chart, from its start to its end: the figures of the route up to there, and its point marked.
        Souris(P, "OnMouseMove", 1, CInt(P.Height / 2), MouseButtons.None)
        Dim Debut As String = Champ(Of Control)(F, "Distance1").Text
        Assert.Same(F.mOpSource(0), Prive(F, "mSelPoint"))
        Souris(P, "OnMouseMove", P.Width - 1, CInt(P.Height / 2), MouseButtons.None)
        Assert.NotEqual(Debut, Champ(Of Control)(F, "Distance1").Text)
        Assert.Same(F.mOpSource(F.mOpSource.Count - 1), Prive(F, "mSelPoint"))

        ' With the hand, a drag moves the route; the wheel zooms on it.
        Outil(F, "C_MAIN")
        Dim Avant As MyRectangleF = F.CadreBounds.Clone
        Glisse(P2, 50, 50, 70, 60)
        Assert.Equal(Avant.X + 20, F.CadreBounds.X, 3)
        Assert.Equal(Avant.Y + 10, F.CadreBounds.Y, 3)
        Souris(P2, "OnMouseWheel", 70, 60, MouseButtons.None, 120)
        Assert.Equal(Avant.Width * 1.1, F.CadreBounds.Width, 1)
        F.Close()
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
    End Sub

    <Fact>
    Public Sub ZoomAnimeTicParTic()
        Ouvre()
        Dim Acces As Déclarations.TypeAcces = Déclarations.AccesCynorel
        Using New CleCynorel
            ' The licence checked as the program's start checks it, on a new install: the evaluation, which zooms.
            Registry.CurrentUser.DeleteSubKeyTree("Software\Cynorel", False)
            Déclarations.AccesCynorel = CType(System.ComponentModel.LicenseManager.Validate(GetType(Cynorel.ONE_INSTANCE_APP.MyStart), Nothing), MyLicenceProvider.MyLicence).AccesCynorel
            Messages.Clear()
            Try
                Dim Z As New Couches.Zoom.MyZoom(CC, Couches.Zoom.MyZoom.ModeEnum.Zoom)
                ' To a factor one higher: ten steps of a tenth, which a running sum falls short of.
                Dim Depart As Double = CC.mCarte.ZoomFactor
                Z.ZoomTo((Depart + 1) * 100, True)
                ' The timer's own ticks are replaced by the test's, once the map is redrawn.
                Dim Minuterie = CType(Prive(Z, "_mTimer"), System.Windows.Forms.Timer)
                Minuterie.Stop()
                CType(Prive(Z, "Th"), Thread).Join()
                Dim Fin As Point = CType(Prive(Z, "mPointFin"), Point)
                Dim Deb As Point = CType(Prive(Z, "mPointDeb"), Point)
                For i As Integer = 1 To 11
                    Lance(Minuterie, "OnTick", EventArgs.Empty)
                    ' Each tick a tenth of the way; the tenth lands on the new view, and the preview stops there.
                    Dim Pas As Integer = Math.Min(i, 10)
                    Assert.Equal(Pas / 10, CDbl(Prive(Z, "mZoomRapport")), 9)
                    Dim Delta = CType(Prive(Z, "mDelta"), PointF)
                    Assert.Equal((Fin.X - Deb.X) * Pas / 10, Delta.X, 3)
                    Assert.Equal((Fin.Y - Deb.Y) * Pas / 10, Delta.Y, 3)
                Next
                Assert.False(CBool(Prive(Z, "mOperationEnCours")))
                Z.Dispose()
                Assert.Equal(Depart + 1, CC.mCarte.ZoomFactor, 6)
            Finally
                Déclarations.AccesCynorel = Acces
            End Try
        End Using
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
    End Sub

End Class
