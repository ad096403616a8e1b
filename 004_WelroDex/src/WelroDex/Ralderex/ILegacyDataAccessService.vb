' Declares a WCF service contract with two lookups against legacy tables: one returns a single
' record for a FindRecordRequest, the other a set of records for a FindRecordsRequest. Each
' operation lists the typed faults its service may send in place of a reply. A caller can
' therefore catch FaultException of a given fault type and tell a bad conversion, a bad key, an
' unknown table or a missing record apart. Both operations share most fault types, and only the
' multi-record lookup adds one for an oversized result.
Imports System.ServiceModel
Namespace WelroDex.Ralderex

''' <summary>
''' ConfigurationName is the contract name that a client endpoint's configuration must give, so
''' changing one means changing the other.
''' </summary>
<ServiceContractAttribute(ConfigurationName:="Ralderex.ILegacyDataAccessService"), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
Public Interface ILegacyDataAccessService

    ''' <summary>
    ''' Action and ReplyAction name the request and reply messages, and the reply is the request
    ''' action with Response appended. Each fault's Action is the operation's action followed by the
    ''' fault's description. Its Name is that description with spaces and commas encoded as _x0020_
    ''' and _x002C_. These strings are part of the contract and must stay as the service sends them.
    ''' The action fault's text lists the seven accepted find actions, and the subkey fault requires
    ''' key fields to be given contiguously.
    ''' </summary>
    <OperationContractAttribute(Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecord", ReplyAction:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordResponse"), _
     FaultContractAttribute(GetType(InvalidDateTimeConversionFault), Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordInvalid Date Time Conversion", Name:="Invalid_x0020_Date_x0020_Time_x0020_Conversion"), _
     FaultContractAttribute(GetType(RecordNotFoundFault), Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordRecord Not Found", Name:="Record_x0020_Not_x0020_Found"), _
     FaultContractAttribute(GetType(InvalidDecimalNumberConversionFault), Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordInvalid Decimal Number Conversion", Name:="Invalid_x0020_Decimal_x0020_Number_x0020_Conversion"), _
     FaultContractAttribute(GetType(InvalidIntegerNumberConversionFault), Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordInvalid Integer Number Conversion", Name:="Invalid_x0020_Integer_x0020_Number_x0020_Conversion"), _
     FaultContractAttribute(GetType(InvalidKeyNumberFault), Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordInvalid Key Number", Name:="Invalid_x0020_Key_x0020_Number"), _
     FaultContractAttribute(GetType(InvalidActionFault), Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordInvalid Action - Valid values are FindEqual, FindGreaterThan, FindGreaterThanOrEqual, FindLessThan, FindLessThanOrEqual, FindFirst or FindLast", Name:="Invalid_x0020_Action_x0020_-_x0020_Valid_x0020_values_x0020_are_x0020_FindEqual_x002C__x0020_FindGreaterThan_x002C__x0020_FindGreaterThanOrEqual_x002C__x0020_FindLessThan_x002C__x0020_FindLessThanOrEqual_x002C__x0020_FindFirst_x0020_or_x0020_FindLast"), _
     FaultContractAttribute(GetType(InvalidGuidConversionFault), Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordInvalid GUID Conversion", Name:="Invalid_x0020_GUID_x0020_Conversion"), _
     FaultContractAttribute(GetType(UnknownTableFault), Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordUnknown Table", Name:="Unknown_x0020_Table"), _
     FaultContractAttribute(GetType(LegacyDatabaseFault), Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordLegacyDatabaseFault", Name:="LegacyDatabaseFault"), _
     FaultContractAttribute(GetType(MissingSubkeyFieldFault), Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordMissing Sub Key Field, key fields are not contiguous", Name:="Missing_x0020_Sub_x0020_Key_x0020_Field_x002C__x0020_key_x0020_fields_x0020_are_x0020_not_x0020_contiguous")> _
    Function LegacyFindRecord(ByVal FindRequest As FindRecordRequest) As FindRecordResponse

    ''' <summary>
    ''' Declares the same faults as the single-record lookup, in a different order that has no
    ''' effect on the contract. It also adds MaximumReturnSizeExceededFault for a result larger than
    ''' the service allows. Every Action here carries the LegacyFindRecords operation name. Each
    ''' fault's Action therefore differs from its single-record counterpart even where the Name is
    ''' identical.
    ''' </summary>
    <OperationContractAttribute(Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecords", ReplyAction:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordsResponse"), _
     FaultContractAttribute(GetType(InvalidDateTimeConversionFault), Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordsInvalid Date Time Conversion", Name:="Invalid_x0020_Date_x0020_Time_x0020_Conversion"), _
     FaultContractAttribute(GetType(InvalidDecimalNumberConversionFault), Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordsInvalid Decimal Number Conversion", Name:="Invalid_x0020_Decimal_x0020_Number_x0020_Conversion"), _
     FaultContractAttribute(GetType(InvalidKeyNumberFault), Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordsInvalid Key Number", Name:="Invalid_x0020_Key_x0020_Number"), _
     FaultContractAttribute(GetType(InvalidActionFault), Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordsInvalid Action - Valid values are FindEqual, FindGreaterThan, FindGreaterThanOrEqual, FindLessThan, FindLessThanOrEqual, FindFirst or FindLast", Name:="Invalid_x0020_Action_x0020_-_x0020_Valid_x0020_values_x0020_are_x0020_FindEqual_x002C__x0020_FindGreaterThan_x002C__x0020_FindGreaterThanOrEqual_x002C__x0020_FindLessThan_x002C__x0020_FindLessThanOrEqual_x002C__x0020_FindFirst_x0020_or_x0020_FindLast"), _
     FaultContractAttribute(GetType(InvalidGuidConversionFault), Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordsInvalid GUID Conversion", Name:="Invalid_x0020_GUID_x0020_Conversion"), _
     FaultContractAttribute(GetType(RecordNotFoundFault), Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordsRecord Not Found", Name:="Record_x0020_Not_x0020_Found"), _
     FaultContractAttribute(GetType(MaximumReturnSizeExceededFault), Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordsMaximum Return Size Exceeded", Name:="Maximum_x0020_Return_x0020_Size_x0020_Exceeded"), _
     FaultContractAttribute(GetType(UnknownTableFault), Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordsUnknown Table", Name:="Unknown_x0020_Table"), _
     FaultContractAttribute(GetType(MissingSubkeyFieldFault), Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordsMissing Sub Key Field, key fields are not contiguous", Name:="Missing_x0020_Sub_x0020_Key_x0020_Field_x002C__x0020_key_x0020_fields_x0020_are_x0020_not_x0020_contiguous"), _
     FaultContractAttribute(GetType(InvalidIntegerNumberConversionFault), Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordsInvalid Integer Number Conversion", Name:="Invalid_x0020_Integer_x0020_Number_x0020_Conversion"), _
     FaultContractAttribute(GetType(LegacyDatabaseFault), Action:="http://tempuri.org/ILegacyDataAccessService/LegacyFindRecordsLegacyDatabaseFault", Name:="LegacyDatabaseFault")> _
    Function LegacyFindRecords(ByVal FindRequest As FindRecordsRequest) As FindRecordsResponse

End Interface
End Namespace
