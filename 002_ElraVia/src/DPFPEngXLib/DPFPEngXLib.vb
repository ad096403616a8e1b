' Declares the COM types for an enrollment object and a verification result. Feature objects go
' into AddFeatures, while FeaturesNeeded and TemplateStatus report integers read back from the COM
' side. Template returns an untyped IDispatch object.
Option Strict Off
Option Explicit On

Namespace DPFPEngXLib

	''' <summary>
	''' Enum integers pass through COM unchanged, so each value must match the COM library's value
	''' exactly.
	''' </summary>
	<System.Runtime.InteropServices.TypeIdentifier("a9efb3f6-a8c8-4684-841e-4330973057c6", "DPFPEngXLib.DPFPDataPurposeEnum")> _
	Public Enum DPFPDataPurposeEnum As Integer
    DataPurposeUnknown = 0
    DataPurposeVerification = 1
    DataPurposeEnrollment = 2
  End Enum

	''' <summary>
	''' TemplateStatusUnknown is 0, so an unset status reads as unknown.
	''' </summary>
	<System.Runtime.InteropServices.TypeIdentifier("a9efb3f6-a8c8-4684-841e-4330973057c6", "DPFPEngXLib.DPFPTemplateStatusEnum")> _
	Public Enum DPFPTemplateStatusEnum As Integer
    TemplateStatusUnknown = 0
    TemplateStatusInsufficient = 1
    TemplateStatusCreationFailed = 2
    TemplateStatusTemplateReady = 3
  End Enum

  ''' <summary>
  ''' The Guid and the dispatch IDs 1 to 4 route each member to the COM object. Changing either
  ''' breaks binding at run time, not at compile time.
  ''' </summary>
  <System.Runtime.InteropServices.ComImport(), _
  System.Runtime.InteropServices.TypeIdentifier(), _
  System.Runtime.InteropServices.Guid("0C1E3E79-C57F-4DC5-BC3C-69C920EA94F9")> _
  Public Interface IDPFPEnrollment
    <System.Runtime.InteropServices.DispId(1)> _
    ReadOnly Property FeaturesNeeded() As Integer
    <System.Runtime.InteropServices.DispId(2)> _
    ReadOnly Property TemplateStatus() As DPFPTemplateStatusEnum
    <System.Runtime.InteropServices.DispId(3)> _
    ReadOnly Property Template() As <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> Object
    ''' <summary>
    ''' Because pFeatures is typed Object and marshalled as IDispatch, any object compiles here. An
    ''' unsuitable one fails only inside the COM call.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(4)> _
    Sub AddFeatures(<System.Runtime.InteropServices.In(), _
    System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> ByVal pFeatures As Object)
  End Interface

  <System.Runtime.InteropServices.ComImport(), _
  System.Runtime.InteropServices.TypeIdentifier(), _
  System.Runtime.InteropServices.Guid("B05FBE8F-1014-4DDB-8E43-2C86BAAC7909")> _
   Public Interface IDPFPVerificationResult
    ''' <summary>
    ''' Verified is read to obtain the boolean outcome of a verification.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(1)> _
    ReadOnly Property Verified() As Boolean
  End Interface
End Namespace
