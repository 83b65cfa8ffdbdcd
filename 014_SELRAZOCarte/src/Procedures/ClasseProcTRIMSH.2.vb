' Sorts the features of a map by one or more attribute variables into a new map and opens it.
' SetProcOptions needs the SOURCE, BY and SAVEAS options: it opens the SOURCE map if named, checks
' each BY variable against the selected layer's table, derives the destination from SAVEAS NOM and
' hands the work to CartesControl.TriMSH. Failed checks throw and, like any error, leave the
' method as InvalidCastException; a missing layer, table or option is only logged.
Imports SELRAZO.Utilities
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Config
Namespace Procedures
Public Class ClasseProcTRIMSH

    Public Event Infolog(ByVal Info As String)

    Private mCC As CartesControl
    ''' <summary>
    ''' Prefix is the SAVEAS destination without .msh; MSH is the resolved SOURCE path.
    ''' </summary>
    Private Prefix As String, MSH As String, ByVar As String
    Private IsRedraw As Boolean

    Public Sub New(ByVal Gr As CartesControl)
        mCC = Gr
    End Sub

    Public Sub SetProcOptions(ByVal P As MyProc)
        Dim HeureD As DateTime = Now()
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc TRIMSH, " & HeureD.ToLongDateString & " " & HeureD.ToLongTimeString)
        onInfoLog("")
        ' The same NOREDRAW test decides the redraw when the sorted map is opened.
        IsRedraw = Not P.Item("NOREDRAW").IsInit
        Try
            ' All three options must be present; And evaluates each lookup.
            If P.Item("SAVEAS").IsInit And P.Item("SOURCE").IsInit And P.Item("BY").IsInit Then
                'Lecture des options

                If P.Item("SOURCE").Args("NOM").IsInit Then
                    MSH = RenvoiFichier(P.Item("SOURCE").Args("NOM").GetString(""), ".msh")
                    If IO.File.Exists(MSH) = False Then
                        Throw New MyErreurException("Le fond de carte " & P.Item("SOURCE").Args("NOM").GetString("") & " n'existe pas !", P.Item("SOURCE"))
                    End If
                    mCC.OuvreMSH(MSH)
                End If

                ' Without SOURCE NOM the sort works on the layer already selected in the control.
                Dim Fond As Base.Divers.IAttributable = mCC.GetIAttributableSelected()

                If Fond IsNot Nothing Then
                    If Not Fond.TableSELRAZO Is Nothing Then
                        Dim FileOrigInit As String = Fond.TableSELRAZO.Fichier
                        FileOrigInit = FileOrigInit.Substring(0, FileOrigInit.Length - 4) & ".msh"

                        Dim Vars = P.Item("BY").Args("VARS").GetString("")
                        ' Names are split on single spaces, and each must be a variable of the
                        ' table, or the first missing one stops the procedure. Doubled spaces give
                        ' empty names that are checked too.
                        Dim tvars As String() = Vars.Split(" ")
                        For Each V In tvars
                            'Vérif que la variable saisie est bien dans la table du fffond de carte
                            If Fond.TableSELRAZO.VariablesAttributs.VariableExiste(V) = -1 Then
                                Throw New MyErreurException("La variable " & V & " n'est pas dans la table !", P.Item("BY"))
                            End If
                        Next
                        If P.Item("SAVEAS").IsInit Then
                            If P.Item("SAVEAS").Args("NOM").IsInit Then
                                Prefix = RenvoiFichier(P.Item("SAVEAS").Args("NOM").GetString(""), ".msh")
                                ' Removes the four characters of .msh, so D:\cartes\com.msh
                                ' becomes D:\cartes\com, the form passed to TriMSH and
                                ' FondCarteExist; .msh is appended again to open the result.
                                Prefix = Prefix.Substring(0, Prefix.Length - 4)
                                If Not IsValidePathMSHorSELRAZO(Prefix) Then
                                    Throw New MyErreurException("Le prefix " & P.Item("SAVEAS").Args("NOM").GetString("") & " n'est pas un chemin valide !", P.Item("SAVEAS"))
                                End If
                                ' Closes the table before it goes to TriMSH along with the raw
                                ' variable list and the layer's IDIndex.
                                Fond.TableSELRAZO.CloseTable()
                                mCC.TriMSH(Prefix, Vars, Fond.TableSELRAZO, Fond.IDIndex, False)
                                ' The result is opened only if a map now exists at Prefix; redraw
                                ' is passed as True unless NOREDRAW was given.
                                If Carte.Formats.MSH.MyMSHInfo.FondCarteExist(Prefix) Then mCC.OuvreMSH(Prefix & ".msh", "", P.Item("NOREDRAW").IsInit = False)
                            Else
                                onInfoLog("ERREUR:" & vbTab & "Vous devez définir un fond de caret de destination avec l'option SAVEAS")
                            End If
                        End If
                    Else
                        onInfoLog("ERREUR:" & vbTab & "Le fond de carte " & Fond.NomCouche & " ne contient pas de données")
                    End If
                Else
                    onInfoLog("ERREUR:" & vbTab & "Vous devez ouvrir un fond de carte avant d'utiliser la Proc TRIMSH")
                End If
            Else
                onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc TRIMSH, utilisez les options SOURCE, BY et SAVEAS")
            End If

        Catch ex As MyErreurException
            Throw New InvalidCastException(ex.Message)
        Catch ex As MyAttentionException
            Throw New InvalidCastException(ex.Message)
        Catch ex As Exception
            Throw New InvalidCastException(ex.Message)
        End Try
        Dim MsgFin As String = "NOTE:" & vbTab & "Fin de la Proc TRIMSH, le traitement a pris : " & Fonctions.FormatIntervalTemps(System.DateTime.Now.Subtract(HeureD))
        onInfoLog("")
        onInfoLog(MsgFin)
        onInfoLog("")

    End Sub
    ''' <summary>
    ''' Given an option, the message becomes two ERREUR lines naming the option and saying
    ''' processing stops.
    ''' </summary>
    Private Class MyErreurException : Inherits System.Exception
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbCrLf & "ERREUR:" & vbTab & message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As System.Exception)
            MyBase.New(message, inner)
        End Sub

    End Class
    ''' <summary>
    ''' Like the error type but with ATTENTION lines saying processing continues; SetProcOptions
    ''' still converts it to InvalidCastException.
    ''' </summary>
    Private Class MyAttentionException : Inherits System.Exception
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf & "ATTENTION:" & vbTab & message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As System.Exception)
            MyBase.New(message, inner)
        End Sub

    End Class
    ''' <summary>
    ''' Relays panel text indented by two tabs, adding a blank line after Index 3; Sender and Mode
    ''' are not used.
    ''' </summary>
    Public Sub onAffichePanel(ByVal Sender As Base.Divers.ICarte, ByVal Index As Short, ByVal Text As String, ByVal Mode As Base.Divers.ModeDonneesPanel)

        onInfoLog(vbTab & vbTab & Text)
        If Index = 3 Then onInfoLog("")
    End Sub

    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent Infolog(Info)
    End Sub

End Class
End Namespace
