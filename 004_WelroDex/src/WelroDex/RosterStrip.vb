' Part of a designer-generated Windows Forms user control for a roster strip. The part holds
' disposal, the per-role and per-department visibility flags and colours, and the strip's events.
' It also has a set of shared helpers, most of which take Object arguments and cast them with
' DirectCast to Graphics, Font, StringFormat, ToolTip, clPeriod or the strip itself, or pass them
' on to site and string-table helpers. Access-related properties read the signed-in user's rights
' from _comodFiles.Access on every call and keep no copy. The period helpers trim and compare
' clPeriod spans.
Imports C1.Win.C1FlexGrid
Imports WelroDex.modEnums

Namespace WelroDex
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class RosterStrip
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        ' Contained components are released only on the explicit-dispose path, not when the
        ' finalizer runs.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Base disposal runs on both paths and must come after the components are released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

    Friend WithEvents tsmiFromPatientUntilRequired As System.Windows.Forms.ToolStripMenuItem



    Public mBlocks As clBlocks
    ''' <summary>
    ''' Visibility flags per department and per role; arrays stay Nothing until assigned.
    ''' </summary>
    Private mbDeptVisible() As Boolean
    Private mbRoleVisible() As Boolean
    ''' <summary>
    ''' Paired text and fill colours per role and per department, followed by single pairs for
    ''' normal and invalid cells.
    ''' </summary>
    Private mcolRoleText() As Color
    Private mcolRoleFill() As Color
    Private mcolDeptText() As Color
    Private mcolDeptFill() As Color
    Private mcolNormText As Color
    Private mcolNormFill As Color
    Private mcolInvalidText As Color
    Private mcolInvalidFill As Color
    Private mClockMarks() As ClockMark
    Private msActionText As String
    Private msDeptForNewSplits As String

    Private VisibleRolesAndDepartments As List(Of String)

    Private msSoleDepartment As String
    Private msDefaultDepartment As String

    ''' <summary>
    ''' Delegates that read and store the last insert-into minutes value; they are Nothing until
    ''' assigned.
    ''' </summary>
    Private mcbReadLastInsertIntoMinutes As System.Func(Of Integer)
    Private mcbSaveLastInsertIntoMinutes As System.Action(Of Integer)

    Private mbIsAltRow As Boolean

    ''' <summary>
    ''' Events the strip raises for its host; the Refer_ mouse events pass pointer activity outward.
    ''' </summary>
    Public Event SelectionChanged As SelectionChangedEventHandler
    Public Event ActionClicked As ActionClickedEventHandler
    Public Event ManualEntry As ManualEntryEventHandler
    Public Event InsertRow As InsertRowEventHandler
    Public Event CopyAcrossRosterClicked As CopyAcrossRosterClickedEventHandler
    Public Event BackupRosterStrip As BackupRosterStripEventHandler

    Public Event Refer_MouseMove As Refer_MouseMoveEventHandler
    Public Event Refer_MouseUp As Refer_MouseUpEventHandler
    Public Event Refer_MouseDown As Refer_MouseDownEventHandler

    Public ForceSmallFont As Boolean

    Public SplitEndType As enmSplitEnds

    Public mbRosterByEmployeeView As Boolean


    ''' <summary>
    ''' Looks up message text by numeric id in the shared string table.
    ''' </summary>
    Friend Shared Function GetResourceString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function ConcatThreeStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object) As Object
        Return Global.WelroDex.clsSiteFiles.ConcatThreeStrings(first, second, third)
    End Function

    Friend Shared Function ContainsText(ByVal text As Object, ByVal search As Object) As Boolean
        Return Global.WelroDex.clsSiteFiles.ContainsText(text, search)
    End Function

    Friend Shared Function GetControlHeight(ByVal control As Object) As Integer
        Return Global.App.RosterHelpers.GetControlHeight(control)
    End Function

    Friend Shared Function GetLoggedInUserIndex(ByVal access As Object) As Integer
        Return Global.CompilerShims.RosterHelpers.GetLoggedInUserIndex(access)
    End Function

    ''' <summary>
    ''' DirectCast throws InvalidCastException if target is not a clBlocks.Boundary. A Nothing
    ''' target fails on the Width access.
    ''' </summary>
    Friend Shared Function GetBoundaryWidth(ByVal target As Object) As Integer
        Return DirectCast(target, clBlocks.Boundary).Width
    End Function

    Friend Shared Function GetFontFamily(ByVal target As Object) As Object
        Return DirectCast(target, Font).FontFamily
    End Function

    ''' <summary>
    ''' Counts a List(Of SplitInfo) passed as Object; any other list type fails the cast.
    ''' </summary>
    Friend Shared Function GetSplitInfoCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of SplitInfo)).Count
    End Function

    Friend Shared Function GetTipMain(ByVal target As Object) As Object
        Return DirectCast(target, RosterStrip).tipMain
    End Function

    Friend Shared Sub SetStringAlignment(ByVal target As Object, ByVal value As StringAlignment)
        DirectCast(target, StringFormat).Alignment = value
    End Sub

    Friend Shared Function ConcatTwoStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    ''' <summary>
    ''' Pens.Black is a shared system pen, so callers must not dispose it.
    ''' </summary>
    Friend Shared Function GetBlackPen() As Pen
        Return Pens.Black
    End Function

    Friend Shared Function GetControlColor() As Color
        Return SystemColors.Control
    End Function

    Friend Shared Function GetInactiveCaptionColor() As Color
        Return SystemColors.InactiveCaption
    End Function

    Friend Shared Function GetInactiveCaptionTextColor() As Color
        Return SystemColors.InactiveCaptionText
    End Function

    ''' <summary>
    ''' Relies on the implicit widening conversion from Rectangle to RectangleF.
    ''' </summary>
    Friend Shared Function ToRectangleF(ByVal rect As Rectangle) As RectangleF
        Return rect
    End Function

    ' The signed-in user's department access, read by the department menu.
    Private Shared ReadOnly Property RestrictDepartments As Boolean
        Get
            Return _comodFiles.Access.RestrictDepartments
        End Get
    End Property

    ''' <summary>
    ''' Each Get reads _comodFiles.Access again, so a change of signed-in user is seen on the next
    ''' read.
    ''' </summary>
    Private Shared ReadOnly Property IsSystemEngineer As Boolean
        Get
            Return _comodFiles.Access.IsSystemEngineer
        End Get
    End Property

    Private Shared ReadOnly Property Users As List(Of clAccess.User)
        Get
            Return _comodFiles.Access.Users
        End Get
    End Property

    Private Shared ReadOnly Property LoggedInUserIndex As Integer
        Get
            Return _comodFiles.Access.LoggedInUserIndex
        End Get
    End Property

    ''' <summary>
    ''' A copy of a neighbouring day's split, cut to at most MaxMinutes long (a split running
    ''' past the day boundary keeps only its first MaxMinutes).
    ''' </summary>
    Private Shared Function MinSpanSize(ByVal span As clPeriod, ByVal maxMinutes As Integer) As clPeriod
        ' The EndTime change is made on the new instance built from span, not on span itself.
        Dim copy As New clPeriod(span)
        ' With maxMinutes 480, a span of 600 minutes starting at 22:00 ends at 22:00 plus 480
        ' minutes. A span of 300 minutes is returned untouched.
        If copy.Minutes > maxMinutes Then copy.EndTime = copy.StartTime + maxMinutes
        Return copy
    End Function

    ''' <summary>
    ''' Returns the overlap amount from OverlapMinutes as an Integer, not a Boolean.
    ''' </summary>
    Private Shared Function CheckIfPeriodsOverlap(ByVal first As clPeriod, ByVal second As clPeriod) As Integer
        Return first.OverlapMinutes(second)
    End Function

    Private Shared Function OverlapPeriods(ByVal first As clPeriod, ByVal second As clPeriod, ByVal includeBounds As Boolean) As Boolean
        ' Any positive overlap counts, whatever includeBounds is.
        If first.OverlapMinutes(second) > 0 Then Return True
        ' With includeBounds, periods that only touch still match, for example 08:00–12:00 and
        ' 12:00–16:00, when Contains with True accepts the shared time. Without it they do not
        ' match.
        Return includeBounds AndAlso (first.Contains(second.StartTime, True) OrElse second.Contains(first.StartTime, True))
    End Function

    ''' <summary>Department items of the right-click menu, and its separator, are named from this.</summary>
    Private Const sseparator As String = "d"

    ' The pieces of the message raised for a split index past the strip's splits.
    Private Const lmGetSplit As String = "GetSplit("
    ''' <summary>
    ''' The messages are built from these prefixes together with lmInvalidIndex and lmClosBra, with
    ''' the index and the split count placed between them.
    ''' </summary>
    Private Const lmGetRoleType As String = "GetRoleType("
    Private Const lmEndShiftType As String = "GetEndShiftType("
    Private Const lmDepartment As String = "GetDepartment("
    Private Const lmInvalidIndex As String = "): invalid index, the strip has "
    Private Const lmClosBra As String = " splits"

    ''' <summary>
    ''' Uses the = and &gt; operators defined on clTime.
    ''' </summary>
    Friend Shared Function IsTimeEqual(ByVal time As clTime, ByVal other As clTime) As Boolean
        Return time = other
    End Function

    Friend Shared Function IsTimeAfter(ByVal time As clTime, ByVal other As clTime) As Boolean
        Return time > other
    End Function

    ''' <summary>
    ''' ControlPaint.LightLight returns a much paler tint of the colour.
    ''' </summary>
    Friend Shared Function GetLightLightColor(ByVal colour As Color) As Color
        Return ControlPaint.LightLight(colour)
    End Function

    Friend Shared Sub DrawRectangleOutline(ByVal canvas As Object, ByVal pen As Pen, ByVal rect As Rectangle)
        DirectCast(canvas, Graphics).DrawRectangle(pen, rect)
    End Sub

    Friend Shared Function PeriodToString(ByVal span As Object, ByVal shortTimes As Boolean) As Object
        Return DirectCast(span, clPeriod).ToString(shortTimes)
    End Function

    Friend Shared Sub SetControlToolTip(ByVal tip As Object, ByVal control As Control, ByVal text As String)
        DirectCast(tip, ToolTip).SetToolTip(control, text)
    End Sub

    ''' <summary>
    ''' The clone is a separate Font, which the caller owns and disposes.
    ''' </summary>
    Friend Shared Function CloneFont(ByVal font As Font) As Object
        Return font.Clone()
    End Function

    ''' <summary>The size the text takes in the font, wrapped to the layout area.</summary>
    Friend Shared Function MeasureTextSize(ByVal canvas As Object, ByVal text As Object, ByVal textFont As Object, ByVal layoutArea As SizeF) As SizeF
        ' Passing layoutArea makes MeasureString wrap within that width, so the height grows with
        ' the number of wrapped lines.
        Return DirectCast(canvas, Graphics).MeasureString(CStr(text), DirectCast(textFont, Font), layoutArea)
    End Function

    Friend Shared Sub DrawTextInRectangle(ByVal canvas As Object, ByVal text As String, ByVal font As Font, ByVal brush As Brush, ByVal layout As RectangleF, ByVal format As StringFormat)
        ' The StringFormat controls the alignment and wrapping of the text inside the layout
        ' rectangle.
        DirectCast(canvas, Graphics).DrawString(text, font, brush, layout, format)
    End Sub
End Class

End Namespace
