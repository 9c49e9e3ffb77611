' Stand-in for the ComponentOne C1SizerLight component, which no registry here serves: it does
' nothing, so every form keeps its designed layout.
Imports System.ComponentModel

Namespace C1.Win.C1Sizer
    Public Class C1SizerLight
        Inherits Component
        Implements ISupportInitialize

        Public Property Enabled As Boolean = True
        Public Property ResizeFonts As Boolean

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Sub SetAutoResize(ByVal form As Form, ByVal value As Boolean)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
