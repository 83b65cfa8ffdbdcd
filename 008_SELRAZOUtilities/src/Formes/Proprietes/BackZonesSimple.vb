' Edits a fill and its border, held in mBack, either as a full background or, when built from an
' interior, as the interior alone with the border controls hidden. Each constructor sets mBack and
' IsInterieurOnly and hooks the preview panel's Paint handler. Load then hides controls as needed,
' calls InitProprietes and fills the preset list. Every edit handler changes mBack, sets Lock,
' calls InitProprietes to refresh the checkboxes and colour buttons, and redraws the preview. The
' OK and close buttons only set DialogResult.
Imports Selrazo.Utilities.Dessin
Imports System.Windows.Forms
Imports Selrazo.Config
Namespace Formes.Proprietes
    Partial Public Class BackZonesSimple
        Inherits Selrazo.Windows.Forms.MyToolBoxStyle
        ''' <summary>
        ''' Lock starts True so checkbox events raised while the form is built are ignored.
        ''' InitProprietes clears it once the controls match mBack, and handlers set it again before
        ''' calling InitProprietes so that its own checkbox writes do not re-enter
        ''' IsBack_CheckedChanged.
        ''' </summary>
        Public Lock As Boolean = True
        Public mBack As New MyBackground(False)

        Public Sub New()

            ' Cet appel est requis par le concepteur.
            InitializeComponent()

            AddHandler PApercu.Paint, AddressOf PApercu_Paint
        End Sub

        Public Sub New(ByVal Back As MyBackground)

            ' Cet appel est requis par le concepteur.
            InitializeComponent()
            ' Edits act on the object returned by Back.Clone(), not on the instance passed in.
            mBack = DirectCast(Back.Clone(), MyBackground)
            IsInterieurOnly = False
            AddHandler PApercu.Paint, AddressOf PApercu_Paint
        End Sub

        Public Sub New(ByVal Back As MyInterieur)

            ' Cet appel est requis par le concepteur.
            InitializeComponent()

            mBack = New MyBackground(False)

            ' Only the interior is filled from the given MyInterieur; the border keeps what New
            ' MyBackground(False) gave it.
            mBack.Interieur.GetProprietesFromBackground(Back)
            IsInterieurOnly = True

            AddHandler PApercu.Paint, AddressOf PApercu_Paint
        End Sub

        ''' <summary>
        ''' True when the dialog was built from a MyInterieur; it selects the interior preset list
        ''' and the interior paint path, and makes Load hide the border controls.
        ''' </summary>
        Public IsInterieurOnly As Boolean = False

        Public Sub ReInitProprietes()
            ' Does nothing while Lock is set; the border flag is written only in full background
            ' mode.
            If Lock Then Return
            mBack.Interieur.IsBack = IsBack.Checked
            If IsInterieurOnly = False Then
                mBack.Bord.IsBord = IsBord.Checked
            End If
            PApercu.Invalidate()
        End Sub

        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            ' An unnamed background has its name cleared before the dialog closes with OK.
            If mBack.IsNamed = False Then mBack.Nom = ""
            DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub

        Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
            DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Sub
        Private Sub DessinPolygonesProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

            ' The border colour button, the simple border button and the border checkbox are
            ' hidden because only the interior is edited.
            If IsInterieurOnly Then
                Button3.Visible = False
                Button5.Visible = False
                IsBord.Visible = False

            End If
            InitProprietes()

            If IsInterieurOnly Then
                If mBack.Interieur.IsNamed = False Then mBack.Interieur.Nom = ""
                InitListeBackGround(mBack.Interieur.Nom)
            Else
                If mBack.IsNamed = False Then mBack.Nom = ""
                InitListeBackGround(mBack.Nom)
            End If
        End Sub

        Public Sub InitProprietes()

            IsBack.Checked = mBack.Interieur.IsBack
            IsBord.Checked = mBack.Bord.IsBord


            ' The interior colour button shows a separate background carrying the interior colour
            ' and opacity with its border off, so only the fill appears on it.
            Dim MyBackground As New MyBackground(False)
            MyBackground.Interieur.Col1 = mBack.Interieur.Col1
            MyBackground.Interieur.Opacite = mBack.Interieur.Opacite
            MyBackground.Interieur.IsBack = mBack.Interieur.IsBack
            MyBackground.Bord.IsBord = False
            MyBackground.Bord.Color1 = mBack.Bord.Color1

            Dim BackTmp As MyBackground

            Button4.Back = MyBackground
            Button4.Invalidate()


            ' The border button shows a clone of that background, with the real border opacity and
            ' border flag added.
            BackTmp = MyBackground.Clone

            BackTmp.Bord.Opacite = mBack.Bord.Opacite

            BackTmp.Bord.IsBord = mBack.Bord.IsBord
            Button3.Bord = BackTmp.Bord
            Button3.Invalidate()
            PApercu.Invalidate()
            Lock = False
        End Sub

        Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
            Dim Dlg As New Cyotek.Windows.Forms.ColorPickerDialog
            ' Opacite runs 0 to 100 and is scaled to an alpha of 0 to 255: 50 gives Int(127.5) =
            ' 127. On return, 127 / 255 * 100 = 49.8 rounds back to 50 through CInt.
            Dlg.Color = System.Drawing.Color.FromArgb(CInt(Int(mBack.Bord.Opacite / 100 * 255)), mBack.Bord.Color1)
            If Dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                mBack.Bord.Color1 = Dlg.Color
                mBack.Bord.Opacite = CInt(Dlg.Color.A / 255 * 100)
                Lock = True
                InitProprietes()

            End If
            Dlg.Dispose()
        End Sub

        Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
            ' The controls are refreshed only when SetBordureSimple returns True.
            If mBack.Bord.SetBordureSimple Then
                Lock = True
                InitProprietes()
            End If
        End Sub

        Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
            Dim Dlg As New Cyotek.Windows.Forms.ColorPickerDialog
            ' This uses the same opacity and alpha scaling as the border colour, applied to the
            ' interior.
            Dlg.Color = System.Drawing.Color.FromArgb(CInt(Int(mBack.Interieur.Opacite / 100 * 255)), mBack.Interieur.Col1)
            If Dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                mBack.Interieur.Col1 = Dlg.Color
                mBack.Interieur.Opacite = CInt(Dlg.Color.A / 255 * 100)

                Lock = True
                InitProprietes()

            End If
            Dlg.Dispose()
        End Sub

        ''' <summary>
        ''' Both checkboxes share this handler, so both flags are read on every change.
        ''' </summary>
        Private Sub IsBack_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsBack.CheckedChanged, IsBord.CheckedChanged
            If Lock Then Return
            mBack.Background.IsBack = IsBack.Checked
            mBack.Bord.IsBord = IsBord.Checked

            Lock = True
            InitProprietes()
        End Sub
        Public Sub InitListeBackGround(ByVal Defaut As String)
            Dim MyList As New List(Of String)()
            Dim ListImage As List(Of Bitmap)
            ' Names and images come from the MyInterieurs or MyBackgrounds singleton depending on
            ' the mode. They are passed to lbBack with the current name as the default.
            If IsInterieurOnly = True Then
                MyList = MyInterieurs.Instance.ToStrings()
                ListImage = MyInterieurs.Instance.Images
            Else
                MyList = MyBackgrounds.Instance.ToStrings()
                ListImage = MyBackgrounds.Instance.Images
            End If


            lbBack.Initialize(MyList, ListImage, Defaut)
        End Sub
        Private Sub lbBack_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbBack.SelectedIndexChanged
            If IsInterieurOnly = True Then
                ' The selected text is looked up by name; a lookup that yields Nothing leaves
                ' mBack unchanged.
                Dim MyInterieur As MyInterieur = DirectCast(MyInterieurs.Instance(lbBack.Text), MyInterieur)
                If Not MyInterieur Is Nothing Then
                    mBack.Interieur.GetProprietesFromBackground(MyInterieur)
                    mBack.Nom = MyInterieur.Nom
                    Lock = True
                    InitProprietes()
                    PApercu.Invalidate()
                End If
            Else
                Dim MyBack As MyBackground = DirectCast(MyBackgrounds.Instance(lbBack.Text), MyBackground)
                If Not MyBack Is Nothing Then

                    mBack.GetProprietesFromBackground(MyBack)
                    mBack.Nom = MyBack.Nom
                    Lock = True
                    InitProprietes()
                    PApercu.Invalidate()
                End If
            End If

        End Sub

        Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
            If IsInterieurOnly Then
                ' The preview is redrawn only when the editor call returns True.
                If mBack.Interieur.SetInterieur Then
                    PApercu.Invalidate()
                End If
            Else
                If mBack.SetBackground Then PApercu.Invalidate()
            End If
        End Sub
        ''' <summary>
        ''' Preview of the edited fill, redrawn after each change.
        ''' </summary>
        Private Sub PApercu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            ' The preview rectangle is inset by 10 px on every side: a 200×100 panel gives (10,
            ' 10, 180, 80).
            Dim r As New Rectangle(10, 10, PApercu.Width - 20, PApercu.Height - 20)
            If IsInterieurOnly Then
                mBack.Interieur.DrawRectangle(e.Graphics, r)
            Else
                ' A full background is drawn along a GraphicsPath built from the rectangle, and
                ' the path is disposed after drawing.
                Using gp As New Drawing2D.GraphicsPath
                    gp.AddRectangle(r)
                    mBack.Draw(e.Graphics, gp, True)
                End Using
            End If
        End Sub
    End Class
End Namespace
