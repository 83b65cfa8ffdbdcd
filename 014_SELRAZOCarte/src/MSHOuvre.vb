' A user control where the user picks a file, by typing it or through a library file dialog, and
' learns whether it is an existing .MSH file. Every change to the text re-checks the file and
' raises OKForSuivant or NotOKForSuivant. Fichier and GetSyntaxe check again before use, and
' GetSyntaxe builds a script that loads the file as a map background.
Imports System.IO
Public Class MSHOuvre
    Inherits System.Windows.Forms.UserControl

    Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez le code d'initialisation après l'appel InitializeComponent
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        BackColor = Color.Transparent
    End Sub

#Region "Evènements"
    Public Event OKForSuivant()
    Public Event NotOKForSuivant()
#End Region

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim OpenFile As New Selrazo.Windows.Forms.Librairies.OpenFile

        OpenFile.InitialLibrairie = "SOURCES"
        OpenFile.Filter = Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.2")
        OpenFile.ShowDialog()
        ' A cancelled dialog leaves FileName empty, so the text is kept. A new name fires
        ' Base_TextChanged.
        If OpenFile.FileName <> "" Then Base.Text = OpenFile.FileName
    End Sub

    Private Sub Base_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Base.TextChanged
        If IsFichierMSH() Then RaiseEvent OKForSuivant() Else RaiseEvent NotOKForSuivant()
    End Sub

#Region "Propriétés"
    Friend ReadOnly Property Fichier() As String
        Get
            ' When the check fails, no value is returned, so the result is Nothing.
            If IsFichierMSH() Then Return Base.Text
        End Get
    End Property
#End Region

#Region "Méthodes"
    Friend Function IsFichierMSH() As Boolean
        Dim f As FileInfo
        If File.Exists(Base.Text) Then
            f = New IO.FileInfo(Base.Text)
            ' The extension is upper-cased first, so "carte.msh" passes too. A missing file or any
            ' other extension returns the default False.
            If f.Extension.ToUpper = ".MSH" Then Return True
        End If
    End Function

    Friend Function GetSyntaxe() As String
        ' The result stays empty when the file is not valid.
        GetSyntaxe = ""
        If IsFichierMSH() Then
            Dim s As String = ""
            Dim mfi As New FileInfo(Fichier)
            Dim b As Boolean = False
            Dim mLibName As String

            ' A registered folder is referred to by its library name. Any other folder gets a
            ' temporary _TEMP1 library, declared before CARTE and deleted after it. For example,
            ' an unregistered "C:\x\carte.msh" gives "_TEMP1.carte.msh".
            If Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(mfi.Directory.FullName) Then
                mLibName = Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(mfi.Directory.FullName)
            Else
                b = True
                mLibName = "_TEMP1"
                s = "Proc LIB ;" & vbNewLine
                s &= "  Chem " & mfi.Directory.FullName & " ;" & vbNewLine
                s &= "  Nom _TEMP1 ;" & vbNewLine
                s &= "Finproc ;" & vbNewLine & vbNewLine
            End If

            s &= "Proc CARTE ;" & vbNewLine
            s &= "  FondDeCarte Fichier = " & mLibName & "." & mfi.Name & " ;" & vbNewLine
            s &= "Finproc ;" & vbNewLine & vbNewLine

            If b Then
                s &= "Proc LIB ;" & vbNewLine
                s &= "  Nom _TEMP1 ;" & vbNewLine
                s &= "  Efface ;" & vbNewLine
                s &= "Finproc ;" & vbNewLine & vbNewLine
            End If
            Return s
        End If
    End Function
#End Region


End Class
