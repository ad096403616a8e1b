' Looks up accounting books and pay categories through SendApiRequest, turning JSON responses into
' the program's own list types. SetCompanyInfo saves the login values and organisation name in
' module fields, then GetBookID finds the book with that exact name and saves its id in
' SelectedBookId. GetBooks fills a company file list with every book, and GetPayCats builds
' clsPayCat objects. Each lookup makes a first request and, when the response text contains
' "Error", repeats it with a value that starts at 50 and grows by 50 per request.
Imports WelroDex.modMYOB_One
Imports WelroDex._comodMsgBox
Imports WelroDex._comodValidate
Imports WelroDex.MYOB._CompanyFileList
Imports WelroDex.ObsaTo._modAPI_2_1
Imports WelroDex._CustomTypes
Imports WelroDex._comodTextFile
Imports WelroDex._comodFiles
Imports WelroDex._comodAPI
Namespace WelroDex.Reckon_One
    Partial Public Module modReckon_One
        Private LoadedAt As Date = Now
        Private ResponseBody As String = ""
        Private CapturedValue As String = ""
        Private FormValue As String = ""
        Private InputValue As String = ""
        ''' <summary>
        ''' Set only by GetBookID on a name match. A failed lookup leaves the earlier id in place.
        ''' </summary>
        Private SelectedBookId As String = ""
        Private ActiveBookName As String = ""
        ''' <summary>
        ''' GetBookID compares each book name against this value, so SetCompanyInfo has to set it
        ''' first.
        ''' </summary>
        Private CompanyName As String = ""
        Private ManualWebAuth As Boolean = False
        Private RetryCount As Integer = 0
        Private IsBusy As Boolean = False
        Private SavedText As String

        Public Function SetCompanyInfo(form As Form,
                                       ByVal sUsername As String,
                                       ByVal sPassword As String,
                                       ByVal OrgName As String,
                                       ByVal UseManualWebAuth As Boolean) As String

            ' These values are stored before the lookup because GetBookID reads CompanyName.
            CompanyName = OrgName
            FormValue = sUsername
            InputValue = sPassword
            ManualWebAuth = UseManualWebAuth

            Dim outError As String = ""
            ' With an empty name no lookup runs, outError stays "" and SelectedBookId keeps its
            ' old value.
            If OrgName <> "" Then
                GetBookID(form, outError)
            End If

            ' For a system engineer login, the debug window is reused when it is still open, or
            ' created anew if it was never made or has been disposed.
            If _comodFiles.Access.LoggedInAsSystemEngineer() = True Then
                If _comodMain.gfrmDebugAPI Is Nothing = True OrElse _comodMain.gfrmDebugAPI.IsDisposed = True Then
                    _comodMain.gfrmDebugAPI = New frmDebugAPI
                End If
                _comodMain.gfrmDebugAPI.Show()
            End If

            ' Holds "" when the lookup succeeds or is skipped, otherwise GetBookID's error text.
            Return outError
        End Function

        Public Function GetBookID(ByVal form As Form, ByRef outError As String) As Boolean

            Dim response As String = ""


            Dim BookData As List(Of Book)
            Dim myLimit As Integer
            Dim MorePages As Boolean = False
            Dim myLimitquery As Integer = 0

            ' When the first request fails, the "Book not found" message replaces whatever error
            ' SendApiRequest wrote.
            If SendApiRequest(form, ApiUrl, Apimethods.GetOrgs, response, False, Nothing, outError, True, 1, 0, False, False) = False Then
                outError = "Book not found: " & CompanyName
                Return False
            End If

            BookData = JSONUtils.JSON_Deserialise(Of List(Of Book))(response)
            myLimit = BookData.Count - 1

            ' The first book whose name equals CompanyName wins, and the method returns at once.
            For i = 0 To myLimit
                If BookData(i).BookName = CompanyName Then
                    SelectedBookId = BookData(i).BookId
                    Return True
                End If

            Next

            ' A first response without "Error" counts as the complete list, so no match there is
            ' final.
            If response.Contains("Error") = False Then
                outError = "Book not found: " & CompanyName
                Return False
            End If

            MorePages = True
            myLimitquery = 50

            Do While MorePages
                ' When a later request fails, the method returns with SendApiRequest's own error
                ' text, unlike the first request.
                If SendApiRequest(form, ApiUrl, Apimethods.GetOrgs, response, False, Nothing, outError, True, 1, myLimitquery, True, False) = False Then Return False

                BookData = JSONUtils.JSON_Deserialise(Of List(Of Book))(response)

                ' Example: the request with 50 returns "Error", so the next one uses 100. A
                ' response without "Error" ends the loop, but its records are still searched
                ' below.
                If response.Contains("Error") = True Then
                    myLimitquery = myLimitquery + 50
                Else
                    MorePages = False
                End If

                myLimit = BookData.Count - 1

                For i = 0 To myLimit
                    If BookData(i).BookName = CompanyName Then
                        SelectedBookId = BookData(i).BookId
                        Return True
                    End If

                Next
            Loop


            outError = "Book not found: " & CompanyName


            Return False
        End Function

        Public Function GetBooks(ByVal form As Form, ByRef outError As String, ByRef CompanyFiles As List(Of MYOB._CompanyFileList.Item)) As Boolean

            'Clear down any existing items
            CompanyFiles.Clear()

            Dim item As MYOB._CompanyFileList.Item

            Dim response As String = ""


            Dim BookData As List(Of Book)
            Dim myLimit As Integer
            Dim MorePages As Boolean = False
            Dim myLimitquery As Integer = 0

            If SendApiRequest(form, ApiUrl, Apimethods.GetOrgs, response, False, Nothing, outError, True, 1, 0, False, False) = False Then Return False

            BookData = JSONUtils.JSON_Deserialise(Of List(Of Book))(response)
            myLimit = BookData.Count - 1

            For i = 0 To myLimit
                item = New MYOB._CompanyFileList.Item()
                ' New Guid throws if BookId is not in GUID format, and that exception is not
                ' caught here.
                item.Id = New Guid(BookData(i).BookId)
                item.Name = BookData(i).BookName
                ' A book has no values for these fields, so they are set to empty strings and a
                ' default product level.
                item.LibraryPath = ""
                item.ProductLevel = New MYOB._ProductLevel()
                item.CheckedOutDate = ""
                item.CheckedOutBy = ""
                item.URI = ""
                item.Country = ""
                CompanyFiles.Add(item)

            Next

            ' Further requests happen only when the first response contains "Error".
            If response.Contains("Error") = True Then
                MorePages = True
                myLimitquery = 50
            End If

            Do While MorePages
                If SendApiRequest(form, ApiUrl, Apimethods.GetOrgs, response, False, Nothing, outError, True, 1, myLimitquery, True, False) = False Then
                    ' When a later request fails, paging stops but the books already collected are
                    ' kept. The method returns False only if nothing was collected.
                    If CompanyFiles.Count <= 0 Then Return False
                    Exit Do
                End If

                BookData = JSONUtils.JSON_Deserialise(Of List(Of Book))(response)

                If response.Contains("Error") = True Then
                    myLimitquery = myLimitquery + 50
                Else
                    MorePages = False
                End If

                myLimit = BookData.Count - 1

                For i = 0 To myLimit
                    item = New MYOB._CompanyFileList.Item()
                    item.Id = New Guid(BookData(i).BookId)
                    item.Name = BookData(i).BookName
                    item.LibraryPath = ""
                    item.ProductLevel = New MYOB._ProductLevel()
                    item.CheckedOutDate = ""
                    item.CheckedOutBy = ""
                    item.URI = ""
                    item.Country = ""
                    CompanyFiles.Add(item)

                Next
            Loop

            GetBooks = True

        End Function

        ''' <summary>
        ''' Items are added to outPayCats without clearing it, so the caller must pass an existing
        ''' list.
        ''' </summary>
        Public Function GetPayCats(ByVal form As Form, ByRef outPayCats As List(Of Xero.modXero.clsPayCat), ByRef outError As String) As Boolean

            Dim response As String = ""

            Dim PayCategories As List(Of PayCats)
            Dim currPayCats As List(Of PayCats)
            Dim myLimit As Integer
            Dim MorePages As Boolean = False
            Dim mylimit2 As Integer = 0

            If SendApiRequest(form, ApiUrl, Apimethods.GetPayCats, response, False, Nothing, outError, False, 1, 0, False, False) = False Then
                Return False
            End If

            PayCategories = JSONUtils.JSON_Deserialise(Of List(Of PayCats))(response)

            myLimit = PayCategories.Count - 1

            For i = 0 To myLimit
                outPayCats.Add(New Xero.modXero.clsPayCat(PayCategories(i).FullName, PayCategories(i).PayItemTypeName, PayCategories(i).Id))
            Next

            ' Example: 37 records without "Error" ends the method here. Exactly 50 records causes
            ' another request even when the response has no "Error".
            If response.Contains("Error") = False AndAlso PayCategories.Count <> 50 Then
                Return True
            End If

            MorePages = True
            mylimit2 = 50

            Do While MorePages

                'Process the remaining pay categories
                If SendApiRequest(form, ApiUrl, Apimethods.GetPayCats, response, False, "", outError, False, 1, mylimit2, True, False) = False Then Return False

                currPayCats = JSONUtils.JSON_Deserialise(Of List(Of PayCats))(response)

                ' Another request is made only when this response contains "Error" and holds at
                ' least 50 records. For example, 50 records with "Error" means the next request
                ' uses 100.
                If response.Contains("Error") = True AndAlso currPayCats.Count >= 50 Then
                    mylimit2 = mylimit2 + 50
                Else
                    MorePages = False
                End If

                myLimit = currPayCats.Count - 1

                For i = 0 To myLimit
                    outPayCats.Add(New Xero.modXero.clsPayCat(currPayCats(i).FullName, currPayCats(i).PayItemTypeName, currPayCats(i).Id))
                Next
            Loop

            GetPayCats = True

        End Function

        Friend Function GetStringResource(ByVal id As Integer) As Object
            ' Returns the message text stored under id in the global string table, typed as
            ' Object.
            Return Global.StringTable.StringTable.GetMessageText(id)
        End Function
    End Module
End Namespace
