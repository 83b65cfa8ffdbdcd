' Container for the general settings section: library, proxy, SQL and printer sequences, then
' window layout, encoding, culture and startup values. Most scalars are strings.
Imports Selrazo.Config.Configuration.General
Namespace Configuration
Friend Class MyGeneralXMLHelper
    Public Libs As IEnumerable(Of MyXMLLib)
    Public Proxy As IEnumerable(Of InternetParm)
    Public SQLParms As IEnumerable(Of SQLParm)
    Public Printers As IEnumerable(Of MyPrintersXMLHelper)

    Public LastDirectoryVisited As String
    Public IsExplorateurVisible As String
    Public IsJournalVisible As String
    Public IsExplorateurEpingle As String
    Public IsJournalEpingle As String
    Public ExplorateurWidth As String
    Public JournalHeight As String
    Public IsCarteVisible As String
    Public IsPGMVisible As String
    Public IsGraphiqueVisible As String
    Public IsDonneesVisible As String
    Public EncodageSELRAZO As String
    Public Culture As String
    ''' <summary>
    ''' Unlike the other flags here, IsMessageMAJ and IsAfficheLicence are Boolean.
    ''' </summary>
    Public IsMessageMAJ As Boolean
    Public AutoExeFile As String
    Public IsAfficheLicence As Boolean

End Class
End Namespace
