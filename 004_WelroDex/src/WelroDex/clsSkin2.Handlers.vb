Namespace WelroDex
Partial Public Class clsSkin2

    ' The small objects the skinning code makes for each menu item, button and link it joins: each
    ' New copies the fields of the previous object (or starts empty), as the callers chain them.

    ''' <summary>Clicks a menu item when the link standing for it is clicked.</summary>
    Private Class MenuItemClickBinder
        Public Item As ToolStripItem

        Public Sub New(ByVal Previous As MenuItemClickBinder)
            If Previous IsNot Nothing Then Item = Previous.Item
        End Sub

        Public Sub OnClick(ByVal sender As Object, ByVal e As EventArgs)
            Item.PerformClick()
        End Sub
    End Class

    ''' <summary>Holds a control of a group box being turned into links.</summary>
    Private Class ControlRef
        Public Control As Control

        Public Sub New(ByVal Previous As ControlRef)
            If Previous IsNot Nothing Then Control = Previous.Control
        End Sub
    End Class

    ''' <summary>Keeps a link's text and visibility in step with the button it stands for.</summary>
    Private Class LinkLabelSync
        Public Source As ControlRef
        Public Link As LinkLabel

        Public Sub New(ByVal Previous As LinkLabelSync)
            If Previous IsNot Nothing Then
                Source = Previous.Source
                Link = Previous.Link
            End If
        End Sub

        Public Sub OnSourceTextChanged(ByVal sender As Object, ByVal e As EventArgs)
            Link.Text = Source.Control.Text
        End Sub

        Public Sub OnSourceVisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
            Link.Visible = Source.Control.Visible
        End Sub
    End Class

    ''' <summary>Clicks a button when the link standing for it is clicked.</summary>
    Private Class ButtonClickHandler
        Public Target As Button

        Public Sub New(ByVal Previous As ButtonClickHandler)
            If Previous IsNot Nothing Then Target = Previous.Target
        End Sub

        Public Sub OnClick(ByVal sender As Object, ByVal e As EventArgs)
            Target.PerformClick()
        End Sub
    End Class

End Class
End Namespace
