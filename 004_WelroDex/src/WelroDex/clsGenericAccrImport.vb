' Gathers small shared helpers for the accrual import code in the partial class
' clsGenericAccrImport. Most of them forward to routines in other modules, or cast a late-bound
' Object to an XML, exception or string type and make one framework call. Because arguments arrive
' as Object, a wrong runtime type shows up as an InvalidCastException from DirectCast rather than
' as a compile error. The private clsMatchingCriteria maps each designer criterion to its
' string-table text. The remaining functions read cell text from an indexable rows object, quote
' it or convert it to a number.
Imports ObsaTo

Namespace WelroDex
''' <summary>
''' Holds the local accrual-import layout types and delegates the actual file import to
''' BridaToAPIv2_0.Core.Accruals.ImportAccrualsFile.
''' </summary>
Partial Public Class clsGenericAccrImport
    ' Repeats clsFileMapping and ColCodePair of clsGenericAccrImport.12.vb (lines 24 and 83), the copies that are built.
#If False Then
    Public Class clsFileMapping
        Public Enum eHowToFindStaff
            EmpID
            EmployeeCode
        End Enum

        Public Enum eDataOrientation
            RowsCodesOnLeft
            RowsCodesOnRight
            ColCodesOnTop
            ColCodesOnBottom
        End Enum

        Public FirstRowOfColHeadings As Integer = 0
        Public LastRowOfColHeadings As Integer = 0
        Public AccrualInfo As New List(Of ColCodePair)
        Public ProfileName As String
        Public PayGroupBatch As String
        Public IDList As New List(Of ColCodePair)
        Public DataOrientation As eDataOrientation
        Public FindstaffUsing As eHowToFindStaff
        Public GuildDateTimeStamp As Date?
    End Class

    Public Class ColCodePair
        Public AccrualName As String
        Public ColName As String
        Public ColNum As Integer
        Public DesignerButtonName As String
        Public DesignerButtonText As String

    End Class
#End If

    Public ProfileName As String
    ' left out of the build: nothing calls ImportData or uses clsImportLayout, and the server-side import types and call they need (Core.ImportOptions, CommonData, SiteData, Accruals.ImportAccrualsFile) stand nowhere
#If False Then
    Public Class clsImportLayout
        Public ImportOptions As New Core.ImportOptions
        Public FirstRowOfColHeadings As Integer = 0
        Public LastRowOfColHeadings As Integer = 0
        Public AccrualInfo As List(Of ColCodePair)
        Public GuildDateTimeStamp As Date?
        Public DataOrientation As Core.AFMDataOrientation
        Public StaffMatch As Core.AFMStaffMatching

    End Class

    Public Shared Sub ImportData(ByVal Layout As clsImportLayout, ByVal FileName As String, ByVal CommonData As Core.CommonData, ByVal Sites As Core.APIDictionaryList(Of String, Core.SiteData), Optional ByVal sTABSLongNameOFCallingSite As String = "")
        BridaToAPIv2_0.Core.Accruals.ImportAccrualsFile(Layout, FileName, CommonData, Sites, sTABSLongNameOFCallingSite)
    End Sub

    Public Shared Sub ImportData(ByVal Layout As clsImportLayout, ByVal FileName As String, ByVal ForSite As Core.SiteData, ByVal CommonData As Core.CommonData, Optional ByVal sTABSLongNameOFCallingSite As String = "")
        BridaToAPIv2_0.Core.Accruals.ImportAccrualsFile(Layout, FileName, ForSite, CommonData, sTABSLongNameOFCallingSite)
    End Sub
