Imports System.IO

''' <summary>
''' LZW compression of a whole stream (the ".lzw14" files of MyCompress.CompressLZW): codes 0 to 255 are
''' the bytes, the dictionary grows up to 2^14 codes, and each code is written as a 16-bit value.
''' </summary>
Public Class clsLZW

    Public brInput As BinaryReader
    Public bwOutput As BinaryWriter
    Private Const NbCodes As Integer = 16384

    Public Sub compress()
        Dim Dico As New Dictionary(Of Integer, Integer)
        Dim Suivant As Integer = 256
        Dim Code As Integer = -1
        For Each Octet As Byte In brInput.ReadBytes(CInt(brInput.BaseStream.Length - brInput.BaseStream.Position))
            Dim Cle As Integer = (Code << 8) Or Octet
            If Code = -1 Then
                Code = Octet
            ElseIf Dico.ContainsKey(Cle) Then
                Code = Dico(Cle)
            Else
                bwOutput.Write(CUShort(Code))
                If Suivant < NbCodes Then
                    Dico(Cle) = Suivant
                    Suivant += 1
                End If
                Code = Octet
            End If
        Next
        If Code <> -1 Then bwOutput.Write(CUShort(Code))
    End Sub

    Public Sub expand()
        Dim Prefixe(NbCodes - 1) As Integer
        Dim Premier(NbCodes - 1) As Byte
        Dim Dernier(NbCodes - 1) As Byte
        For i As Integer = 0 To 255
            Prefixe(i) = -1
            Premier(i) = CByte(i)
            Dernier(i) = CByte(i)
        Next
        Dim Suivant As Integer = 256
        Dim Precedent As Integer = -1
        While brInput.BaseStream.Position < brInput.BaseStream.Length
            Dim Code As Integer = brInput.ReadUInt16()
            If Precedent <> -1 AndAlso Suivant < NbCodes Then
                ' The new entry is the previous string plus the first byte of this one, which is
                ' the previous string's own first byte when this code is the entry being made.
                Prefixe(Suivant) = Precedent
                Premier(Suivant) = Premier(Precedent)
                Dernier(Suivant) = If(Code < Suivant, Premier(Code), Premier(Precedent))
                Suivant += 1
            End If
            Dim Pile As New Stack(Of Byte)
            Dim c As Integer = Code
            While c <> -1
                Pile.Push(Dernier(c))
                c = Prefixe(c)
            End While
            bwOutput.Write(Pile.ToArray())
            Precedent = Code
        End While
    End Sub

End Class
