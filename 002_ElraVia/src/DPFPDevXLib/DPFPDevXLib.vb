' Declares the COM types used to drive a capture object: a priority enum, a capture interface with
' StartCapture, StopCapture and Priority, and a completion callback that receives a reader serial
' number and a sample. Each type carries its COM identity, so the runtime can treat it as
' equivalent to matching declarations elsewhere.
Option Strict Off
Option Explicit On


Namespace DPFPDevXLib

	''' <summary>
	''' These values cross COM as raw integers, so they must stay 0, 1 and 2 as declared.
	''' </summary>
	<System.Runtime.InteropServices.TypeIdentifier("bcdef2d4-f788-4a38-b0c2-c97b3f9fb791", "DPFPDevXLib.DPFPCapturePriorityEnum")> _
	Public Enum DPFPCapturePriorityEnum As Integer
     CapturePriorityLow = 0
     CapturePriorityNormal = 1
     CapturePriorityHigh = 2
  End Enum

   <System.Runtime.InteropServices.ComImport(),  _
   System.Runtime.InteropServices.Guid("4984B820-7BA4-41D2-901B-3E98B91BEFD6"), _
   System.Runtime.InteropServices.TypeIdentifier()> _
   Public Interface IDPFPCapture
    <System.Runtime.InteropServices.DispId(1)> _
    Sub StartCapture()
    <System.Runtime.InteropServices.DispId(2)> _
    Sub StopCapture()
    ''' <summary>
    ''' Priority is bound to dispatch ID 4, which must match the COM object's own ID for this
    ''' property.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(4)> _
    Property Priority() As DPFPCapturePriorityEnum

   End Interface

   ''' <summary>
   ''' The sample is marshalled as an untyped IDispatch object and the serial number as a BStr, so
   ''' the sample's members can only be reached through late binding, which Option Strict Off
   ''' allows.
   ''' </summary>
   <System.Runtime.InteropServices.TypeIdentifier("bcdef2d4-f788-4a38-b0c2-c97b3f9fb791", "DPFPDevXLib._IDPFPCaptureEvents_OnCompleteEventHandler")> _
   Public Delegate Sub _IDPFPCaptureEvents_OnCompleteEventHandler(<System.Runtime.InteropServices.In(),  _
          System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)> ByVal ReaderSerNum As String, _
   <System.Runtime.InteropServices.In(), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> ByVal pSample As Object)
End Namespace
