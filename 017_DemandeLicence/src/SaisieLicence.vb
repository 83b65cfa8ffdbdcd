' A licence entry form. On load it closes at once if MyLicenceProvider.IsValidKey accepts the
' stored key. Otherwise the user types a name and two six-block keys: T boxes for the main licence
' and G boxes for the geocoding one. Typing is uppercased, split into four-character blocks that
' spill into the next box, and focus moves on when a block is full. Closing always shows the
' stored licence info and frees the banner bitmap, which DrawLogo loads lazily when the title bar
' paints.
Option Strict On

Imports System.ComponentModel
Imports System.IO
Imports System.Reflection

Public Class SaisieLicence
    ''' <summary>
    ''' Banner image loaded once from the embedded resource on the first paint, reused by later
    ''' paints and disposed in the Closing handler.
    ''' </summary>
    Dim mBitmap As Bitmap

    Private Sub SaisieLicence_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Machine.Text = Environment.MachineName.ToUpper ' recup le nom de la machine
        Dim cle As String = MyLicenceProvider.MyLicence.GetLicenceKey
        ' Closing here still runs SaisieLicence_Closing, so the licence info box appears even when
        ' no entry was needed.
        If MyLicenceProvider.IsValidKey(cle, "") Then
            Close()
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all twelve boxes. The control name's first letter picks the row (T or G)
    ''' and its second character gives the position 1-6, so it relies on the controls being named
    ''' exactly that way.
    ''' </summary>
    Private Sub T2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles T2.TextChanged, T1.TextChanged, T3.TextChanged, T4.TextChanged, T5.TextChanged, T6.TextChanged, G2.TextChanged, G1.TextChanged, G3.TextChanged, G4.TextChanged, G5.TextChanged, G6.TextChanged
        Dim myt As TextBox = CType(sender, TextBox)
        Dim Position As Integer = CInt(myt.Name.Substring(1, 1))
        Dim Type_Licence As String = myt.Name.Substring(0, 1)
        ' Index 0 stays unused so that Myts(Position) matches the digit in the control name.
        Dim Myts(6) As TextBox
        If Type_Licence = "T" Then
            Myts(1) = T1
            Myts(2) = T2
            Myts(3) = T3
            Myts(4) = T4
            Myts(5) = T5
            Myts(6) = T6
        ElseIf Type_Licence = "G" Then
            Myts(1) = G1
            Myts(2) = G2
            Myts(3) = G3
            Myts(4) = G4
            Myts(5) = G5
            Myts(6) = G6
        End If

        ' Reassigning Text moves the caret to the start, so the caret position is saved and
        ' restored around the uppercase conversion.
        Dim Position_Curseur As Integer = myt.SelectionStart
        myt.Text = myt.Text.ToUpper
        myt.SelectionStart = Position_Curseur

        ' Handles pasting a longer key. Pasting "ABCD1234" into T2 keeps "ABCD" and writes "1234"
        ' to T3. That assignment raises T3's own TextChanged, so a long paste cascades block by
        ' block. In box 6 the excess is dropped.
        If myt.Text.Length > 4 Then
            Dim s As String = myt.Text
            myt.Text = s.Substring(0, 4)

            If Position < 6 Then
                Myts(Position + 1).Text = s.Substring(4)
            End If
        End If

        ' Focus moves along the tab order, so the tab indexes must follow the box order.
        If myt.Text.Length = 4 Then
            ' On passe au controle suivant
            Me.SelectNextControl(myt, True, True, False, True)
        End If

    End Sub

    ''' <summary>
    ''' True only when a user name is entered and every T block has exactly four characters. The
    ''' characters themselves are not checked here.
    ''' </summary>
    Function IsValideLicence() As Boolean
        ' Nom d'utilisateur saisi
        If User.Text = "" Then
            Return False
        End If
        ' Numero de licence correcte ?
        If T1.Text.Length <> 4 Then
            Return False
        End If
        If T2.Text.Length <> 4 Then
            Return False
        End If
        If T3.Text.Length <> 4 Then
            Return False
        End If
        If T4.Text.Length <> 4 Then
            Return False
        End If
        If T5.Text.Length <> 4 Then
            Return False
        End If
        If T6.Text.Length <> 4 Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same length checks as IsValideLicence, applied to the G row.
    ''' </summary>
    Function IsValideLicenceGEOCODAGE() As Boolean
        ' Nom d'utilisateur saisi
        If User.Text = "" Then
            Return False
        End If
        ' Numero de licence correcte ?
        If G1.Text.Length <> 4 Then
            Return False
        End If
        If G2.Text.Length <> 4 Then
            Return False
        End If
        If G3.Text.Length <> 4 Then
            Return False
        End If
        If G4.Text.Length <> 4 Then
            Return False
        End If
        If G5.Text.Length <> 4 Then
            Return False
        End If
        If G6.Text.Length <> 4 Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' A complete T key takes priority: it stores the name, both concatenated keys (the G key may
    ''' be partial or empty) and two empty strings. A complete G key alone stores only the geocoding
    ''' key. Anything else falls through to the request dialog.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        ' Appliquer les informations de licence
        If IsValideLicence() Then
            MyLicenceProvider.MyLicence.SetLicence(User.Text, GetNumeroDeLicence(), GetNumeroDeLicenceGEOCODAGE(), "", "")
            Close()
        ElseIf IsValideLicenceGEOCODAGE() Then
            MyLicenceProvider.MyLicence.SetLicenceGEOCODAGE(GetNumeroDeLicenceGEOCODAGE())
            Close()
        Else
            ' Vous devez saisir des informations de licence valides
            Button2_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
        Close()
    End Sub

    ' Retourner le numero de licences saisie
    Function GetNumeroDeLicence() As String
        ' Gives a 24-character key once IsValideLicence has passed.
        Return T1.Text & T2.Text & T3.Text & T4.Text & T5.Text & T6.Text
    End Function

    Function GetNumeroDeLicenceGEOCODAGE() As String
        Return G1.Text & G2.Text & G3.Text & G4.Text & G5.Text & G6.Text
    End Function

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        ' Vers le site de demande de licence
        Try
            ' The stored user name is escaped with Uri.EscapeDataString so that spaces or
            ' ampersands cannot break the query string. Any failure to start the browser is
            ' reported by the message in the Catch block.
            Dim s As String = MyLicenceProvider.MyLicence.GetLicenceUser
            Dim Url As String = "http://www.cynorel.example/php/Cynorel.php?var=FromDemandeLicence"
            If s <> "" Then
                Url &= "&UTILISATEUR=" & Uri.EscapeDataString(s)
            End If
            Url &= "&FROM=DEMANDE_LICENCE"
            System.Diagnostics.Process.Start(Url)
        Catch ex As Exception
            MsgBox("Cette procédure nécessite la présence d'Internet Explorer sur votre poste de travail" & vbCrLf & "Vous pouvez obtenir la clé en vous inscrivant sur le site www.cynorel.example")
        End Try


    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        Dim d As DemandeDeLicence = New DemandeDeLicence
        ' Cancel leaves this form open. Any other result confirms the request and closes the form.
        If (d.ShowDialog = DialogResult.Cancel) Then
            MsgBox("Vous devez saisir des informations de licence valides.")
        Else
            MsgBox("Votre demande a bien été enregistrée." & vbCrLf & "Vous devrez saisir les codes une fois que vous les aurez reçus par mail.")
            Close()
        End If
    End Sub

    Private Sub SaisieLicence_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        ' The message shows first: the banner still paints with mBitmap while it is open.
        MsgBox(MyLicenceProvider.MyLicence.GetInfoLicence(), MsgBoxStyle.Information, "Licence")

        ' The bitmap exists only if a paint ever loaded it.
        If (mBitmap IsNot Nothing) Then
            mBitmap.Dispose()
        End If
    End Sub

    Private Sub DrawLogo(ByVal g As Graphics)
        If mBitmap Is Nothing Then
            Dim mThisAssembly As [Assembly] = [Assembly].GetExecutingAssembly()
            Dim streamReader As StreamReader = New StreamReader(mThisAssembly.GetManifestResourceStream("DemandeLicence.BarreFenetre.bmp"))
            mBitmap = New Bitmap(streamReader.BaseStream)
            streamReader.Close()
        End If

        Dim bmpResize As Bitmap
        ' Si l'ecran est large
        If Me.Width > 600 Then
            ' Forms wider than 600 px get a stretched copy sized to the form width and bar height.
            ' Narrower forms draw the cached bitmap itself, so MakeTransparent then changes the
            ' cached image on each paint.
            bmpResize = New Bitmap(CType(mBitmap, Image), Me.Width, Me.BarreTitre.Height)
        Else
            bmpResize = mBitmap
        End If
        bmpResize.MakeTransparent(Color.White)
        g.DrawImage(bmpResize, 0, 0)
        ' Only the temporary stretched copy is disposed; the cached bitmap is kept for later
        ' paints.
        If bmpResize IsNot mBitmap Then
            bmpResize.Dispose()
        End If

        ' The rectangle starts 5 px above the bar and is 5 px wider than the form, so the centred
        ' text sits slightly above the bar's middle.
        Dim mRect As RectangleF = New RectangleF(0, -5, Me.Width + 5, Me.BarreTitre.Height)
        Dim StrFormat As StringFormat = New StringFormat()
        StrFormat.Alignment = StringAlignment.Center
        StrFormat.LineAlignment = StringAlignment.Center

        Dim br As SolidBrush = New SolidBrush(Color.White)
        Dim fnt As Font = New Font(Me.Font.FontFamily, 20, FontStyle.Bold)

        ' Calcul du resize
        Dim BoundsSize As SizeF = g.MeasureString("Licence Cynorel ", fnt)

        ' Shrinks the font 2 points at a time (20, 18, 16, …) until the measured text is at most
        ' 50 px high and no wider than the form. The loop stops once the size reaches 2. The
        ' trailing space in the measured string gives a small margin.
        While (BoundsSize.Height > 50 Or BoundsSize.Width > Me.Width)
            ' Verifier si c'est possible, sinon stopper
            If fnt.Size - 2 <= 0 Then Exit While
            Dim fntPlusPetite As Font = New Font(Me.Font.FontFamily, fnt.Size - 2, FontStyle.Bold)
            fnt.Dispose()
            fnt = fntPlusPetite
            BoundsSize = g.MeasureString("Licence Cynorel ", fnt)
        End While

        ' If shrinking stopped at size 2, this test fails and no title is drawn.
        If fnt.Size - 2 > 0 Then
            g.DrawString("Licence Cynorel", fnt, br, mRect, StrFormat)
        End If

        ' Liberation des ressources
        fnt.Dispose()
        br.Dispose()
        StrFormat.Dispose()
    End Sub

    ''' <summary>
    ''' Every repaint redraws the banner; only the first paint loads the resource.
    ''' </summary>
    Private Sub BarreTitre_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles BarreTitre.Paint
        DrawLogo(e.Graphics)
    End Sub


End Class
