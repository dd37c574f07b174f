Partial Class mFrmSK0551
    ''' <summary>True while Shown runs: the whole range screen runs inside it.</summary>
    Private mblnInShown As Boolean
    Private mblnCloseAsked As Boolean

    ''' <summary>
    ''' Mono ignores a close request to a disabled form, and when the form closes inside the range
    ''' screen's modal loop, that loop takes the end of the program meant for the main loop. So a
    ''' close asked for during Shown is done when Shown ends, and the disabled host form closes.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = &H10 Then                            'WM_CLOSE
            If mblnInShown Then
                mblnCloseAsked = True
                Exit Sub
            End If
            Enabled = True
        End If
        MyBase.WndProc(m)
    End Sub

    ''' <summary>Mono raises Shown even when Load has closed the form (definition file unreadable).</summary>
    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        If IsDisposed Then Exit Sub
        mblnInShown = True
        MyBase.OnShown(e)
        mblnInShown = False
        If mblnCloseAsked Then Close()
    End Sub
End Class
