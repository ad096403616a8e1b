' A print-preview dialog that, on load, sizes itself to 80% of the screen working area beyond its
' own position, walks its control tree to hide toolbar items with certain names, and then applies
' skinning. FindControl and ShowControls walk the same tree shape: a ToolStrip is descended
' through its Items, other ToolStripItems are leaves, and anything else is descended through
' Controls. ShowControls also logs each node, collects every non-form node in attrnglist, and
' makes search panels visible with black text. All members are late-bound, and errors on a single
' node are swallowed.
Imports C1.Win.C1Command
Imports C1.Util.Win
Imports C1.Win.C1Report
Imports C1.Win.C1Preview
Namespace WelroDex
Public Class clSkinC1PrintPreviewDialog

    ''' <summary>
    ''' ShowControls appends to this on every call, so walking the tree twice adds each control
    ''' twice.
    ''' </summary>
    Private attrnglist As New List(Of Object)

    Public Sub New()
        MyBase.New()
        ' The title bar is replaced only if a capture is in progress when the dialog is
        ' constructed.
        If AppSettings.ControlHelpers.CaptureInProgress Then
            AppSettings.ControlHelpers.ReplaceTitleBar(Me)
        End If
    End Sub

    Sub HideToolStripItems(FromItem As Object)
        Dim ItemList As Object
        Dim itmname As New List(Of String)
        Dim HasVisible As Boolean

        ' Names are uppercased and compared with the uppercased item Name as whole strings, so
        ' "Print" matches but "PrintButton" does not.
        itmname.Add("PRINT".ToUpper)
        itmname.Add("SEARCH".ToUpper)
        itmname.Add("Changes".ToUpper)
        itmname.Add("HIGLIGHT".ToUpper)
        itmname.Add("PAGE".ToUpper)

        ItemList = Nothing
        ' A ToolStrip keeps its buttons in Items, not Controls, so it is tested first; any control
        ' type not listed here is treated as a leaf and its children are not searched.
        If TypeOf (FromItem) Is ToolStrip Then
            ItemList = CType(FromItem, ToolStrip).Items
        ElseIf TypeOf (FromItem) Is ToolStripContentPanel Then
            ItemList = FromItem.Controls
        ElseIf TypeOf (FromItem) Is ContainerControl Then
            ItemList = FromItem.Controls
        ElseIf TypeOf (FromItem) Is Form Then
            ItemList = FromItem.Controls
        Else
            ItemList = Nothing
        End If

        If ItemList IsNot Nothing Then
            For Each e As Object In ItemList
                ' Children are handled before their parent, and a failure on one child does not
                ' stop its siblings.
                Try
                    Me.HideToolStripItems(e)
                Catch ex As Exception
                End Try

            Next
        End If

        Try
            If FromItem.Name IsNot Nothing Then
                If itmname.Contains(FromItem.Name.ToUpper) Then
                    FromItem.Visible = False
                    Try
                        ' The item just hidden is no longer Available, so a strip whose only items
                        ' were, say, PRINT and PAGE ends up hidden as a whole.
                        If TypeOf (FromItem.Owner) Is ToolStrip Then
                            HasVisible = False
                            For Each itm As Object In FromItem.Owner.Items
                                If itm.Available Then
                                    HasVisible = True
                                    Exit For
                                End If
                            Next
                            FromItem.Owner.Visible = HasVisible
                        End If
                    Catch
                    End Try
                End If

                If TypeOf (FromItem) Is ToolStripButton Then
                    Try
                        ' Every ToolStripButton, hidden or not, gets its Text as AccessibleName
                        ' unless its name starts with "PAGE" or contains "ZOOM", both compared
                        ' case-sensitively.
                        If Not FromItem.Name.ToString.StartsWith("PAGE") AndAlso FromItem.Name.IndexOf("ZOOM") < 0 Then
                            FromItem.AccessibleName = FromItem.Text
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If

        Catch ex As Exception
        End Try

    End Sub
    Sub form_load(Sender As Object, e As EventArgs) Handles MyBase.Load
        ' For example, a working area 1920 wide with Left at 100 gives a width of 0.8 × 1820 =
        ' 1456.
        Me.Width = CInt(0.8 * (My.Computer.Screen.WorkingArea.Width - Me.Left))
        Me.Height = CInt(0.8 * (My.Computer.Screen.WorkingArea.Height - Me.Top))
        Me.HideToolStripItems(Me)
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)

    End Sub

    Private Sub clSkinC1PrintPreviewDialog_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

    End Sub

    Sub ClickEvent(sender As Object, e As EventArgs)

    End Sub

    Function FindControl(fromctl As Object, Ctlname As String) As Object
        Dim ctl As Object
        Dim tls As Object
        ' The root is checked first, then children depth-first, and the first match is returned.
        If fromctl.Name = Ctlname Then
            Return fromctl
        End If

        If TypeOf (fromctl) Is ToolStrip Then
            tls = CType(fromctl, ToolStrip).Items
        ElseIf TypeOf (fromctl) Is ToolStripItem Then
            tls = Nothing
        Else
            Try
                tls = fromctl.Controls
            Catch
                tls = Nothing
            End Try
        End If

        If tls IsNot Nothing Then
            For Each ctll As Object In tls

                ctl = FindControl(ctll, Ctlname)
                If ctl IsNot Nothing Then Return ctl
            Next
        End If
        Return Nothing

    End Function
    Public Sub ShowControls(fromCtl As Object)
        Dim CtlList As Object
        Try
            ' If Name cannot be read, the node is not recorded, but its children are still walked.
            Console.WriteLine(fromCtl.Name + ": " + fromCtl.GetType.ToString + " ")

            If TypeOf (fromCtl) Is System.Windows.Forms.Form Then
            Else
                attrnglist.Add(fromCtl)
            End If
        Catch ex As Exception

        End Try

        If TypeOf (fromCtl) Is C1PreviewTextSearchPanel Then
            fromCtl.ForeColor = Color.Black
            fromCtl.Visible = True
        End If

        If TypeOf (fromCtl) Is ToolStrip Then
            CtlList = CType(fromCtl, ToolStrip).Items
        ElseIf TypeOf (fromCtl) Is ToolStripItem Then
            CtlList = Nothing
        Else
            Try
                CtlList = fromCtl.Controls
            Catch
                CtlList = Nothing
            End Try
        End If

        If CtlList IsNot Nothing Then
            For Each ctl As Object In CtlList
                ShowControls(ctl)

            Next

        End If

    End Sub

End Class
End Namespace
