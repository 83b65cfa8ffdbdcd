' Saves and loads a tool project as a binary file. Saving writes the bytes from
' MyOutils.ByteSerialization. Loading reads the whole file, rebuilds it through
' ByteDeSerialization and returns a clone. With an empty path, saving does nothing and loading
' returns Nothing.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Namespace Serialisation
    Public Class MyOuverture


        Friend Shared Sub SavePROJET(ByVal mC As Projet.Outils.MyOutils, ByVal Path As String)
            If Path <> "" Then
                Dim bf As New BinaryFormatter()
                ' FileMode.Create replaces any existing file at Path.
                Dim ms As New FileStream(Path, FileMode.Create)
                Dim tabByte() As Byte = mC.ByteSerialization()
                ms.Write(tabByte, 0, tabByte.Length)
                ms.Close()
            End If

        End Sub


        Friend Shared Function LoadPROJET(ByVal Path As String) As Outils.MyOutils
            If Path <> "" Then
                ' The file is opened before the Try, so a missing file raises its error to the
                ' caller rather than showing the message box.
                Dim ms As New FileStream(Path, FileMode.Open)
                Dim mC As New Outils.MyOutils()

                Try
                    Dim readr As BinaryReader = New BinaryReader(ms)
                    readr.BaseStream.Seek(0, SeekOrigin.Begin)
                    Dim b(CInt(readr.BaseStream.Length)) As Byte
                    b = readr.ReadBytes(CInt(readr.BaseStream.Length))
                    mC = mC.ByteDeSerialization(b)

                    ms.Close()
                Catch ex As Exception
                    ' Any read or rebuild failure shows a message and returns Nothing, so callers
                    ' must check for Nothing.
                    MsgBox("Le fichier " & Path & " n'est pas un projet Cynorel valide", MsgBoxStyle.Information, "Attention")
                    ms.Close()
                    Return Nothing
                End Try
                Return CType(mC.Clone(), Outils.MyOutils)
            Else
                Return Nothing
            End If

        End Function

    End Class

End Namespace
