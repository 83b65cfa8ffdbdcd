' Writes the polygons of the currently selected map layer as a minified JavaScript file for Google
' Maps. The file holds a function that fills an array of google.maps.Polygon objects and,
' optionally, a parallel array of attribute records. The class works on the map control passed to
' its constructor. SetProcOptions reads the JAVASCRIPT, SAVEAS and DATAS options, validates them,
' builds the whole script in memory, minifies it and writes it in one go. Validation failures and
' any other exception reach the caller as an InvalidCastException carrying the message, while
' routine progress goes out through the InfoLog event.
Imports Microsoft.Ajax.Utilities
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Formats
Imports Selrazo.Parseur
Imports System.IO
Imports System.Windows.Forms
Imports Selrazo.Config

Namespace Procedures


    Public Class ClasseProcGOOGLEMAPJS

        ''' <summary>
        ''' Evènement de proposition de log
        ''' </summary>
        ''' <param name="Info">La proposition de log</param>
        ''' <remarks></remarks>
        Event InfoLog(ByVal Info As String)

        ''' <summary>
        ''' Raised from AffichePanels, which lets outside code forward a panel index and text to
        ''' this class's listeners.
        ''' </summary>
        Event AffichePanel(ByVal Index As Short, ByVal Info As String)

        Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        'Pour la gestion de la copie de fichiers de données sans décompression
        Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)

        ''' <summary>
        ''' Map control supplied at construction; when it is Nothing, SetProcOptions only logs its
        ''' start and end lines.
        ''' </summary>
        Private mCC As CartesControl
        ''' <summary>
        ''' Keeps the proc last passed to SetProcOptions.
        ''' </summary>
        Private mP As MyProc
        ''' <summary>
        ''' The selected layer whose polygons are written.
        ''' </summary>
        Private IA As Couches.MyCoucheFactory

        Public Sub New(ByVal Gr As CartesControl)
            mCC = Gr
        End Sub

        Public Sub AffichePanels(ByVal Index As Short, ByVal Info As String)
            RaiseEvent AffichePanel(Index, Info)
        End Sub

        Public Sub SetProcOptions(ByVal P As Config.MyProc)
            mP = P
            Dim DateCMD As Date = Now
            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & ControlChars.Tab & "Début de la Proc GOOGLEMAPJS, " & DateCMD.ToLongDateString & " " & DateCMD.ToLongTimeString)
            onInfoLog("")
            ' A missing control is skipped without a message, whereas a control with no open map
            ' logs an error asking for one to be opened first.
            If mCC IsNot Nothing Then
                If mCC.mCarte IsNot Nothing Then
                    IA = mCC.GetCoucheFactorySelected()

                    ' A layer must be selected and JAVASCRIPT and SAVEAS are required. DATAS stays
                    ' optional; without it only the polygon array is written.
                    If Not (IA Is Nothing) And P("JAVASCRIPT").IsInit And P("SAVEAS").IsInit Then
                        'Lance le traitement
                        Dim Data As String = ""
                        Dim Vars() As String
                        Dim PrefixPoints As String
                        Dim NomFichier, PrefixVars As String
                        Dim NomFonctionQUERYGeoCoord, NomTableau, NomPolys, NomMap As String
                        Dim Opacite As Double = 100
                        Dim OpaciteFond As Double = 1
                        Dim F As System.IO.StreamWriter = Nothing
                        Try
                            If P("JAVASCRIPT").IsInit Then
                                ' Each name used in the generated script has a default, so
                                ' JAVASCRIPT can be given without arguments, e.g. polys for the
                                ' polygon array and loadPolys for the function.
                                PrefixVars = P("JAVASCRIPT").Args("PREFIXVARS").GetString("coords")
                                NomPolys = P("JAVASCRIPT").Args("NOMPOLYS").GetString("polys")
                                NomFonctionQUERYGeoCoord = P("JAVASCRIPT").Args("NOMFONCTION").GetString("loadPolys")
                                NomMap = P("JAVASCRIPT").Args("NOMMAP").GetString("map")
                                ' The option is a percentage divided by 100 and then kept between
                                ' 0.1 and 1, e.g. OPACITE 60 gives 0.6, 0 or less gives 0.1, 150
                                ' gives 1, and an absent value keeps 100, giving 1.
                                Opacite = P("JAVASCRIPT").Args("OPACITE").GetNumber(Opacite) / 100
                                If Opacite > 1 Then Opacite = 1
                                If Opacite <= 0 Then Opacite = 0.1
                                ' The background opacity sits 0.2 above the stroke opacity, capped
                                ' at 1, e.g. 0.6 gives 0.8 and 0.9 gives 1.
                                OpaciteFond = Opacite + 0.2
                                If OpaciteFond > 1 Then OpaciteFond = 1
                            End If
                            If P("SAVEAS").IsInit Then
                                If P("SAVEAS").Args("NOM").IsInit Then
                                    NomFichier = Config.Fonctions.RenvoiFichier(P("SAVEAS").Args("NOM").GetString(""), ".js", False)
                                    ' Removes the last three characters, which are the extension
                                    ' when the resolved name ends in .js, e.g. zones.js gives
                                    ' zones. That prefix must pass the path check or processing
                                    ' stops.
                                    PrefixPoints = NomFichier.Substring(0, NomFichier.Length - 3)
                                    If Not Config.Fonctions.IsValidePathMSHorSELRAZO(PrefixPoints) Then
                                        Throw New MyErreurException("Le prefix " & P("SAVEAS").Args("NOM").GetString("") & " n'est pas un chemin valide !", P("SAVEAS"))
                                    End If
                                Else
                                    Throw New MyErreurException("Vous devez renseigner l'argument NOM !", P("SAVEAS"))
                                End If
                            End If

                            If P("DATAS").IsInit Then
                                Data = P("DATAS").Args("LISTEVARS").GetString("")
                                NomTableau = P("DATAS").Args("NOMTABLEAU").GetString("dataArray")
                                If Data <> "" Then
                                    ' _ALL_, in any case, exports every attribute variable of the
                                    ' layer's table. Slot 0 is INDEX, so the array is one longer
                                    ' than the variable count, e.g. three variables give INDEX
                                    ' plus those three.
                                    If Data.ToUpper = "_ALL_" Then
                                        ReDim Vars(IA.TableSELRAZO.VariablesAttributs.Count)
                                        Vars(0) = "INDEX"
                                        For I As Integer = 0 To IA.TableSELRAZO.VariablesAttributs.Count - 1
                                            Vars(I + 1) = IA.TableSELRAZO.VariablesAttributs.Item(I).Nom
                                        Next
                                    Else
                                        ' An explicit list may be separated by spaces or commas,
                                        ' with empty entries dropped, e.g. "POP, SURF" becomes
                                        ' INDEX, POP, SURF. Every name after INDEX must exist in
                                        ' the table or processing stops.
                                        Vars = ("INDEX " & Data).Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                                        For I As Integer = 1 To Vars.Length - 1
                                            If Not (IA.TableSELRAZO.VariablesAttributs.VariableExiste(Vars(I))) Then
                                                Throw New MyErreurException("La variable " & Vars(I) & " n'existe pas dans le tableau de données !", P("DATAS"))
                                            End If
                                        Next
                                    End If
                                Else
                                    Throw New MyErreurException("Vous devez renseigner des variables pour l'argument LISTEVARS !", P("DATAS"))
                                End If
                            End If

                            ' Any existing output is removed first, so the file holds only this
                            ' run's script.
                            If File.Exists(NomFichier) Then File.Delete(NomFichier)

                            F = File.CreateText(NomFichier)
                            ' The whole script builds up in this string, and nothing is written to
                            ' the file until minification is done. A failure before that leaves
                            ' the newly created file empty.
                            Dim DataStr As String = ""

                            DataStr += "var " & NomPolys & " = [] ;" & ControlChars.CrLf

                            ' The data array is declared only when DATAS supplied variables.
                            If Data <> "" Then
                                DataStr += "var " & NomTableau & " = [] ;" & ControlChars.CrLf
                            End If
                            DataStr += ControlChars.CrLf

                            DataStr += "function " & NomFonctionQUERYGeoCoord & "() {" & ControlChars.CrLf
                            Dim ID As Integer = 0
                            Dim ListePol As MyCartes = IA
                            ' The layer's points and their items are loaded on demand before the
                            ' polygon parts are read.
                            If Not ListePol.IsOpenPTS Then
                                ListePol.OpenPTS()
                                ListePol.OpenPTSItems()
                            End If
                            ' The outer loop runs over the map objects of the layer and the inner
                            ' loop over the parts in mPts. Each part becomes one polygon, so for I
                            ' = 3 an object with two parts yields P3_0 and P3_1.
                            For I As Integer = 0 To ListePol.Count - 1
                                Dim Ca As MyCarte = ListePol(I)
                                For J As Integer = 0 To Ca.mPts.Count - 1
                                    Dim Polg As Parseur.GeoProjections.MyTriPointArray = Ca.mPts(J).mOp
                                    ' Names are unique per object and part, e.g. a2_1 holds the
                                    ' path and P2_1 the polygon for part 1 of object 2.
                                    Dim NomVarListe As Object = "a" & I.ToString & "_" & J.ToString
                                    Dim NomVarPolg As Object = "P" & I.ToString & "_" & J.ToString

                                    DataStr += ControlChars.CrLf

                                    DataStr += ControlChars.Tab & "//Création du polygone " & NomVarPolg & ControlChars.CrLf

                                    DataStr += ControlChars.Tab & NomVarListe & " = [];" & ControlChars.CrLf

                                    For L As Integer = 0 To Polg.Count - 1
                                        ' LatLng takes latitude first, so Y is written before X.
                                        ' The replacement turns a culture decimal comma into the
                                        ' dot JavaScript needs, e.g. 45,75 becomes 45.75.
                                        DataStr += ControlChars.Tab & NomVarListe & ".push(new google.maps.LatLng(" & Polg.Item(L).Y.ToString.Replace(",", ".") & "," & Polg.Item(L).X.ToString.Replace(",", ".") & "));" & ControlChars.CrLf
                                        ID += 1
                                    Next

                                    ' The fill colour comes from the interior's first colour and
                                    ' the stroke colour from the border's first colour. Each is
                                    ' written as # followed by the GetHexa forms of red, green and
                                    ' blue.
                                    Dim cLF As String = "#" & Fonctions.GetHexa(Ca.Back.Interieur.Col1.R) & Fonctions.GetHexa(Ca.Back.Interieur.Col1.G) & Fonctions.GetHexa(Ca.Back.Interieur.Col1.B)
                                    Dim cLB As String = "#" & Fonctions.GetHexa(Ca.Back.Bord.Color1.R) & Fonctions.GetHexa(Ca.Back.Bord.Color1.G) & Fonctions.GetHexa(Ca.Back.Bord.Color1.B)

                                    DataStr += ControlChars.Tab & NomVarPolg & " = new google.maps.Polygon({" & ControlChars.CrLf
                                    DataStr += ControlChars.Tab & ControlChars.Tab & "paths: " & NomVarListe & "," & ControlChars.CrLf
                                    DataStr += ControlChars.Tab & ControlChars.Tab & "strokeColor: """ & cLB & """," & ControlChars.CrLf
                                    DataStr += ControlChars.Tab & ControlChars.Tab & "strokeOpacity: " & Opacite.ToString.Replace(",", ".") & "," & ControlChars.CrLf
                                    DataStr += ControlChars.Tab & ControlChars.Tab & "strokeWeight: " & Ca.Back.Bord.DWidth1.ToString.Replace(",", ".") & "," & ControlChars.CrLf
                                    DataStr += ControlChars.Tab & ControlChars.Tab & "fillColor: """ & cLF & """," & ControlChars.CrLf
                                    DataStr += ControlChars.Tab & ControlChars.Tab & "fillOpacity: " & Opacite.ToString.Replace(",", ".") & "," & ControlChars.CrLf
                                    ' indexID carries the object number I, the same value stored
                                    ' as INDEX in the data array, so polygons and attribute
                                    ' records can be matched. All parts of one object share it.
                                    DataStr += ControlChars.Tab & ControlChars.Tab & "indexID: " & I.ToString & ControlChars.CrLf
                                    DataStr += ControlChars.Tab & "});" & ControlChars.CrLf
                                    DataStr += ControlChars.CrLf
                                    DataStr += ControlChars.Tab & NomPolys & ".push(" & NomVarPolg & ");" & ControlChars.CrLf
                                    DataStr += ControlChars.CrLf
                                Next
                                ' One attribute record is written per map object, not per part,
                                ' after that object's polygons.
                                If Data <> "" Then
                                    Dim Items As String = "{'INDEX' : " & I.ToString & ","
                                    Dim V As Base.Variables.MyVariables = Ca.GetVars
                                    For J As Integer = 1 To Vars.Length - 1
                                        Dim E As Base.Variables.MyVariable = V.Variable(Vars(J))
                                        If Parseur.MyVariable.IsTypeNumeric(E.mType) Then
                                            ' For a numeric variable, a value that is just a comma
                                            ' is written as null. Other numeric values get their
                                            ' decimal comma changed to a dot and stay unquoted.
                                            If E.Valeur = "," Then
                                                Items += "'" & Vars(J) & "' : null"
                                            Else
                                                Items += "'" & Vars(J) & "' :" & E.Valeur.Replace(",", ".")
                                            End If
                                        Else
                                            ' Text values are single-quoted, with embedded
                                            ' backslashes, apostrophes and line breaks escaped.
                                            Items += "'" & Vars(J) & "' : '" & E.Valeur.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") & "'"
                                        End If
                                        ' Separators go only between entries, and INDEX already
                                        ' ends with a comma, so e.g. object 4 with POP 12 gives
                                        ' {'INDEX' : 4,'POP' :12}.
                                        If J < Vars.Length - 1 Then Items += ","
                                    Next
                                    Items += "}"
                                    DataStr += ControlChars.Tab & NomTableau & ".push(" & Items & ");" & ControlChars.CrLf
                                    DataStr += ControlChars.CrLf
                                End If
                            Next

                            ' Closes the generated function, whose body fills the arrays only when
                            ' it is called.
                            DataStr += "}" & ControlChars.CrLf
                            Dim MinScript As New Minifier
                            Dim Param As New CodeSettings
                            ' The minifier reduces the script to a single line and shortens local
                            ' names before it is written.
                            Param.LocalRenaming = LocalRenaming.CrunchAll
                            Param.OutputMode = OutputMode.SingleLine

                            DataStr = MinScript.MinifyJavaScript(DataStr, Param)

                            F.Write(DataStr)
                            F.Close()
                            onInfoLog("NOTE:" & ControlChars.Tab & "Création du fichier : " & NomFichier)
                        Catch e As MyErreurException
                            ' Each caught exception, including validation errors, becomes an
                            ' InvalidCastException carrying only the message. The closing log
                            ' lines below are then skipped.
                            Throw New InvalidCastException(e.Message)
                        Catch e As MyAttentionException
                            Throw New InvalidCastException(e.Message)
                        Catch e As Exception
                            Throw New InvalidCastException(e.Message)
                        Finally
                            ' Closes the writer on every path, including after the normal Close
                            ' above.
                            If F IsNot Nothing Then F.Close()
                        End Try
                    Else
                        'Affiche l'erreur
                        onInfoLog("ERREUR:" & ControlChars.Tab & "Vérifiez la synthaxe de la Proc GOOGLEMAPJS")
                    End If
                Else
                    onInfoLog("ERREUR:" & ControlChars.Tab & "Vous devez ouvrir un fond de carte avant d'utiliser la Proc GOOGLEMAPJS")
                End If
            End If

            Dim TempsExec As TimeSpan = Now.Subtract(DateCMD)
            onInfoLog("")
            onInfoLog("NOTE:" & ControlChars.Tab & "Fin de la Proc GOOGLEMAPJS, le traitement a pris : " & Fonctions.FormatIntervalTemps(TempsExec))
            onInfoLog("")
        End Sub

        'Log
        Protected Sub onInfoLogATTENTION(ByVal Info As String)
            ' Prefixes the line with ATTENTION and a tab, the same tag format as the warning
            ' exceptions.
            RaiseEvent InfoLog("ATTENTION:" & ControlChars.Tab & Info)
        End Sub

        'Log
        Protected Sub onInfoLogNOTE(ByVal Info As String)
            ' Same pattern with the NOTE tag.
            RaiseEvent InfoLog("NOTE:" & ControlChars.Tab & Info)
        End Sub

        'Log
        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent InfoLog(Info)
        End Sub

        ''' <summary>
        ''' Validation error thrown by SetProcOptions. The option-bound constructor builds a
        ''' two-line ERREUR message naming the option and stating that processing is interrupted.
        ''' </summary>
        Private Class MyErreurException : Inherits Exception
            Public Sub New()
            End Sub

            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub

            Public Sub New(ByVal message As String, ByVal Op As Config.MyOption)
                MyBase.New("ERREUR:" & ControlChars.Tab & "Option " & Op.Nom & ". Le traitement va être interrompu." & ControlChars.CrLf & "ERREUR:" & ControlChars.Tab & message)
            End Sub
            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        ''' <summary>
        ''' Warning counterpart whose ATTENTION lines state that processing continues. Unlike the
        ''' one nested in ClasseProcCOUCHEMSH, it does not append the option's ToString.
        ''' </summary>
        Private Class MyAttentionException : Inherits Exception
            Public Sub New()
            End Sub

            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub

            Public Sub New(ByVal message As String, ByVal Op As Config.MyOption)
                MyBase.New("ATTENTION:" & ControlChars.Tab & "Option " & Op.Nom & ". Le traitement continue." & ControlChars.CrLf & "ATTENTION:" & ControlChars.Tab & message)
            End Sub
            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

    End Class


End Namespace
