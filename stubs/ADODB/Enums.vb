' Stand-in for the ADODB enumerations (Microsoft ActiveX Data Objects) that the program names.
Namespace ADODB
    Public Enum CursorTypeEnum
        adOpenUnspecified = -1
        adOpenForwardOnly = 0
        adOpenKeyset = 1
        adOpenDynamic = 2
        adOpenStatic = 3
    End Enum

    Public Enum LockTypeEnum
        adLockUnspecified = -1
        adLockReadOnly = 1
        adLockOptimistic = 3
    End Enum

    Public Enum CursorLocationEnum
        adUseServer = 2
    End Enum

    Public Enum CommandTypeEnum
        adCmdText = 1
    End Enum

    Public Enum ParameterDirectionEnum
        adParamInput = 1
    End Enum

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Enum BookmarkEnum
        adBookmarkCurrent = 0
    End Enum

    ' The types that Field.Type reports for the column types that the database uses.
    Public Enum DataTypeEnum
        adSmallInt = 2
        adInteger = 3
        adDouble = 5
        adDate = 7
        adBoolean = 11
        adVariant = 12
        adNumeric = 131
        adVarWChar = 202
        adLongVarWChar = 203
    End Enum
End Namespace
