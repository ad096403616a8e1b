' Plain data types for the portal code: a sales summary record, request and note status enums, an
' audit record and site settings. The audit record captures the logged-in user, computer name and
' user name when created and joins them into one marker-delimited string. Site settings hold their
' options as strings, which the constructor presets to a marker character.
Imports System
Imports System.Data.SqlClient
Imports System.Math
Imports ObsaTo.Enums.Rosters
Imports ObsaTo

Imports C1.Win.C1FlexGrid
Imports ObsaTo.Enums

Imports <xmlns:ns="http://schemas.example/BridaTomDatabaseSchema.xsd">
Imports ObsaTo.Definitions


Namespace WelroDex
Partial Public Module modSportal

	Public Class RalderexData

		Public SaleDate As Date
		Public SaleTime As String
		Public GrossSales As Double
		Public GST As Double
		Public SalesDiscount As Double
		Public NetSales As Double
		Public CostOfGoods As Double
		Public Rounding As Double
		Public Sub New()
		End Sub
		Public Sub New(ByVal SaleDate As Date, ByVal SaleTime As String, ByVal GrossSales As Double, ByVal GST As Double, ByVal SalesDiscount As Double, ByVal NetSales As Double, ByVal CostOfGoods As Double, ByVal Rounding As Double)

			Me.SaleDate = SaleDate
			Me.SaleTime = SaleTime
			' Format yields a string that is converted back to Double, so each amount is stored
			' rounded to two decimals, e.g. 1.006 becomes "1.01" and then 1.01.
			Me.GrossSales = Format(GrossSales, "0.00")
			Me.GST = Format(GST, "0.00")
			Me.SalesDiscount = Format(SalesDiscount, "0.00")
			Me.NetSales = Format(NetSales, "0.00")
			Me.CostOfGoods = Format(CostOfGoods, "0.00")
			Me.Rounding = Format(Rounding, "0.00")
		End Sub
	End Class

	Public Enum eRequestsTypes
		LeaveRequests = 1
		AvailabilityRequests = 2
		CombinedRequests = 3
	End Enum

	Public Class clLocalAuditInfoForSportal

		Public LoggedinPersonName As String = _comodFiles.Access.UserName
		Public WSID As String = ""
		Public WSUID As String = ""

		Public Sub New()
			Dim U As New Utils()

			' This reassigns the value the field initializer already set.
			LoggedinPersonName = _comodFiles.Access.UserName

			WSID = U.ComputerName()
			WSUID = U.GetUserName()
		End Sub

		Public Overrides Function ToString() As String
			' Each part follows its own fixed marker character, and an empty or Nothing name is
			' replaced by another marker.
			Return Chr(&HF75B) & If(LoggedinPersonName = "", Chr(&HF75A), LoggedinPersonName) & Chr(&HF75C) & WSID & Chr(&HF75D) & WSUID
		End Function

	End Class

	Public Enum eNotestatus As Integer
		Pending = 0
		''' <summary>
		''' Implicit values 1 and 2 follow Pending, and Prinote takes 3 explicitly, so no two
		''' members share a value.
		''' </summary>
		Sent_To_Employer
		Read_By_Employer
		Dismissed = 98
		Note_Deleted = 99
		''' <summary>A private note, which the daily notes do not file as a note for the day itself.</summary>
		Prinote = 3
	End Enum

	Public Class SportalSiteInfo

		Public SiteCode As String
		Public SiteEnabled As String
		Public SiteIsLive As String
		Public SiteUsingHosting As String
		Public LeaveBookingEnabled As String
		Public AvailabilityEnabled As String
		Public StateCode As String
		Public SiteUsesDailyNotes As String
		Public RostersEnabled As String
		Public AllowStaffNotes As String

		Public Sub New()
			SiteEnabled = Chr(&HF664)
			SiteIsLive = Chr(&HF664)
			SiteUsingHosting = Chr(&HF664)
			LeaveBookingEnabled = Chr(&HF664)
			AvailabilityEnabled = Chr(&HF664)

			' StateCode starts empty rather than at the marker, and SiteCode is never set, so it
			' stays Nothing.
			StateCode = ""
			SiteUsesDailyNotes = Chr(&HF664)
			RostersEnabled = Chr(&HF664)
			AllowStaffNotes = Chr(&HF664)
		End Sub
	End Class

End Module
End Namespace
