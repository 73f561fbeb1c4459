' Stand-in for the WebView2 browser control (Microsoft.Web.WebView2), whose Edge runtime Mono on
' Linux cannot host. Nothing is rendered or fetched: NavigateToString shows the page it is given
' as read-only text, so the MathML and help pages the program builds can be read.
Imports System.ComponentModel
Imports System.Threading.Tasks

Namespace Global.Microsoft.Web.WebView2.Core
    Public Class CoreWebView2Environment
    End Class

    Public Class CoreWebView2ControllerOptions
    End Class
End Namespace

Namespace Global.Microsoft.Web.WebView2.WinForms
    Public Class WebView2
        Inherits TextBox
        Implements ISupportInitialize

        Public Property AllowExternalDrop As Boolean
        Public Property CreationProperties As Object
        Public Property ZoomFactor As Double = 1.0

        Public Event ZoomFactorChanged As EventHandler

        Public Sub New()
            Multiline = True
            [ReadOnly] = True
            ScrollBars = ScrollBars.Both
        End Sub

        Public Property DefaultBackgroundColor As Color
            Get
                Return BackColor
            End Get
            Set(value As Color)
                BackColor = value
            End Set
        End Property

        Public Function EnsureCoreWebView2Async(Optional environment As Core.CoreWebView2Environment = Nothing,
                                                Optional options As Core.CoreWebView2ControllerOptions = Nothing) As Task
            Return Task.FromResult(True)
        End Function

        Public Sub NavigateToString(html As String)
            Text = html.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        End Sub

        ''' <summary>
        ''' Ctrl + wheel zooms, as in the browser; the ZoomFactor setter alone raises no event.
        ''' </summary>
        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            If ModifierKeys = Keys.Control Then
                ZoomFactor *= If(e.Delta > 0, 1.1, 1 / 1.1)
                RaiseEvent ZoomFactorChanged(Me, EventArgs.Empty)
            Else
                MyBase.OnMouseWheel(e)
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
