' A named subroutine with its body text, a description and a parameter list. The MyParams is
' created with the instance, so Parametres is not Nothing unless it is reassigned.
Namespace Configuration
Public Class MySubRoutine
    Private mName As String
    Private mChaine As String
    Private mParams As New MyParams
    Private mDef As String

    Public Property NomDeLaSubroutine() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Value
        End Set
    End Property

    Public Property CorpsDeLaSubroutine() As String
        Get
            Return mChaine
        End Get
        Set(ByVal Value As String)
            mChaine = Value
        End Set
    End Property

    Public Property Parametres() As MyParams
        Get
            Return mParams
        End Get
        Set(ByVal Value As MyParams)
            mParams = Value
        End Set
    End Property

    Public Property DefinitionDeLaSubroutine() As String
        Get
            Return mDef
        End Get
        Set(ByVal Value As String)
            mDef = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns parameter names only, in list order; values are left out.
    ''' </summary>
    Public Function ToParamList() As List(Of String)
        Dim Ls As New List(Of String)
        For Each aParam In mParams
            Ls.Add(aParam.Nom)
        Next
        Return Ls
    End Function

    Public Overrides Function ToString() As String
        ' Builds a header such as "%SOMME(A,B)" from the name and the parameter names.
        Dim Chaine As String = "%" & NomDeLaSubroutine & "(" & mParams.ToString & ")"

        ' VB compares Nothing and an empty string as equal, so both skip the definition; otherwise
        ' it follows on a new line.
        If DefinitionDeLaSubroutine <> Nothing Then
            Chaine &= vbCrLf & DefinitionDeLaSubroutine
        End If

        Return Chaine
    End Function

End Class
End Namespace
