' Dialog that edits a cloned label style, previews it in panel P and lets the user save it under a
' name or load another saved style. Load fills the button showing the value font and the list of
' saved labels, and only then clears Lock. Picking a list entry copies that style's properties
' into the working copy, and saving refreshes the list so the new name is selected. OK and Cancel
' only set DialogResult, so the caller reads the edited copy from mLabel.
Imports Selrazo.Utilities
Imports Selrazo.Config

Namespace Formes.Proprietes
Partial Public Class MyLabelProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Public mLabel As MyLabel
    ''' <summary>
    ''' Starts True and is cleared only at the end of Load, so ReInitProprietes does nothing before
    ''' the form is ready.
    ''' </summary>
    Private Lock As Boolean = True
    Public Sub New(ByVal T As MyLabel)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If T IsNot Nothing Then
            ' Working on a clone keeps edits away from the caller's label if the dialog is
            ' cancelled.
            mLabel = CType(T.Clone, MyLabel)
        End If
        AddHandler P.Paint, AddressOf P_Paint
    End Sub

    Private Sub DessinTitreProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        P.Invalidate()
        InitProprietes()
        ' An unnamed label gets an empty name, so the saved-labels list opens with that empty name
        ' as its default.
        If Not mLabel.IsNamed Then
            mLabel.Nom = ""
        End If
        InitListeRadar(mLabel.Nom)

        Lock = False
    End Sub

    Private Sub InitProprietes()
        Button6.IsTexte = True
        Button6.Text = "Valeurs"
        ' The button holds its own clone, so it keeps showing the last font the user accepted.
        Button6.Texte = CType(mLabel.mPoliceValeurs.Clone, ITexte)
    End Sub
    Private Sub ReInitProprietes()
        If Lock Then Exit Sub
        P.Invalidate()
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        mLabel.mPoliceValeurs.MacroTexte = "Valeurs"
        ' The button and preview refresh only when SetProprietes returns True.
        If mLabel.mPoliceValeurs.SetProprietes(True, False) Then
            Button6.Texte = CType(mLabel.mPoliceValeurs.Clone, ITexte)
            Button6.Invalidate()
            P.Invalidate()
        End If
    End Sub
    Private Function IsValide() As Boolean
        Return True
    End Function
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If IsValide() Then
            ' IsValide always returns True, so OK always closes the dialog.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Using U As New MyDataSourceProprietes(mLabel)
        If U.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Data source and series are copied as clones only when the sub-dialog returns OK.
            mLabel.mDataSource = CType(U.mS.mDataSource.Clone, MyDataSource)
            mLabel.mSeries = CType(U.mS.mSeries.Clone, MyGraphSerie)
        End If
        End Using
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        ' The name is captured before saving so the refreshed list selects the entry just written.
        Dim s As String = NomFic.Text
        If SaveXML() Then
            InitListeRadar(s)
        End If
    End Sub
    Private Function SaveXML() As Boolean
        ' On paths without an explicit Return the function yields False, so the list is not
        ' refreshed.
        If NomFic.Text = "" Then
            MsgBox("Vous devez choisir un nom pour les labels", MsgBoxStyle.Information, "Couleurs")
        ElseIf Not MyLabel.IsAssembly(NomFic.Text) Then
            mLabel.SaveXML(NomFic.Text)
            MsgBox("les labels " & NomFic.Text & " sont créés.", MsgBoxStyle.Information, "Couleurs")
            Return True
        Else
            MsgBox("les labels " & NomFic.Text & " sont des labels interne Cynorel." & vbCrLf & "Choisissez un autre nom.", MsgBoxStyle.Information, "Couleurs")
        End If
    End Function
    Public Sub InitListeRadar(ByVal Defaut As String)
        ' The names and the images are passed together to SchRadar.
        Dim L As List(Of String) = MyLabel.GetListe(False)
        Dim LB As List(Of Bitmap) = MyLabel.GetListeImages
        SchRadar.Initialize(L, LB, Defaut)
    End Sub
    Private Sub SchRadar_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchRadar.SelectedIndexChanged
        Dim mLabel1 As MyLabel
        mLabel1 = MyLabel.Open(SchRadar.Text)

        If mLabel1 IsNot Nothing Then
            mLabel.GetProprietesFromOpen(mLabel1)
            mLabel.Nom = mLabel1.Nom
            ' Putting the opened name in NomFic means a later save writes back under that name.
            NomFic.Text = SchRadar.Text
            ' Lock is raised while the button is re-initialised and cleared again afterwards.
            Lock = True
            InitProprietes()
            Lock = False
            P.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Preview of the edited style, as the sibling dialogs show theirs.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim B As Bitmap = mLabel.GetApercu(P.Width, P.Height)
        e.Graphics.DrawImage(B, 0, 0)
        ' A new bitmap sized to the panel is made on every paint, so each one is disposed once
        ' drawn.
        B.Dispose()
    End Sub
End Class
End Namespace
