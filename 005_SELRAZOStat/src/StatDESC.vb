''' <summary>
''' Lets a user build a statistics request from two lists, class names in LCla and variable names in
''' LVar, and turns it into script text. Its buttons raise GetCla or GetVar so the host can supply
''' names through SetCla or SetVar. Other buttons remove the selected entries. GetSyntaxe then reads
''' both lists, the mFile and mLib fields, the function checkboxes, the quantile box and the
''' output-table box. From these it writes a STAT procedure followed by an AFFICHE procedure that
''' reads the same output table.
''' </summary>
Public Class StatDESC
    Inherits System.Windows.Forms.UserControl

    'Nom du fichier
    Public mFile As String
    'Nom de la librairie
    Public mLib As String

#Region "Evènement"
    Public Event GetCla()
    Public Event GetVar()
#End Region

#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()

        'Requise par le Concepteur Windows Forms
        InitializeComponent()

        'Ajouter une initialisation quelconque après l'appel InitializeComponent()
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        'Set the background color to a transparent color.
        Me.BackColor = System.Drawing.Color.Transparent

    End Sub
#End Region

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        RaiseEvent GetCla()
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        RaiseEvent GetVar()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim i As Int16
        ' The loop runs from the last index down, so RemoveAt only shifts items that have already
        ' been visited and none are skipped.
        For i = LCla.Items.Count - 1 To 0 Step -1
            If LCla.Items.Item(i).Selected Then
                LCla.Items.RemoveAt(i)
            End If
        Next i
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim i As Int16
        For i = LVar.Items.Count - 1 To 0 Step -1
            If LVar.Items.Item(i).Selected Then
                LVar.Items.RemoveAt(i)
            End If
        Next i
    End Sub

    Public Sub SetVar(ByVal V() As String)
        Dim i As Int16
        For i = 0 To V.Length - 1
            ' A name is added only if it is in neither list, so a name can never be both a
            ' variable and a class. A repeat inside V is also dropped, because its first copy is
            ' already in LVar by then.
            If Me.IsNewVar(V(i)) And Me.IsNewCla(V(i)) Then
                LVar.Items.Add(V(i))
            End If
        Next i
    End Sub

    Public Sub SetCla(ByVal V() As String)
        Dim i As Int16
        For i = 0 To V.Length - 1
            If Me.IsNewVar(V(i)) And Me.IsNewCla(V(i)) Then
                LCla.Items.Add(V(i))
            End If
        Next i
    End Sub

    Private Function IsNewVar(ByVal V As String) As Boolean
        Dim item As System.Windows.Forms.ListViewItem
        For Each item In Me.LVar.Items
            ' If the names are equal, exit.
            If item.Text.ToUpper = V.ToUpper Then
                Return False
            End If
        Next item
        Return True
    End Function

    Private Function IsNewCla(ByVal V As String) As Boolean
        Dim item As System.Windows.Forms.ListViewItem
        For Each item In Me.LCla.Items
            ' If the names are equal, exit.
            If item.Text.ToUpper = V.ToUpper Then
                Return False
            End If
        Next item
        Return True
    End Function

    Public Function GetSyntaxe() As String
        ' With both lists empty no script is produced and callers get an empty string.
        If LVar.Items.Count + LCla.Items.Count = 0 Then Return ""
        Dim tmp As String = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
        Classification.AddCode(tmp, "Proc STAT ;")
        Classification.AddCode(tmp, "  Table " & mLib & "." & mFile & " ;")
        If LCla.Items.Count > 0 Then
            tmp &= "  Class "
            Dim j As Int16
            For j = 0 To LCla.Items.Count - 1
                tmp = tmp & LCla.Items(j).Text & " "
            Next j
            tmp = tmp & ";" & vbCrLf
        End If
        ' The Var line is written even when LVar is empty, giving "  Var ;".
        tmp &= "  Var "
        Dim i As Int16
        For i = 0 To LVar.Items.Count - 1
            tmp = tmp & LVar.Items(i).Text & " "
        Next i
        tmp = tmp & ";" & vbCrLf
        Dim fn As String = ""
        ' Keywords are emitted in this fixed order whatever order the boxes were ticked in; ET
        ' maps to STD and V maps to VAR.
        If N.Checked Then fn &= "N "
        If SUM.Checked Then fn &= "SUM "
        If MEAN.Checked Then fn &= "MEAN "
        If MIN.Checked Then fn &= "MIN "
        If MAX.Checked Then fn &= "MAX "
        If ET.Checked Then fn &= "STD "
        If V.Checked Then fn &= "VAR "
        If SKEW.Checked Then fn &= "SKEWNESS "
        If KURT.Checked Then fn &= "KURTOSIS "
        If fn <> "" Then tmp &= "  Fonctions " & fn & ";" & vbCrLf
        If Q.Checked And LQ.Text <> "" Then
            ' An LQ value of "25,50" becomes "  Quantile 25 50 ;". The pieces are not trimmed or
            ' checked.
            Dim T() As String = LQ.Text.Split(","c)
            tmp &= "  Quantile "
            For i = 0 To T.Length - 1
                tmp = tmp & T(i) & " "
            Next i
            tmp = tmp & ";" & vbCrLf
        End If
        If TOut.Text <> "" Then
            Classification.AddCode(tmp, "  TabOut " & Me.TOut.Text & ";")
        Else
            ' Without a TOut name, results go to temp._STATRES, which is the same table AFFICHE
            ' reads below.
            Classification.AddCode(tmp, "  TabOut temp._STATRES;")
        End If
        Classification.AddCode(tmp, "FinProc ;")
        Classification.AddCode(tmp, vbCrLf & "Proc AFFICHE ;")
        If TOut.Text <> "" Then
            Classification.AddCode(tmp, "  Table " & Me.TOut.Text & ";")
        Else
            Classification.AddCode(tmp, "  Table temp._STATRES;")
        End If
        Classification.AddCode(tmp, "FinProc ;")
        Return tmp
    End Function
End Class
