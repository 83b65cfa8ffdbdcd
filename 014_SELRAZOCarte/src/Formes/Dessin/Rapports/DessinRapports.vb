' Lets the user manage the statistical reports of one reportable map object: list them, add,
' delete, rename, edit their properties, load one from a model file and save one to a file. The
' report collection comes from the IRapportable passed to the constructor, and every handler reads
' and changes that shared collection. The selected report's name is kept in SelGR, and ListeGR is
' rebuilt from the collection after each add, delete or rename. Any change that affects the
' drawing ends in Redraw, which repaints the map through the CartesControl.
Imports Selrazo.Carte.Couches.Rapports.MyRapportStatistique
Imports System.ComponentModel
Imports Selrazo.Config.Déclarations
Imports Selrazo.Windows.Forms.Librairies
Imports Selrazo.Carte.Couches.Rapports
Imports Selrazo.Carte.Serialisation
Namespace Formes.Dessin.Rapports
Public Class DessinRapports
#Region "Déclaration"
    Private mCC As CartesControl
    Friend mRapp As MyRapportStatistiques
    Friend mIR As Selrazo.Carte.Base.Divers.IRapportable
    Private Lock As Boolean = False
#End Region

#Region "WinAPI"

    'How it works:
    ' -> Using the WinAPI to create parent/child relations between the windows using the windows handle (hWnd)
    Private Declare Function SetParent Lib "user32" (ByVal hWndChild As IntPtr, ByVal hwndNewParent As IntPtr) As IntPtr

#End Region

#Region "Construction"

    ' Constructor
    Public Sub New(CC As CartesControl, IR As Selrazo.Carte.Base.Divers.IRapportable)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' All three assignments are inside the single-line If, so they happen only when CC is
        ' given; IR must then be non-null because its collection is read at once.
        If CC IsNot Nothing Then mCC = CC : mIR = IR : mRapp = mIR.RapportStatistiques

    End Sub

