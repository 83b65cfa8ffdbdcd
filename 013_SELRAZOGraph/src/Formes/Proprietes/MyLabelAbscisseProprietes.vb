' Edits a label-axis style in a modal dialog, working on the object returned by Clone() of the one
' passed in, so the caller can read mAbscisse after OK. Load fills the controls from mAbscisse and
' the list of saved styles, then clears Lock so handlers start reacting. Editing the reference
' value, the value font, the data source or the list selection writes back into mAbscisse and
' invalidates panel P, whose Paint handler redraws the preview. Styles can be saved under a name
' in NomFic, which then reloads the list with that name selected.
Imports System.Windows.Forms
Imports Selrazo.Windows.Forms
Imports System.Drawing.Printing
Imports Selrazo.Config
Imports Selrazo.Utilities
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.Resources


Namespace Formes.Proprietes
Partial Public Class MyLabelAbscisseProprietes
    Inherits MyToolBoxStyle
    ''' <summary>
    ''' Stays Nothing when the constructor gets Nothing.
    ''' </summary>
    Public mAbscisse As Selrazo.Graph.MyLabelAbscisse
    Public Sub New(ByVal T As MyLabelAbscisse)

        ' Cet appel est requis par le Concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If Not (T Is Nothing) Then
            mAbscisse = T.Clone()
        End If
        ' P has no Handles clause, so its Paint handler is attached here.
        AddHandler P.Paint, AddressOf P_Paint
    End Sub

    ''' <summary>
    ''' Starts True so handlers ignore changes until Load has filled every control.
    ''' </summary>
    Private Lock As Boolean = True

    Private Sub DessinTitreProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        P.Invalidate()

        InitProprietes()
        ' An unnamed style gets an empty name, which becomes the default passed to the list.
        If mAbscisse.IsNamed = False Then
            mAbscisse.Nom = ""
        End If

        InitListeRadar(mAbscisse.Nom)
        Lock = False
    End Sub
    Private Sub InitProprietes()
        Button6.IsTexte = True
        Button6.Text = "Valeurs"
        Button6.Texte = mAbscisse.mPoliceValeurs.Clone
        RefValue.Text = mAbscisse.mRefValue.ToString
    End Sub
    Private Sub ReInitProprietes()
        ' Blocks parsing while controls are being filled.
        If Lock = True Then Exit Sub
        mAbscisse.mRefValue = Double.Parse(RefValue.Text)
        P.Invalidate()
    End Sub

    Private Sub PosX_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
    RefValue.LostFocus
        If Lock = True Then Exit Sub
        ' Held while the text box is rewritten, then released because ReInitProprietes exits while
        ' Lock is True.
        Lock = True
        Dim TB As System.Windows.Forms.TextBox = sender
        ' Typed "." becomes the current decimal separator, so "1.5" is checked and parsed as 1.5
        ' whatever the culture.
        Dim Valeur As String = TB.Text.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        TB.Text = Valeur
        Lock = False
        ' For example "2.5" under a comma culture becomes "2,5" and sets mRefValue to 2.5, while
        ' "abc" is reset to "0" and sets it to 0.
        If IsNumeric(Valeur) Then
            ReInitProprietes()
        Else
            TB.Text = "0"
            ReInitProprietes()
        End If
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        mAbscisse.mPoliceValeurs.MacroTexte = "Valeurs"
        ' The button and preview are refreshed only when the font dialog returns True.
        If mAbscisse.mPoliceValeurs.SetProprietes(True, False) Then
            Button6.Texte = mAbscisse.mPoliceValeurs.Clone
            Button6.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Function IsValide() As Boolean

        Return True
    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click 'OK
        If IsValide() = True Then
            ' Setting DialogResult closes the modal dialog.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click 'CANCEL
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' The sub-dialog is disposed on exit, and data source and series are copied back only on
        ' OK.
        Using DS As New MyDataSourceProprietes(mAbscisse)
            If DS.ShowDialog = DialogResult.OK Then
                mAbscisse.mDataSource = DS.mS.mDataSource.Clone
                mAbscisse.mSeries = DS.mS.mSeries.Clone
            End If
        End Using
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        ' The name is read before saving so the reloaded list selects the style just saved.
        Dim S As String = NomFic.Text
        If SaveXML() Then
            InitListeRadar(S)
        End If
    End Sub

    Private Function SaveXML() As Boolean
        If NomFic.Text = "" Then
            MsgBox("Vous devez choisir un nom pour les labels des axes", MsgBoxStyle.Information, "Couleurs")

            Return False
        End If
        ' Names reported by IsAssembly are refused, and the user must choose another.
        If MyLabelAbscisse.IsAssembly(NomFic.Text) = False Then
            mAbscisse.SaveXML(NomFic.Text)
            MsgBox("les labels des axes " & NomFic.Text & " sont créés.", MsgBoxStyle.Information, "Couleurs")

            Return True
        Else
            MsgBox("les labels des axes " & NomFic.Text & " sont des labels des axes interne Cynorel." & ControlChars.CrLf & "Choisissez un autre nom.", MsgBoxStyle.Information, "Couleurs")

            Return False
        End If
    End Function

    Public Sub InitListeRadar(ByVal Defaut As String)
        Dim Liste As List(Of String) = MyLabelAbscisse.GetListe(False)
        Dim Images As List(Of Bitmap) = MyLabelAbscisse.GetListeImages()
        ' The last two lists come from separate calls and are passed together with the name to
        ' select.
        SchRadar.Initialize(Liste, Images, Defaut)

    End Sub

    Private Sub SchRadar_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchRadar.SelectedIndexChanged
        Dim Radar As MyLabelAbscisse = MyLabelAbscisse.Open(SchRadar.Text)
        ' Open may return Nothing, and then nothing changes.
        If Not Radar Is Nothing Then
            mAbscisse.GetProprietesFromOpen(Radar)
            mAbscisse.Nom = Radar.Nom
            ' Puts the loaded name in NomFic so a later save uses it by default.
            NomFic.Text = SchRadar.Text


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
        ' A new bitmap the size of P is made on each paint and disposed once drawn.
        Dim B As Bitmap = mAbscisse.GetApercu(P.Width, P.Height)
        e.Graphics.DrawImage(B, 0, 0)
        B.Dispose()
    End Sub
End Class
End Namespace
