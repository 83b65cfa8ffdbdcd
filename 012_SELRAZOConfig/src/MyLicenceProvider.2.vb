' Decides which access level the main application and its geocoding, organisation-chart and GPS
' modules receive. It does this by recomputing hash-based keys from the registered user name, the
' upper-cased machine name and the assembly's major version, then comparing them with keys stored
' under the current user's registry. GetLicense reads the stored keys through the registry helpers
' of the nested MyLicence class, runs the Is* validators and packs the outcome into a MyLicence
' object. ReInitialisationDesLicences computes a similar outcome straight into the shared
' Déclarations fields. Evaluation and grace periods are counted in days from a DateInstallation
' registry value. Keys entered through the licence dialog are only written to the registry, so
' they take effect at the next start.
Imports System.Reflection
Imports System.ComponentModel
Imports System.Security.Cryptography
Imports Microsoft.Win32


Public Class MyLicenceProvider
    Inherits LicenseProvider

    ''' <summary>
    ''' Resolves the licence as a cascade: a valid main key, then an expired date-bound key, then an
    ''' evaluation key within its 30 days, then a 15-day grace period, then Expire. The GPS level is
    ''' worked out separately and attached to whichever licence is built. Every MyLicence created
    ''' here passes True for the paid flag, so callers must rely on the access levels rather than
    ''' APaye to tell the cases apart.
    ''' </summary>
    Public Overrides Function GetLicense(ByVal context As LicenseContext, ByVal type As Type, ByVal instance As Object, ByVal allowExceptions As Boolean) As License
        'On récupère les données enregistrées dans le registre sous HKEY_CURRENT_USER\Software\[Compagnie]\[Version]\Licence
        Dim Key As String = ""
        Dim KeyOrga As String = ""
        Dim KeyGeo As String = ""
        Dim KeyGPS As String = ""
        Dim Dat As String = ""

        Try
            ' GetKey must run first because GetLicenceKey creates the licence registry key with
            ' default values when it is absent. The day counters used further down open that key
            ' for writing and call GetValue on it directly. If anything throws, the message box is
            ' shown and the strings not yet read stay empty, and empty keys fail every validator.
            Key = GetKey()
            KeyGPS = GetKeyGPS()
            KeyGeo = GetKeyGEO()
            KeyOrga = GetKeyORGA()
            Dat = MyLicence.GetLicenceDateExp()
        Catch ex As Exception
            MsgBox("Erreur de récupération des clés" & vbCrLf & ex.Message)
        End Try

        ' All flags start False, so an exception in the validation block leaves the cascade
        ' falling through to the no-licence branches.
        Dim IsValideCle, IsValideCleGeo, IsValideCleGPS, IsValideCleCAA, IsValideEval, IsCompletGPS, IsEvalGPS, IsValideCleOrga As Boolean
        IsValideCle = False
        IsValideCleGeo = False
        IsValideCleOrga = False
        IsValideCleCAA = False
        IsValideEval = False
        IsCompletGPS = False
        IsValideCleGPS = False
        IsEvalGPS = False

        Try
            ' IsValidKey accepts an unlimited key or a date-bound key whose date has not passed.
            ' IsValidCompletAvantExpiration accepts the date-bound key whatever its date. That
            ' second check therefore only changes the outcome when IsValidKey has already failed,
            ' which means the key matched but its date is past.
            IsValideCle = IsValidKey(Key, Dat)
            IsValideCleGeo = IsValidModuleGeocodage(KeyGeo)
            IsValideCleOrga = IsValidModuleOrganigramme(KeyOrga)
            IsValideCleCAA = IsValidCompletAvantExpiration(Key, Dat)
            IsValideEval = IsValidEvaluationKey(Key)
            'Nouveau gestion du module GPS
            IsCompletGPS = IsValidModuleGPS(KeyGPS)
            IsEvalGPS = IsValidEvaluationModuleGPS(KeyGPS)
        Catch ex As Exception
            MsgBox("Erreur de de validation des clés" & vbCrLf & ex.Message)
        End Try

        ' The GPS level is independent of the main key: a full GPS key wins over a GPS evaluation
        ' key, and with neither the level is Restreint. The value is passed unchanged into every
        ' MyLicence below.
        Dim AccesGPS As Déclarations.TypeAcces

        If IsCompletGPS Then
            AccesGPS = Déclarations.TypeAcces.Complet
        ElseIf IsEvalGPS Then
            AccesGPS = Déclarations.TypeAcces.Evaluation
        Else
            AccesGPS = Déclarations.TypeAcces.Restreint
        End If

        ' With a valid main key the main level is always Complet, and each of the geocoding and
        ' organisation-chart modules is Complet only if its own key matches, otherwise Evaluation.
        ' For example, a valid main key plus a valid geocoding key alone gives main Complet,
        ' geocoding Complet, organisation chart Evaluation.
        If IsValideCle Then
            'Version complete
            If IsValideCleGeo And IsValideCleOrga Then
                Return New MyLicence(Key, True, Déclarations.TypeAcces.Complet, Déclarations.TypeAcces.Complet, Déclarations.TypeAcces.Complet, AccesGPS)
            ElseIf IsValideCleGeo Then
                Return New MyLicence(Key, True, Déclarations.TypeAcces.Complet, Déclarations.TypeAcces.Complet, Déclarations.TypeAcces.Evaluation, AccesGPS)
            ElseIf IsValideCleOrga Then
                Return New MyLicence(Key, True, Déclarations.TypeAcces.Complet, Déclarations.TypeAcces.Evaluation, Déclarations.TypeAcces.Complet, AccesGPS)
            Else
                Return New MyLicence(Key, True, Déclarations.TypeAcces.Complet, Déclarations.TypeAcces.Evaluation, Déclarations.TypeAcces.Evaluation, AccesGPS)
            End If
        ElseIf IsValideCleCAA Then
            'Version complete mais expiration atteinte
            Return New MyLicence(Key, True, Déclarations.TypeAcces.Restreint, Déclarations.TypeAcces.Restreint, Déclarations.TypeAcces.Restreint, AccesGPS)
        ElseIf IsValideEval Then
            'Version d'évalutation
            Dim NBJ As Integer
            ' GetNBJEvaluation returns 30 minus the days since installation. Installed 12 days ago
            ' gives 18, which is in range, so all three levels are Evaluation. Installed 31 days
            ' ago gives -1, so the levels drop to Restreint. A future install date of 5 days ahead
            ' gives 35, also outside the range.
            NBJ = MyLicence.GetNBJEvaluation
            If NBJ >= 0 And NBJ <= 30 Then
                Return New MyLicence(Key, True, Déclarations.TypeAcces.Evaluation, Déclarations.TypeAcces.Evaluation, Déclarations.TypeAcces.Evaluation, AccesGPS)
            Else
                Return New MyLicence(Key, True, Déclarations.TypeAcces.Restreint, Déclarations.TypeAcces.Restreint, Déclarations.TypeAcces.Restreint, AccesGPS)
            End If
        ElseIf Key <> Nothing Then
            'Version d'évalutation périmer
            Dim NBJ As Integer
            ' Reached with a non-empty key that matches no pattern, because VB treats Nothing as
            ' an empty string in that comparison and an empty key goes to the final Else.
            ' GetNBJSansLicence returns 15 minus the days since installation. For example, 10 days
            ' gives 5 and Restreint, while 20 days gives -5 and Expire.
            NBJ = MyLicence.GetNBJSansLicence
            If NBJ >= 0 And NBJ <= 15 Then
                Return New MyLicence(Key, True, Déclarations.TypeAcces.Restreint, Déclarations.TypeAcces.Restreint, Déclarations.TypeAcces.Restreint, AccesGPS)
            Else
                Return New MyLicence(Key, True, Déclarations.TypeAcces.Expire, Déclarations.TypeAcces.Expire, Déclarations.TypeAcces.Expire, AccesGPS)
            End If
        Else
            'Aucune version valide
            Dim NBJ As Integer
            ' Applies the same 15-day rule as the branch above, so an empty key and an unmatched
            ' key produce identical licences.
            NBJ = MyLicence.GetNBJSansLicence
            If NBJ >= 0 And NBJ <= 15 Then
                Return New MyLicence(Key, True, Déclarations.TypeAcces.Restreint, Déclarations.TypeAcces.Restreint, Déclarations.TypeAcces.Restreint, AccesGPS)
            Else
                Return New MyLicence(Key, True, Déclarations.TypeAcces.Expire, Déclarations.TypeAcces.Expire, Déclarations.TypeAcces.Expire, AccesGPS)
            End If
        End If
    End Function

    ''' <summary>
    ''' Retourne la clé de licence du registre
    ''' </summary>
    ''' <returns>Clé de licence</returns>
    Protected Friend Function GetKey() As String
        ' Delegates to the registry reader, which also creates the licence key and its default
        ' values on first use.
        Dim str As String = MyLicence.GetLicenceKey
        Return str
    End Function

    ''' <summary>
    ''' Retourne la clé de licence pour le module GEO
    ''' </summary>
    ''' <returns>Clé de licence</returns>
    Protected Friend Function GetKeyGEO() As String
        Dim str As String = MyLicence.GetLicenceKeyModuleGeocodage()
        Return str
    End Function

    ''' <summary>
    ''' Reads the GPS module key, creating the GPS subkey with an empty key value if it does not yet
    ''' exist.
    ''' </summary>
    Protected Friend Function GetKeyGPS() As String
        Dim str As String = MyLicence.GetLicenceKeyModuleGPS()
        Return str
    End Function

    ''' <summary>
    ''' Retourne la clé de licence pour le module Organigramme
    ''' </summary>
    ''' <returns>Clé de licence</returns>
    Protected Friend Function GetKeyORGA() As String
        Dim str As String = MyLicence.GetLicenceKeyModuleOrganigramme()
        Return str
    End Function

#Region "Vérification"
    ''' <summary>
    ''' True for either kind of full key: the unlimited one bound to user, machine and version, or a
    ''' date-bound one whose expiry date is still ahead.
    ''' </summary>
    Protected Friend Shared Function IsValidKey(ByVal Key As String, ByVal DateExp As String) As Boolean
        'Vérification de la clé unique (illimité dans le temps)
        If IsValidCompletIllimite(Key) = True Then
            Return True
        End If

        If IsValidCompletExpiration(Key, DateExp) = True Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Builds the expected key from the registry user name, the upper-cased machine name and the
    ''' major version, then compares it with the stored key. A change of user name, computer name or
    ''' major version makes a previously valid key fail.
    ''' </summary>
    Public Shared Function IsValidCompletIllimite(ByVal Key As String) As Boolean
        'On verrifie que c'est une clé complete valide
        Dim UserName As String = MyLicence.GetLicenceUser & System.Environment.MachineName.ToUpper & MyLicence.GetMajorVersion()
        Dim GeneratedHash As String
        Dim GeneratedKey As String
        ' Derivation chain: SHA-1 over the text, Base64, upper case, then MD5 over that string,
        ' Base64, upper case, then NettoyeHash. The MD5 stage yields 16 bytes, so the final key is
        ' always 24 characters, and its Base64 padding "==" becomes "22".
        GeneratedHash = GenerateHash1(UserName).ToUpper
        GeneratedKey = GenerateHashDigest(GeneratedHash).ToUpper
        GeneratedKey = NettoyeHash(GeneratedKey)

        ' VB compares a string with Nothing as if it were empty, so an empty stored key is
        ' rejected here before the equality test.
        If GeneratedKey <> Nothing And Key <> Nothing Then
            If GeneratedKey = Key Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same derivation as the unlimited main key, with a fixed module suffix appended to the input.
    ''' Because of the suffix, a geocoding key can never equal the main key or another module's key.
    ''' </summary>
    Public Shared Function IsValidModuleGeocodage(ByVal Key As String) As Boolean
        'On verrifie que c'est une clé complete valide
        Dim UserName As String = MyLicence.GetLicenceUser & System.Environment.MachineName.ToUpper & MyLicence.GetMajorVersion() & "SELRAZO.Geocodage"
        Dim GeneratedHash As String
        Dim GeneratedKey As String
        GeneratedHash = GenerateHash1(UserName).ToUpper
        GeneratedKey = GenerateHashDigest(GeneratedHash).ToUpper
        GeneratedKey = NettoyeHash(GeneratedKey)

        If GeneratedKey <> Nothing And Key <> Nothing Then
            If GeneratedKey = Key Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Full GPS key: identical chain with its own fixed suffix.
    ''' </summary>
    Public Shared Function IsValidModuleGPS(ByVal Key As String) As Boolean
        'On verrifie que c'est une clé complete valide
        Dim UserName As String = MyLicence.GetLicenceUser & System.Environment.MachineName.ToUpper & MyLicence.GetMajorVersion() & "SELRAZO.GPS"
        Dim GeneratedHash As String
        Dim GeneratedKey As String
        GeneratedHash = GenerateHash1(UserName).ToUpper
        GeneratedKey = GenerateHashDigest(GeneratedHash).ToUpper
        GeneratedKey = NettoyeHash(GeneratedKey)

        If GeneratedKey <> Nothing And Key <> Nothing Then
            If GeneratedKey = Key Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Takes the user name and major version from MyLicenceGPSProvider.MyLicenceGPS instead of
    ''' MyLicence, so the result depends on what that class reads. A distinct evaluation suffix
    ''' keeps this key different from the full GPS key.
    ''' </summary>
    Public Shared Function IsValidEvaluationModuleGPS(ByVal Key As String) As Boolean
        'On verrifie que c'est une clé d'évaluation GPS valide
        Dim UserName As String = MyLicenceGPSProvider.MyLicenceGPS.GetLicenceUser & System.Environment.MachineName.ToUpper & MyLicenceGPSProvider.MyLicenceGPS.GetMajorVersion() & "SELRAZO.GPS_EVAL"
        Dim GeneratedHash As String
        Dim GeneratedKey As String
        GeneratedHash = GenerateHash1(UserName).ToUpper
        GeneratedKey = GenerateHashDigest(GeneratedHash).ToUpper
        GeneratedKey = NettoyeHash(GeneratedKey)

        If GeneratedKey <> Nothing And Key <> Nothing Then
            If GeneratedKey = Key Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Organisation-chart key: identical chain with its own fixed suffix.
    ''' </summary>
    Public Shared Function IsValidModuleOrganigramme(ByVal Key As String) As Boolean
        'On verrifie que c'est une clé complete valide
        Dim UserName As String = MyLicence.GetLicenceUser & System.Environment.MachineName.ToUpper & MyLicence.GetMajorVersion() & "SELRAZO.Projet"
        Dim GeneratedHash As String
        Dim GeneratedKey As String
        GeneratedHash = GenerateHash1(UserName).ToUpper
        GeneratedKey = GenerateHashDigest(GeneratedHash).ToUpper
        GeneratedKey = NettoyeHash(GeneratedKey)

        If GeneratedKey <> Nothing And Key <> Nothing Then
            If GeneratedKey = Key Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The stored expiry date is part of the hashed input, so the key and the date must match each
    ''' other. Editing the date alone invalidates the key.
    ''' </summary>
    Protected Friend Shared Function IsValidCompletExpiration(ByVal Key As String, ByVal DateExp As String) As Boolean
        Dim Dat As System.DateTime

        Try
            ' DateTime.Parse uses the current culture; an empty or unreadable value throws and the
            ' catch returns False. A date-only string parses to midnight, so the key already fails
            ' at any moment of its expiry day.
            Dat = System.DateTime.Parse(DateExp)
            'Verification que la date n'est pas passé
            If Dat < System.DateTime.Now Then Return False
        Catch ex As Exception
            'Si elle ne peut pas la lire, on ne donne pas le bénéfice de l'illimité
            Return False
        End Try

        'On verrifie que le reciproque est vraie entre la clé et la date d'expiration
        Dim UserName As String = MyLicence.GetLicenceUser & System.Environment.MachineName.ToUpper & MyLicence.GetMajorVersion() & Dat.ToShortDateString
        ' The date is re-formatted with ToShortDateString under the current culture before
        ' hashing. The key therefore only matches while that text equals the one used when the key
        ' was generated.
        Dim GeneratedHash As String
        Dim GeneratedKey As String
        GeneratedHash = GenerateHash1(UserName).ToUpper
        GeneratedKey = GenerateHashDigest(GeneratedHash).ToUpper
        GeneratedKey = NettoyeHash(GeneratedKey)

        If GeneratedKey <> Nothing And Key <> Nothing Then
            If GeneratedKey = Key Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same key and date pairing as IsValidCompletExpiration but without the date-in-the-past test.
    ''' It is true for a date-bound key both before and after expiry, and the callers use it to tell
    ''' a date-bound key from an unlimited one.
    ''' </summary>
    Protected Friend Shared Function IsValidCompletAvantExpiration(ByVal Key As String, ByVal DateExp As String) As Boolean
        Dim Dat As System.DateTime

        Try
            Dat = System.DateTime.Parse(DateExp)
        Catch ex As Exception
            'Si elle ne peut pas la lire, on ne donne pas le bénéfice de l'illimité
            Return False
        End Try

        'On verrifie que le reciproque est vraie entre la clé et la date d'expiration
        Dim UserName As String = MyLicence.GetLicenceUser & System.Environment.MachineName.ToUpper & MyLicence.GetMajorVersion() & Dat.ToShortDateString
        Dim GeneratedHash As String
        Dim GeneratedKey As String
        GeneratedHash = GenerateHash1(UserName).ToUpper
        GeneratedKey = GenerateHashDigest(GeneratedHash).ToUpper
        GeneratedKey = NettoyeHash(GeneratedKey)

        If GeneratedKey <> Nothing And Key <> Nothing Then
            If GeneratedKey = Key Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Uses the same input as the unlimited key but applies the hashes in reverse order: MD5 first,
    ''' then SHA-1. The output therefore differs from the full key, and after cleaning it is 28
    ''' characters ending in "2".
    ''' </summary>
    Protected Friend Shared Function IsValidEvaluationKey(ByVal Key As String) As Boolean
        'On verrifie que c'est une clé d'évaluation valide
        Dim UserName As String = MyLicence.GetLicenceUser & System.Environment.MachineName.ToUpper & MyLicence.GetMajorVersion()
        Dim GeneratedHash As String
        Dim GeneratedKey As String
        GeneratedHash = GenerateHashDigest(UserName).ToUpper
        GeneratedKey = GenerateHash1(GeneratedHash).ToUpper
        GeneratedKey = NettoyeHash(GeneratedKey)

        If GeneratedKey <> Nothing And Key <> Nothing Then
            ' StartsWith accepts any leading part of the generated string, so a stored key shorter
            ' than 28 characters still matches if it is a prefix. An empty key never reaches this
            ' test.
            If GeneratedKey.StartsWith(Key) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

        Return False
    End Function

#End Region

    ''' <summary>
    ''' Rewrites the Base64 output after upper-casing: zero becomes the letter O, and "/", "=" and
    ''' "+" become 1, 2 and 3. For example "A0/=" becomes "AO12". Because this runs on the generated
    ''' value only, stored keys must already be in this cleaned form to compare equal.
    ''' </summary>
    Private Shared Function NettoyeHash(ByVal Str As String) As String
        Str = Str.Replace("0", "O")
        Str = Str.Replace("/", "1")
        Str = Str.Replace("=", "2")
        Str = Str.Replace("+", "3")
        Return Str
    End Function


    ''' <summary>
    ''' Encodes the text with UTF-7 and hashes it with SHA-1. The 20-byte digest gives 28 Base64
    ''' characters ending in one "=".
    ''' </summary>
    Private Shared Function GenerateHash1(ByVal strSource As String) As String
        Dim encode As New System.Text.UTF7Encoding()
        Dim message() As [Byte] = encode.GetBytes(strSource)
        Dim Sha1Hash As New System.Security.Cryptography.SHA1CryptoServiceProvider()
        ' The digest is stored in the shared hash field rather than a local, so the field holds
        ' whatever the most recent hash call produced.
        hash = Sha1Hash.ComputeHash(message)
        Return Convert.ToBase64String(hash)
    End Function
    ''' <summary>
    ''' Written by both GenerateHash1 and GenerateHashDigest; after a validator runs it holds the
    ''' bytes of its last stage.
    ''' </summary>
    Public Shared hash() As Byte
    ''' <summary>
    ''' Encodes the text with UTF-8 and hashes it with MD5. The 16-byte digest gives 24 Base64
    ''' characters ending in "==", which NettoyeHash turns into "22".
    ''' </summary>
    Private Shared Function GenerateHashDigest(ByVal strSource As String) As String
        Dim encode As New System.Text.UTF8Encoding()
        Dim message() As [Byte] = encode.GetBytes(strSource)
        Dim MD5Hash As New System.Security.Cryptography.MD5CryptoServiceProvider()
        hash = MD5Hash.ComputeHash(message)

        Return Convert.ToBase64String(hash)
    End Function

