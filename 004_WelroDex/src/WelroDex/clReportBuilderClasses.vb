' Describes the staff data sources a report builder can draw on for one site, and works out the
' field schema of each. clRepListOfDataSources resolves a site code with MakeNew, then
' GetDataSourceNames creates one clRepBuilderSource per enumWhichDataSource value, and SourceNames
' lists them as a table. For one source, CreateDataObjectSchema adds three columns to
' ObjectSchema, reads the staff object for the site, shows its serialised tables in a modal grid
' window, and then writes one schema row per column with its type. Those types are then corrected
' from the properties and fields that reflection finds on the staff class, gathered in
' ObjectTypeList. ObjectSchema must hold a DataTable before CreateDataObjectSchema is called,
' since it is used without being created.
Imports C1.C1Report
Imports C1.Win.C1Report
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Printing
Imports System.Reflection
Imports C1.Win.C1Command
Imports MemCompressor
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class clReportBuilderClasses
    '--------------------------------------
    '-
    '-     SOURCE CLASSES
    '-
    '--------------------------------------

    <Serializable()> Partial Public Class clRepBuilderSource
        ''' <summary>
        ''' The numeric values also fill the SourceID column of SourceNames, and GetDataSourceNames
        ''' creates one source per member.
        ''' </summary>
        Public Enum enumWhichDataSource
            Staff = 0
            StaffExt = 1
        End Enum
        ''' <summary>
        ''' Tells ReadStaffObject which of the two objects read from a site to return.
        ''' </summary>
        Public Enum eWhichStaffObject
            eStaffFile = 0
            eStaffExt = 1
        End Enum
        Public SourceID As enumWhichDataSource
        ''' <summary>
        ''' The enum member name, e.g. "StaffExt" when SourceID is 1; it is also written as the
        ''' SourceID of every ObjectSchema row.
        ''' </summary>
        Public ReadOnly Property SourceDescription As String
            Get
                Return SourceID.ToString
            End Get
        End Property

        Public ForSiteCode As String
        Private SourceData As DataSet

        ''' <summary>
        ''' The constructor creates these three lists empty.
        ''' </summary>
        Public AllowedFields As clUnSortedList(Of enumWhichDataSource, List(Of String))
        Public HideFields As clUnSortedList(Of enumWhichDataSource, List(Of String))
        Public SystemFields As clUnSortedList(Of enumWhichDataSource, List(Of String))

        Public ObjectTypeList As clUnSortedList(Of String, Type) ' List of objects (fields) and the type of each object

        ''' <summary>
        ''' Set by ShowObjectSchema to the object whose schema is being worked out.
        ''' </summary>
        Private CurrentObject As Object
        Private DataUtils As Utils

        ''' <summary>The data source SourceID of the site ForSiteCode, with empty field lists.</summary>
        Public Sub New(ByVal ForSiteCode As String, ByVal SourceID As enumWhichDataSource)
            Me.ForSiteCode = ForSiteCode
            Me.SourceID = SourceID
            DataUtils = New Utils
            AllowedFields = New clUnSortedList(Of enumWhichDataSource, List(Of String))
            HideFields = New clUnSortedList(Of enumWhichDataSource, List(Of String))
            SystemFields = New clUnSortedList(Of enumWhichDataSource, List(Of String))
            ObjectTypeList = New clUnSortedList(Of String, Type)
        End Sub
        Public Function TempSerialiseObj(sourceObject As Object) As DataSet
            Return DataUtils.MakeDTFromObject(sourceObject)
        End Function

        Public ObjectSchema As DataTable
        ''' <summary>
        ''' Finds a site by name for ReadStaffObject, which only checks whether the result is
        ''' Nothing.
        ''' </summary>
        Private Function FindSite(SiteCode As String) As clGarviDexSettings.clSite
            ' Access is searched only when GarviDex has no sites at all; a non-empty GarviDex list
            ' with no match returns Nothing without trying Access.
            If _comodFiles.GarviDex.Sites.Count > 0 Then
                For x As Integer = 0 To _comodFiles.GarviDex.Sites.Count - 1
                    Dim aSite As clGarviDexSettings.clSite = _comodFiles.GarviDex.Sites(x)
                    If SiteCode = aSite.SiteName Then
                        Return aSite
                    End If
                Next
            Else
                ' Sites come from the Access list only when GarviDex has none, so SiteName and
                ' FullSiteName both get the Access site name.
                Dim RetVal As New clGarviDexSettings.clSite
                For x As Integer = 0 To _comodFiles.Access.Sites.Count - 1
                    If SiteCode = _comodFiles.Access.Sites(x).Name Then
                        RetVal.SiteName = SiteCode
                        RetVal.FullSiteName = _comodFiles.Access.Sites(x).Name
                        Return RetVal
                    End If
                Next
            End If
            ' Reached when no site in the searched list has the given name.
            Return Nothing
        End Function
        Private Function ReadStaffObject(WhichObject As eWhichStaffObject) As Object
            Dim TStr2 As String = Me.ForSiteCode
            Dim asm As clStaffExt = Nothing
            Dim sl As StaffList = Nothing, ShftList As StaffList = Nothing
            Dim x As clStaff = Nothing
            ' A site code that FindSite cannot match stops the read with an exception before any
            ' staff data is requested.
            If FindSite(TStr2) Is Nothing Then
                Throw New Exception("SiteCode not found in database " & TStr2)
            Else
                ' x and asm start as Nothing, so whatever the call leaves in them is what gets
                ' returned below.
                If _comodSerialise.ReadStaffAcrossSites(Nothing, TStr2, _
                                                        x, sl, ShftList, False, True, asm) = False Then
                    Throw New Exception("Problem reading staff from site code " & TStr2)
                Else
                    If WhichObject = eWhichStaffObject.eStaffFile Then
                        Return x
                    Else
                        Return asm
                    End If
                End If
            End If
        End Function
        ''' <summary>
        ''' Appends rows to ObjectSchema, which needs the SourceID, Name and ValueType columns made
        ''' by CreateDataObjectSchema; always returns True, even when the type update below fails.
        ''' </summary>
        Public Function LoadObjectSchema(FromDatatable As DataTable, WhichObject As Object, WhichFile As String) As Boolean

            Dim NewRW As DataRow
            Dim dtToUserStaff As DataTable

            Dim nC As DataRow
            Dim i As Long

            dtToUserStaff = ObjectSchema
            ' A "Key" row typed String always comes first, ahead of the column rows.
            NewRW = dtToUserStaff.NewRow
            NewRW("SourceID") = WhichFile
            NewRW("Name") = "Key"
            NewRW("ValueType") = GetType(String).ToString
            dtToUserStaff.Rows.Add(NewRW)
            ' Each column first gets the type the serialised DataTable gave it.
            For Each dc As DataColumn In FromDatatable.Columns
                nC = dtToUserStaff.NewRow
                nC("SourceID") = WhichFile
                nC("Name") = dc.ColumnName
                nC("ValueType") = dc.DataType.ToString
                dtToUserStaff.Rows.Add(nC)
            Next
            ' Only drops the local reference; the added rows stay in ObjectSchema.
            dtToUserStaff = Nothing

            ' GetPP picks the class from SourceID, not from WhichObject, and adds its name/type
            ' pairs to ObjectTypeList.
            GetPP(WhichObject)
            Try
                Dim FldName As String, TypeOfValue As Type
                ' For each reflected name, only the first ObjectSchema row with that name is
                ' retyped. Example: a column A typed System.String in the table and a field A
                ' typed System.Int32 on the class leave that row with System.Int32. The whole
                ' table is scanned, so rows from earlier calls and the "Key" row can match too.
                For i = 0 To ObjectTypeList.Count - 1
                    FldName = ObjectTypeList.Keys(i)
                    TypeOfValue = ObjectTypeList.Values(i)
                    For fi As Integer = 0 To ObjectSchema.Rows.Count - 1
                        If ObjectSchema.Rows(fi).Item("Name") = FldName Then
                            ObjectSchema.Rows(fi).Item("ValueType") = TypeOfValue.ToString
                            Exit For
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try
            Return True
        End Function
        ''' <summary>
        ''' Returns True only for a clStaff; the clStaffExt branch loads the schema but still
        ''' returns False, and any other object is ignored and gives False.
        ''' </summary>
        Private Function ShowObjectSchema(SourceObject As Object, Description As String) As Boolean
            CurrentObject = SourceObject
            If TypeOf SourceObject Is clStaff Then
                ' Utils.MakeDTFromObject turns the object into a DataSet whose tables are shown
                ' one per tab.
                SourceData = TempSerialiseObj(SourceObject)
                Dim DSSH As New Form
                Dim TC As New TabControl
                DSSH.Controls.Add(TC)
                TC.Dock = DockStyle.Fill
                For x As Integer = 0 To SourceData.Tables.Count - 1
                    Dim FG As New C1.Win.C1FlexGrid.C1FlexGrid
                    FG.DataSource = SourceData.Tables(x)
                    Dim tbP As New TabPage
                    tbP.Text = SourceData.Tables(x).TableName
                    tbP.Controls.Add(FG)
                    FG.Dock = DockStyle.Fill
                    TC.TabPages.Add(tbP)

                Next
                ' ShowDialog blocks until the user closes the window, so the schema is loaded only
                ' afterwards.
                DSSH.ShowDialog()
                DSSH.Dispose()
                '
                '           LOAD OBJECT SCHEMA
                '
                LoadObjectSchema(SourceData.Tables("Staff"), SourceObject, Description)
                Return True
            ElseIf TypeOf SourceObject Is clStaffExt Then
                SourceData = TempSerialiseObj(SourceObject)
                '********************************************************
                '
                '        OBJECT SCHEMA
                '
                '********************************************************
                Dim ObSch As New Form
                Dim TC2 As New TabControl
                ObSch.Controls.Add(TC2)
                TC2.Dock = DockStyle.Fill
                For x As Integer = 0 To SourceData.Tables.Count - 1
                    Dim FG As New C1.Win.C1FlexGrid.C1FlexGrid
                    FG.DataSource = SourceData.Tables(x)
                    Dim tbP As New TabPage
                    tbP.Text = SourceData.Tables(x).TableName
                    tbP.Controls.Add(FG)
                    FG.Dock = DockStyle.Fill
                    TC2.TabPages.Add(tbP)

                Next
                ObSch.ShowDialog()
                ObSch.Dispose()
                ' Takes the third table by position, so the DataSet must have at least three
                ' tables or an exception is thrown.
                LoadObjectSchema(SourceData.Tables(2), SourceObject, Description)
            End If
            ' Only the clStaffExt path and unknown types reach this; the clStaff path returns with
            ' SourceData still set.
            SourceData = Nothing
            Return False
        End Function

        ''' <summary>
        ''' Adding the three columns a second time to the same table raises a
        ''' DuplicateNameException, so this runs once per ObjectSchema.
        ''' </summary>
        Public Sub CreateDataObjectSchema()

            Dim sm As clStaff
            Dim se As clStaffExt

            With ObjectSchema
                .Columns.Add("SourceID")
                .Columns.Add("Name")
                .Columns.Add("ValueType")
            End With

            Select Case SourceID
                Case enumWhichDataSource.Staff
                    ' ReadStaffObject returns Object; the assignment relies on a late-bound
                    ' conversion to clStaff.
                    sm = ReadStaffObject(eWhichStaffObject.eStaffFile)
                    ShowObjectSchema(sm, SourceDescription)

                Case enumWhichDataSource.StaffExt
                    se = ReadStaffObject(eWhichStaffObject.eStaffExt)
                    ShowObjectSchema(se, SourceDescription)

                Case Else
                    ' Reached only if SourceID holds a number outside the two defined members.
                    Throw New Exception("Source ID " & SourceID.ToString & " not yet defined")
            End Select

        End Sub

        '---------------------------------
        '
        '        GET THE PROPERTIES AND TYPES OF OBJECTS 
        '         AND PUT THEM INTO A LIST OF VALUE TYPE PAIRS
        '         CALLED ObjectTypeList
        '-----------------------------------

        Public Function GetPP(thisobject As Object) As Boolean
            ' Returns False only when SourceID is not Staff or StaffExt; otherwise True, even if
            ' reflection or adding to the list failed.
            Dim RetVal As Boolean
            Dim tp As Type
            Select Case SourceID
                Case enumWhichDataSource.Staff
                    tp = GetType(clStaff)
                Case enumWhichDataSource.StaffExt
                    tp = GetType(clStaffExt)
                Case Else
                    tp = Nothing
            End Select
            If tp Is Nothing Then
                RetVal = False
            Else
                Try
                    ' Public properties are added first, then public fields, each as a name/type
                    ' pair.
                    Dim pInfos() As PropertyInfo = tp.GetProperties
                    For Each aProperty As PropertyInfo In pInfos
                        ObjectTypeList.Add(aProperty.Name, aProperty.PropertyType)
                    Next

                    Dim fi() As FieldInfo = tp.GetFields
                    For Each theField As FieldInfo In fi
                        ObjectTypeList.Add(theField.Name, theField.FieldType)
                    Next
                Catch ex As Exception

                End Try

                ' Adds the same names and types to ObjectTypeList a second time; how
                ' clUnSortedList handles a repeated key decides the result, and any exception is
                ' swallowed.
                Try
                    Dim pInfos() As PropertyInfo = tp.GetProperties
                    For Each aProperty As PropertyInfo In pInfos
                        ObjectTypeList.Add(aProperty.Name, aProperty.PropertyType)
                    Next

                    Dim fi() As FieldInfo = tp.GetFields
                    For Each theField As FieldInfo In fi
                        ObjectTypeList.Add(theField.Name, theField.FieldType)
                    Next
                Catch ex As Exception

                End Try
                RetVal = True
            End If
            Return RetVal
        End Function

    End Class
