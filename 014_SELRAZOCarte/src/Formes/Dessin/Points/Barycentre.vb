' A tool window that computes the weighted barycentre of a point layer and can append it to the
' layer as a new point. On load it needs the layer's attribute table and lists its numeric
' variables in VPoids as possible weights. Button1 sums the coordinates, stores the result in Bary
' and BaryPCT and selects it on the map. Only then is AddPt shown, because AddPt_Click reads
' BaryPCT. AddPt_Click rewrites the table through a temporary file with one extra row, saves the
' layer again as .msh and refreshes the map and data views.
Imports Selrazo.Windows.Forms
Imports Selrazo.Parseur
Imports Selrazo.Carte.Couches
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Formats.MSH


Namespace Formes.Dessin.Points
Partial Public Class Barycentre
    Inherits MyToolBoxStyle
    Dim mCC As CartesControl
    Dim Vs As MyVilles

    Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl, ByVal Vs As MyVilles)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()


        mCC = CC
        Me.Vs = Vs

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.TopMost = True
        Me.Owner = Appliform

        AddHandler Button1.Click, AddressOf Button1_Click
    End Sub

    Private Sub Barycentre_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' AddPt stays hidden until Button1 has produced a barycentre.
        AddPt.Visible = False
        ' Without the table no weights or rows can be read, so the window closes at once.
        If Vs.TableSELRAZO Is Nothing Then
            MsgBox("Vous devez d'abord enregistrer le groupe de points au format Cynorel (.msh) avant de pouvoir calculer des barycentres", MsgBoxStyle.Information, "Calcul de barycentre")
            Close()
            Exit Sub
        End If

        Dim lVariables As MyVariables = Vs.TableSELRAZO.VariablesAttributs
        Dim i As Integer

        VPoids.Items.Clear()

        Dim FoundPoids As Boolean = False
        Dim Poids As String = ""
        For i = 0 To lVariables.Count - 1
            If MyVariable.IsTypeNumeric(lVariables(i).mType) Then
                ' The first numeric variable becomes the default weight. If there is none, VPoids
                ' stays empty and Button1 weights every point by 1.
                If FoundPoids = False Then Poids = lVariables(i).Nom : FoundPoids = True
                VPoids.Items.Add(lVariables(i).Nom)
            End If
        Next
        If Poids <> "" Then
            VPoids.Text = Poids
        End If
    End Sub

    Dim Bary As MyTriPoint
    Dim BaryPCT As PointF

    ''' <summary>
    ''' Maps fractions of the map bounds to coordinates, e.g. xi 0.5 with Bounds.X 100 and Width 50
    ''' gives 125.
    ''' </summary>
    Public Function GetPosition(ByVal xi As Double, ByVal Yi As Double) As PointF
        Dim Bounds As MyRectangleF
        Dim dx As Double, dY As Double

        GetPosition = Nothing
        Bounds = Vs.CarteBounds
        dx = (Bounds.X + xi * (Bounds.Width))
        dY = (Bounds.Y + Yi * (Bounds.Height))
        GetPosition = New PointF(CSng(dx), CSng(dY))
    End Function

    ''' <summary>
    ''' The barycentre of the points, each weighted by its value of the variable chosen in VPoids
    ''' (weight 1 when none is chosen), is marked on the map; AddPt then adds it to the layer.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lVariables As MyVariables = Vs.TableSELRAZO.VariablesAttributs
        Dim Sx, Sy, Sp As Double
        Vs.OpenPTS()
        For i As Integer = 0 To Vs.Count - 1
            Dim V As MyVille = Vs.Item(i)
            Dim p As Double = 1
            ' If the text in VPoids names no variable, every point keeps weight 1, which gives the
            ' plain centroid.
            If lVariables.Variable(VPoids.Text) IsNot Nothing Then
                ' Loads this point's row so that GetDouble reads this point's value.
                lVariables.SetValues(Vs.TableSELRAZO.RecupLigneTexte(V.IndexPostionDansFichier))
                p = lVariables.Variable(VPoids.Text).GetDouble
            End If
            ' Example: (0,0) with weight 1 and (4,0) with weight 3 give Sx 12 and Sp 4, so the
            ' barycentre x is 3.
            Sx += p * V.Coord.X : Sy += p * V.Coord.Y : Sp += p
        Next
        ' A zero total weight would divide by zero, so nothing is marked.
        If Sp = 0 Then Exit Sub
        Bary = New MyTriPoint(Sx / Sp, Sy / Sp)
        BaryPCT = New PointF(CSng(Bary.X), CSng(Bary.Y))
        mCC.mSelSommets.Clear()
        mCC.mSelSommets.Add(mCC.mCarte.GetPTPBoxFromReelCoordonnees(Bary))
        mCC.P.Invalidate()
        AddPt.Visible = True
    End Sub

    Private Sub AddPt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddPt.Click
        Dim A As String(), Element As MyVille

        Dim MyTableMIF As New Data.MyTable

        MyTableMIF.NouveauFichier = Config.Fonctions.GetFreeFile("TEMP", "TempBary", "selrazo")
        Dim lVariables As MyVariables = Vs.TableSELRAZO.VariablesAttributs
        MyTableMIF.InitTab(lVariables)
        ' Rows are numbered from 1. After the loop, A still holds the last row, which serves as
        ' the template for the new row.
        For i = 1 To Vs.TableSELRAZO.N
            A = Vs.TableSELRAZO.RecupLigneTexte(i)
            lVariables.SetValues(A)
            MyTableMIF.RempliTab(lVariables, False)
        Next
        Element = New MyVille
        Element.Identifiant = Vs.GetFreeID("Barycentre")
        Element.Coord = New MyTriPoint(CDbl(BaryPCT.X), CDbl(BaryPCT.Y))
        ' N+1 matches the row appended by the RempliTab call after the loop.
        Element.IndexPostionDansFichier = Vs.TableSELRAZO.N + 1
        Vs.AddIfNotExist(Element)

        If Vs.IDIndex > -1 Then
            ' Only the identifier column differs from the copied last row.
            A(Vs.IDIndex) = Element.Identifiant
            lVariables.SetValues(A)
        End If

        MyTableMIF.RempliTab(lVariables, False)
        MyTableMIF.RempliFin()

        ' Both tables are closed before the temporary file overwrites the original.
        Vs.TableSELRAZO.CloseTable()
        MyTableMIF.CloseTable()

        System.IO.File.Copy(MyTableMIF.Fichier, Vs.TableSELRAZO.Fichier, True)
        System.IO.File.Delete(MyTableMIF.Fichier)
        Vs.TableSELRAZO.Fichier = Vs.TableSELRAZO.Fichier

        Dim MyMotm As New MyMIGtoMSH
        Try
            ' The base name is the path without its last four characters. A failed save is only
            ' reported, and the views are still refreshed.
            MyMotm.Save(Vs.TableSELRAZO.Fichier.Substring(0, Vs.TableSELRAZO.Fichier.Length - 4), Vs, mCC.mCarte.Projection, mCC.mCarte.OrigineBounds, False)
        Catch ex As Exception
            MsgBox("L'enregistrement du groupe de points a échoué : " & ex.Message, MsgBoxStyle.Exclamation, "Calcul de barycentre")
        End Try

        mCC.mDC.OuvreDonnees(Vs.TableSELRAZO.Fichier)
        mCC.DCBind()
        Vs.ReDrawIA(False)
        mCC.mCarte.RedrawBMPFinal()
        mCC.P.Invalidate()
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Removes the barycentre marker from the map selection before closing.
        mCC.mSelSommets.Clear()
        Close()
    End Sub
End Class
End Namespace
