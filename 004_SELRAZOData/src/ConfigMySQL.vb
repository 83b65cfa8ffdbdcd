' Prepares and starts a MySQL server kept in a mysql folder under the application root.
' DemarreMySQL checks that mysql\bin exists, rebuilds mysql\my.ini from my_saved.ini with basedir
' and datadir pointed at that folder, writes cmysql.bat to run mysqld with that ini, launches the
' batch and sets IsMySQLInstalled. Both file writers reuse the Fs and FWrite fields, so they run
' one after the other. GetMessage returns French text telling the user where to unpack MySQL.
Option Strict On
Option Explicit On

Imports System
Imports System.IO
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports Selrazo.Config

Public Class ConfigMySQL

    ''' <summary>
    ''' Set to True only by DemarreMySQL once the batch has been launched.
    ''' </summary>
    Public IsMySQLInstalled As Boolean = False
    ''' <summary>
    ''' Each writer method reopens Fs and FWrite and closes FWrite before returning.
    ''' </summary>
    Dim Fs As FileStream
    Dim FRead As StreamReader
    Dim FWrite As System.IO.TextWriter

    Public Sub CreateFileMyINI()
        Dim Fichier As String = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mAppRacine & "\my_saved.ini"
        Dim FichierTempo As String = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mAppRacine & "\mysql\my.ini"
        Dim Ligne As String

        FRead = New StreamReader(Fichier, System.Text.Encoding.GetEncoding("iso-8859-1"))

        ' File.Delete does nothing when the file is missing, and clearing an existing file lets
        ' FileMode.CreateNew below succeed.
        File.Delete(FichierTempo)

        Fs = New FileStream(FichierTempo, FileMode.CreateNew, FileAccess.Write, FileShare.None)

        FWrite = New System.IO.StreamWriter(Fs, System.Text.Encoding.GetEncoding("iso-8859-1"))

        Ligne = FRead.ReadLine()
        Try
            Dim VSplit() As String
            While IsNothing(Ligne) = False
                ' Only the text before the first '=' is compared, ignoring case, so "basedir" and
                ' "BASEDIR" match but "basedir =" with a space does not.
                VSplit = Ligne.Split("="c)
                If VSplit(0).ToUpper = "BASEDIR" Then
                    ' MySQL option files treat backslash as an escape, so slashes are used: root
                    ' C:\Selrazo gives basedir=C:/Selrazo/mysql/.
                    Ligne = "basedir=" & Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mAppRacine.Replace("\", "/") & "/mysql/"
                ElseIf VSplit(0).ToUpper = "DATADIR" Then
                    ' With root C:\Selrazo this gives datadir=C:/Selrazo/mysql/Data/.
                    Ligne = "datadir=" & Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mAppRacine.Replace("\", "/") & "/mysql/Data/"
                End If
                FWrite.WriteLine(Ligne)
                Ligne = FRead.ReadLine()
            End While
        Catch ex As Exception
        End Try

        ' Closing the StreamWriter also closes the FileStream it wraps.
        FRead.Close()
        FWrite.Close()

    End Sub
    Public Sub CreateFileCMYSQL()
        Dim Fichier As String = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mAppRacine & "\mysql\bin\cmysql.bat"

        ' The old batch is removed because CreateNew throws when the file already exists.
        File.Delete(Fichier)

        Fs = New FileStream(Fichier, FileMode.CreateNew, FileAccess.Write, FileShare.None)
        FWrite = New System.IO.StreamWriter(Fs, System.Text.Encoding.GetEncoding("iso-8859-1"))

        ' With root C:\Selrazo this writes C:\Selrazo\mysql\bin\mysqld
        ' --defaults-file="C:\Selrazo\mysql\\my.ini".
        Dim Ligne As String = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mAppRacine & "\mysql\bin\mysqld "
        ' The quotes keep the ini path in one argument when the root contains spaces.
        Ligne = Ligne & "--defaults-file=""" & Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mAppRacine & "\mysql\\my.ini"""
        FWrite.WriteLine(Ligne)
        FWrite.Close()

    End Sub
    Public Sub DemarreMySQL()

        ' Without mysql\bin nothing is written or launched, and IsMySQLInstalled is left
        ' unchanged.
        If IO.Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mAppRacine & "\mysql\bin") = False Then Return

        ' Both files must exist before the batch is run below.
        CreateFileMyINI()
        CreateFileCMYSQL()

        ' With Wait set to False, Shell returns at once and mysqld keeps running in its own
        ' minimized window.
        Shell(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mAppRacine & "\mysql\bin\cmysql.bat", AppWinStyle.MinimizedFocus, False)

        IsMySQLInstalled = True

    End Sub
    Public Function GetMessage() As String
        Return "Pour le bon fonctionnement de la Proc SQL, vous devez télécharger une version" & vbCrLf _
               & "de MySQL (3 ou 4) sur internet (gratuit) et décompresser les fichiers dans le " & vbCrLf _
               & "répertoire mysql situé à la racine du dossier d'installation de Cynorel." & vbCrLf _
               & "Inutile de vous soucier de la configuration de MySQL, Cynorel s'en charge."
    End Function

End Class
