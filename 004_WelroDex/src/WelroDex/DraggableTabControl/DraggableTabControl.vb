' Lets the user reorder tab pages by dragging one tab header onto another. A mouse press over a
' header arms a drag and shows a move cursor, but only when AllowDrag is set. The following
' release finds the header under the pointer and rebuilds the page collection with the currently
' selected page moved to that index. It then reselects that page and raises TabDragDropped with
' the old and new indices. Pages are located by Name, so a drop works reliably only when page
' names are distinct.
Option Explicit On

Namespace WelroDex.DraggableTabControl
    <System.Drawing.ToolboxBitmap(GetType(DraggableTabControl))> _
    Partial Public Class DraggableTabControl

        ''' <summary>
        ''' Set by OnMouseDown and cleared by the next OnMouseUp, so a release without a prior armed
        ''' press does nothing.
        ''' </summary>
        Private DragFlag As Boolean = False

        Public AllowDrag As Boolean
        Public AllowDragLastTab As Boolean

        Public Sub New()
            AllowDrag = False
            AllowDragLastTab = False
        End Sub

        Public Event TabDragDropped(ByVal DragIndex As Integer, ByVal DropIndex As Integer)

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)

            MyBase.OnMouseUp(e)
            Cursor = Cursors.Default

            If DragFlag Then
                DragFlag = False

                Dim DestTab As TabPage = GetTabFromPoint(New Point(e.X, e.Y))

                ' Has a tab been dragged to a new location?
                If Not DestTab Is Nothing Then

                    ' Dropping onto the last page is refused unless AllowDragLastTab is set, and
                    ' the pages are compared by Name.
                    If DestTab.Name = TabPages(TabPages.Count - 1).Name Then
                        If AllowDragLastTab = False Then
                            Exit Sub
                        End If
                    End If

                    Dim MovedTab As TabPage = SelectedTab
                    Dim DragIndex As Integer = getSelectedIndexFromName(MovedTab)
                    Dim DropIndex As Integer = getSelectedIndexFromName(DestTab)

                    ' If dropped on the tabs original location then exit
                    If DragIndex = DropIndex Then
                        Exit Sub
                    End If

                    ' The list holds every page except the dragged one, and the dragged page is
                    ' then inserted at the drop index. For pages A,B,C,D, dragging B (1) onto D
                    ' (3) gives A,C,D and then A,C,D,B. Dragging D (3) onto A (0) gives A,B,C and
                    ' then D,A,B,C.
                    Dim tabPagesList As New ArrayList()
                    For i As Integer = 0 To TabPages.Count - 1
                        If i <> DragIndex Then
                            tabPagesList.Add(TabPages.Item(i))
                        End If
                    Next

                    ' Insert the display of the tab in the new position
                    tabPagesList.Insert(DropIndex, MovedTab)

                    ' Re-order the tabs according to the tabPagesList ArrayList
                    ' so next time that the tab is dragged, it will drop correctly
                    TabPages.Clear()
                    TabPages.AddRange(CType(tabPagesList.ToArray(GetType(TabPage)), TabPage()))

                    If DropIndex = 0 Then
                        If TabPages.Count > 0 Then
                            SelectedTab = TabPages(1)
                        End If
                    End If
                    SelectedTab = MovedTab

                    ' Notify the drag-drop event handler of the event
                    RaiseEvent TabDragDropped(DragIndex, DropIndex)
                End If
            End If
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseDown(e)

            If AllowDrag = True Then
                ' This local variable hides the control's SelectedTab property inside this method.
                Dim SelectedTab As TabPage = GetTabFromPoint(New Point(e.X, e.Y))

                If Not SelectedTab Is Nothing Then
                    If SelectedTab.Name = TabPages(TabPages.Count - 1).Name Then
                        If AllowDragLastTab = False Then
                            Exit Sub
                        ElseIf AllowDragLastTab = True Then
                            DragFlag = True
                        End If
                    Else
                        DragFlag = True
                    End If
                    ' This line is reached only after DragFlag has been set, and OnMouseUp
                    ' restores the default cursor.
                    Cursor = Cursors.SizeAll
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns the first page whose header rectangle contains the point, or Nothing when the
        ''' point lies over no header.
        ''' </summary>
        Private Function GetTabFromPoint(ByVal p As Point) As System.Windows.Forms.TabPage

            Dim small As Integer = TabPages.Count - 1
            Dim j As Integer

            Dim stPage As System.Windows.Forms.TabPage = Nothing

            For j = 0 To small
                If Me.GetTabRect(j).Contains(p) Then
                    stPage = TabPages(j)
                    Exit For
                End If
            Next

            Return stPage
        End Function

        ''' <summary>
        ''' Returns the first index whose page Name equals the given page's Name, or -1 when none
        ''' matches.
        ''' </summary>
        Private Function getSelectedIndexFromName(ByVal txt As TabPage) As Integer
            Dim SelectedIndex As Integer
            Dim small As Integer = TabPages.Count - 1
            Dim j As Integer

            For j = 0 To small
                If TabPages(j).Name = txt.Name Then
                    SelectedIndex = j
                    Return SelectedIndex
                End If
            Next
            SelectedIndex = -1
            Return SelectedIndex
        End Function

    End Class
End Namespace
