' Shows an audit trail as a tree. It has one root node with the caller's caption, and under it one
' child per audit entry that gives the local user and the entry's time in local time, newest
' first. The constructor that takes an audit fills the tree at once. The parameterless one leaves
' it empty until LoadAuditLog is called.
Namespace WelroDex
Public Class frmAuditLog
    Public Sub New(ByVal Audit As clAudit, ByVal CaptionText As String)
        InitializeComponent()
        LoadAuditLog(Audit, CaptionText)

    End Sub
    Public Sub New()

        InitializeComponent()

    End Sub

    Private Sub PopForm(sender As Object, e As EventArgs) Handles Me.Shown
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub

    Public Sub LoadAuditLog(ByVal Audit As clAudit, ByVal CaptionText As String)

        Dim FirstCaption As String
        Dim FirstCaptionText As String
        Dim UTCDateTime As Date
        Dim Node As uctTreeList.Node
        Dim i As Integer

        Me._tlsMain.Parent = Me
        Me._tlsMain.Dock = DockStyle.None
        Me._tlsMain.Size = New Size(508, 440)
        Me._tlsMain.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        Me.Controls.Remove(Me.TabControl1)

        Node = Me._tlsMain.Nodes.Add(CaptionText, New String() {""})

        ' The entries are sorted oldest first, then read from the last index down, so the children
        ' appear newest first; the sort reorders Audit.Entries in place.
        Audit.Entries.Sort(Function(x, y) x.UTCDateTime.CompareTo(y.UTCDateTime))

        i = Audit.Entries.Count - 1
        While (i >= 0)
            FirstCaption = Audit.Entries(i).LocalUser

            UTCDateTime = Audit.Entries(i).UTCDateTime.ToLocalTime()
            ' "F" is the full date and long time pattern of the current culture.
            FirstCaptionText = UTCDateTime.ToString("F")

            Node.Nodes.Add(FirstCaption, New String() {FirstCaptionText})

            i = i - 1

        End While

    End Sub
End Class
End Namespace
