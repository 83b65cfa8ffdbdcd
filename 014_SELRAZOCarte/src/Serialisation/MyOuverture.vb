' Saves and loads legend models and statistical report models as whole-file byte images, using
' each object's own byte serialization. Save methods overwrite the target file; load methods read
' the whole file, deserialize it and return a clone. On bad content the load shows a message box
' and returns Nothing, and an empty path gives Nothing without touching the disk.
Imports Selrazo.Carte.Legendes
Imports Selrazo.Carte.Couches.Rapports
Imports Selrazo.Config

Namespace Serialisation

    Public Class MyOuverture


        '-------------------------------------------------------------------
        ' Routines de serialisation/deserialisation  
        '-------------------------------------------------------------------

        Friend Shared Sub SaveLEGENDE(ByVal mL As MyLegends, ByVal Path As String)
            ' An empty path writes nothing; FileMode.Create otherwise replaces any existing file
            ' with the full serialized bytes.
            If Path <> "" Then
                Dim FS As New IO.FileStream(Path, IO.FileMode.Create)
                Dim output As Byte()
                output = mL.ByteSerialization
                FS.Write(output, 0, output.Length)
                FS.Close()
            End If
        End Sub

        ''' <summary>
        ''' Returns a clone of the deserialized legend, or Nothing for an empty path or for content
        ''' that fails to deserialize.
        ''' </summary>
        Friend Shared Function LoadLEGENDE(ByVal Path As String) As MyLegends
            If Path <> "" Then
                ' The stream is opened outside the Try, so a missing or locked file throws to the
                ' caller instead of showing the message box.
                Dim FS As New IO.FileStream(Path, IO.FileMode.Open, IO.FileAccess.Read)
                Dim mL As New MyLegends
                Try

                    Dim input() As Byte       ' Fichier d'entree directement dans le buffer RAM

                    Dim buffer As New IO.BinaryReader(FS)
                    buffer.BaseStream.Seek(0, IO.SeekOrigin.Begin)  ' Positionne le buffer au debut du fichier
                    ReDim input(CInt(buffer.BaseStream.Length))       ' Redimentionne le buffer a la taille du fichier
                    ' The whole file is read into memory at once; a file longer than Int32 fails
                    ' in CInt and is reported as an invalid model.
                    input = buffer.ReadBytes(CInt(buffer.BaseStream.Length))   ' Lecture totale du fichier dans le buffer

                    mL = mL.ByteDeSerialization(input)
                    FS.Close()
                Catch e As Exception
                    ' Failure is shown to the user and turned into Nothing, so callers must check
                    ' for Nothing rather than catch.
                    MsgBox("Le fichier " & Path & " n'est pas un modèle de légende valide", vbInformation, LANGMESSAGES.GetStringByNumber("Avertissement"))
                    FS.Close()
                    Return Nothing
                End Try
                Return CType(mL.Clone, MyLegends)
            End If
        End Function

        ''' <summary>
        ''' Same whole-file write as SaveLEGENDE, using the report's own serialization.
        ''' </summary>
        Friend Shared Sub SaveRAPPORT(ByVal mR As MyRapportStatistique, ByVal Path As String)
            If Path <> "" Then


                Dim FS As New IO.FileStream(Path, IO.FileMode.Create)
                Dim output As Byte()
                output = mR.ByteSerialization
                FS.Write(output, 0, output.Length)
                FS.Close()
            End If
        End Sub

        ''' <summary>
        ''' Mirrors LoadLEGENDE for statistical reports: a clone on success, Nothing on an empty
        ''' path or bad content, with the same open outside the Try.
        ''' </summary>
        Friend Shared Function LoadRAPPORT(ByVal Path As String) As MyRapportStatistique
            If Path <> "" Then
                Dim FS As New IO.FileStream(Path, IO.FileMode.Open, IO.FileAccess.Read)
                Dim mL As New MyRapportStatistique
                Try


                    Dim input() As Byte       ' Fichier d'entree directement dans le buffer RAM

                    Dim buffer As New IO.BinaryReader(FS)
                    buffer.BaseStream.Seek(0, IO.SeekOrigin.Begin)  ' Positionne le buffer au debut du fichier
                    ReDim input(CInt(buffer.BaseStream.Length))       ' Redimentionne le buffer a la taille du fichier
                    input = buffer.ReadBytes(CInt(buffer.BaseStream.Length))   ' Lecture totale du fichier dans le buffer

                    mL = mL.ByteDeSerialization(input)
                    FS.Close()
                Catch e As Exception
                    MsgBox("Le fichier " & Path & " n'est pas un modèle de rapport statistique valide", vbInformation, "Attention")
                    FS.Close()
                    Return Nothing
                End Try
                Return CType(mL.Clone, MyRapportStatistique)
            End If
        End Function


    End Class



End Namespace
