' Holds a colour and a FontStyle, exposed as the Couleur and Style properties. The attached
' FontCONFIGConverter lets a property grid expand the value and lets the designer rebuild it
' through the two-argument constructor.
Imports SELRAZO.Utilities.TypeConverters
Imports System.ComponentModel
<System.Serializable()> _
<ToolboxItem(False)> _
<TypeConverter(GetType(FontCONFIGConverter))> _
<DesignTimeVisible(True)> _
Public Class FontCONFIG

    Public mColor As Color
    Public mStyle As FontStyle

#Region "CONSTRUCTEUR"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Designer code serialization emits calls to this constructor through the InstanceDescriptor
    ''' built by FontCONFIGConverter.
    ''' </summary>
    Public Sub New(ByVal Col As Color, ByVal Styl As FontStyle)
        mColor = Col
        mStyle = Styl
    End Sub
#End Region

#Region "PROPRIETES"
    Public Property Couleur() As Color
        Get
            Return mColor
        End Get
        Set(ByVal C As Color)
            mColor = C
        End Set
    End Property

    Public Property Style() As FontStyle
        Get
            Return mStyle
        End Get
        Set(ByVal S As FontStyle)
            mStyle = S
        End Set
    End Property
#End Region

End Class
