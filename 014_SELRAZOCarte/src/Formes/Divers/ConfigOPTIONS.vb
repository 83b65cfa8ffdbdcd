' Lets the user edit the shared configuration held in CONFIG.GENERAL and CONFIG.CARTE. On load,
' the controls are filled from that configuration. Button1 copies the controls back and persists
' everything through MyCONFIG.Save. The text encoding passes through the CodePage label, which is
' set either from the Encodage name list or from the ListeEncodings dialog. It is committed only
' if it converts to a code page the platform accepts. The other handlers pick colours, a font and
' a background file, show the frame size in centimetres, open the background sub-dialog and write
' the proxy fields before a connection test.
Imports System.Text
Imports Selrazo.Config
Imports Selrazo.Config.Fonctions
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Configuration
Imports Selrazo.Carte.Couches.Rasters

Namespace Formes.Divers
Public Class ConfigOPTIONS
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim p1 As String
        ' The background entry is turned into a .msh path by RenvoiFichier. If that file does not
        ' exist, FondCarteDefaut keeps its old value and Fond is left as typed.
        p1 = RenvoiFichier(Fond.Text, ".msh", False)
        If System.IO.File.Exists(p1) Then
            Fond.Text = Get_Librairie_Dot_Nom_FromFile(Fond.Text)
            ' The extension test is case-insensitive because of ToUpper. Substring then drops the
            ' last four characters, so "Monde.msh" is stored as "Monde".
            If Fond.Text.ToUpper.EndsWith(".MSH") Then
                Fond.Text = Fond.Text.Substring(0, Fond.Text.Length - 4)
            End If
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.FondCarteDefaut = Fond.Text
        End If
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM = IsSyntaxe.Checked
        'Init de la configuration
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CadreWidth = X.Value
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CadreHeight = Y.Value
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution = Reso.Value
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteLeft = CX.Value
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteTop = CY.Value
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteWidth = CW.Value
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteHeight = CH.Value
        Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1 = Me.P1.BackColor
        Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC2 = P2.BackColor
        Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsCPolice = PPolice.BackColor
        Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsFont = Police.Font
        Dim Code As Encoding
        Try
            ' CodePage is the label filled by the encoding picker or the name list. If its text is
            ' not a valid code page, EncodageSELRAZO keeps its previous value.
            Dim e1 As Integer = CInt(CodePage.Text)
            ' The resulting Encoding is not used afterwards. The call is there so that an
            ' unsupported page throws before the assignment below. CInt also throws on non-numeric
            ' label text.
            Code = Encoding.GetEncoding(e1)
            Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO = e1
        Catch ex As Exception

        End Try
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsFond = IsFond.Checked
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsRaster = IsRaster.Checked
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.OpenRaster = TileType.Text
        Dim zz As String = ZoomLevel.Text
        ' TryParse writes 0 into zLevel when the text is not an integer, so invalid input resets
        ' the zoom level instead of keeping the previous one.
        Integer.TryParse(zz, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.zLevel)
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.Lon1 = Lon1.Value
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.Lat1 = Lat1.Value

        ' Persists only after every field above is assigned. The proxy fields are not copied here;
        ' they reach the configuration only through Button7.
        MyCONFIG.Save()
    End Sub

    Private Sub ConfigOPTIONS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Fixed list of encoding names. Choosing one runs Encodage_SelectedIndexChanged, which
        ' converts the name into the numeric code page kept in CodePage.
        Encodage.Items.Clear()
        Encodage.Items.Add("iso-8859-1")
        Encodage.Items.Add("UTF-7")
        Encodage.Items.Add("UTF-8")
        Encodage.Items.Add("BigEndianUnicode")
        Encodage.Items.Add("Unicode")
        Encodage.Items.Add("ASCII")
        'Paramétrage
        Adresse.Text = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.ProxyAddress
        User.Text = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.User
        Pwd.Text = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.PassWord
        'encodage
        Dim Code As Encoding
        Try
            ' If the stored code page is not supported, the label and the in-memory configuration
            ' fall back to 1252. That fallback is written to disk only when a later Save runs.
            Code = Encoding.GetEncoding(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO)
            CodePage.Text = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO.ToString
            InfoEncode.Text = Code.EncodingName & " / " & Code.HeaderName
        Catch ex As Exception
            CodePage.Text = "1252"
            Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO = 1252
        End Try
        IsSyntaxe.Checked = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM
        Fond.Text = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.FondCarteDefaut
        'Init de la configuration
        Try
            X.Value = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CadreWidth
            Y.Value = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CadreHeight
            CX.Value = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteLeft
            CY.Value = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteTop
            CW.Value = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteWidth
            CH.Value = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteHeight
        Catch ex As Exception

        End Try
        Reso.Value = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution
        P1.BackColor = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1
        P2.BackColor = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC2
        PPolice.BackColor = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsCPolice
        Police.Font = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsFont
        TileType.Items.Clear()
        ' The choices are the names of TileTypeEnum, so OpenRaster holds a member name as text.
        ' Setting TileType.Text below selects the matching entry.
        For Each k As String In [Enum].GetNames(GetType(MyOpenStreetMap.TileTypeEnum))
            TileType.Items.Add(k)
        Next
        TileType.Text = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.OpenRaster
        ZoomLevel.Text = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.zLevel.ToString
        Lon1.Value = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.Lon1
        Lat1.Value = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.Lat1
        IsFond.Checked = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsFond
        IsRaster.Checked = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsRaster
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Close()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim FD As Selrazo.Windows.Forms.Librairies.OpenFile
        FD = New Selrazo.Windows.Forms.Librairies.OpenFile
        FD.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        If FD.ShowDialog() = DialogResult.OK Then
            Fond.Text = Get_Librairie_Dot_Nom_FromFileWithOutExtension(FD.FileName)
        End If
    End Sub

    Private Sub X_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X.ValueChanged, Y.ValueChanged, Reso.ValueChanged
        ' The guard prevents division by zero while any of the three values is still 0.
        If X.Value > 0 And Y.Value > 0 And Reso.Value > 0 Then
            'Pour obtenir des centimètres
            Dim mm As Single = 2.54F
            ' Pixels times 2.54 divided by the resolution (taken as dots per inch) gives
            ' centimetres. For example, 2000 px at 300 gives 2000 * 2.54 / 300 ≈ 16.93 cm.
            Dim Dx As Single = (CSng(X.Value) * mm) / CSng(Reso.Value)
            Dim Dy As Single = (CSng(Y.Value) * mm) / CSng(Reso.Value)
            dimX.Text = "= " & Dx.ToString & " cm"
            dimY.Text = "= " & Dy.ToString & " cm"
        End If
    End Sub

    ''' <summary>
    ''' Shared by the three colour boxes, and sender identifies which one was clicked. The dialog is
    ''' seeded with the box's current colour, which is read back into the box after the dialog
    ''' closes. The colour reaches the configuration only when Button1 saves.
    ''' </summary>
    Private Sub P1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P1.Click, P2.Click, PPolice.Click
        Dim p As PictureBox
        p = CType(sender, PictureBox)
        CDCol.Color = p.BackColor
        CDCol.ShowDialog()
        Me.Invalidate(True)
        p.BackColor = CDCol.Color
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' The chosen font stays in Police.Font and is copied into the configuration only by
        ' Button1.
        Police.ShowDialog()
    End Sub

    Private Sub Encodage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Encodage.SelectedIndexChanged
        Dim Code As Encoding
        Try
            ' A name that GetEncoding rejects leaves CodePage unchanged and only shows a message,
            ' so a later save keeps the previous code page.
            Code = Encoding.GetEncoding(Encodage.Text)
            CodePage.Text = Code.CodePage.ToString
            InfoEncode.Text = Code.EncodingName & " / " & Code.HeaderName
        Catch ex As Exception
            InfoEncode.Text = "Encodage " & Encodage.Text & " invalide"
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim ListeEn As New ListeEncodings
        If ListeEn.ShowDialog = DialogResult.OK Then
            ' The code page is written to the label first. It is then read back through CInt, so
            ' the label text is exactly what Button1 will later parse.
            CodePage.Text = CStr(ListeEn.Enc.CodePage)
            Try
                Dim e1 As Integer = CInt(CodePage.Text)
                Dim Code As Encoding
                Code = Encoding.GetEncoding(e1)
                InfoEncode.Text = Code.EncodingName & " / " & Code.HeaderName
            Catch ex As Exception
                InfoEncode.Text = "Code Page " & CodePage.Text & " invalide"
            End Try
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' This form is hidden while the sub-dialog is modal and shown again afterwards. The
        ' configuration is saved only when the sub-dialog returns OK, and the dialog is always
        ' disposed.
        Me.Visible = False
        Dim CBG As New ConfigCarteBack
        If CBG.ShowDialog() = DialogResult.OK Then
            MyCONFIG.Save()
        End If
        CBG.Close()
        CBG.Dispose()
        Me.Visible = True
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' The three values go into the shared configuration before the connection test is called.
        ' They are not saved to disk here.
        Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.ProxyAddress = Adresse.Text
        Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.User = User.Text
        Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.PassWord = Pwd.Text
        MyTelechargement.TestConnexionInternet(True)
    End Sub
End Class

End Namespace
