' A dialog for editing a MyLabelTitre style, with a preview drawn in panel P. The constructor
' keeps T.Clone in the public mTitre field when T is given, and hooks the preview's paint handler.
' On load, the text button is filled, an unnamed title's name is cleared, and SchRadar is filled
' with the saved styles. Choosing a saved style copies its properties into mTitre, and Button11
' saves mTitre under the name in NomFic. The OK and Cancel buttons close the dialog by setting
' DialogResult.
Imports Selrazo.Graph.Formes
Imports Selrazo.Windows.Forms
Imports Selrazo.Config
Namespace Formes.Proprietes
Partial Public Class MyLabelTitreProprietes
    Public mTitre As MyLabelTitre
    ''' <summary>
    ''' While True, ReInitProprietes does not repaint; this stays True until Load finishes.
    ''' </summary>
    Dim Lock As Boolean = True

    Public Sub New(ByVal T As MyLabelTitre)
        'Cet appel est requis par le concepteur.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If T IsNot Nothing Then
            mTitre = T.Clone
        End If
        AddHandler P.Paint, AddressOf P_Paint
    End Sub

#Region "Propriétés Générales"

    Private Sub DessinTitreProprietes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        P.Invalidate()
        InitProprietes()
        ' An unnamed title gets an empty name, so InitListeRadar is given "" as its default entry.
        If mTitre.IsNamed = False Then
            mTitre.Nom = ""
        End If
        InitListeRadar(mTitre.Nom)
        Lock = False
    End Sub
   
#End Region
#Region "Dimensions"
#Region "Propriétés du Titre"
    Private Sub InitProprietes()
        ' Button6 receives mTexte.Clone, so Button6_Click assigns it again after each edit to keep
        ' it in step with mTitre.
        Button6.IsTexte = True : Button6.Text = "Valeurs" : Button6.Texte = mTitre.mTexte.Clone
    End Sub

    Private Sub ReInitProprietes()
        If Lock Then Exit Sub
        P.Invalidate()
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        mTitre.mTexte.MacroTexte = "Valeurs"
        ' The button and preview are refreshed only when SetProprietes returns True.
        If mTitre.mTexte.SetProprietes(True, False) Then
            Button6.Texte = mTitre.mTexte.Clone : Button6.Invalidate()
            P.Invalidate()

        End If
    End Sub
#End Region
#End Region
#Region "Selection Sens"
    Private Function IsValide() As Boolean
        Return True
    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If IsValide() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

    End Sub


    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        Dim Txt As String
        Dim Okay As Boolean
        Txt = NomFic.Text
        Okay = SaveXML()
        ' The list is reloaded only after a successful save, with the saved name as default so the
        ' new entry is selected.
        If Okay Then InitListeRadar(Txt)

    End Sub
    Private Function SaveXML() As Boolean
        If NomFic.Text = "" Then
            MsgBox("Vous devez choisir un nom pour les labels", MsgBoxStyle.Information, "Couleurs")
            Return False
        End If
        ' Names that IsAssembly reports as built-in styles are refused, so only other names are
        ' written.
        If MyLabelTitre.IsAssembly(NomFic.Text) = False Then
            'sauve la config
            mTitre.SaveXML(NomFic.Text)
            MsgBox("les labels " & NomFic.Text & " sont créés.", MsgBoxStyle.Information, "Couleurs")
            Return True
        Else
            MsgBox("les labels " & NomFic.Text & " sont des labels interne Cynorel." & vbCrLf & "Choisissez un autre nom.", MsgBoxStyle.Information, "Couleurs")
            Return False
        End If
    End Function

    Public Sub InitListeRadar(ByVal Defaut As String)
        Dim L As List(Of String), LImages As List(Of Bitmap)
        L = MyLabelTitre.GetListe(False)
        LImages = MyLabelTitre.GetListeImages
        SchRadar.Initialize(L, LImages, Defaut)
    End Sub

    Private Sub SchRadar_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchRadar.SelectedIndexChanged
        Dim D As MyLabelTitre
        D = MyLabelTitre.Open(SchRadar.Text)
        If D IsNot Nothing Then
            mTitre.GetProprietesFromOpen(D)
            mTitre.Nom = D.Nom
            NomFic.Text = SchRadar.Text
            ' Lock is held around InitProprietes so the reload does not trigger ReInitProprietes
            ' repaints.
            Lock = True
            InitProprietes()
            Lock = False
            P.Invalidate()
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Preview of the edited style, as the sibling dialogs show theirs.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        ' A new bitmap the size of the panel is built on every paint and disposed right after
        ' drawing.
        Dim B As Bitmap = mTitre.GetApercu(P.Width, P.Height)
        e.Graphics.DrawImage(B, 0, 0)
        B.Dispose()
    End Sub
End Class
End Namespace
