' Dialog that builds a script to regroup a map by a chosen attribute variable, optionally limited
' by a filter expression, and writes the result to a chosen output layer. The load handler fills
' the variable list from the factory's attribute table, and the browse and assistant buttons fill
' the output and filter boxes. IsValide gates both actions. GetSyntaxe fills the placeholders of a
' template embedded in the assembly. The result is either raised through VisualiserPGM for
' preview, or raised through Compile with the map saved before and reloaded after.
Imports Selrazo.Windows.Forms
Imports Selrazo.Windows.Forms.Librairies
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches
Imports Selrazo.Config
Imports Selrazo.Carte.PGM
Imports System.IO
Imports Selrazo.Config.Déclarations

Namespace Formes.Duplication

Public Class GroupeVariable
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event AffichePGM(ByVal Code As String)
    Public Event VisualiserPGM(ByVal Code As Object)
    ''' <summary>
    ''' Factory supplied by the constructor; the handlers read its table, map and map control, so it
    ''' must not be Nothing when the form loads.
    ''' </summary>
    Private IA As Selrazo.Carte.Couches.MyCoucheFactory


    Public Sub New(ByVal IA As Selrazo.Carte.Couches.MyCoucheFactory)
        MyBase.New()
        InitializeComponent()
        Me.IA = IA


    End Sub

    ''' <summary>
    ''' evenement de chargement du form
    ''' on traite le remplissage de la liste
    ''' des attributs
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MMTListeVariablesPolygones_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When the table or its variables are Nothing, the list keeps whatever items it already
        ' had and is not cleared.
        If Not (IA.TableSELRAZO Is Nothing) AndAlso Not IA.TableSELRAZO.VariablesAttributs Is Nothing Then
            Liste.Items.Clear()
            For i = 0 To IA.TableSELRAZO.VariablesAttributs.Count - 1
                Liste.Items.Add(IA.TableSELRAZO.VariablesAttributs.Item(i).Nom)
            Next
        End If
    End Sub

    Protected Sub onVisualiserPGM(ByVal Code As String)
        RaiseEvent VisualiserPGM(Code)
    End Sub

    Private Function GetSyntaxe() As String
        Dim assem As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim Code As String
        Dim reader As StreamReader

        ' The template is read whole into one string, and each ##...## marker in it is replaced
        ' below with literal text.
        Dim s As Stream = assem.GetManifestResourceStream("Selrazo.Carte.PGM.ProcExplodeMap.mat")
        reader = New StreamReader(s)
        ' Requires IA.TableSELRAZO to be set. Path.ChangeExtension keeps the base map's name and
        ' folder and swaps only the extension, e.g. C:\x\fond.abc becomes C:\x\fond.msh.
        Dim IAList As String = System.IO.Path.ChangeExtension(IA.TableSELRAZO.Fichier, "msh")
        Code = reader.ReadToEnd()
        reader.Close()
        ' Without a filter, ##SOURCE## gets the base map's .msh name. With one, ##IAFOND## gets
        ' that base name first, then IAList is switched to a new temp .msh, so ##IATEMP## and
        ' ##SOURCE## both name the temp file; moving the reassignment earlier would put the temp
        ' name into ##IAFOND## too.
        If Me.Filtre.Text = "" Then
            Code = Code.Replace("##ISFILTRE##", "0")
            Code = Code.replace("##IAFOND##", "")
            Code = Code.replace("##FILTRE##", "")
            Code = Code.replace("##IATEMP##", "")
        Else
            Code = Code.Replace("##ISFILTRE##", "1")
            Code = Code.replace("##IAFOND##", Get_Librairie_Dot_Nom_FromFileWithOutExtension(IAList))
            IAList = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "Regroupe", ".msh")
            Code = Code.replace("##IATEMP##", Get_Librairie_Dot_Nom_FromFileWithOutExtension(IAList))
            ' The filter text goes through SetEchappement before insertion rather than being
            ' inserted raw.
            Code = Code.replace("##FILTRE##", MyCodeFonctions.SetEchappement(Me.Filtre.Text))
        End If

        Code = Code.replace("##SOURCE##", Get_Librairie_Dot_Nom_FromFileWithOutExtension(IAList))
        ' The grouping variable and output name are inserted exactly as shown in their boxes,
        ' without escaping.
        Code = Code.replace("##GROUPBY##", Me.Liste.Text)
        Code = Code.replace("##SORTIE##", Me.FDest.Text)
        Return Code
    End Function

    Private Function IsValide() As Boolean
        ' The output file is checked before the grouping variable, so only the first missing field
        ' is reported.
        If Me.FDest.Text = "" Then
            MsgBox("Vous devez choisir un fichier de sortie", MsgBoxStyle.Information, "Regroupement")
            Return False
        End If
        If Me.Liste.Text = "" Then
            MsgBox("Vous devez choisir une variable de regroupement", MsgBoxStyle.Information, "Regroupement")
            Return False
        End If
        Return True
    End Function
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        If IsValide() Then
            Dim Carto As String = GetSyntaxe()
            ' Preview only: nothing is compiled and the dialog stays open.
            onVisualiserPGM(Carto)
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim Dlg As New Selrazo.Windows.Forms.Librairies.SaveFile
        Dlg.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        Dlg.IsValideNameCouche = True
        If Dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' An invalid path leaves FDest unchanged and only shows a warning.
            If MyFichier.IsValidePathMSHorSELRAZO(Dlg.FileName) Then
                Me.FDest.Text = Get_Librairie_Dot_Nom_FromFileWithOutExtension(Dlg.FileName)
            Else
                LANGMESSAGES.GetAvertissement("Carte.57")
            End If
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim Form As New Selrazo.Data.AssistPHRASE(IA.TableSELRAZO.VariablesAttributs)
        If Form.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Me.Filtre.Text = Form.GetSyntaxe
        End If
        ' The assistant is closed and disposed whether or not it returned OK.
        Form.Close()
        Form.Dispose()
    End Sub
    ''' <summary>
    ''' Génère et compile la syntaxe du code mat puis recharge la carte
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If IsValide() Then
            Dim CarWork As CartesControl = IA.CarteControl

            ' The current map is saved to a fresh temp file before compiling and reopened from
            ' that same file afterwards, then the drawing panel is invalidated so it repaints.
            Dim File As String = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "Regroupement", "mic")
            IA.Carte.SaveXML(File)
            Dim Code As String = GetSyntaxe()
            ' When checked, the generated code is also raised for display before it is compiled.
            If Me.IsGenere.Checked = True Then
                RaiseEvent AffichePGM(Code)
            End If

            RaiseEvent Compile(Code, False, False)
            CarWork.mCarte.SetOpenXML(File, False)
            CarWork.P.Invalidate()
            ' Setting DialogResult closes the dialog when it was shown modally.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
