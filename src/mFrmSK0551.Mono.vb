Partial Class mFrmSK0551
    ''' <summary>
    ''' Mono ignores a close request to a disabled form. The host form stays disabled for the user,
    ''' but closes when the code closes it, as the program's end relies on.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = &H10 Then Enabled = True              'WM_CLOSE
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' The host form closes while the range screen's modal loop still runs (F1), and Mono's outer
    ''' message loop then never ends: end it here, as closing the host form means.
    ''' </summary>
    ''' <summary>Mono raises Shown even when Load has closed the form (definition file unreadable).</summary>
    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        If Not IsDisposed Then MyBase.OnShown(e)
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        MyBase.OnFormClosed(e)
        Application.Exit()
    End Sub
End Class
