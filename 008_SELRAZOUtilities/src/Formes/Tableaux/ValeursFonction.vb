' A dialog for setting up an aggregation, built around the MyStatDesc1 control, which holds the
' file, the grouping variable and the calculation variables. Fichier passes straight through to
' that control. Reading Syntaxe reserves a free temporary output file, stores its path for
' FichierSortie, and asks the control for syntax that writes to it. So FichierSortie stays Nothing
' until Syntaxe has been read. The OK button closes with DialogResult.OK only when IsValid passes,
' and the cancel button closes with Cancel.
Namespace Formes.Tableaux
Public Class ValeursFonction
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

#Region "Constructeurs"
    Sub New(ByVal Path As String)

        ' Cet appel est nécessaire au concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        Me.Fichier = Path

    End Sub

    ''' <summary>
    ''' Also forwards IndexID to the control, after the file has been assigned.
    ''' </summary>
    Sub New(ByVal Path As String, ByVal IndexID As Integer)

        ' Cet appel est nécessaire au concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        Me.Fichier = Path
        Me.MyStatDesc1.SetIndexID(IndexID)

    End Sub
#End Region

#Region "Variables"
    ''' <summary>
    ''' Output path picked by the most recent read of Syntaxe.
    ''' </summary>
    Private mFileOut As String
#End Region


#Region "Propriétés"
    Public Property Fichier() As String
        Get
            Return Me.MyStatDesc1.Fichier
        End Get
        Set(ByVal Value As String)
            Me.MyStatDesc1.Fichier = Value
        End Set
    End Property

    Public ReadOnly Property FichierSortie() As String
        Get
            Return mFileOut
        End Get
    End Property

    Public ReadOnly Property Syntaxe() As String
        Get
            ' Every read picks a new file name, so read Syntaxe once and then FichierSortie.
            mFileOut = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "_STATRES", ".selrazo")
            Return MyStatDesc1.GetSyntaxe(mFileOut)
        End Get
    End Property

    Public ReadOnly Property VarID() As Selrazo.Parseur.MyVariable
        Get
            Return Me.MyStatDesc1.VarID
        End Get
    End Property

    Public ReadOnly Property VarValeur() As Selrazo.Parseur.MyVariables
        Get
            Dim res As New Selrazo.Parseur.MyVariables
            Dim i As Integer
            Dim var As Selrazo.Parseur.MyVariable

            For i = 0 To Me.MyStatDesc1.VariablesValeur.Count - 1
                var = CType(MyStatDesc1.VariablesValeur.Item(i).Clone, Selrazo.Parseur.MyVariable)
                ' A non-blank prefix, trimmed, is prepended to each name. For example, prefix " m_
                ' " and name Age give m_Age.
                If Me.MyStatDesc1.Prefix.Text.Trim <> "" Then
                    var.Nom = Me.MyStatDesc1.Prefix.Text.Trim & var.Nom
                End If
                res.Add(var)
            Next
            Return res
        End Get
    End Property

#End Region

#Region "Windows Form Designer generated code"

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Me.IsValid Then
            Me.DialogResult = DialogResult.OK
        Else
            MsgBox("Vous devez choisir une variable de regroupement et une (ou plusieurs) variable de calcul", MsgBoxStyle.Information, "Aggrégation")
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' The checks run in this order so that Count is never read on Nothing.
    ''' </summary>
    Private Function IsValid() As Boolean
        If Me.MyStatDesc1.VarID Is Nothing Then Return False
        If Me.MyStatDesc1.VariablesValeur Is Nothing Then Return False
        If Me.MyStatDesc1.VariablesValeur.Count = 0 Then Return False
        Return True
    End Function

#End Region

End Class
End Namespace
