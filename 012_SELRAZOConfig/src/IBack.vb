''' <summary>
''' The fill interface under the name the drawing parts use (IBack.TypeDegrade...): the same
''' members as IInterieur.
''' </summary>
Public Interface IBack
    Inherits IInterieur
End Interface
