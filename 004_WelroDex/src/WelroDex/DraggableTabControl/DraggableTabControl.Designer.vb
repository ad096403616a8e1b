Imports System.ComponentModel

Namespace WelroDex.DraggableTabControl
    Partial Class DraggableTabControl
        Inherits System.Windows.Forms.TabControl

        Private components As Container = Nothing

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If (disposing) Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class
End Namespace
