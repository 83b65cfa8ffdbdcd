' Import assistant dialog that turns a delimited text data file into a generated table-creation
' program. The user picks a file, a separator and whether the first line holds the variable names,
' and each change reloads a preview of the file's first lines into the ID control. On
' confirmation, GetSyntaxe fills placeholders in a template embedded in the assembly. The result
' is then raised through Compile and AffichePGM, and the dialog closes with OK. The Separateur
' field links the radio buttons, the preview and the generated text.
Imports Selrazo.Editeur
Imports Selrazo.Config
Imports Selrazo.Parseur

Public Class AssistIMPORT
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' Raised on confirmation with Silent False and Forced True, before AffichePGM.
    ''' </summary>
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event AffichePGM(ByVal Code As String)
    ''' <summary>
    ''' Starts as ";", the same value the PTV radio button sets.
    ''' </summary>
    Dim Separateur As String = ";"
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub AssistIMPORT_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Libr.Items.Clear()
        For Each l As KeyValuePair(Of String, String) In Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs
            Libr.Items.Add(l.Key)
        Next
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim o As New Windows.Forms.Librairies.OpenFile
        o.Filter = "Fichier source de données (*.*)|*.*"
        If o.ShowDialog = DialogResult.OK Then
            FicSource.Text = o.FileName
            OuvreDonnees()
        End If
    End Sub
    Sub OuvreDonnees()
        ' A missing path leaves the current preview untouched.
        If IO.File.Exists(FicSource.Text) = False Then Exit Sub
        ID.Separateur = Separateur
        Dim FS As New IO.StreamReader(FicSource.Text, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Try
            Dim Ligne As String = "VALUE"
            ID.Tableau = ""
            Dim c As Integer = 0
            ' Ligne is seeded with a non-Nothing value so the loop runs at least once, and the
            ' Nothing read at end of file still appends a final vbLf.
            Do While Not IsNothing(Ligne)
                Ligne = FS.ReadLine
                ID.Tableau &= Ligne & vbLf
                c += 1
                ' Stops after 201 reads so large files are not loaded whole into the preview.
                If c > 200 Then
                    ' Adds the second trailing vbLf that end of file would otherwise have
                    ' produced, so the trim below always removes two characters.
                    If Not IsNothing(Ligne) Then ID.Tableau &= vbLf
                    Exit Do
                End If
            Loop
        Catch ex As Exception
        Finally
            FS.Close()
        End Try
        ID.NomsDansPremiereLigne = NinFirstL.Checked
        ' Each path leaves two trailing vbLf; a file with lines "a" and "b" gives "a\nb\n\n",
        ' trimmed to "a\nb". An empty file gives "\n", and Math.Max keeps the length at 0.
        ID.Tableau = ID.Tableau.Substring(0, Math.Max(0, ID.Tableau.Length - 2))
        ID.Invalidate()
    End Sub
    Private Sub NinFirstL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NinFirstL.CheckedChanged
        OuvreDonnees()
    End Sub

    Private Sub Au_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles V.CheckedChanged, PT.CheckedChanged, Sp.CheckedChanged, Au.CheckedChanged, PTV.CheckedChanged, Ta.CheckedChanged
        Dim rd As System.Windows.Forms.RadioButton = CType(sender, System.Windows.Forms.RadioButton)
        Select Case rd.Name.ToUpper
            Case "AU"
                ' An empty custom field keeps the previous separator.
                If Not AuT.Text = "" Then
                    Separateur = AuT.Text.Substring(0, 1)
                End If
            Case "V"
                Separateur = ","
            Case "PTV"
                Separateur = ";"
            Case "PT"
                Separateur = "."
            Case "TA"
                Separateur = vbTab
            Case "SP"
                Separateur = " "
        End Select
        OuvreDonnees()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim T As String = GetSyntaxe()
        ' For strings in VB, Nothing equals "", so an empty result also counts as failure. In that
        ' case GetSyntaxe has already shown its own warning before Data.23.
        If Not T = Nothing Then
            RaiseEvent Compile(T, False, True)
            RaiseEvent AffichePGM(T)
            Me.DialogResult = DialogResult.OK
        Else
            LANGMESSAGES.GetAvertissement("Data.23")
        End If
    End Sub
    Private Function GetSyntaxe() As String
        If Not IO.File.Exists(FicSource.Text) Then
            LANGMESSAGES.GetAvertissement("Data.24")
            Return Nothing
        End If
        If Nom.Text = "" Then
            LANGMESSAGES.GetAvertissement("Data.22")
            Return Nothing
        End If

        ' The generated text opens with a "$" line stamped with the current date and time.
        Dim Entete As String = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
        Entete &= vbCrLf

        ' Embedded template containing the ##...## placeholders replaced below.
        Dim Nomfic As String = "Selrazo.Data.PGM.CreationTable.mat" 'fichier ressource à extraire
        Dim MyAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim StrRessourcesPGM As IO.Stream = MyAssembly.GetManifestResourceStream(Nomfic)
        Dim lecteurfic As New IO.StreamReader(StrRessourcesPGM)

        Entete &= lecteurfic.ReadToEnd
        lecteurfic.Close()

        ' Output table is written as library.name from the two fields.
        Entete = Entete.Replace("##SORTIE##", Libr.Text & "." & Nom.Text)
        Entete = Entete.Replace("##SOURCE##", Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Config.Fonctions.RenvoiFichier(FicSource.Text, ".selrazo", False)))

        Dim Sepvar As String = ""
        ' Semicolon, tab and space become keywords; any other separator is inserted quoted as is.
        If Separateur = ";" Then
            Sepvar &= "  SeparateurVar = 'COMMA'"
        ElseIf Separateur = vbTab Then
            Sepvar &= "  SeparateurVar = 'TAB'"
        ElseIf Separateur = " " Then
            Sepvar &= "  SeparateurVar = 'SPACE'"
        Else
            Sepvar &= "  SeparateurVar ='" & Separateur & "'"
        End If
        Entete = Entete.Replace("##SEPVAR##", Sepvar)

        Dim LVars As String = ""
        ' Names read from the file take precedence over a typed name list; with neither, the
        ' placeholder is emptied.
        If NinFirstL.Checked Then
            LVars = "  NomsDansFichier"
        ElseIf Not LNoms.Text = "" Then
            LVars = "  ListeVars = '" & LNoms.Text & "'"
        End If
        Entete = Entete.Replace("##LVARS##", LVars)

        If Not LTypes.Text = "" Then
            Entete = Entete.Replace("##LTYPES##", " ListeTypes = '" & LTypes.Text & "'")
        Else
            Entete = Entete.Replace("##LTYPES##", "")
        End If

        ' Always filled, using the ScanL control's current value.
        Entete = Entete.Replace("##LSCAN##", " LongueurScan = " & ScanL.Value.ToString)

        Return Entete

    End Function
End Class
