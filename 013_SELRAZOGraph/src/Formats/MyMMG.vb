' Loads and saves a graph in a binary layout: an 81-byte fixed header, a counted table of 4-byte
' layer records, then a run of item records each led by an Int32 type code. The header holds view
' geometry, bitmap size, print ratio and a margin flag. Lance or Ouvre reads the whole source into
' B, and TraiteBytes builds a new Graph from it, first through GetHeaderMMG and then by handing
' each record to its item's GetFromBytes. SaveGRAPH writes the same layout through FWMMG, so the
' offsets in SetHEADERMMG and GetHeaderMMG must change together.
Imports Selrazo.Config.Fonctions

Namespace Formats
    Partial Public Class MyMMG
        Implements IDisposable
        Public Shape As IGraphItem.TypeItem = IGraphItem.TypeItem.Cadre
        Public mName As String
        Public mRep As String
        Public IsMISX As Boolean = False
        Public TabByteIndex() As Byte
        Public TabIndex() As Integer
        Public B() As Byte
        Public Index As Integer = 100
        Public Graph As MyGraph
        ''' <summary>
        ''' Extension used by Ouvre to rebuild the path; the extension of the path given to Lance is
        ''' dropped and replaced by this one.
        ''' </summary>
        Public mExtension As String = ".mmg"
        Public FSMMG As IO.FileStream
        Public FWMMG As IO.BinaryWriter
        Public mPathMMG As String
        ''' <summary>
        ''' Layer names from the file header in draw order, kept parallel with OrderBool, which
        ''' holds each layer's visibility; both are rebuilt on every read and passed to
        ''' SetBMPCalques.
        ''' </summary>
        Public OrderList As New Config.MyStringArray
        Public OrderBool As New Config.MyBooleanArray


        Public Sub New()

        End Sub
        Public Sub New(ByVal Ext As String)
            mExtension = Ext
        End Sub


        ''' <summary>
        ''' A missing file is ignored and leaves Graph as it was. Example: Lance on plan.bak with
        ''' the default extension reads plan.mmg in the same folder.
        ''' </summary>
        Public Sub Lance(ByVal Path As String)
            If IO.File.Exists(Path) Then
                GetFileInfo(Path)
                Ouvre()
            End If
        End Sub
        Public Sub Lance(ByVal Str As IO.Stream)
            Ouvre(Str)
        End Sub
        Friend Function GetByteArray(ByVal Path As String) As Byte()
            Dim S As New IO.FileStream(Path, IO.FileMode.Open, IO.FileAccess.Read)
            S.Seek(0, IO.SeekOrigin.Begin)
            Dim BR As New IO.BinaryReader(S)
            BR.BaseStream.Seek(0, IO.SeekOrigin.Begin)
            Dim B(BR.BaseStream.Length) As Byte
            B = BR.ReadBytes(BR.BaseStream.Length)
            BR.Close()
            S.Close()
            Return B

        End Function

        ''' <summary>
        ''' Reads from the start of the stream whatever its current position, then closes it, so the
        ''' caller cannot reuse the stream afterwards.
        ''' </summary>
        Friend Function GetByteArray(ByVal Str As IO.Stream) As Byte()
            Str.Seek(0, IO.SeekOrigin.Begin)
            Dim BR As New IO.BinaryReader(Str)
            BR.BaseStream.Seek(0, IO.SeekOrigin.Begin)
            Dim B(BR.BaseStream.Length) As Byte
            B = BR.ReadBytes(BR.BaseStream.Length)
            BR.Close()
            Str.Close()
            Return B

        End Function

        Friend Sub GetFileInfo(ByVal Path As String)
            Dim F As New IO.FileInfo(Path)
            ' Keeps the name up to its last dot; a name with no dot makes LastIndexOf return -1
            ' and Substring throw.
            mName = F.Name.Substring(0, F.Name.LastIndexOf("."))
            mRep = F.DirectoryName & IO.Path.DirectorySeparatorChar

        End Sub

        Public Sub Ouvre()

            B = GetByteArray(mRep & mName & mExtension)
            TraiteBytes()

        End Sub
        Public Sub Ouvre(ByVal Str As IO.Stream)
            B = GetByteArray(Str)
            TraiteBytes()

        End Sub
        Public Sub TraiteBytes()
            ' A fresh graph on each call, so reading twice never merges items from two sources.
            Graph = New MyGraph

            Dim debut As Integer = GetHeaderMMG()

            ' Each pass expects an Int32 type code at i and stops once fewer than 8 bytes remain.
            ' An unknown code yields no item, and the scan moves on by 4 bytes.
            For i As Integer = debut To B.Length - 1 - 7 Step +4
                Dim T As IGraphItem.TypeItem = System.BitConverter.ToInt32(B, i)
                Dim I2 As IGraphItem
                ' The frame already exists in the new graph, so its record is read into that item
                ' rather than a new one, and it is not added again below.
                If T = IGraphItem.TypeItem.Cadre Then
                    I2 = Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Cadre)
                Else
                    I2 = MyGraph.GetItem(Graph, CType(T, IGraphItem.TypeItem))
                End If

                If Not I2 Is Nothing Then
                    ' GetFromBytes returns the offset after the record; subtracting 4 cancels the
                    ' loop's Step. For example, a record ending at 200 sets i to 196, and the next
                    ' pass starts at 200.
                    i = I2.GetFromBytes(B, i) - 4
                    If Not I2.Type = IGraphItem.TypeItem.Cadre Then Graph.AddItem(I2)

                End If
            Next
            Graph.SetBMPCalques(OrderList, OrderBool)
        End Sub

        ''' <summary>
        ''' Reads the header SetHEADERMMG writes into Graph, and the layer order and visibility into
        ''' OrderList and OrderBool, and returns the index of the first item record.
        ''' </summary>
        Private Function GetHeaderMMG() As Integer
            ' Header doubles are narrowed to Single; the offsets 0 to 80 mirror those written by
            ' SetHEADERMMG.
            Graph.Min = New PointF(CSng(BitConverter.ToDouble(B, 0)), CSng(BitConverter.ToDouble(B, 8)))
            Graph.Max = New PointF(CSng(BitConverter.ToDouble(B, 16)), CSng(BitConverter.ToDouble(B, 24)))
            Graph.Centre = New PointF(CSng(BitConverter.ToDouble(B, 32)), CSng(BitConverter.ToDouble(B, 40)))
            Graph.Unité = New PointF(CSng(BitConverter.ToDouble(B, 48)), CSng(BitConverter.ToDouble(B, 56)))
            Graph.BMP_WIDTH = BitConverter.ToInt32(B, 64)
            Graph.BMP_HEIGHT = BitConverter.ToInt32(B, 68)
            Graph.mRapportImpression = CSng(BitConverter.ToDouble(B, 72))
            ' Byte 80 packs flags; only the first one, the margin flag, is read.
            Graph.HasMarge = Config.Formats.MSH.MyConvert.GetBool(B(80))(0)
            Dim M As Short = BitConverter.ToInt16(B, 81)
            ' This local shadows the Index field, which stays untouched. Layer records start at
            ' 83, after the Int16 count at 81.
            Dim Index As Integer = 83
            OrderList.Clear()
            OrderBool.Clear()
            For i As Integer = 0 To M - 1
                ' Each 4-byte record holds an Int16 group, a type byte and a flag byte; the name
                ' is the type name, a space and the group.
                Dim Nom As String = CType(B(Index + 2), IGraphItem.TypeItem).ToString & " " & BitConverter.ToInt16(B, Index).ToString
                ' A legend layer is written with the type and group of its item, after the item's.
                If OrderList.Contains(Nom) Then Nom = "Legende " & Nom
                OrderList.Add(Nom)
                OrderBool.Add(Config.Formats.MSH.MyConvert.GetBool(B(Index + 3))(0))
                Index += 4
            Next
            ' Offset of the first item record, 83 + 4 × count, e.g. 91 for two layers... rather 83
            ' + 8 = 91.
            Return Index
        End Function

        Public Sub SaveGRAPH(ByVal Fichier As String, ByVal Gr As MyGraph)
            ' FileMode.Create overwrites an existing file. FWMMG must be set before SetHEADERMMG,
            ' which writes through it.
            FSMMG = New System.IO.FileStream(Fichier, System.IO.FileMode.Create, System.IO.FileAccess.Write)
            FWMMG = New System.IO.BinaryWriter(FSMMG)
            SetHEADERMMG(Gr)
            For R As Integer = 0 To Gr.mItems.Count - 1
                ' Items follow the header in mItems order, which is the order TraiteBytes reads
                ' them back.
                Gr.mItems(R).WriteBytes(FWMMG)
            Next
            FSMMG.Close()
            FWMMG.Close()

        End Sub

        Private Sub SetHEADERMMG(ByVal Gr As MyGraph)
            ' B(80) gives 81 bytes, offsets 0 to 80.
            Dim B(80) As Byte
            Dim T() As Byte = BitConverter.GetBytes(CType(Gr.Min.X, Double))
            For i As Integer = 0 To T.Length - 1
                B(0 + i) = T(i)
            Next
            T = BitConverter.GetBytes(CType(Gr.Min.Y, Double))
            For i As Integer = 0 To T.Length - 1
                B(8 + i) = T(i)
            Next

            T = BitConverter.GetBytes(CType(Gr.Max.X, Double))
            For i As Integer = 0 To T.Length - 1
                B(16 + i) = T(i)
            Next

            T = BitConverter.GetBytes(CType(Gr.Max.Y, Double))
            For i As Integer = 0 To T.Length - 1
                B(24 + i) = T(i)
            Next
            T = BitConverter.GetBytes(CType(Gr.Centre.X, Double))
            For i As Integer = 0 To T.Length - 1
                B(32 + i) = T(i)
            Next

            T = BitConverter.GetBytes(CType(Gr.Centre.Y, Double))
            For i As Integer = 0 To T.Length - 1
                B(40 + i) = T(i)
            Next

            T = BitConverter.GetBytes(CType(Gr.Unité.X, Double))
            For i As Integer = 0 To T.Length - 1
                B(48 + i) = T(i)
            Next
            T = BitConverter.GetBytes(CType(Gr.Unité.Y, Double))
            For i As Integer = 0 To T.Length - 1
                B(56 + i) = T(i)
            Next
            T = BitConverter.GetBytes(CType(Gr.BMP_WIDTH, Integer))
            For i As Integer = 0 To T.Length - 1
                B(64 + i) = T(i)
            Next

            T = BitConverter.GetBytes(CType(Gr.BMP_HEIGHT, Integer))
            For i As Integer = 0 To T.Length - 1
                B(68 + i) = T(i)
            Next
            T = BitConverter.GetBytes(CType(Gr.mRapportImpression, Double))
            For i As Integer = 0 To T.Length - 1
                B(72 + i) = T(i)
            Next

            ' Eight flags packed into one byte by BoolToByte, with only the first set. The array
            ' is reused for layer visibility below, where the other seven stay False.
            Dim bl(7) As Boolean
            bl(0) = Gr.HasMarge
            B(80) = Selrazo.Config.Formats.MSH.MyConvert.BoolToByte(bl)
            FWMMG.Write(B)

            ' Layer count as Int16, read back at offset 81; the table then follows in OrderDraw
            ' order.
            Dim M As Short = CType(Gr.ListeBMP.OrderDraw.Count, Short)
            FWMMG.Write(M)

            Dim MyBMP As Dessin.MyBMPCalque
            For i As Integer = 0 To M - 1
                MyBMP = Gr.ListeBMP(Gr.ListeBMP.OrderDraw(i))

                ' An empty layer slot still takes 4 bytes (group -1, type 0, all flags off), so
                ' later records stay aligned.
                If MyBMP Is Nothing Then
                    Dim test As Short = -1
                    FWMMG.Write(test)
                    FWMMG.Write(CType(0, Byte))
                    FWMMG.Write(CType(0, Byte))

                Else

                    ' A layer whose object is not an IGraphItem keeps group -1 and type 0.
                    Dim Num As Short = -1
                    Dim T1 As Byte = 0
                    If TypeOf MyBMP.oB Is IGraphItem Then
                        Dim itm As IGraphItem = CType(MyBMP.oB, IGraphItem)
                        Num = itm.Groupe
                        ' The type code must fit in one byte here, while item records carry it as
                        ' an Int32.
                        T1 = CType(itm.Type, Byte)
                    End If
                    bl(0) = MyBMP.IsVisible

                    FWMMG.Write(Num)
                    FWMMG.Write(T1)
                    FWMMG.Write(Selrazo.Config.Formats.MSH.MyConvert.BoolToByte(bl))
                End If
            Next

        End Sub
        ''' <summary>
        ''' Copies T into B from Index onwards; B must hold at least Index + T.Length bytes.
        ''' </summary>
        Private Sub SetByte(ByRef B() As Byte, ByVal Index As Integer, ByVal T() As Byte)
            For i As Integer = Index To Index + T.Length - 1
                B(i) = T(i - Index)
            Next
        End Sub
        Public Sub Dispose() Implements System.IDisposable.Dispose
            ' Swaps the large buffers for one-byte arrays so they can be collected; the streams
            ' and Graph are left as they are.
            If Not IsNothing(B) Then B = New Byte(0) {}
            If Not IsNothing(TabByteIndex) Then TabByteIndex = New Byte(0) {}
        End Sub

    End Class

End Namespace
