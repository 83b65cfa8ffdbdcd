' A tool window that takes its colours and font from the global configuration and fills its
' control texts from a per-type XML language file. On load it collects the form and every control
' nested under PanelControls, and LoadXML looks up each control's text. It tries an embedded
' resource named after the full type name first, then a file under AppRacine\XML. When neither
' exists, it writes a template of the current texts through GetXML. When IsHeader is set, the
' BarreTitre panel paints an icon, the form's Text shrunk to fit, and an optional symbol chosen
' through ImageString.
Imports Selrazo.Config
Imports Selrazo.Config.Symboles
Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' Formulaire pour les langues (Outils / Options)
''' </summary>
<CLSCompliant(True)> _
Public Class MyToolBoxStyle
    ''' <summary>
    ''' Checked first by BarreTitre_Paint; while True the title bar is not drawn at all.
    ''' </summary>
    Dim Lock As Boolean = False
    Dim mBitmap As Bitmap
    Dim mImageString As String = ""
    ''' <summary>
    ''' Set by the ImageString setter when the symbol opens; DrawMIS draws only while it is True.
    ''' </summary>
    Dim IsMis As Boolean = False

    ''' <summary>
    ''' When True, the load handler leaves the form itself out of the control list, so XML does not
    ''' overwrite its Text and its font is not rebuilt.
    ''' </summary>
    Dim mIsFreeName As Boolean = False
    Dim mIsHeader As Boolean = True

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Repaints the whole form on every resize, so the centred title and the right-aligned
        ' symbol follow the new width.
        Me.SetStyle(ControlStyles.ResizeRedraw, True)

        Dim ass As Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        ' The resource name must match exactly; if the resource is missing,
        ' GetManifestResourceStream returns Nothing and the StreamReader constructor throws, so
        ' the form cannot be built.
        Dim bitmapStream As New System.IO.StreamReader(ass.GetManifestResourceStream("Selrazo.Windows.Forms.BarreFenetre.bmp"))

        ' mBitmap is released in the Closing handler.
        mBitmap = New Bitmap(bitmapStream.BaseStream)
        bitmapStream.Close()

    End Sub

#Region " Chargement "
    Private Sub MyToolBoxStyleLoad(ByVal sender As Object, _
                     ByVal e As System.EventArgs) _
                     Handles MyBase.Load

        Me.BackColor = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC2

        Me.Font = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsFont
        Me.ForeColor = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsCPolice

        Try
            ' Any exception from here to the end of the block, including one from XML parsing in
            ' LoadXML, is swallowed so the form still opens with its designer texts.
            LANGFORMS.SetLangue(Me, Me.GetType)

            ' Liste de controls
            Dim clist As List(Of Control) = New List(Of Control)
            If Not mIsFreeName Then clist.Add(Me)

            ' Only descendants of PanelControls are collected, in depth-first order, so controls
            ' elsewhere on the form are not localised here.
            GetAllControl(PanelControls, clist)
            LoadXML(clist)

            For Each c As Control In clist
                Try
                    If c.Name <> "BarreTitre" Then
                        ' Keeps each control's own size and style and swaps only the family to the
                        ' configured one; BarreTitre keeps its font, and a failure on one control
                        ' does not stop the others.
                        c.Font = New Font(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsFont.FontFamily, c.Font.Size, c.Font.Style)
                    End If
                Catch ex As Exception
                End Try
            Next

        Catch ex As Exception
        End Try

        If BarreTitre.Visible Then
            ' The form grows by 50 pixels when the title bar shows, the height of the band
            ' DrawLogo lays its title out in.
            Me.Height += 50
        End If

    End Sub

    ''' <summary>
    ''' Force le chargement du fichier de langue
    ''' </summary>
    ''' <param name="isExport">Export en XML</param>
    Public Sub LoadLangues(ByVal isExport As Boolean)
        Dim clist As List(Of Control) = New List(Of Control)
        ' Unlike the load handler, this always includes the form itself, whatever IsFreeName says.
        clist.Add(Me)
        GetAllControl(PanelControls, clist)
        LoadXML(clist)
        ' The export runs after loading, so a new file holds the already translated texts;
        ' ExportXMLControls writes nothing if the file exists.
        If isExport Then ExportXMLControls(clist)
    End Sub

    ''' <summary>
    ''' Pre-order recursion: each child is added before its own children, and the starting container
    ''' itself is never added.
    ''' </summary>
    Private Sub GetAllControl(ByVal c As Control, ByRef list As List(Of Control))
        Dim Ctrl As Control
        For Each Ctrl In c.Controls
            list.Add(Ctrl)
            If Ctrl.Controls.Count > 0 Then
                GetAllControl(Ctrl, list)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes AppRacine\XML\&lt;full type name&gt;.xml only when the XML folder exists and the file
    ''' does not. If the file exists, it is loaded instead, and with no folder nothing happens.
    ''' </summary>
    Private Sub ExportXMLControls(ByVal list As List(Of Control))

        Dim path As String = Déclarations.AppRacine
        path = IO.Path.Combine(path, "XML")

        If IO.Directory.Exists(path) Then
            path = IO.Path.Combine(path, Me.GetType.FullName & ".xml")
            If Not IO.File.Exists(path) Then
                Dim isStream As New IO.FileStream(path, IO.FileMode.Create)
                Dim myStreamWriter As New IO.StreamWriter(isStream)
                myStreamWriter.Write(GetXML(list))
                myStreamWriter.Close()

                isStream.Close()
            Else
                LoadXML(list)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Linear scan of the executing assembly's manifest resource names for an exact match.
    ''' </summary>
    Private Function IsAssembly(ByVal AssemblyName As String) As Boolean
        '' recherche de l'existence d'un assembly
        Dim Ressources() As String
        Dim ctr As Integer
        Ressources = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceNames()
        For ctr = 0 To Ressources.Length - 1
            If Ressources(ctr) = AssemblyName Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Looks only at the disk file, not at an embedded resource of the same name.
    ''' </summary>
    Public Function IsFileXML() As Boolean
        Dim path As String = Déclarations.AppRacine
        path = IO.Path.Combine(path, "XML")
        path = IO.Path.Combine(path, Me.GetType.FullName & ".xml")
        Return IO.File.Exists(path)
    End Function

    ''' <summary>
    ''' True when at least one HoverGradientButton among the form and the controls under
    ''' PanelControls has a non-empty tooltip.
    ''' </summary>
    Public Function IsHoverGradientTooltip() As Boolean
        Dim mList As List(Of Control) = New List(Of Control)
        mList.Add(Me)
        GetAllControl(PanelControls, mList)
        For Each ctrl As Control In mList
            If TypeOf (ctrl) Is HoverGradientButton Then
                If Not String.IsNullOrEmpty(CType(ctrl, HoverGradientButton).ToolTipText) Then Return True
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' Uses the same resource name that LoadXML looks for first.
    ''' </summary>
    Public Function IsAssembly() As Boolean
        Return IsAssembly("Selrazo.Windows.Forms." & Me.GetType.FullName & ".xml")
    End Function

    Private Sub LoadXML(ByVal list As List(Of Control))

        ' The full type name follows a fixed prefix; for example, type Ns.MyForm gives
        ' "Selrazo.Windows.Forms.Ns.MyForm.xml".
        Dim NameAssembly As String = "Selrazo.Windows.Forms." & Me.GetType.FullName & ".xml"

        Dim myStream As IO.Stream = Nothing
        ' Precedence is embedded resource, then disk file, then template export, so an embedded
        ' file hides any edited copy on disk.
        If IsAssembly(NameAssembly) Then
            Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            myStream = myAssembly.GetManifestResourceStream(NameAssembly)
        Else

            Dim path As String = Déclarations.AppRacine
            path = IO.Path.Combine(path, "XML")
            Fonctions.MakeLibrary(path)

            path = IO.Path.Combine(path, Me.GetType.FullName & ".xml")

            If IO.File.Exists(path) Then
                myStream = New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read)
            Else
                ' With no file, the current texts are exported as a template and myStream stays
                ' Nothing, so no text is changed on this pass.
                ExportXMLControls(list)
            End If

        End If

        If Not myStream Is Nothing Then
            Dim myXPathDocument As Xml.XPath.XPathDocument = Nothing
            ' Finally releases the stream even when parsing fails; the exception still reaches the
            ' caller.
            Try
                myXPathDocument = New Xml.XPath.XPathDocument(myStream)
            Finally
                myStream.Close()
            End Try
            Dim myXMLLangueManager As New MyLangueManager(MyLangueManager.TypeLang.Temp)
            myXMLLangueManager.SetXML(myXPathDocument)

            myStream.Close()
            For Each ctrl As Control In list

                ' The short key "<type>.<control name>" is tried first, then the dotted parent
                ' path, which is the form that exported files use.
                Dim itemXML As MyLangueItem = myXMLLangueManager.GetItemByNumber(Me.GetType.FullName & "." & ctrl.Name)

                If itemXML Is Nothing Then
                    itemXML = myXMLLangueManager.GetItemByNumber(Me.GetType.FullName & "." & GetFullNameControl(ctrl))
                End If

                If Not itemXML Is Nothing Then

                    'Traitement d'un comboBoxListe avec un label
                    If TypeOf (ctrl) Is IComboListe Then
                        CType(ctrl, IComboListe).LabelTexte = itemXML.ToString
                    Else
                        ctrl.Text = itemXML.ToString
                    End If
                    If TypeOf (ctrl) Is Button Then
                        ' An empty image string in the XML leaves the control's current image as
                        ' it is.
                        If Not String.IsNullOrEmpty(itemXML.ImageString) Then CType(ctrl, Button).ImageString = itemXML.ImageString
                    End If
                    If TypeOf (ctrl) Is HoverGradientButton Then
                        If Not String.IsNullOrEmpty(itemXML.ImageString) Then CType(ctrl, HoverGradientButton).ImageString = itemXML.ImageString
                        If Not String.IsNullOrEmpty(itemXML.ToTooltip()) Then CType(ctrl, HoverGradientButton).ToolTipText = itemXML.ToTooltip()
                    End If
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Example: for form type Ns.MyForm with Label1 placed on PanelControls,
    ''' GetParentName(PanelControls) gives "PanelControls", because the parentless form adds
    ''' nothing. The result is "PanelControls.Label1", and the XML id becomes
    ''' "Ns.MyForm.PanelControls.Label1".
    ''' </summary>
    Private Function GetFullNameControl(ByVal c As Control) As String
        Dim mStr As String = c.Name
        If Not c.Parent Is Nothing Then
            mStr = GetParentName(c.Parent) & "." & c.Name
        End If
        Return mStr
    End Function

    ''' <summary>
    ''' Joins the names of c and its ancestors with dots, leaving out the topmost parentless
    ''' control; it returns "" for that top control itself.
    ''' </summary>
    Private Function GetParentName(ByVal c As Control) As String
        If Not c.Parent Is Nothing Then
            Dim mStr As Object = GetParentName(c.Parent)
            If mStr <> "" Then Return mStr + "." + c.Name
            Return c.Name
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Builds the template as a string, group by group in a fixed order: form, plain labels, combo
    ''' lists, hover buttons, other buttons, panels, group boxes and check boxes. A control that
    ''' fits no group is left out, and one that fits two groups is written twice.
    ''' </summary>
    Private Function GetXML(ByVal list As List(Of Control)) As String

        Dim Niveau As String = ""
        For ik As Integer = 1 To 2
            Niveau += vbTab
        Next

        Dim _ligne As String = "<?xml version='1.0' encoding='UTF-8'?>" + vbCrLf + vbCrLf
        _ligne += "<Items>" & vbCrLf

        For Each ctrl As Control In list
            ' Matches only when the form is in the list, which the load handler prevents when
            ' IsFreeName is True.
            If TypeOf (ctrl) Is MyToolBoxStyle Then
                _ligne += GetXMLControl(ctrl, 2)
            End If
        Next

        For Each ctrl As Control In list
            ' Labels inside a combo list are skipped; the combo's own item carries that text as
            ' LabelTexte.
            If TypeOf (ctrl) Is Label AndAlso Not TypeOf (ctrl.Parent) Is IComboListe Then
                _ligne += GetXMLControl(ctrl, 2)
            End If
        Next
        For Each ctrl As Control In list
            If TypeOf (ctrl) Is IComboListe Then
                _ligne += GetXMLControl(ctrl, 2)
            End If
        Next
        For Each ctrl As Control In list
            If TypeOf (ctrl) Is HoverGradientButton Then
                _ligne += GetXMLControl(ctrl, 2)
            End If
        Next
        For Each ctrl As Control In list
            ' HoverGradientButtons are kept out of the Button and Panel groups so that their own
            ' group alone writes them.
            If TypeOf (ctrl) Is Button And Not TypeOf (ctrl) Is HoverGradientButton Then
                _ligne += GetXMLControl(ctrl, 2)
            End If
        Next
        For Each ctrl As Control In list
            If TypeOf (ctrl) Is Panel And Not TypeOf (ctrl) Is HoverGradientButton Then
                _ligne += GetXMLControl(ctrl, 2)
            End If
        Next
        For Each ctrl As Control In list
            If TypeOf (ctrl) Is GroupBox Then
                _ligne += GetXMLControl(ctrl, 2)
            End If
        Next
        For Each ctrl As Control In list
            If TypeOf (ctrl) Is CheckBox Then
                _ligne += GetXMLControl(ctrl, 2)
            End If
        Next

        _ligne += "</Items>" & vbCrLf
        Return _ligne

    End Function

    ''' <summary>
    ''' Inner elements use twice the item's tabs, so at level 2 the Item tag has 2 tabs, FR/EN have
    ''' 4 and tooltip texts have 6. FR and EN both start with the same current text, ready for
    ''' translation, and texts go through SecurityElement.Escape so that characters such as &amp;
    ''' and &lt; stay valid XML.
    ''' </summary>
    Private Function GetXMLControl(ByVal c As Control, ByVal Niveau As Integer) As String
        Dim xTabs As String = ""
        For ik As Integer = 1 To Niveau
            xTabs += vbTab
        Next
        Dim _ligne As String = xTabs & "<Item id=" & Chr(34) & Me.GetType.FullName & "." & GetFullNameControl(c) & Chr(34) & ">" & vbCrLf
        If TypeOf (c) Is IComboListe Then
            _ligne += xTabs & xTabs & "<FR>" & System.Security.SecurityElement.Escape(CType(c, IComboListe).LabelTexte) & "</FR>" & vbCrLf
            _ligne += xTabs & xTabs & "<EN>" & System.Security.SecurityElement.Escape(CType(c, IComboListe).LabelTexte) & "</EN>" & vbCrLf
        Else
            _ligne += xTabs & xTabs & "<FR>" & System.Security.SecurityElement.Escape(c.Text) & "</FR>" & vbCrLf
            _ligne += xTabs & xTabs & "<EN>" & System.Security.SecurityElement.Escape(c.Text) & "</EN>" & vbCrLf
        End If
        If TypeOf (c) Is Button Then
            _ligne += xTabs & xTabs & "<mis>" & CType(c, Button).ImageString & "</mis>" & vbCrLf
        End If
        If TypeOf (c) Is HoverGradientButton Then
            _ligne += xTabs & xTabs & "<mis>" & CType(c, HoverGradientButton).ImageString & "</mis>" & vbCrLf
            ' The Tooltip block is written only for a non-empty tooltip, which LoadXML reads back
            ' through ToTooltip.
            If CType(c, HoverGradientButton).ToolTipText <> "" Then
                _ligne += xTabs & xTabs & "<Tooltip>" & vbCrLf
                _ligne += xTabs & xTabs & xTabs & "<FR>" & System.Security.SecurityElement.Escape(CType(c, HoverGradientButton).ToolTipText) & "</FR>" & vbCrLf
                _ligne += xTabs & xTabs & xTabs & "<EN>" & System.Security.SecurityElement.Escape(CType(c, HoverGradientButton).ToolTipText) & "</EN>" & vbCrLf
                _ligne += xTabs & xTabs & "</Tooltip>" & vbCrLf
            End If
        End If
        _ligne += xTabs & "</Item>" & vbCrLf
        Return _ligne
    End Function

    ''' <summary>
    ''' Hidden from the designer and never serialised, so only code can set it, and it takes effect
    ''' only if set before Load.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), _
     System.ComponentModel.DefaultValue(False)> _
    Public Property IsFreeName() As Boolean
        Get
            Return mIsFreeName
        End Get
        Set(ByVal value As Boolean)
            mIsFreeName = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Affiche des boutons avec des images et sans texte
    ''' </summary>
    <System.ComponentModel.Browsable(True), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), _
     System.ComponentModel.DefaultValue(True)> _
    Public Property IsHeader() As Boolean
        Get
            Return mIsHeader
        End Get
        Set(ByVal value As Boolean)
            mIsHeader = value
            ' Showing or hiding the bar takes effect at once, and Invalidate forces DrawLogo to
            ' run again.
            BarreTitre.Visible = mIsHeader
            BarreTitre.Invalidate()
        End Set
    End Property


    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), _
       System.ComponentModel.DefaultValue("")> _
    Public Property ImageString() As String
        Get
            Return mImageString
        End Get
        Set(ByVal Value As String)
            ' The value is stored as given. IsMis is recomputed only for a non-empty string that
            ' IsAssemblySymbol accepts; the symbol is opened just to test that it loads.
            mImageString = Value

            ' chargement de l'assembly
            If mImageString <> "" Then
                If MySymbole.IsAssemblySymbol(mImageString) Then
                    Dim mySymbol As MySymbole = MySymbole.Open(mImageString, True)
                    If Not mySymbol Is Nothing Then
                        IsMis = True
                    Else
                        IsMis = False
                    End If
                    Invalidate()
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Clears the bar, draws the icon at 45x45, then centres the form's Text in a band 60 pixels in
    ''' from each side, starting at 20pt bold.
    ''' </summary>
    Private Sub DrawLogo(ByVal g As Graphics)
        Dim myIcone As Bitmap = Déclarations.GetBitmapTitre(1, "CynorelIcone.png")
        myIcone.MakeTransparent(Color.White)
        g.Clear(SystemColors.Control)
        g.DrawImage(myIcone, 5, 5, 45, 45)
        myIcone.Dispose()
        If Width - 120 > 0 Then
            Dim rct As RectangleF = New RectangleF(60, -5, Width - 120, 50)
            Dim mySF As New StringFormat
            mySF.Alignment = StringAlignment.Center
            mySF.LineAlignment = StringAlignment.Center

            Dim BackBrush As SolidBrush = New SolidBrush(SystemColors.WindowText)
            Dim myfont As Font = New Font(Font.FontFamily, 20, FontStyle.Bold)

            Dim mytaille As SizeF = g.MeasureString(Me.Text, myfont)
            ' The size drops by 2 until the text fits 50 pixels high and Width-120 wide. Example:
            ' text too wide even at 4pt goes down to 2pt, where 2-2 is not above 0, so the loop
            ' stops and the text is not drawn.
            Do While mytaille.Height > 50 Or mytaille.Width > Me.Width - 120
                If myfont.Size - 2 > 0 Then
                    Dim nouvelleFont As Font = New Font(Font.FontFamily, myfont.Size - 2, FontStyle.Bold)
                    myfont.Dispose()
                    myfont = nouvelleFont
                    mytaille = g.MeasureString(Me.Text, myfont)
                Else
                    Exit Do
                End If
            Loop

            If myfont.Size - 2 > 0 Then g.DrawString(Me.Text, myfont, BackBrush, rct, mySF)

            myfont.Dispose()
            BackBrush.Dispose()
            mySF.Dispose()
        End If
        ' affichage du symbole

        DrawMIS(g)

    End Sub

    Private Sub DrawMIS(ByVal g As Graphics)
        If IsMis Then
            ' A 32x32 square 45 pixels in from the right edge, 9 pixels down, to the right of the
            ' title band.
            Dim rct As RectangleF = New RectangleF(Width - 45, 9, 32, 32)
            MySymbole.DrawMIS(g, mImageString, True, rct)
        End If
    End Sub

    Private Sub BarreTitre_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles BarreTitre.Paint
        If Lock Then Exit Sub
        ' Drawing happens only while the bar is visible.
        If BarreTitre.Visible Then
            DrawLogo(e.Graphics)
        End If
    End Sub

    Private Sub MyToolBoxStyle_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If Not mBitmap Is Nothing Then mBitmap.Dispose()
    End Sub

    Private Sub MyToolBoxStyle_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        Dim list As List(Of Control) = New List(Of Control)
        GetAllControl(PanelControls, list)
        ' Every Button under PanelControls is repainted after the form moves; other controls are
        ' not invalidated.
        For Each ctrl As Control In list
            If TypeOf (ctrl) Is Button Then ctrl.Invalidate()
        Next
    End Sub
End Class
