''' <summary>
''' Base of the child windows that the main window lists in its window bar (GPS traces, charts,
''' databases, projects, graph editor). Each one gives its icon and kind by overriding ImageString
''' and TypeFenetre, and sets IsInLoad while it is being built.
''' </summary>
Public Class MyForme
    Inherits Form
    Implements IMyForm

    Public IsInLoad As Boolean = False

    Public Overridable Property ImageString As String = "" Implements IMyForm.ImageString

    Public Overridable Property Texte As String Implements IMyForm.Texte
        Get
            Return Text
        End Get
        Set(ByVal value As String)
            Text = value
        End Set
    End Property

    Public Overridable ReadOnly Property TypeFenetre As ToolStrip.TypeDeFenetre Implements IMyForm.TypeFenetre
        Get
            Return ToolStrip.TypeDeFenetre.PGM
        End Get
    End Property
End Class
