' Flat text container for data display settings: gradient color pairs, text, border and title
' colors for the normal, selected and observation states, plus two flags and a maximum width, all
' stored as strings for XML reading and writing.
Namespace Configuration
Friend Class MyDonneesXMLHelper
    Public F As String
    Public Degrade11 As String
    Public Degrade12 As String
    Public Degrade21 As String
    Public Degrade22 As String
    Public DegradeObs1 As String
    Public DegradeObs2 As String

    Public TextColorSel As String
    Public TextColor As String
    Public TextObsColor As String
    Public BordSel As String
    Public Bord As String

    Public TitreColor As String
    Public TitreColorSel As String
    Public TitreDegrade1 As String
    Public TitreDegrade2 As String
    Public TitreBordSel As String
    Public TitreBord As String


    Public IsObs As String
    Public IsLabel As String
    Public MaxWidth As String

End Class
End Namespace
