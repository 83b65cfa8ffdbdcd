Imports System.Reflection
Imports Microsoft.Win32
Imports System.Text
Imports System.Security.Cryptography
Imports System.IO
Imports System.ComponentModel

Public Class MyLicenceGPSProvider
    Inherits System.ComponentModel.LicenseProvider

    'Delegué
    Public Delegate Sub MessageLicenceCallbackDelegate(ByVal CheckComplet As Boolean, ByVal TypeAcces As Déclarations.TypeAcces)

    'déclaration d'une variable pour accrocher le callBack
    Public Shared MessageLicence As MessageLicenceCallbackDelegate

    'Proprieté de partage des Hash pour la création de la clé et pour la validation
    Public Shared hash As Byte()

    'Procedure de Délleguation pour afficher le message complémentaire en cas d'erreur de license
    Public Shared Sub SendMessageLicence(ByVal CheckComplet As Boolean, ByVal TypeAcces As Déclarations.TypeAcces)
        If MessageLicence IsNot Nothing Then
            MessageLicence.Invoke(CheckComplet, TypeAcces)
        Else
            If CheckComplet And TypeAcces <> Déclarations.TypeAcces.Complet Then
                Déclarations.LANGMESSAGES.GetAvertissement("Config.1")
            ElseIf Not (TypeAcces = Déclarations.TypeAcces.Complet Or TypeAcces = Déclarations.TypeAcces.Evaluation) Then
                Déclarations.LANGMESSAGES.GetAvertissement("Config.2")
            End If
        End If
    End Sub

    Public Overrides Function GetLicense(ByVal context As System.ComponentModel.LicenseContext, ByVal type As System.Type, ByVal instance As Object, ByVal allowExceptions As Boolean) As System.ComponentModel.License
        'Valide ou retourne la license

        'Récupération de la Clé dans la BDR
        Dim Clé As String = ""
        Try
            Clé = GetKeyGPS()
        Catch ex As Exception 'Alors la Clé n'existe pas
            Déclarations.LANGMESSAGES.GetAvertissement(Déclarations.LANGMESSAGES.GetStringByNumber("Config.3") & vbCrLf & ex.Message)
        End Try

        Dim bValid As Boolean = False
        Dim bEval As Boolean = False

        'Validation du numéro de license
        Try
            bValid = IsValidModuleGPS(Clé)
            bEval = IsValidEvaluationModuleGPS(Clé)
        Catch ex As Exception
            Déclarations.LANGMESSAGES.GetAvertissement(Déclarations.LANGMESSAGES.GetStringByNumber("Config.3") & vbCrLf & ex.Message)
        End Try

        'The AcesGPS
        Dim ModuleGPS As Déclarations.TypeAcces

        'Initialisation de la License
        If bValid Then
            'Vérification de l'accés au module Selrazo.GPS
            ModuleGPS = Déclarations.TypeAcces.Complet
            Return New MyLicenceGPS(Clé, True, ModuleGPS)
        ElseIf bEval Then
            'Vérification de l'accés au module Selrazo.GPS
            ModuleGPS = Déclarations.TypeAcces.Evaluation
            Return New MyLicenceGPS(Clé, True, ModuleGPS)
        Else
            'Vérification de l'accés au module Selrazo.GPS
            ModuleGPS = Déclarations.TypeAcces.Restreint
            Return New MyLicenceGPS(Clé, False, ModuleGPS)
        End If

    End Function

    Protected Friend Function GetKeyGPS() As String
        Dim ValeurEntree As String = MyLicenceGPS.GetLicenceKeyModuleGPS
        Return ValeurEntree
    End Function

