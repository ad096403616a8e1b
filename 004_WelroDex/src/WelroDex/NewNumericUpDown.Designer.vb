Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class NewNumericUpDown

    Private WithEvents C1NumericEdit1 As C1.Win.C1Input.C1NumericEdit

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ' Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.C1NumericEdit1 = New C1.Win.C1Input.C1NumericEdit()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1NumericEdit1: the editor the members below read and write, filling the control
        '
        Me.C1NumericEdit1.Dock = DockStyle.Fill
        Me.Controls.Add(Me.C1NumericEdit1)
        '
        'NewNumericUpDown
        '
        Me.Font = New Font("Tahoma", 9.749999!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New Padding(4, 5, 4, 5)
        Me.Size = New Size(86, 23)
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace
