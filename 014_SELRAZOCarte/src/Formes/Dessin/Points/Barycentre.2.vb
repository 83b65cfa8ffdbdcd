' A tool window for a point layer. On load it lists the numeric attributes of the layer's data
' table and preselects the first one. AddPt_Click adds a new point at BaryPCT. To do that, it
' rebuilds the table through a temporary file with one extra row, saves the map file, then reloads
' and redraws the map. GetPosition converts fractional coordinates into map coordinates within the
' layer's bounds. Button2 clears the map's vertex selection and closes the window.
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Parseur
Imports SELRAZO.Data
Imports SELRAZO.Config
Imports System.Windows.Forms
Namespace Formes.Dessin.Points
    Public Class Barycentre
        Inherits SELRAZO.Windows.Forms.MyToolBoxStyle
        Dim mCC As CartesControl
        Dim Vs As MyVilles
        Dim Bary As MyTriPoint
        ''' <summary>
        ''' Map coordinates that AddPt_Click gives to the new point.
        ''' </summary>
        Dim BaryPCT As PointF
        ''' <summary>
        ''' Appliform becomes the owner, and TopMost keeps this window above it while the map stays
        ''' usable.
        ''' </summary>
        Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl, ByVal Vs As SELRAZO.Carte.Couches.Points.MyVilles)

            ' Cet appel est requis par le concepteur.
            InitializeComponent()
            mCC = CC
            Me.Vs = Vs
            Me.TopMost = True
            Me.Owner = Appliform

            AddHandler Button1.Click, AddressOf Button1_Click
        End Sub
        ''' <summary>
        ''' Treats xi and Yi as fractions of Vs.CBounds. For example, with X=100, Width=50 and
        ''' xi=0.2, the result is 100 + 0.2 × 50 = 110.
        ''' </summary>
        Public Function GetPosition(ByVal xi As Double, ByVal Yi As Double) As PointF
            Dim Cartes As MyRectangleF
            Dim Pt As New PointF
            Dim X, Y As Double
            Cartes = Vs.CBounds
            X = Cartes.X + xi * Cartes.Width
            Y = Cartes.Y + Yi * Cartes.Height
            Pt = New PointF(X, Y)
            Return Pt
        End Function

        Private Sub Barycentre_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Dim TaSav As MyVariables
            Dim b As Boolean
            AddPt.Visible = False
            ' Without a saved table there is no attribute list, so the form closes before building
            ' the list.
            If Vs.TaSELRAZO Is Nothing Then
                MsgBox("Vous devez d'abord enregistrer le groupe de points au format Cynorel (.msh) avant de pouvoir calculer des barycentres", MsgBoxStyle.Information, "Calcul de barycentre")
                Me.Close()
                Exit Sub
            End If
            TaSav = Vs.TaSELRAZO.VariablesAttributs
            VPoids.Items.Clear()
            b = False
            Dim NomNum As String = ""
            ' Every numeric variable is listed, and the flag b captures only the first one as the
            ' default choice.
            For i As Integer = 0 To TaSav.Count - 1
                If MyVariable.IsTypeNumeric(TaSav(i).mType) Then
                    If Not b Then
                        NomNum = TaSav(i).Nom
                        b = True
                    End If
                    VPoids.Items.Add(TaSav(i).Nom)
                End If
            Next
            ' With no numeric variable, the list stays empty and its text is left unchanged.
            If NomNum <> "" Then VPoids.Text = NomNum
        End Sub

        Private Sub AddPt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPt.Click
            Dim Ville As MyVille
            Dim vp As String()
            Dim mh As SELRAZO.Carte.Formats.MSH.MyMIGtoMSH
            Dim TaSav As MyTable
            TaSav = New MyTable()
            ' The table is rebuilt in a temporary file first, and the original is replaced only
            ' once the copy is complete.
            TaSav.NouveauFichier = Fonctions.GetFreeFile("TEMP", "TempBary", "selrazo")
            Dim Vars As MyVariables
            Dim i As Integer
            Vars = Vs.TaSELRAZO.VariablesAttributs
            TaSav.InitTab(Vars)
            ' Rows are numbered from 1 to N. When the loop ends, vp holds the text of the last
            ' row.
            For i = 1 To Vs.TaSELRAZO.N
                vp = Vs.TaSELRAZO.RecupLigneTexte(i)
                Vars.SetValues(vp)
                TaSav.RempliTab(Vars, False)
            Next
            Ville = New MyVille
            Ville.ID = Vs.GetFreeID("Barycentre")
            Ville.Coord = New MyTriPoint(BaryPCT.X, BaryPCT.Y)
            ' N+1 matches the row appended below, after the N copied rows.
            Ville.IndexPostionDansFichier = Vs.TaSELRAZO.N + 1
            Vs.Add(Ville)
            ' The new row reuses the last row's values, and only the ID column is replaced by the
            ' new point's ID.
            If Vs.mIDIndex > -1 Then ' il y avait des ids définies dans le fichier initial
                vp(Vs.mIDIndex) = Ville.ID
                Vars.SetValues(vp)
            End If
            TaSav.RempliTab(Vars, False)
            TaSav.RempliFin()
            ' Both tables are closed before the copy, so neither file is still held open when it
            ' is overwritten or deleted.
            Vs.TaSELRAZO.CloseTable()
            TaSav.CloseTable()
            System.IO.File.Copy(TaSav.Fichier, Vs.TaSELRAZO.Fichier, True)
            System.IO.File.Delete(TaSav.Fichier)
            Vs.TaSELRAZO.Fichier = Vs.TaSELRAZO.Fichier
            'Sauvegarder dans MSH également
            mh = New SELRAZO.Carte.Formats.MSH.MyMIGtoMSH
            Try
                ' The last four characters are removed, such as a dot plus a three-letter
                ' extension. A failure here is reported to the user because the data file is already replaced.
                mh.Save(Vs.TaSELRAZO.Fichier.Substring(0, Vs.TaSELRAZO.Fichier.Length - 4), Vs, mCC.mCarte.mProjection, mCC.mCarte.OrigineBounds, False)
            Catch ex As Exception
                MsgBox("Le fichier carte (.msh) n'a pas pu être enregistré : " & ex.Message, MsgBoxStyle.Exclamation, "Calcul de barycentre")
            End Try
            'Recharger les données
            mCC.mDC.OuvreDonnees(Vs.TaSELRAZO.Fichier)
            mCC.DCBind()
            mCC.mCarte.RedrawVilles(False)
            mCC.mCarte.RedrawBMPFinal()
            mCC.P.Invalidate()
        End Sub

        Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
            ' Clearing the selected vertices leaves no selection behind on the map after the
            ' window closes.
            mCC.mSelSommets.Clear()
            Me.Close()
        End Sub
    End Class

End Namespace
