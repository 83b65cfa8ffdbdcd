' A user control that shows descriptive statistics for one column of a table, draws a probability
' density chart, and builds a script from an embedded template. Clicking Button3 raises GetIndi,
' and SetIndi fills the statistic boxes for the column it is given. Each change to the law, its
' two parameters or a curve border goes through RedrawDensite, which writes the settings into ECH,
' asks it for a bitmap and caches it in mBmp for Pic1's Paint handler. GetSyntaxe fills the
' template's placeholders from the control's current settings and ECH's border names.
Imports System.Math
Imports Selrazo.Config.Fonctions
Imports Selrazo.Data
Imports Selrazo.Parseur.Fonctions.FonctionsDivers
Imports Selrazo.Utilities.Dessin

Public Class StatECH
    ''' <summary>
    ''' GetSyntaxe joins mLib and mFile as mLib &amp; "." &amp; mFile to name the table inserted for
    ''' ##TABLE##.
    ''' </summary>
    Public mFile As String

    Public mLib As String

    ''' <summary>
    ''' Holds the chart settings and border styles; RedrawDensite writes into it and gets the
    ''' density bitmap from it.
    ''' </summary>
    Public ECH As New ClasseECH

    Public Event GetIndi()

    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        BackColor = Color.Transparent
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        With Densite
            .Items.Clear()
            Dim N As String
            ' Lists the NomLoiProba names in enum order, then selects the first, so
            ' RedrawDensite's parse starts with a valid law name.
            For Each N In System.Enum.GetNames(GetType(NomLoiProba))
                .Items.Add(N)
            Next N
            .Text = Densite.Items(0)
        End With

    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        RaiseEvent GetIndi()
    End Sub

    Public Sub SetIndi(ByVal Ta As MyTable, ByVal V As String)
        'Pour l'instant on traite un seul fichier
        Ind.Text = V
        ' The statistics cover only the column whose name is V.
        Dim N As Integer = Ta.VariablesAttributs.IndiceVariable(V)
        Dim Stats As New MyStat
        Stats.AddValue(Ta, N)
        Min.Text = Round(Stats.Min, 4).ToString
        Max.Text = Round(Stats.Max, 4).ToString
        ' CDec gives Round its Decimal overload, so N is shown with at most four decimals like the
        ' other values.
        Me.N.Text = Round(CDec(Stats.N), 4).ToString
        Var.Text = Round(Stats.Variance, 4).ToString
        Et.Text = Round(Stats.Std, 4).ToString
        Moy.Text = Round(Stats.Moyenne, 4).ToString
    End Sub

    ''' <summary>
    ''' One handler serves both parameter boxes, so every keystroke in either box redraws the chart.
    ''' </summary>
    Private Sub ParamLoi1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ParamLoi2.TextChanged, ParamLoi1.TextChanged
        RedrawDensite()
    End Sub

    Private Sub Densite_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Densite.SelectedIndexChanged
        RedrawDensite()
    End Sub

    Private Sub IsLoi_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles IsLoi.CheckedChanged
        RedrawDensite()
    End Sub

    Private Sub Button8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button8.Click
        ' The border is edited on a clone, and ECH takes the clone only when SetBordureSimple
        ' returns True and the result is named, so a cancelled or unnamed edit keeps the current
        ' border. Button1 does the same for BordCourbe1, and Button2 and Button4 do it for
        ' BordCourbe2.
        With CType(ECH.BordCourbe1.Bord.Clone, MyBord)
            If .SetBordureSimple Then
                If .IsNamed Then
                    ECH.BordCourbe1 = .Clone
                    RedrawDensite()
                End If
            End If
        End With

    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        With CType(ECH.BordCourbe1.Bord.Clone, MyBord)
            If .SetBordureSimple Then
                If .IsNamed Then
                    ECH.BordCourbe1 = .Clone
                    RedrawDensite()
                End If
            End If
        End With

    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        With CType(ECH.BordCourbe2.Bord.Clone, MyBord)
            If .SetBordureSimple Then
                If .IsNamed Then
                    ECH.BordCourbe2 = .Clone
                    RedrawDensite()
                End If
            End If
        End With

    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
        With CType(ECH.BordCourbe2.Bord.Clone, MyBord)
            If .SetBordureSimple Then
                If .IsNamed Then
                    ECH.BordCourbe2 = .Clone
                    RedrawDensite()
                End If
            End If
        End With
    End Sub

    Private Sub RedrawDensite()
        ' Both parameters are reset on each redraw, so an emptied or invalid box does not keep its
        ' old value.
        ECH.Param1 = 0
        ECH.Param2 = 0

        If IsLoi.Checked Then
            ' This value is overwritten below: mIsParam ends True only if ParamLoi1 is numeric and
            ' ParamLoi2 is empty or numeric. For example, "1.5" with an empty second box gives
            ' True with Param1 from "1,5".
            ECH.mIsParam = True

            Dim Loi As NomLoiProba = NomLoiProba.NORMALE
            Try
                ' The match ignores case. Text that names no law leaves NORMALE without raising an
                ' error.
                Loi = CInt([Enum].Parse(GetType(NomLoiProba), Densite.Text, True))
            Catch ex As Exception
            End Try
            ECH.mLoi = Loi
            ECH.mIsLoi = True
        Else
            ECH.mIsLoi = False

        End If
        If ParamLoi1.Text <> "" Then

            ' A dot is turned into a comma before the check and the assignment, so "2.5" is read
            ' as "2,5" under a culture that uses a comma for decimals.
            If IsNumeric(ParamLoi1.Text.Replace(".", ",")) Then
                ECH.Param1 = ParamLoi1.Text.Replace(".", ",")
                ECH.mIsParam = True
            Else
                ECH.mIsParam = False
            End If
        Else
            ECH.mIsParam = False
        End If
        If ParamLoi2.Text <> "" Then
            If IsNumeric(ParamLoi2.Text.Replace(".", ",")) Then
                ECH.Param2 = ParamLoi2.Text.Replace(".", ",")
            Else
                ECH.mIsParam = False
            End If
        End If
        ' The previous bitmap is disposed only after the new one is stored, and not when
        ' GraphDensite returns the same instance.
        Dim OldBmp As Bitmap = mBmp
        mBmp = ECH.GraphDensite(Pic1.Width, Pic1.Height, True)
        If OldBmp IsNot Nothing AndAlso OldBmp IsNot mBmp Then OldBmp.Dispose()

        ' Invalidate makes Pic1_Paint run and show the new bitmap.
        Pic1.Invalidate()

    End Sub

    Private Sub Pic1_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Pic1.Paint

        If mBmp IsNot Nothing Then
            ' The bitmap has the size Pic1 had at the last redraw, so resizing Pic1 does not
            ' redraw the chart.
            e.Graphics.DrawImage(mBmp, 0, 0)

        End If

    End Sub

    Private mBmp As Bitmap

    Public Function GetSyntaxe() As String

        Dim S As String = ""
        ' With no variable chosen, the function returns an empty string.
        If Ind.Text <> "" Then
            S = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
            S &= vbCrLf
            ' recuperation the code from Ressource

            Dim Calling As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()

            Dim getStrm As IO.Stream
            Dim srCode As IO.StreamReader
            ' If no resource has this name, the stream is Nothing and the StreamReader constructor
            ' throws.
            getStrm = Calling.GetManifestResourceStream("Selrazo.Stat.PGM.StatsEchantillon.mat")

            srCode = New IO.StreamReader(getStrm)
            S &= srCode.ReadToEnd

            srCode.Close()

            ' Each flag is "1" when its box is checked and "0" otherwise. B2 comes from Repart and
            ' B3 from IsBox.
            Dim H As String = "0"
            Dim B1 As String = "0"
            Dim B2 As String = "0"
            Dim B3 As String = "0"
            If Histo.Checked Then
                H = "1"

            End If
            If IsLoi.Checked Then
                B1 = "1"

            End If
            If IsBox.Checked Then
                B3 = "1"

            End If
            If Repart.Checked Then
                B2 = "1"

            End If
            S = S.Replace("##ISHISTO##", H)
            S = S.Replace("##ISLOI##", B1)
            S = S.Replace("##ISREPART##", B2)
            S = S.Replace("##ISBOX##", B3)
            S = S.Replace("##VARIABLE##", Ind.Text)
            S = S.Replace("##TABLE##", Get_Librairie_Dot_Nom_FromFileWithOutExtension(RenvoiFichier(mLib & "." & mFile, ".selrazo", False)))
            S = S.Replace("##NCLASSES##", nClasses.Text)
            ' The parameters are inserted as typed, without the dot-to-comma change that
            ' RedrawDensite makes.
            S = S.Replace("##P1##", ParamLoi1.Text)
            S = S.Replace("##P2##", ParamLoi2.Text)
            Dim N As String = ""
            ' ##NOYAU## becomes "Noyau" when Noyau is checked and is removed otherwise.
            If Noyau.Checked Then
                N = "Noyau"

            End If
            S = S.Replace("##NOYAU##", N)

            S = S.Replace("##NOMLOI##", Densite.Text)
            S = S.Replace("##BORD1##", ECH.BordCourbe1.Nom)

            S = S.Replace("##BORD2##", ECH.BordCourbe2.Nom)
            S = S.Replace("##BARRES##", ECH.BackBarres.Nom)

        End If
        Return S
    End Function

End Class
