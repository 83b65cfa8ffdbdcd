' Sorted collection of subroutines keyed by the upper-cased name, so lookups ignore case. Add and
' Remove write the collection back through MyCONFIG.SaveSubroutines after each change, while Load
' fills it without saving. GetXElement and Load use the same element layout (Subroutines,
' Subroutine with a Nom attribute, Corps, Definition, Param), so a written element can be read
' back, though parameter values are not kept.
Namespace Configuration
Public Class MySubRoutines
    Inherits SortedDictionary(Of String, MySubRoutine)

    ''' <summary>
    ''' Reading a missing name returns Nothing; assigning to a missing name does nothing, so new
    ''' entries must go through Add.
    ''' </summary>
    Default Public Shadows Property Item(ByVal key As String) As MySubRoutine
        Get
            If ContainsKey(key) Then
                Return MyBase.Item(key.ToUpper)
            End If
            Return Nothing
        End Get
        Set(ByVal value As MySubRoutine)
            If ContainsKey(key) Then
                MyBase.Item(key.ToUpper) = value
            End If
        End Set
    End Property

    Public Shadows Function ContainsKey(ByVal key As String) As Boolean
        Return MyBase.ContainsKey(key.ToUpper)
    End Function

    ''' <summary>
    ''' Saves only when something was actually removed.
    ''' </summary>
    Public Shadows Sub Remove(ByVal Macro As String)
        If ContainsKey(Macro) Then
            MyBase.Remove(Macro.ToUpper)
            MyCONFIG.SaveSubroutines()
        End If
    End Sub

    Public Overloads Sub Add(ByVal Macro As String, ByVal Corps As String, ByVal TableauParms() As String, ByVal Desc As String)
        ' Replacing an existing name saves twice: once in Remove and once in the Add called below.
        If ContainsKey(Macro) Then Remove(Macro)
        Dim SM As New MySubRoutine
        SM.NomDeLaSubroutine = Macro
        SM.CorpsDeLaSubroutine = Corps
        ' Parameters get empty values; {"A","B"} yields parameters A and B, each with "".
        For i As Integer = 1 To TableauParms.Length
            SM.Parametres.Add(New MyParam(TableauParms(i - 1), ""))
        Next
        SM.DefinitionDeLaSubroutine = Desc
        Add(SM)
    End Sub

    Public Overloads Sub Add(ByVal MacroSub As MySubRoutine)
        If ContainsKey(MacroSub.NomDeLaSubroutine) Then Remove(MacroSub.NomDeLaSubroutine)
        ' The original name stays in NomDeLaSubroutine; only the key is upper-cased.
        MyBase.Add(MacroSub.NomDeLaSubroutine.ToUpper, MacroSub)
        MyCONFIG.SaveSubroutines()
    End Sub

    Public Function ToList() As List(Of MySubRoutine)
        Dim LL As New List(Of MySubRoutine)
        For Each kvp In Me
            LL.Add(kvp.Value)
        Next
        Return LL
    End Function

    ''' <summary>
    ''' Entries come out in key order; each parameter becomes its own Param element holding only its
    ''' name.
    ''' </summary>
    Public Function GetXElement(ns As XNamespace) As XElement
        'On transforme en list
        'On crée l'objet XM avec FTCX en Namespace
        Dim XM As XElement = <<%= ns + "Subroutines" %>>
                                 <%= From xlist As MySubRoutine In ToList
                                     Select <<%= ns + "Subroutine" %> Nom=<%= xlist.NomDeLaSubroutine %>>
                                                <<%= ns + "Corps" %>><%= xlist.CorpsDeLaSubroutine %></>
                                                <<%= ns + "Definition" %>><%= xlist.DefinitionDeLaSubroutine %></>
                                                <%= From xParam In xlist.ToParamList
                                                    Select <<%= ns + "Param" %>><%= xParam %></>
                                                %>
                                            </>
                                 %>
                             </>
        Return XM
    End Function

    Public Sub Load(ByVal gpxDoc As XDocument, fTcx As XNamespace)
        ' Param is searched with Descendants, so Param elements nested anywhere under a Subroutine
        ' are taken; a missing Nom attribute or a missing Corps or Definition element makes .Value
        ' fail.
        Dim t = From p In gpxDoc.Descendants(fTcx + "Subroutines").Descendants(fTcx + "Subroutine")
            Select New MyXMLSubroutine With {
                .Nom = p.Attribute("Nom").Value,
                .Corps = p.Element(fTcx + "Corps").Value,
                .Definition = p.Element(fTcx + "Definition").Value,
                .Params = From pars In p.Descendants(fTcx + "Param")
                    Select pars.Value
            }
        ' The query above is deferred, so it only runs in the loop after Clear; a failure while
        ' reading leaves the collection partly filled.
        Clear()
        For Each kvp In t
            Dim Sub1 As New MySubRoutine
            Sub1.NomDeLaSubroutine = kvp.Nom
            Sub1.CorpsDeLaSubroutine = kvp.Corps
            Sub1.DefinitionDeLaSubroutine = kvp.Definition
            For Each aParam In kvp.Params
                Sub1.Parametres.Add(New MyParam(aParam, ""))
            Next
            ' MyBase.Add skips the save; two names that are equal once upper-cased make
            ' SortedDictionary.Add throw.
            MyBase.Add(kvp.Nom.ToUpper, Sub1)
        Next
    End Sub

End Class
End Namespace
