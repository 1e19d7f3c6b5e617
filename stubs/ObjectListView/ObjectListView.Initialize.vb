' Stand-in for ObjectListView (namespace BrightIdeasSoftware), additions for the profile window:
' designer code brackets its set-up of a list in BeginInit and EndInit.

Namespace BrightIdeasSoftware
    Partial Public Class ObjectListView
        Implements System.ComponentModel.ISupportInitialize
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
