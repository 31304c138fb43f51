' Stand-in for ComponentOne's C1SizerLight: it only remembers its settings and resizes nothing.
Imports System.ComponentModel

Namespace C1.Win.C1Sizer
    Public Class C1SizerLight
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly mAutoResize As New Dictionary(Of Form, Boolean)

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property ResizeFonts As Boolean = True

        Public Sub SetAutoResize(ByVal form As Form, ByVal value As Boolean)
            ' Only recorded; C1SizerLight itself rescales the form's controls when it resizes.
            mAutoResize(form) = value
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
