' Dialog that edits a MyBord, working on B.Clone (or a new MyBord when B is Nothing); the caller
' reads the public mBord once the dialog closes with OK or Cancel. The checkbox, colour picker and
' named-preset list all write into mBord, then refresh the Button4 colour swatch and repaint the
' PApercu preview. Lock suppresses ReInitProprietes while controls are being filled from mBord.
Imports Selrazo.Utilities.Dessin
Imports System.Drawing.Drawing2D
Imports Selrazo.Windows.Forms
Imports System.Drawing

Namespace Formes.Proprietes
Partial Public Class BordReseauSimple
    Inherits MyToolBoxStyle

    Public mBord As MyBord
    ''' <summary>
    ''' Starts True so a CheckedChanged raised before Load finishes is ignored; InitProprietes and
    ''' Load clear it.
    ''' </summary>
    Private Lock As Boolean = True

    Public Sub New(ByVal B As MyBord)

        MyBase.New()
        InitializeComponent()
        If B IsNot Nothing Then mBord = B.Clone Else mBord = New MyBord

        AddHandler PApercu.Paint, AddressOf PApercu_Paint
    End Sub

    Private Sub Bord_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitProprietes()

        ' An unnamed border is given an empty Nom before it is passed as the list's default entry.
        If Not mBord.IsNamed Then mBord.Nom = ""
        InitListeBackGround(mBord.Nom)
        Lock = False
    End Sub



    Public Sub InitProprietes()

        IsBord.Checked = mBord.IsBord

        ' The swatch gets its own MyBord carrying only colour, opacity and the IsBord flag.
        Dim MBordC As New MyBord(False)
        MBordC.Color1 = mBord.Color1
        MBordC.Opacite = mBord.Opacite
        MBordC.IsBord = mBord.IsBord
        Button4.Bord = MBordC
        Button4.Invalidate()

        PApercu.Invalidate()
        Lock = False
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub IsBord_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsBord.CheckedChanged
        ReInitProprietes()
    End Sub

    Public Sub ReInitProprietes()
        ' Skipped while Lock is True, so filling IsBord from mBord does not write back into mBord.
        If Lock Then Exit Sub

        mBord.IsBord = IsBord.Checked


        Dim MBordC As New MyBord(False)
        MBordC.Color1 = mBord.Color1
        MBordC.Opacite = mBord.Opacite
        MBordC.IsBord = mBord.IsBord
        Button4.Bord = MBordC
        Button4.Invalidate()

        PApercu.Invalidate()
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Only when SetBordure reports True are the preset list and controls rebuilt from the
        ' changed mBord.
        If mBord.SetBordure Then
            InitListeBackGround(mBord.Nom)
            ReInitProprietes()
            PApercu.Invalidate()
        End If
    End Sub

    Dim AImages As List(Of Bitmap)

    Public Sub InitListeBackGround(ByVal Defaut As String)
        Dim AStr = MyBords.Instance.ToStrings
        AImages = MyBords.Instance.Images
        SchCoul.Initialize(AStr, AImages, Defaut)
    End Sub


    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        Dim Col = DirectCast(MyBords.Instance.Item(SchCoul.Text), MyBord)
        ' A name with no matching preset leaves mBord untouched.
        If Col IsNot Nothing Then
            mBord.GetProprietesFromBord(Col)
            mBord.Nom = Col.Nom
            ' Set before InitProprietes so its IsBord.Checked assignment does not re-enter
            ' ReInitProprietes; InitProprietes clears it again.
            Lock = True
            InitProprietes()

            PApercu.Invalidate()
        End If

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Using Palette As New Cyotek.Windows.Forms.ColorPickerDialog
        Palette.Color = mBord.Color1
        If Palette.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            mBord.Color1 = Palette.Color
            InitProprietes()
        End If
        End Using

    End Sub

    ''' <summary>
    ''' Preview of the edited border, redrawn after each change.
    ''' </summary>
    Private Sub PApercu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' Horizontal line through the vertical middle with a 10-pixel margin; a 200x50 panel draws
        ' from (10, 25) to (190, 25).
        If mBord IsNot Nothing Then mBord.DrawLine(e.Graphics, 10, PApercu.Height / 2, PApercu.Width - 10, PApercu.Height / 2)
    End Sub
End Class
End Namespace
