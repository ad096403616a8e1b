' Declares COM interfaces and enums for a request and response library. A request set's OnError
' picks how a failing request affects the rest. Class and customer records expose FullName, and
' list interfaces pair GetAt with Count for iteration. Every enum crosses COM as a plain integer,
' and interface return types are marshalled so that each returned COM pointer is wrapped in a
' managed object of the declared interface.
Option Strict Off
Option Explicit On

Namespace Interop.QBFC10

	''' <summary>
	''' OnError takes and returns an ENRqOnError value, stored by the COM object under dispatch ID
	''' 2.
	''' </summary>
	<System.Runtime.InteropServices.ComImport(), _
	System.Runtime.InteropServices.TypeIdentifier(), _
	System.Runtime.InteropServices.Guid("21B6CA7B-A89F-47F6-B874-86512F6E534E")> _
	Public Interface IAttributesRqSet
		<System.Runtime.InteropServices.DispId(2)> _
		Property OnError As Interop.QBFC10.ENRqOnError
	End Interface


	''' <summary>
	''' Record interfaces inherit IQBBase, so the base members are reached through the same COM
	''' object as FullName.
	''' </summary>
	<System.Runtime.InteropServices.ComImport(), _
	System.Runtime.InteropServices.Guid("089A0755-58A7-48AE-B17E-297095B9E311"), _
	System.Runtime.InteropServices.TypeIdentifier()> _
	Public Interface IClassRet
		Inherits Interop.QBFC10.IQBBase
		''' <summary>
		''' FullName yields an IQBStringType object rather than a .NET String, so its text must be
		''' read through that interface.
		''' </summary>
		<System.Runtime.InteropServices.DispId(9)> _
		ReadOnly Property FullName As <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)> Interop.QBFC10.IQBStringType
	End Interface


	<System.Runtime.InteropServices.ComImport(), _
	System.Runtime.InteropServices.TypeIdentifier(), _
	System.Runtime.InteropServices.Guid("089A1065-58A7-48AE-B17E-297095B9E311")> _
	Public Interface IClassRetList
		Inherits Interop.QBFC10.IQBBase
		''' <summary>
		''' GetAt returns one record per index and Count gives how many records exist, so callers
		''' take the index range from Count.
		''' </summary>
		<System.Runtime.InteropServices.DispId(4)> _
		Function GetAt(ByVal index As Integer) As <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)> Interop.QBFC10.IClassRet
		<System.Runtime.InteropServices.DispId(5)> _
		ReadOnly Property Count As Integer

	End Interface

	<System.Runtime.InteropServices.ComImport(), _
	System.Runtime.InteropServices.Guid("089A0498-58A7-48AE-B17E-297095B9E311"), _
	System.Runtime.InteropServices.TypeIdentifier()> _
	Public Interface ICustomerRet
		Inherits Interop.QBFC10.IQBBase
		<System.Runtime.InteropServices.DispId(9)> _
		ReadOnly Property FullName As <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)> Interop.QBFC10.IQBStringType
	End Interface

	<System.Runtime.InteropServices.ComImport(), _
	System.Runtime.InteropServices.Guid("089A0981-58A7-48AE-B17E-297095B9E311"), _
	System.Runtime.InteropServices.TypeIdentifier()> _
	Public Interface ICustomerRetList
		Inherits Interop.QBFC10.IQBBase
		''' <summary>
		''' The customer list mirrors the class list, with GetAt and Count at dispatch IDs 4 and 5.
		''' </summary>
		<System.Runtime.InteropServices.DispId(4)> _
		Function GetAt(ByVal index As Integer) As <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Interface)> Interop.QBFC10.ICustomerRet
		<System.Runtime.InteropServices.DispId(5)> _
		Overloads ReadOnly Property Count As Integer

	End Interface

	''' <summary>
	''' The three open modes are numbered 0 to 2, and omDontCare is the highest value.
	''' </summary>
	<System.Runtime.InteropServices.TypeIdentifier("a8794a33-4648-4735-9ca8-65cd56ebbb84", "Interop.QBFC10.ENOpenMode")> _
	Public Enum ENOpenMode As Integer
		omSingleUser = 0
		omMultiUser = 1
		omDontCare = 2
	End Enum

	''' <summary>
	''' The seven pay periods run from 0 for daily to 6 for yearly, in order of increasing length.
	''' The integers must stay as declared because they cross COM unchanged.
	''' </summary>
	<System.Runtime.InteropServices.TypeIdentifier("a8794a33-4648-4735-9ca8-65cd56ebbb84", "Interop.QBFC10.ENPayPeriod")> _
	Public Enum ENPayPeriod As Integer
		ppDaily = 0
		ppWeekly = 1
		ppBiweekly = 2
		ppSemimonthly = 3
		ppMonthly = 4
		ppQuarterly = 5
		ppYearly = 6
	End Enum

	''' <summary>
	''' roeStop is 0, so an ENRqOnError that was never assigned means stop.
	''' </summary>
	<System.Runtime.InteropServices.TypeIdentifier("a8794a33-4648-4735-9ca8-65cd56ebbb84", "Interop.QBFC10.ENRqOnError")> _
	Public Enum ENRqOnError As Integer
		roeStop = 0
		roeContinue = 1
		roeRollback = 2
	End Enum

	''' <summary>
	''' The wage types run from 0 to 12 without gaps. Hourly and salary subtypes follow the two base
	''' kinds, so wtSalarySick is 9.
	''' </summary>
	<System.Runtime.InteropServices.TypeIdentifier("a8794a33-4648-4735-9ca8-65cd56ebbb84", "Interop.QBFC10.ENWageType")> _
	Public Enum ENWageType As Integer
		wtHourly = 0
		wtSalary = 1
		wtBonus = 2
		wtCommission = 3
		wtHourlyOvertime = 4
		wtHourlyRegular = 5
		wtHourlySick = 6
		wtHourlyVacation = 7
		wtSalaryRegular = 8
		wtSalarySick = 9
		wtSalaryVacation = 10
		wtTips = 11
		wtDirectDeposit = 12
	End Enum
End Namespace
