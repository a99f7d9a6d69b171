Option Strict On
Option Explicit On


Namespace My

    'The compiler writes Sub Main and the rest of MyApplication for MyType WindowsForms; this part
    'names the form that the program opens.
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()> _
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.WindowsApplication1.Form1
        End Sub
    End Class
End Namespace
