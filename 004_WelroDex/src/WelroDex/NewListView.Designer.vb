Namespace WelroDex

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class NewListView
        Inherits System.Windows.Forms.ListView

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                Try
                    MyBase.Dispose(disposing)
                Catch ex As Exception
                End Try
            End Try
        End Sub

        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.SuspendLayout()
            '
            'NewListView
            '
            Me.BackColor = System.Drawing.Color.White
            Me.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.Font = New System.Drawing.Font("Segoe UI", 9.749999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.HideSelection = False
            Me.MultiSelect = False
            Me.ResumeLayout(False)
        End Sub

    End Class

End Namespace
