' Builds and describes data-access connectors that all share one IDataAccess shape. GetIDataAccess
' picks the concrete connector for a provider, and ProviderFromString turns a provider name into
' the enum it takes. The base class holds the connection settings and the cursor state (the
' open-recordset flag, the position and the table list) that subclasses read and write through the
' fields and properties. Subclasses report progress by calling onInfolog, which raises InfoLog.
' clsExcelHost starts an Excel automation instance and remembers which process it created, so
' Quitter can end only that process.
Imports Selrazo.parseur
Imports System.Data
Imports System.Data.Common


Namespace Access

''' <summary>
''' Concrete connectors inherit from this class, and callers get one through GetIDataAccess, typed
''' as IDataAccess.
''' </summary>
Public MustInherit Class MyDataAccessFactory
Implements IDataAccess
#Region "Champs"
        ''' <summary>
        ''' These public fields are the same storage the Server, Base, User and PassWord properties
        ''' expose, so subclasses can read mBase directly and get what a caller set through Base.
        ''' </summary>
        Public mProvider As Declarations.ProviderEnum
        Public mServer As String
        Public mBase As String
        Public mUser As String
        Public mPassWord As String
        ''' <summary>
        ''' ConnexionStr is separate from the ConnectionString property, which uses mConnStr, so
        ''' setting one does not change the other.
        ''' </summary>
        Public ConnexionStr As String
        Public HeaderForExcel As Boolean = True
        Public mTable As MyTable
        Private mConnStr As String
        Private mIsConnected As Boolean
        ''' <summary>
        ''' This flag tells the move methods whether a recordset is open; while it is False they
        ''' leave the position unchanged.
        ''' </summary>
        Private mIsRSActivated As Boolean
        Private mPos As Integer
        ''' <summary>
        ''' The list stays Nothing until a subclass's ListeDesTables assigns a new list.
        ''' </summary>
        Private mLTables As List(Of String)
        Class clsExcelHost
        Public xlApp As Object
        ''' <summary>
        ''' This stays 0 unless New finds an EXCEL process that appeared during CreateObject;
        ''' Quitter treats 0 as "nothing to kill".
        ''' </summary>
        Dim ProcId As Integer = 0
        ''' <summary>
        ''' The processes are listed once before and once after the automation object is created.
        ''' The first EXCEL process in the second list whose Id is not in the first list is taken as
        ''' the one this call started. For example, before {EXCEL 100} and after {EXCEL 100, EXCEL
        ''' 204} give ProcId 204.
        ''' </summary>
        Sub New()
        ' recherche parmi les processus en cours s'il en existe déjà un
        ' ouvert d'ou on va le sortir
        Dim DejaExistante As Boolean
        Dim I As Integer
        Dim TabPC() As System.Diagnostics.Process = Diagnostics.Process.GetProcesses
         xlApp = CreateObject("Excel.Application")
         Dim TabPC1() As System.Diagnostics.Process = Diagnostics.Process.GetProcesses
        For i = 0 To TabPC1.GetUpperBound(0)
            If TabPC1(i).ProcessName = "EXCEL" Then
                DejaExistante = True
                Dim J As Integer
                For j = 0 To TabPC.GetUpperBound(0)
                    If TabPC(j).ProcessName = "EXCEL" Then
                        ' A matching Id means this process was already running before
                        ' CreateObject, so it is not counted as new.
                        If TabPC1(i).Id = TabPC(J).Id Then
                            DejaExistante = False
                            Exit For
                        End If
                    End If
                Next
                ' Only the first new EXCEL process is kept; if Excel was already running and no
                ' new process appears, ProcId stays 0.
                If DejaExistante = True Then
                    ProcId = TabPC1(i).Id
                    Exit For
                End If
            End If
        Next
        End Sub
        Sub Quitter()
            If ProcId = 0 Then Exit Sub
            ' This ends the whole process by Id instead of asking the automation object to quit.
            Diagnostics.Process.GetProcessById(ProcId).Kill()
        End Sub
    End Class
#End Region
#Region "proprietes"
    Public MustOverride Property Provider() As Declarations.ProviderEnum Implements IDataAccess.Provider
    Property Position() As Integer Implements IDataAccess.Position
        Get
            Return mPos
        End Get
        Set(ByVal Value As Integer)
            mPos = Value
        End Set
    End Property
    Property Server() As String Implements IDataAccess.Server
        Get
            Return mServer
        End Get
        Set(ByVal Value As String)
            mServer = Value
        End Set
    End Property
    Property Base() As String Implements IDataAccess.Base
        Get
            Return mBase
        End Get
        Set(ByVal Value As String)
            mBase = Value
        End Set
    End Property

    Property User() As String Implements IDataAccess.User
        Get
            Return mUser
        End Get
        Set(ByVal Value As String)
            mUser = Value
        End Set
    End Property
    Property PassWord() As String Implements IDataAccess.PassWord
        Get
            Return mPassWord
        End Get
        Set(ByVal Value As String)
            mPassWord = Value
        End Set
    End Property

    Property ConnectionString() As String Implements IDataAccess.ConnectionString
        Get
            Return mConnStr
        End Get
        Set(ByVal Value As String)
            mConnStr = Value
        End Set
    End Property
    Property Connected() As Boolean Implements IDataAccess.Connected
        Get
            Return mIsConnected
        End Get
        Set(ByVal Value As Boolean)
            mIsConnected = Value
        End Set
    End Property
    Property IsRSActivated() As Boolean Implements IDataAccess.IsRSActivated
        Get
            Return mIsRSActivated
        End Get
        Set(ByVal Value As Boolean)
            mIsRSActivated = Value
        End Set
    End Property
    Property Table() As MyTable Implements IDataAccess.Table
        Get
            Return mTable
        End Get
        Set(ByVal Value As MyTable)
            mTable = Value
        End Set
    End Property
    Property LTables() As List(Of String) Implements IDataAccess.LTables
        Get
            Return mLTables
        End Get
        Set(ByVal Value As List(Of String))
            mLTables = Value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' The rows come from the ADO.NET provider factories registered on the machine, not from
    ''' ProviderEnum.
    ''' </summary>
    Public Shared Function GetAllProviders() As DataTable
        ' Retrieve the installed providers and factories.
        Dim table As DataTable = DbProviderFactories.GetFactoryClasses
        Return table
    End Function
#Region "Constructeurs"

    ''' <summary>
    ''' Each named provider gets its own connector. Any other value, such as SAS, which has no case
    ''' here, gets the generic connector with Provider set to that value so it keeps track of which
    ''' one was asked for.
    ''' </summary>
    Public Shared Function GetIDataAccess(ByVal P As Declarations.ProviderEnum) As IDataAccess
        Select Case P
            Case Declarations.ProviderEnum.ORACLE
                Return New MyDataAccessOracle
            Case Declarations.ProviderEnum.DBASES
                Return New MyDataAccessDBase
            Case Declarations.ProviderEnum.EXCEL
                Return New MyDataAccessExcel
            Case Declarations.ProviderEnum.ACCESS
                Return New MyDataAccessAccess
            Case Declarations.ProviderEnum.TEXT
                Return New MyDataAccessText
            Case Declarations.ProviderEnum.SQLSERVER
                Return New MyDataAccessSqlServer
            Case Declarations.ProviderEnum.MYSQL
                Return New MyDataAccessMySQL
            Case Declarations.ProviderEnum.SELRAZO
                Return New MyDataAccessSELRAZO
            Case Else
                Dim GenericAccess As New MyDataAccessGeneric
                GenericAccess.Provider = P
                Return GenericAccess
        End Select

    End Function
    ''' <summary>
    ''' Matching ignores case, so "mysql" and "MySQL" both give MYSQL.
    ''' </summary>
    Public Shared Function ProviderFromString(ByVal P As String) As Declarations.ProviderEnum
        ' In VB, comparing a string with Nothing is also true for "", so both a null and an empty
        ' name give SQLSERVER.
        If P = Nothing Then Return Declarations.ProviderEnum.SQLSERVER

        ' A name that matches no case reaches End Function without a Return, so the enum's zero
        ' value is returned.
        Select Case P.ToUpper
            Case "ACCESS"
                Return Declarations.ProviderEnum.ACCESS
            Case "ORACLE"
                Return Declarations.ProviderEnum.ORACLE
            Case "EXCEL"
                Return Declarations.ProviderEnum.EXCEL
            Case "SAS"
                Return Declarations.ProviderEnum.SAS
            Case "SQLSERVER"
                Return Declarations.ProviderEnum.SQLSERVER
            Case "MYSQL"
                Return Declarations.ProviderEnum.MYSQL
            Case "SELRAZO"
                Return Declarations.ProviderEnum.SELRAZO
            Case "TEXT"
                Return Declarations.ProviderEnum.TEXT
            Case "DBASES"
                Return Declarations.ProviderEnum.DBASES
        End Select
    End Function
#End Region

#Region "Methodes"

#Region "Methodes de connection"
    ' MustOverridable
    Public MustOverride Function Connexion() As Boolean Implements IDataAccess.Connexion
    Public MustOverride Sub CloseConnexion() Implements IDataAccess.CloseConnexion
    Public MustOverride Sub CloseRecordset() Implements IDataAccess.CloseRecordset
    ' virtual
    Public Overridable Sub MoveNext() Implements IDataAccess.MoveNext
        ' While no recordset is open, calls to MoveNext do not change the position.
        If mIsRSActivated Then mPos += 1
    End Sub
    Public MustOverride Sub MoveFirst() Implements IDataAccess.MoveFirst
    Public MustOverride Sub Move(ByVal n As Integer) Implements IDataAccess.Move
    Public MustOverride Sub MoveLast() Implements IDataAccess.MoveLast

#End Region
#Region "Methodes d'échange avec la base"

    ' MustOverridable
    Public MustOverride Function GetConnectionString() As String Implements IDataAccess.GetConnectionString
    Public MustOverride Function GetTypeVar(ByVal DBType As Object) As Selrazo.Parseur.MyVariable.TypeDeVariable Implements IDataAccess.GetTypeVar
    Public MustOverride Sub ListeDesTables() Implements IDataAccess.ListeDesTables
    Public MustOverride Sub ListeDesVues() Implements IDataAccess.ListeDesVues
    Public MustOverride Function GetFirstSheetName() As String Implements IDataAccess.GetFirstSheetName
    Public MustOverride Sub RequeteSql(ByVal StrSQL As String) Implements IDataAccess.RequeteSql
    Public MustOverride Sub StockDansTable() Implements IDataAccess.StockDansTable
    Public MustOverride Sub StockRequeteDansTable() Implements IDataAccess.StockRequeteDansTable

#End Region
#Region "Fonctions"

    ' Fonction
    Public MustOverride Function GetProvider() As String Implements IDataAccess.GetProvider
#End Region
#End Region

#Region "Evenements"
    '-----------------------------------------------------------------------------------------------------------------------
    ' Evenement LOG
    '-----------------------------------------------------------------------------------------------------------------------
    Event InfoLog(ByVal Info As String) Implements IDataAccess.Infolog
    ''' <summary>
    ''' Subclasses call this to send log lines; anyone handling InfoLog receives the text unchanged.
    ''' </summary>
    Sub onInfolog(ByVal Info As String) Implements IDataAccess.onInfolog
        RaiseEvent InfoLog(Info)
    End Sub
    '-----------------------------------------------------------------------------------------------------------------------
    ' Evenement nouveau recordeset à afficher
    '-----------------------------------------------------------------------------------------------------------------------
    Event AffichePanel(ByVal Index As Short, ByVal Info As String) Implements IDataAccess.AffichePanel
    ''' <summary>
    ''' This raises AffichePanel with the panel index and text it was given.
    ''' </summary>
    Sub onAffichePanel(ByVal Index As Short, ByVal Info As String) Implements IDataAccess.onAffichePanel
        RaiseEvent AffichePanel(Index, Info)
    End Sub
#End Region
End Class
End Namespace
