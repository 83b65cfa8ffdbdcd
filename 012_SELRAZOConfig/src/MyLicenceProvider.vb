' Works out which access level the program and its geocoding, organisation-chart and GPS modules
' get, from licence keys kept under the current user's registry. For each case, the expected key
' is rebuilt by hashing the registered user name, the upper-cased machine name and the major.minor
' version (plus a fixed suffix or the expiry date) through SHA1 and MD5, and the result is
' compared with the stored key. GetLicense turns the results into a MyLicence that holds one
' TypeAcces per area. ReInitialisationDesLicences applies the same tests to the shared
' Déclarations access fields. SetLicence(IsLoad) shows the entry dialog and writes new keys back.
' The evaluation countdown comes from a DateInstallation value in the same registry key.
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.IO
Imports System.Reflection

Imports WinForms = System.Windows.Forms

Imports Selrazo.Config.Configuration
Imports Selrazo.Config.Déclarations

Public Class MyLicenceProvider
    Inherits System.ComponentModel.LicenseProvider

    ''' <summary>
    ''' Holds the raw bytes of the most recent SHA1 or MD5 digest. GenerateHash1 and
    ''' GenerateHashDigest both overwrite it on every call, so it only ever reflects the last hash
    ''' computed by any caller.
    ''' </summary>
    Public Shared hash() As Byte
    ''' <summary>
    ''' Optional callback that SendMessageLicence prefers over its built-in warnings. When it is
    ''' Nothing, the default messages are shown instead.
    ''' </summary>
    Public Shared MessageLicence As MessageLicenceCallbackDelegate

    Public Delegate Sub MessageLicenceCallbackDelegate(ByVal CheckComplet As Boolean, ByVal TypeAcces As TypeAcces)

    ''' <summary>
    ''' Reports an access level either through the MessageLicence callback or, when none is set,
    ''' through a warning. With CheckComplet True, any level other than Complet warns with Config.1.
    ''' With CheckComplet False, only levels that are neither Complet nor Evaluation warn, with
    ''' Config.2. For example, (False, Evaluation) shows nothing, while (True, Evaluation) shows
    ''' Config.1.
    ''' </summary>
    Public Shared Sub SendMessageLicence(ByVal CheckComplet As Boolean, ByVal TypeAcces As TypeAcces)
        If MessageLicence IsNot Nothing Then
            MessageLicence(CheckComplet, TypeAcces)
        Else
            ' And here is VB's non-short-circuit Boolean And. Both operands are plain comparisons,
            ' so evaluating both has no side effect.
            If CheckComplet And TypeAcces <> Déclarations.TypeAcces.Complet Then
                LANGMESSAGES.GetAvertissement("Config.1")
            Else
                If TypeAcces <> Déclarations.TypeAcces.Complet And _
                  TypeAcces <> Déclarations.TypeAcces.Evaluation Then
                    LANGMESSAGES.GetAvertissement("Config.2")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' LicenseProvider entry point. It reads all stored keys and the expiry date, runs every
    ''' validity test, then chooses a MyLicence whose four TypeAcces values cover the main program,
    ''' geocoding, organisation chart and GPS. Every returned licence is built with bAPaye True, and
    ''' the GPS level is decided independently of the others. AllowExceptions is never consulted,
    ''' and the method never returns Nothing.
    ''' </summary>
    Public Overrides Function GetLicense( _
           ByVal Context As System.ComponentModel.LicenseContext, _
               ByVal Type As System.Type, ByVal Instance As Object, _
               ByVal AllowExceptions As Boolean) As System.ComponentModel.License

        Dim Key As String = ""
        Dim KeyGEO As String = ""
        Dim KeyGPS As String = ""
        KeyGEO = ""
        Dim KeyORGA As String = ""
        Dim DateExp As String = ""
        ' A failure while reading the registry is shown as a warning rather than thrown. The
        ' strings that were not yet read keep their "" initial values, so the later tests simply
        ' fail for them.
        Try
            Key = GetKey()
            KeyGPS = GetKeyGPS()
            KeyGEO = GetKeyGEO()
            KeyORGA = GetKeyORGA()
            DateExp = MyLicence.GetLicenceDateExp()
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Config.3") & vbCrLf _
                            & ex.Message)
        End Try



        Dim bValid As Boolean = False
        Dim bValidGEO As Boolean = False
        Dim bValidOrga As Boolean = False
        Dim bValidAVantExp As Boolean = False
        Dim bValidEval As Boolean = False
        Dim bValidGPS As Boolean = False
        Dim bValidEvalGPS As Boolean = False
        ' The tests run in sequence inside one Try. If one throws, the flags after it keep False,
        ' which leads towards the restricted or evaluation branches below.
        Try
            bValid = IsValidKey(Key, DateExp)
            bValidGEO = IsValidModuleGeocodage(KeyGEO)
            bValidOrga = IsValidModuleOrganigramme(KeyORGA)

            bValidAVantExp = IsValidCompletAvantExpiration(Key, DateExp)
            bValidEval = IsValidEvaluationKey(Key)

            bValidGPS = IsValidModuleGPS(KeyGPS)
            bValidEvalGPS = IsValidEvaluationModuleGPS(KeyGPS)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Config.3") & vbCrLf _
                       & ex.Message)
        End Try

        ' GPS access is computed once and passed unchanged into every MyLicence below. A full GPS
        ' key gives Complet, a GPS evaluation key gives Evaluation, and anything else gives
        ' Restreint.
        Dim Acces As TypeAcces
        If bValidGPS Then
            Acces = TypeAcces.Complet
        Else
            If bValidEvalGPS Then
                Acces = TypeAcces.Evaluation
            Else
                Acces = TypeAcces.Restreint
            End If
        End If

        ' A valid main key (unlimited, or dated and not yet past) gives Complet for the program.
        ' Each of the geocoding and organisation-chart modules is then Complet if its own key
        ' matches, otherwise Evaluation.
        If bValid Then
            If bValidGEO And bValidOrga Then
                Return New MyLicence(Key, True, TypeAcces.Complet, TypeAcces.Complet, TypeAcces.Complet, Acces)
            Else
                If bValidGEO Then
                    Return New MyLicence(Key, True, TypeAcces.Complet, TypeAcces.Complet, TypeAcces.Evaluation, Acces)
                Else
                    If bValidOrga Then
                        Return New MyLicence(Key, True, TypeAcces.Complet, TypeAcces.Evaluation, TypeAcces.Complet, Acces)
                    Else
                        Return New MyLicence(Key, True, TypeAcces.Complet, TypeAcces.Evaluation, TypeAcces.Evaluation, Acces)
                    End If
                End If
            End If
        Else
            ' The main key matches a dated licence whose date has passed, because IsValidKey
            ' failed while the date-blind check succeeded. Everything except GPS drops to
            ' Restreint.
            If bValidAVantExp Then
                Return New MyLicence(Key, True, TypeAcces.Restreint, TypeAcces.Restreint, TypeAcces.Restreint, Acces)
            Else
                ' In the three remaining branches, the outcome depends only on the evaluation day
                ' count, not on the key. A count from 0 to 30 gives Evaluation; anything else,
                ' such as -1 the day after the window closes, gives Restreint.
                If bValidEval Then
                    Dim nbj As Integer = MyLicence.GetNBJEvaluation()
                    If nbj >= 0 And nbj <= 30 Then
                        Return New MyLicence(Key, True, TypeAcces.Evaluation, TypeAcces.Evaluation, TypeAcces.Evaluation, Acces)
                    Else
                        Return New MyLicence(Key, True, TypeAcces.Restreint, TypeAcces.Restreint, TypeAcces.Restreint, Acces)
                    End If
                Else
                    ' Key <> Nothing is False for "", because VB compares a Nothing string as an
                    ' empty string.
                    If Key <> Nothing Then
                        Dim nbj As Integer = MyLicence.GetNBJEvaluation()
                        If nbj >= 0 And nbj <= 30 Then
                            Return New MyLicence(Key, True, TypeAcces.Evaluation, TypeAcces.Evaluation, TypeAcces.Evaluation, Acces)
                        Else
                            Return New MyLicence(Key, True, TypeAcces.Restreint, TypeAcces.Restreint, TypeAcces.Restreint, Acces)
                        End If
                    Else
                        Dim nbj As Integer = MyLicence.GetNBJEvaluation()
                        If nbj >= 0 And nbj <= 30 Then
                            Return New MyLicence(Key, True, TypeAcces.Evaluation, TypeAcces.Evaluation, TypeAcces.Evaluation, Acces)
                        Else
                            Return New MyLicence(Key, True, TypeAcces.Restreint, TypeAcces.Restreint, TypeAcces.Restreint, Acces)
                        End If
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Thin wrappers around the MyLicence registry readers. Calling one can create the matching
    ''' registry key with an empty value when it is missing.
    ''' </summary>
    Protected Friend Function GetKey() As String
        Dim Key As String = MyLicence.GetLicenceKey()

        Return Key
    End Function
    Protected Friend Function GetKeyGEO() As String
        Dim Key As String = MyLicence.GetLicenceKeyModuleGeocodage()
        Return Key
    End Function
    Protected Friend Function GetKeyGPS() As String
        Dim Key As String = MyLicence.GetLicenceKeyModuleGPS()
        Return Key
    End Function
    Protected Friend Function GetKeyORGA() As String
        Dim Key As String = MyLicence.GetLicenceKeyModuleOrganigramme()
        Return Key
    End Function

    ''' <summary>
    ''' Accepts the main key if it matches either the unlimited-licence hash or the dated-licence
    ''' hash for a date not yet passed. The unlimited form is tried first.
    ''' </summary>
    Protected Friend Shared Function IsValidKey(ByVal Key As String, ByVal DateExp As String) As Boolean

        If IsValidCompletIllimite(Key) Then
            Return True
        Else
            If IsValidCompletExpiration(Key, DateExp) Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Expected key = NettoyeHash(MD5-Base64(SHA1-Base64(user + MACHINE + major.minor))), compared
    ''' in upper case. When nothing matches, the function falls off its end and returns False by
    ''' VB's default. An empty stored key or an empty computed hash never matches, because Nothing
    ''' compares equal to "".
    ''' </summary>
    Public Shared Function IsValidCompletIllimite(ByVal Key As String) As Boolean
        Dim mystr As String = MyLicence.GetLicenceUser & Environment.MachineName.ToUpper & MyLicence.GetMajorVersion

        Dim result As String = GenerateHash1(mystr).ToUpper

        result = GenerateHashDigest(result).ToUpper
        result = NettoyeHash(result)
        If result <> Nothing And Key <> Nothing Then
            If result = Key Then
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Same construction as IsValidCompletIllimite, with a fixed module suffix appended before
    ''' hashing. A main key therefore can never pass as a module key on the same machine, and a
    ''' module key never passes as a main key.
    ''' </summary>
    Public Shared Function IsValidModuleGeocodage(ByVal Key As String) As Boolean
        Dim mystr As String = MyLicence.GetLicenceUser & Environment.MachineName.ToUpper & MyLicence.GetMajorVersion & "Selrazo.Geocodage"

        Dim result As String = GenerateHash1(mystr).ToUpper

        result = GenerateHashDigest(result).ToUpper
        result = NettoyeHash(result)
        If result <> Nothing And Key <> Nothing Then
            If result = Key Then
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' GPS module check. It uses the same hash chain with its own fixed suffix, so only a key
    ''' generated for this user, machine and version matches.
    ''' </summary>
    Public Shared Function IsValidModuleGPS(ByVal Key As String) As Boolean
        Dim mystr As String = MyLicence.GetLicenceUser & Environment.MachineName.ToUpper & MyLicence.GetMajorVersion & "SELRAZO.GPS"

        Dim result As String = GenerateHash1(mystr).ToUpper

        result = GenerateHashDigest(result).ToUpper
        result = NettoyeHash(result)
        If result <> Nothing And Key <> Nothing Then
            If result = Key Then
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' GPS evaluation check. Unlike the other tests, it takes the user and version from
    ''' MyLicenceGPSProvider.MyLicenceGPS rather than MyLicence, then appends its own suffix before
    ''' the same SHA1-then-MD5 chain.
    ''' </summary>
    Public Shared Function IsValidEvaluationModuleGPS(ByVal Key As String) As Boolean
        Dim mystr As String = MyLicenceGPSProvider.MyLicenceGPS.GetLicenceUser & Environment.MachineName.ToUpper & MyLicenceGPSProvider.MyLicenceGPS.GetMajorVersion & "SELRAZO.GPS_EVAL"

        Dim result As String = GenerateHash1(mystr).ToUpper

        result = GenerateHashDigest(result).ToUpper
        result = NettoyeHash(result)
        If result <> Nothing And Key <> Nothing Then
            If result = Key Then
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' Organisation-chart module check. It uses the same hash chain as the other module checks,
    ''' with its own suffix.
    ''' </summary>
    Public Shared Function IsValidModuleOrganigramme(ByVal Key As String) As Boolean
        Dim mystr As String = MyLicence.GetLicenceUser & Environment.MachineName.ToUpper & MyLicence.GetMajorVersion & "Selrazo.Projet"

        Dim result As String = GenerateHash1(mystr).ToUpper

        result = GenerateHashDigest(result).ToUpper
        result = NettoyeHash(result)
        If result <> Nothing And Key <> Nothing Then
            If result = Key Then
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Dated licence check. It fails when DateExp cannot be parsed or lies before Now. Because a
    ''' parsed date is midnight, a DateExp equal to today is already earlier than Now, so a dated
    ''' licence stops validating on its expiry day itself. The date is re-rendered with
    ''' ToShortDateString before hashing, so the expected key depends on the current culture's
    ''' short-date format.
    ''' </summary>
    Protected Friend Shared Function IsValidCompletExpiration(ByVal Key As String, ByVal DateExp As String) As Boolean
        Dim mDate As Date
        Try
            mDate = Date.Parse(DateExp)
            If mDate < Now Then
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

        Dim mystr As String = MyLicence.GetLicenceUser & Environment.MachineName.ToUpper & MyLicence.GetMajorVersion & mDate.ToShortDateString

        Dim result As String = GenerateHash1(mystr).ToUpper

        result = GenerateHashDigest(result).ToUpper
        result = NettoyeHash(result)
        If result <> Nothing And Key <> Nothing Then
            If result = Key Then
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Same hash as IsValidCompletExpiration, but without the Now comparison. It recognises a dated
    ''' key whether or not it has expired. Callers combine it with IsValidKey: this one True while
    ''' IsValidKey is False means the key has expired, and both True means a dated key that is still
    ''' running.
    ''' </summary>
    Protected Friend Shared Function IsValidCompletAvantExpiration(ByVal Key As String, ByVal DateExp As String) As Boolean

        Dim mDate As Date
        Try
            mDate = Date.Parse(DateExp)
        Catch ex As Exception
            Return False
        End Try

        Dim mystr As String = MyLicence.GetLicenceUser & Environment.MachineName.ToUpper & MyLicence.GetMajorVersion & mDate.ToShortDateString

        Dim result As String = GenerateHash1(mystr).ToUpper

        result = GenerateHashDigest(result).ToUpper
        result = NettoyeHash(result)
        If result <> Nothing And Key <> Nothing Then
            If result = Key Then
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Evaluation key check. It applies the hashes in the opposite order (MD5 first, then SHA1), so
    ''' the final form is a cleaned 28-character SHA1 Base64 instead of the 24-character MD5 form.
    ''' The stored key only has to be a prefix of that result, so a shortened key also matches. The
    ''' Key &lt;&gt; Nothing test still rejects an empty one.
    ''' </summary>
    Protected Friend Shared Function IsValidEvaluationKey(ByVal Key As String) As Boolean
        Dim mystr As String = MyLicence.GetLicenceUser & Environment.MachineName.ToUpper & MyLicence.GetMajorVersion

        Dim result As String = GenerateHashDigest(mystr).ToUpper

        result = GenerateHash1(result).ToUpper

        result = NettoyeHash(result)
        If result <> Nothing And Key <> Nothing Then
            If result.StartsWith(Key) Then
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Rewrites the Base64 text so that it avoids '0', '/', '=' and '+'. For example, "ab/0="
    ''' becomes "ab1O2". MD5 Base64 always ends in "==", so every MD5-based key ends in "22". The
    ''' mapping cannot be reversed, because real '1', '2', '3' and 'O' characters look the same
    ''' afterwards.
    ''' </summary>
    Private Shared Function NettoyeHash(ByVal Str As String) As String
        Str = Str.Replace("0", "O")
        Str = Str.Replace("/", "1")
        Str = Str.Replace("=", "2")
        Str = Str.Replace("+", "3")
        Return Str
    End Function

    ''' <summary>
    ''' SHA1 over the UTF-7 bytes of the source, returned as Base64. The 20-byte digest gives 28
    ''' characters ending in one '='. The encoding is part of the key format: changing it changes
    ''' every expected key for inputs with non-ASCII characters.
    ''' </summary>
    Private Shared Function GenerateHash1(ByVal strSource As String) As String
        'convert the input string to a byte array
        Dim encoding As New System.Text.UTF7Encoding()
        Dim data As Byte() = encoding.GetBytes(strSource)

        Dim sha As New SHA1CryptoServiceProvider()
        hash = sha.ComputeHash(data)

        Return System.Convert.ToBase64String(hash)
    End Function
    ''' <summary>
    ''' MD5 over the UTF-8 bytes of the source, returned as Base64. The 16-byte digest gives 24
    ''' characters ending in "==".
    ''' </summary>
    Private Shared Function GenerateHashDigest(ByVal strSource As String) As String
        Dim encoder As New System.Text.UTF8Encoding()
        Dim data As Byte() = encoder.GetBytes(strSource)
        Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider

        hash = md5.ComputeHash(data)
        Return System.Convert.ToBase64String(hash)
    End Function

    ''' <summary>
    ''' Licence object handed back by GetLicense, carrying one TypeAcces for each area. Its shared
    ''' members also own every read and write of licence data under the per-version registry key,
    ''' plus the licence entry dialog.
    ''' </summary>
    Public Class MyLicence
        Inherits System.ComponentModel.License

        Private mKey As String
        Private mAPaye As Boolean
        Private mIsGeocodage As Boolean
        Private mIsOrganigramme As Boolean
        ''' <summary>
        ''' These defaults of Restreint are always overwritten by the only constructor. They only
        ''' show what an unset field would hold.
        ''' </summary>
        Private mAccesModuleOrganigramme As TypeAcces = TypeAcces.Restreint
        Private mAccesModuleGeocodage As TypeAcces = TypeAcces.Restreint
        Private mAccesCynorel As TypeAcces = TypeAcces.Restreint
        Private mAccesModuleGPS As TypeAcces = TypeAcces.Restreint

        Public Delegate Sub CompileEventHandler(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        ''' <summary>
        ''' Raised when the user enters program text instead of a licence in the dialog. It passes
        ''' that text with Silent False and Forced True, and does nothing unless a handler is
        ''' attached.
        ''' </summary>
        Public Shared Event Compile As CompileEventHandler

        ''' <summary>
        ''' Stores the values exactly as given. AccesSELRAZO becomes AccesCynorel, and the rest map
        ''' one-to-one to the module properties.
        ''' </summary>
        Public Sub New(ByVal Key As String, ByVal bAPaye As Boolean, _
            ByVal AccesSELRAZO As TypeAcces, _
            ByVal AccesGEO As TypeAcces, ByVal AccesORGA As TypeAcces, ByVal AccesGPS As TypeAcces)
            mKey = Key
            mAPaye = bAPaye
            mAccesCynorel = AccesSELRAZO
            mAccesModuleGeocodage = AccesGEO
            mAccesModuleOrganigramme = AccesORGA
            mAccesModuleGPS = AccesGPS
        End Sub

        ''' <summary>
        ''' Left empty: the object holds only strings, flags and enum values, so there is nothing to
        ''' release.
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

        Public ReadOnly Property AccesCynorel() As TypeAcces
            Get
                Return mAccesCynorel
            End Get
        End Property
        Public ReadOnly Property AccesModuleGeocodage() As TypeAcces
            Get
                Return mAccesModuleGeocodage
            End Get

        End Property
        Public ReadOnly Property AccesModuleOrganigramme() As TypeAcces
            Get
                Return mAccesModuleOrganigramme
            End Get
        End Property
        Public ReadOnly Property AccesModuleGPS() As TypeAcces
            Get
                Return mAccesModuleGPS
            End Get
        End Property

        ''' <summary>
        ''' Shows the licence entry dialog appropriate to the shared AccesCynorel level. The Expire,
        ''' Evaluation and Restreint levels load an RTF text from embedded resources, with an "EN"
        ''' suffix only when the culture is exactly en-US. The Complet and CompletLimite levels
        ''' return early when IsLoad is True and may handle the dialog themselves. Every other path
        ''' reaches the common dialog at the end, where an accepted entry is written to the
        ''' registry.
        ''' </summary>
        Public Shared Sub SetLicence(ByVal IsLoad As Boolean)
            Dim SL As New SaisieLicence

            Dim Culture As String = ""
            If Déclarations.CONFIG.GENERAL.Culture = "en-US" Then
                Culture = "EN"
            End If

            If Déclarations.AccesCynorel = TypeAcces.Expire Then
                Dim mystream As New StreamReader(Assembly.GetExecutingAssembly.GetManifestResourceStream("Selrazo.Config.LicenceExpire" & Culture & ".rtf"))
                Dim mystr As String = ""
                mystr &= mystream.ReadToEnd
                mystream.Close()

                SL.RT.Rtf = mystr

            ElseIf Déclarations.AccesCynorel = TypeAcces.Evaluation Then
                Dim pos As Integer

                Dim Nbj As Integer = GetNBJEvaluation()

                Dim mystream As New StreamReader(Assembly.GetExecutingAssembly.GetManifestResourceStream("Selrazo.Config.AvecLicenceEvaluation" & Culture & ".rtf"))
                Dim mystr As String = ""
                mystr &= mystream.ReadToEnd
                mystream.Close()
                SL.RT.Rtf = mystr

                ' The resource text carries a four-character "&NBJ" placeholder. Selecting exactly
                ' those four characters and replacing them inserts the remaining day count. If the
                ' marker is missing, the text is shown unchanged.
                pos = SL.RT.Find("&NBJ")
                If pos > -1 Then
                    SL.RT.SelectionStart = pos
                    SL.RT.SelectionLength = 4
                    SL.RT.SelectedText = Nbj.ToString
                End If

            ElseIf Déclarations.AccesCynorel = TypeAcces.Restreint Then
                Dim pos As Integer

                ' Without a licence, the countdown is the 15-day window from GetNBJSansLicence,
                ' not the 30-day evaluation window.
                Dim Nbj As Integer = GetNBJSansLicence()

                Dim mystream As New StreamReader(Assembly.GetExecutingAssembly.GetManifestResourceStream("Selrazo.Config.SansLicence" & Culture & ".rtf"))
                Dim mystr As String = ""
                mystr &= mystream.ReadToEnd
                mystream.Close()
                SL.RT.Rtf = mystr

                pos = SL.RT.Find("&NBJ")
                If pos > -1 Then
                    SL.RT.SelectionStart = pos
                    SL.RT.SelectionLength = 4
                    SL.RT.SelectedText = Nbj.ToString
                End If

            ElseIf Déclarations.AccesCynorel = TypeAcces.Complet Then
                If IsLoad Then
                    Exit Sub
                Else
                    ' With a full licence, the dialog is offered only when geocoding or GPS is
                    ' still at Evaluation, and then only module keys are stored. In every other
                    ' case the user just sees Config.5, and the common dialog below is never
                    ' reached.
                    If Déclarations.AccesModuleGeocodage = TypeAcces.Evaluation _
                    Or Déclarations.AccesModuleGPS = TypeAcces.Evaluation Then
                        SL.RT.Text = GetInfoLicence()
                        If SL.ShowDialog() = WinForms.DialogResult.OK Then
                            If SL.IsPGM Then
                                RaiseEvent Compile(SL.PGM.Text, False, True)
                            Else
                                If SL.IsValideLicenceGEOCODAGE Then
                                    SetLicenceGEOCODAGE(SL.GetNumeroDeLicenceGEOCODAGE)
                                End If
                                If SL.IsValideLicenceGPS Then
                                    SetLicenceGPS(SL.GetNumeroDeLicenceGPS)
                                End If
                            End If
                            LANGMESSAGES.GetAvertissement("Config.4")
                        End If
                        SL.Close()
                        Exit Sub
                    Else
                        LANGMESSAGES.GetAvertissement("Config.5")
                        SL.Close()
                        Exit Sub
                    End If
                End If
            ElseIf Déclarations.AccesCynorel = TypeAcces.CompletLimite Then
                If IsLoad Then
                    Exit Sub
                Else
                    ' For a dated full licence with geocoding still at Evaluation, the user first
                    ' confirms with OK/Cancel, then gets a complete dialog that can also replace
                    ' the main key. Otherwise, OK on Config.7 falls through to the common dialog
                    ' below, while Cancel stops here.
                    If Déclarations.AccesModuleGeocodage = TypeAcces.Evaluation Then
                        SL.RT.Text = GetInfoLicence()
                        If LANGMESSAGES.GetOkCancel("Config.6") = WinForms.DialogResult.OK Then
                            If SL.ShowDialog() = WinForms.DialogResult.OK Then
                                If SL.IsPGM Then
                                    RaiseEvent Compile(SL.PGM.Text, False, True)
                                Else
                                    If SL.IsValideLicence Then
                                        SetLicence(SL.User.Text, SL.GetNumeroDeLicence, SL.GetNumeroDeLicenceGEOCODAGE, "", SL.DateExp.Text, SL.GetNumeroDeLicenceGPS)
                                        LANGMESSAGES.GetAvertissement("Config.4")
                                    Else
                                        If SL.IsValideLicenceGEOCODAGE Or _
                                            SL.IsValideLicenceGPS Then
                                            If SL.IsValideLicenceGEOCODAGE Then
                                                SetLicenceGEOCODAGE(SL.GetNumeroDeLicenceGEOCODAGE)
                                            End If
                                            If SL.IsValideLicenceGPS Then
                                                SetLicenceGPS(SL.GetNumeroDeLicenceGPS)
                                            End If
                                            LANGMESSAGES.GetAvertissement("Config.4")
                                        End If

                                    End If
                                End If
                                ' The checkbox means "do not show again", so the configuration
                                ' stores its inverse. The configuration is saved immediately.
                                Déclarations.CONFIG.GENERAL.IsAfficheLicence = Not (SL.IsAfficheLicence.Checked)
                                MyCONFIG.Save()

                            End If
                            SL.Close()
                            Exit Sub
                        Else
                            SL.Close()
                            Exit Sub
                        End If
                    Else
                        If LANGMESSAGES.GetOkCancel("Config.7") = WinForms.DialogResult.Cancel Then
                            SL.Close()
                            Exit Sub
                        End If
                    End If
                End If
                SL.RT.Text = GetInfoLicence()
            End If

            ' The inverse mapping of the checkbox is loaded back for evaluation users. For
            ' restricted users it is hidden and forced off, so saving always re-enables the
            ' display.
            If Déclarations.AccesCynorel = TypeAcces.Evaluation Then
                SL.IsAfficheLicence.Checked = Not Déclarations.CONFIG.GENERAL.IsAfficheLicence
            Else
                If Déclarations.AccesCynorel = TypeAcces.Restreint Then
                    SL.IsAfficheLicence.Checked = False
                    SL.IsAfficheLicence.Visible = False
                End If
            End If

            If SL.ShowDialog() = WinForms.DialogResult.OK Then
                If SL.IsPGM Then
                    RaiseEvent Compile(SL.PGM.Text, False, True)
                Else
                    ' A valid main key replaces the whole licence set, passing "" for the
                    ' organisation chart so that its stored key is kept. If the main key is not
                    ' valid, any valid module keys are still stored on their own.
                    If SL.IsValideLicence Then
                        SetLicence(SL.User.Text, SL.GetNumeroDeLicence, SL.GetNumeroDeLicenceGEOCODAGE, "", SL.DateExp.Text, SL.GetNumeroDeLicenceGPS)
                        LANGMESSAGES.GetAvertissement("Config.4")
                    Else
                        If SL.IsValideLicenceGEOCODAGE Or _
                            SL.IsValideLicenceGPS Then
                            If SL.IsValideLicenceGEOCODAGE Then
                                SetLicenceGEOCODAGE(SL.GetNumeroDeLicenceGEOCODAGE)
                            End If
                            If SL.IsValideLicenceGPS Then
                                SetLicenceGPS(SL.GetNumeroDeLicenceGPS)
                            End If

                            LANGMESSAGES.GetAvertissement("Config.4")
                        End If

                    End If
                    Déclarations.CONFIG.GENERAL.IsAfficheLicence = Not (SL.IsAfficheLicence.Checked)
                    MyCONFIG.Save()
                End If
            End If
            SL.Close()
        End Sub
        Public Shared Function GetCheminCleLicence() As String
            Return "Software\Cynorel\" & MyLicence.GetMajorVersion & "\Licence"

        End Function
        ''' <summary>
        ''' Days left in the 30-day evaluation: 30 minus the whole days since DateInstallation. If
        ''' the date is missing or unreadable, today is written, giving 30. Installed 10 days ago
        ''' gives 20, and 31 days ago gives -1, which callers treat as out of the 0–30 window. If
        ''' DateDiff throws, result stays -15 and the method returns 45, which is also outside that
        ''' window.
        ''' </summary>
        Public Shared Function GetNBJEvaluation() As Integer
            Dim mykey As RegistryKey
            mykey = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence, True)

            Dim dBegin As Date
            Try
                dBegin = Date.Parse(mykey.GetValue("DateInstallation"))
            Catch ex As Exception
                ' The value is read back and parsed again, so the date that is used is whatever
                ' the current culture's Date.Parse makes of the long-date string just written.
                mykey.SetValue("DateInstallation", Now.ToLongDateString)
                dBegin = Date.Parse(mykey.GetValue("DateInstallation"))
            End Try
            mykey.Close()
            Dim dEnd As Date = Now
            Dim result As Integer = -15
            Try
                result = DateDiff(DateInterval.Day, dBegin, dEnd)
            Catch ex As Exception
                LANGMESSAGES.GetAvertissement("Config.8")
            End Try

            Return 30 - result
        End Function
        ''' <summary>
        ''' Same computation as GetNBJEvaluation, but with a 15-day window, so the DateDiff fallback
        ''' returns 30. Both methods share the same DateInstallation value, so their counts always
        ''' differ by exactly 15.
        ''' </summary>
        Public Shared Function GetNBJSansLicence() As Integer
            Dim mykey As RegistryKey
            mykey = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence, True)

            Dim dBegin As Date
            Try
                dBegin = Date.Parse(mykey.GetValue("DateInstallation"))
            Catch ex As Exception
                mykey.SetValue("DateInstallation", Now.ToLongDateString)
                dBegin = Date.Parse(mykey.GetValue("DateInstallation"))
            End Try
            mykey.Close()
            Dim dEnd As Date = Now
            Dim result As Integer = -15
            Try
                result = DateDiff(DateInterval.Day, dBegin, dEnd)
            Catch ex As Exception
                LANGMESSAGES.GetAvertissement("Config.8")
            End Try

            Return 15 - result
        End Function
        ''' <summary>
        ''' Returns the main key, creating the licence registry tree with default values the first
        ''' time. A first run stores empty user and key values, and sets the expiry, installation
        ''' and update dates to today, so the evaluation countdown starts now. An existing key with
        ''' no DateInstallation has those three dates reset to today.
        ''' </summary>
        Public Shared Function GetLicenceKey() As String
            Dim mykey As RegistryKey = _
            Registry.CurrentUser.OpenSubKey(GetCheminCleLicence, True)

            If mykey Is Nothing Then
                LANGMESSAGES.GetAvertissement("Config.9")
                mykey = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence)
                mykey.Close()
                ' PathMAJ is kept on the parent vendor key rather than under the versioned licence
                ' key, so it is shared by all versions. SetPathMAJ writes to the same place.
                mykey = Registry.CurrentUser.OpenSubKey("Software\Cynorel", True)
                mykey.SetValue("PathMAJ", "")
                mykey.Close()
                mykey = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence, True)
                mykey.SetValue("Utilisateur", "")
                mykey.SetValue("Clé", "")
                mykey.SetValue("DateExp", Now.ToShortDateString)
                mykey.SetValue("DateInstallation", Now.ToShortDateString)
                mykey.SetValue("DateMiseAJour", Now.ToShortDateString)
                mykey.SetValue("DataPath", "")
            Else

                Dim val As String = mykey.GetValue("DateInstallation", "")
                If val = "" Then
                    mykey.SetValue("DateInstallation", Now.ToShortDateString)
                    mykey.SetValue("DateExp", Now.ToShortDateString)
                    mykey.SetValue("DateMiseAJour", Now.ToShortDateString)
                End If
            End If

            Dim Key As String = mykey.GetValue("Clé", "")

            mykey.Close()
            Return Key
        End Function
        ''' <summary>
        ''' Returns the GPS module key from its own subkey. When the subkey is absent, it is created
        ''' holding an empty key, so "" comes back.
        ''' </summary>
        Public Shared Function GetLicenceKeyModuleGPS() As String
            Dim mykey As RegistryKey = _
            Registry.CurrentUser.OpenSubKey(GetCheminCleLicence & "\GPS")

            If mykey Is Nothing Then
                mykey = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence & "\GPS")
                mykey.Close()
                mykey = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence & "\GPS", True)

                mykey.SetValue("Clé", "")
            End If

            Dim Key As String = mykey.GetValue("Clé", "")

            mykey.Close()
            Return Key
        End Function
        ''' <summary>
        ''' Returns the geocoding module key. It is created empty on first use, in the same way as
        ''' the GPS key.
        ''' </summary>
        Public Shared Function GetLicenceKeyModuleGeocodage() As String
            Dim mykey As RegistryKey = _
            Registry.CurrentUser.OpenSubKey(GetCheminCleLicence & "\Geocodage")

            If mykey Is Nothing Then
                mykey = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence & "\Geocodage")
                mykey.Close()
                mykey = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence & "\Geocodage", True)

                mykey.SetValue("Clé", "")
            End If

            Dim Key As String = mykey.GetValue("Clé", "")

            mykey.Close()
            Return Key
        End Function
        ''' <summary>
        ''' Returns the organisation-chart module key. It is created empty on first use, in the same
        ''' way as the other modules.
        ''' </summary>
        Public Shared Function GetLicenceKeyModuleOrganigramme() As String
            Dim mykey As RegistryKey = _
            Registry.CurrentUser.OpenSubKey(GetCheminCleLicence & "\Organigramme")

            If mykey Is Nothing Then
                mykey = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence & "\Organigramme")
                mykey.Close()
                mykey = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence & "\Organigramme", True)

                mykey.SetValue("Clé", "")
            End If

            Dim Key As String = mykey.GetValue("Clé", "")

            mykey.Close()
            Return Key
        End Function

        ''' <summary>
        ''' Returns the registered user name that forms the first part of every hashed key string.
        ''' OpenSubKey returns Nothing rather than throwing when the key is missing, so in that case
        ''' this method returns Nothing, and the hashed strings then begin directly with the machine
        ''' name.
        ''' </summary>
        Public Shared Function GetLicenceUser() As String
            Dim mykey As RegistryKey
            Try
                mykey = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence, False)
            Catch ex As Exception
                mykey = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence)
            End Try


            If mykey Is Nothing Then
                Return Nothing
            End If

            Dim User As String = mykey.GetValue("Utilisateur", "")
            mykey.Close()
            Return User
        End Function
        ''' <summary>
        ''' Reads DataPath from the versioned licence key. It returns Nothing when that key does not
        ''' exist, and "" when the value is unset.
        ''' </summary>
        Public Shared Function GetDataPath() As String
            Dim mykey As RegistryKey
            Try
                mykey = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence, False)
            Catch ex As Exception
                mykey = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence)
            End Try
            If mykey Is Nothing Then
                Return Nothing
            End If

            Dim Path As String = mykey.GetValue("DataPath", "")
            mykey.Close()
            Return Path
        End Function

        ''' <summary>
        ''' CreateSubKey opens the key when it already exists, so the Catch only covers a creation
        ''' failure. The path is then written on whichever handle was obtained.
        ''' </summary>
        Public Shared Sub SetDataPath(ByVal Path As String)
            Dim mykey As RegistryKey
            Try
                mykey = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence)
            Catch ex As Exception
                mykey = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence, True)
            End Try
            mykey.SetValue("DataPath", Path)
            mykey.Close()
        End Sub

        Public Shared Function GetMajorVersion() As String
            Dim Vers As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
            Dim t() As String = Vers.Split(".")
            Return t(0) & "." & t(1)
        End Function

        ''' <summary>
        ''' Returns the stored expiry date as raw text, or Nothing when the licence key is missing.
        ''' Parsing is left to the validity tests, which treat text they cannot parse as invalid.
        ''' </summary>
        Public Shared Function GetLicenceDateExp() As String

            Dim mykey As RegistryKey
            Try
                mykey = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence, False)
            Catch ex As Exception
                mykey = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence)
            End Try


            If mykey Is Nothing Then
                Return Nothing
            End If

            Dim User As String = mykey.GetValue("DateExp", "")
            mykey.Close()
            Return User
        End Function

        ''' <summary>
        ''' Stores a full licence set in one call. The user name is always written. The main key,
        ''' expiry and dates are written only when Key is not empty, and each module key only when
        ''' its value is not empty, so passing "" keeps the existing value. Setting a main key also
        ''' resets DateInstallation to today, which restarts the evaluation countdown at 30. An
        ''' expiry text that cannot be parsed is stored as today.
        ''' </summary>
        Public Shared Sub SetLicence(ByVal User As String, ByVal Key As String, ByVal KeyGEO As String, _
                ByVal KeyOrga As String, ByVal DateExp As String, ByVal KeyGPS As String)
            Dim mykey As RegistryKey
            Dim mykey2 As RegistryKey
            Dim mykeyGPS As RegistryKey
            Dim mykeyorga As RegistryKey
            Try
                mykey = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence)
            Catch ex As Exception
                mykey = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence, True)
            End Try

            Try
                mykeyorga = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence & "\Organigramme")
            Catch ex As Exception
                mykeyorga = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence & "\Organigramme", True)
            End Try

            Try
                mykeyGPS = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence & "\GPS")
            Catch ex As Exception
                mykeyGPS = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence & "\GPS", True)
            End Try

            Try
                mykey2 = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence & "\Geocodage")
            Catch ex As Exception
                mykey2 = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence & "\Geocodage", True)
            End Try

            Dim dt As Date = Now
            Try
                dt = Date.Parse(DateExp)
            Catch ex As Exception
                dt = Now
            End Try

            mykey.SetValue("Utilisateur", User)
            If Key <> "" Then
                mykey.SetValue("Clé", Key)
                mykey.SetValue("DateExp", dt.ToShortDateString)
                mykey.SetValue("DateInstallation", Now.ToShortDateString)
                mykey.SetValue("DateMiseAJour", Now.ToShortDateString)
            End If
            If KeyGEO <> "" Then
                mykey2.SetValue("Clé", KeyGEO)
            End If
            If KeyOrga <> "" Then
                mykeyorga.SetValue("Clé", KeyOrga)
            End If
            If KeyGPS <> "" Then
                mykeyGPS.SetValue("Clé", KeyGPS)
            End If

            mykey.Close()
            mykey2.Close()
            mykeyorga.Close()
            mykeyGPS.Close()
        End Sub

        ''' <summary>
        ''' Writes the user name and main key without touching dates or module keys, so an empty Key
        ''' does overwrite the stored one here.
        ''' </summary>
        Public Shared Sub SetLicence(ByVal User As String, ByVal Key As String)
            Dim mykey As RegistryKey
            Try
                mykey = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence)
            Catch ex As Exception
                mykey = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence, True)
            End Try

            mykey.SetValue("Utilisateur", User)
            mykey.SetValue("Clé", Key)

            mykey.Close()
        End Sub
        ''' <summary>
        ''' Overwrites only the geocoding key, even with "".
        ''' </summary>
        Public Shared Sub SetLicenceGEOCODAGE(ByVal KeyGEO As String)
            Dim mykey As RegistryKey
            Try
                mykey = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence & "\Geocodage")
            Catch ex As Exception
                mykey = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence & "\Geocodage", True)
            End Try

            mykey.SetValue("Clé", KeyGEO)

            mykey.Close()
        End Sub
        ''' <summary>
        ''' Overwrites only the GPS key, even with "".
        ''' </summary>
        Public Shared Sub SetLicenceGPS(ByVal KeyGPS As String)
            Dim mykey As RegistryKey
            Try
                mykey = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence & "\GPS")
            Catch ex As Exception
                mykey = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence & "\GPS", True)
            End Try

            mykey.SetValue("Clé", KeyGPS)

            mykey.Close()
        End Sub
        ''' <summary>
        ''' Overwrites only the organisation-chart key, even with "".
        ''' </summary>
        Public Shared Sub SetLicenceORGANIGRAMME(ByVal KeyOrga As String)
            Dim mykey As RegistryKey
            Try
                mykey = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence & "\Organigramme")
            Catch ex As Exception
                mykey = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence & "\Organigramme", True)
            End Try


            mykey.SetValue("Clé", KeyOrga)

            mykey.Close()
        End Sub
        ''' <summary>
        ''' Builds a French status text from the same tests as GetLicense, for display in the
        ''' licence dialog. Depending on the results, it reports an unlimited licence, a dated
        ''' licence with its end date, an expired dated licence, or the evaluation days left or
        ''' expired. Only the geocoding module's state is mentioned.
        ''' </summary>
        Public Shared Function GetInfoLicence() As String
            Dim Key As String = GetLicenceKey()
            Dim DateEx As String = GetLicenceDateExp()
            Dim KeyGeo As String = GetLicenceKeyModuleGeocodage()
            Dim KeyGPS As String = GetLicenceKeyModuleGPS()
            Dim KeyOrga As String = GetLicenceKeyModuleOrganigramme()

            Dim mystr As String = ""

            ' Inside this branch, IsValidCompletAvantExpiration is True only for the dated form of
            ' the key. That is why this side reports "jusqu'au" with the date, while the Else side
            ' reports an unlimited licence.
            If IsValidKey(Key, DateEx) Then
                If IsValidCompletAvantExpiration(Key, DateEx) Then
                    If IsValidModuleGeocodage(KeyGeo) And IsValidModuleOrganigramme(KeyOrga) Then
                        mystr = "Vous disposez d'une licence complète jusqu'au " & DateEx _
                        & vbCrLf & "NOTE:" & vbTab & "Module de GEOCODAGE actif."
                    Else
                        If IsValidModuleOrganigramme(KeyGeo) Then
                            mystr = "Vous disposez d'une licence complète jusqu'au " & DateEx _
                            & vbCrLf & "NOTE:" & vbTab & "Module de GEOCODAGE inactif."
                        Else
                            If IsValidModuleGeocodage(KeyGeo) Then
                                mystr = "Vous disposez d'une licence complète jusqu'au " & DateEx _
                                & vbCrLf & "NOTE:" & vbTab & "Module de GEOCODAGE actif."
                            Else
                                mystr = "Vous disposez d'une licence complète jusqu'au " & DateEx _
                                & vbCrLf & "NOTE:" & vbTab & "Module de GEOCODAGE inactif."
                            End If
                        End If
                    End If
                Else
                    If IsValidModuleGeocodage(KeyGeo) And IsValidModuleOrganigramme(KeyOrga) Then
                        mystr = "Vous disposez d'une licence complète illimitée" _
                        & vbCrLf & "NOTE:" & vbTab & "Module de GEOCODAGE actif."
                    Else
                        If IsValidModuleGeocodage(KeyGeo) Then
                            mystr = "Vous disposez d'une licence complète illimitée" _
                            & vbCrLf & "NOTE:" & vbTab & "Module de GEOCODAGE actif."
                        Else
                            If IsValidModuleOrganigramme(KeyGeo) Then
                                mystr = "Vous disposez d'une licence complète illimitée" _
                                & vbCrLf & "NOTE:" & vbTab & "Module de GEOCODAGE inactif."
                            Else
                                mystr = "Vous disposez d'une licence complète illimitée" _
                                & vbCrLf & "NOTE:" & vbTab & "Module de GEOCODAGE inactif."
                            End If
                        End If
                    End If
                End If
            Else
                If IsValidCompletAvantExpiration(Key, DateEx) Then
                    mystr = "Votre licence complète a expiré depuis le " & DateEx
                Else
                    If IsValidEvaluationKey(Key) Then
                        Dim nbj As Integer = GetNBJEvaluation()
                        If nbj >= 0 And nbj <= 30 Then
                            mystr = "Vous disposez d'une licence d'évalution, il vous reste " & nbj.ToString & " jours."
                        Else
                            mystr = "Votre licence d'évaluation a expiré."
                        End If
                    Else
                        Dim nbj As Integer = GetNBJEvaluation()
                        If nbj >= 0 And nbj <= 30 Then
                            mystr = "Vous disposez d'une licence d'évalution, il vous reste " & nbj.ToString & " jours."
                        Else
                            mystr = "Votre licence d'évaluation a expiré."
                        End If
                    End If
                End If
            End If
            IsValidModuleGPS(KeyGPS)

            Return mystr
        End Function

        ''' <summary>
        ''' Recomputes the shared Déclarations access levels from the registry, without building a
        ''' license object. GPS is only ever Complet or Evaluation here, never Restreint. A running
        ''' dated key gives CompletLimite, while an unlimited key gives Complet. The
        ''' organisation-chart level is not touched.
        ''' </summary>
        Public Shared Sub ReInitialisationDesLicences()

            Dim Key As String = GetLicenceKey()
            Dim DateEx As String = GetLicenceDateExp()
            Dim KeyGeo As String = GetLicenceKeyModuleGeocodage()
            Dim KeyGPS As String = GetLicenceKeyModuleGPS()

            If IsValidModuleGPS(KeyGPS) Then
                Déclarations.AccesModuleGPS = TypeAcces.Complet
            Else
                Déclarations.AccesModuleGPS = TypeAcces.Evaluation
            End If

            ' The order of the two tests matters. IsValidKey accepts both the unlimited and the
            ' still-running dated forms, and the date-blind test then tells them apart, because it
            ' matches only the dated form.
            If IsValidKey(Key, DateEx) Then
                If IsValidCompletAvantExpiration(Key, DateEx) Then
                    Déclarations.AccesCynorel = TypeAcces.CompletLimite

                    If IsValidModuleGeocodage(KeyGeo) Then
                        Déclarations.AccesModuleGeocodage = TypeAcces.Complet
                    Else
                        Déclarations.AccesModuleGeocodage = TypeAcces.Evaluation
                    End If
                Else
                    Déclarations.AccesCynorel = TypeAcces.Complet

                    If IsValidModuleGeocodage(KeyGeo) Then
                        Déclarations.AccesModuleGeocodage = TypeAcces.Complet
                    Else
                        Déclarations.AccesModuleGeocodage = TypeAcces.Evaluation
                    End If
                End If
            Else
                ' An expired dated key drops both the program and geocoding to Restreint. In that
                ' case, the evaluation window is never consulted.
                If IsValidCompletAvantExpiration(Key, DateEx) Then
                    Déclarations.AccesCynorel = TypeAcces.Restreint
                    Déclarations.AccesModuleGeocodage = TypeAcces.Restreint
                Else
                    ' Both branches give the same outcome, which depends only on whether
                    ' GetNBJEvaluation falls within 0 to 30 days.
                    If IsValidEvaluationKey(Key) Then
                        Dim nbj As Integer = GetNBJEvaluation()
                        If nbj >= 0 And nbj <= 30 Then
                            Déclarations.AccesCynorel = TypeAcces.Evaluation
                            Déclarations.AccesModuleGeocodage = TypeAcces.Evaluation
                        Else
                            Déclarations.AccesCynorel = TypeAcces.Restreint
                            Déclarations.AccesModuleGeocodage = TypeAcces.Restreint
                        End If
                    Else
                        Dim nbj As Integer = GetNBJEvaluation()
                        If nbj >= 0 And nbj <= 30 Then
                            Déclarations.AccesCynorel = TypeAcces.Evaluation
                            Déclarations.AccesModuleGeocodage = TypeAcces.Evaluation
                        Else
                            Déclarations.AccesCynorel = TypeAcces.Restreint
                            Déclarations.AccesModuleGeocodage = TypeAcces.Restreint
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Records an update date both in the registry, in short-date form, and in the loaded
        ''' configuration, so the two stay in step.
        ''' </summary>
        Public Shared Sub SetMiseAJour(ByVal D As Date)
            Dim mykey As RegistryKey
            Try
                mykey = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence)
            Catch ex As Exception
                mykey = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence, True)
            End Try

            mykey.SetValue("DateMiseAJour", D.ToShortDateString)
            Déclarations.CONFIG.GENERAL.LastMaj = D
            mykey.Close()
        End Sub

        ''' <summary>
        ''' Ignores paths that are not existing directories. The vendor key is created first, and
        ''' any failure there is ignored, so that the writable OpenSubKey that follows finds it.
        ''' </summary>
        Public Shared Sub SetPathMAJ(ByVal Path As String)
            If Not Directory.Exists(Path) Then
                Exit Sub
            End If

            Dim mykey As RegistryKey
            Try
                mykey = Registry.CurrentUser.CreateSubKey("Software\Cynorel")
                mykey.Close()
            Catch ex As Exception
            End Try

            mykey = Registry.CurrentUser.OpenSubKey("Software\Cynorel", True)

            mykey.SetValue("PathMAJ", Path)

            Déclarations.CONFIG.GENERAL.mPathMAJ = Path

            mykey.Close()
        End Sub

        ''' <summary>
        ''' Returns the last update date stored in the registry. When the licence key is missing, it
        ''' returns Nothing, which for Date is its default value, midnight of 1 January of year 1. A
        ''' value that cannot be parsed is replaced with today through SetMiseAJour and read again,
        ''' so the first call after a reset reports today.
        ''' </summary>
        Public Shared Function GetLastMiseAJour() As Date

            Dim mykey As RegistryKey
            Try
                mykey = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence, False)
            Catch ex As Exception
                mykey = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence)
            End Try

            If mykey Is Nothing Then
                Return Nothing
            End If
            Dim D As Date
            Try
                D = Date.Parse(mykey.GetValue("DateMiseAJour", ""))
                mykey.Close()
            Catch ex As Exception
                SetMiseAJour(Now)
                mykey = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence, False)
                D = Date.Parse(mykey.GetValue("DateMiseAJour", ""))
                mykey.Close()
            End Try
            Return D
        End Function
    End Class
End Class
