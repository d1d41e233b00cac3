' Stand-in for the ComponentOne SpellChecker component (C1.Win.C1SpellChecker.C1SpellChecker). The
' SMS program's designer only creates it, so it is a plain component that checks nothing.
Namespace Global.C1.Win.C1SpellChecker

    Public Class C1SpellChecker
        Inherits Component
        Implements ISupportInitialize

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
