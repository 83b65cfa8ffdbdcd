' Tool window that shows a MySymboleButtonBand as a row or column of hover buttons and passes
' their clicks to the map control. LoadBoutons rebuilds the buttons from the band and sizes the
' window to fit them. While it does this, IsLock is set so the resize handler does not save. A
' click is matched to a band button by tooltip text and is run as either an indexed or a custom
' action. After the user finishes a resize or move, the window location is stored in the band and
' the bars are saved.
Imports Selrazo.Utilities.Symboles

Namespace Formes.Tools
Partial Public Class BarreXML
    Private mBand As MySymboleButtonBand

    Public Sub New(ByVal AppliForm As Object, ByVal CC As CartesControl, ByVal Band As MySymboleButtonBand)

        InitializeComponent()
        mBand = Band
        LoadBoutons(Band)
        CarteControl = CC
        Key = ToolWindowEnum.XML
        TopMost = True
        Owner = AppliForm

    End Sub


    Public Property ButtonBand() As MySymboleButtonBand
        Get
            Return mBand
        End Get
        Set(ByVal value As MySymboleButtonBand)
            mBand = value
        End Set
    End Property
    Public Sub LoadBoutons(ByVal Band As MySymboleButtonBand)
        ' IsLock stays true for the whole rebuild, so ResizeEnd skips saving until the layout is
        ' complete.
        IsLock = True
        mBand = Band
        Text = mBand.Text
        Dim Bandbutton As New Selrazo.Windows.Forms.HoverButtonBand
        SuspendLayout()
        RemoveEvents()
        ' The controls are copied to an array before Clear, so disposal does not run over the live
        ' collection. Only earlier HoverButtonBand controls are disposed; other controls are just
        ' removed.
        Dim OldControls(Controls.Count - 1) As Control
        Controls.CopyTo(OldControls, 0)
        Controls.Clear()
        For Each OldControl As Control In OldControls
            If TypeOf OldControl Is Selrazo.Windows.Forms.HoverButtonBand Then OldControl.Dispose()
        Next

        Bandbutton.SuspendLayout()
        Bandbutton.AutoArrange = True
        Bandbutton.AutoArrangMargin = mBand.MargeXButton
        Bandbutton.AutoArrangeDirection = mBand.Orientation + 1
        Bandbutton.BackColor = Color.Transparent
        Bandbutton.BackColor1 = SystemColors.Control
        Bandbutton.BackColor2 = Color.White

        For Each tmpBouton As MySymboleButton In mBand
            ' A button with no file passes its Tag as the last argument, and any other button
            ' passes its file.
            If tmpBouton.Fichier = "" Then
                Bandbutton.AddBoutonBand(tmpBouton.ToolTipText, tmpBouton.Width, tmpBouton.ToolTipText, tmpBouton.Tag)
            Else
                Bandbutton.AddBoutonBand(tmpBouton.ToolTipText, tmpBouton.Width, tmpBouton.ToolTipText, tmpBouton.Fichier)
            End If
        Next
        Bandbutton.Location = New Point(0, 0)
        mBand.ArrangeButton()
        Select Case mBand.Orientation
            Case MySymboleButtonBand.OrientationBarre.Horizontale
                Bandbutton.Dock = DockStyle.Top
                ' Worked example: with 3 buttons, HauteurButton 24 and MargeXButton 4, the width
                ' is 3*24 + 4*4 = 88. There is one margin before each button and one after the
                ' last.
                Bandbutton.Size = New Drawing.Size(mBand.Count * mBand.HauteurButton + (mBand.Count + 1) * mBand.MargeXButton, _
                   mBand.HauteurButton + 2 * mBand.MargeYButton)
            Case MySymboleButtonBand.OrientationBarre.Verticale
                Bandbutton.Dock = DockStyle.Left
                Bandbutton.Size = New Drawing.Size(mBand.HauteurButton + 2 * mBand.MargeXButton, _
                mBand.Count * mBand.HauteurButton + (mBand.Count + 1) * mBand.MargeYButton)
        End Select

        Bandbutton.TabIndex = 0
        ClientSize = New System.Drawing.Size(Bandbutton.Size.Width, Bandbutton.Size.Height)
        Bandbutton.ResumeLayout(False)
        Controls.Add(Bandbutton)
        ResumeLayout(False)
        LoadEvents()

        IsLock = False
    End Sub
    Public Sub Selection_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Public Overrides Sub HoverGradient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim CurButton As Selrazo.Windows.Forms.HoverGradientButton = sender
        Dim CurCoucheFactory = CarteControl.GetCoucheFactorySelected
        ' Nothing is done when no layer factory is selected.
        If CurCoucheFactory Is Nothing Then Exit Sub
        For Each tmpButton As MySymboleButton In mBand
            ' The button's Tag holds the tooltip text given to AddBoutonBand. If two band buttons
            ' share that text, both run. An IndexAction below zero selects the custom action.
            If tmpButton.ToolTipText = CurButton.Tag.ToString Then
                If tmpButton.IndexAction > -1 Then
                    CarteControl.SymboleButtonBand_IndexClick(tmpButton.IndexAction)
                Else
                    CarteControl.SymboleButtonBand_ActionPersonnalise(tmpButton.GetAction)
                End If
            End If
        Next
    End Sub
    Private Sub BarreXML_ResizeEnd(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        If IsLock Then Exit Sub
        ButtonBand.Location = Location
        ButtonBand.ParentArray.SaveBarresXML()
    End Sub
End Class
End Namespace
