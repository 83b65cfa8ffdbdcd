' A property panel for one database table: assigning DT fills labels with the table's name,
' variable and row counts, file path, input encoding, four sizes and an icon. Assigning Nothing
' clears them all.
Imports DB = Selrazo.Data.Database

Namespace Formes.Database
Public Class DatabaseTableProprietes
    Inherits UserControl

    Private mDT As DB.MyDatabaseTable
    Public Property DT() As DB.MyDatabaseTable
        Get
            Return mDT
        End Get
        Set(ByVal value As DB.MyDatabaseTable)
            ' The field is stored before the refresh because InitInfosBase reads mDT rather than
            ' the value.
            mDT = value
            InitInfosBase()
        End Set
    End Property

    Private Sub InitInfosBase()
        If Not mDT Is Nothing Then
            Nom.Text = mDT.TableName
            NVars.Text = mDT.Table.mVariables.Count.ToString
            NLignes.Text = mDT.Table.N.ToString
            PathBase.Text = mDT.Table.Fichier
            ' The first label shows the encoding's body name and code page, and the next label
            ' shows its full name.
            Encodage.Text = mDT.Table.EncodeIN.BodyName & " / " & mDT.Table.EncodeIN.CodePage.ToString
            Encodage2.Text = mDT.Table.EncodeIN.EncodingName
            Me.SetSizeInfo(Me.Infos, mDT.GetSize)
            Me.SetSizeInfo(Me.TailleTables, mDT.GetSizeTable)
            Me.SetSizeInfo(Me.TailleFonds, mDT.GetSizeFondDeCarte)
            Me.SetSizeInfo(Me.TailleIndexs, mDT.GetSizeIndexs)

            ' Tables for which HasMSH is true get the map symbol, and others the plain table
            ' symbol, each drawn to the picture box's current size.
            If mDT.HasMSH() Then
                Me.PIcone.Image = Config.Symboles.MySymbole.GetBitmap("DatabaseCarte", True, New System.Drawing.RectangleF(0, 0, PIcone.Width, PIcone.Height))
            Else
                Me.PIcone.Image = Config.Symboles.MySymbole.GetBitmap("DatabaseTable", True, New System.Drawing.RectangleF(0, 0, PIcone.Width, PIcone.Height))
            End If
        Else
            Nom.Text = ""
            NVars.Text = ""
            NLignes.Text = ""
            PathBase.Text = ""
            Encodage.Text = ""
            Encodage2.Text = ""
            Infos.Text = ""
            Me.TailleTables.Text = ""
            Me.TailleFonds.Text = ""
            Me.TailleIndexs.Text = ""
            Me.PIcone.Image = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Sizes are taken as bytes. A 5,242,880-byte table is over 1 MiB but under 100 MiB, so it
    ''' shows as "5.00 Mo". 512,000 bytes shows as "500 Ko".
    ''' </summary>
    Private Sub SetSizeInfo(ByVal C As Label, ByVal Size As Long)
        If Size > 1024 * 1024 * 100 Then
            C.Text = Format(Size / (1024 * 1024), "# ##0 Mo")
        ElseIf Size > 1024 * 1024 Then
            C.Text = Format(Size / (1024 * 1024), "0.00 Mo")
        Else
            C.Text = Format(Size / 1024, "0 Ko")
        End If
    End Sub
End Class
End Namespace
