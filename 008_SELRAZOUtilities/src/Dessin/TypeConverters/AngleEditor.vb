' Lets a property grid edit an angle in degrees through a drop-down AngleControl, and draws a
' small dial preview of the current value. EditValue waits while the drop-down is open and returns
' the control's angle afterwards. PaintValue draws the grid's value cell on its own.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Design
Imports System.Security.Permissions

Namespace Dessin.TypeConverters
  <PermissionSetAttribute(SecurityAction.Demand, Name:="FullTrust")> _
  Public Class AngleEditor
    Inherits UITypeEditor


    Public Sub New()
    End Sub

    Public Overloads Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
      Return UITypeEditorEditStyle.DropDown
    End Function

    'Main editing logic displays the dropDownEditor
    Public Overloads Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As [Object]) As [Object]
      ' Without the editor service no drop-down can be shown, so the value is returned unchanged.
      Dim dropDownService As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType( _
        IWindowsFormsEditorService)), IWindowsFormsEditorService)
      If dropDownService IsNot Nothing Then
        Dim dropServiceControl As AngleControl = New AngleControl(Convert.ToDouble(value))

        ' DropDownControl returns only when the drop-down closes, so angle is read after editing
        ' ends.
        dropDownService.DropDownControl(dropServiceControl)

        Return dropServiceControl.angle
      End If

      Return value

    End Function


    'draws little preview on PropertyGrid
    Public Overloads Overrides Sub PaintValue(ByVal e As PaintValueEventArgs)
      ' The integer halves of the bounds serve as the dial's radii. Example: 20×16 bounds and a
      ' value of 90 give cX 10, cY 8 and radians π/2, so the red line ends 8 pixels below the
      ' centre, because screen y grows downward. A value of 0 points right.
      Dim cX As Integer = (e.Bounds.Width / 2)
      Dim cY As Integer = (e.Bounds.Height / 2)
      e.Graphics.FillRectangle(Brushes.DarkBlue, e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)
      e.Graphics.FillEllipse(Brushes.White, e.Bounds.X + 1, e.Bounds.Y + 1, e.Bounds.Width - 3, e.Bounds.Height - 3)
      e.Graphics.FillEllipse(Brushes.SlateGray, (cX + e.Bounds.X) - 1, (cY + e.Bounds.Y) - 1, 3, 3)
      Dim radians As Double = Convert.ToDouble(e.Value) * Math.PI / (180)
      e.Graphics.DrawLine(Pens.Red, cX + e.Bounds.X, cY + e.Bounds.Y, e.Bounds.X + (cX + CInt((CDbl(cX) * Math.Cos(radians)))), e.Bounds.Y + (cY + CInt((CDbl(cY) * Math.Sin(radians)))))

    End Sub


    ''' <summary>
    ''' Returning True makes the grid reserve the preview box and call PaintValue.
    ''' </summary>
    Public Overloads Overrides Function GetPaintValueSupported(ByVal context As ITypeDescriptorContext) As Boolean
      Return True
    End Function

  End Class

End Namespace
