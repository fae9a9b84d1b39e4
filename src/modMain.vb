' Reports errors to the user: ExceptionHandler puts the function name, message and stack trace
' into one message box through gUserMSGBox.
Option Explicit On
Module modMain
    Public Sub ExceptionHandler(ByVal FuncName As String, ByVal ex As Exception, _
    ByVal ErrSource As String)
        gUserMSGBox("[" & FuncName & "] " & ex.Message & vbCr & ex.StackTrace & vbCr, , ex.Source)
    End Sub

    Public Function gUserMSGBox(ByRef Prompt As String, Optional ByRef style As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByRef title As String = "MagnetActuator") As MsgBoxResult
        Return MsgBox(Prompt, style, title)
    End Function
End Module
