Namespace AsyncDialog
    ''' <summary>
    ''' Base of the windows that show a busy indication while they load or work: a wait cursor, and
    ''' a turning circle in the middle of the window when IsLoadingCircle is True. Begin and End
    ''' calls pair up; an End without a Begin does nothing.
    ''' </summary>
    Public Class AsyncBaseDialog
        Inherits Form

        Public Property IsLoadingCircle As Boolean = True
        ''' <summary>
        ''' Set by the window while it loads, so that what its loading starts can tell.
        ''' </summary>
        Public IsInLoad As Boolean = False
        Private mCircle As LoadingCircle
        Private mNbIndications As Integer
        Private mIsLoading As Boolean

        Public Sub BeginAsyncIndication()
            mNbIndications += 1
            If mNbIndications > 1 Then Exit Sub
            UseWaitCursor = True
            If IsLoadingCircle Then
                mCircle = New LoadingCircle With {.Size = New Size(60, 60), .StylePreset = LoadingCircle.StylePresets.IE7, .Color = Color.RoyalBlue}
                mCircle.Location = New Point((ClientSize.Width - mCircle.Width) \ 2, (ClientSize.Height - mCircle.Height) \ 2)
                Controls.Add(mCircle)
                mCircle.BringToFront()
                mCircle.Active = True
            End If
        End Sub

        Public Sub EndAsyncIndication()
            If mNbIndications = 0 Then Exit Sub
            mNbIndications -= 1
            If mNbIndications > 0 Then Exit Sub
            UseWaitCursor = False
            If mCircle IsNot Nothing Then
                Controls.Remove(mCircle)
                mCircle.Dispose()
                mCircle = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Called from the window's Load: the indication stays until the window is shown.
        ''' </summary>
        Protected Overridable Sub OnLoadAsync(ByVal e As EventArgs)
            mIsLoading = True
            BeginAsyncIndication()
        End Sub

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            If mIsLoading Then
                mIsLoading = False
                EndAsyncIndication()
            End If
        End Sub
    End Class
End Namespace
