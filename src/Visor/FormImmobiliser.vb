Namespace Visor
''' <summary>
''' Keeps a form above every other window while it is open, so the user stays on it and cannot
''' switch to another window.
''' </summary>
Public Class FormImmobiliser
    Public Sub New(ByVal f As Form)
        f.TopMost = True
    End Sub
End Class
End Namespace
