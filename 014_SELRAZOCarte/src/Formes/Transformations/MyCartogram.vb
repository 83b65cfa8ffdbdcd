' Shows a dialog that lets the user choose one numeric variable of the factory's table for a
' Dorling cartogram. On load, the combo is filled with the names of the table's numeric variables.
' OK checks the combo text against that same table again. It closes the form only when the text
' matches, so the caller gets DialogResult.OK only for a valid numeric variable.
Namespace Formes.Transformations
Public Class MyCartogram
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Public mCC As CartesControl
    ''' <summary>
    ''' Source of the variable list. Both loading and validation reach the table through
    ''' TableSELRAZO, so a Nothing factory or table leaves the combo empty and keeps OK from ever
    ''' closing the dialog.
    ''' </summary>
    Public mIA As Carte.Couches.MyCoucheFactory

    Sub New(CC As CartesControl, IA As Carte.Couches.MyCoucheFactory)
        InitializeComponent()  'Montage du formulaire
        Me.mCC = CC
        Me.mIA = IA
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' DialogResult is set only after validation succeeds. Setting it closes the modal form, so
        ' an invalid choice keeps the dialog open and shows a message instead.
        If Me.IsValide = True Then
            Me.DialogResult = DialogResult.OK
        Else
            MsgBox("Vérifiez les paramètres", MsgBoxStyle.Information, "Cartogramme de Dorling")
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' True only when the combo text exactly matches a numeric variable name of the table; false when there
    ''' is no factory or no table.
    ''' </summary>
    Private Function IsValide() As Boolean
        If Me.mIA IsNot Nothing Then
            Dim T As Selrazo.Data.MyTable = Me.mIA.TableSELRAZO
            If T IsNot Nothing Then
                Dim ArrayVar As Selrazo.Parseur.MyVariables = T.mVariables
                Dim i As Integer
                For i = 0 To ArrayVar.Count - 1
                    Dim V As Selrazo.Parseur.MyVariable = ArrayVar(i)
                    ' The numeric check is repeated here because the combo text can be typed
                    ' freely. A typed name that belongs to a non-numeric variable is refused.
                    If V.Nom = Me.ListVar.Text AndAlso Selrazo.Parseur.MyVariable.IsTypeNumeric((V.mType)) = True Then
                        Return True
                    End If
                Next
            End If
        End If
        Return False
    End Function

    Private Sub MyCartogram_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Me.mIA IsNot Nothing Then
            Dim T As Selrazo.Data.MyTable = Me.mIA.TableSELRAZO
            If T IsNot Nothing Then
                Dim ArrayVar As Selrazo.Parseur.MyVariables = T.mVariables
                ' Clearing first keeps the combo from listing a variable twice if the form loads
                ' again.
                Me.ListVar.Items.Clear()
                Dim i As Integer
                For i = 0 To ArrayVar.Count - 1
                    Dim V As Selrazo.Parseur.MyVariable = ArrayVar(i)
                    ' This is the same filter IsValide applies, so any name picked from the list
                    ' passes validation.
                    If Selrazo.Parseur.MyVariable.IsTypeNumeric((V.mType)) = True Then
                        Me.ListVar.Items.Add(V.Nom)
                    End If
                Next
            End If
        End If
    End Sub
End Class
End Namespace
