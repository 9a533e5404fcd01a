Option Strict On
Option Explicit On

Namespace My

    ' Names the form that the compiler's My.Application starts and whose closing ends the program.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.WindowsApplication1.Form1
        End Sub
    End Class
End Namespace
