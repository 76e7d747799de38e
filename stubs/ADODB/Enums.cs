// Stand-in for ADO's enumerations, with ADO's own numeric values (callers pass the numbers too).
namespace ADODB
{
    public enum DataTypeEnum
    {
        adEmpty = 0, adSmallInt = 2, adInteger = 3, adSingle = 4, adDouble = 5, adCurrency = 6, adDate = 7,
        adBSTR = 8, adBoolean = 11, adVariant = 12, adDecimal = 14, adTinyInt = 16, adUnsignedTinyInt = 17,
        adUnsignedSmallInt = 18, adUnsignedInt = 19, adBigInt = 20, adUnsignedBigInt = 21, adFileTime = 64, adGUID = 72,
        adBinary = 128, adChar = 129, adWChar = 130, adNumeric = 131, adDBDate = 133, adDBTime = 134,
        adDBTimeStamp = 135, adVarNumeric = 139, adVarChar = 200, adLongVarChar = 201, adVarWChar = 202, adLongVarWChar = 203,
        adVarBinary = 204, adLongVarBinary = 205,
    }

    public enum FieldAttributeEnum
    {
        adFldUnspecified = -1, adFldMayDefer = 2, adFldUpdatable = 4, adFldUnknownUpdatable = 8, adFldFixed = 16,
        adFldIsNullable = 32, adFldMayBeNull = 64, adFldLong = 128,
    }

    public enum ParameterDirectionEnum
    {
        adParamUnknown = 0, adParamInput = 1, adParamOutput = 2, adParamInputOutput = 3, adParamReturnValue = 4,
    }

    public enum CommandTypeEnum
    {
        adCmdUnspecified = -1, adCmdText = 1, adCmdTable = 2, adCmdStoredProc = 4, adCmdUnknown = 8, adCmdFile = 256, adCmdTableDirect = 512,
    }

    public enum CursorLocationEnum
    {
        adUseNone = 1, adUseServer = 2, adUseClient = 3,
    }

    public enum CursorTypeEnum
    {
        adOpenUnspecified = -1, adOpenForwardOnly = 0, adOpenKeyset = 1, adOpenDynamic = 2, adOpenStatic = 3,
    }

    public enum LockTypeEnum
    {
        adLockUnspecified = -1, adLockReadOnly = 1, adLockPessimistic = 2, adLockOptimistic = 3, adLockBatchOptimistic = 4,
    }

    public enum StringFormatEnum
    {
        adClipString = 2,
    }

    public enum SearchDirectionEnum
    {
        adSearchBackward = -1, adSearchForward = 1,
    }

    public enum AffectEnum
    {
        adAffectCurrent = 1, adAffectGroup = 2, adAffectAll = 3,
    }

    public enum ObjectStateEnum
    {
        adStateClosed = 0, adStateOpen = 1,
    }
}
