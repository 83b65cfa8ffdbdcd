' Runs the DIALOG procedure. SetProcOptions walks the procedure lines in execution order: FENETRE
' lines set the title and size of the shared MyDialog form F, and ADDCONTROL lines add controls
' stacked down the form through CurrentY. After the last line, ExecuteFenetre shows the form
' modally if it holds more than one control. On OK, the syntax built from the controls is sent
' through the Compile event, followed by %Let _DialogCancel = 0; on any other result, only
' _DialogCancel = 1 is sent. A MyErreurException or any other exception closes the form and is
' rethrown as InvalidCastException, while a MyAttentionException is only logged and the loop
' continues.
Namespace Procedures

    Public Class ClasseProcDIALOG

        ''' <summary>
        ''' Raised for misuse that must stop the procedure. The Op overload adds ERREUR lines naming
        ''' the option, and SetProcOptions rethrows the message as an InvalidCastException.
        ''' </summary>
        Private Class MyErreurException
            Inherits Exception
            Public Sub New()
                MyBase.New()
            End Sub
            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
            Public Sub New(ByVal message As String, ByVal Op As Config.MyOption)
                MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbCrLf & "ERREUR:" & vbTab & message)
            End Sub
            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        ''' <summary>
        ''' Warning that lets processing go on: SetProcOptions logs its message and moves to the
        ''' next line.
        ''' </summary>
        Private Class MyAttentionException
            Inherits Exception
            Public Sub New()
                MyBase.New()
            End Sub
            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
            Public Sub New(ByVal message As String, ByVal Op As Config.MyOption)
                MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf & "ATTENTION:" & vbTab & message)
            End Sub
            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        ''' <summary>
        ''' mP holds the procedure being run. F is the single dialog built up across all lines and
        ''' shown at the end.
        ''' </summary>
        Private mP As Config.MyProc
        Private F As New Windows.Forms.MyDialog
        ''' <summary>
        ''' CurrentY starts at 0 and is the default Y of the next ADDCONTROL. After each added
        ''' control it is set from F.GetBottomIC, so controls without a Y stack below the previous
        ''' one.
        ''' </summary>
        Private CurrentY As Integer = 0

        Public Event InfoLog(ByVal Info As String)
        ''' <summary>
        ''' The calls in this class raise Compile with Silent False and Forced True.
        ''' </summary>
        Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)

        Public Sub SetProcOptions(ByVal P As Config.MyProc)
            mP = P
            Dim Start As Date
            Start = Now
            Me.onInfoLog("")
            Me.onInfoLog("")
            Me.onInfoLog("NOTE:" & vbTab & "Début de la Proc DIALOG, " & Start.ToLongDateString() & " " & Start.ToLongTimeString())
            Me.onInfoLog("")
            Dim i As Integer

            ' Lines are fetched by position from 1 to the count, in execution order.
            For i = 1 To mP.GetNbLignesMultipleExecution
                Dim Ligne As Config.MyOption
                Ligne = mP.GetItemByExecutionOrder(i)
                Try
                    ExecuteOption(Ligne)
                Catch MyEx As MyErreurException
                    ' The form is closed before the InvalidCastException carrying the original
                    ' message is thrown to the caller.
                    F.Close()
                    Throw New System.InvalidCastException(MyEx.Message)
                Catch MyEx As MyAttentionException
                    Me.onInfoLog(MyEx.Message)
                Catch MyEx As Exception
                    F.Close()
                    Throw New System.InvalidCastException(MyEx.Message)
                End Try
            Next

            ' Runs once, after every line has been processed; this is the only place the form is
            ' shown.
            ExecuteFenetre()

            Dim Span As TimeSpan
            Span = DateTime.Now.Subtract(Start)
            Me.onInfoLog("")
            Me.onInfoLog("NOTE:" & vbTab & "Fin de la Proc DIALOG, le traitement a pris : " & m_FonctionsDivers.FormatIntervalTemps(Span))
            Me.onInfoLog("")
        End Sub

        Private Sub ExecuteFenetre()
            ' With one control or fewer, nothing is shown and no _DialogCancel value is sent.
            If F.Controls.Count > 1 Then
                If F.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    ' GetSyntaxe builds the code from the controls. It is logged and compiled
                    ' first, then _DialogCancel is set to 0; any result other than OK sets it to 1
                    ' instead.
                    Dim Code As String = F.GetSyntaxe
                    Me.onInfoLog("NOTE:" & vbTab & "Exécution de la syntaxe suivante :")
                    Me.onInfoLog(Code)
                    Me.onCompile(Code, False, True)
                    Me.onInfoLog("%Let _DialogCancel = 0 ;")
                    Me.onCompile("%Let _DialogCancel = 0 ;", False, True)
                Else
                    Me.onInfoLog("%Let _DialogCancel = 1 ;")
                    Me.onCompile("%Let _DialogCancel = 1 ;", False, True)
                End If
                F.Close()
                F.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' An uninitialised option stops the procedure. Names are matched by prefix, so ADDCONTROL
        ''' and FENETRE names may carry a suffix, and lines with other names are ignored.
        ''' </summary>
        Private Sub ExecuteOption(ByVal Op As Config.MyOption)
            If Not Op.IsInit Then
                Throw New MyErreurException("L'option " & Op.NomAvecCasse & " n'est pas correctement utilisée.")
            End If

            If Op.Nom.StartsWith("ADDCONTROL") Then
                GestionADDCONTROL(Op)
            ElseIf Op.Nom.StartsWith("FENETRE") Then
                GestionFENETRE(Op)
            End If
        End Sub

        Private Sub GestionADDCONTROL(ByVal Op As Config.MyOption)
            If Op.IsInit Then
                Try
                    If Op.Args("NOM").IsInit Then
                        Dim Height As Integer
                        Dim X As Integer
                        Dim Y As Integer
                        Dim Width As Integer
                        Dim NomCourt As String
                        Dim Valeur As String
                        Dim Texte As String
                        Dim IsMultiLigne As Boolean
                        Dim TypeControl As Windows.Forms.MyDialog.TypeControl
                        Dim MonIC As Windows.Forms.IControlDialog
                        ' NOM must pass IsValidNomVariableMMT. Otherwise a MyErreurException is
                        ' thrown, passes through the catch below unchanged and stops the
                        ' procedure.
                        If Not Config.Fonctions.IsValidNomVariableMMT(Op.Args("NOM").GetString("")) Then
                            Throw New MyErreurException("Le nom court de l'item " & Op.Args("NOM").GetString("") & " n'est pas valide.", Op)
                        End If
                        ' Defaults: Y is CurrentY, X is 10, LABEL is the NOM value and HEIGHT is
                        ' 40.
                        Y = Op.Args("Y").GetInteger(CurrentY)
                        X = Op.Args("X").GetInteger(10)
                        NomCourt = Op.Args("NOM").GetString("")
                        Texte = Op.Args("LABEL").GetString(NomCourt)
                        ' WIDTH defaults to the form width minus X on each side, or to the full
                        ' width when X is too large. For a form 400 wide, X 10 gives 380, while X
                        ' 250 gives 400.
                        If F.Width > 2 * X Then
                            Width = F.Width - 2 * X
                        Else
                            Width = F.Width
                        End If
                        Width = Op.Args("WIDTH").GetInteger(Width)
                        Height = Op.Args("HEIGHT").GetInteger(40)
                        Valeur = Op.Args("VALEURDEFAUT").GetString("")
                        IsMultiLigne = Op.Args("ISMULTILIGNE").IsInit
                        ' TYPE is parsed case-insensitively against the TypeControl names. An
                        ' unknown or empty name falls back to None instead of failing.
                        TypeControl = Windows.Forms.MyDialog.TypeControl.None

                        If Op.Args("TYPE").IsInit Then
                            Try
                                TypeControl = CInt([Enum].Parse(GetType(Windows.Forms.MyDialog.TypeControl), Op.Args("TYPE").GetString(""), True))
                            Catch ex As Exception
                                TypeControl = Windows.Forms.MyDialog.TypeControl.None
                            End Try
                        End If
                        If TypeControl = Windows.Forms.MyDialog.TypeControl.Numeric Then
                            ' A Numeric control starts with "1". It receives VALEURDEFAUT only
                            ' after MINVALUE and MAXVALUE (defaults 0 and 1000) have been set
                            ' below.
                            MonIC = F.AddControl(TypeControl, NomCourt, New System.Drawing.Point(X, Y), Width, Height, "1", Texte, IsMultiLigne)
                        Else
                            MonIC = F.AddControl(TypeControl, NomCourt, New System.Drawing.Point(X, Y), Width, Height, Valeur, Texte, IsMultiLigne)
                        End If

                        ' File and Numeric controls get extra settings by casting MonIC to their
                        ' concrete class; PATTERN defaults to *.*.
                        If TypeControl = Windows.Forms.MyDialog.TypeControl.File Then
                            DirectCast(MonIC, Windows.Forms.MyFileControl).Pattern = Op.Args("PATTERN").GetString("*.*")
                        ElseIf TypeControl = Windows.Forms.MyDialog.TypeControl.Numeric Then
                            DirectCast(MonIC, Windows.Forms.MyNumericControl).MinValue = Op.Args("MINVALUE").GetInteger(0)
                            DirectCast(MonIC, Windows.Forms.MyNumericControl).MaxValue = Op.Args("MAXVALUE").GetInteger(1000)
                            DirectCast(MonIC, Windows.Forms.MyNumericControl).ControlText = Valeur
                        End If

                        ' SetSize and GetBottomIC are called after the control is added, so the
                        ' next default Y is taken from the form including this control.
                        F.SetSize()
                        CurrentY = F.GetBottomIC
                    End If

                    ' Option messages are logged even when NOM is absent and no control is added.
                    If Op.IsMessages() Then
                        Me.onInfoLog(Op.GetMessages())
                    End If
                Catch MyEx As MyErreurException
                    ' This class's own exceptions are rethrown unchanged. Any other error is
                    ' logged as an ATTENTION and processing continues.
                    Throw MyEx
                Catch MyEx As MyAttentionException
                    Throw MyEx
                Catch ex As Exception
                    Me.onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option ADDCONTROL, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
                End Try
            End If
        End Sub

        Private Sub GestionFENETRE(ByVal Op As Config.MyOption)
            If Op.IsInit Then
                Try
                    ' TEXTE is applied only when present, and WIDTH and HEIGHT fall back to the
                    ' current size, so a FENETRE line can change any subset. ADDCONTROL takes its
                    ' default width from F.Width, so FENETRE lines that run before it affect
                    ' control widths.
                    If Op.Args("TEXTE").IsInit Then
                        F.Text = Op.Args("TEXTE").GetString(F.Text)
                    End If
                    F.Width = Op.Args("WIDTH").GetInteger(F.Width)
                    F.Height = Op.Args("HEIGHT").GetInteger(F.Height)

                    If Op.IsMessages() Then
                        Me.onInfoLog(Op.GetMessages())
                    End If

                Catch MyEx As MyErreurException
                    Throw MyEx
                Catch MyEx As MyAttentionException
                    Throw MyEx
                Catch ex As Exception
                    Me.onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option FENETRE, " & vbCrLf & "ATTENTION:" & vbTab & ex.Message)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Adds the ATTENTION prefix and a tab. onInfoLogNOTE does the same with NOTE, and
        ''' onInfoLog sends the text unchanged.
        ''' </summary>
        Protected Sub onInfoLogATTENTION(ByVal Info As String)
            RaiseEvent InfoLog("ATTENTION:" & vbTab & Info)
        End Sub

        Protected Sub onInfoLogNOTE(ByVal Info As String)
            RaiseEvent InfoLog("NOTE:" & vbTab & Info)
        End Sub

        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent InfoLog(Info)
        End Sub

        Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
            RaiseEvent Compile(Code, Silent, Forced)
        End Sub

    End Class

End Namespace
