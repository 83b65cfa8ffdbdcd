' Holds one index row whose values come from a MyVariables collection, and reads and writes that
' row and its file header in a binary layout. The constructor or SetBytes fills T, the list of raw
' values, from the variables; Item turns a raw value back into its typed form. WriteHeader and
' SetHeader write and read the per-variable descriptions. GetLongueurHeader and GetLongueurLigne
' compute the byte sizes of the header and of one row, using the same per-type widths. Clone gives
' the copy its own variable collection, but GetNewInstance shares it, so both instances then work
' on the same MyVariables object.
Imports Selrazo.Parseur.Formes
Imports Selrazo.Matrice
Imports Selrazo.Outils.Collection
Imports System.Text

Namespace Index

    Public Class MyVariableIndexValue
        Inherits Selrazo.Config.Index.MyIndexValueFactory

        ''' <summary>
        ''' Describes each column; index i in T matches index i here.
        ''' </summary>
        Private mVariables As MyVariables
#Region "Fonction Implémenté pour les clones"

        ''' <summary>
        ''' Encoding used for names, formats, labels and string values, read from the general
        ''' configuration when the instance is created.
        ''' </summary>
        Public EncodeOUT As Text.Encoding = System.Text.Encoding.GetEncoding(Selrazo.Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO)

        Public Sub New()
            MyBase.New()
        End Sub


        ''' <summary>
        ''' Row width in bytes, set at the end of SetHeader.
        ''' </summary>
        Private mLongueurLigne As Integer = 0

        ''' <summary>
        ''' Seeds T with each variable's current Valeur in collection order, so T has one slot per
        ''' variable before SetBytes assigns into it by index.
        ''' </summary>
        Sub New(ByVal Vs As MyVariables, ByVal Order As Selrazo.Config.Index.MyOrderValueArray)
            MyBase.New()

            Dim c As Integer

            mVariables = Vs
            For c = 0 To mVariables.Count - 1
                Me.T.Add(mVariables(c).Valeur)
            Next
            Me.TOrder = Order.Clone

        End Sub

        ''' <summary>
        ''' Converts the raw value at i using the variable's type, through MyVariable.GetValue; an
        ''' index at or past Count gives an empty string instead.
        ''' </summary>
        Public Overrides ReadOnly Property Item(ByVal i As Integer) As Object
            Get
                If i < Me.Count Then
                    Dim v As MyVariable = mVariables.Item(i)
                    Return MyVariable.GetValue(CStr(Me.T.Item(i)), v.mType)
                Else
                    Return ""
                End If
            End Get
        End Property

        Public Property Variables() As MyVariables
            Get
                Return Me.mVariables
            End Get
            Set(ByVal value As MyVariables)
                Me.mVariables = value
            End Set
        End Property

        Public Overrides Sub SetValues(ByVal RowID As Integer, ByVal T As ArrayList)
            Row = RowID
            ' T is cloned, so later additions or removals in the caller's list do not reach this
            ' row.
            Me.T = CType(T.Clone, ArrayList)
        End Sub

        Public Overrides Sub SetBytes(ByVal RowID As Integer, ByVal B() As Byte)
            Dim i As Integer

            Row = RowID
            ' The variables parse the raw row bytes. Their values are then copied into T, with
            ' type C strings trimmed; T must already hold Count items, since ArrayList.Item cannot
            ' assign past its end.
            mVariables.SetValues(B, EncodeOUT)
            Dim v As MyVariable

            For i = 0 To mVariables.Count - 1
                v = mVariables.Item(i)
                T.Item(i) = v.Valeur
                If v.mType = MyVariable.TypeDeVariable.C Then
                    T.Item(i) = CType(v.Valeur, String).Trim
                End If
            Next
        End Sub

        ''' <summary>
        ''' Writes the row in the form SetBytes reads back: each value of T as its variable's bytes.
        ''' </summary>
        Public Overrides Sub WriteBytes(ByVal FWrite As System.IO.BinaryWriter)
            ' Each value is converted with its own variable and type, so T and mVariables must
            ' have the same count and order.
            For i As Integer = 0 To mVariables.Count - 1
                FWrite.Write(MyVariable.GetBytes(CStr(T(i)), mVariables(i), mVariables(i).mType, EncodeOUT))
            Next
        End Sub

        Public Overrides Sub WriteHeader(ByVal FWrite As System.IO.BinaryWriter)

            Dim i As Integer, pos As Integer = 0
            Dim v As MyVariable, LongueurEncodeMax As Int16
            'entete du fichier
            'nb de champ(s)
            FWrite.Write(CShort(mVariables.Count))
            'adresse de debut de record

            For i = 0 To mVariables.Count - 1
                ' Writes each variable's Position as it stands on entry; SetHeader reads these
                ' back as one Int32 per variable.
                FWrite.Write(mVariables(i).Position)
            Next

            pos = 0

            For i = 0 To mVariables.Count - 1
                v = mVariables.Item(i)
                v.Position = pos

                ' Nine fixed bytes per variable: the byte counts of Nom, a constant 2, the byte
                ' counts of format and label, then a single byte 1. GetLongueurHeader counts these
                ' as Count * 9, and SetHeader reads them into l.
                FWrite.Write(CShort(EncodeOUT.GetByteCount(v.Nom)))
                FWrite.Write(CType(2, Int16))
                FWrite.Write(CShort(EncodeOUT.GetByteCount(v.mFormat)))
                FWrite.Write(CShort(EncodeOUT.GetByteCount(v.Label)))
                FWrite.Write(CByte(1))

                ' BinaryWriter.Write(String) puts a length prefix before the text, which is why
                ' GetLongueurHeader and SetHeader allow one byte before each string.
                FWrite.Write(v.Nom)
                LongueurEncodeMax = Selrazo.Config.MyEncoding.GetNbOctetEncoding(EncodeOUT)
                If v.mType = MyVariable.TypeDeVariable.C Then
                    ' A C variable with no declared length takes the length of its current value,
                    ' or 0 when it has none.
                    If v.Longueur = 0 Then
                        If v.Valeur <> Nothing Then
                            v.Longueur = v.Valeur.Length
                        Else
                            v.Longueur = 0
                        End If
                    End If
                    ' Past 127 bytes the value takes one more byte in the row. For example, 2
                    ' bytes per character times 100 characters is 200, so pos gains 1 here on top
                    ' of the 201 added below.
                    If LongueurEncodeMax * v.Longueur > 127 Then
                        pos += 1
                    End If
                Else
                    ' The other types get fixed widths, which overwrite whatever Longueur held
                    ' before.
                    Select Case v.mType
                        Case MyVariable.TypeDeVariable.Decimal
                            v.Longueur = 16
                        Case MyVariable.TypeDeVariable.DateTime, MyVariable.TypeDeVariable.SmallDateTime, MyVariable.TypeDeVariable.Double, MyVariable.TypeDeVariable.Numeric, MyVariable.TypeDeVariable.Time
                            v.Longueur = 8
                        Case MyVariable.TypeDeVariable.Single
                            v.Longueur = 4
                        Case MyVariable.TypeDeVariable.Boolean
                            v.Longueur = 1
                        Case MyVariable.TypeDeVariable.Int16
                            v.Longueur = 2
                        Case MyVariable.TypeDeVariable.UInt16
                            v.Longueur = 4
                        Case MyVariable.TypeDeVariable.Int32
                            v.Longueur = 4
                        Case MyVariable.TypeDeVariable.UInt32
                            v.Longueur = 8
                        Case MyVariable.TypeDeVariable.Int64
                            v.Longueur = 8
                        Case MyVariable.TypeDeVariable.UInt64
                            v.Longueur = 8
                        Case MyVariable.TypeDeVariable.Byte
                            v.Longueur = 1
                        Case MyVariable.TypeDeVariable.SByte
                            v.Longueur = 2
                    End Select
                End If
                ' Advances pos by the slot width: C takes its encoded length plus 1, Boolean takes
                ' exactly its Longueur, and every other type takes its width plus 1, so an Int32
                ' takes 5.
                If v.mType = MyVariable.TypeDeVariable.C Then
                    pos += LongueurEncodeMax * v.Longueur + 1
                ElseIf v.mType = MyVariable.TypeDeVariable.Boolean Then
                    pos += v.Longueur
                Else
                    pos += v.Longueur + 1
                End If
                ' Longueur is written right after Nom, in the order SetHeader reads it back.
                FWrite.Write(CShort(v.Longueur))
                FWrite.Write(v.mFormat)
                FWrite.Write(v.Label)
                FWrite.Write(CByte(v.mType))

            Next

        End Sub

        ''' <summary>
        ''' Header size is 2 for the count, 4 per position and 9 per fixed block, plus, per
        ''' variable, Nom, format and label each with a one-byte prefix, 2 for Longueur and 1 for
        ''' the type. For example, one variable named ID with an empty format and label, in a
        ''' one-byte encoding, gives 15+3+2+1+1+1 = 23. Each variable's Position is also set to the
        ''' offset where its string section starts.
        ''' </summary>
        Public Overrides Function GetLongueurHeader() As Integer
            Dim pos As Integer = 2 + mVariables.Count * 4 + mVariables.Count * 9
            Dim v As MyVariable
            For i As Integer = 0 To mVariables.Count - 1
                v = mVariables(i)
                v.Position = pos
                pos += EncodeOUT.GetByteCount(v.Nom) + 1
                pos += 2
                pos += EncodeOUT.GetByteCount(v.mFormat) + 1
                pos += EncodeOUT.GetByteCount(v.Label) + 1
                pos += 1
            Next
            Return pos
        End Function

        ''' <summary>
        ''' Uses the same per-type widths as WriteHeader and SetHeader, applied to the Longueur
        ''' values already on the variables; for C with one byte per character and Longueur 10, this
        ''' adds 11.
        ''' </summary>
        Public Overrides Function GetLongueurLigne() As Integer
            Dim pos As Integer = 0
            Dim v As MyVariable
            Dim LongueurEncodeMax As Int16
            Dim i As Int32

            For i = 0 To mVariables.Count - 1
                v = mVariables(i)

                If v.mType = MyVariable.TypeDeVariable.C Then
                    LongueurEncodeMax = Selrazo.Config.MyEncoding.GetNbOctetEncoding(EncodeOUT)
                    pos += LongueurEncodeMax * v.Longueur + 1
                    If LongueurEncodeMax * v.Longueur > 127 Then
                        pos += 1
                    End If
                ElseIf v.mType = MyVariable.TypeDeVariable.Boolean Then
                    pos += v.Longueur
                Else
                    pos += v.Longueur + 1
                End If
            Next

            Return pos
        End Function

        Public Overrides Sub SetHeader(ByVal B() As Byte)
            Dim pos As Integer = 0
            Dim c As Int16
            Dim mat As Integer()

            Dim cEncod As System.Text.Encoding

            cEncod = EncodeOUT


            ' The count comes first, then one Int32 per variable; the length of mat drives the
            ' loop below.
            c = BitConverter.ToInt16(B, pos)
            pos += 2

            ' Existing variables are discarded, and the collection is rebuilt from the header.
            mVariables.Clear()

            ReDim mat(c - 1)
            For i As Int16 = 0 To c - 1
                mat(i) = BitConverter.ToInt32(B, pos)
                pos += 4
            Next

            Dim p As Integer = 0
            For k As Integer = 0 To mat.Length - 1
                Dim l(4) As Int16
                ' Reads the four Int16 byte counts into l(0) to l(3), then the single marker byte
                ' into l(4).
                For j As Integer = 0 To l.Length - 2
                    l(j) = BitConverter.ToInt16(B, pos)
                    pos += 2
                Next
                l(4) = B(pos)
                pos += 1
                Dim V As New MyVariable
                ' Skips the one-byte length prefix that BinaryWriter put before Nom.
                pos += 1
                V.Nom = cEncod.GetString(B, pos, l(0))
                pos += l(0)
                V.Longueur = BitConverter.ToInt16(B, pos)
                pos += 2
                ' Skips the prefix of the format string; the +1 after the format text skips the
                ' label's prefix.
                pos += 1
                V.mFormat = cEncod.GetString(B, pos, l(2))
                pos += l(2) + 1
                V.Label = cEncod.GetString(B, pos, l(3))
                pos += l(3)

                V.mType = CType(B(pos), MyVariable.TypeDeVariable)
                pos += 1

                ' Position becomes the row offset, built with the same widths as GetLongueurLigne
                ' rather than taken from mat.
                V.Position = p

                mVariables.Add(V)

                Dim LongueurEncodeMax As Int16
                If V.mType = MyVariable.TypeDeVariable.C Then
                    LongueurEncodeMax = Selrazo.Config.MyEncoding.GetNbOctetEncoding(EncodeOUT)
                    p += LongueurEncodeMax * V.Longueur + 1
                    If LongueurEncodeMax * V.Longueur > 127 Then
                        p += 1
                    End If
                ElseIf V.mType = MyVariable.TypeDeVariable.Boolean Then
                    p += V.Longueur
                Else
                    p += V.Longueur + 1
                End If
            Next
            ' The running offset after the last variable is the row width.
            mLongueurLigne = p
        End Sub

        ''' <summary>
        ''' The copy gets its own variable collection through MyVariables.Clone and its own T list,
        ''' so changing one row's variables leaves the other's alone.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim o As New MyVariableIndexValue

            o.mVariables = CType(Me.mVariables.Clone, MyVariables)
            o.LongueurLigne = Me.LongueurLigne
            o.T = CType(Me.T.Clone, ArrayList)

            o.TOrder = Me.TOrder.Clone

            o.Row = Me.Row
            Return o
        End Function

        ''' <summary>
        ''' Shares mVariables with this instance while copying T and TOrder, for rows that use the
        ''' same layout.
        ''' </summary>
        Public Overrides Function GetNewInstance() As Selrazo.Config.Index.IIndexValue
            Dim o As New MyVariableIndexValue

            o.mVariables = Me.mVariables
            o.T = CType(Me.T.Clone, ArrayList)
            o.TOrder = Me.TOrder.Clone
            o.Row = Me.Row
            o.LongueurLigne = Me.LongueurLigne
            Return o
        End Function


#End Region

    End Class

End Namespace
