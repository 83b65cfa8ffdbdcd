' An entry of an OutilGroup that wraps one IOutil tool and its text colours. OutilItemCollection
' sets the owning group through setXPGroup when the item is inserted and clears it on removal, so
' XPGroup and Index depend on that membership. The TypeOutil constructor gets the tool from
' Outils.MyOutils. OutilItemConverter and Clone both go through that constructor, so only the tool
' type survives designer code and copies.
Imports System.ComponentModel
Imports System.Drawing
Imports Selrazo.Projet.Interfaces


''' <summary>
''' The item is kept off the toolbox and the design surface. The converter lets the designer write
''' it as a constructor call.
''' </summary>
<ToolboxItem(False), TypeConverter(GetType(TypeConverters.OutilItemConverter)), DesignTimeVisible(False)> _
Public Class OutilItem
    Implements ICloneable

    Public Sub New()

    End Sub

    Public Sub New(ByVal Group As TypeOutil)
        Me.New()
        mOutil = Outils.MyOutils.GetOutil(Group)
    End Sub

    Private _oXPGroup As OutilGroup = Nothing
    Protected Friend Sub setXPGroup(ByVal oXPGroup As OutilGroup)
        _oXPGroup = oXPGroup
    End Sub


    <Browsable(False)> _
    Public ReadOnly Property XPGroup() As OutilGroup
        Get
            Return _oXPGroup
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property Index() As Integer
        Get
            ' Searches the owning group by reference for this exact instance, so the item must
            ' currently belong to a group.
            Dim i As Integer
            For i = 0 To XPGroup.Items.Count - 1
                If XPGroup.Items(i) Is Me Then
                    Return i
                End If
            Next i
        End Get
    End Property

    Private _oTextColor As Color = System.Drawing.SystemColors.ActiveCaption
    <Description("La couleur du texte"), Category("ItemApparence")> _
    Public Property TextColor() As Color
        Get
            Return _oTextColor
        End Get
        Set(ByVal Value As Color)
            _oTextColor = Value
        End Set
    End Property

    Private _oTextHoverColor As Color = System.Drawing.SystemColors.InactiveCaption
    ''' <summary>
    ''' Hidden from designer serialization, so unlike TextColor its value is not written into
    ''' generated code.
    ''' </summary>
    <Description("La couleur du texte quand la souris est au dessus"), Category("ItemApparence"), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property TextHoverColor() As Color
        Get
            Return _oTextHoverColor
        End Get
        Set(ByVal Value As Color)
            _oTextHoverColor = Value
        End Set
    End Property

    Private mOutil As Interfaces.IOutil
    Public Property Outil() As Interfaces.IOutil
        Get
            Return mOutil
        End Get
        Set(ByVal Value As Interfaces.IOutil)
            mOutil = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds a new item from the tool's type only, so colours and the owning group are not
    ''' carried over. Outil must be set.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return New OutilItem(Outil.Outil)
    End Function
End Class