#End Region

    Private Sub DessinRapports_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' Initialise les rapports:
        ReInitLGR()

    End Sub

    ''' <summary>
    ''' Keeps the current SelGR selection if that report still exists, otherwise falls back to the
    ''' first report: with reports "A" and "B", SelGR "B" shows "B", SelGR "" shows "A", and an
    ''' empty collection leaves the list blank.
    ''' </summary>
    Friend Sub ReInitLGR()

        'Initialise la liste des rapports pour ajout:
        ListeGR.Items.Clear()

        ' Affecte les paramètres sur la frame:
        For Each rapp As MyRapportStatistique In mRapp
            ListeGR.Items.Add(rapp.ID)
        Next

        If mRapp.RapportExiste(SelGR.Text) Then
            ListeGR.Text = SelGR.Text
        Else
            If ListeGR.Items.Count > 0 Then ListeGR.Text = ListeGR.Items.Item(0)
        End If

    End Sub


    Private Sub ListeGR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeGR.SelectedIndexChanged

        ' SelGR is emptied when the list text names no existing report, so the edit, delete and
        ' save buttons then do nothing.
        If mRapp.RapportExiste(ListeGR.Text) Then SelGR.Text = ListeGR.Text Else SelGR.Text = ""

    End Sub

    ''' <summary>
    ''' A name already in use does nothing here.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Ajoute le nouveau GR si le nom n'est pas déjà utilisé:
        If Not mRapp.RapportExiste(AddGR.Text) Then

            Dim newR As New MyRapportStatistique
            newR.ID = AddGR.Text
            Dim DGP As New DessinRapportsProprietes(mIR, newR)
            If DGP.ShowDialog = DialogResult.OK Then

                ' SelGR is set before ReInitLGR so the rebuilt list selects the new report.
                SelGR.Text = AddGR.Text

                ReInitLGR()

                ' met à jour l'affichage du rapport:
                Redraw()

            End If

        Else

            ' Cette action n'est pas autorisée

        End If

    End Sub

    Private Sub Button6_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        If mRapp.RapportExiste(SelGR.Text) Then

            ' Deletion needs the user's confirmation.
            If LANGMESSAGES.GetOkCancel("Carte.121", "RAPPORT", SelGR.Text) = DialogResult.OK Then

                mRapp.Remove(SelGR.Text)

                ' annule toute modification en cours:
                mCC.Mode = ModificationMode.Normal
                mCC.mSelRapp = Nothing
                ' Cleared before ReInitLGR, which then selects the first report left.
                SelGR.Text = ""
                ' Redéfinit la liste:
                ReInitLGR()
                ' Redessine:
                Redraw()

            End If

        End If

    End Sub

    Friend Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click

        If mRapp.RapportExiste(SelGR.Text) Then
            Dim DGP As New DessinRapportsProprietes(mIR, mRapp(SelGR.Text))
            If DGP.ShowDialog = DialogResult.OK Then Redraw()
            DGP.Close()
        End If

    End Sub

    ''' <summary>
    ''' Only the ID of the existing report object changes; the new name must be non-empty and
    ''' unused.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click

        ' Changement de nom uniquement:
        If mRapp.RapportExiste(SelGR.Text) AndAlso AddGR.Text <> "" Then

            If Not mRapp.RapportExiste(AddGR.Text) Then

                If LANGMESSAGES.GetOkCancel("Carte.122", "RAPPORT", SelGR.Text) = DialogResult.OK Then

                    mRapp(SelGR.Text).ID = AddGR.Text

                    ' Redéfinit la liste:
                    ReInitLGR()

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' The progress bar has two steps: the reports are redrawn first, then the final map bitmap is
    ''' rebuilt from them, and finally P is invalidated so the screen repaints.
    ''' </summary>
    Private Sub Redraw()
        mCC.InitialiseProgressBar(2)
        mCC.onDemarreProgress()
        mIR.RedrawRapports()
        mCC.mCarte.RedrawBMPFinal()
        mCC.onFinProgress()
        mCC.P.Invalidate()
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.Close()
    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        OuvreRapport()
    End Sub

    Friend Sub OuvreRapport()

        Dim DRM As New DessinRapportModeles
        If DRM.ShowDialog = DialogResult.OK Then
            ' A load that returns Nothing ends the method without a message.
            Dim Rapport As MyRapportStatistique = MyOuverture.LoadRAPPORT(DRM.Fichier)
            If Rapport IsNot Nothing Then
                Dim GNR As New GetNomRapport
                If GNR.ShowDialog = DialogResult.OK Then
                    If Not mRapp.RapportExiste(GNR.NomGR.Text) Then
                        Rapport.ID = GNR.NomGR.Text
                        ' The report is added before its properties dialog opens, so it stays in
                        ' the collection even if that dialog is cancelled.
                        mRapp.Add(Rapport)
                        Dim DGP As New DessinRapportsProprietes(mIR, Rapport)

                        If DGP.ShowDialog = DialogResult.OK Then Redraw()
                        DGP.Close()
                        ReInitLGR()
                        ' Filling AddGR and SelGR with the new name lets the user rename or edit
                        ' it straight away.
                        AddGR.Text = GNR.NomGR.Text
                        SelGR.Text = AddGR.Text
                    Else
                        LANGMESSAGES.GetAvertissement("Carte.119")
                    End If
                End If
            End If
        End If
        ' DRM is disposed on every path, including cancel and failed load.
        DRM.Dispose()

    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click

        EnregistrerRapportSous(SelGR.Text)

    End Sub

    ''' <summary>
    ''' Writes the named report to a file chosen by the user; an unknown name, or a lookup that
    ''' returns Nothing, shows the same warning.
    ''' </summary>
    Friend Sub EnregistrerRapportSous(ByVal NomGR As String)

        If mRapp.RapportExiste(NomGR) Then
            Dim GR As MyRapportStatistique = mRapp(NomGR)
            If GR IsNot Nothing Then

                Dim DR As DialogResult
                Dim SFL As New SaveFile

                SFL.Filter = LANGMESSAGES.GetStringByNumber("Filtre.5")

                DR = SFL.ShowDialog()
                If DR = DialogResult.OK Then
                    MyOuverture.SaveRAPPORT(GR, SFL.FileName)
                End If
            Else
                LANGMESSAGES.GetAvertissement("Carte.120")
            End If
        Else
            LANGMESSAGES.GetAvertissement("Carte.120")
        End If

    End Sub

End Class
End Namespace
