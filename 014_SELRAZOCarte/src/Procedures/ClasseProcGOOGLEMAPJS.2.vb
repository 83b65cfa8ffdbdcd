' Writes a JavaScript file that draws the selected map layer as Google Maps polygons, optionally
' with an array holding attribute values for each map object. SetProcOptions needs a CartesControl
' with an open base map and a selected attributable layer. It reads the JAVASCRIPT, SAVEAS and
' DATAS options and rejects bad ones by throwing the private exception types. It then builds the
' script in one string and flushes it to the file in chunks. Failures during the build reach the
' caller as an InvalidCastException carrying the original message, while missing prerequisites are
' only logged.
Imports System.IO

Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Donnees
Imports SELRAZO.Carte.Base.Symboles
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Config
Imports SELRAZO.Geocodage
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Utilities

Namespace Procedures
Public Class ClasseProcGOOGLEMAPJS

    Public Event InfoLog(ByVal Info As String)
    Public Event AffichePanel(ByVal Index As Short, ByVal Info As String)
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)

    ''' <summary>
    ''' Set once by the constructor; when it is Nothing, SetProcOptions only logs its start and end
    ''' times.
    ''' </summary>
    Dim mCC As CartesControl
    ''' <summary>
    ''' Stored so the validation code can name the offending option through mP as well as through
    ''' the parameter.
    ''' </summary>
    Dim mP As MyProc
    ''' <summary>
    ''' Layer selected in the control at the start of each run; it supplies both the polygons and
    ''' the attribute variable list.
    ''' </summary>
    Dim IA As IAttributable

    ''' <summary>
    ''' Signals an option error that aborts the run; the option-taking constructor prefixes both
    ''' message lines with "ERREUR:" and names the option.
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
            MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbCrLf & "ERREUR:" & vbTab & message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class
    ''' <summary>
    ''' Same shape as MyErreurException, but its option-taking constructor frames the message with
    ''' "ATTENTION:" and says processing continues.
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
            MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf & "ATTENTION:" & vbTab & message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Sub New(ByVal Gr As CartesControl)
        mCC = Gr
    End Sub
    Public Sub AffichePanels(ByVal Index As Short, ByVal Info As String)
        RaiseEvent AffichePanel(Index, Info)
    End Sub

    Public Sub SetProcOptions(ByVal P As MyProc)
        mP = P
        Dim T1 As Date = Now
        Dim Ts As TimeSpan
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc GOOGLEMAPJS, " & T1.ToLongDateString & " " & T1.ToLongTimeString)
        onInfoLog("")

        If mCC IsNot Nothing Then
            If mCC.mCarte IsNot Nothing Then

                IA = mCC.GetIAttributableSelected

                ' JAVASCRIPT and SAVEAS are both mandatory; DATAS is optional and only adds the
                ' data array.
                If Not (IA Is Nothing) And P("JAVASCRIPT").IsInit And P("SAVEAS").IsInit Then

                    Dim PrefixFonc As String
                    Dim ListeVars() As String
                    Dim NomTableau As String
                    Dim MyJS As StreamWriter = Nothing
                    Dim Fichier As String
                    Dim PrefixVars As String
                    Dim JavaScriptString As String = ""
                    Dim Opacite As Double = 100
                    Dim OpacSurvol As Double = 1

                    Dim NomPolys As String
                    Dim NomFonction As String
                    Dim NomMap As String


                    Try

                        If P("JAVASCRIPT").IsInit Then
                            PrefixVars = P("JAVASCRIPT").Args("PREFIXVARS").GetString(
                                "coords")
                            NomPolys = P("JAVASCRIPT").Args("NOMPOLYS").GetString(
                                "polys")
                            NomFonction = P("JAVASCRIPT").Args("NOMFONCTION").GetString(
                                "loadPolys")
                            NomMap = P("JAVASCRIPT").Args("NOMMAP").GetString("map")

                            ' OPACITE is a percentage, default 100, mapped onto 0..1; zero or
                            ' negative becomes 0.1, and hover opacity is 0.2 higher, capped at 1.
                            ' Example: OPACITE 50 gives 0.5 and hover 0.7; OPACITE 150 gives 1 and
                            ' hover 1.
                            Opacite = P("JAVASCRIPT").Args("OPACITE").GetNumber(Opacite) / 100
                            If Opacite > 1 Then Opacite = 1
                            If Opacite <= 0 Then Opacite = 0.1
                            OpacSurvol = Opacite + 0.2
                            If OpacSurvol > 1 Then OpacSurvol = 1

                        End If

                        If P("SAVEAS").IsInit Then
                            If P("SAVEAS").Args("NOM").IsInit Then
                                Fichier = RenvoiFichier(P("SAVEAS").Args("NOM").GetString(""), ".js")
                                ' Drops the last three characters, the length of ".js", so the
                                ' path check runs on the name without its extension.
                                Dim PrefixF As String = Fichier.Substring(0, Fichier.Length - 3)
                                If Not IsValidePathMSHorSELRAZO(PrefixF) Then
                                    Throw New MyErreurException("Le prefix " & P("SAVEAS").Args("NOM").GetString("") & " n'est pas un chemin valide !", P("SAVEAS"))
                                End If
                            Else
                                Throw New MyErreurException("Vous devez renseigner l'argument NOM !", P("SAVEAS"))
                            End If

                        End If

                        ' When DATAS is absent, PrefixFonc stays Nothing, which VB compares as
                        ' equal to "", so every later PrefixFonc <> "" test skips the data array.
                        If P("DATAS").IsInit Then
                            PrefixFonc = P("DATAS").Args("LISTEVARS").GetString("")
                            NomTableau = P("DATAS").Args("NOMTABLEAU").GetString("dataArray")

                            If PrefixFonc <> "" Then
                                If PrefixFonc.ToUpper = "_ALL_" Then
                                    ' ReDim takes the upper bound, so the array holds Count + 1
                                    ' slots: "INDEX" first, then every attribute variable. With 3
                                    ' variables it has 4 entries.
                                    ReDim ListeVars(IA.TableSELRAZO.VariablesAttributs.Count)
                                    ListeVars(0) = "INDEX"
                                    For i As Integer = 0 To IA.TableSELRAZO.VariablesAttributs.Count - 1
                                        ListeVars(i + 1) = IA.TableSELRAZO.VariablesAttributs(i).Nom
                                    Next
                                Else
                                    ' "INDEX" is prepended so slot 0 matches the _ALL_ layout;
                                    ' spaces and commas both separate names and empty pieces are
                                    ' dropped, so "POP, SURF" yields INDEX, POP, SURF.
                                    ListeVars = ("INDEX " & PrefixFonc).Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                                    ' Starts at 1 because "INDEX" is not an attribute variable;
                                    ' the first unknown name aborts the run before the output file
                                    ' is created.
                                    For i As Integer = 1 To ListeVars.Length - 1
                                        If IA.TableSELRAZO.VariablesAttributs.VariableExiste(ListeVars(i)) = False Then
                                            Throw New MyErreurException("La variable " & ListeVars(i) & " n'existe pas dans le tableau de données !", mP("DATAS"))
                                        End If
                                    Next
                                End If
                            Else
                                Throw New MyErreurException("Vous devez renseigner des variables pour l'argument LISTEVARS !", mP("DATAS"))
                            End If

                        End If

                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        ' Creation du fichier JAVASCRIPT
                        MyJS = File.CreateText(Fichier)



                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        'Test si datas : one en profite pour en faire une globale
                        JavaScriptString &= "var " & NomPolys & " = [] ;" & vbCrLf

                        ' The data array is declared as a global next to the polygon array so the
                        ' click handlers emitted at the end can read it.
                        If PrefixFonc <> "" Then
                            JavaScriptString &= "var " & NomTableau & " = [] ;" & vbCrLf
                        End If

                        JavaScriptString &= vbCrLf
                        ' The helper raises a polygon's fill opacity to the hover value on
                        ' mouseover and restores the base value on mouseout; decimal commas are
                        ' replaced because the current culture may format doubles with a comma,
                        ' while JavaScript needs a dot.
                        JavaScriptString &= "function attachPolygonEvent(polygon) {" & vbCrLf
                        JavaScriptString &= vbTab & "google.maps.event.addListener(polygon, 'mouseover', function() {" & vbCrLf
                        JavaScriptString &= vbTab & vbTab & "this.setOptions({fillOpacity:" & OpacSurvol.ToString.Replace(",", ".") & "});" & vbCrLf
                        JavaScriptString &= vbTab & "});" & vbCrLf
                        JavaScriptString &= vbTab & "google.maps.event.addListener(polygon, 'mouseout', function() {" & vbCrLf
                        JavaScriptString &= vbTab & vbTab & "this.setOptions({fillOpacity:" & Opacite.ToString.Replace(",", ".") & "});" & vbCrLf
                        JavaScriptString &= vbTab & "});" & vbCrLf
                        JavaScriptString &= "}" & vbCrLf
                        ' Opens the loader function; everything up to the closing brace written at
                        ' the end runs when the page calls NomFonction.
                        JavaScriptString &= "function " & NomFonction & "() {" & vbCrLf

                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        'One boucle sur chaque polygone de la classe
                        Dim IDCarte As Integer = 0
                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        'INITIALISATION
                        Dim ObjC As MyCartes = CType(IA, MyCartes)
                        ' CType throws InvalidCastException if the selected layer is not a
                        ' MyCartes; point data is opened on demand and this method does not close
                        ' it again.
                        If ObjC.IsOpenPTS = False Then
                            ObjC.OpenPTS()
                            ObjC.OpenPTSItems()
                        End If
                        '''''''''''''''''''''''''''''''''''''''''''''''''

                        Dim StringCoords As String
                        Dim VarPoly As String
                        Dim myC As MyCarte
                        Dim CurrentPoly As MyTriPointArray

                        ' The outer loop visits each map object i; the inner loop visits each
                        ' point set j of that object, and every point set becomes its own polygon.
                        For i As Integer = 0 To ObjC.Count - 1

                            myC = ObjC(i)

                            For j As Integer = 0 To myC.mPts.Count - 1

                                CurrentPoly = myC.mPts(j).mOp
                                ' Names combine the prefix with both indexes: with the defaults,
                                ' object 3 part 1 gives coords3_1 and coordsPoly3_1. They are
                                ' assigned without var, so in non-strict script they become
                                ' globals.
                                StringCoords = PrefixVars & i.ToString & "_" & j.ToString
                                VarPoly = PrefixVars & "Poly" & i.ToString & "_" & j.ToString

                                JavaScriptString &= vbCrLf
                                JavaScriptString &= vbTab & "//Création du polygone " & VarPoly & vbCrLf
                                JavaScriptString &= vbTab & StringCoords & " = [];" & vbCrLf

                                For c As Integer = 0 To CurrentPoly.Count - 1
                                    ' Y is written as latitude and X as longitude; IDCarte counts
                                    ' every point emitted across all objects.
                                    JavaScriptString &= vbTab & StringCoords & ".push(new google.maps.LatLng(" & CurrentPoly(c).Y.ToString.Replace(",", ".") & "," & CurrentPoly(c).X.ToString.Replace(",", ".") & "));" & vbCrLf
                                    IDCarte += 1
                                Next

                                Dim MyColString As String = "#"
                                ' Fill and stroke colours are "#" followed by GetHexa of the red,
                                ' green and blue components of the object's background and border
                                ' colours.
                                Dim ColBackg As String = MyColString & GetHexa(
                    myC.mBack.Back.Col1.R) & GetHexa(
                    myC.mBack.Back.Col1.G) & GetHexa(
                    myC.mBack.Back.Col1.B)
                                Dim ColBord As String = MyColString & GetHexa(
                    myC.mBack.Bord.Color1.R) & GetHexa(
                    myC.mBack.Bord.Color1.G) & GetHexa(
                    myC.mBack.Bord.Color1.B)

                                JavaScriptString &= vbTab & VarPoly & " = new google.maps.Polygon({" & vbCrLf
                                JavaScriptString &= vbTab & vbTab & "paths: " & StringCoords & "," & vbCrLf
                                JavaScriptString &= vbTab & vbTab & "strokeColor: " & """" & ColBord & """" & "," & vbCrLf
                                JavaScriptString &= vbTab & vbTab & "strokeOpacity: " & Opacite.ToString.Replace(",", ".") & "," & vbCrLf
                                JavaScriptString &= vbTab & vbTab & "strokeWeight: " & myC.mBack.Bord.DWidth1.ToString & "," & vbCrLf
                                JavaScriptString &= vbTab & vbTab & "fillColor: " & """" & ColBackg & """" & "," & vbCrLf
                                JavaScriptString &= vbTab & vbTab & "fillOpacity: " & Opacite.ToString.Replace(",", ".") & "," & vbCrLf
                                ' indexID is the object index i, shared by all parts of one
                                ' object. It matches that object's position in the data array
                                ' because exactly one entry is pushed per object, in order.
                                JavaScriptString &= vbTab & vbTab & "indexID: " & i.ToString & vbCrLf
                                JavaScriptString &= vbTab & "});" & vbCrLf
                                JavaScriptString &= vbCrLf
                                JavaScriptString &= vbTab & "attachPolygonEvent(" & VarPoly & ");" & vbCrLf
                                JavaScriptString &= vbTab & NomPolys & ".push(" & VarPoly & ");" & vbCrLf
                                JavaScriptString &= vbCrLf
                            Next

                            'Crée la table de données s'il y en a
                            If PrefixFonc <> "" Then

                                ' INDEX is written first from i; the loop then starts at k = 1 to
                                ' skip the INDEX slot of ListeVars.
                                Dim StringDatas As String = "{'INDEX' : " & i.ToString & ","

                                Dim MyVars As MyVariables = myC.GetVars

                                For k As Integer = 1 To ListeVars.Length - 1
                                    With MyVars.Variable(ListeVars(k))
                                        If Parseur.MyVariable.IsTypeNumeric(.mType) Then
                                            ' A numeric value equal to "," is written as
                                            ' JavaScript null; any other numeric value has its
                                            ' decimal comma turned into a dot and is emitted
                                            ' unquoted.
                                            If .Valeur = "," Then
                                                StringDatas &= "'" & ListeVars(k) & "' : null"
                                            Else
                                                StringDatas &= "'" & ListeVars(k) & "' :" & .Valeur.Replace(",", ".")
                                            End If
                                        Else
                                            ' Backslashes, single quotes and line breaks are escaped
                                            ' because the value sits inside a single-quoted
                                            ' JavaScript string.
                                            StringDatas &= "'" & ListeVars(k) & "' : '" & .Valeur.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n") & "'"
                                        End If
                                    End With
                                    ' Separators go only between pairs, so the object literal has
                                    ' no trailing comma.
                                    If k < ListeVars.Length - 1 Then StringDatas &= ","
                                Next
                                StringDatas &= "}"
                                JavaScriptString &= vbTab & NomTableau & ".push(" & StringDatas & ");" & vbCrLf
                                JavaScriptString &= vbCrLf
                            End If


                            ' The point counter is never reset. Once more than 2000 points have
                            ' been emitted, the buffer is written and cleared after every
                            ' remaining object, which keeps the string from growing further.
                            If IDCarte > 2000 Then
                                MyJS.Write(JavaScriptString)
                                JavaScriptString = ""
                            End If
                        Next


                        JavaScriptString &= vbCrLf
                        ' After all polygons are built, each one gets a click handler and is
                        ' placed on the map named by NOMMAP.
                        JavaScriptString &= vbTab & "for (var i = 0; i < " & NomPolys & ".length; i++) {" & vbCrLf
                        JavaScriptString &= vbTab & vbTab & "google.maps.event.addListener( " & NomPolys & "[i], 'click', function(e) {" & vbCrLf

                        JavaScriptString &= vbTab & vbTab & vbTab & "var infoWindow = new google.maps.InfoWindow(" & vbCrLf
                        ' The info window reads the CODE_DEPT and NOM_DEPT fields of the data
                        ' entry at the polygon's indexID, so the popup shows values only when
                        ' those names are among the exported variables.
                        JavaScriptString &= vbTab & vbTab & vbTab & vbTab & "{ content: '<div style=""min-width:200px;""><b>Code : : '" & " + " & NomTableau & "[this.indexID].CODE_DEPT+'</b><br/>Nom : '" & " + " & NomTableau & "[this.indexID].NOM_DEPT +'</div>'});" & vbCrLf
                        JavaScriptString &= vbTab & vbTab & vbTab & "infoWindow.setPosition(e.latLng);" & vbCrLf
                        JavaScriptString &= vbTab & vbTab & vbTab & "infoWindow.open(" & NomMap & ");" & vbCrLf
                        ' A click anywhere on the map closes the window that this polygon click
                        ' opened.
                        JavaScriptString &= vbTab & vbTab & vbTab & "google.maps.event.addListener(" & NomMap & ", 'click', function() {" & vbCrLf
                        JavaScriptString &= vbTab & vbTab & vbTab & vbTab & "infoWindow.close();" & vbCrLf
                        JavaScriptString &= vbTab & vbTab & vbTab & "});" & vbCrLf
                        JavaScriptString &= vbTab & vbTab & "});" & vbCrLf
                        JavaScriptString &= vbTab & vbTab & NomPolys & "[i].setMap(" & NomMap & ");" & vbCrLf
                        JavaScriptString &= vbTab & "}" & vbCrLf
                        JavaScriptString &= vbCrLf
                        JavaScriptString &= "}" & vbCrLf
                        ' The remaining buffer is written and the writer closed before the success
                        ' note is logged.
                        MyJS.Write(JavaScriptString)
                        MyJS.Close()
                        onInfoLog("NOTE:" & vbTab & "Création du fichier : " & Fichier)


                    Catch Ex As MyErreurException
                        ' Every exception, including the option errors, leaves as an
                        ' InvalidCastException with the same message, so callers catch a single
                        ' type; the inner exception is not kept.
                        Throw New InvalidCastException(Ex.Message)
                    Catch Ex As MyAttentionException
                        Throw New InvalidCastException(Ex.Message)
                    Catch Ex As Exception
                        Throw New InvalidCastException(Ex.Message)
                    Finally
                        ' Closes the writer when an error cut the run short; on success it was
                        ' already closed above.
                        If MyJS IsNot Nothing Then MyJS.Close()
                    End Try

                Else
                    onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc GOOGLEMAPJS")
                End If
            Else
                onInfoLog("ERREUR:" & vbTab & "Vous devez ouvrir un fond de carte avant d'utiliser la Proc GOOGLEMAPJS")
            End If
        End If

        ' Reached only when no exception left the Try, so a failed build skips the
        ' end-of-procedure timing note.
        Ts = Date.Now.Subtract(T1)
        onInfoLog("")
        onInfoLog( _
         "NOTE:" & vbTab & "Fin de la Proc GOOGLEMAPJS, le traitement a pris : " _
         & Fonctions.FormatIntervalTemps(Ts) _
         )
        onInfoLog("")
    End Sub


    ''' <summary>
    ''' These helpers prefix the message with the same "ATTENTION:" and "NOTE:" labels that the
    ''' procedure otherwise writes by hand.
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


End Class
End Namespace
