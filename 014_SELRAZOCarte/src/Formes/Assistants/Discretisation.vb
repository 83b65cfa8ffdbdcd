' Toolbox-style assistant form for discretisation whose only state so far is the step it is on.
Imports SELRAZO.Config
Imports SELRAZO.Stat
Imports SELRAZO.Windows.Forms

Namespace Formes.Assistants
''' <summary>
''' Assistant de la discrétisation
''' </summary>
Public Class Discretisation
    Inherits MyToolBoxStyle

    Sub New()
        MyBase.New()

        Me.InitializeComponent()

    End Sub


    ''' <summary>
    ''' Each new instance starts at the ChoixMSH step.
    ''' </summary>
    Private Etape As EtapeEnum = EtapeEnum.ChoixMSH

    Private Enum EtapeEnum
        ChoixMSH = 0
        ChoixVariable = 1
        ChoixClasses = 2
    End Enum


End Class
End Namespace
