Imports System.ComponentModel

Namespace SnapLineDesign2
Friend Class SnapLineDesigner
    Inherits System.Windows.Forms.Design.ControlDesigner

    Public Overrides ReadOnly Property SnapLines() As System.Collections.IList
        Get
            Dim snap As System.Collections.IList = MyBase.SnapLines()
            Dim sortedComboUC As WelroDex.uctSortedCombo = TryCast(Me.Control, WelroDex.uctSortedCombo)

            If sortedComboUC IsNot Nothing Then

                Dim d As System.ComponentModel.Design.IDesigner = TypeDescriptor.CreateDesigner(sortedComboUC.cboMain, GetType(System.ComponentModel.Design.IDesigner))
                If d IsNot Nothing Then
                    d.Initialize(sortedComboUC.cboMain)
                    Try
                        Dim uiSnapLines As System.Windows.Forms.Design.ControlDesigner = TryCast(d, System.Windows.Forms.Design.ControlDesigner)
                        If uiSnapLines IsNot Nothing Then
                            For Each snapLine As System.Windows.Forms.Design.Behavior.SnapLine In uiSnapLines.SnapLines
                                snap.Add(snapLine)
                            Next
                        End If
                    Finally
                        If d IsNot Nothing Then
                            TryCast(d, IDisposable).Dispose()
                        End If
                    End Try
                End If
            End If
            Return snap
        End Get
    End Property

End Class
End Namespace
