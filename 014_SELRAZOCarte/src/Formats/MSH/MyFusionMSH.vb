Imports Selrazo.Utilities
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Config

Namespace Formats.MSH

Public Class MyFusionMSH

    'On a 2 Msh à fusionner

    Dim S1 As String
    Dim S2 As String

    Dim Dest As String

    Public Event Infolog(ByVal Info As String)
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)

    Public Sub Lance(ByVal Fic1 As String, ByVal Fic2 As String, ByVal FDest As String)
        ' If either source file is missing, nothing is merged and no message is raised.
        If IO.File.Exists(Fic1) And IO.File.Exists(Fic2) Then
            S1 = Fic1
            S2 = Fic2
            Dest = FDest
            ' Dest is kept without its extension because GenereSELRAZO appends ".msh";
            ' "C:\out\map.MSH" becomes "C:\out\map" and is later read back as "C:\out\map.msh".
            If Dest.ToUpper.EndsWith(".MSH") Then
                Dest = Dest.Substring(0, Dest.LastIndexOf("."))
            End If
            LanceFusion()
        End If
    End Sub
    Public Sub LanceFusion()

        Dim O1 = GetMSH(S1)
        Dim O2 = GetMSH(S2)

        ' GetMSH has already shown the warning, so a failed load just stops here.
        If O1 Is Nothing Or O2 Is Nothing Then Exit Sub

        Dim T = MyRectangleF.Union(O1.Cs.OrigineBounds, O2.Cs.OrigineBounds)

        ' Forced: a zone of the second file whose identifier the first holds is added under a free one, so the zones
        ' stay in step with the two tables stacked below.
        O1.Cs.Add(O2.Cs.CloneSansSpatialIndex, True, True)
        ' Bounds are recomputed after the append so the saved mesh covers both sources.
        O1.Cs.SetOrigineBounds()

        Dim M As New MyMIGtoMSH
        AddHandler M.Infolog, AddressOf onInfolog

        ' A failed save returns before the script is built, so no script names a file that was not
        ' written.
        Try
            M.SaveSansSELRAZO(Dest, O1.Cs, True)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)
            Exit Sub
        End Try

        GenereSELRAZO()


    End Sub

    ''' <summary>
    ''' Returns Nothing on any load failure, after showing the exception message.
    ''' </summary>
    Private Function GetMSH(ByVal Fic As String) As MyMSH

        Dim M As New MyMSH
        Try
            M.Lance(Fic, "", False)
            ' The zones belong to the map read, as a map opened from the menus (their clones need it).
            M.Cs.SetParentCarte()
            M.Cs.SetOrigineBounds()
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)
            Return Nothing
        End Try
        Return M

    End Function
    Private Sub GenereSELRAZO()

        Dim S As String

        Dim Fi1 = New IO.FileInfo(S1)
        Dim Fi2 = New IO.FileInfo(S2)
        Dim Fi3 = New IO.FileInfo(Dest & ".msh")

        '_TEMP1
        S &= "Proc LIB ;" & vbCrLf
        S &= "  Nom _TEMP1 ;" & vbCrLf
        S &= "  Chem " & Fi1.DirectoryName & " ;" & vbCrLf
        S &= "Finproc ;" & vbCrLf
        S &= vbCrLf

        '_TEMP2
        S &= "Proc LIB ;" & vbCrLf
        S &= "  Nom _TEMP2 ;" & vbCrLf
        S &= "  Chem " & Fi2.DirectoryName & " ;" & vbCrLf
        S &= "Finproc ;" & vbCrLf
        S &= vbCrLf

        '_TEMP3
        S &= "Proc LIB ;" & vbCrLf
        S &= "  Nom _TEMP3 ;" & vbCrLf
        S &= "  Chem " & Fi3.DirectoryName & " ;" & vbCrLf
        S &= "Finproc ;" & vbCrLf
        S &= vbCrLf

        'ajout du Tab pour le fichier résulat
        S &= "Tab _TEMP3." & Fi3.Name.Substring(0, Fi3.Name.LastIndexOf(".")) & " ;" & vbCrLf

        S &= "  Ouvre _TEMP1." &
                Fi1.Name.Substring(0, Fi1.Name.LastIndexOf(".")) &
                " _TEMP2." &
                Fi2.Name.Substring(0, Fi2.Name.LastIndexOf(".")) & " ;" & vbCrLf
        S &= "Fintab ;" & vbCrLf
        S &= vbCrLf

        ' The temporary libraries are removed only after the table that uses them.
        S &= "Proc LIB ;" & vbCrLf
        S &= "  Nom _TEMP1 ;" & vbCrLf
        S &= "  Efface ;" & vbCrLf
        S &= "Finproc ;" & vbCrLf
        S &= vbCrLf

        S &= "Proc LIB ;" & vbCrLf
        S &= "  Nom _TEMP2 ;" & vbCrLf
        S &= "  Efface ;" & vbCrLf
        S &= "Finproc ;" & vbCrLf
        S &= vbCrLf

        S &= "Proc LIB ;" & vbCrLf
        S &= "  Nom _TEMP3 ;" & vbCrLf
        S &= "  Efface ;" & vbCrLf
        S &= "Finproc ;" & vbCrLf
        S &= vbCrLf


        onCompile(S, True, True)

    End Sub

    Public Sub onInfolog(ByVal Info As String)
        RaiseEvent Infolog(Info)
    End Sub
    Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        RaiseEvent Compile(Code, Silent, Forced)
    End Sub

End Class

End Namespace
