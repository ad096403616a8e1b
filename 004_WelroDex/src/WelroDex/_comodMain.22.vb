' Groups small helper types for the module: plain data holders, a string list that keeps a
' matching list of integer IDs in step with its items, and comparers for sorting. One comparer
' puts later dates first. Two others put the site whose code or username matches the current
' credentials' username ahead of every other site, then order the rest alphabetically by display
' name.
Imports System.ServiceModel
Imports Renci
Imports WelroDex.wlSportalService
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing.Drawing2D
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports C1.C1Report
Imports System.IO.Compression
Imports C1.C1Zip
Imports System.Net.Mail
Imports System.CodeDom.Compiler
Imports Microsoft.CSharp
Imports System.Reflection
Imports System.Security.Cryptography

Namespace WelroDex
Partial Public Module _comodMain

    Public Class LocationDetail
        Public ID As Integer
        Public Name As String
        Public Sub New(ID As Integer, Name As String)
			 Me.ID = ID
			 Me.Name = Name

        End Sub

    End Class

    Public Class clMargins
        Public Left As Single
        Public Right As Single
        Public Top As Single
        Public Bottom As Single
    End Class

    ''' <summary>
    ''' Every string field starts as an empty string rather than Nothing, so any field can be read
    ''' without a null check; startDate starts at Date's default value.
    ''' </summary>
    Public Class AwardTesterParams
        Public APIKey As String = ""
        Public APISecret As String = ""
        Public locationName As String = ""
        Public form As Form = Nothing
        Public fullSiteName As String = ""
        Public server As String = ""
        Public username As String = ""
        Public password As String = ""
        Public title As String = ""
        Public includeStartDate As Boolean = False
        Public startDate As Date = Nothing
        Public bridaToUsername As String = ""
        Public bridaToPassword As String = ""
        Public usingTestingServer As Boolean = False

    End Class

    ''' <summary>
    ''' rawAPI_IDs runs parallel to the strings: the ID at position i belongs to string i. The
    ''' overloads below keep both lists the same length only when called through this type, because
    ''' List(Of String) members are not virtual.
    ''' </summary>
    <Serializable>
    Public Class clApiStringList
        Inherits List(Of String)
        Public rawAPI_IDs As New List(Of Integer)
        ''' <summary>
        ''' A linear scan that returns the first position holding API_ID, or -1 when no entry has
        ''' it.
        ''' </summary>
        Public Function IndexOfAPI_ID(ByVal API_ID As Long) As Integer
            For i = 0 To rawAPI_IDs.Count - 1
                If rawAPI_IDs.Item(i) = API_ID Then
                    Return i
                End If
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Returns one more than the largest ID present, or 1 when the list is empty. For IDs {3,
        ''' 7, 5} the result is 8, so gaps left by removals are never refilled below the maximum.
        ''' </summary>
        Public Function GetNextAPI_ID() As Long
            Dim nextAPI_ID As Long = 1
            For i = 0 To rawAPI_IDs.Count - 1
                If rawAPI_IDs.Item(i) >= nextAPI_ID Then
                    nextAPI_ID = rawAPI_IDs.Item(i) + 1
                End If
            Next
            Return nextAPI_ID
        End Function

        ''' <summary>
        ''' Passing DoNotSetAPIID as True adds only the string, so the caller must add a matching
        ''' entry to rawAPI_IDs to keep both lists aligned.
        ''' </summary>
        Public Overloads Sub Add(ByVal item As String, Optional ByVal DoNotSetAPIID As Boolean = False)
            If DoNotSetAPIID Then GoTo GetOut
            ' CInt throws OverflowException once the next ID would pass Integer.MaxValue.
            rawAPI_IDs.Add(CInt(Me.GetNextAPI_ID()))
GetOut:
            MyBase.Add(item)
        End Sub


        ''' <summary>
        ''' Each item goes through Add, so each one gets its own new ID.
        ''' </summary>
        Public Overloads Sub AddRange(ByVal collection As IEnumerable(Of String))
            For ctr = 0 To collection.Count - 1
                Add(collection(ctr))
            Next
        End Sub

        Public Overloads Sub Clear()
            rawAPI_IDs = New List(Of Integer)
            MyBase.Clear()
        End Sub

        ''' <summary>
        ''' The new ID is the current maximum plus one, so IDs grow over time but are not ordered by
        ''' position.
        ''' </summary>
        Public Overloads Sub Insert(ByVal index As Integer, ByVal item As String)
            rawAPI_IDs.Insert(index, CInt(Me.GetNextAPI_ID()))
            MyBase.Insert(index, item)
        End Sub

        ''' <summary>
        ''' Walking the source backwards while inserting at the same index keeps the source order.
        ''' For example, inserting [a, b] at 2 places b, then a in front of it, giving a, b.
        ''' </summary>
        Public Overloads Sub InsertRange(ByVal index As Integer, ByVal collection As IEnumerable(Of String))
            For ctr = collection.Count - 1 To 0 Step -1
                Insert(index, collection(ctr))
            Next
        End Sub

        ''' <summary>
        ''' Finds the first matching string and removes the same position from both lists; a string
        ''' that is not present is ignored.
        ''' </summary>
        Public Overloads Sub Remove(ByVal item As String)
            Dim index As Integer = IndexOf(item)
            If index = -1 Then Exit Sub
            rawAPI_IDs.RemoveAt(index)
            MyBase.RemoveAt(index)
        End Sub

        Public Overloads Sub RemoveAll(ByVal match As Predicate(Of String))
            ' Looping from the end means each removal shifts only entries that have already been
            ' checked.
            For i = Me.Count - 1 To 0 Step -1
                If match.Invoke(MyBase.Item(i)) Then
                    rawAPI_IDs.RemoveAt(i)
                    MyBase.RemoveAt(i)
                End If
            Next
        End Sub

        Public Overloads Sub RemoveAt(ByVal index As Integer)
            rawAPI_IDs.RemoveAt(index)
            MyBase.RemoveAt(index)
        End Sub

        Public Overloads Sub RemoveRange(ByVal index As Integer, ByVal count As Integer)
            rawAPI_IDs.RemoveRange(index, count)
            MyBase.RemoveRange(index, count)
        End Sub

    End Class

    Public Class ReverseSortedList
        Implements Collections.Generic.IComparer(Of Date)

        ''' <summary>
        ''' The arguments are swapped, so later dates sort before earlier ones.
        ''' </summary>
        Public Function Compare(ByVal x As Date, ByVal y As Date) As Integer Implements IComparer(Of Date).Compare
            Return y.CompareTo(x)
        End Function
    End Class

    Partial Private Class CompanyFileIndex
		Inherits List(Of CompanyFileIndex.CompanyFileEntry)
        ''' <summary>
        ''' Returns the first entry whose Title equals key exactly, or -1.
        ''' </summary>
        Public Function FindIndexByKey(ByVal key As String) As Integer
            For i = 0 To Me.Count - 1
                If Me.Item(i).Title = key Then Return i
            Next
            Return -1
        End Function
    End Class


    Private Class SiteNameComparer
        Implements Collections.Generic.IComparer(Of frmSelectSite.clSite)

        ''' <summary>
        ''' A site whose SiteCode equals the current username sorts before all others, and two such
        ''' sites compare equal. For example, with username X, site X comes before site A. The
        ''' remaining sites are ordered by FullSiteName.
        ''' </summary>
        Public Function Compare(ByVal x As frmSelectSite.clSite, ByVal y As frmSelectSite.clSite) As Integer Implements System.Collections.Generic.IComparer(Of frmSelectSite.clSite).Compare
            If x.SiteCode = _comodFiles.AppCredentials.Username Then
                If y.SiteCode = x.SiteCode Then
                    Return 0
                End If
                Return -1
            End If

            If y.SiteCode = _comodFiles.AppCredentials.Username Then
                Return 1
            End If

            Return x.FullSiteName.CompareTo(y.FullSiteName)
        End Function
    End Class

    Private Class AccessSiteComparer
        Implements Collections.Generic.IComparer(Of clAccess.Site)

        ''' <summary>
        ''' Uses the same rule as SiteNameComparer, but matches on Username and orders the remaining
        ''' sites by Name.
        ''' </summary>
        Public Function Compare(ByVal x As clAccess.Site, ByVal y As clAccess.Site) As Integer Implements System.Collections.Generic.IComparer(Of clAccess.Site).Compare
            If x.Username = _comodFiles.AppCredentials.Username Then
                If y.Username = x.Username Then
                    Return 0
                End If
                Return -1
            End If

            If y.Username = _comodFiles.AppCredentials.Username Then
                Return 1
            End If

            Return x.Name.CompareTo(y.Name)
        End Function
    End Class


End Module
End Namespace
