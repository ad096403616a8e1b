' Lays out a report form that extends frmRGBaseReport with a preferences tab in the inherited tab
' control. The tab holds a filter panel with site and collective-agreement text boxes and two
' check boxes, above a staff grid anchored to grow with the form. Dispose frees the component
' container before the base form. Three shared helpers hand their work elsewhere: resource strings
' by id, permission checks and SQL escaping.
Imports System.Data.SqlClient
Imports C1.Win.C1FlexGrid

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRGBOOTReport
    Inherits WelroDex.frmRGBaseReport

    Private _components As System.ComponentModel.IContainer
    Friend WithEvents tpPreferences As C1.Win.C1Command.C1DockingTabPage
    Private WithEvents grdStaff As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents txtPayGroupFilter As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtfilter As System.Windows.Forms.TextBox
    Friend WithEvents chkShowTerminated As System.Windows.Forms.CheckBox
    Friend WithEvents chkToggle As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label


    Public Event GridSelectionChanged As GridSelectionChangedEventHandler
    Private _sites As SortedList(Of String, clGarviDexSettings)
    Private _loginSettings As ObsaTo.Core.LoginSettings
    Private _fallbackLoginSettings As ObsaTo.Core.LoginSettings
    Private _TextCombo As SortedList(Of String, ComboBox)

    Public Event RefreshSiteList As RefreshSiteListEventHandler

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' InitializeComponent does not create _components, so it can be Nothing here; the
            ' Finally block still runs base disposal if this throws.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tpPreferences = New C1.Win.C1Command.C1DockingTabPage
        Me.grdStaff = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.txtPayGroupFilter = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtfilter = New System.Windows.Forms.TextBox
        Me.chkShowTerminated = New System.Windows.Forms.CheckBox
        Me.chkToggle = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1TabControl.SuspendLayout()
        Me.tpPreferences.SuspendLayout()
        CType(Me.grdStaff, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1TabControl
        '
        Me.C1TabControl.Controls.Add(Me.tpPreferences)
        Me.C1TabControl.Size = New System.Drawing.Size(863, 335)
        Me.C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Custom
        Me.C1TabControl.VisualStyleBase = CType(3, C1.Win.C1Command.VisualStyle)
        Me.C1TabControl.Controls.SetChildIndex(Me.ReportTab, 0)
        Me.C1TabControl.Controls.SetChildIndex(Me.tpPreferences, 0)
        '
        'ReportTab
        '
        Me.ReportTab.Size = New System.Drawing.Size(863, 311)
        '
        '_pnltotals
        '
        Me._pnltotals.Size = New System.Drawing.Size(863, 50)
        '
        'tpPreferences
        '
        Me.tpPreferences.Controls.Add(Me.grdStaff)
        Me.tpPreferences.Controls.Add(Me.Panel2)
        Me.tpPreferences.Location = New System.Drawing.Point(0, 24)
        Me.tpPreferences.Name = "tpPreferences"
        Me.tpPreferences.Size = New System.Drawing.Size(863, 311)
        Me.tpPreferences.TabIndex = 2
        Me.tpPreferences.Text = Global.My.Resources.HostedEnglish.PREFERENCES
        '
        'grdStaff
        '
        Me.grdStaff.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdStaff.BorderStyle = CType(3, C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum)
        Me.grdStaff.Location = New System.Drawing.Point(5, 106)
        Me.grdStaff.Name = "grdStaff"
        Me.grdStaff.Rows.DefaultSize = 19
        Me.grdStaff.Size = New System.Drawing.Size(855, 200)
        Me.grdStaff.TabIndex = 9
        Me.grdStaff.VisualStyle = CType(5, C1.Win.C1FlexGrid.VisualStyle)
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.txtPayGroupFilter)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.txtfilter)
        Me.Panel2.Controls.Add(Me.chkShowTerminated)
        Me.Panel2.Controls.Add(Me.chkToggle)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Location = New System.Drawing.Point(5, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(855, 97)
        Me.Panel2.TabIndex = 10
        '
        'txtPayGroupFilter
        '
        Me.txtPayGroupFilter.Location = New System.Drawing.Point(164, 31)
        Me.txtPayGroupFilter.Name = "txtPayGroupFilter"
        Me.txtPayGroupFilter.Size = New System.Drawing.Size(234, 20)
        Me.txtPayGroupFilter.TabIndex = 10
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 34)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(129, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = Global.My.Resources.HostedEnglish.COLLECTIVE_AGREEMENT
        '
        'txtfilter
        '
        Me.txtfilter.Location = New System.Drawing.Point(164, 7)
        Me.txtfilter.Name = "txtfilter"
        Me.txtfilter.Size = New System.Drawing.Size(234, 20)
        Me.txtfilter.TabIndex = 3
        '
        'chkShowTerminated
        '
        Me.chkShowTerminated.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkShowTerminated.AutoSize = True
        Me.chkShowTerminated.Location = New System.Drawing.Point(122, 57)
        Me.chkShowTerminated.Name = "chkShowTerminated"
        Me.chkShowTerminated.Size = New System.Drawing.Size(142, 17)
        Me.chkShowTerminated.TabIndex = 7
        Me.chkShowTerminated.Text = Global.My.Resources.HostedEnglish.SHOW_TERMINATED_STAFF
        Me.chkShowTerminated.UseVisualStyleBackColor = True
        '
        'chkToggle
        '
        Me.chkToggle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkToggle.AutoSize = True
        Me.chkToggle.Checked = True
        Me.chkToggle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkToggle.Location = New System.Drawing.Point(10, 57)
        Me.chkToggle.Name = "chkToggle"
        Me.chkToggle.Size = New System.Drawing.Size(106, 17)
        Me.chkToggle.TabIndex = 1
        Me.chkToggle.Text = Global.My.Resources.HostedEnglish.CHANGE_ALL
        Me.chkToggle.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = Global.My.Resources.HostedEnglish.SITE_COL
        '
        'frmRGBOOTReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(863, 537)
        Me.Name = "frmRGBOOTReport"
        Me.Text = ""
        CType(Me.C1TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1TabControl.ResumeLayout(False)
        Me.tpPreferences.ResumeLayout(False)
        CType(Me.grdStaff, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend Shared Function LoadResString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function IsActionAllowed(ByVal access As Object, ByVal Action As enumUserPerm) As Boolean
        ' Permission rules are not repeated here; the answer comes wholly from
        ' frmRGMultiSiteTimeSheet.
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsActionAllowed(access, Action)
    End Function

    Friend Shared Function EscapeSqlText(ByVal utils As Object, ByVal value As Object) As Object
        ' DirectCast throws if utils is not a Utils instance, and value is converted with CStr
        ' before escaping.
        Return DirectCast(utils, Global.WelroDex.Utils).EscapeSql(CStr(value))
    End Function
End Class
End Namespace
