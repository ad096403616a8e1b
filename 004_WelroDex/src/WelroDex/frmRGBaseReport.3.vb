' Supplies the report's effective user name and helpers that walk the control tree: one climbs
' parents to hide the enclosing docking tab page, and others descend through children to apply a
' tab visual style, transparent back colours, or a release call to matching controls. The
' remaining properties map report options onto form state fields, the grid actions and the totals
' radio buttons.
Imports System.Windows.Forms.Control
Imports System.ComponentModel

Namespace WelroDex
Partial Public Class frmRGBaseReport
    Inherits System.Windows.Forms.Form

    Friend WithEvents tslDeptRestrictions As System.Windows.Forms.ToolStripLabel

#Region " Events "
#End Region

#Region " Properties "
    Public ReadOnly Property UserName() As String
        Get
            ' A non-empty masquerade name takes precedence, so while masquerading the real user
            ' name is never returned.
            If _comodFiles.Access.PureAPIMasqueradingAs <> "" Then Return _comodFiles.Access.PureAPIMasqueradingAs
            Return _comodFiles.Access.UserName
        End Get
    End Property
    Public Sub FindContainingTabandHideIt(ByVal FromCtl As Object)
        Dim Fd As Control
        Dim NotFound As Boolean

        Fd = FromCtl
        NotFound = False

        ' Climbs the Parent chain and hides only the first docking tab page found; if the chain
        ' ends at Nothing without one, nothing changes.
        Do While Not NotFound And Fd IsNot Nothing
            If TypeOf (Fd) Is C1.Win.C1Command.C1DockingTabPage Then
                NotFound = True
                CType(Fd, C1.Win.C1Command.C1DockingTabPage).TabVisible = False
                Exit Do
            End If
            Fd = Fd.Parent
        Loop
    End Sub
    Public Sub HideSiteSelectionIfRequired(ByVal FromObject As Object)
        Dim obj As Object
        If FromObject Is Nothing Then FromObject = Me
        ' Matching is by type name, and recursion stops here, so children of that control are not
        ' visited.
        If FromObject.GetType().Name = "FlexGroupControl" Then
            ReleaseObject(FromObject)
            Exit Sub
        End If
        ' ControlCollections is late-bound, so any exception, including an object lacking that
        ' member, silently ends the walk for this branch.
        Try
            For obj = 0 To FromObject.ControlCollections.Count - 1
                HideSiteSelectionIfRequired(FromObject.ControlCollections(obj))
            Next
        Catch
        End Try
    End Sub

    Public Sub SetC1TabVisStyle(ByVal FromItem As Object, ByVal ToVsStyle As C1.Win.C1Command.VisualStyle)
        Dim obj As Object
        ' Recursion stops at the first docking tab on each branch, so docking tabs nested inside
        ' it are not reached.
        If TypeOf (FromItem) Is C1.Win.C1Command.C1DockingTab Then
            CType(FromItem, C1.Win.C1Command.C1DockingTab).VisualStyle = ToVsStyle
        ElseIf FromItem IsNot Nothing Then
            For Each obj In FromItem.Controls
                SetC1TabVisStyle(obj, ToVsStyle)
            Next
        End If
    End Sub

    Public Sub SetC1TabPageControlsToTransparent(ByVal FromItem As Object)
        Dim Obj As Object
        If TypeOf (FromItem) Is C1.Win.C1Command.C1DockingTabPage Then
            ' Only direct children of the page are made transparent; a control that rejects it is
            ' logged and the rest are still processed.
            For Each Obj In FromItem.Controls
                Try
                    Obj.Backcolor = System.Drawing.Color.Transparent
                Catch ex As Exception
                    LogError(ex)
                End Try
            Next
            Exit Sub
        End If
        If FromItem Is Nothing Then Exit Sub

        For Each Obj In FromItem.Controls
            SetC1TabPageControlsToTransparent(Obj)
        Next
    End Sub
#End Region

#Region " Properties "
    Public Property AllowCustomisation() As String
        Get
            Return ReportTitle2
        End Get
        Set(ByVal value As String)
            ReportTitle2 = value
        End Set
    End Property
    Public Property DoNotDatabind() As Boolean
        Get
            Return IsFormattingApplied
        End Get
        Set(ByVal value As Boolean)
            ' Turning this on clears the filter row, but turning it off leaves FilterRow as it
            ' was.
            If Value Then Me._ReportGroup.FilterRow = False
            IsFormattingApplied = Value
        End Set
    End Property
    Public Property ShowTotalsAtTop() As Boolean
        Get
            Return Me.GridActions.ShowTotalsAtTop
        End Get
        Set(ByVal value As Boolean)
            Me.GridActions.ShowTotalsAtTop = Value
            If Value Then
                Me.rdTotalsTop.Checked = True
            Else
                Me.rdTotalsBottom.Checked = True
            End If
        End Set
    End Property
    Public Property IsCustom() As Boolean
        Get
            Return IsDirty
        End Get
        Set(ByVal value As Boolean)
            ' The custom ID is derived only on a false-to-true change, e.g. ReportID "42" gives
            ' "Cr42"; setting true again keeps the existing ID.
            If Not IsDirty And value Then

                Me.CustomReportID = "Cr" & Me.ReportID
            End If
            IsDirty = value
        End Set
    End Property
#End Region

End Class
End Namespace
