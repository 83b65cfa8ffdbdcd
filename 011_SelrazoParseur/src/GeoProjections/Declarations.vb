' Holds shared collections of projection types, countries, ellipsoids, datums and projections,
' created once when the module is first used. Each save routine takes only the custom entries from
' one of these collections and writes one line per entry, the entry's ToString text, to a fixed
' file under AppRacine. Files use ISO-8859-1 (Latin-1) encoding, so a reader must decode them with
' the same encoding.
Option Explicit On

Imports System.IO, System.Xml, Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Parseur.DocOo
Imports System.Text

Namespace GeoProjections
Public Module Declarations

    Public ListeTypeProjections As New MyTypeDeProjections
    Public Pays As New MyPays(True)
    Public Ellipses As New MyEllipsoides(True)
    Public Datums As New MyDatums(True)
    Public Projections As New MyProjections(True)

    Public Sub SaveCustomProjections()
        Dim Projs As MyProjections = Projections.GetCustomProjections
        Dim i As Integer
        Dim FileName As String = System.IO.Path.Combine(AppRacine, "CustomProjections.prj")
        ' FileMode.Create overwrites any existing file, so an empty custom list leaves an empty
        ' file.
        Dim FS As New FileStream(FileName, FileMode.Create)
        Dim Sw As New StreamWriter(FS, Encoding.GetEncoding("iso-8859-1"))
        For i = 0 To Projs.Count - 1
            Sw.WriteLine(Projs(i).ToString())
        Next i
        Sw.Close() : FS.Close()
    End Sub
    Public Sub SaveCustomDatums()
        Dim ListeDatum As MyDatums = Datums.GetCustomDatums
        Dim i As Integer
        Dim FileName As String = System.IO.Path.Combine(AppRacine, "CustomDatums.prj")
        Dim FS As New FileStream(FileName, FileMode.Create)
        Dim Sw As New StreamWriter(FS, Encoding.GetEncoding("iso-8859-1"))
        For i = 0 To ListeDatum.Count - 1
            Sw.WriteLine(ListeDatum(i).ToString())
        Next i
        Sw.Close() : FS.Close()
    End Sub
    Public Sub SaveCustomEllipses()
        Dim ListEllipses As MyEllipsoides = Ellipses.GetCustomEllipses
        Dim i As Integer
        Dim FileName As String = System.IO.Path.Combine(AppRacine, "CustomEllipses.prj")
        Dim FS As New FileStream(FileName, FileMode.Create)
        Dim Sw As New StreamWriter(FS, Encoding.GetEncoding("iso-8859-1"))
        For i = 0 To ListEllipses.Count - 1
            Sw.WriteLine(ListEllipses(i).ToString())
        Next i
        Sw.Close() : FS.Close()
    End Sub
    Public Sub SaveCustomPays()
        Dim ListePays As MyPays = Pays.GetCustomPays
        Dim FileName As String = System.IO.Path.Combine(AppRacine, "CustomPays.prj")
        Dim FS As New FileStream(FileName, FileMode.Create)
        Dim Sw As New StreamWriter(FS, Encoding.GetEncoding("iso-8859-1"))
        ' The country list is enumerated as dictionary entries, so lines come out in the
        ' dictionary's enumeration order, not by index, and each Value must be a MyPay.
        For Each de As DictionaryEntry In ListePays
            Dim OPays As MyPay = de.Value
            Sw.WriteLine(OPays.ToString())
        Next
        Sw.Close() : FS.Close()
    End Sub

End Module
End Namespace
