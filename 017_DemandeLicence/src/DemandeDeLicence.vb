' Collects a licence requester's identity on a form and turns it into a query-string URL for a
' licence-request page. IsValid gates both paths that use the URL: one opens it with the shell,
' the other decodes it into a name/value listing shown in a Formulaire dialog. GetTextAdresse is
' the only place the URL is built, so the submitted request and the preview always match. The
' title bar's paint handler draws an embedded bitmap, cached after first use, plus a title whose
' font shrinks to fit.
Imports System.Resources
Imports System.Reflection
Imports System.IO
Imports DemandeLicence.MyLicenceProvider

Public Class DemandeDeLicence
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loaded from the manifest resource on the first paint and reused on every later paint.
    ''' </summary>
    Private mBitmap As Bitmap

    Private Sub DemandeDeLicence_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Shown to the user and also sent as the Machine parameter; IsValid rejects an empty
        ' value.
        Machine.Text = System.Environment.MachineName.ToUpper
        Aide.Text = "Pour demander une licence, vous pouvez remplir ce formulaire et le soumettre, ou bien," & vbCrLf & _
                    "copier votre nom de machine et vos noms, prénoms et les envoyer par mail à : " & vbCrLf & _
                    "contact@editeur.example"
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Me.IsValid Then
            Dim vStr As String
            vStr = GetTextAdresse()
            Try
                ' Passing a URL to Process.Start hands it to the shell's default handler; any
                ' failure lands in the Catch and shows the message instead.
                Process.Start(vStr)
                Me.DialogResult = DialogResult.OK
            Catch vExcept As Exception
                MsgBox("Cette procédure nécessite la présence d'Internet Explorer sur votre poste de travail")
            End Try
            Me.DialogResult = DialogResult.Cancel
            Exit Sub
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Function GetTextAdresse() As String
        ' The login is NOM with spaces removed, an underscore, then the first two characters of
        ' PRENOM, all uppercased. For example "de la Tour" and "jean" become "DELATOUR_JE".
        ' Substring throws if PRENOM has fewer than two characters, which IsValid rules out before
        ' either caller gets here.
        Dim LoginDIR As String = NOM.Text.Trim.Replace(" ", "") & "_" & PRENOM.Text.Substring(0, 2)
        Dim vUSER As String
        Dim vAdresse As String

        LoginDIR = LoginDIR.ToUpper

        If IsComplet.Checked = True Then
            vUSER = "Complete"
        Else
            vUSER = "Evaluation"
        End If

        ' Each user value is escaped so an "&" or "=" typed into a field cannot break the pairs;
        ' vUSER is left unescaped because it is one of two fixed words. The same login is sent as
        ' login, pwd and pwd2, and age and comment go empty.
        vAdresse = "http://www.editeur.example/php/Licence.php?var=Direct" & _
                        "&nom=" & Uri.EscapeDataString(Me.NOM.Text) & _
                        "&prenom=" & Uri.EscapeDataString(Me.PRENOM.Text) & _
                        "&adresse=" & Uri.EscapeDataString(Me.ADRESSE.Text) & _
                        "&ville=" & Uri.EscapeDataString(Me.VILLE.Text) & _
                        "&cp=" & Uri.EscapeDataString(Me.CP.Text) & _
                        "&profession=" & Uri.EscapeDataString(Me.PROF.Text) & _
                        "&age=&email=" & Uri.EscapeDataString(Me.EMAIL.Text) & _
                        "&telpro=" & Uri.EscapeDataString(Me.TFIXE.Text) & _
                        "&telperso=" & Uri.EscapeDataString(Me.TPORT.Text) & _
                        "&comment=&licence=" & vUSER & _
                        "&login=" & Uri.EscapeDataString(LoginDIR) & _
                        "&pwd=" & Uri.EscapeDataString(LoginDIR) & _
                        "&pwd2=" & Uri.EscapeDataString(LoginDIR)
        Dim vUtilisateur As String = MyLicence.GetLicenceUser()
        ' UTILISATEUR is appended only when a licence user is returned.
        If vUtilisateur <> "" Then
            vAdresse = vAdresse & "&" & "UTILISATEUR" & "=" & Uri.EscapeDataString(vUtilisateur)
        End If

        vAdresse = vAdresse & "&" & "Machine" & "=" & Uri.EscapeDataString(Me.Machine.Text)
        ' The version number is appended without escaping.
        vAdresse = vAdresse & "&" & "version" & "=" & MyLicence.GetMajorVersion.ToString

        vAdresse = vAdresse & "&from=DEMANDE_LICENCE"

        Return vAdresse
    End Function
    Private Function IsValid() As Boolean
        If NOM.Text = "" Then Return False
        If Machine.Text = "" Then Return False
        If NOM.Text.Length < 2 Then Return False

        If PRENOM.Text = "" Then Return False
        If PRENOM.Text.Length < 2 Then Return False

        If EMAIL.Text = "" Then Return False
        If EMAIL.Text.IndexOf("@") < 0 Then Return False
        If EMAIL.Text.IndexOf(".") < 0 Then Return False
        If EMAIL.Text.LastIndexOf(".") < EMAIL.Text.IndexOf("@") Then Return False

        Return True
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Dim vUtilisateur As String = MyLicence.GetLicenceUser()
            Dim vAdresse As String = "http:\\www.editeur.example\php\Accueil.php?var=FromDemandeLicence"
            If vUtilisateur <> "" Then
                vAdresse = vAdresse & "&" & "UTILISATEUR" & "=" & Uri.EscapeDataString(vUtilisateur)
            End If
            Process.Start(vAdresse)
        Catch vExcept As Exception
            MsgBox("Cette procédure nécessite la présence d'Internet Explorer sur votre poste de travail", MsgBoxStyle.Information, "Internet Explorer")
            Exit Sub
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Me.IsValid Then
            Dim vForm As Formulaire
            Dim vBuffer As String = GetTextAdresse()
            ' Element 0 is the base address up to the first "&", so the loop starts at 1. Values
            ' were escaped, so every raw "&" and "=" is a separator, and vTmp(1) holds the whole
            ' value. For example "nom=Dupont%20J" becomes "nom", tabs, "=", tab, "Dupont J".
            Dim vlstElement() As String = vBuffer.Split(New Char() {"&"c})
            Dim vString As String = ""

            Dim I As Integer
            For I = 1 To vlstElement.Length - 1
                Dim vCh As String = vlstElement(I)
                Dim vTmp() As String = vCh.Split(New Char() {"="c})
                vString = vString & Uri.UnescapeDataString(vTmp(0)) & vbTab & vbTab & "=" & vbTab
                If vTmp.Length > 1 Then
                    vString = vString & Uri.UnescapeDataString(vTmp(1))
                End If
                vString = vString & vbCrLf
            Next
            vForm = New Formulaire(vString)
            vForm.ShowDialog()
        Else
            MsgBox("Vos informations ne sont pas valides, vérifiez les champs obligatoires.", MsgBoxStyle.Information, "Licence")
        End If
    End Sub

    Private Sub DrawLogo(ByVal g As Graphics)
        ' J'ouvre le bitmap de résolution moyenne par défaut
        ' Je vais faire un transparent dessus. Par contre, en haute resolution, 
        ' je vais faire un resize, ce qui va le rendre réaliste.
        Dim vAssembly As System.Reflection.Assembly
        Dim vBmp As Bitmap
        Dim vRect As RectangleF
        Dim vFont As Font
        Dim vBrush As SolidBrush
        Dim vStrFormat As StringFormat
        Dim vSize As SizeF
        Dim vReader As StreamReader

        ' The resource stream is read only once; later paints use the cached bitmap.
        If mBitmap Is Nothing Then
            vAssembly = Reflection.Assembly.GetExecutingAssembly()
            vReader = New StreamReader(vAssembly.GetManifestResourceStream("DemandeLicence.BarreFenetre.bmp"))
            mBitmap = New Bitmap(vReader.BaseStream)
            vReader.Close()
        End If

        ' Forms wider than 600 get a copy scaled to the form width and bar height; otherwise the
        ' cached bitmap is drawn at its own size.
        If Me.Width > 600 Then
            vBmp = New Bitmap(mBitmap, Me.Width, Me.BarreTitre.Height)
        Else
            vBmp = mBitmap
        End If
        ' When the form is not scaled, this changes the cached bitmap itself, so the transparency
        ' persists across paints.
        vBmp.MakeTransparent(Color.White)
        g.DrawImage(vBmp, 0, 0)
        ' Disposes only the temporary scaled copy, never the cache.
        If vBmp IsNot mBitmap Then vBmp.Dispose()

        ' The rectangle is raised 5 pixels and widened 5 pixels so the centred text sits slightly
        ' higher.
        vRect = New RectangleF(0, -5, Me.Width + 5, Me.BarreTitre.Height)
        vStrFormat = New StringFormat
        vStrFormat.Alignment = StringAlignment.Center
        vStrFormat.LineAlignment = StringAlignment.Center
        vBrush = New SolidBrush(Color.White)
        vFont = New Font(Me.Font.FontFamily, 20, FontStyle.Bold)
        vSize = g.MeasureString("Demande de licence Cynorel", vFont)

        ' Starting at 20 points, the font drops 2 points at a time (20, 18, 16…) until the text is
        ' at most 50 high and no wider than the form. The loop stops before the size would reach
        ' zero.
        Do While (vSize.Height > 50 Or vSize.Width > Me.Width)
            ' Sécurité
            If (vFont.Size - 2 <= 0) Then
                Exit Do
            End If
            Dim vNewFont As Font = New Font(Me.Font.FontFamily, vFont.Size - 2, FontStyle.Bold)
            ' Each replaced font is disposed as soon as its successor exists.
            vFont.Dispose()
            vFont = vNewFont
            vSize = g.MeasureString("Demande de licence Cynorel", vFont)
        Loop
        ' If shrinking hit the floor (size 2 or less), the title is not drawn at all.
        If vFont.Size - 2 > 0 Then _
            g.DrawString("Demande de licence Cynorel", vFont, vBrush, vRect, vStrFormat)

        vFont.Dispose()
        vBrush.Dispose()
        vStrFormat.Dispose()
    End Sub

    ''' <summary>
    ''' Repaints redraw the whole bar, so the layout follows each resize of the form.
    ''' </summary>
    Private Sub BarreTitre_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles BarreTitre.Paint
        Me.DrawLogo(e.Graphics)
    End Sub
End Class