'----------------------------------------------------------------
'               SECTION 51
'
'               MULTI SOURCE ITEM
'----------------------------------------------------------------
    <Serializable()> Public Class clRepListOfDataSources
        Inherits clUnSortedList(Of clRepBuilderSource.enumWhichDataSource, clRepBuilderSource)
        ''' <summary>
        ''' Handed to every source that GetDataSourceNames creates; stays empty until MakeNew sets
        ''' it.
        ''' </summary>
        Dim SourceSiteCode As String = ""
        ''' <summary>
        ''' Filled on first read of SourceNames.
        ''' </summary>
        Private SourceNamesTable As DataTable = New DataTable

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Chooses the site code used by later calls to GetDataSourceNames.
        ''' </summary>
        Public Sub MakeNew(ByVal AnySiteCode As String)
            Dim TStr As String = AnySiteCode

            If _comodFiles.GarviDex.Sites.Count > 0 Then
                For x As Integer = 0 To _comodFiles.GarviDex.Sites.Count - 1
                    Dim aSite As clGarviDexSettings.clSite = _comodFiles.GarviDex.Sites(x)
                    ' An empty code takes the first site in the list; a matching code keeps that
                    ' site's name.
                    If TStr = aSite.SiteName OrElse TStr = "" Then
                        TStr = aSite.SiteName
                        GoTo GotSC
                    End If
                Next
            Else
                For x As Integer = 0 To _comodFiles.Access.Sites.Count - 1
                    If TStr = _comodFiles.Access.Sites(x).Name OrElse TStr = "" Then
                        TStr = _comodFiles.Access.Sites(x).Name
                        GoTo GotSC
                    End If
                Next
            End If

