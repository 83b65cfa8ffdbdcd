' Sorts the records of a map file by one or more attribute variables and saves the result as a new
' MSH map, through a shared CartesControl given at construction. SetProcOptions checks that
' SOURCE, BY and SAVEAS are all present, opens the source map in the control, takes the currently
' selected layer, checks each requested variable against its attribute table, then calls the
' layer's TriMSH and reopens the written map. Errors raised along the way are wrapped in the
' private exception classes, which add a severity prefix and the option name. All of them leave
' the procedure as InvalidCastException, while progress goes out through the Infolog event.
Option Strict On
Option Explicit On

Imports Selrazo.Carte.Procedures
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Config
Namespace Procedures


    ''' <summary>
    '''           Procedure TRIMSH
    ''' </summary>
    ''' <remarks><para>
    ''' <Code language:="Proc TRIMSH [options] ">
    '''  Proc TRIMSH SOURCE=COMMUNE.MSH BY=LAEQ,POPULATION SAVEAS=COMMUNEIDX.MSH
    ''' </Code>
    ''' </para></remarks>
    Public Class ClasseProcTRIMSH


#Region ": Declenchement de la Proc"

        ''' <summary>
        ''' Map control shared with the caller; it opens maps and supplies the selected layer, so a
        ''' sort acts on whatever the control has selected.
        ''' </summary>
        Private mCC As CartesControl
#Region "Definition des Exceptions liees a la procedure TRIMSH"
        ''' <summary>
        ''' Failure that stops the procedure; the option-based constructor adds an ERREUR prefix and
        ''' the option name to the message.
        ''' </summary>
        Private Class MyErreurException
            Inherits Exception

            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub

            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbNewLine & "ERREUR:" & vbTab & message)
            End Sub

            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub

        End Class

        ''' <summary>
        ''' Warning counterpart with an ATTENTION prefix; it is caught the same way as the error
        ''' class, so it too ends the run.
        ''' </summary>
        Private Class MyAttentionException
            Inherits Exception

            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub

            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbNewLine & "ATTENTION:" & vbTab & message)
            End Sub

            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub

        End Class
#End Region


        Public Sub New(ByVal Gr As CartesControl)
            mCC = Gr
        End Sub

        ''' <summary>
        ''' Runs one TRIMSH procedure; the three required options are checked together before any
        ''' map is opened or changed.
        ''' </summary>
        Public Sub SetProcOptions(ByVal P As MyProc)
            Dim t As DateTime = Now

            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Début de la Proc TRIMSH, " & t.ToLongDateString() & " " & t.ToLongTimeString())
            onInfoLog("")

            ' NOREDRAW only decides whether the control redraws when the sorted map is reopened.
            IsRedraw = Not (P.Item("NOREDRAW").IsInit)
            Try

                If P.Item("SAVEAS").IsInit And P.Item("SOURCE").IsInit And P.Item("BY").IsInit Then

                    ' Without a NOM argument on SOURCE no map is opened, and the layer already
                    ' selected in the control is the one sorted.
                    If P.Item("SOURCE").Args("NOM").IsInit Then
                        MSH = RenvoiFichier(P.Item("SOURCE").Args("NOM").GetString(""), ".msh", False)
                        If Not IO.File.Exists(MSH) Then
                            Throw New MyErreurException("Le fond de carte " & P.Item("SOURCE").Args("NOM").GetString("") & " n'existe pas !", P.Item("SOURCE"))
                        Else
                            ' Opening the map is what makes it the selected layer read just below.
                            mCC.OuvreMSH(MSH, "", False)
                        End If
                    End If

                    '--- recupère la couche sélectionnée
                    Dim CSelrazo As MyCoucheFactory = mCC.GetCoucheFactorySelected()

                    ' On traite des données attributaires
                    If Not CSelrazo Is Nothing Then
                        If Not CSelrazo.TableSELRAZO Is Nothing Then
                            Dim ficmig As String = CSelrazo.TableSELRAZO.Fichier
                            ficmig = ficmig.Substring(0, ficmig.Length - 4) + ".msh"

                            '-- Recuperation des options
                            Dim Vars As String = P.Item("BY").Args("VARS").GetString("")
                            ' --- verification que les variables qui ont ete passées en Options dans la liste des variables  
                            Dim lst() As String = Vars.Split(CChar(" "))
                            Dim i As Integer
                            Dim vari As String
                            For i = 0 To lst.Length - 1
                                vari = lst(i)
                                If Not CSelrazo.TableSELRAZO.VariablesAttributs.VariableExiste(vari) Then
                                    Throw New MyErreurException("La variable " & vari & " n'est pas dans la table !", P.Item("BY"))
                                End If
                            Next

                            ' Verif sav: OK 
                            If P.Item("SAVEAS").IsInit Then
                                If P.Item("SAVEAS").Args("NOM").IsInit Then
                                    ' The SAVEAS name is resolved as an .msh file and then
                                    ' stripped of its extension, because TriMSH takes a prefix for
                                    ' the files it writes.
                                    Prefix = RenvoiFichier(P.Item("SAVEAS").Args("NOM").GetString(""), ".msh", False)
                                    Prefix = GetFullPathWithOutExtension(Prefix)

                                    If Not IsValidePathMSHorSELRAZO(Prefix) Then
                                        Throw New MyErreurException("Le prefix " & P.Item("SAVEAS").Args("NOM").GetString("") & " n'est pas un chemin valide !", P.Item("SAVEAS"))
                                    End If

                                    ' The attribute table is closed before sorting, so TriMSH runs
                                    ' while the source table is not open.
                                    CSelrazo.TableSELRAZO.CloseTable()
                                    CSelrazo.TriMSH(Prefix, Vars, CSelrazo.TableSELRAZO, CSelrazo.IDIndex)

                                    ' The output is reopened only when a map with that prefix
                                    ' exists, with redrawing skipped under NOREDRAW.
                                    If FondCarteExist(Prefix) Then
                                        mCC.OuvreMSH(Prefix & ".msh", "", Not P.Item("NOREDRAW").IsInit)
                                    End If

                                End If
                            Else
                                onInfoLog("ERREUR:" & vbTab & "Vous devez définir un fond de caret de destination avec l'option SAVEAS")
                            End If

                        Else
                            onInfoLog("ERREUR:" & vbTab & "Le fond de carte " & CSelrazo.NomCouche & " ne contient pas de données")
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


            Dim tf As TimeSpan = System.DateTime.Now.Subtract(t)
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Fin de la Proc TRIMSH, le traitement a pris : " & FormatIntervalTemps(tf))
            onInfoLog("")

        End Sub

        ''' <summary>
        ''' State kept between the steps of SetProcOptions: the output prefix and the resolved
        ''' source path.
        ''' </summary>
        Private Prefix As String, MSH As String, ByVar As String

        ''' <summary>
        ''' Handler for panel messages: each text is logged indented by two tabs, with a blank line
        ''' after panel index 3 to separate groups.
        ''' </summary>
        Public Sub onAffichePanel(ByVal Sender As ICarte, ByVal Index As Short, ByVal Text As String, ByVal Mode As ModeDonneesPanel)


            onInfoLog(vbTab & vbTab & Text)

            If Index = 3 Then
                onInfoLog("")
            End If


        End Sub


        Private IsRedraw As Boolean


#End Region

#Region "Infolog"

        Public Event Infolog(ByVal Info As String)
        ''' <summary>
        ''' Raising with no subscriber does nothing, so messages are lost unless the caller handles
        ''' Infolog.
        ''' </summary>
        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent Infolog(Info)
        End Sub

#End Region


    End Class

End Namespace
