''' <summary>
''' List input of the DIALOG procedure's window: the answer is the text of the chosen item of
''' ComboBox1.
''' </summary>
Public Class MyListeControl
    Inherits MyTextControl

    Friend ComboBox1 As MyComboBox

    Public Sub New()
        MyBase.New(New MyComboBox)
        ComboBox1 = CType(Saisie, MyComboBox)
    End Sub
End Class
