' Builds a dialog at run time: callers add input controls with AddControl, then call SetSize to
' grow the panel and form around them, and after OK or Cancel sets DialogResult, GetSyntaxe
' gathers the text each control reports. Every query walks PanelControls.Controls and counts only
' children implementing IControlDialog, so other children never affect size, bottom or syntax.
Imports Selrazo.Config.Déclarations

Public Class MyDialog

    ''' <summary>
    ''' Members from ListeBackground onward are resolved by name: their text without the "Liste"
    ''' prefix is the key sent to the list procedure in AddControl, so renaming one changes which
    ''' list it asks for.
    ''' </summary>
    Public Enum TypeControl
        Texte
        Numeric
        File
        Directory
        Liste
        YesNo
        ListeBackground
        ListeBord
        ListeBack
        ListeTexte
        ListeFiche
        ListeLegende
        ListeSchema
        ListeSchemaBord
        ListePuce
        ''' <summary>No input: the type given to the DIALOG procedure names none of the above.</summary>
        None
    End Enum
    ''' <summary>
    ''' For every type except multiline text, the Height argument is replaced by the new control's
    ''' own default height, so only Location and Width are honoured.
    ''' </summary>
    Public Function AddControl(ByVal Type As TypeControl, ByVal Nom As String, ByVal Location As System.Drawing.Point, ByVal Width As Integer, ByVal Height As Integer, ByVal Texte As String, ByVal Label As String, ByVal IsMultiligne As Boolean) As IControlDialog
        Dim controle As IControlDialog
        Dim Liste As List(Of String)
        Dim ListeImage As List(Of Bitmap)
        Select Case Type
            Case TypeControl.Directory
                controle = New MyDirectoryControl
                Height = controle.Size.Height
            Case TypeControl.File
                controle = New MyFileControl
                Height = controle.Size.Height
            Case TypeControl.Liste
                controle = New MyListeControl
                Height = controle.Size.Height
            Case TypeControl.Numeric
                controle = New MyNumericControl
                Height = controle.Size.Height
            Case TypeControl.Texte
                controle = New MyTextControl
                controle.IsMultiLigne = IsMultiligne
                If Not IsMultiligne Then Height = controle.Size.Height
            Case TypeControl.YesNo
                controle = New MyYesNoControl
                Height = controle.Size.Height
            Case TypeControl.ListeBackground, TypeControl.ListeBord, TypeControl.ListeBack, TypeControl.ListeTexte, TypeControl.ListeFiche, TypeControl.ListeLegende, TypeControl.ListeSchema, TypeControl.ListeSchemaBord, TypeControl.ListePuce
                ' Upper-cased enum name minus its first five letters, e.g. ListeBord gives
                ' "LISTEBORD", then "BORD".
                Dim plop As String = Type.ToString.ToUpper
                plop = plop.Substring(5)
                Dim listeCtl As MyListeControl = New MyListeControl
                ' The two lists passed here then feed the combo box; these controls never get
                ' ControlText, and the branch returns early, skipping the shared setup below.
                Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.onGetListeEnumProcedure(Nothing, plop, Liste, ListeImage)
                Me.SuspendLayout()
                listeCtl.Location = Location
                listeCtl.ControlName = Nom
                listeCtl.LabelText = Label
                listeCtl.Size = New Size(Width, listeCtl.Size.Height)
                listeCtl.ComboBox1.Initialize(Liste, ListeImage, "")
                Me.PanelControls.Controls.Add(listeCtl)
                Me.ResumeLayout(False)
                Return listeCtl
        End Select
        Me.SuspendLayout()

        controle.Location = Location
        controle.Size = New Size(Width, Height)
        controle.ControlName = Nom
        controle.ControlText = Texte
        controle.LabelText = Label
        Me.PanelControls.Controls.Add(controle)
        Me.ResumeLayout(False)
        Return controle

    End Function

    Public Sub SetSize()
        Me.SuspendLayout()
        For Each Ctl As Control In PanelControls.Controls
            If TypeOf Ctl Is IControlDialog Then
                ' Grow-only: each control can raise the panel to its bottom plus Panel1's height
                ' plus a 40 pixel margin, e.g. Y 100, height 25, Panel1 50 gives 215, and the form
                ' to its right edge plus 20; nothing shrinks.
                If PanelControls.Height < Panel1.Height + Ctl.Location.Y + Ctl.Size.Height + 40 Then PanelControls.Height = Panel1.Height + Ctl.Location.Y + Ctl.Size.Height + 40
                If Me.Width < Ctl.Location.X + Ctl.Size.Width + 20 Then Me.Width = Ctl.Location.X + Ctl.Size.Width + 20
            End If
        Next
        Me.ResumeLayout(False)
    End Sub

    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Largest Y plus Height among dialog controls, or 0 when there are none; controls at Y 10
    ''' height 20 and Y 40 height 25 give 65.
    ''' </summary>
    Public Function GetBottomIC() As Integer
        Dim bas As Integer = 0
        For Each Ctl As Control In PanelControls.Controls
            If TypeOf Ctl Is IControlDialog Then
                If Ctl.Location.Y + Ctl.Height > bas Then bas = Ctl.Location.Y + Ctl.Height
            End If
        Next
        Return bas
    End Function
    ''' <summary>
    ''' Joins each control's syntax in collection order, each followed by CRLF, so a non-empty
    ''' result ends with a line break and the result is empty only when no dialog control exists.
    ''' </summary>
    Public Function GetSyntaxe() As String
        Dim syntaxe As String = ""
        For Each Ctl As Control In PanelControls.Controls
            If TypeOf Ctl Is IControlDialog Then
                syntaxe += DirectCast(Ctl, IControlDialog).GetSyntaxe & vbCrLf
            End If
        Next
        Return syntaxe
    End Function

    ''' <summary>
    ''' On a form shown modally, setting DialogResult closes it; OK here and Cancel in Fermer_Click
    ''' are what ShowDialog returns.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

    End Sub

End Class
