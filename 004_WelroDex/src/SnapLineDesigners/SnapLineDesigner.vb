Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design
Imports System.Windows.Forms.Design.Behavior
Imports WelroDex

Namespace SnapLineDesigners

''' <summary>
''' Designer for NewDateTimePicker that adds the baseline of its inner text box to the standard snap
''' lines. Any other control gets only the standard lines.
''' </summary>
Friend Class SnapLineDesigner
    Inherits ControlDesigner

    Public Overrides ReadOnly Property SnapLines() As IList
        Get
            Dim SnapLine As SnapLine
            Dim nSnapLines As IList = MyBase.SnapLines
            Dim ctlDateTimePicker As NewDateTimePicker = TryCast(Me.Control, NewDateTimePicker)

            If ctlDateTimePicker Is Nothing Then
                Return nSnapLines
            End If

            ' Get the designer of the nested text box so its SnapLines can be read.
            Dim treeDesigner As IDesigner = TypeDescriptor.CreateDesigner(ctlDateTimePicker.C1TextBox1, GetType(IDesigner))
            ' No designer is available for the text box, so only the standard lines are returned.
            If treeDesigner Is Nothing Then
                Return nSnapLines
            End If
            ' The created designer must be initialized with the text box before its SnapLines can
            ' be read.
            treeDesigner.Initialize(ctlDateTimePicker.C1TextBox1)
            ' The Finally block disposes the temporary designer on every path, including the early
            ' return below.
            Try
                Dim controlDesigner As ControlDesigner = TryCast(treeDesigner, System.Windows.Forms.Design.ControlDesigner)

                If controlDesigner Is Nothing Then
                    Return nSnapLines
                End If

                For Each SnapLine In controlDesigner.SnapLines

                    If (SnapLine.SnapLineType = SnapLineType.Baseline) Then
                        ' Use the Baseline Snap Line of the nested control, placed relative to the
                        ' height of the picker, and add it to the standard Snap Lines.
                        nSnapLines.Add(New SnapLine(SnapLineType.Baseline, ctlDateTimePicker.Height - 10, SnapLine.Filter, SnapLine.Priority))
                        ' Only the first baseline found is added.
                        Exit For
                    End If
                Next

            Finally
                If (Not treeDesigner Is Nothing) Then
                    treeDesigner.Dispose()
                End If
            End Try

            Return nSnapLines
        End Get
    End Property

End Class

End Namespace
