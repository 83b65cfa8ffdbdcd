' Holds one argument of a named option: its raw text, descriptive metadata and typed readers of
' that text. The colour, number and drawing-enum readers convert Texte only when IsInit is set and
' otherwise return the caller's default. When parsing fails they keep the default and leave a
' warning in Message, which IsMessage reports. For enum-typed arguments, CreeListeTypes raises
' GetListeEnumProcedure so a handler fills ListeType, and it must run before GetListeEnum reads
' that list. GetHTML and GetXML render the metadata at a tab depth given by Niveau, and Clone
' copies an instance into a new one.
Option Explicit On

Imports System.Reflection

<Serializable()>
Public Class MyArg
    Implements ICloneable
    ''' <summary>
    ''' Name of the owning option, used only inside the warning text written to Message.
    ''' </summary>
    Public NomOption As String
    Public NomAvecCasse As String
    Public Description As String = ""
    Public Nom As String
    Public Symbole As String = ""
    ''' <summary>
    ''' Raw value of the argument, read by every Get* method but only when IsInit is True.
    ''' </summary>
    Public Texte As String
    Public TypeValue As String
    Public IsAvecTexte As Boolean = False
    ''' <summary>
    ''' When set, GetListeEnum and GetEnumValue use this type, and GetHTML and GetXML report it.
    ''' </summary>
    Public EnumType As Type = Nothing
    Public EnumListe As String = ""
    ''' <summary>
    ''' Stays Nothing until CreeListeTypes creates it and a GetListeEnumProcedure handler fills it.
    ''' </summary>
    Public ListeType As List(Of String)
    Public ListeImages As List(Of Bitmap)
    Public IsPlusieursMots As Boolean = False
    ''' <summary>
    ''' Gate for all Get* readers: while False they ignore Texte and return the default passed in.
    ''' </summary>
    Public IsInit As Boolean = False
    'Gère les arguments plusieurs mots"
    Public SeparateurMots As String = ","
    Public Mots() As String
    ''' <summary>
    ''' An empty or Nothing value means no warning; the Get* readers overwrite it on a failed parse.
    ''' </summary>
    Public Message As String 'Description Message
    ''' <summary>
    ''' Liste and ListeImages are ByRef so a handler can fill the lists it is given or replace them.
    ''' </summary>
    Public Delegate Sub GetListeEnumProcedureEventHandler(ByVal EnumType As Type, ByVal EnumListe As String, ByRef Liste As List(Of String), ByRef ListeImages As List(Of Bitmap))
    Public Event GetListeEnumProcedure As GetListeEnumProcedureEventHandler


    ''' <summary>
    ''' Joins ListeType with ", ", so ["Rouge", "Vert"] gives "Rouge, Vert". When EnumType is set,
    ''' ListeType must exist and hold at least one entry, or the Remove call has nothing to cut and
    ''' throws.
    ''' </summary>
    Public Function GetListeEnum() As String
        Dim s As String = ""

        If EnumType IsNot Nothing Then
            Dim i As Integer
            Dim l As String

            For i = 0 To ListeType.Count - 1
                l = ListeType(i)
                s &= l & ", "
            Next
            ' Cuts the ", " left after the last entry.
            s = s.Remove(s.Length - 2, 2)
        End If
        Return s
    End Function

    ''' <summary>
    ''' Starts from an empty list each time. If no handler is attached, ListeType stays empty and
    ''' ListeImages is passed on unchanged.
    ''' </summary>
    Friend Sub CreeListeTypes()
        ListeType = New List(Of String)
        RaiseEvent GetListeEnumProcedure(EnumType, EnumListe, ListeType, ListeImages)
    End Sub


    ''' <summary>
    ''' Splits Texte on spaces and parses each word as a case-insensitive name of EnumType. The
    ''' words AND and OR pick how later values combine, so "Bold OR Italic" gives Bold Or Italic.
    ''' Without an operator, each value replaces the previous one: "Bold Italic" gives Italic. An
    ''' unknown name makes Enum.Parse throw, and nothing here catches it.
    ''' </summary>
    Public Function GetEnumValue() As Object
        If EnumType Is Nothing Then Return Nothing
        Dim Ou As Boolean = False
        Dim Et As Boolean = False
        Dim e As String()
        Dim Val As Object
        Dim RetVal As Object

        ' Only types deriving directly from System.Enum are parsed; any other EnumType yields
        ' Nothing.
        If EnumType.BaseType.Name.ToUpper = "ENUM" Then
            e = Texte.Split(" "c)
            For i As Integer = 0 To e.Length - 1
                If Not (e(i).ToUpper = "AND" Or e(i).ToUpper = "OR") Then
                    Val = [Enum].Parse(EnumType, e(i), True)
                    ' The last operator stays in force for every following word, so "A OR B C"
                    ' gives (A Or B) Or C.
                    If Ou Then
                        RetVal = RetVal Or Val
                    ElseIf Et Then
                        RetVal = RetVal And Val
                    Else
                        RetVal = Val
                    End If
                Else
                    If e(i).ToUpper = "AND" Then
                        Et = True : Ou = False
                    Else
                        Ou = True : Et = False
                    End If
                End If
            Next
            Return RetVal
        Else
            Return Nothing
        End If
    End Function

    Public Function IsMessage() As Boolean
        If Message <> "" Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Text starting with "#" goes through ColorTranslator.FromHtml as an HTML colour. Anything
    ''' else must be a known colour name. An unknown name throws on purpose so that the catch keeps
    ''' Defaut and records a warning.
    ''' </summary>
    Public Function GetColor(ByVal Defaut As System.Drawing.Color) As System.Drawing.Color
        Dim c As Color = Defaut
        Try
            If IsInit Then
                If Texte.StartsWith("#") Then
                    c = System.Drawing.ColorTranslator.FromHtml(Texte.ToUpper)
                Else
                    Dim cn As Color = Drawing.Color.FromName(Texte)
                    If Not cn.IsKnownColor Then Throw New ArgumentException(Texte)
                    c = cn
                End If
            End If
        Catch ex As Exception
            ' c is assigned only after a successful conversion, so here it still holds Defaut, and
            ' the warning names that fallback colour.
            Message = "ATTENTION:" & vbTab & "Mauvais nom de couleur pour l'argument " & Nom & " de l'option " & NomOption & "ATTENTION:" & vbTab & "La valeur " & c.Name & " a été utilisée"
        End Try
        Return c
    End Function

    Public Function GetInteger(ByVal Defaut As Integer) As Integer
        Dim v As Integer = Defaut
        Try
            If IsInit Then
                ' A "." becomes the culture's decimal separator before the culture-dependent CInt. With a comma-decimal
                ' culture, "2.5" becomes "2,5", which is read as 2.5 and rounded to even, giving
                ' 2.
                v = CInt(Texte.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
            End If
        Catch ex As Exception
            Message = "ATTENTION:" & vbTab & "Mauvaise valeur pour l'argument " & Nom & " de l'option " & NomOption & "ATTENTION:" & vbTab & "La valeur " & v.ToString & " a été utilisée"
        End Try
        Return v
    End Function

    Public Function GetNumber(ByVal Defaut As Double) As Double
        Dim v As Double = Defaut
        Try
            If IsInit Then
                ' Same dot-to-separator rewrite as GetInteger, without rounding. Under a comma
                ' culture "3.75" becomes "3,75" and reads as 3.75; under a dot culture the Replace
                ' changes nothing.
                v = CDbl(Texte.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
            End If
        Catch ex As Exception
            Message = "ATTENTION:" & vbTab & "Mauvaise valeur pour l'argument " & Nom & " de l'option " & NomOption & "ATTENTION:" & vbTab & "La valeur " & v.ToString & " a été utilisée"
        End Try
        Return v
    End Function

    Public Function GetStylePolice(ByVal Defaut As System.Drawing.FontStyle) As System.Drawing.FontStyle
        Dim v As System.Drawing.FontStyle = Defaut
        Try
            If IsInit Then
                ' Case-insensitive parse. Enum.Parse also accepts a comma list of flag names, so
                ' "bold, italic" gives Bold Or Italic.
                v = CType([Enum].Parse(GetType(System.Drawing.FontStyle), Texte, True), System.Drawing.FontStyle)
            End If
        Catch ex As Exception
            Message = "ATTENTION:" & vbTab & "Mauvaise valeur pour l'argument " & Nom & " de l'option " & NomOption & "ATTENTION:" & vbTab & "La valeur " & v.ToString & " a été utilisée"
        End Try
        Return v
    End Function

    Public Function GetStyleHachure(ByVal Defaut As System.Drawing.Drawing2D.HatchStyle) As System.Drawing.Drawing2D.HatchStyle
        Dim v As System.Drawing.Drawing2D.HatchStyle = Defaut
        Try
            If IsInit Then
                ' Case-insensitive parse of a HatchStyle name; a failure keeps Defaut and sets
                ' Message.
                v = CType([Enum].Parse(GetType(System.Drawing.Drawing2D.HatchStyle), Texte, True), System.Drawing.Drawing2D.HatchStyle)
            End If
        Catch ex As Exception
            Message = "ATTENTION:" & vbTab & "Mauvaise valeur pour l'argument " & Nom & " de l'option " & NomOption & "ATTENTION:" & vbTab & "La valeur " & v.ToString & " a été utilisée"
        End Try
        Return v
    End Function

    ''' <summary>
    ''' Returns Defaut when the argument is not initialised, and returns "" for Nothing. Text quoted
    ''' in single quotes loses the outer quotes and has \' turned back into ', so 'l\'arbre' gives
    ''' l'arbre.
    ''' </summary>
    Public Function GetString(Optional ByVal Defaut As String = "") As String
        Dim s As String = Defaut
        If IsInit Then s = Texte
        If s = Nothing Then Return ""
        ' The length test leaves a bare "''" (two characters) as it is instead of reducing it to
        ' an empty string.
        If s.Length > 2 Then
            If s.StartsWith("'") And s.EndsWith("'") Then s = s.Substring(1, s.Length - 2).Replace("\'", "'")
        End If
        Return s
    End Function

    Public Function GetLineCap(ByVal Defaut As System.Drawing.Drawing2D.LineCap) As System.Drawing.Drawing2D.LineCap
        Dim v As System.Drawing.Drawing2D.LineCap = Defaut
        Try
            If IsInit Then
                v = CType([Enum].Parse(GetType(System.Drawing.Drawing2D.LineCap), Texte, True), System.Drawing.Drawing2D.LineCap)
            End If
        Catch ex As Exception
            Message = "ATTENTION:" & vbTab & "Mauvaise valeur pour l'argument " & Nom & " de l'option " & NomOption & "ATTENTION:" & vbTab & "La valeur " & v.ToString & " a été utilisée"
        End Try
        Return v
    End Function

    Public Function GetDashStyle(ByVal Defaut As System.Drawing.Drawing2D.DashStyle) As System.Drawing.Drawing2D.DashStyle
        Dim v As System.Drawing.Drawing2D.DashStyle = Defaut
        Try
            If IsInit Then
                ' This parse uses the case-sensitive overload, unlike the other enum readers. A
                ' name whose case does not match therefore fails, and Defaut is kept.
                v = CType([Enum].Parse(GetType(System.Drawing.Drawing2D.DashStyle), Texte), System.Drawing.Drawing2D.DashStyle)
            End If
        Catch ex As Exception
            Message = "ATTENTION:" & vbTab & "Mauvaise valeur pour l'argument " & Nom & " de l'option " & NomOption & "ATTENTION:" & vbTab & "La valeur " & v.ToString & " a été utilisée"
        End Try
        Return v
    End Function

    Public Function GetDashCap(ByVal Defaut As System.Drawing.Drawing2D.DashCap) As System.Drawing.Drawing2D.DashCap
        Dim v As System.Drawing.Drawing2D.DashCap = Defaut
        Try
            If IsInit Then
                v = CType([Enum].Parse(GetType(System.Drawing.Drawing2D.DashCap), Texte, True), System.Drawing.Drawing2D.DashCap)
            End If
        Catch ex As Exception
            Message = "ATTENTION:" & vbTab & "Mauvaise valeur pour l'argument " & Nom & " de l'option " & NomOption & "ATTENTION:" & vbTab & "La valeur " & v.ToString & " a été utilisée"
        End Try
        Return v
    End Function

    Public Function GetLineJoin(ByVal Defaut As System.Drawing.Drawing2D.LineJoin) As System.Drawing.Drawing2D.LineJoin
        Dim v As System.Drawing.Drawing2D.LineJoin = Defaut
        Try
            If IsInit Then
                v = CType([Enum].Parse(GetType(System.Drawing.Drawing2D.LineJoin), Texte, True), System.Drawing.Drawing2D.LineJoin)
            End If
        Catch ex As Exception
            Message = "ATTENTION:" & vbTab & "Mauvaise valeur pour l'argument " & Nom & " de l'option " & NomOption & "ATTENTION:" & vbTab & "La valeur " & v.ToString & " a été utilisée"
        End Try
        Return v
    End Function

    ''' <summary>
    ''' Builds one table row with seven cells: name, description, value type, takes text, several
    ''' words, separator and enum. The row tags get Niveau tabs and the cells one tab more. With
    ''' Niveau 2, &lt;TR&gt; gets two tabs and each &lt;TD&gt; three. Niveau below 1 gives no
    ''' indentation, since s starts as Nothing and concatenates as "".
    ''' </summary>
    Public Function GetHTML(ByVal Niveau As Integer) As String
        Const Index As Integer = 1
        Dim s As String
        Dim s2 As String
        Dim s3 As String
        Dim i As Integer  'Décalage 

        For i = Index To Niveau
            s &= vbTab
        Next
        s2 = s & vbTab
        s3 = s & "<TR>" & vbCrLf
        s3 &= s2 & "<TD class='ArgNom'>" & NomAvecCasse & "</TD>" & vbCrLf
        ' Keeps multi-line descriptions visible in HTML by turning each CRLF into <BR>.
        s3 &= s2 & "<TD class='Arg'>" & Description.Replace(vbCrLf, "<BR>") & "</TD>" & vbCrLf
        s3 &= s2 & "<TD class='Arg'>" & TypeValue & "</TD>" & vbCrLf
        If IsAvecTexte Then
            s3 &= s2 & "<TD class='Arg'>Oui</TD>" & vbCrLf
        Else
            s3 &= s2 & "<TD class='Arg'>Non</TD>" & vbCrLf
        End If
        If IsPlusieursMots Then
            s3 &= s2 & "<TD class='Arg'>Oui</TD>" & vbCrLf
            s3 &= s2 & "<TD class='Arg'>" & SeparateurMots & "</TD>" & vbCrLf
        Else
            s3 &= s2 & "<TD class='Arg'>Non</TD>" & vbCrLf
            ' An empty cell keeps the row at seven columns when there is no separator to show.
            s3 &= s2 & "<TD class='Arg'></TD>" & vbCrLf
        End If
        If EnumType IsNot Nothing Then
            s3 &= s2 & "<TD class='Arg'>Oui</TD>" & vbCrLf
        Else
            s3 &= s2 & "<TD class='Arg'>Non</TD>" & vbCrLf
        End If
        s3 &= s & "</TR>" & vbCrLf
        Return s3
    End Function

    ''' <summary>
    ''' Writes the fields as sibling elements indented by Niveau tabs. When EnumType is set, the
    ''' children of &lt;Type&gt; are indented by two further tabs.
    ''' </summary>
    Public Function GetXML(ByVal Niveau As Integer) As String
        Const Index As Integer = 1
        Dim s As String
        Dim s2 As String
        Dim s3 As String
        Dim i As Integer  'Décalage 

        For i = Index To Niveau
            s &= vbTab
        Next
        s2 = s & vbTab & vbTab
        s3 = s & "<NomAvecCasse>" & NomAvecCasse & "</NomAvecCasse>" & vbCrLf
        s3 &= s & "<IsAvecTexte>" & IsAvecTexte.ToString & "</IsAvecTexte>" & vbCrLf
        s3 &= s & "<IsPlusieursMots>" & IsPlusieursMots.ToString & "</IsPlusieursMots>" & vbCrLf
        s3 &= s & "<SeparateurMots>" & SeparateurMots & "</SeparateurMots>" & vbCrLf
        s3 &= s & "<TypeValue>" & TypeValue & "</TypeValue>" & vbCrLf
        If EnumType IsNot Nothing Then
            s3 &= s & "<Type>" & vbCrLf
            ' Uses the assembly-qualified name, which includes the assembly as well as the type.
            s3 &= s2 & "<Assembly>" & EnumType.AssemblyQualifiedName & "</Assembly>" & vbCrLf
            s3 &= s2 & "<BaseType>" & EnumType.BaseType.FullName & "</BaseType>" & vbCrLf
            s3 &= s2 & "<Name>" & EnumType.Name & "</Name>" & vbCrLf
            s3 &= s & "</Type>" & vbCrLf
        End If
        Return s3
    End Function

    ''' <summary>
    ''' Copies the names, text, flags, separator and EnumType reference into a new MyArg.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim sa As New MyArg
        sa.NomOption = Me.NomOption
        sa.NomAvecCasse = Me.NomAvecCasse
        sa.Nom = Me.Nom
        sa.Symbole = Me.Symbole
        sa.Texte = Me.Texte
        sa.IsAvecTexte = Me.IsAvecTexte
        sa.IsPlusieursMots = Me.IsPlusieursMots
        sa.IsInit = Me.IsInit
        sa.SeparateurMots = Me.SeparateurMots
        sa.EnumType = Me.EnumType
        ' A new list with the same strings, so adding to or removing from the clone's list leaves
        ' the original untouched.
        If ListeType IsNot Nothing Then
            sa.ListeType = New List(Of String)
            For i As Integer = 0 To ListeType.Count - 1
                sa.ListeType.Add(ListeType(i))
            Next
        End If
        If Mots IsNot Nothing Then
            ' Array.Clone makes a new array; the strings are shared, but strings are immutable.
            sa.Mots = DirectCast(Mots.Clone, String())
        End If
        Return sa
    End Function
End Class
