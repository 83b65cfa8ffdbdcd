Imports System.Drawing.Printing
Imports System.IO


Namespace Configuration

    Public Class MyCONFIG

#Region "Membres privées"

        ''' <summary>
        ''' This is one shared collection for the whole process. LoadPrinters fills it and
        ''' SavePrinters writes it out.
        ''' </summary>
        Public Shared mPrinters As MyPrinters = New MyPrinters 'Collection des méthodes d'impression

#End Region

#Region "Propriétés privées"

#End Region

#Region "Constructeur"

#End Region

#Region "Méthodes privées"

        Private Shared Function GetConfigNameSpace() As XNamespace

            ' Saving and opening both take the namespace from here, so Printers.xml is read with
            ' the namespace it was written with.
            Dim XMLCONFIG As XNamespace = XNamespace.Get("http://www.cynorel.example/xmlschemas/9.1")
            GetConfigNameSpace = XMLCONFIG

        End Function
#End Region

#Region "Méthodes publiques"

        ''' <summary>
        ''' Création du fichier de configuration de Migrat.io
        ''' </summary>
        ''' <param name="PathData">Emplacement des données</param>
        ''' <param name="Culture">Culture de l'utilisateur (ex : fr-FR, en-US)</param>
        ''' <remarks></remarks>
        Public Shared Sub Load(ByVal PathData As String, ByVal Culture As String)
            '----------------------------------------------
            Try

                ' This file sits directly in PathData, while Printers.xml goes under
                ' PathData\Config.
                Dim PathCfg As String = Path.Combine(PathData, "Cynorel.Config.xml")

                ' The template is used only on first run. An existing config file is never
                ' overwritten, even if PathData or Culture differ.
                If Not File.Exists(PathCfg) Then             'Si le fichier de config n'existe pas
                    Dim monAssembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()  'assembly exécuté
                    ' The resource name is the root namespace plus the file name. If it is not
                    ' found, the reader cannot be built and Load ends without writing a file.
                    Dim monFluxDeLecture As Stream = monAssembly.GetManifestResourceStream("SELRAZO.Install2.Cynorel.Config.xml") 'recherche du fichier dans le projet
                    Dim monLecteur As New StreamReader(monFluxDeLecture) 'Récupération du lecteur
                    Dim maSortie As StreamWriter
                    Dim monFichier As String

                    'Remplacement des informations
                    monFichier = monLecteur.ReadToEnd()
                    monLecteur.Close()
                    ' PathData gets a trailing separator, so "C:\Data" becomes "C:\Data\" and the
                    ' template can append names straight after ##PATH##. Every occurrence of each
                    ' placeholder is replaced.
                    monFichier = monFichier.Replace("##PATH##", PathData & Path.DirectorySeparatorChar)
                    monFichier = monFichier.Replace("##CULTURE##", Culture)
                    'Ecriture du fichier de config
                    maSortie = File.CreateText(PathCfg)
                    maSortie.Write(monFichier)
                    ' Close flushes the writer. Without it the file may be left empty.
                    maSortie.Close()
                End If

            Catch ex As Exception

            End Try
            '----------------------------------------------
        End Sub

        ''' <summary>
        ''' Chargement des imprimantes statiques disponibles et celles configurées par l'utilisateur
        ''' </summary>
        ''' <param name="PathData">Emplacement des données</param>
        ''' <remarks></remarks>
        Public Shared Sub LoadPrinters(ByVal PathData As String)
            '----------------------------------------------
            'Si le répertoire principal n'existe pas il faut quitter la procédure
            If Not Directory.Exists(PathData) Then Exit Sub

            ' Errors from opening or saving are caught only here. Calling OpenPrinters or
            ' SavePrinters directly lets them reach the caller.
            Try

                'Si le répertoire "Config" n'existe pas il faut le créer
                If Not Directory.Exists(Path.Combine(PathData, "Config")) Then Main.MakeLibrary(Path.Combine(PathData, "Config"))
                'Si le répertoire "Config" existe alors on va travailler
                If Directory.Exists(Path.Combine(PathData, "Config")) Then
                    Dim PathCFG As String = Path.Combine(PathData, "Config")

                    'Si le fichier n'existe pas, il faut le créer (via un objet imprimante quelconque MS_PDF)
                    If File.Exists(Path.Combine(PathCFG, "Printers.xml")) Then
                        'Chargement des imprimantes utilisateurs
                        OpenPrinters(PathData)
                    Else
                        'Chargement des méthodes statiques
                        mPrinters.LoadPrinters(New PrintDocument)
                    End If

                    'Savegarde
                    SavePrinters(PathData)

                End If

            Catch ex As Exception

            End Try
            '----------------------------------------------
        End Sub

        ''' <summary>
        ''' Sauvegarder les méthodes d'impression
        ''' </summary>
        ''' <param name="PathData">Emplacement de l'utilisateur</param>
        ''' <remarks></remarks>
        Public Shared Sub SavePrinters(ByVal PathData As String)
            '----------------------------------------------
            If Not Directory.Exists(Path.Combine(PathData, "Config")) Then Main.MakeLibrary(Path.Combine(PathData, "Config"))

            ' This is checked again because MakeLibrary may not have created the folder. Nothing
            ' is saved then.
            If Directory.Exists(Path.Combine(PathData, "Config")) Then
                Dim PathCFG As String = Path.Combine(PathData, "Config")
                Dim mdocument As XDocument
                Dim XMLCONFIG As XNamespace = GetConfigNameSpace()
                Dim XDec As XDeclaration = New XDeclaration("1.0", "utf-8", "yes")

                ' This replaces any existing Printers.xml entirely with the current collection.
                mdocument = New XDocument(XDec, New XComment("Configuration des imprimantes"), mPrinters.GetXElement(XMLCONFIG))
                mdocument.Save(Path.Combine(PathCFG, "Printers.xml"))
            End If
            '----------------------------------------------
        End Sub

        ''' <summary>
        ''' Chargement des méthodes d'impression configurées par l'utilisateur
        ''' </summary>
        ''' <param name="PathData">Emplacement de l'utilisateur</param>
        ''' <remarks></remarks>
        Public Shared Sub OpenPrinters(ByVal PathData As String)
            '----------------------------------------------
            If Not Directory.Exists(Path.Combine(PathData, "Config")) Then Main.MakeLibrary(Path.Combine(PathData, "Config"))

            If Directory.Exists(Path.Combine(PathData, "Config")) Then
                Dim PathCFG As String = Path.Combine(PathData, "Config")
                Dim mdocument As XDocument
                Dim XMLCONFIG As XNamespace

                ' This throws if Printers.xml is missing or not well-formed XML.
                mdocument = XDocument.Load(Path.Combine(PathCFG, "Printers.xml"))
                XMLCONFIG = GetConfigNameSpace()

                'Chargement des données
                mPrinters.Load(mdocument, XMLCONFIG)
            End If
            '----------------------------------------------
        End Sub

#End Region


    End Class

End Namespace
