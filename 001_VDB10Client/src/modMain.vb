Friend Module modMain

    ''' <summary>
    ''' Shows the message and stack trace of ex in one modal box titled ex.Source, blocking until
    ''' the operator closes it.
    ''' </summary>
    Public Sub ExceptionHandler(ByVal FuncName As String, ByVal ex As Exception, ByVal ErrSource As String)
        gUserMSGBox("[" & FuncName & "] " & ex.Message & vbCr & ex.StackTrace & vbCr, title:=ex.Source)
    End Sub
    Public Function gUserMSGBox(ByRef Prompt As String, Optional ByRef style As MsgBoxStyle = MsgBoxStyle.OkOnly, _
    Optional ByRef title As String = "MagnetActuator") As MsgBoxResult
        'wraps the standard MsgBox
        'just in case I decide to change the wording of standard boxes
        ' Under Mono the box leaves a Windows Forms context on a thread that had none, so the
        ' caller's own context is put back once it is closed.
        Dim callerContext As SynchronizationContext = SynchronizationContext.Current
        Try
            Return MsgBox(Prompt, style, title)
        Finally
            SynchronizationContext.SetSynchronizationContext(callerContext)
        End Try
    End Function

End Module
