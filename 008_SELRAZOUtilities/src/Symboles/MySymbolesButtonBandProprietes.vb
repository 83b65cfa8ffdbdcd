' A dialog for managing the toolbars (bands) held in mCC.SymbolesButtonBandXml. The mLBB palette
' shows the sample band, ListeBarres lists the titles of the editable bands, and BBPerso shows the
' band in mSelBand. Choosing a title in ListeBarres sets mSelBand, and the button handlers act on
' that band: copying palette buttons into it, removing or editing its buttons, or deleting it.
' Other handlers open sub-dialogs or save the collection to XML. IsLock keeps
' ListeBarres_TextChanged from acting until Load has filled the list.
Namespace Symboles
Public Class MySymbolesButtonBandProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Supplies the band collection and RefreshBarres, which is called after button edits so the
    ''' live toolbars pick up the change.
    ''' </summary>
    Dim mCC As IBarreSymboleControl
    ''' <summary>
    ''' The band being edited. Every handler that uses it checks for Nothing first.
    ''' </summary>
    Dim mSelBand As MySymboleButtonBand

    Public Sub New(ByVal CC As IBarreSymboleControl)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mCC = CC
    End Sub
    ''' <summary>
    ''' Preselects a band by title. Load then shows that band instead of the first title.
    ''' </summary>
    Public Sub New(ByVal CC As IBarreSymboleControl, ByVal Titre As String)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mCC = CC
        mSelBand = mCC.SymbolesButtonBandXml.GetBandByTitre(Titre)
    End Sub

    ''' <summary>
    ''' Stays True while Load first runs Initliste, so its Text assignment loads nothing into
    ''' BBPerso. Once this is False, Initliste calls from Button3 and Button4 go through
    ''' ListeBarres_TextChanged whenever the last title differs from the current text.
    ''' </summary>
    Dim IsLock As Boolean = True
    Private Sub MySymbolesButtonBandProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The sample band is the palette that Button8 copies buttons from.
        mLBB.LoadSymboles(mCC.SymbolesButtonBandXml.GetSampleBand)
        Initliste()
        IsLock = False
        If ListeBarres.Items.Count > 0 Then
            If mSelBand Is Nothing Then
                ListeBarres.Text = CStr(ListeBarres.Items(0))
                ' The first title may equal the one Initliste set, so the band is loaded directly.
                ListeBarres_TextChanged(ListeBarres, EventArgs.Empty)
            Else
                ListeBarres.Text = mSelBand.Text
                ' Loads the band directly, because no TextChanged event fires if the text already
                ' held this title.
                BBPerso.LoadSymboles(mSelBand)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the title list, leaving out Sample, Deplacement and Zoom bands; the palette shows
    ''' the sample band and Button10 edits the other two. It then selects the last title: with
    ''' eligible bands A, B, C the text becomes "C". With no eligible bands the text is left
    ''' unchanged.
    ''' </summary>
    Private Sub Initliste()
        ListeBarres.Items.Clear()
        For i As Integer = 0 To mCC.SymbolesButtonBandXml.Count - 1
            If mCC.SymbolesButtonBandXml(i).mType <> MySymboleButtonBand.TypeBarres.Sample And _
               mCC.SymbolesButtonBandXml(i).mType <> MySymboleButtonBand.TypeBarres.Deplacement And _
               mCC.SymbolesButtonBandXml(i).mType <> MySymboleButtonBand.TypeBarres.Zoom Then
                ListeBarres.Items.Add(mCC.SymbolesButtonBandXml(i).Text)
            End If
        Next
        If ListeBarres.Items.Count > 0 Then
            ListeBarres.Text = CStr(ListeBarres.Items(ListeBarres.Items.Count - 1))
        End If
    End Sub

    ''' <summary>
    ''' Saves the collection, then closes the dialog with OK.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        mCC.SymbolesButtonBandXml.SaveBarresXML()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub ListeBarres_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListeBarres.TextChanged
        If IsLock Then Exit Sub
        mSelBand = mCC.SymbolesButtonBandXml.GetBandByTitre(ListeBarres.Text)
        If mSelBand IsNot Nothing Then
            BBPerso.LoadSymboles(mSelBand)
        End If
    End Sub

    ''' <summary>
    ''' Hides this form while the band dialog runs, then rebuilds the list so the titles reflect the
    ''' collection after that dialog.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim ssw As New MySymboleBarreProprietes(mCC)
        Visible = False
        ssw.ShowDialog()
        Initliste()
        Visible = True
    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If mSelBand IsNot Nothing Then
            Dim ssw As New MySymboleBarreProprietes(mCC, mSelBand)
            Visible = False
            ssw.ShowDialog()
            Visible = True
        End If
    End Sub
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        If mSelBand IsNot Nothing Then
            mSelBand.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Finds the Zoom and Deplacement bands for their dialog. If several bands share a type, the
    ''' last one wins; if none exists, Nothing is passed.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim BarreZoom As MySymboleButtonBand = Nothing
        Dim BarreDeplacement As MySymboleButtonBand = Nothing
        For i As Integer = 0 To mCC.SymbolesButtonBandXml.Count - 1
            Dim Band As MySymboleButtonBand = mCC.SymbolesButtonBandXml(i)
            If Band.mType = MySymboleButtonBand.TypeBarres.Zoom Then BarreZoom = Band
            If Band.mType = MySymboleButtonBand.TypeBarres.Deplacement Then BarreDeplacement = Band
        Next
        Dim ssw As New MySymboleBarreZoomProprietes(mCC, BarreZoom, BarreDeplacement)
        Visible = False
        ssw.ShowDialog()
        Visible = True
    End Sub
    ''' <summary>
    ''' Saves without closing the dialog.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        mCC.SymbolesButtonBandXml.SaveBarresXML()
    End Sub

    ''' <summary>
    ''' Only Personalisée bands can be deleted; other types are left alone without a message.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If mSelBand Is Nothing Then Exit Sub
        If mSelBand.mType = MySymboleButtonBand.TypeBarres.Personalisée Then
            mCC.SymbolesButtonBandXml.Remove(mSelBand)
            Initliste()
        End If
    End Sub

    ''' <summary>
    ''' Clones the palette selection into a Personalisée band, so the sample band never shares its
    ''' button objects. XML bands get an explanatory message, and other types get nothing.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If mLBB.mSelButton Is Nothing Then Exit Sub
        If mSelBand Is Nothing Then Exit Sub
        If mSelBand.mType = MySymboleButtonBand.TypeBarres.Personalisée Then
            mSelBand.Add(mLBB.mSelButton.Clone, True)
            BBPerso.ReLoadSymboles()
        ElseIf mSelBand.mType = MySymboleButtonBand.TypeBarres.XML Then
            MsgBox("Vous ne pouvez pas modifier cette barre d'outils." & vbCrLf & _
                   "Vous ne pouvez ajouter des boutons que sur des barres personnalisées", MsgBoxStyle.Information, "Ajout de boutons")
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If mSelBand Is Nothing Then Exit Sub
        If mSelBand.mType = MySymboleButtonBand.TypeBarres.Personalisée Then
            If BBPerso.mSelButton IsNot Nothing Then
                mSelBand.Remove(BBPerso.mSelButton, True)
                BBPerso.ReLoadSymboles()
            End If
        ElseIf mSelBand.mType = MySymboleButtonBand.TypeBarres.XML Then
            MsgBox("Vous ne pouvez pas modifier cette barre d'outils." & vbCrLf & _
                   "Vous ne pouvez supprimer des boutons que sur des barres personnalisées", MsgBoxStyle.Information, "Suppression de boutons")
        End If
    End Sub

    ''' <summary>
    ''' The dialog is built from the band, and a clone of its result is appended only when the user
    ''' confirms with OK.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If mSelBand Is Nothing Then Exit Sub
        If mSelBand.mType <> MySymboleButtonBand.TypeBarres.Personalisée Then Exit Sub
        Dim dlg As New MySymboleButtonProprietes(mSelBand)
        If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            mSelBand.Add(dlg.mButton.Clone, True)
            BBPerso.ReLoadSymboles()
            mCC.RefreshBarres()
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If mSelBand Is Nothing Then Exit Sub
        If mSelBand.mType <> MySymboleButtonBand.TypeBarres.Personalisée Then Exit Sub
        If BBPerso.mSelButton Is Nothing Then Exit Sub
        ' Edits the selected button in place: on OK its properties are copied from the dialog's
        ' button rather than replacing the object.
        Dim dlg As New MySymboleButtonProprietes(BBPerso.mSelButton)
        If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            BBPerso.mSelButton.GetProprieteFrom(dlg.mButton)
            BBPerso.ReLoadSymboles()
            mCC.RefreshBarres()
        End If
    End Sub
End Class
End Namespace
