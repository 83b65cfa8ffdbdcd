Imports System.IO
Imports SELRAZO.Config
Imports SELRAZO.Data
Imports Xunit

''' <summary>
''' ORDER BY of the embedded database, as the SQL editor runs it: a DATABASE step of the script language, whose
''' PROC TRI and views' statements come back to the language as the program's start joins them (MyStart).
''' </summary>
<Collection("Config")>
Public Class EditeurSqlTriTests

    ''' <summary>Runs the statements on base GEO (VILLES, 4 towns); gives the journal and the rows of each result shown.</summary>
    Private Shared Function Execute(ParamArray Instructions() As String) As (Journal As List(Of String), Resultats As List(Of String))
        Dim Journal As New List(Of String)
        Dim Resultats As New List(Of String)
        Using L As New LangageTests
            Dim P As Selrazo.Langage.ClasseLangage = Selrazo.Langage.m_FonctionsDivers.TextPRG
            AddHandler Declarations.DataBases.Compile, AddressOf P.Compile
            AddHandler P.InfoLog, AddressOf Journal.Add
            AddHandler P.OuvreDonnees, Sub(F)
                                           Dim T As New MyTable
                                           T.Fichier = F
                                           Resultats.Add(String.Join(" ", Enumerable.Range(1, T.N).Select(Function(i) String.Join("|", T.RecupLigneTexte(i).Select(Function(v) v.Trim)))))
                                           T.CloseTable()
                                       End Sub
            Dim Dossier As String = Path.Combine(Déclarations.AppRacine, "Geo")
            Directory.CreateDirectory(Dossier)
            P.Compile("Database ; Create Database GEO Path '" & Dossier & "' ; Use GEO ; Create Table VILLES (NOMCOMMUNE VARCHAR(20), POP DOUBLE) ;" &
                      "Insert Into VILLES (NOMCOMMUNE,POP) Values ('Lyon',513) ; Insert Into VILLES (NOMCOMMUNE,POP) Values ('Brest',139) ;" &
                      "Insert Into VILLES (NOMCOMMUNE,POP) Values ('Paris',2133) ; Insert Into VILLES (NOMCOMMUNE,POP) Values ('Nantes',318) ;" &
                      String.Join(" ", Instructions) & " FinDatabase ;")
        End Using
        Return (Journal, Resultats)
    End Function

    ''' <summary>A view whose definition sorts with Order By ... Desc gives its rows in that order.</summary>
    <Fact>
    Public Sub UneVueTrieeParOrderByDescDonneSesLignesDansCetOrdre()
        Dim R = Execute("Create View V1 As Select NOMCOMMUNE, POP From VILLES Order By POP Desc ;", "Select NOMCOMMUNE, POP From V1 ;")
        Assert.Equal({"Paris|2133 Lyon|513 Nantes|318 Brest|139"}, R.Resultats)
    End Sub
End Class
