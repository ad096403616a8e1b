#Region "Comments"
'#1   07-Nov-2018
' New form to read Faceplate timeclock data
' connect to either the cloud server, or the API server
#End Region

Imports ObsaTo.clsClockTimes
Imports System


Namespace ElraVia
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSelmedorFaceCheck
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally ensures the base form still releases its own resources even if disposing
        ' the component container throws.
        Try
            ' The container is released only on an explicit Dispose call (disposing is True), not
            ' during finalization, and is skipped when no container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring controls WithEvents lets methods bind to their events with Handles clauses.
    ''' </summary>
    Friend WithEvents btnreadclockfiles As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents cmbStaff As System.Windows.Forms.ComboBox
    Friend WithEvents btmakedates As System.Windows.Forms.Button
    Friend WithEvents dt1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dt2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnLoadScannerJSON As System.Windows.Forms.Button
    Friend WithEvents txtLocId As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdBrowseClockFiles As System.Windows.Forms.Button
    Friend WithEvents txtFileLoc As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lstDates As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtLastScanner As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkFilter As System.Windows.Forms.CheckBox
    Friend WithEvents gpCloud As uctGroupOption
    Friend WithEvents gpAPI As uctGroupOption
    Friend WithEvents dtpDateChooseAPI As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label

    Private pdtDate1 As Date ' A date from the FROM picker
    Private pdtDate2 As Date ' A date from the TO picker
    ''' <summary>
    ''' Two independent clClockTimes references are kept, so each field can hold its own instance.
    ''' </summary>
    Private mclsCloud As clClockTimes
    Private mclsApi As clClockTimes
    ''' <summary>
    ''' mMasterDates stays Nothing until it is assigned, so any read before that must allow for
    ''' Nothing.
    ''' </summary>
    Private mMasterDates As List(Of Date)
    ''' <summary>
    ''' PretendScanners and mScanners are Public, so outside code can read or replace them. The
    ''' SortedList keeps its String keys in sorted order, each mapped to a list of dates.
    ''' </summary>
    Public PretendScanners As SortedList(Of String, List(Of Date))
    Public mScanners As clsExternalFacialRecognition.Scanners
    ''' <summary>
    ''' mType is an Integer and defaults to 0 until it is set.
    ''' </summary>
    Private mType As Integer
End Class
End Namespace
