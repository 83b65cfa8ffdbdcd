' A user control for writing one variable definition: it fills four combo boxes with function
' names from the shared function table, one box per function type, and shows the chosen function's
' name, parameters and definition. It inserts text at the caret of the command box, and GetSyntaxe
' wraps the name, an optional format and the expression in a Tab block. InitListes must run after
' the function table is filled, and mLib and mFile must be set before GetSyntaxe is called.
Imports Selrazo.Config
Public Class TabCreeVar : Inherits System.Windows.Forms.UserControl

    Sub New()
        MyBase.New()
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        ' Setting Color.Transparent as BackColor throws unless this style is enabled first, so the
        ' order of these two lines matters.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent
        'Insérez le code d'initialisation après l'appel à InitializeComponent
    End Sub

    ''' <summary>
    ''' Joined as "mLib.mFile" in the first two lines that GetSyntaxe writes.
    ''' </summary>
    Public mFile, mLib As String
    Private mNom As String
    Event GetVar()

    Public Sub InitListes()
        Dim Entry As DictionaryEntry
        Dim I As MyTabFonc
        ' One pass per function type; each box gets its names in the table's enumeration order.
        For Each Entry In Selrazo.Config.Déclarations.TabFonctions
            I = CType(Entry.Value, MyTabFonc)
            If I.TypeDeLaFonction = MyTabFonc.TypeDeFonction.NUMERIQUE Then
                FNum.Items.Add(I.NomDeLaFonctionUpper)
            End If
        Next
        For Each Entry In Selrazo.Config.Déclarations.TabFonctions
            I = CType(Entry.Value, MyTabFonc)
            If I.TypeDeLaFonction = MyTabFonc.TypeDeFonction.DateHeure Then
                FDat.Items.Add(I.NomDeLaFonctionUpper)
            End If
        Next
        For Each Entry In Selrazo.Config.Déclarations.TabFonctions
            I = CType(Entry.Value, MyTabFonc)
            If I.TypeDeLaFonction = MyTabFonc.TypeDeFonction.ChaineDeCaracteres Then
                FStr.Items.Add(I.NomDeLaFonctionUpper)
            End If
        Next
        For Each Entry In Selrazo.Config.Déclarations.TabFonctions
            I = CType(Entry.Value, MyTabFonc)
            If I.TypeDeLaFonction = MyTabFonc.TypeDeFonction.STATISTIQUE Then
                FStat.Items.Add(I.NomDeLaFonctionUpper)
            End If
        Next
        If FNum.Items.Count > 0 Then
            FNum.Text = CStr(FNum.Items.Item(0))
        End If
        If FDat.Items.Count > 0 Then
            FDat.Text = CStr(FDat.Items.Item(0))
        End If
        If FStr.Items.Count > 0 Then
            FStr.Text = CStr(FStr.Items.Item(0))
        End If
        If FStat.Items.Count > 0 Then
            FStat.Text = CStr(FStat.Items.Item(0))
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' For example, FSel "ABS" and FParm "x" insert "ABS(x)".
        Insert(FSel.Text & "(" & FParm.Text & ")")
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        RaiseEvent GetVar()
    End Sub
    Public Sub SetVar(ByVal V As String)
        Insert(V)
    End Sub
    Private Sub Insert(ByVal Texte As String)
        ' Assigning SelectedText replaces any selection, or inserts at the caret when nothing is
        ' selected.
        Me.TextCmd.SelectedText = Texte
    End Sub

    ''' <summary>
    ''' One handler serves all four boxes, and the sender tells which one changed.
    ''' </summary>
    Private Sub FNum_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FNum.SelectedIndexChanged, FDat.SelectedIndexChanged, FStr.SelectedIndexChanged, FStat.SelectedIndexChanged
        Dim cb As ComboBox = CType(sender, ComboBox)
        Try
            ' If the selected name is not a key of the table, the lookup throws here and the three
            ' fields keep their old values.
            Dim F As String = cb.SelectedItem + "(" + Selrazo.Config.Déclarations.TabFonctions.Item(CType(cb.SelectedItem, String)).ParametresDeLaFonction + ")"
            Me.FSel.Text = CStr(cb.SelectedItem)
            Me.FParm.Text = Selrazo.Config.Déclarations.TabFonctions.Item(CType(cb.SelectedItem, String)).ParametresDeLaFonction
            Me.FDef.Text = Selrazo.Config.Déclarations.TabFonctions.Item(CType(cb.SelectedItem, String)).DefinitionDeLaFonction
        Catch e1 As Exception
        End Try
    End Sub


    Public Function GetSyntaxe() As String
        ' With no name or no expression, the caller gets an empty string instead of a partial
        ' block.
        If Nom.Text = "" Or TextCmd.Text = "" Then
            Return String.Empty
        End If
        ' For example, mLib "L", mFile "F", Nom "X" and expression "A+1" with no format give "Tab
        ' L.F ;", "  Ouvre L.F ;", "  X = A+1 ;" and "Fintab ;", each ending in CRLF.
        Dim S As String = "Tab " + Me.mLib + "." + Me.mFile + " ;" & vbCrLf
        S &= "  Ouvre " + Me.mLib + "." + Me.mFile + " ;" & vbCrLf
        If Forma.Text <> "" Then
            S &= "  Format " + Nom.Text + " = '" + Forma.Text + "' ;" & vbCrLf
        End If
        S &= "  " + Nom.Text + " = " + TextCmd.Text + " ;" & vbCrLf
        S &= "Fintab ;" & vbCrLf
        Return S
    End Function
End Class
