' Defines the XML layout of a vendor record inside the partial clDB_Reckon_Hosted class, so that
' XmlSerializer can map each element to a property by its element name. VendorRet is the record
' itself. VendorAddress, VendorTypeRef and TermsRef are the child elements it holds as nested
' objects. Every property is a plain auto-property, so values pass through with only the type
' conversion that XmlSerializer performs.
Imports System.Xml.Serialization

Namespace WelroDex

	Partial Public Class clDB_Reckon_Hosted
		Implements PayrollExporter.IAppInfo

#Region "Locals"
#Region "Constants"
#End Region
#End Region 'Locals

#Region "XML File Layouts"
#Region "Item Query"
		''' <summary>
		''' XmlRoot only applies when this class is serialized on its own. As a child of VendorRet,
		''' the XmlElement name on the VendorRet property decides the tag. When written out,
		''' elements follow declaration order, so Addr3 and Addr4 come after Country.
		''' </summary>
		<XmlRoot(ElementName:="VendorAddress")> Public Class VendorAddress
			<XmlElement(ElementName:="Addr1")> Public Property Addr1 As String
			<XmlElement(ElementName:="Addr2")> Public Property Addr2 As String
			<XmlElement(ElementName:="City")> Public Property City As String
			<XmlElement(ElementName:="State")> Public Property State As String
			<XmlElement(ElementName:="PostalCode")> Public Property PostalCode As String
			<XmlElement(ElementName:="Country")> Public Property Country As String
			<XmlElement(ElementName:="Addr3")> Public Property Addr3 As String
			<XmlElement(ElementName:="Addr4")> Public Property Addr4 As String
		End Class

		''' <summary>
		''' VendorTypeRef and TermsRef have the same shape, a ListID and FullName pair, but they are
		''' separate types so each keeps its own root name.
		''' </summary>
		<XmlRoot(ElementName:="VendorTypeRef")> Public Class VendorTypeRef
			<XmlElement(ElementName:="ListID")> Public Property ListID As String
			<XmlElement(ElementName:="FullName")> Public Property FullName As String
		End Class

		<XmlRoot(ElementName:="TermsRef")> Public Class TermsRef
			<XmlElement(ElementName:="ListID")> Public Property ListID As String
			<XmlElement(ElementName:="FullName")> Public Property FullName As String
		End Class

		<XmlRoot(ElementName:="VendorRet")> Partial Public Class VendorRet
			<XmlElement(ElementName:="ListID")> Public Property ListID As String
			<XmlElement(ElementName:="TimeCreated")> Public Property TimeCreated As String
			<XmlElement(ElementName:="TimeModified")> Public Property TimeModified As String
			<XmlElement(ElementName:="EditSequence")> Public Property EditSequence As String
			<XmlElement(ElementName:="Name")> Public Property Name As String
			''' <summary>
			''' Nullable, so a record with no IsActive element leaves this as Nothing, which is
			''' distinct from False.
			''' </summary>
			<XmlElement(ElementName:="IsActive")> Public Property IsActive As Boolean?
			<XmlElement(ElementName:="CompanyName")> Public Property CompanyName As String
			''' <summary>
			''' A nested object that stays Nothing when the VendorAddress element is absent.
			''' </summary>
			<XmlElement(ElementName:="VendorAddress")> Public Property VendorAddress As clDB_Reckon_Hosted.VendorAddress
			<XmlElement(ElementName:="Phone")> Public Property Phone As String
			<XmlElement(ElementName:="Email")> Public Property Email As String
			<XmlElement(ElementName:="Contact")> Public Property Contact As String
			<XmlElement(ElementName:="NameOnCheck")> Public Property NameOnCheck As String
			<XmlElement(ElementName:="AccountNumber")> Public Property AccountNumber As String
			<XmlElement(ElementName:="VendorTypeRef")> Public Property VendorTypeRef As clDB_Reckon_Hosted.VendorTypeRef
			<XmlElement(ElementName:="TermsRef")> Public Property TermsRef As clDB_Reckon_Hosted.TermsRef
			<XmlElement(ElementName:="VendorTaxIdent")> Public Property VendorTaxIdent As String
			''' <summary>
			''' Kept as a string, so XmlSerializer does no numeric conversion and callers must parse
			''' the value themselves.
			''' </summary>
			<XmlElement(ElementName:="Balance")> Public Property Balance As String
			<XmlElement(ElementName:="AltPhone")> Public Property AltPhone As String
			<XmlElement(ElementName:="AltContact")> Public Property AltContact As String
			<XmlElement(ElementName:="Fax")> Public Property Fax As String
			<XmlElement(ElementName:="Notes")> Public Property Notes As String
			<XmlElement(ElementName:="FirstName")> Public Property FirstName As String

		End Class
#End Region 'Item Query
#End Region 'XML File Layouts

#Region "Properties"
#End Region 'Properties

#Region "Methods"
#End Region 'Methods

#Region "Functions"
#End Region 'Functions

#Region "Event Handlers"
#End Region 'Event Handlers

	End Class
End Namespace
