' Skins tool strips with the current theme and caps how large a form may grow. ApplyToolStripSkin
' recurses from a ToolStrip into its items and drop-down children, so one call on the strip themes
' its whole tree.
Namespace WelroDex
Partial Public Class clsSkin2

    Private Sub ApplyToolStripSkin(ByVal target As Object)
        GetMemberName(target.GetType())
        ' Exceptions are swallowed so a target lacking the named properties is still handled by
        ' the type checks below.
        Try
            CallByName(target, GetResourceString(28080), CallType.Let, Me.CurrentTheme.Toolstrip.BackColor)
            CallByName(target, GetResourceString(28102), CallType.Let, Me.CurrentTheme.Toolstrip.ForeColor)
        Catch exception As Exception
        End Try

        If TypeOf target Is ToolStrip Then
            ' Each strip gets a fresh renderer holding the theme captured at this moment.
            DirectCast(target, ToolStrip).Renderer = New SkinRenderer(Me.CurrentTheme)
            For Each current As Object In DirectCast(target, ToolStrip).Items
                Me.ApplyToolStripSkin(current)
            Next
        End If

        If TypeOf target Is ToolStripButton Then
            AddHandler DirectCast(target, ToolStripButton).MouseEnter, AddressOf HandleToolStripButtonMouseEnter
            AddHandler DirectCast(target, ToolStripButton).MouseLeave, AddressOf HandleToolStripButtonMouseLeave
        ElseIf TypeOf target Is ToolStripDropDownButton Then
            ' Drop-down buttons get fixed white and black values instead of theme colours.
            CallByName(target, GetResourceString(28124), CallType.Let, Color.White)
            CallByName(target, StringTable.StringTable.GetMessageText(27666), CallType.Let, Color.Black)
            For Each dropDownItem As ToolStripItem In DirectCast(target, ToolStripDropDownButton).DropDownItems
                Me.ApplyToolStripSkin(dropDownItem)
            Next
        End If
    End Sub


    Public Sub SetMaxWindowDimensions(ByRef FormItem As Form)
        Dim workingArea As Rectangle = Screen.FromControl(FormItem).WorkingArea
        Dim workingSize As Size = workingArea.Size
        ' An empty maximum becomes the working area of the form's screen.
        If FormItem.MaximumSize.IsEmpty Then
            FormItem.MaximumSize = workingSize
        Else
            With FormItem
                ' An existing maximum grows by the border width, plus 33 in height, e.g. 800x600
                ' with border 4 becomes 804x637.
                .MaximumSize = New Size(.MaximumSize.Width + Me._activeBorderWidth, .MaximumSize.Height + 33 + Me._activeBorderWidth)
            End With
        End If
    End Sub
End Class
End Namespace