' Also reached when the loop ends without a match, in which case the code is kept exactly as
' given.
GotSC:
            SourceSiteCode = TStr
            AnySiteCode = TStr

        End Sub

        Public ReadOnly Property SourceNames As DataTable
            Get
                ' The table is built only on first read, so sources added after that never appear
                ' in it.
                If SourceNamesTable.Columns.Count = 0 Then
                    With SourceNamesTable
                        .Columns.Add("Source")
                        .Columns.Add("Description")
                        .Columns.Add("SourceID", GetType(Integer))
                    End With
                    For Each aSource As clRepBuilderSource In Values
                        Dim nr As DataRow = SourceNamesTable.NewRow
                        nr("Source") = aSource.SourceID
                        nr("Description") = aSource.SourceDescription
                        nr("SourceID") = aSource.SourceID
                        SourceNamesTable.Rows.Add(nr)
                    Next
                End If
                Return SourceNamesTable
            End Get
        End Property

        Public Function GetDataSourceNames() As Boolean
            ' Creates one source for each enum member, Staff and StaffExt, all for SourceSiteCode,
            ' so MakeNew should run first.
            For Each enumSource As clRepBuilderSource.enumWhichDataSource In [Enum].GetValues(GetType(clRepBuilderSource.enumWhichDataSource))
                Dim newSource As clRepBuilderSource = New clRepBuilderSource(Me.SourceSiteCode, enumSource)
                Add(enumSource, newSource)
            Next
            Return True
        End Function
    End Class


End Class
End Namespace
