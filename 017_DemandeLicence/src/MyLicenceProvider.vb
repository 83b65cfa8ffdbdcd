Imports Microsoft.VisualBasic
Imports System
Imports System.Text
Imports System.Security.Cryptography
Imports System.Resources

Imports System.Reflection
Imports System.Security

Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.ComponentModel


''' <summary>
''' Provides a license method to evaluate a license key.
''' </summary>
Public Class MyLicenceProvider
    ''' <summary>
    ''' Stocke le dernier hash calculé
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared hash() As Byte
    ''' <summary>
    ''' Classe de gestione de la licence
    ''' </summary>
    ''' <remarks></remarks>
    Public Class MyLicence
        Inherits License

        Private mKey As String
        Private mAPaye As Boolean
        Private mIsGeocodage As Boolean
        Private mIsOrganigramme As Boolean

        Public Sub New(ByVal Key As String, ByVal bAPaye As Boolean)
            mKey = Key
            mAPaye = bAPaye
        End Sub
        Public Overrides Sub Dispose()

        End Sub
        Public Overrides ReadOnly Property LicenseKey As String
            Get
                Return mKey
            End Get
        End Property
        Public ReadOnly Property APaye As Boolean
            Get
                Return mAPaye
            End Get
        End Property


        ''' <summary>
        ''' Récupère le chemin de la clé de licence dans la base de registre
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetCheminCleLicence() As String
            Return "Software\Cynorel\" + GetMajorVersion() + "\Licence"
        End Function
        ''' <summary>
        ''' Récupère le nombre de jours d'évaluation restant
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetNBJEvaluation() As Integer
            Dim cle As RegistryKey
            Dim DateInst As Date
            Dim DateA As Date
            Dim Nbj As Integer

            cle = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence(), True)
            'Récupération de la date d'installation
            Try
                DateInst = Date.Parse(cle.GetValue("DateInstallation"))
            Catch ex As Exception
                'la clé n'existe pas
                cle.SetValue("DateInstallation", Now.ToLongDateString)
                DateInst = Date.Parse(cle.GetValue("DateInstallation"))
            End Try
            cle.Close()
            DateA = Now
            Nbj = -15
            Try
                Nbj = DateDiff(DateInterval.Day, DateInst, DateA, FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1)
            Catch ex As Exception
                MsgBox("Erreur de récupération de la date d'installation")
            End Try

            Return 30 - Nbj
        End Function
        Public Shared Function GetNBJSansLicence() As Integer
            Dim cle As RegistryKey
            Dim DateInst As Date
            Dim DateA As Date
            Dim Nbj As Integer

            cle = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence(), True)
            'Récupération de la date d'installation
            Try
                DateInst = Date.Parse(cle.GetValue("DateInstallation"))
            Catch ex As Exception
                'la clé n'existe pas
                cle.SetValue("DateInstallation", Now.ToLongDateString)
                DateInst = Date.Parse(cle.GetValue("DateInstallation"))
            End Try
            cle.Close()
            DateA = Now
            Nbj = -15
            Try
                Nbj = DateDiff(DateInterval.Day, DateInst, DateA, FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1)
            Catch ex As Exception
                MsgBox("Erreur de récupération de la date d'installation")
            End Try

            Return 15 - Nbj
        End Function

        ''' <summary>
        ''' Récupère la licence complète, stockée dans la base de registre 
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetLicenceKey() As String
            Dim cle As RegistryKey
            Dim DateInstallation As String
            Dim Clé As String

            'Ouverture de la clé avec droits d'écriture 
            cle = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence(), True)
            If cle Is Nothing Then
                cle = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence())
                cle.Close()
                cle = Registry.CurrentUser.OpenSubKey("Software\Cynorel", True)
                cle.SetValue("PathMAJ", "")
                cle.Close()
                cle = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence(), True)
                cle.SetValue("Utilisateur", "")
                cle.SetValue("Clé", "")
                cle.SetValue("DateExp", Now.ToShortDateString)
                cle.SetValue("DateInstallation", Now.ToShortDateString)
                cle.SetValue("DateMiseAJour", Now.ToShortDateString)
            Else
                DateInstallation = cle.GetValue("DateInstallation", "")
                If DateInstallation = "" Then
                    cle.SetValue("DateInstallation", Now.ToShortDateString)
                    cle.SetValue("DateExp", Now.ToShortDateString)
                    cle.SetValue("DateMiseAJour", Now.ToShortDateString)
                End If
            End If
            Clé = cle.GetValue("Clé", "")
            cle.Close()

            Return Clé
        End Function
        ''' <summary>
        ''' Récupère la licence du module de géocodage, stockée dans la base de registre 
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetLicenceKeyModuleGeocodage() As String
            Dim cle As RegistryKey
            Dim Clé As String

            'Ouverture de la clé en lecture
            cle = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence() + "\Geocodage")
            If cle Is Nothing Then
                cle = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence() + "\Geocodage")
                cle.Close()
                cle = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence() + "\Geocodage", True)
                cle.SetValue("Clé", "")
            End If
            Clé = cle.GetValue("Clé", "")
            cle.Close()

            Return Clé
        End Function
        ''' <summary>
        ''' Récupère la licence du module d'organigramme, stockée dans la base de registre 
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetLicenceKeyModuleOrganigramme() As String
            Dim cle As RegistryKey
            Dim Clé As String

            'Ouverture de la clé en lecture
            cle = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence() + "\Organigramme")
            If cle Is Nothing Then
                cle = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence() + "\Organigramme")
                cle.Close()
                cle = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence() + "\Organigramme", True)
                cle.SetValue("Clé", "")
            End If
            Clé = cle.GetValue("Clé", "")
            cle.Close()

            Return Clé
        End Function

        ''' <summary>
        ''' Récupère le nom de l'utilisation figurant dans la licence stockée dans la base de registre 
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetLicenceUser() As String
            Dim cle As RegistryKey
            Dim Util As String

            'Ouverture de la clé en lecture
            Try
                cle = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence(), False)
            Catch ex As Exception
                'La clé n'existe pas encore
                cle = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence())
            End Try
            If cle Is Nothing Then
                Return Nothing
            End If
            Util = cle.GetValue("Utilisateur", "")
            cle.Close()

            Return Util
        End Function
        Public Shared Function GetMajorVersion() As String
            Dim Version As String
            Dim VersionSplit As String()

            Version = Assembly.GetExecutingAssembly().GetName().Version.ToString()
            VersionSplit = Version.Split(New Char() {"."c})
            Return VersionSplit(0) + "." + VersionSplit(1)

        End Function
        ''' <summary>
        ''' Récupère la date d'expiration dans la base de registre
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetLicenceDateExp() As String
            Dim cle As RegistryKey
            Dim Util As String

            'Ouverture de la clé en lecture
            Try
                cle = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence(), False)
            Catch ex As Exception
                'La clé n'existe pas encore
                cle = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence())
            End Try
            If cle Is Nothing Then
                Return Nothing
            End If
            Util = cle.GetValue("DateExp", "")
            cle.Close()

            Return Util
        End Function
        ''' <summary>
        ''' Ajoute les informations de licence dans la base de registre.
        ''' </summary>
        ''' <param name="User"></param>
        ''' <param name="Key"></param>
        ''' <param name="KeyGEO"></param>
        ''' <param name="KeyOrga"></param>
        ''' <param name="DateExp"></param>
        ''' <remarks></remarks>
        Public Shared Sub SetLicence(ByVal User As String, ByVal Key As String, ByVal KeyGEO As String, ByVal KeyOrga As String, ByVal DateExp As String)
            Dim DateA As Date
            Dim cle As RegistryKey
            Dim cleGéocodage As RegistryKey
            Dim cleOrganigramme As RegistryKey


            'Ouverture de la clé avec droits d'écriture 
            Try
                cle = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence())
            Catch ex As Exception
                cle = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence(), True)
            End Try
            Try
                cleOrganigramme = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence() + "\Organigramme")
            Catch ex As Exception
                cleOrganigramme = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence() + "\Organigramme", True)
            End Try
            Try
                cleGéocodage = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence() + "\Geocodage")
            Catch ex As Exception
                cleGéocodage = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence() + "\Geocodage", True)
            End Try
            DateA = Now
            Try
                DateA = Date.Parse(DateExp)
            Catch ex As Exception
                DateA = Now
            End Try
            cle.SetValue("Utilisateur", User)
            cle.SetValue("Clé", Key)
            cle.SetValue("DateExp", DateA.ToShortDateString)
            cle.SetValue("DateInstallation", Now.ToShortDateString)
            cle.SetValue("DateMiseAJour", Now.ToShortDateString)
            cleGéocodage.SetValue("Clé", KeyGEO)
            cleOrganigramme.SetValue("Clé", KeyOrga)

            cle.Close()
            cleGéocodage.Close()
            cleOrganigramme.Close()

        End Sub
        ''' <summary>
        ''' Ajoute les informations de licence concernant le module de géocodage dans la base de registre.
        ''' </summary>
        ''' <param name="KeyGEO"></param>
        ''' <remarks></remarks>
        Public Shared Sub SetLicenceGEOCODAGE(ByVal KeyGEO As String)
            Dim cleGéocodage As RegistryKey


            'Ouverture de la clé avec droits d'écriture 
            Try
                cleGéocodage = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence() + "\Geocodage")
            Catch ex As Exception
                cleGéocodage = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence() + "\Geocodage", True)
            End Try
            cleGéocodage.SetValue("Clé", KeyGEO)

            cleGéocodage.Close()
        End Sub

        ''' <summary>
        ''' Ajoute les informations de licence concernant le module d'organigramme dans la base de registre.
        ''' </summary>
        ''' <param name="KeyOrga"></param>
        ''' <remarks></remarks>
        Public Shared Sub SetLicenceORGANIGRAMME(ByVal KeyOrga As String)
            Dim cleOrga As RegistryKey


            'Ouverture de la clé avec droits d'écriture 
            Try
                cleOrga = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence() + "\Organigramme")
            Catch ex As Exception
                cleOrga = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence() + "\Organigramme", True)
            End Try
            cleOrga.SetValue("Clé", KeyOrga)

            cleOrga.Close()
        End Sub

        ''' <summary>
        '''Retourne une chaine de caractéres contenant les informations de la licence 
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetInfoLicence() As String
            Dim Key As String
            Dim KeyGeo As String
            Dim KeyorgaE As String
            Dim DateExp As String

            Key = MyLicence.GetLicenceKey()
            DateExp = MyLicence.GetLicenceDateExp
            KeyGeo = MyLicence.GetLicenceKeyModuleGeocodage
            KeyorgaE = MyLicence.GetLicenceKeyModuleOrganigramme

            ' vérification de la validité de la clé 
            If MyLicenceProvider.IsValidKey(Key, DateExp) = True Then
                'abonnement
                If MyLicenceProvider.IsValidCompletAvantExpiration(Key, DateExp) = True Then
                    If MyLicenceProvider.IsValidModuleGeocodage(KeyGeo) And MyLicenceProvider.IsValidModuleOrganigramme(KeyorgaE) Then
                        Return "Vous disposez d'une licence complète jusqu'au " + DateExp + vbNewLine + "NOTE:" + vbTab + "Module de GEOCODAGE actif."
                    ElseIf MyLicenceProvider.IsValidModuleOrganigramme(KeyGeo) Then
                        Return "Vous disposez d'une licence complète jusqu'au " + DateExp + vbNewLine + "NOTE:" + vbTab + "Module de GEOCODAGE inactif."
                    ElseIf MyLicenceProvider.IsValidModuleGeocodage(KeyGeo) Then
                        Return "Vous disposez d'une licence complète jusqu'au " + DateExp + vbNewLine + "NOTE:" + vbTab + "Module de GEOCODAGE actif."
                    Else
                        Return "Vous disposez d'une licence complète jusqu'au " + DateExp + vbNewLine + "NOTE:" + vbTab + "Module de GEOCODAGE inactif."
                    End If
                Else
                    If MyLicenceProvider.IsValidModuleGeocodage(KeyGeo) And MyLicenceProvider.IsValidModuleOrganigramme(KeyorgaE) Then
                        Return "Vous disposez d'une licence complète illimitée" + vbNewLine + "NOTE:" + vbTab + "Module de GEOCODAGE actif."
                    ElseIf MyLicenceProvider.IsValidModuleGeocodage(KeyGeo) Then
                        Return "Vous disposez d'une licence complète illimitée" + vbNewLine + "NOTE:" + vbTab + "Module de GEOCODAGE actif."
                    ElseIf MyLicenceProvider.IsValidModuleOrganigramme(KeyGeo) Then
                        Return "Vous disposez d'une licence complète illimitée" + vbNewLine + "NOTE:" + vbTab + "Module de GEOCODAGE inactif."
                    Else
                        Return "Vous disposez d'une licence complète illimitée" + vbNewLine + "NOTE:" + vbTab + "Module de GEOCODAGE inactif."
                    End If
                End If

            Else
                'Vérifie éventuellement si la licence a expiré 
                If DemandeLicence.MyLicenceProvider.IsValidCompletAvantExpiration(Key, DateExp) = True Then
                    Return "Votre licence complète a expiré depuis le " + DateExp
                End If
                'vérifie si c'est une licence d'évaluation 
                If MyLicenceProvider.IsValidEvaluationKey(Key) Then
                    Dim NbjeVal As Integer
                    NbjeVal = MyLicence.GetNBJEvaluation
                    If NbjeVal >= 0 And NbjeVal <= 30 Then
                        Return "Vous disposez d'une licence d'évalution, il vous reste " + NbjeVal.ToString() + " jours."
                    Else
                        Return "Votre licence d'évaluation a expiré."
                    End If
                Else
                    Return "Vous n'avez pas de licence ou la clé saisie est invalide." + vbNewLine + "Recommencez l'opération avec les bonnes informations de licence."
                End If
            End If

        End Function

    End Class

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Vérifie la validité de la clé de licence
    ''' </summary>
    ''' <param name="Key">Clé à vérifier</param>
    ''' <param name="DateExp">Date d'expiration de la licence à vérifier</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsValidKey(ByVal Key As String, ByVal DateExp As String) As Boolean
        If MyLicenceProvider.IsValidCompletIllimite(Key) Then
            Return True
        ElseIf MyLicenceProvider.IsValidCompletExpiration(Key, DateExp) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Vérifie la validité de la clé de licence pour une clé illimitée   
    ''' </summary>
    ''' <param name="Key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsValidCompletIllimite(ByVal Key As String) As Boolean
        Dim hashStr1 As String
        Dim hashStrDigest As String
        Dim Str As String
        Str = MyLicence.GetLicenceUser + Environment.MachineName.ToUpper + MyLicence.GetMajorVersion
        hashStr1 = GenerateHash1(Str).ToUpper
        hashStrDigest = GenerateHashDigest(hashStr1).ToUpper
        hashStrDigest = NettoyeHash(hashStrDigest)

        If hashStrDigest <> Nothing And Key <> Nothing Then
            If hashStrDigest = Key Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Vérifie la validité de la clé de licence pour un module de Géocodage   
    ''' </summary>
    ''' <param name="Key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsValidModuleGeocodage(ByVal Key As String) As Boolean
        Dim hashStr1 As String
        Dim hashStrDigest As String
        Dim Str As String
        Str = MyLicence.GetLicenceUser + Environment.MachineName.ToUpper + MyLicence.GetMajorVersion + "SELRAZO.Geocodage"
        hashStr1 = GenerateHash1(Str).ToUpper
        hashStrDigest = GenerateHashDigest(hashStr1).ToUpper
        hashStrDigest = NettoyeHash(hashStrDigest)

        If hashStrDigest <> Nothing And Key <> Nothing Then
            If hashStrDigest = Key Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Vérifie la validité de la clé de licence pour le module d'Organigramme   
    ''' </summary>
    ''' <param name="Key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsValidModuleOrganigramme(ByVal Key As String) As Boolean
        Dim hashStr1 As String
        Dim hashStrDigest As String
        Dim Str As String
        Str = MyLicence.GetLicenceUser + Environment.MachineName.ToUpper + MyLicence.GetMajorVersion + "SELRAZO.Projet"
        hashStr1 = GenerateHash1(Str).ToUpper
        hashStrDigest = GenerateHashDigest(hashStr1).ToUpper
        hashStrDigest = NettoyeHash(hashStrDigest)

        If hashStrDigest <> Nothing And Key <> Nothing Then
            If hashStrDigest = Key Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Vérifie la validité de la clé de licence, avec une date d'expiration dans le futur
    ''' </summary>
    ''' <param name="Key"></param>
    ''' <param name="DateExp"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Friend Shared Function IsValidCompletExpiration(ByVal Key As String, ByVal DateExp As String) As Boolean
        Dim hashStr1 As String
        Dim hashStrDigest As String
        Dim Str As String
        Dim DateA As Date


        Try
            DateA = Date.Parse(DateExp)
            If Date.Compare(DateA, Now) < 0 Then
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

        Str = MyLicence.GetLicenceUser + Environment.MachineName.ToUpper + MyLicence.GetMajorVersion + DateA.ToShortDateString
        hashStr1 = GenerateHash1(Str).ToUpper
        hashStrDigest = GenerateHashDigest(hashStr1).ToUpper
        hashStrDigest = NettoyeHash(hashStrDigest)

        If hashStrDigest <> Nothing And Key <> Nothing Then
            If hashStrDigest = Key Then
                Return True
            End If
        End If
        Return False

    End Function
    ''' <summary>     
    ''' Vérifie la validité de la clé de licence, quelle que soit la date d'expiration     
    ''' </summary>     
    ''' <param name="Key"></param>     
    ''' <param name="DateExp"></param>     
    ''' <returns></returns>     
    ''' <remarks></remarks>     
    Protected Friend Shared Function IsValidCompletAvantExpiration(ByVal Key As String, ByVal DateExp As String) As Boolean
        Dim hashStr1 As String
        Dim hashStrDigest As String
        Dim Str As String
        Dim DateA As Date


        Try
            DateA = Date.Parse(DateExp)
        Catch ex As Exception
            Return False
        End Try

        Str = MyLicence.GetLicenceUser + Environment.MachineName.ToUpper + MyLicence.GetMajorVersion + DateA.ToShortDateString
        hashStr1 = GenerateHash1(Str).ToUpper
        hashStrDigest = GenerateHashDigest(hashStr1).ToUpper
        hashStrDigest = NettoyeHash(hashStrDigest)

        If hashStrDigest <> Nothing And Key <> Nothing Then
            If hashStrDigest = Key Then
                Return True
            End If
        End If
        Return False

    End Function

    Protected Friend Shared Function IsValidEvaluationKey(ByVal Key As String) As Boolean
        Dim hashStr1 As String
        Dim hashStrDigest As String
        Dim Str As String
        Str = MyLicence.GetLicenceUser + Environment.MachineName.ToUpper + MyLicence.GetMajorVersion
        hashStrDigest = GenerateHashDigest(Str).ToUpper
        hashStr1 = GenerateHash1(hashStrDigest).ToUpper
        hashStr1 = NettoyeHash(hashStr1)

        If hashStr1 <> Nothing And Key <> Nothing Then
            If hashStr1.StartsWith(Key) Then
                Return True
            End If
        End If
        Return False
    End Function
    Private Shared Function NettoyeHash(ByVal Str As String) As String

        Str = Str.Replace("0", "O")
        Str = Str.Replace("/", "1")
        Str = Str.Replace("=", "2")
        Str = Str.Replace("+", "3")

        Return Str
    End Function

    Private Shared Function GenerateHash1(ByVal strSource As String) As String
        Dim utf7Conv As Encoding = New UTF7Encoding
        Dim byteSource() As Byte = utf7Conv.GetBytes(strSource)
        Dim sha1Obj As System.Security.Cryptography.HashAlgorithm = New SHA1CryptoServiceProvider
        hash = sha1Obj.ComputeHash(byteSource)

        Return System.Convert.ToBase64String(hash)
    End Function
    Private Shared Function GenerateHashDigest(ByVal strSource As String) As String
        Dim utf8Conv As Encoding = New UTF8Encoding
        Dim byteSource() As Byte = utf8Conv.GetBytes(strSource)
        Dim md5Obj As System.Security.Cryptography.HashAlgorithm = New MD5CryptoServiceProvider
        hash = md5Obj.ComputeHash(byteSource)

        Return System.Convert.ToBase64String(hash)
    End Function

End Class
