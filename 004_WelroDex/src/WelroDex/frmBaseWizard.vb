' Declares a form holding nested wizard types, where each step carries a title, instruction text
' and a collector slot; its constructor and load handler are empty.
Namespace WelroDex
Public Class frmBaseWizard


    Public Class ClWizard

        Sub New()
        End Sub

        Public Class clDataCollector

        End Class


        Public Class clWizardStep

            Public Title As String
            Public InstructionTxt As String
            ''' <summary>
            ''' Typed as Object, so any value can be stored here, not only clDataCollector
            ''' instances.
            ''' </summary>
            Public DataCollectors As Object

        End Class
    End Class

    Private Sub frmBaseWizard_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
End Namespace
