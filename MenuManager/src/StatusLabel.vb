' The status label that the search, save and restore threads write to. Under Mono a text set on
' such a thread invalidates the status strip there, racing the window's thread as it paints, and
' the job ends in "Exception : Collection was modified"; so, as ChangeEnableValue does for Enabled,
' a text set from another thread is handed to the window's thread.
Friend Class StatusLabel
    Inherits ToolStripStatusLabel

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            If Owner IsNot Nothing AndAlso Owner.InvokeRequired AndAlso Owner.IsHandleCreated Then
                Owner.Invoke(New Action(Sub() Text = value))
            Else
                MyBase.Text = value
            End If
        End Set
    End Property

End Class