#Region "Gestion de la Licence"

    Public Shared Function IsValidModuleGPS(ByVal Key As String) As Boolean

        'Elaboration de l'UID et du Hash Digest
        Dim UID As String = MyLicenceGPS.GetLicenceUser & System.Environment.MachineName.ToUpper() & MyLicenceGPS.GetMajorVersion & "SELRAZO.GPS"

        Dim Str1 As String = GenerateHash1(UID).ToUpper

        Dim Clé As String = GenerateHashDigest(Str1).ToUpper

        'Aplatissement du texte
        Clé = NettoyeHash(Clé)

        'Test d'égalité
        If Clé <> Nothing And Key <> Nothing Then
            If Clé = Key Then
                Return True
            End If
        End If

        'Retourne faux par defaut
        Return False

    End Function

    Public Shared Function IsValidEvaluationModuleGPS(ByVal Key As String) As Boolean
        'Elaboration de l'UID et du Hash Digest

        Dim UID As String = MyLicenceGPS.GetLicenceUser & System.Environment.MachineName.ToUpper() & MyLicenceGPS.GetMajorVersion & "SELRAZO.GPS_EVAL"

        Dim Str1 As String = GenerateHash1(UID).ToUpper

        Dim Clé As String = GenerateHashDigest(Str1).ToUpper

        'Aplatissement du texte
        Clé = NettoyeHash(Clé)

        'Test d'égalité
        If Clé <> Nothing And Key <> Nothing Then
            If Clé = Key Then
                Return True
            End If
        End If

        'Retourne faux par defaut
        Return False

    End Function

    Private Shared Function NettoyeHash(ByVal Str As String) As String

        'Conversion du zero en un O puisqu'il n'existe p
        NettoyeHash = Str.Replace("0", "O")
        NettoyeHash = NettoyeHash.Replace("/", "1")
        NettoyeHash = NettoyeHash.Replace("=", "2")
        NettoyeHash = NettoyeHash.Replace("+", "3")

    End Function

    Private Shared Function GenerateHash1(ByVal strSource As String) As String
        ' Convert the message string to a byte array.
        Dim textConverter As New UTF7Encoding
        Dim messageBytes As [Byte]() = textConverter.GetBytes(strSource)

        ' Create a SHA1CryptoServiceProvider object to compute the hash.
        Dim Hasher As New SHA1CryptoServiceProvider

        ' Compute the hash of the message bytes.
        hash = Hasher.ComputeHash(messageBytes)

        ' Return the Base64 encoded hash value.
        Return System.Convert.ToBase64String(hash)
    End Function

    Private Shared Function GenerateHashDigest(ByVal strSource As String) As String
        ' Convert the message string to a byte array.
        Dim textConverter As New UTF8Encoding
        Dim messageBytes As [Byte]() = textConverter.GetBytes(strSource)

        ' Create a MD5CryptoServiceProvider object to compute the hash.
        Dim Hasher As New MD5CryptoServiceProvider

        ' Compute the hash of the message bytes.
        hash = Hasher.ComputeHash(messageBytes)

        ' Return the Base64 encoded hash value.
        Return System.Convert.ToBase64String(hash)
    End Function

#End Region

#Region "définition de la classe de la licence"

    Public Class MyLicenceGPS
        Inherits License

        Private mKey As String
        Private mAPaye As Boolean
        Public Shared Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        Private mAccesModuleGPS As Déclarations.TypeAcces = Déclarations.TypeAcces.Restreint 'la propriété

        Public Sub New(ByVal Key As String, ByVal bAPaye As Boolean, ByVal AccesGPS As Déclarations.TypeAcces)
            mKey = Key
            mAPaye = bAPaye
            Me.mAccesModuleGPS = AccesGPS
        End Sub

        Public Overrides Sub Dispose()

        End Sub

        Public Overrides ReadOnly Property LicenseKey() As String
            Get
                Return mKey
            End Get
        End Property

        Public ReadOnly Property APaye() As Boolean
            Get
                Return mAPaye
            End Get
        End Property

        Public ReadOnly Property AccesModuleGPS As Déclarations.TypeAcces
            Get
                Return Me.mAccesModuleGPS
            End Get
        End Property

