' Stand-in for the Internet Explorer browser control (AxSHDocVw.AxWebBrowser, a COM control not
' to be had here): a label that shows the address of the page it was asked to show.
Namespace AxSHDocVw
    Public Class AxWebBrowser
        Inherits System.Windows.Forms.Label
        Implements System.ComponentModel.ISupportInitialize

        Public Property ContainingControl As System.Windows.Forms.ContainerControl
        Public Property OcxState As System.Windows.Forms.AxHost.State

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Sub Navigate(ByVal URL As String)
            Text = URL
        End Sub
    End Class
End Namespace
