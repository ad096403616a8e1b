' Supplies designer snap lines for a uctGroupOption control. It combines the base parent-designer
' lines, the lines of a temporary designer created for its radMain child, and a left line at
' radMain's Left. Anything that is not a uctGroupOption, or whose child has no ControlDesigner,
' gets only the base lines.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design
Imports System.Windows.Forms.Design.Behavior

Namespace RosterDesigners
Friend Class GroupOptionSnapDesigner
    Inherits ParentControlDesigner

    Public Overrides ReadOnly Property SnapLines() As IList
        Get
            Dim snapLineList As IList
            Dim designer As IDesigner
            Dim designer2 As ControlDesigner
            snapLineList = MyBase.SnapLines
            Dim groupOption As WelroDex.uctGroupOption = TryCast(Me.Control, WelroDex.uctGroupOption)
            If (groupOption Is Nothing) Then
                Return snapLineList
            End If
            designer = TypeDescriptor.CreateDesigner(groupOption.radMain, GetType(IDesigner))
            If (designer Is Nothing) Then
                Return snapLineList
            End If
            designer.Initialize(groupOption.radMain)
            ' Disposes the temporary designer once its lines are copied, and also on the early
            ' return below.
            Using designer
                designer2 = TryCast(designer, ControlDesigner)
                If (designer2 Is Nothing) Then
                    Return snapLineList
                End If
                For Each objA As SnapLine In designer2.SnapLines
                    snapLineList.Add(objA)
                Next
                ' With a radMain.Left of 12, a left snap line sits 12 pixels into the control.
                snapLineList.Add(New SnapLine(SnapLineType.Left, groupOption.radMain.Left))
            End Using
            Return snapLineList
        End Get
    End Property

End Class
End Namespace
