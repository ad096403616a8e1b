' Wraps one row of the v2_EmailApprovalPeople table in the WelroDex database as typed properties
' over the field collection inherited from clsDbUpdate. DefineFields registers nine column
' descriptors, each property reads or writes the matching Field entry by name, and DoRead looks a
' row up by site, department and email type through the base overload that takes an object array.
Imports System.Data.SqlClient
Namespace WelroDex
<Serializable()> Public Class cls_v2_EmailApprovalPeople
    Inherits clsDbUpdate

	''' <summary>
	''' Reports how many descriptors DefineFields added, nine as shown.
	''' </summary>
	Public ReadOnly Property NoOfFields As Integer
		Get
			Return mFields.Count
		End Get
	End Property
			
	''' <summary>
	''' Has no setter, unlike the other columns; its descriptor is the only one with True in the
	''' seventh flag.
	''' </summary>
	Public ReadOnly Property AppEmailId
		Get
			Return Field("AppEmailId").Value
		End Get
	End Property
		Public Property SiteCode
		Get
			Return Field("SiteCode").Value
		End Get
		Set(value)
			Field("SiteCode").Value = value
		End Set
	End Property
		Public Property Department
		Get
			Return Field("Department").Value
		End Get
		Set(value)
			Field("Department").Value = value
		End Set
	End Property
		Public Property EmailType
		Get
			Return Field("EmailType").Value
		End Get
		Set(value)
			Field("EmailType").Value = value
		End Set
	End Property
		Public Property ApprovalEmailAddr
		Get
			Return Field("ApprovalEmailAddr").Value
		End Get
		Set(value)
			Field("ApprovalEmailAddr").Value = value
		End Set
	End Property
		Public Property PushEmailAddress
		Get
			Return Field("PushEmailAddress").Value
		End Get
		Set(value)
			Field("PushEmailAddress").Value = value
		End Set
	End Property
		Public Property ApprovalName
		Get
			Return Field("ApprovalName").Value
		End Get
		Set(value)
			Field("ApprovalName").Value = value
		End Set
	End Property
		Public Property WhenChanged
		Get
			Return Field("WhenChanged").Value
		End Get
		Set(value)
			Field("WhenChanged").Value = value
		End Set
	End Property
		Public Property WhoChanged
		Get
			Return Field("WhoChanged").Value
		End Get
		Set(value)
			Field("WhoChanged").Value = value
		End Set
	End Property
	

	''' <summary>
	''' MyBase.New must run first, so the default names are assigned afterwards and replace the
	''' empty strings already passed to the base.
	''' </summary>
	Public Sub New(ByVal SqlC As SqlConnection, Optional ByVal AltDBName As String = "", Optional ByVal AltTableName As String = "", Optional ByVal SupressErrors As Boolean = False)
		MyBase.New(SqlC, AltDBName, AltTableName, SupressErrors)
		If AltDBName = "" Then : DataBaseName = "WelroDex" : End If
		If AltTableName = "" Then : TableName = "v2_EmailApprovalPeople" : End If
	End Sub
	''' <summary>
	''' Sets no database or table name, so the defaults in the other constructor do not apply here.
	''' </summary>
	Public Sub New()
		MyBase.New()
	End Sub
	
	''' <summary>
	''' SiteCode, Department and EmailType are the only descriptors with True in the sixth flag, and
	''' they are the same three values DoRead passes, in the same order.
	''' </summary>
	Public Overrides Sub DefineFields()
	mFields.Add(New clsFieldInfo("AppEmailId", "AppEmailId", vbString, myFieldTypes.NumericField,false, False,True,false,SqlDbType.Int))
	
	mFields.Add(New clsFieldInfo("SiteCode", "SiteCode", vbString, myFieldTypes.StringField,false, True,false,false,SqlDbType.VarChar))
	
	mFields.Add(New clsFieldInfo("Department", "Department", vbString, myFieldTypes.StringField,false, True,false,false,SqlDbType.VarChar))
	
	mFields.Add(New clsFieldInfo("EmailType", "EmailType", vbString, myFieldTypes.StringField,false, True,false,false,SqlDbType.VarChar))
	
	mFields.Add(New clsFieldInfo("ApprovalEmailAddr", "ApprovalEmailAddr", vbString, myFieldTypes.StringField,false, False,False,false,SqlDbType.VarChar))
	
	mFields.Add(New clsFieldInfo("PushEmailAddress", "PushEmailAddress", vbString, myFieldTypes.StringField,false, False,False,false,SqlDbType.VarChar))
	
	mFields.Add(New clsFieldInfo("ApprovalName", "ApprovalName", vbString, myFieldTypes.StringField,false, False,False,false,SqlDbType.VarChar))
	
	mFields.Add(New clsFieldInfo("WhenChanged", "WhenChanged", vbString, myFieldTypes.DateField,false, False,false,false,SqlDbType.DateTime))
	
	mFields.Add(New clsFieldInfo("WhoChanged", "WhoChanged", vbString, myFieldTypes.StringField,false, False,False,false,SqlDbType.VarChar))
	
		'DEFINE FIELDS in TABLE 'v2_EmailApprovalPeople'.
	End Sub
			
	''' <summary>
	''' Returns whatever the base DoRead returns for these three values.
	''' </summary>
	Public Overloads Function DoRead( ByVal SiteCode, ByVal Department , ByVal EmailType) As Boolean 
		' The array order must match the order in which DefineFields adds these three fields.
		Return DoRead(New object(){SiteCode, Department, EmailType})
	End Function
End Class
End Namespace
