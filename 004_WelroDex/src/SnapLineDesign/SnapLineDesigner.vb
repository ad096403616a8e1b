' Supplies Windows Forms design-time snap lines for a uctGroupCheck control. It combines the base
' designer's lines with those of its inner chkMain control, plus a Left line at chkMain's offset.
' Controls of any other type get the base lines unchanged.
Namespace SnapLineDesign
Friend Class SnapLineDesigner
    Inherits System.Windows.Forms.Design.ParentControlDesigner


    Public Overloads Overrides ReadOnly Property SnapLines() As IList
        Get
            Dim lines As IList

            'Let it suck in existing lines in first. 
            lines = MyBase.SnapLines

            ' TryCast yields Nothing for any other control type, so those controls get only the
            ' base lines.
            Dim uctGroupCheckControl As WelroDex.uctGroupCheck = TryCast(Control, WelroDex.uctGroupCheck)

            If uctGroupCheckControl IsNot Nothing Then

                'Add the Control-specific lines.
                Dim checkDesigner As System.ComponentModel.Design.IDesigner = System.ComponentModel.TypeDescriptor.CreateDesigner(uctGroupCheckControl.chkMain, GetType(System.ComponentModel.Design.IDesigner))

                ' If CreateDesigner returns Nothing, no extra lines are added, not even the outer
                ' Left line.
                If checkDesigner IsNot Nothing Then
                    ' Initialize must run before SnapLines is read, because ControlDesigner
                    ' computes its lines from the control it was initialized with.
                    checkDesigner.Initialize(uctGroupCheckControl.chkMain)

                    Using des As System.ComponentModel.Design.IDesigner = checkDesigner
                        Dim desControl = TryCast(des, System.Windows.Forms.Design.ControlDesigner)

                        ' If the designer is not a ControlDesigner, the base lines are returned at
                        ' once and the outer Left line is skipped.
                        If desControl IsNot Nothing Then

                            For Each chkLeftSnapLine As System.Windows.Forms.Design.Behavior.SnapLine In desControl.SnapLines
                                lines.Add(chkLeftSnapLine)
                            Next
                        Else : Return lines
                        End If
                    End Using

                    'Add my outer left line.
                    lines.Add(New System.Windows.Forms.Design.Behavior.SnapLine(System.Windows.Forms.Design.Behavior.SnapLineType.Left, uctGroupCheckControl.chkMain.Left))

                End If

                ' For example, with chkMain.Left at 20, the added Left line sits 20 pixels in from
                ' this control's edge.
                Return lines

            Else : Return lines
            End If


        End Get
    End Property

End Class
End Namespace
