Partial Friend Class AsyncBaseControl
    Inherits UserControl

End Class