#Region "Licence"

    ''' <summary>
    ''' Optional shared callback. When set, SendMessageLicence forwards to it and shows no message
    ''' box of its own.
    ''' </summary>
    Public Shared MessageLicence As MessageLicenceCallbackDelegate

    'Declaration du delegate de l'evenement 
    Public Delegate Sub MessageLicenceCallbackDelegate(ByVal CheckComplet As Boolean, ByVal TypeAcces As Déclarations.TypeAcces)

    ''' <summary>
    ''' Without a callback there are two message boxes. With CheckComplet True, any level other than
    ''' Complet shows the limited-version message. With CheckComplet False, only levels that are
    ''' neither Complet nor Evaluation show the access-denied message. Evaluation with CheckComplet
    ''' False passes silently.
    ''' </summary>
    Public Shared Sub SendMessageLicence(ByVal CheckComplet As Boolean, ByVal TypeAcces As Déclarations.TypeAcces)
        If Not MessageLicence Is Nothing Then
            MessageLicence(CheckComplet, TypeAcces)
        ElseIf CheckComplet And (TypeAcces <> Déclarations.TypeAcces.Complet) Then
            MsgBox("Vous disposez d'une version limitée du module GPS." & vbCrLf & vbCrLf & "Pour pouvoir accéder à cette fonctionalité, vous devez acquérir" & vbCrLf & "la version complète. Pour plus d'information, contactez editeur.example" & vbCrLf & vbCrLf & "à l'adresse suivante : contact@editeur.example ou bien appelez le 01 23 45 67 89.", MsgBoxStyle.Exclamation, "Version limitée")
        ElseIf Not (TypeAcces = Déclarations.TypeAcces.Complet Or TypeAcces = Déclarations.TypeAcces.Evaluation) Then
            MsgBox("Votre version du module GPS ne permet pas d'accèder à cette fonctionalité" & vbCrLf & vbCrLf & "Si vous n'avez jamais eu de version d'évaluation, demandez-la à" & vbCrLf & "contact@editeur.example" & vbCrLf & vbCrLf & "Pour plus d'information, contactez editeur.example" & vbCrLf & vbCrLf & "à l'adresse suivante : contact@editeur.example ou bien appelez le 01 23 45 67 89.", MsgBoxStyle.Exclamation, "Version limitée")
        End If
    End Sub

    ''' <summary>
    ''' License subclass returned by GetLicense, carrying the stored key, the paid flag and four
    ''' access levels that cannot change after construction. Its shared members hold the registry
    ''' access, the day counters and the licence-entry dialog flow that the outer class relies on.
    ''' </summary>
    Public Class MyLicence
        Inherits License
        Private mKey As String
        Private mAPaye As Boolean
        Private mIsGeocodage As Boolean
        Private mIsOrganigramme As Boolean
        ''' <summary>
        ''' Raised by SetLicence when the dialog reports IsPGM. It passes the dialog's PGM text with
        ''' Silent False and Forced True, and handlers must subscribe on the class because the event
        ''' is Shared.
        ''' </summary>
        Public Shared Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)

        'Construction de l'objet Licence
        Sub New(ByVal Key As String, ByVal bAPaye As Boolean, ByVal AccesSELRAZO As Déclarations.TypeAcces, ByVal AccesGEO As Déclarations.TypeAcces, ByVal AccesORGA As Déclarations.TypeAcces, ByVal AccesGPS As Déclarations.TypeAcces)
            ' Copies every argument. The access fields are declared with Restreint as their
            ' initial value, but this constructor is the only one and always overwrites them.
            mKey = Key
            mAPaye = bAPaye
            mAccesCynorel = AccesSELRAZO
            mAccesModuleGeocodage = AccesGEO
            mAccesModuleOrganigramme = AccesORGA
            mAccesModuleGPS = AccesGPS
        End Sub

        ''' <summary>
        ''' Holds no unmanaged or registry resources, so there is nothing to release.
        ''' </summary>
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
        ''' <summary>
        ''' Initial values only matter before the constructor body runs, because the constructor
        ''' assigns all four fields.
        ''' </summary>
        Private mAccesModuleOrganigramme As Déclarations.TypeAcces = Déclarations.TypeAcces.Restreint
        Private mAccesModuleGeocodage As Déclarations.TypeAcces = Déclarations.TypeAcces.Restreint
        Private mAccesCynorel As Déclarations.TypeAcces = Déclarations.TypeAcces.Restreint
        Private mAccesModuleGPS As Déclarations.TypeAcces = Déclarations.TypeAcces.Restreint

        Public ReadOnly Property AccesCynorel() As Déclarations.TypeAcces
            Get
                Return mAccesCynorel
            End Get
        End Property

        Public ReadOnly Property AccesModuleGeocodage() As Déclarations.TypeAcces
            Get
                Return mAccesModuleGeocodage
            End Get
        End Property

        Public ReadOnly Property AccesModuleOrganigramme() As Déclarations.TypeAcces
            Get
                Return mAccesModuleOrganigramme
            End Get
        End Property

        Public ReadOnly Property AccesModuleGPS() As Déclarations.TypeAcces
            Get
                Return mAccesModuleGPS
            End Get
        End Property

        ''' <summary>
        ''' Shows the licence dialog according to the shared main access level in Déclarations, not
        ''' according to any MyLicence instance. Expire, Evaluation and Restreint load an embedded
        ''' RTF text and fall through to the common dialog at the end. Complet returns early.
        ''' CompletLimite either handles its own dialog or falls through. With IsLoad True, only the
        ''' two full-licence levels return silently; the others still show the dialog at load.
        ''' </summary>
        Public Shared Sub SetLicence(ByVal IsLoad As Boolean)
            Dim Saisie As SaisieLicence
            Saisie = New SaisieLicence

            If Déclarations.AccesCynorel = Déclarations.TypeAcces.Expire Then
                'Expiration sans licence
                'Affichage du fichier LicenceExpire.rtf
                Dim myAssembly As Reflection.Assembly
                myAssembly = Reflection.Assembly.GetExecutingAssembly()
                ' The resource name must match the embedded resource exactly;
                ' GetManifestResourceStream returns Nothing for an unknown name, and the
                ' StreamReader constructor then throws.
                Dim read As New System.IO.StreamReader(myAssembly.GetManifestResourceStream("SELRAZO.Config.LicenceExpire.rtf"))
                Dim TextLicence As String = ""
                TextLicence += read.ReadToEnd
                read.Close()
                Saisie.RT.Rtf = TextLicence
            ElseIf Déclarations.AccesCynorel = Déclarations.TypeAcces.Evaluation Then
                'Evaluation avec licence
                Dim NBJ As Integer
                ' Remaining evaluation days, computed as 30 minus the days since installation, to
                ' be written into the text below.
                NBJ = GetNBJEvaluation()

                'Affichage du fichier AvecLicenceEvaluation.rtf
                Dim myAssembly As Reflection.Assembly
                myAssembly = Reflection.Assembly.GetExecutingAssembly()
                Dim read As New System.IO.StreamReader(myAssembly.GetManifestResourceStream("SELRAZO.Config.AvecLicenceEvaluation.rtf"))
                Dim TextLicence As String = ""
                TextLicence += read.ReadToEnd
                read.Close()
                Saisie.RT.Rtf = TextLicence
                ' RT.Find returns the position of the "&NBJ" marker or -1. The four marker
                ' characters are selected and replaced by the day count, and text without the
                ' marker is left as is.
                Dim T As Integer = Saisie.RT.Find("&NBJ")
                If T > -1 Then
                    Saisie.RT.SelectionStart = T
                    Saisie.RT.SelectionLength = 4
                    Saisie.RT.SelectedText = NBJ.ToString
                End If
            ElseIf Déclarations.AccesCynorel = Déclarations.TypeAcces.Restreint Then
                'Sans licence
                Dim NBJ As Integer
                ' Remaining grace days, computed as 15 minus the days since installation; the
                ' value can be negative once the grace period is over.
                NBJ = GetNBJSansLicence()

                'Affichage du fichier SansLicence.rtf
                Dim myAssembly As Reflection.Assembly
                myAssembly = Reflection.Assembly.GetExecutingAssembly()
                Dim read As New System.IO.StreamReader(myAssembly.GetManifestResourceStream("SELRAZO.Config.SansLicence.rtf"))
                Dim TextLicence As String = ""
                TextLicence += read.ReadToEnd
                read.Close()
                Saisie.RT.Rtf = TextLicence
                Dim T As Integer = Saisie.RT.Find("&NBJ")
                If T > -1 Then
                    Saisie.RT.SelectionStart = T
                    Saisie.RT.SelectionLength = 4
                    Saisie.RT.SelectedText = NBJ.ToString
                End If
            ElseIf Déclarations.AccesCynorel = Déclarations.TypeAcces.Complet Then
                'Version complète
                If IsLoad Then
                    ' At load time a full licence needs no prompt.
                    Exit Sub
                ElseIf Déclarations.AccesModuleGeocodage = Déclarations.TypeAcces.Evaluation Or Déclarations.AccesModuleGPS = Déclarations.TypeAcces.Evaluation Then
                    ' The dialog is offered only while geocoding or GPS is still at Evaluation, so
                    ' a module key can be added. With both modules full, the user only gets the
                    ' already-complete message.
                    Saisie.RT.Text = GetInfoLicence()
                    If Saisie.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        ' IsPGM diverts the dialog text to the Compile event instead of saving any
                        ' key.
                        If Saisie.IsPGM Then
                            RaiseEvent Compile(Saisie.PGM.Text, False, True)
                        Else
                            If Saisie.IsValideLicenceGEOCODAGE Then
                                SetLicenceGEOCODAGE(Saisie.GetNumeroDeLicenceGEOCODAGE)
                            End If
                            If Saisie.IsValideLicenceGPS Then
                                SetLicenceGPS(Saisie.GetNumeroDeLicenceGPS)
                            End If
                        End If
                        ' Nothing is re-evaluated here; the registry is updated and the new levels
                        ' apply only when the licence is read again.
                        MsgBox("Vos informations ont été prises en compte et seront effectives au prochain démarrage.", MsgBoxStyle.Information, "Licence")
                    End If
                    Saisie.Close()
                    Exit Sub
                Else
                    MsgBox("Vous disposez déjà de la version complète !", vbInformation, "")
                    Saisie.Close()
                    Exit Sub
                End If
            ElseIf Déclarations.AccesCynorel = Déclarations.TypeAcces.CompletLimite Then
                ' CompletLimite is the level ReInitialisationDesLicences gives a valid date-bound
                ' key.
                If IsLoad Then
                    'Si c'est le chargement, on ne vas pas plus loin
                    Exit Sub
                ElseIf Déclarations.AccesModuleGeocodage = Déclarations.TypeAcces.Evaluation Then
                    'Si on a uniquement l'autorisation de configuration
                    Saisie.RT.Text = GetInfoLicence()
                    ' Geocoding still at Evaluation: the user confirms before the dialog opens,
                    ' and this branch saves and returns itself instead of reaching the common
                    ' dialog.
                    If MsgBox("Vous disposez déjà d'une version complète limitée sans le module de géocodage !" & vbCrLf & "Voulez-vous modifier vos informations de licence ?", MsgBoxStyle.OkCancel, "Licence") = MsgBoxResult.Ok Then
                        'Si oui, on lance la configuration
                        If Saisie.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            If Saisie.IsPGM Then
                                'PGM Secret
                                RaiseEvent Compile(Saisie.PGM.Text, False, True)
                            Else
                                If Saisie.IsValideLicence Then
                                    ' The organisation-chart key is passed as an empty string, and
                                    ' the six-argument SetLicence skips empty keys, so the stored
                                    ' organisation key is kept.
                                    SetLicence(Saisie.User.Text, Saisie.GetNumeroDeLicence, Saisie.GetNumeroDeLicenceGEOCODAGE, "", Saisie.DateExp.Text, Saisie.GetNumeroDeLicenceGPS)
                                    MsgBox("Vos informations ont été prises en compte et seront effectives au prochain démarrage.", MsgBoxStyle.Information, "Licence")
                                ElseIf Saisie.IsValideLicenceGEOCODAGE Or Saisie.IsValideLicenceGPS Then
                                    If Saisie.IsValideLicenceGEOCODAGE Then
                                        SetLicenceGEOCODAGE(Saisie.GetNumeroDeLicenceGEOCODAGE)
                                    End If
                                    If Saisie.IsValideLicenceGPS Then
                                        SetLicenceGPS(Saisie.GetNumeroDeLicenceGPS)
                                    End If
                                    MsgBox("Vos informations ont été prises en compte et seront effectives au prochain démarrage.", MsgBoxStyle.Information, "Licence")
                                End If
                            End If
                            ' The checkbox means "do not show", so its inverse is stored and the
                            ' configuration is saved only when the dialog returns OK.
                            Déclarations.CONFIG.GENERAL.IsAfficheLicence = Not (Saisie.IsAfficheLicence.Checked)
                            ClasseCONFIG.Save()
                        End If
                        Saisie.Close()
                        Exit Sub
                    Else
                        Saisie.Close()
                        Exit Sub
                    End If

                ElseIf MsgBox("Vous disposez déjà d'une version complète limitée !" & vbCrLf & "Voulez-vous modifier vos informations de licence ?", MsgBoxStyle.OkCancel, "Licence") = MsgBoxResult.Cancel Then
                    Saisie.Close()
                    Exit Sub
                Else
                    ' Confirmed without geocoding at Evaluation: the current licence summary is
                    ' placed in the dialog and execution continues to the common dialog below.
                    Saisie.RT.Text = GetInfoLicence()
                End If
            End If


            ' In Evaluation the checkbox reflects the inverse of the stored setting. In Restreint
            ' it is unchecked and hidden, so saving after OK always stores True and the dialog
            ' keeps appearing.
            If Déclarations.AccesCynorel = Déclarations.TypeAcces.Evaluation Then
                Saisie.IsAfficheLicence.Checked = Not (Déclarations.CONFIG.GENERAL.IsAfficheLicence)
            ElseIf Déclarations.AccesCynorel = Déclarations.TypeAcces.Restreint Then
                Saisie.IsAfficheLicence.Checked = False
                Saisie.IsAfficheLicence.Visible = False
            End If

            ' Common dialog for every branch that did not return above; its save logic mirrors the
            ' CompletLimite branch.
            If Saisie.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If Saisie.IsPGM Then
                    'PGM Secret
                    RaiseEvent Compile(Saisie.PGM.Text, False, True)
                Else
                    If Saisie.IsValideLicence Then
                        SetLicence(Saisie.User.Text, Saisie.GetNumeroDeLicence, Saisie.GetNumeroDeLicenceGEOCODAGE, "", Saisie.DateExp.Text, Saisie.GetNumeroDeLicenceGPS)
                        MsgBox("Vos informations ont été prises en compte et seront effectives au prochain démarrage.", MsgBoxStyle.Information, "Licence")
                    ElseIf Saisie.IsValideLicenceGEOCODAGE Or Saisie.IsValideLicenceGPS Then
                        If Saisie.IsValideLicenceGEOCODAGE Then
                            SetLicenceGEOCODAGE(Saisie.GetNumeroDeLicenceGEOCODAGE)
                        End If
                        If Saisie.IsValideLicenceGPS Then
                            SetLicenceGPS(Saisie.GetNumeroDeLicenceGPS)
                        End If
                        MsgBox("Vos informations ont été prises en compte et seront effectives au prochain démarrage.", MsgBoxStyle.Information, "Licence")
                    End If
                End If
                Déclarations.CONFIG.GENERAL.IsAfficheLicence = Not (Saisie.IsAfficheLicence.Checked)
                ClasseCONFIG.Save()
            End If
            Saisie.Close()
        End Sub

        Public Shared Function GetCheminCleLicence() As String
            ' Registry path below the current user's Software key; the major version is part of
            ' it. Each major version therefore has its own keys and install date, and a new
            ' version starts with no stored licence.
            Return "Software\Cynorel\" & GetMajorVersion() & "\Licence"
        End Function

        ''' <summary>
        ''' Days left in the 30-day evaluation: 30 minus the whole days elapsed since
        ''' DateInstallation. It expects the licence key to exist already, because OpenSubKey
        ''' returns Nothing otherwise.
        ''' </summary>
        Public Shared Function GetNBJEvaluation() As Integer
            Dim Dat As System.DateTime
            Dim SubKy As RegistryKey
            SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence, True)
            Try
                ' An absent or unreadable install date makes Parse throw. Today's date is then
                ' written in long form and read back, so the first call starts the countdown at
                ' 30.
                Dat = System.DateTime.Parse(SubKy.GetValue("DateInstallation"))
            Catch ex As Exception
                SubKy.SetValue("DateInstallation", Now.ToLongDateString)
                Dat = System.DateTime.Parse(SubKy.GetValue("DateInstallation"))
            End Try
            SubKy.Close()

            Dim NJ As Integer
            Dim DateDuJour As System.DateTime = Now
            ' If DateDiff throws, NJ stays at -15 and the function returns 45. That value is
            ' outside 0 to 30, so callers treat it as an ended evaluation.
            NJ = -15
            Try
                ' The FirstDayOfWeek and FirstWeekOfYear arguments only affect week intervals;
                ' with DateInterval.Day the result is the day difference between the two dates.
                NJ = DateDiff(DateInterval.Day, Dat, DateDuJour, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
            Catch ex As Exception
                MsgBox("Erreur de récupération de la date d'installation")
            End Try
            Return 30 - NJ
        End Function

        ''' <summary>
        ''' Same computation as GetNBJEvaluation with a 15-day window. The -15 fallback yields 30,
        ''' which the 0 to 15 range test treats as expired.
        ''' </summary>
        Public Shared Function GetNBJSansLicence() As Integer
            Dim Dat As System.DateTime
            Dim SubKy As RegistryKey
            SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence, True)
            Try
                Dat = System.DateTime.Parse(SubKy.GetValue("DateInstallation"))
            Catch ex As Exception
                SubKy.SetValue("DateInstallation", Now.ToLongDateString)
                Dat = System.DateTime.Parse(SubKy.GetValue("DateInstallation"))
            End Try
            SubKy.Close()

            Dim NJ As Integer
            Dim DateDuJour As System.DateTime = Now
            NJ = -15
            Try
                NJ = DateDiff(DateInterval.Day, Dat, DateDuJour, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
            Catch ex As Exception
                MsgBox("Erreur de récupération de la date d'installation")
            End Try
            Return 15 - NJ
        End Function

        ''' <summary>
        ''' Reads the stored main key and makes sure the registry holds a usable starting state. A
        ''' missing key is created with empty user, key and data path and today's date for expiry,
        ''' installation and update. An existing key with an empty install date gets those three
        ''' dates set to today.
        ''' </summary>
        Public Shared Function GetLicenceKey() As String
            Dim SubKy As RegistryKey
            Dim DateInstallation As String
            SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence, True)
            If SubKy Is Nothing Then
                MsgBox("La clé n'est pas trouvé, elle est donc réinitialisée")
                ' CreateSubKey builds the whole path, including the vendor key that is reopened
                ' next. That is why the parent OpenSubKey below finds it.
                SubKy = Registry.CurrentUser.CreateSubKey(MyLicence.GetCheminCleLicence)
                SubKy.Close()

                SubKy = Registry.CurrentUser.OpenSubKey("Software\Cynorel", True)
                SubKy.SetValue("PathMAJ", "")
                SubKy.Close()

                ' CreateSubKey's result is closed above, so the key is reopened writable here to
                ' store the defaults.
                SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence, True)

                SubKy.SetValue("Utilisateur", "")
                SubKy.SetValue("Clé", "")
                SubKy.SetValue("DateExp", Now.ToShortDateString)
                SubKy.SetValue("DateInstallation", Now.ToShortDateString)
                SubKy.SetValue("DateMiseAJour", Now.ToShortDateString)
                SubKy.SetValue("DataPath", "")
            Else
                DateInstallation = SubKy.GetValue("DateInstallation", "")
                If DateInstallation = "" Then
                    SubKy.SetValue("DateInstallation", Now.ToShortDateString)
                    SubKy.SetValue("DateExp", Now.ToShortDateString)
                    SubKy.SetValue("DateMiseAJour", Now.ToShortDateString)
                End If
            End If

            ' Returns an empty string when no key value is stored.
            Dim Str As String = SubKy.GetValue("Clé", "")
            SubKy.Close()
            Return Str
        End Function

        Public Shared Function GetLicenceKeyModuleGPS() As String
            Dim SubKy As RegistryKey
            ' Opened read-only first. Only when the subkey is missing is it created, reopened
            ' writable and given an empty key value, so later reads always find the value.
            SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence & "\GPS")
            If SubKy Is Nothing Then
                SubKy = Registry.CurrentUser.CreateSubKey(MyLicence.GetCheminCleLicence & "\GPS")
                SubKy.Close()
                SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence & "\GPS", True)
                SubKy.SetValue("Clé", "")
            End If

            Dim Str As String = SubKy.GetValue("Clé", "")
            SubKy.Close()
            Return Str
        End Function

        ''' <summary>
        ''' Same create-on-missing pattern as the GPS key, for the geocoding subkey.
        ''' </summary>
        Public Shared Function GetLicenceKeyModuleGeocodage() As String
            Dim SubKy As RegistryKey
            SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence & "\Geocodage")
            If SubKy Is Nothing Then
                SubKy = Registry.CurrentUser.CreateSubKey(MyLicence.GetCheminCleLicence & "\Geocodage")
                SubKy.Close()
                SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence & "\Geocodage", True)
                SubKy.SetValue("Clé", "")
            End If

            Dim Str As String = SubKy.GetValue("Clé", "")
            SubKy.Close()
            Return Str
        End Function

        ''' <summary>
        ''' Same create-on-missing pattern, for the organisation-chart subkey.
        ''' </summary>
        Public Shared Function GetLicenceKeyModuleOrganigramme() As String
            Dim SubKy As RegistryKey
            SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence & "\Organigramme")
            If SubKy Is Nothing Then
                SubKy = Registry.CurrentUser.CreateSubKey(MyLicence.GetCheminCleLicence & "\Organigramme")
                SubKy.Close()
                SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence & "\Organigramme", True)
                SubKy.SetValue("Clé", "")
            End If

            Dim Str As String = SubKy.GetValue("Clé", "")
            SubKy.Close()
            Return Str
        End Function

        ''' <summary>
        ''' Returns Nothing when the licence key does not exist. The validators concatenate the
        ''' result with &amp;, which treats Nothing as empty, so hashing still proceeds.
        ''' </summary>
        Public Shared Function GetLicenceUser() As String
            Dim SubKy As RegistryKey
            Try
                SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence, False)
            Catch ex As Exception
                SubKy = Registry.CurrentUser.CreateSubKey(MyLicence.GetCheminCleLicence)
            End Try


            If SubKy Is Nothing Then
                Return Nothing
            Else
                Dim Str As String = SubKy.GetValue("Utilisateur", "")
                SubKy.Close()
                Return Str
            End If
        End Function

        ''' <summary>
        ''' Same read-only pattern as GetLicenceUser, returning Nothing without a licence key and an
        ''' empty string without a stored path.
        ''' </summary>
        Public Shared Function GetDataPath() As String
            Dim SubKy As RegistryKey
            Try
                SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence, False)
            Catch ex As Exception
                SubKy = Registry.CurrentUser.CreateSubKey(MyLicence.GetCheminCleLicence)
            End Try


            If SubKy Is Nothing Then
                Return Nothing
            Else
                Dim Str As String = SubKy.GetValue("DataPath", "")
                SubKy.Close()
                Return Str
            End If
        End Function

        ''' <summary>
        ''' CreateSubKey opens an existing key or creates it, writable in both cases; OpenSubKey is
        ''' only the fallback if creation throws.
        ''' </summary>
        Public Shared Sub SetDataPath(ByVal Path As String)
            Dim SubKy As RegistryKey
            Try
                SubKy = Registry.CurrentUser.CreateSubKey(MyLicence.GetCheminCleLicence)
            Catch ex As Exception
                SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence, True)
            End Try
            SubKy.SetValue("DataPath", Path)
            SubKy.Close()

        End Sub

        ''' <summary>
        ''' Keeps the first two dot-separated parts of the executing assembly's version. Both the
        ''' key derivation and the registry path use this value, so changing either of those two
        ''' parts invalidates all stored keys.
        ''' </summary>
        Public Shared Function GetMajorVersion() As String
            Dim VersionStr As String
            VersionStr = System.Reflection.Assembly.GetExecutingAssembly.GetName().Version.ToString

            Dim tVersion() As String
            tVersion = VersionStr.Split("."c)
            Return tVersion(0) & "." & tVersion(1)
        End Function

        ''' <summary>
        ''' Returns the stored expiry text unparsed. Callers parse it themselves, and an empty value
        ''' fails their parse and their date-bound checks.
        ''' </summary>
        Public Shared Function GetLicenceDateExp() As String
            Dim SubKy As RegistryKey
            Try
                SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence, False)
            Catch ex As Exception
                SubKy = Registry.CurrentUser.CreateSubKey(MyLicence.GetCheminCleLicence)
            End Try

            If SubKy Is Nothing Then
                Return Nothing
            Else
                Dim Str As String = SubKy.GetValue("DateExp", "")
                SubKy.Close()
                Return Str
            End If
        End Function

        ''' <summary>
        ''' Writes a new licence. The user name is always overwritten, while each key is written
        ''' only when non-empty, so passing an empty string keeps the existing value.
        ''' </summary>
        Public Shared Sub SetLicence(ByVal User As String, ByVal Key As String, ByVal KeyGEO As String, ByVal KeyOrga As String, ByVal DateExp As String, ByVal KeyGPS As String)
            Dim SubKy, SubKyORGA, SubKyGPS, SubKyGEO As RegistryKey
            Try
                SubKy = Registry.CurrentUser.CreateSubKey(MyLicence.GetCheminCleLicence)
            Catch ex As Exception
                SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence, True)
            End Try
            Try
                SubKyORGA = Registry.CurrentUser.CreateSubKey(MyLicence.GetCheminCleLicence & "\Organigramme")
            Catch ex As Exception
                SubKyORGA = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence & "\Organigramme", True)
            End Try
            Try
                SubKyGPS = Registry.CurrentUser.CreateSubKey(MyLicence.GetCheminCleLicence & "\GPS")
            Catch ex As Exception
                SubKyGPS = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence & "\GPS", True)
            End Try
            Try
                SubKyGEO = Registry.CurrentUser.CreateSubKey(MyLicence.GetCheminCleLicence & "\Geocodage")
            Catch ex As Exception
                SubKyGEO = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence & "\Geocodage", True)
            End Try


            ' An expiry text that does not parse is replaced by today, so a date-bound key stored
            ' this way only matches if it was generated for today's date.
            Dim Dat As System.DateTime
            Dat = Now
            Try
                Dat = System.DateTime.Parse(DateExp)
            Catch ex As Exception
                Dat = Now
            End Try

            SubKy.SetValue("Utilisateur", User)
            ' Saving a new main key also resets DateInstallation to today, which restarts the
            ' 30-day evaluation and 15-day grace counters.
            If Key <> "" Then
                SubKy.SetValue("Clé", Key)
                SubKy.SetValue("DateExp", Dat.ToShortDateString)
                SubKy.SetValue("DateInstallation", Now.ToShortDateString)
                SubKy.SetValue("DateMiseAJour", Now.ToShortDateString)
            End If

            If KeyGEO <> "" Then
                SubKyGEO.SetValue("Clé", KeyGEO)
            End If
            If KeyOrga <> "" Then
                SubKyORGA.SetValue("Clé", KeyOrga)
            End If
            If KeyGPS <> "" Then
                SubKyGPS.SetValue("Clé", KeyGPS)
            End If

            SubKy.Close()
            SubKyGEO.Close()
            SubKyORGA.Close()
            SubKyGPS.Close()
        End Sub

        ''' <summary>
        ''' Overwrites the user name and main key only, leaving all dates and module keys untouched,
        ''' and writes the key even when it is empty.
        ''' </summary>
        Public Shared Sub SetLicence(ByVal User As String, ByVal Key As String)
            Dim SubKy As RegistryKey
            Try
                SubKy = Registry.CurrentUser.CreateSubKey(MyLicence.GetCheminCleLicence)
            Catch ex As Exception
                SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence, True)
            End Try

            SubKy.SetValue("Utilisateur", User)
            SubKy.SetValue("Clé", Key)
            SubKy.Close()
        End Sub

        ''' <summary>
        ''' Unlike the six-argument SetLicence, this writes the value even when it is empty, so it
        ''' can clear a stored geocoding key.
        ''' </summary>
        Public Shared Sub SetLicenceGEOCODAGE(ByVal KeyGEO As String)
            Dim SubKy As RegistryKey
            Try
                SubKy = Registry.CurrentUser.CreateSubKey(MyLicence.GetCheminCleLicence & "\Geocodage")
            Catch ex As Exception
                SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence & "\Geocodage", True)
            End Try
            SubKy.SetValue("Clé", KeyGEO)
            SubKy.Close()
        End Sub

        Public Shared Sub SetLicenceGPS(ByVal KeyGPS As String)
            Dim SubKy As RegistryKey
            Try
                SubKy = Registry.CurrentUser.CreateSubKey(MyLicence.GetCheminCleLicence & "\GPS")
            Catch ex As Exception
                SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence & "\GPS", True)
            End Try
            SubKy.SetValue("Clé", KeyGPS)
            SubKy.Close()
        End Sub

        Public Shared Sub SetLicenceORGANIGRAMME(ByVal KeyOrga As String)
            Dim SubKy As RegistryKey
            Try
                SubKy = Registry.CurrentUser.CreateSubKey(MyLicence.GetCheminCleLicence & "\Organigramme")
            Catch ex As Exception
                SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence & "\Organigramme", True)
            End Try
            SubKy.SetValue("Clé", KeyOrga)
            SubKy.Close()
        End Sub

        ''' <summary>
        ''' Builds the summary text shown in the dialog using the same order of checks as
        ''' GetLicense. Within a valid key, a match by IsValidCompletAvantExpiration marks a
        ''' date-bound licence and prints its date, while anything else is reported as unlimited.
        ''' </summary>
        Public Shared Function GetInfoLicence() As String
            'Retourne le texte d'information sur la licence
            Dim Key As String = GetLicenceKey()
            Dim Dat As String = GetLicenceDateExp()
            Dim KeyGeo As String = GetLicenceKeyModuleGeocodage()
            Dim KeyGPS As String = GetLicenceKeyModuleGPS()
            Dim KeyOrga As String = GetLicenceKeyModuleOrganigramme()
            Dim Str As String = ""

            If IsValidKey(Key, Dat) Then
                'Verification si licence valide
                If IsValidCompletAvantExpiration(Key, Dat) Then
                    If IsValidModuleGeocodage(KeyGeo) And IsValidModuleOrganigramme(KeyOrga) Then
                        Str = "Vous disposez d'une licence complète jusqu'au " & Dat & vbCrLf & "NOTE:" & vbTab & "Module de GEOCODAGE actif."
                    Else
                        If IsValidModuleOrganigramme(KeyGeo) Then
                            Str = "Vous disposez d'une licence complète jusqu'au " & Dat & vbCrLf & "NOTE:" & vbTab & "Module de GEOCODAGE inactif."
                        ElseIf IsValidModuleGeocodage(KeyGeo) Then
                            Str = "Vous disposez d'une licence complète jusqu'au " & Dat & vbCrLf & "NOTE:" & vbTab & "Module de GEOCODAGE actif."
                        Else
                            Str = "Vous disposez d'une licence complète jusqu'au " & Dat & vbCrLf & "NOTE:" & vbTab & "Module de GEOCODAGE inactif."
                        End If
                    End If
                Else
                    If IsValidModuleGeocodage(KeyGeo) And IsValidModuleOrganigramme(KeyOrga) Then
                        Str = "Vous disposez d'une licence complète illimitée" & vbCrLf & "NOTE:" & vbTab & "Module de GEOCODAGE actif."
                    ElseIf IsValidModuleGeocodage(KeyGeo) Then
                        Str = "Vous disposez d'une licence complète illimitée" & vbCrLf & "NOTE:" & vbTab & "Module de GEOCODAGE actif."
                    ElseIf IsValidModuleOrganigramme(KeyGeo) Then
                        Str = "Vous disposez d'une licence complète illimitée" & vbCrLf & "NOTE:" & vbTab & "Module de GEOCODAGE inactif."
                    Else
                        Str = "Vous disposez d'une licence complète illimitée" & vbCrLf & "NOTE:" & vbTab & "Module de GEOCODAGE inactif."
                    End If
                End If
            ElseIf IsValidCompletAvantExpiration(Key, Dat) Then
                'Verification si date expiré
                Str = "Votre licence complète a expiré depuis le " & Dat
            ElseIf IsValidEvaluationKey(Key) Then
                'Verification si clé évaluation expiré
                Dim NBJ As Integer = MyLicence.GetNBJEvaluation
                If NBJ >= 0 And NBJ <= 30 Then
                    Str = "Vous disposez d'une licence d'évalution, il vous reste " & NBJ.ToString & " jours."
                Else
                    Str = "Votre licence d'évaluation a expiré."
                End If
            Else
                'Version d'évalutation sans clé
                Str = "Vous n'avez pas de licence."
            End If

            Dim IsValideCleGPS As Boolean = IsValidModuleGPS(KeyGPS)

            Return Str
        End Function

        ''' <summary>
        ''' Recomputes access levels straight into the shared Déclarations fields instead of
        ''' building a MyLicence. A valid date-bound key gives CompletLimite, an unlimited key gives
        ''' Complet, and an expired date-bound key or ended evaluation gives Restreint. The
        ''' organisation-chart level is not touched here.
        ''' </summary>
        Public Shared Sub ReInitialisationDesLicences()
            Dim Key As String = GetLicenceKey()
            Dim Dat As String = GetLicenceDateExp()
            Dim KeyGeo As String = GetLicenceKeyModuleGeocodage()
            Dim KeyGPS As String = GetLicenceKeyModuleGPS()

            ' Unlike GetLicense, GPS never drops to Restreint here: without a full GPS key it is
            ' set to Evaluation.
            If IsValidModuleGPS(KeyGPS) Then
                Déclarations.AccesModuleGPS = Déclarations.TypeAcces.Complet
            Else
                Déclarations.AccesModuleGPS = Déclarations.TypeAcces.Evaluation
            End If

            If IsValidKey(Key, Dat) Then
                'Verification si licence valide
                If IsValidCompletAvantExpiration(Key, Dat) Then
                    ' Date-bound keys satisfy IsValidCompletAvantExpiration, so a key valid until
                    ' a date gets CompletLimite rather than Complet.
                    Déclarations.AccesCynorel = Déclarations.TypeAcces.CompletLimite
                    If IsValidModuleGeocodage(KeyGeo) Then
                        Déclarations.AccesModuleGeocodage = Déclarations.TypeAcces.Complet
                    Else
                        Déclarations.AccesModuleGeocodage = Déclarations.TypeAcces.Evaluation
                    End If
                Else
                    Déclarations.AccesCynorel = Déclarations.TypeAcces.Complet
                    If IsValidModuleGeocodage(KeyGeo) Then
                        Déclarations.AccesModuleGeocodage = Déclarations.TypeAcces.Complet
                    Else
                        Déclarations.AccesModuleGeocodage = Déclarations.TypeAcces.Evaluation
                    End If
                End If
            ElseIf IsValidCompletAvantExpiration(Key, Dat) Then
                'Verification si date expiré
                Déclarations.AccesCynorel = Déclarations.TypeAcces.Restreint
                Déclarations.AccesModuleGeocodage = Déclarations.TypeAcces.Restreint
            ElseIf IsValidEvaluationKey(Key) Then
                'Verification si clé évaluation expiré
                Dim NBJ As Integer = MyLicence.GetNBJEvaluation
                If NBJ >= 0 And NBJ <= 30 Then
                    Déclarations.AccesCynorel = Déclarations.TypeAcces.Evaluation
                    Déclarations.AccesModuleGeocodage = Déclarations.TypeAcces.Evaluation
                Else
                    Déclarations.AccesCynorel = Déclarations.TypeAcces.Restreint
                    Déclarations.AccesModuleGeocodage = Déclarations.TypeAcces.Restreint
                End If
            Else
                'Version d'évalutation sans clé
                Déclarations.AccesCynorel = Déclarations.TypeAcces.Restreint
                Déclarations.AccesModuleGeocodage = Déclarations.TypeAcces.Restreint
            End If
        End Sub

        ''' <summary>
        ''' Writes the update date to the registry as short-date text and mirrors it into the loaded
        ''' configuration.
        ''' </summary>
        Public Shared Sub SetMiseAJour(ByVal D As System.DateTime)
            Dim SubKy As RegistryKey
            Try
                SubKy = Registry.CurrentUser.CreateSubKey(MyLicence.GetCheminCleLicence)
            Catch ex As Exception
                SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence, True)
            End Try
            SubKy.SetValue("DateMiseAJour", D.ToShortDateString)
            Déclarations.CONFIG.GENERAL.LastMaj = D
            SubKy.Close()
        End Sub

        ''' <summary>
        ''' A path to a directory that does not exist is ignored without any message, and the stored
        ''' value stays as it was.
        ''' </summary>
        Public Shared Sub SetPathMAJ(ByVal Path As String)
            'Verification si existe
            If Not IO.Directory.Exists(Path) Then
                Exit Sub
            Else
                Dim SubKy As RegistryKey
                Try
                    ' CreateSubKey makes sure the vendor key exists; any failure is ignored and
                    ' the writable open below is tried anyway.
                    SubKy = Registry.CurrentUser.CreateSubKey("Software\Cynorel")
                    SubKy.Close()
                Catch ex As Exception
                End Try
                SubKy = Registry.CurrentUser.OpenSubKey("Software\Cynorel", True)
                SubKy.SetValue("PathMAJ", Path)
                Déclarations.CONFIG.GENERAL.mPathMAJ = Path
                SubKy.Close()
            End If
        End Sub

        ''' <summary>
        ''' Reads the last update date. A missing or unparsable value is replaced by today through
        ''' SetMiseAJour and read back, so the result is today on first use.
        ''' </summary>
        Public Shared Function GetLastMiseAJour() As DateTime
            Dim Dat As System.DateTime
            Dim SubKy As RegistryKey
            Try
                SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence, False)
            Catch ex As Exception
                SubKy = Registry.CurrentUser.CreateSubKey(MyLicence.GetCheminCleLicence)
            End Try


            If SubKy Is Nothing Then
                ' For a DateTime return type, Nothing yields the default value, DateTime.MinValue,
                ' which callers receive when the licence key does not exist.
                Return Nothing
            Else
                Try
                    Dat = System.DateTime.Parse(SubKy.GetValue("DateMiseAJour", ""))
                    SubKy.Close()
                Catch ex As Exception
                    SetMiseAJour(Now)

                    SubKy = Registry.CurrentUser.OpenSubKey(MyLicence.GetCheminCleLicence, False)
                    Dat = System.DateTime.Parse(SubKy.GetValue("DateMiseAJour", ""))
                    SubKy.Close()
                End Try

                Return Dat
            End If
        End Function

    End Class
#End Region

End Class