#End If

    ''' <summary>
    ''' This and the next few wrappers pass their arguments straight to a routine in another module
    ''' and add no checks of their own.
    ''' </summary>
    Friend Shared Sub DeleteFile(ByVal path As Object)
        Global.CompilerShims.RosterHelpers.DeleteFile(path)
    End Sub

    Friend Shared Function FormatValue(ByVal value As Object, ByVal style As Object) As Object
        Return Global.App.RosterHelpers.FormatValue(value, style)
    End Function

    Friend Shared Function GetTextLength(ByVal text As Object) As Integer
        Return Global.WelroDex.clsSiteFiles.GetTextLength(text)
    End Function

    Friend Shared Function GetXmlNodeValue(ByVal node As Object) As Object
        Return Global.WelroDex.Xero.modXero.GetXmlNodeValue(node)
    End Function

    Friend Shared Function IsEntryTerminated(ByVal entry As Object) As Boolean
        Return Global.RosterPrinting2.RosterPrintHelper.IsEntryTerminated(entry)
    End Function

    Friend Shared Function ParseDate(ByVal a As Object) As Date
        Return Global.RosterPrinting2.RosterPrintHelper.ParseDate(a)
    End Function

    Friend Shared Function ReplaceText(ByVal text As Object, ByVal oldValue As Object, ByVal newValue As Object) As Object
        Return Global.CompilerShims.RosterHelpers.ReplaceText(text, oldValue, newValue)
    End Function

    Friend Shared Function GetExceptionMessage(ByVal target As Object) As Object
        ' DirectCast throws InvalidCastException when target is not an Exception, and a Nothing
        ' target fails with NullReferenceException on Message.
        Return DirectCast(target, Exception).Message
    End Function

    Friend Shared Function GetXmlChildNodes(ByVal target As Object) As Object
        Return DirectCast(target, Xml.XmlNode).ChildNodes
    End Function

    Friend Shared Function GetXmlInnerText(ByVal target As Object) As Object
        Return DirectCast(target, Xml.XmlNode).InnerText
    End Function

    ''' <summary>
    ''' Together with GetXmlNodeAt this lets callers loop from 0 to Count - 1 over a node list held
    ''' as Object.
    ''' </summary>
    Friend Shared Function GetXmlNodeListCount(ByVal target As Object) As Integer
        Return DirectCast(target, Xml.XmlNodeList).Count
    End Function

    Friend Shared Function CompareTextValues(ByVal left As Object, ByVal right As Object, Optional ByVal textCompare As Boolean = False) As Integer
        Return Global.App.RosterHelpers.CompareStrings(left, right, textCompare)
    End Function

    ''' <summary>
    ''' XmlNodeList's indexer gives Nothing for an index past the end instead of throwing, so
    ''' callers must test the result.
    ''' </summary>
    Friend Shared Function GetXmlNodeAt(ByVal nodes As Object, ByVal index As Integer) As Object
        Return DirectCast(nodes, Xml.XmlNodeList)(index)
    End Function

    Friend Shared Function FindSiteIndex(ByVal sites As Object, ByVal siteName As Object) As Integer
        ' CStr converts the name before the lookup; a Nothing name stays Nothing.
        Return DirectCast(sites, Global.WelroDex.clGarviDexSettings.clSites).IndexOf(CStr(siteName))
    End Function

    Friend Shared Function FindXmlElementsByTag(ByVal element As Object, ByVal tagName As Object) As Object
        ' GetElementsByTagName searches all descendants, not only direct children, and returns a
        ' live list that reflects later changes to the document.
        Return DirectCast(element, Xml.XmlElement).GetElementsByTagName(CStr(tagName))
    End Function

    Friend Shared Function GetXmlAttributes(ByVal target As Object) As Object
        Return DirectCast(target, Xml.XmlNode).Attributes
    End Function

    Friend Shared Function ConcatTextArray(ByVal values As Object) As Object
        Return Global.WelroDex.frmSMSSend.ConcatStringArray(values)
    End Function

    ''' <summary>
    ''' The matching criteria of the layout designer. Each criterion's labels carry a name prefix
    ''' set when the designer lays them out (frmAccrualImportLayout): key fields, column
    ''' positions and accrual codes.
    ''' </summary>
    Private NotInheritable Class clsMatchingCriteria
        ''' <summary>
        ''' The private constructor stops instances from being created; only the shared members are
        ''' used.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Enum CriteriaIDs
            KeyField
            ColumNumber
            AccrualCode
        End Enum

        ''' <summary>
        ''' Case Else returns the accrual-code text, so AccrualCode and any out-of-range value share
        ''' it.
        ''' </summary>
        Public Shared Function GetComboBoxNames(ByVal criterion As CriteriaIDs) As String
            Select Case criterion
                Case CriteriaIDs.KeyField
                    Return StringTable.StringTable.GetMessageText(313458)
                Case CriteriaIDs.ColumNumber
                    Return StringTable.StringTable.GetMessageText(313480)
                Case Else
                    Return StringTable.StringTable.GetMessageText(313438)
            End Select
        End Function
    End Class

    Friend Shared Sub LoadXmlFile(ByVal document As Object, ByVal fileName As Object)
        ' XmlDocument.Load reads and parses the whole file, and throws on a missing file or
        ' malformed XML.
        DirectCast(document, Xml.XmlDocument).Load(CStr(fileName))
    End Sub

    ''' <summary>Mid(text, start, length): start is 1-based.</summary>
    Friend Shared Function SubstringRange(ByVal text As Object, ByVal start As Integer, ByVal length As Integer) As Object
        ' Start 2 and length 3 on "abcdef" give "bcd"; a length past the end returns the rest, and
        ' a start below 1 throws ArgumentException.
        Return Mid(CStr(text), start, length)
    End Function

    Friend Shared Function ConcatTwoTexts(ByVal first As Object, ByVal second As Object) As Object
        ' CStr of Nothing is Nothing, which & treats as an empty string, so a missing part drops
        ' out: Nothing and "x" give "x".
        Return CStr(first) & CStr(second)
    End Function

    Friend Shared Function ConcatFourTexts(ByVal first As Object, ByVal second As Object, ByVal third As Object, ByVal fourth As Object) As Object
        Return CStr(first) & CStr(second) & CStr(third) & CStr(fourth)
    End Function

    Friend Shared Function GetXmlNamedItem(ByVal attributes As Object, ByVal name As Object) As Object
        ' GetNamedItem returns Nothing when no attribute has that name.
        Return DirectCast(attributes, Xml.XmlAttributeCollection).GetNamedItem(CStr(name))
    End Function

    ''' <summary>The value in double quotes, as the CSV's other text fields are written.</summary>
    Friend Shared Function QuoteText(ByVal helper As Utils, ByVal value As Object) As Object
        ' Quoting is left to the Utils instance passed in; CStr first turns a number such as 5
        ' into "5".
        Return helper.Dquote(CStr(value))
    End Function

    ''' <summary>
    ''' A cell's number once control characters are stripped, read in the current culture (so
    ''' "1,234.50" is 1234.5); text that is no number is read as far as it goes, as Val does.
    ''' </summary>
    Friend Shared Function ConvertToDouble(ByVal sanitizer As Utils, ByVal text As String) As Double
        ' "12.5kg" fails TryParse, and Val then gives 12.5; "abc" gives 0; Val also stops at a
        ' comma, so "1,2x" gives 1.
        Dim clean As String = sanitizer.StripCtlChars(text)
        Dim value As Double
        If Double.TryParse(clean, value) Then Return value
        Return Val(clean)
    End Function

    ''' <summary>True when the cell holds a value.</summary>
    Friend Shared Function HasCellFlag(ByVal rows As Object, ByVal row As Integer, ByVal col As Integer) As Boolean
        ' Because rows is late-bound, rows(row)(col) works on any indexable row collection at run
        ' time. A Nothing cell converts to Nothing, which VB's <> treats as "", so it counts as
        ' empty, while a cell holding a single space counts as having a value.
        Return CStr(rows(row)(col)) <> ""
    End Function
End Class
End Namespace
