' Lets the user pick an Excel workbook path in the Base text box, typed or chosen through a file
' dialog. Every text change re-checks the path and raises OKForSuivant or NotOKForSuivant, so a
' host can enable its next step; Fichier returns the path only when the check passes.
Imports System.IO
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Windows.Forms
Public Class EXCELOuvre

#Region "New"

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()


        'Control transparent
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        BackColor = Color.Transparent
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

#End Region


#Region "Navigation"

    'Window ajouter Base
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Dim openfile As New Librairies.OpenFile
        With openfile
            .InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            .Filter = "Classeur Excel (*.xls;*.xlsx)|*.xls;*.xlsx"
            If .ShowDialog() = DialogResult.OK Then
                ' Setting Base.Text fires Base_TextChanged, so a chosen file raises the events; a
                ' cancelled dialog changes nothing.
                Base.Text = .FileName
            End If
        End With

    End Sub
    Private Sub Base_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Base.TextChanged

        If IsFichierExcel() Then
            RaiseEvent OKForSuivant()
        Else
            RaiseEvent NotOKForSuivant()
        End If


    End Sub
#End Region

#Region "Table"

    Public Property Fichier As String
        Get
            If IsFichierExcel() Then
                Return Base.Text
            End If
            Return ""
        End Get
        Set(ByVal value As String)
            ' Validation happens afterwards through Base_TextChanged.
            Base.Text = value
        End Set
    End Property

#End Region


#Region "Test EXCEL "

    Friend Function IsFichierExcel() As Boolean


        ' A missing file falls through with no Return, so the function yields False.
        If File.Exists(Base.Text) Then
            With New FileInfo(Base.Text)
                ' ToUpper makes the check case-insensitive, so "Book.Xlsx" passes.
                If .Extension.ToUpper = ".XLS" Or .Extension.ToUpper = ".XLSX" Then
                    Return True
                Else
                    Return False
                End If
            End With

        End If
    End Function


#End Region

#Region "Event"
    Public Event OKForSuivant()
    Public Event NotOKForSuivant()
#End Region

End Class