#Region "Lecture et écriture des licences"

        ''' <summary>
        ''' Retourne le chemin d'accés à la clé CurrentUser
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetCheminCleLicence() As String
            Return "Software\Cynorel\" + GetMajorVersion + "\Licence"
        End Function

        ''' <summary>
        ''' Lecture de la clé de license pour le module GPS
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetLicenceKeyModuleGPS() As String

            Dim CleGPS As RegistryKey
            CleGPS = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence() + "\" + "GPS")

            If CleGPS Is Nothing Then
                CleGPS = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence() + "\" + "GPS")
                CleGPS.Close()
                CleGPS = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence() + "\" + "GPS", True)
                CleGPS.SetValue("Clé", "")
            End If

            Dim value As String
            value = CStr(CleGPS.GetValue("Clé", ""))

            CleGPS.Close()
            Return value

        End Function

        ''' <summary>
        ''' Retourne l'utilisateur du licensing
        ''' </summary>
        ''' <returns>L'utilisateur</returns>
        ''' <remarks></remarks>
        Public Shared Function GetLicenceUser() As String

            Dim CLELicence As RegistryKey

            Try
                'Obtention d'un accés en lecture à la cle
                CLELicence = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence, False)

            Catch ex As Exception
                'Obtention d'un accés en lecture à la cle
                CLELicence = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence)
            End Try

            'La clé n'existe pas
            If CLELicence Is Nothing Then Return Nothing

            'lecture de la valeur
            Dim value As String
            value = CStr(CLELicence.GetValue("Utilisateur", ""))

            CLELicence.Close()
            Return value

        End Function

        ''' <summary>
        ''' Retourne le datapath du licensing
        ''' </summary>
        ''' <returns>Le datapath</returns>
        ''' <remarks></remarks>
        Public Shared Function GetDataPath() As String

            Dim CLELicence As RegistryKey

            Try
                'Obtention d'un accés en lecture à la cle
                CLELicence = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence, False)

            Catch ex As Exception
                'Obtention d'un accés en lecture à la cle
                CLELicence = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence)
            End Try

            'La clé n'existe pas
            If CLELicence Is Nothing Then Return Nothing

            'lecture de la valeur
            Dim value As String
            value = CStr(CLELicence.GetValue("DataPath", ""))

            CLELicence.Close()
            Return value

        End Function

        ''' <summary>
        ''' Enregistre le datapath du licensing
        ''' </summary>
        ''' <param name="Path">Le datapath</param>
        ''' <remarks></remarks>
        Public Shared Sub SetDataPath(ByVal Path As String)

            Dim CLELicence As RegistryKey

            'Obtention d'un accés en lecture à la cle
            Try 'On essai d'abord de créer la cle
                CLELicence = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence)
            Catch ex As Exception 'Si elle existe, ouverture en écriture
                CLELicence = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence, True)
            End Try

            CLELicence.SetValue("DataPath", Path)
            CLELicence.Close()

        End Sub

        ''' <summary>
        ''' Retourne la version majeure du produit
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetMajorVersion() As String
            Dim Version As String
            Version = Assembly.GetExecutingAssembly.GetName.Version.ToString
            Dim MV() As String = Version.Split(CChar("."))
            Return MV(0) & "." & MV(1)
        End Function

        ''' <summary>
        ''' Enregistre en clair les clés dans la Registry
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared Sub SetLicence(ByVal User As String, ByVal KeyGPS As String)

            Dim CleLicenceSelrazo As RegistryKey
            Dim CleLicenceGPS As RegistryKey

            'Accés à la branche de licensing
            Try 'On essai d'abord de créer la cle
                CleLicenceSelrazo = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence)
            Catch ex As Exception 'Si elle existe, ouverture en écriture
                CleLicenceSelrazo = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence, True)
            End Try

            'Accès à la branche de licensing  GPS
            Try 'On essai d'abord de créer la cle
                CleLicenceGPS = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence & "\" & "GPS")
            Catch ex As Exception 'Si elle existe, ouverture en écriture
                CleLicenceGPS = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence & "\" & "GPS", True)
            End Try

            'Enregistrement des valeurs
            CleLicenceSelrazo.SetValue("Utilisateur", User)
            CleLicenceSelrazo.SetValue("DateMiseAJour", Now.ToShortDateString)

            'Enregistrement des valeurs
            CleLicenceGPS.SetValue("Clé", KeyGPS)

            CleLicenceGPS.Close()
            CleLicenceSelrazo.Close()

        End Sub

        ''' <summary>
        ''' Enregiste en clair les clés dans la Regsitry
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared Sub SetLicenceGPS(ByVal KeyGPS As String)

            Dim CleLicence As RegistryKey

            'Accès à la branche de licensing GPS
            Try 'On essai d'abord de créer la cle
                CleLicence = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence & "\" & "GPS")
            Catch ex As Exception 'Si elle existe, ouverture en écriture
                CleLicence = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence & "\" & "GPS", True)
            End Try

            'Enregistrement des valeurs
            CleLicence.SetValue("Clé", KeyGPS)
            CleLicence.Close()

        End Sub

        ''' <summary>
        ''' Retourne les informations de la licence
        ''' </summary>
        ''' <returns>Un string</returns>
        ''' <remarks></remarks>
        Public Shared Function GetInfoLicence() As String

            'Récupération des informations de la licence
            Dim KeyGPS As String = GetLicenceKeyModuleGPS()

            Dim Info As String = ""

            'Récupération des informations de licence GPS
            If MyLicenceGPSProvider.IsValidModuleGPS(KeyGPS) Then
                Info = "Vous disposez d'une licence MGPTrack illimitée"
            ElseIf MyLicenceGPSProvider.IsValidEvaluationModuleGPS(KeyGPS) Then
                Info = "Vous disposez d'une licence MGPTrack d'évaluation"
            Else
                Info = "Vous ne disposez pas de licence MGP Track"
            End If

            Return Info

        End Function

        ''' <summary>
        ''' Réinitialise les licences à partir de la license
        ''' </summary> 
        ''' <remarks></remarks>
        Public Shared Sub ReInitialisationDesLicences()

            Dim KeyGPS As String = GetLicenceKeyModuleGPS()

            'Récupération des informations de licence GPS
            If MyLicenceGPSProvider.IsValidModuleGPS(KeyGPS) Then
                Déclarations.AccesModuleGPS = Déclarations.TypeAcces.Complet
            ElseIf MyLicenceGPSProvider.IsValidEvaluationModuleGPS(KeyGPS) Then
                Déclarations.AccesModuleGPS = Déclarations.TypeAcces.Evaluation
            Else
                Déclarations.AccesModuleGPS = Déclarations.TypeAcces.Restreint
            End If

        End Sub

#End Region


    End Class

#End Region

End Class
