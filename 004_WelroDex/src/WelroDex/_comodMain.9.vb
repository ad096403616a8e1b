' Compares the public holidays for a date with those on a timesheet, rewrites the server address
' setting in an app config XML file, turns MYOB exception messages into user guidance, and works
' out pay levels from qualification rules. SaveConfiguration depends on ChangeAppConfigXML editing
' the loaded document in place, so the edited copy can be compared with an untouched one. Both pay
' level functions look up a qualification in the shared _comodFiles.PayLevelAutoAdjust. They then
' walk its entries from last to first and take the first one whose month offset from the
' qualification date has passed.
Imports System.IO
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.Reflection
Imports System.Security.Cryptography
Imports SolriNia.BridaTo
Imports ObsaTo.Core
Imports ObsaTo.Core.Timesheet
Imports ObsaTo.BridaTo
Imports System.Data.SqlClient
Imports System.Data
Imports System.Threading
Imports ObsaTo

Namespace WelroDex

Partial Public Module _comodMain

#Region "Saving AppConfig"

    ''' <summary>
    ''' Compares the two lists as sets keyed on StartDate and EndDate, checked in both directions,
    ''' so duplicates are not counted: two identical timesheet parts against one matching date part
    ''' still return True.
    ''' </summary>
    Public Function CheckIfPubHolsMatchTimesheet(ByVal DateToCheck As Date, ByVal TSPubHols As List(Of ObsaTo.Core.Timesheet.PHPart)) As Boolean
        Dim DateHols = GetPHPartsForDay(DateToCheck, _comodFiles.PubHols, _comodFiles.LocHols, True, Nothing)

        If DateHols.Count = 0 And TSPubHols.Count = 0 Then Return True
        If DateHols.Count = 0 And TSPubHols.Count <> 0 Then Return False
        If DateHols.Count <> 0 And TSPubHols.Count = 0 Then Return False

        ' Every holiday part for the date needs a matching timesheet part.
        For Each DateHol In DateHols
            Dim Match As Boolean = False
            For Each TSPubHol In TSPubHols
                If DateHol.StartDate = TSPubHol.StartDate AndAlso DateHol.EndDate = TSPubHol.EndDate Then Match = True
            Next
            If Not Match Then Return False
        Next

        ' The reverse pass catches timesheet parts that have no holiday part on the date.
        For Each TSPubHol In TSPubHols
            Dim Match As Boolean = False
            For Each DateHol In DateHols
                If DateHol.StartDate = TSPubHol.StartDate AndAlso DateHol.EndDate = TSPubHol.EndDate Then Match = True
            Next
            If Not Match Then Return False
        Next

        Return True

    End Function

    ''' <summary>
    ''' Loads the file twice and edits only one copy. Returns False without writing when the edit
    ''' leaves the XML unchanged, and True after saving.
    ''' </summary>
    Public Function SaveConfiguration(appConfigFileName As String) As Boolean
        Dim _configuration = System.Configuration.ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.None)

        Dim newContent As New System.Xml.XmlDocument
        Dim oldContent As New System.Xml.XmlDocument

        newContent.Load(appConfigFileName)
        oldContent.Load(appConfigFileName)

        ChangeAppConfigXML(newContent)

        If oldContent.InnerXml = newContent.InnerXml Then Return False

        newContent.Save(appConfigFileName)

        ' The exe configuration is saved, and then the section named by LookupString(256646) is
        ' refreshed so ConfigurationManager reads it again from disk.
        _configuration.Save(System.Configuration.ConfigurationSaveMode.Full)
        System.Configuration.ConfigurationManager.RefreshSection(LookupString(256646))

        Return True

    End Function

    ''' <summary>
    ''' Recurses into every node that has children before scanning its own level, so userSettings
    ''' nodes at any depth are reached. Takes Object so that both an XmlDocument and an XmlNode can
    ''' be passed.
    ''' </summary>
    Public Sub ChangeAppConfigXML(ByRef XmlDoc As Object)

        For Each node As System.Xml.XmlNode In XmlDoc 'Recursive call
            If node.HasChildNodes Then
                ChangeAppConfigXML(node)
            End If
        Next

        For Each node As System.Xml.XmlNode In XmlDoc
            If node.Name <> "userSettings" Then Continue For
            For Each setting In node.ChildNodes
                ' Name is read through reflection because setting is late bound. It compares
                ' against the node's Name property, not against any attribute.
                If setting.GetType.GetProperty("Name").GetValue(setting, Nothing) <> "Ralderex_Server_Name" Then Continue For
                For Each att As System.Xml.XmlAttribute In DirectCast(setting, System.Xml.XmlElement).Attributes
                    If att.Name <> "value" Then Continue For
                    att.Value = Replace(My.Settings.Ralderex_Server_Name, "http://", "") + "/ks_db_web.asmx"
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Matches exact message text first, so "The employee with ID 20" only matches that whole
    ''' string. Other messages are checked case-insensitively for a timeout or "ID IS REQUIRED.",
    ''' and the raw message is returned for anything else.
    ''' </summary>
    Public Function ProcessMYOBError(ByVal ex As Exception) As String
        Dim ReturnText As String
        Dim ErrMsg As String = ex.Message
        Select Case ErrMsg
            Case ""
                ReturnText = "No response received from the MYOB Server, check you internet connection and the server address setting were provided with"
            Case "ControlParams.AccountNumber is required.", "ControlParams.Code is required.", "ControlParams.Name is required.", "ControlParams is required."
                ReturnText = "Company File has to be chosen, then you have to enter an Employee ID - MYOB Doesn't like extended characters, so it may be better to use just numeric values."
            Case "The employee with ID 20" 'the ID on an STP upload was the Bridato Employee ID, rather than the MYOB employee number
                ReturnText = "You have possibly used the wrong column for importing the Employee ID into MYOB and the Bridato Employee ID number has been substituted."

            Case Else
                If ex.Message.ToUpper.Contains("TIMEOUT") Then
                    ' Joining the current thread with a timeout just blocks it for 500 ms before
                    ' the retry message is returned.
                    Thread.CurrentThread.Join(500)
                    ReturnText = "Timeout Error. Please Try Again."
                ElseIf ex.Message.ToUpper = "ID IS REQUIRED." Then
                    ReturnText = "Adding an STP Activity to MYOB require that you specify an Employee ID - Make sure you have entered a valid Employee ID either on the initial presentation of Employees or in the Configuration by setting the Employee ID column."
                Else
                    ReturnText = "An Unknown error has occured, the error is: " + ex.Message
                End If

        End Select

        Return ReturnText
    End Function
#End Region

#Region "Misc DateTime"

    ''' <summary>
    ''' When doing future payrates, PayLevel shows the current pay level.  When calculating from a timesheet, 
    ''' we need the paylevel that was applicable at the time the shift was worked.
    ''' </summary>
    ''' <param name="staffItem">Employee to check</param>
    ''' <param name="DteOn">The Date to see the Employee's PayLevel</param>
    ''' <returns>Pay Level</returns>
    ''' <remarks></remarks>
    Public Function GetQualificationPayLevel(ByVal staffItem As clStaff.Entry, ByVal DteOn As Date) As String


        Dim QualVal As String
        Dim QualDte As Date
        ' An index of -1 means the qualification has no auto-adjust rule, so the staff member's
        ' stored PayLevel is used.
        Dim Indx As Integer = _comodFiles.PayLevelAutoAdjust.IndexOf(staffItem.Qualification)

        QualDte = staffItem.QualificationDate.Date

        If Indx = -1 Then
            QualVal = staffItem.PayLevel
        Else
            ' Assumes entries are ordered by ascending MonthToChange. The test is strict, so with
            ' a 1 Jan qualification date and a 12-month entry, the later level applies from 2 Jan
            ' of the next year, not on 1 Jan.
            For k As Integer = _comodFiles.PayLevelAutoAdjust(Indx).Entries.Count - 1 To 0 Step -1
                If DteOn > QualDte.AddMonths(_comodFiles.PayLevelAutoAdjust(Indx).Entries(k).MonthToChange) Then
                    QualVal = _comodFiles.PayLevelAutoAdjust(Indx).Entries(k).SetTo
                    Return QualVal
                End If
            Next
            ' When no offset has passed, the first entry applies, so a matched qualification needs
            ' at least one entry.
            QualVal = _comodFiles.PayLevelAutoAdjust(Indx).Entries(0).SetTo
        End If

        Return QualVal

    End Function

    ''' <summary>
    ''' This function takes in a Qualification, Qualification Date and PayLevel then returns a new Pay Level, 
    ''' based on what the current rules are regarding changing pay levels.  
    ''' 
    ''' </summary>
    ''' <param name="Qualification">The employee's Qualification</param>
    ''' <param name="QualificationDate">The Date the current Qualification comes into effect</param>
    ''' <param name="PayLevel">The PayLevel to be checked.</param>
    ''' <returns>PayLevel</returns>
    ''' <remarks></remarks>
    Public Function GetPayLevel(ByVal Qualification As String, ByVal QualificationDate As ObsaTo.Core.OptionalDate, ByVal PayLevel As String) As String

        Dim QualIndex As Integer
        ' Creates an empty rule set when none is loaded, so IndexOf returns -1 and the given
        ' PayLevel comes back.
        If _comodFiles.PayLevelAutoAdjust Is Nothing Then
            _comodFiles.PayLevelAutoAdjust = New clQualifications
        End If
        QualIndex = _comodFiles.PayLevelAutoAdjust.IndexOf(Qualification)

        If QualIndex <> -1 Then

            Dim myVal As String
            Dim TodaysDate As Date
            Dim rowindex As Integer
            Dim QualDate As Date

            ' With no qualification date there is nothing to count months from, so the
            ' qualification's own default PayLevel is returned.
            If QualificationDate.Set Then
                TodaysDate = Date.Today.Date
                QualDate = QualificationDate.Value.Date
                ' A qualification not yet in effect keeps the supplied PayLevel unless it is
                ' empty. In that case, with non-negative offsets, no entry passes and the default
                ' is returned.
                If TodaysDate < QualificationDate.Value.Date AndAlso PayLevel <> "" Then Return PayLevel
                rowindex = _comodFiles.PayLevelAutoAdjust(QualIndex).Entries.Count - 1
            Else
                Return _comodFiles.PayLevelAutoAdjust(QualIndex).PayLevel
            End If

            'Loop through the pay level adjust rows in reverse order, and if the PayLevel date is earlier than qualification date you've got the current payLevel
            While rowindex >= 0
                ' Uses >= against today, unlike the strict > in GetQualificationPayLevel, so here
                ' the later entry already applies on the exact anniversary.
                If TodaysDate >= QualDate.AddMonths(_comodFiles.PayLevelAutoAdjust(QualIndex).Entries(rowindex).MonthToChange) Then
                    myVal = _comodFiles.PayLevelAutoAdjust(QualIndex).Entries(rowindex).SetTo
                    Return myVal
                Else
                    rowindex -= 1
                End If

            End While

            ' No entry's offset has been reached, so the qualification's default PayLevel is used.
            Return _comodFiles.PayLevelAutoAdjust(QualIndex).PayLevel

        Else
            Return PayLevel
        End If

    End Function


#End Region

#Region "Timesheet"


#End Region

End Module
End Namespace
