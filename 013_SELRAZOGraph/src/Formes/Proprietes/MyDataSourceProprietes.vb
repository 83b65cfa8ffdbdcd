' Edits a cloned graph series' data bindings. The upper fields show the linked table, and the
' lower ones show the series currently stored. Load first runs InitButtons to relabel or hide the
' series buttons for the item type, then runs Init to fill the fields, and Init runs again after
' the data source is connected or cleared. A manual series can be edited only while no table is
' connected, so table-driven series are never overwritten by hand. OK and Cancel only set
' DialogResult, so the caller reads mS after OK.
Imports Selrazo.Graph.Formes
Imports Selrazo.Config
Imports Selrazo.Utilities
Imports Selrazo.Windows.Forms
Imports Selrazo.Data.Formes

Namespace Formes.Proprietes
Public Class MyDataSourceProprietes

    ''' <summary>
    ''' Working copy of the series passed in; all edits go here, and the caller picks it up once the
    ''' dialog returns.
    ''' </summary>
    Public mS As MyGraphItemSerie

    ''' <summary>
    ''' Starts True and is cleared only at the end of Load, after the buttons and fields have been
    ''' set up.
    ''' </summary>
    Private Lock As Boolean = True

    Public Sub New(ByVal T As MyGraphItemSerie)

        InitializeComponent()

        If Not T Is Nothing Then
            ' Cloning keeps a cancelled dialog from changing the caller's series.
            mS = T.Clone
        End If

    End Sub 'New

    ''' <summary>
    ''' InitButtons must run before Init, and Lock is released only once both are done.
    ''' </summary>
    Private Sub DessinTitreProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitButtons()
        Init()
        Lock = False
    End Sub

    Private Sub Init()


        ' With no connected table, every data source field is blanked. The series names below are
        ' shown in either case.
        If mS.DataSource.Table Is Nothing Then
            Table.Text = ""
            Abscisses.Text = ""
            Series.Text = ""
            Labels.Text = ""
            Dimensions.Text = ""
            Groupes.Text = ""
        Else
            ' The table field shows a name derived from the table's file rather than the raw file
            ' path.
            Table.Text = Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(mS.DataSource.Table.Fichier)
            Abscisses.Text = mS.DataSource.mX
            Series.Text = mS.DataSource.ToStringSeries
            Labels.Text = mS.DataSource.mLabel
            Dimensions.Text = mS.DataSource.mBounds
            Groupes.Text = mS.DataSource.mGroup
        End If

        SAbscisses.Text = mS.Series.mX.Nom
        SSeries.Text = mS.Series.mSeries.ToStringSeries
        SLabels.Text = mS.Series.mLabel.Nom
        SDimensions.Text = mS.Series.mBounds.Nom
        SGroupes.Text = mS.Series.mGroup.Nom

    End Sub

    Private Sub InitButtons()

        ' Button1 edits mX, Button2 the series collection, Button5 the labels, Button10 the bounds
        ' and Button11 the group. Each case hides the buttons that do not apply and renames the
        ' rest. For Radar, Button1 becomes "Catégories" and Button2 "Radars", and Buttons 5, 10
        ' and 11 are hidden. Types not listed keep the designer's settings.
        Select Case mS.Type


            Case IGraphItem.TypeItem.Abscisse, IGraphItem.TypeItem.Ordonnee


                ' The caption comes from the enum name plus "s", so Ordonnee gives "Ordonnees".
                Button1.Text = mS.Type.ToString + "s"

                Button2.Visible = False
                Button5.Visible = False
                Button10.Visible = False
                Button11.Visible = False

            Case IGraphItem.TypeItem.Barre


                Button10.Text = "Rayons"
                Button10.ImageString = "Distance"

                Button5.Visible = False
                Button11.Visible = False


            Case IGraphItem.TypeItem.Label

                Button5.Visible = False
                Button10.Visible = False
                Button11.Visible = False

            Case IGraphItem.TypeItem.LabelAbscisse, IGraphItem.TypeItem.LabelOrdonnee

                Button1.Text = "Valeurs"

                Button2.Visible = False
                Button5.Visible = False
                Button10.Visible = False
                Button11.Visible = False

            Case IGraphItem.TypeItem.Pie, IGraphItem.TypeItem.Slice

                Button1.Text = "Labels"
                Button1.ImageString = "Etiquettes"

                Button10.Text = "Rayons"
                Button10.ImageString = "Rayon"

                Button5.Visible = False
                Button11.Visible = False


            Case IGraphItem.TypeItem.Cercle, IGraphItem.TypeItem.Point

                Button10.Text = "Rayons"
                Button10.ImageString = "Rayon"

                Button5.Visible = False
                Button11.Visible = False

            Case IGraphItem.TypeItem.Radar

                Button1.Text = "Catégories"
                Button1.ImageString = "Etiquettes"

                Button2.Text = "Radars"
                Button2.ImageString = "Radar"

                Button5.Visible = False
                Button10.Visible = False
                Button11.Visible = False


            Case IGraphItem.TypeItem.Ligne, IGraphItem.TypeItem.Spline

                Button5.Visible = False
                Button10.Visible = False
                Button11.Visible = False

        End Select


    End Sub

    ''' <summary>
    ''' Always returns True, so OK always closes the dialog.
    ''' </summary>
    Private Function IsValide() As Boolean

        IsValide = True

    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        If IsValide() Then Me.DialogResult = DialogResult.OK

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Me.DialogResult = DialogResult.Cancel

    End Sub

    ''' <summary>
    ''' Edits the X series through a DataSerie dialog. The result is stored, as a clone, only when
    ''' that dialog returns OK. While a table is connected, only a message is shown.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        If mS.mDataSource.Table Is Nothing Then

            Dim D As New Utilities.Formes.Proprietes.DataSerie(mS.mSeries.mX)
            If D.ShowDialog = DialogResult.OK Then
                mS.mSeries.mX = D.mSerie.Clone
            End If

        Else
            MsgBox("Vous devez déconnecter la source de données avant de modifier les séries.", MsgBoxStyle.Information, "Source de données")

        End If


    End Sub

    ''' <summary>
    ''' Unlike the other buttons, this one passes and reads back the whole series collection
    ''' (mSeries), not a single serie.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        If mS.mDataSource.Table Is Nothing Then


            Dim D As New Utilities.Formes.Proprietes.DataSerie(mS.mSeries.mSeries)
            If D.ShowDialog = DialogResult.OK Then
                mS.mSeries.mSeries = D.mSeries.clone
            End If

        Else

            MsgBox("Vous devez déconnecter la source de données avant de modifier les séries.", MsgBoxStyle.Information, "Source de données")

        End If


    End Sub

    ''' <summary>
    ''' Same pattern as Button1, applied to the label serie.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        If mS.mDataSource.Table Is Nothing Then

            Dim D As New Utilities.Formes.Proprietes.DataSerie(mS.mSeries.mLabel)
            If D.ShowDialog = DialogResult.OK Then
                mS.mSeries.mLabel = D.mSerie.Clone
            End If

        Else
            MsgBox("Vous devez déconnecter la source de données avant de modifier les séries.", MsgBoxStyle.Information, "Source de données")

        End If

    End Sub

    ''' <summary>
    ''' Same pattern, applied to the bounds serie, which InitButtons labels "Rayons" for some types.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click

        If mS.mDataSource.Table Is Nothing Then
            Dim D As New Utilities.Formes.Proprietes.DataSerie(mS.mSeries.mBounds)

            If D.ShowDialog = DialogResult.OK Then
                mS.mSeries.mBounds = D.mSerie.Clone
            End If

        Else
            MsgBox("Vous devez déconnecter la source de données avant de modifier les séries.", MsgBoxStyle.Information, "Source de données")

        End If

    End Sub

    ''' <summary>
    ''' Same pattern, applied to the group serie.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click

        If mS.mDataSource.Table Is Nothing Then

            Dim D As New Utilities.Formes.Proprietes.DataSerie(mS.mSeries.mGroup)
            If D.ShowDialog = DialogResult.OK Then
                mS.mSeries.mGroup = D.mSerie.Clone
            End If

        Else
            MsgBox("Vous devez déconnecter la source de données avant de modifier les séries.", MsgBoxStyle.Information, "Source de données")

        End If

    End Sub

    ''' <summary>
    ''' If SetProprietes returns True, the series are reloaded from the data source and both panels
    ''' are refreshed. Otherwise nothing changes.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        If mS.mDataSource.SetProprietes Then
            mS.mSeries.GetDataFromDataSource(mS.mDataSource)
            Init()
        End If


    End Sub

    ''' <summary>
    ''' Clears the data source and refreshes, which blanks the upper fields. The series last loaded
    ''' stay in place and can now be edited by hand.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click

        mS.DataSource.Clear()
        Init()

    End Sub

    ''' <summary>
    ''' Opens a 600 by 600 Donnees window on the connected table. If no table is connected, it asks
    ''' the user to define one first.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button8.Click

        If Not mS.mDataSource.Table Is Nothing Then

            Dim D As New Selrazo.Data.Formes.Donnees(mS.mDataSource.Table, "Source de données") With {.Size = New System.Drawing.Size(600, 600), .ImageString = "TableAttributs"}
            D.ShowDialog()
        Else
            MsgBox("Vous devez d'abord définir une source de données.", MsgBoxStyle.Information, "Source de données")

        End If


    End Sub

End Class
End Namespace
