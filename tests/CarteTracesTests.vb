Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Selrazo.Carte
Imports Xunit

''' <summary>
''' The paces of a trace set in the trace editor, and a trace chosen by a rectangle, in the GPS window of
''' ProgrammeGPS, each started from the window's own menus.
''' </summary>
<Collection("Cynorel")>
Public Class CarteTracesTests
    Implements IClassFixture(Of ProgrammeGPS)

    Private ReadOnly Prog As ProgrammeGPS

    Public Sub New(ByVal Prog As ProgrammeGPS)
        Me.Prog = Prog
        Prog.Messages.Clear()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
    End Sub

    Private ReadOnly Property GPS As Couches.Traces.GPSControl
        Get
            Return CType(Prog.Fenetre.Controls.Find("CartesControl1", True)(0), Couches.Traces.GPSControl)
        End Get
    End Property

    ''' <summary>Fichier > Ouvrir GPX on a file of the SOURCES library; the trace opened is the selected one.</summary>
    Private Function OuvreTrace(ByVal Nom As String) As Couches.Traces.MyTraceGPS
        Prog.Reponses(GetType(Selrazo.Windows.Forms.Librairies.OpenFile)) =
            Sub(F)
                F.Controls.Find("Nom", True)(0).Text = Nom
                CType(F.Controls.Find("Button2", True)(0), System.Windows.Forms.Button).PerformClick()
            End Sub
        CarteGPSTests.Clic(0, 1)
        Return GPS.SelectedTrace
    End Function

    Private Shared Sub Clique(ByVal F As Form, ByVal Nom As String)
        CType(F.Controls.Find(Nom, True)(0), System.Windows.Forms.Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Fichier > Nouvelle trace, Modifier, then the paces button on a trace of four points six minutes and about 5.7 km apart: bounds
    ''' 10.4 to 10.2 km are refused (they were read as whole numbers, both 10); 10 km/h on the third point keeps the
    ''' last segment's six minutes (the points after the interval lost the time before it); one hour from the second
    ''' point to the third gives that interval one hour and keeps the six minutes before and after it (the hour was
    ''' passed in days where ticks were read, the segment before the interval took a share of it, and the first point
    ''' of the interval took the time of the one before).
    ''' </summary>
    <Fact>
    Public Sub AlluresDUnIntervalleGardentLesAutresSegments()
        File.WriteAllText(Path.Combine(Prog.Sources, "quatre.gpx"),
            "<?xml version=""1.0"" encoding=""UTF-8""?><gpx version=""1.1"" creator=""tests"" xmlns=""http://www.topografix.com/GPX/1/1""><trk><name>Quatre</name><trkseg>" &
            String.Concat(Enumerable.Range(0, 4).Select(Function(i) String.Format(CultureInfo.InvariantCulture,
                "<trkpt lat=""{0}"" lon=""{1}""><ele>{2}</ele><time>2020-05-01T10:{3:00}:00Z</time></trkpt>", 48.8 + 0.05 * i, 2.3 + 0.02 * (i Mod 2), 200 + 20 * (i Mod 3), 6 * i))) &
            "</trkseg></trk></gpx>")
        Dim Trace As Couches.Traces.MyTraceGPS = OuvreTrace("quatre.gpx")
        Prog.Reponses(GetType(Formes.Dessin.Traces.AllureGPS)) =
            Sub(F)
                Try
                    Dim D = CType(F, Formes.Dessin.Traces.AllureGPS).mTrace.mAttributeSeries("DISTANCE")
                    Dim Entre = Function(i As Integer) ((CDbl(D(i - 1).Valeur) + CDbl(D(i).Valeur)) / 2).ToString
                    F.Controls.Find("Vitesse", True)(0).Text = "10"
                    F.Controls.Find("DistanceDeb", True)(0).Text = "10,4"
                    F.Controls.Find("DistanceFin", True)(0).Text = "10,2"
                    Clique(F, "Button15")
                    F.Controls.Find("DistanceDeb", True)(0).Text = Entre(2)
                    F.Controls.Find("DistanceFin", True)(0).Text = Entre(2)
                    Clique(F, "Button15")
                    F.Controls.Find("DistanceDeb", True)(0).Text = Entre(1)
                    F.Controls.Find("Temps", True)(0).Text = "01:00:00"
                    Clique(F, "Button1")
                    Clique(F, "Button2")
                Catch ex As Exception
                    Prog.Messages.Add(ex.ToString)
                    F.DialogResult = DialogResult.Cancel
                End Try
            End Sub
        Prog.Reponses(GetType(Formes.Dessin.Traces.EditTraceGPS)) =
            Sub(F)
                Dim Boutons = F.Controls.Find("HBBand1", True)(0).Controls.Cast(Of Control)
                CType(Boutons.Single(Function(B) CStr(B.Tag) = "C_ALLURE"), Selrazo.Windows.Forms.HoverGradientButton).PerformClick()
                Clique(F, "Button2")
            End Sub
        Prog.Reponses(GetType(Formes.Dessin.Traces.DessinTraces)) =
            Sub(F)
                Clique(F, "Button4")
                Clique(F, "Fermer")
            End Sub
        CarteGPSTests.Clic(0, 2)
        Assert.Equal({"MessageBoxForm: Saisie des allures"}, Prog.Messages)
        Assert.Equal({0.0, 6, 66, 72}, Enumerable.Range(0, 4).Select(Function(i) Math.Round((Trace.mAttributeSeries.Heure(i) - Trace.mAttributeSeries.Heure(0)).TotalMinutes, 2)))
    End Sub

    ''' <summary>
    ''' The trace of tests/data chosen by a rectangle in the mode a new install selects by, the centre: a rectangle
    ''' over its first quarter only does not choose it (the centre mode tested the trace's box as the intersection mode
    ''' does), while a rectangle around its centre does, and the intersection mode takes it with the first quarter.
    ''' </summary>
    <Fact>
    Public Sub RectangleChoisitUneTraceParSonCentre()
        Dim Trace As Couches.Traces.MyTraceGPS = OuvreTrace("trace.gpx")
        Dim B As Drawing.RectangleF = Trace.GetBoundsReelsCarte.ToRectangleF
        Dim Choisies = Function(R As Drawing.RectangleF, Mode As Fonctions.TypeIntersection)
                           Using Zone As New Drawing.Region(R)
                               Dim Rows = GPS.mCarte.mTracesGPS.SelectRegion(Zone, Mode)
                               Return Enumerable.Range(0, Rows.Count).Select(Function(i) CInt(Rows(i))).ToArray
                           End Using
                       End Function
        Dim Quart As New Drawing.RectangleF(B.X, B.Y, B.Width / 4, B.Height / 4)
        Dim Centre As New Drawing.RectangleF(B.X + B.Width * 0.4F, B.Y + B.Height * 0.4F, B.Width / 5, B.Height / 5)
        Assert.DoesNotContain(Trace.Row, Choisies(Quart, Fonctions.TypeIntersection.Centroid))
        Assert.Contains(Trace.Row, Choisies(Centre, Fonctions.TypeIntersection.Centroid))
        Assert.Contains(Trace.Row, Choisies(Quart, Fonctions.TypeIntersection.Intersection))
    End Sub

    ''' <summary>
    ''' Projections > Flèche du nord..., after the submenu's separator, in the window's menu and in the map's right-click menu:
    ''' each opens the north arrow's dialog (neither did anything).
    ''' </summary>
    <Fact>
    Public Sub FlecheDuNordDepuisLesProjections()
        CarteGPSTests.Clic(4, 0, 9)
        GPS.ContexteMenuGeneral()
        Dim Projections = CType(CType(GPS.P.ContextMenuStrip.Items(4), ToolStripMenuItem).DropDownItems(0), ToolStripMenuItem)
        Projections.DropDown.PerformLayout()
        Projections.DropDownItems(9).PerformClick()
        Assert.True(Prog.Messages.Where(Function(M) M.StartsWith("FlecheNord:")).Count = 2, String.Join(vbLf, Prog.Messages))
    End Sub
End Class
