' Collects the distinct values of one variable of a table, sorted, together with a count of its
' missing cells. The constructor looks up the variable's column and fills the lists only when both
' the table and the variable exist, so otherwise every list stays empty. Numeric variables gather
' doubles and other variables gather strings. TableauDonnees then holds the sorted values as text,
' followed by a marker when any cell was missing.
Imports Selrazo.Parseur

Public Class MyDistinctValues

    Private mTa As MyTable
    ''' <summary>
    ''' Stays -1 when the variable is not found, and RempliTableau is then never called.
    ''' </summary>
    Private mVarIndex As Integer = -1
    Private mVar As MyVariable
    Public TableauDonneesDBL As New ArrayList
    Public TableauDonneesSTR As New ArrayList
    Public TableauDonnees As New ArrayList
    Public HasMissing As Boolean = False
    Public NMissing As Integer = 0

    Sub New(ByVal Ta As MyTable, ByVal V As MyVariable)
        mTa = Ta
        mVar = V
        If mTa IsNot Nothing AndAlso mVar IsNot Nothing AndAlso mTa.VariablesAttributs.VariableExiste(mVar.Nom) Then
            mVarIndex = mTa.VariablesAttributs.IndiceVariable(mVar.Nom)
            RempliTableau()
        End If
    End Sub


    Public ReadOnly Property NValues As Integer
        Get
            Return Me.TableauDonnees.Count
        End Get
    End Property

    Private Sub Clear()
        TableauDonneesDBL.Clear()
        TableauDonneesSTR.Clear()
        TableauDonnees.Clear()
    End Sub

    Private Sub RempliTableau()

        Dim Ligne() As String
        Dim valeur As String
        Dim valeurnum As Double
        Clear()
        mTa.CloseTable()
        ' Rows are numbered from 1 to N, and each row is read as text and split into cells.
        For i As Integer = 1 To mTa.N
            Ligne = mTa.RecupLigneTexte(i)
            valeur = Ligne(mVarIndex)
            If MyVariable.IsTypeNumeric(mVar.mType) Then
                ' For a numeric variable, any cell that fails IsNumeric counts as missing, empty
                ' cells included.
                If IsNumeric(Ligne(mVarIndex)) Then
                    valeurnum = CDbl(Ligne(mVarIndex))
                    ' ArrayList.Contains compares boxed doubles by value, so "2" and "2.0" both
                    ' parse to 2.0 and are stored once.
                    If Not TableauDonneesDBL.Contains(valeurnum) Then
                        TableauDonneesDBL.Add(valeurnum)
                    End If
                Else
                    HasMissing = True
                    NMissing += 1
                End If
            Else
                If Ligne(mVarIndex) <> "" Then
                    If Not TableauDonneesSTR.Contains(valeur) Then
                        TableauDonneesSTR.Add(valeur)
                    End If
                Else
                    HasMissing = True
                    NMissing += 1
                End If
            End If
        Next
        If MyVariable.IsTypeNumeric(mVar.mType) Then
            ' Sorting the doubles before turning them into text keeps numeric order: 9 comes
            ' before 10, whereas a string sort would put "10" first.
            TableauDonneesDBL.Sort()
            For i As Integer = 0 To TableauDonneesDBL.Count - 1
                TableauDonnees.Add(CStr(TableauDonneesDBL(i)))
            Next
        Else
            TableauDonneesSTR.Sort()
            For i As Integer = 0 To TableauDonneesSTR.Count - 1
                TableauDonnees.Add(TableauDonneesSTR(i))
            Next
        End If
        ' The missing marker is added after the sorted values: "," for numeric variables, an empty
        ' string otherwise.
        If HasMissing Then
            If MyVariable.IsTypeNumeric(mVar.mType) Then
                TableauDonnees.Add(",")
            Else
                TableauDonnees.Add("")
            End If
        End If

    End Sub
End Class
