' Displays a database's properties: assigning DB fills the name, table and map-background counts,
' path, encoding, four size labels and the icon, and assigning Nothing blanks them all. Sizes are
' formatted by SetSizeInfo.
Imports Selrazo.Config.Symboles

Namespace Formes.Database
''' <summary>
''' Fiche de propriétés de base de données.
''' </summary>
Public Class DatabaseProprietes
    Inherits UserControl
    ''' <summary>
    ''' Base de données associée à cette fiche
    ''' </summary>
    Private mDB As Global.Selrazo.Data.Database.MyDatabase
    Public Property DB() As Global.Selrazo.Data.Database.MyDatabase
        Get
            Return mDB
        End Get
        Set(ByVal value As Global.Selrazo.Data.Database.MyDatabase)
            mDB = value
            ' Labels refresh on every assignment, even when the same database is assigned again.
            InitInfosBase()
        End Set
    End Property
    ''' <summary>
    ''' Initialise les champs informatifs concernant la base de données 
    ''' </summary>
    Private Sub InitInfosBase()
        If mDB IsNot Nothing Then
            Nom.Text = mDB.DatabaseName
            NTables.Text = mDB.Count.ToString
            NFonds.Text = mDB.CountFonds.ToString
            PathBase.Text = mDB.Path
            ' Shows body name and code page, for example "utf-8 / 65001".
            Encodage.Text = mDB.Encoding.BodyName & " / " & mDB.Encoding.CodePage.ToString
            Encodage2.Text = mDB.Encoding.EncodingName

            ' Infos receives the whole-database size; the other three labels receive partial
            ' sizes.
            SetSizeInfo(Infos, mDB.GetSize)
            SetSizeInfo(TailleTables, mDB.GetSizeTables)
            SetSizeInfo(TailleFonds, mDB.GetSizeFondDeCartes)
            SetSizeInfo(TailleIndexs, mDB.GetSizeIndexs)
            ' Icons.
            PIcone.Image = MySymbole.GetBitmap("Databases", True, New RectangleF(0, 0, PIcone.Width, PIcone.Height))
        Else
            Nom.Text = ""
            NTables.Text = ""
            NFonds.Text = ""
            PathBase.Text = ""
            Encodage.Text = ""
            Encodage2.Text = ""
            Infos.Text = ""
            TailleTables.Text = ""
            TailleFonds.Text = ""
            TailleIndexs.Text = ""
            ' Clearing the image keeps the previous database's icon from remaining visible.
            PIcone.Image = Nothing
        End If
    End Sub
    Private Sub SetSizeInfo(C As Label, Size As Long)
        ' Above 100 MiB, whole megabytes. Above 1 MiB, two decimals. Otherwise kilobytes, so 2048
        ' bytes gives "2 Ko".
        If Size > 104857600 Then
            C.Text = Format(Size / (1024 * 1024), "# ##0 Mo")
        ElseIf Size > 1048576 Then
            C.Text = Format(Size / (1024 * 1024), "0.00 Mo")
        Else
            C.Text = Format(Size / 1024, "0 Ko")
        End If
    End Sub
End Class
End Namespace
