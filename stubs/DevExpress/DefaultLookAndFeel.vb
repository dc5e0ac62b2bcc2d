' Stand-in for the DevExpress DefaultLookAndFeel component and UserLookAndFeel
' (DevExpress.LookAndFeel). Skins do not exist here: the skin name and the flag are only kept.
Imports System.ComponentModel

Namespace DevExpress.LookAndFeel

    Public Class UserLookAndFeel
        Public Property SkinName As String
        Public Property UseDefaultLookAndFeel As Boolean = True
    End Class

    Public Class DefaultLookAndFeel
        Inherits Component

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public ReadOnly Property LookAndFeel As New UserLookAndFeel
    End Class

End Namespace
