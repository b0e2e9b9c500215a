' Binds the decode functions of the native ActisenseComms.dll so managed code can read decoded
' device data. Most entry points take a connection handle and return an Int32. They fill a
' structure from API_Decode_Datatypes that the caller passes by reference. A few turn a numeric
' code into a display string. ACommsDecode_SetCallback registers a managed delegate that the
' library can call with a data type and a reason. The layout of every structure passed by
' reference must match the native definition, because the library writes straight into that
' memory.
Imports System.Runtime.InteropServices

''' <summary>
''' Each declaration has an empty body because DllImport forwards the call to the named export.
''' ExactSpelling means only that exact name is looked up. SetLastError lets
''' Marshal.GetLastWin32Error report the native error code after a call.
''' </summary>
Module API_Decode

    ''' <summary>
    ''' Takes no handle and reads only the tag structure passed in, such as one filled by
    ''' ACommsDecode_GetTag. It returns an unsigned result rather than the Int32 used by the
    ''' handle-based calls.
    ''' </summary>
    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetAge", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetAge(ByRef DecodeTag As API_Decode_Datatypes.sDecodeTag) As UInteger
    End Function

    ''' <summary>
    ''' With CharSet.Ansi the returned string is marshalled from an ANSI C string. DecodeDetail is
    ''' passed straight through. The three code-name lookups below follow the same pattern but take
    ''' a numeric code instead of a DecodeData_t.
    ''' </summary>
    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetDataTypeName", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetDataTypeName(ByVal DataType As API_Decode_Datatypes.DecodeData_t, ByVal DecodeDetail As API_Decode_Datatypes.DecodeDetail_t) As String
    End Function

    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetUARTBaudCodeName", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetUARTBaudCodeName(ByVal Code As UInteger, ByVal DecodeDetail As API_Decode_Datatypes.DecodeDetail_t) As String
    End Function

    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetCANBaudCodeName", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetCANBaudCodeName(ByVal Code As UInteger, ByVal DecodeDetail As API_Decode_Datatypes.DecodeDetail_t) As String
    End Function

    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetModelIDName", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetModelIDName(ByVal Code As UInteger, ByVal DecodeDetail As API_Decode_Datatypes.DecodeDetail_t) As String
    End Function

    ''' <summary>
    ''' The delegate passed as pFunc must stay referenced from managed code for as long as the
    ''' library may call it. The marshaller does not keep it alive, and a collected delegate would
    ''' leave native code calling freed memory. pUserCallbackData is a 64-bit value passed by value.
    ''' </summary>
    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_SetCallback", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_SetCallback(ByVal handle As Integer, ByVal DataType As API_Decode_Datatypes.DecodeData_t, ByVal pFunc As ACommsDecode_CallbackFunction, ByVal pUserCallbackData As Long) As Integer
    End Function

    ''' <summary>
    ''' This is the signature the library invokes when it calls back. DataType and Reason arrive
    ''' from native code, and the Long the handler returns goes back to the library.
    ''' </summary>
    Public Delegate Function ACommsDecode_CallbackFunction(ByVal pUserCallbackData() As Long, ByVal DataType As API_Decode_Datatypes.DecodeData_t, ByVal Reason As API_Decode_Datatypes.DecodeReason_t) As Long


    ''' <summary>
    ''' DataType chooses which tag is fetched into pTag. The caller passes its own variable by
    ''' reference, and the library writes the fields in place.
    ''' </summary>
    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetTag", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetTag(ByVal Handle As Int32, ByRef pTag As API_Decode_Datatypes.sDecodeTag, ByVal DataType As API_Decode_Datatypes.DecodeData_t) As Int32
    End Function

    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetHardwareInfo", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetHardwareInfo(ByVal Handle As Int32, ByRef pHardInfo As API_Decode_Datatypes.sDecodeHardwareInfo) As Int32
    End Function

    ''' <summary>
    ''' The three port getters share sDecodeArray_u8. One structure type therefore carries baud
    ''' codes, PCodes or duplicate-delete values, depending on which function filled it.
    ''' </summary>
    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetPortBaudCodes", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetPortBaudCodes(ByVal Handle As Int32, ByRef pBaudCodes As API_Decode_Datatypes.sDecodeArray_u8) As Int32
    End Function

    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetPortPCodes", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetPortPCodes(ByVal Handle As Int32, ByRef pPCodes As API_Decode_Datatypes.sDecodeArray_u8) As Int32
    End Function

    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetPortDupDelete", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetPortDupDelete(ByVal Handle As Int32, ByRef pDupDelete As API_Decode_Datatypes.sDecodeArray_u8) As Int32
    End Function

    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetTotalTime", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetTotalTime(ByVal Handle As Int32, ByRef pTotalTime As API_Decode_Datatypes.sDecodeTotalTime) As Int32
    End Function

    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetProductInfoN2K", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetProductInfoN2K(ByVal Handle As Int32, ByRef pProductInfoN2K As API_Decode_Datatypes.sDecodeProductInfoN2K) As Int32
    End Function

    ''' <summary>
    ''' GetCanConfig fills one whole configuration structure. GetCanInfoField, like GetTag, needs a
    ''' DataType to choose the field it returns.
    ''' </summary>
    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetCanConfig", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetCanConfig(ByVal Handle As Int32, ByRef pCanConfig As API_Decode_Datatypes.sDecodeCanConfig) As Int32
    End Function

    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetCanInfoField", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetCanInfoField(ByVal Handle As Int32, ByRef pCanInfoField As API_Decode_Datatypes.sDecodeCanInfoField, ByVal DataType As API_Decode_Datatypes.DecodeData_t) As Int32
    End Function

    ''' <summary>
    ''' The Rx and Tx PGN getters come in pairs: a single-entry form here and a list form below,
    ''' each with its own structure type.
    ''' </summary>
    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetRxPGN", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetRxPGN(ByVal Handle As Int32, ByRef pDecodeRxPGN As API_Decode_Datatypes.sDecodeRxPGN) As Int32
    End Function

    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetTxPGN", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetTxPGN(ByVal Handle As Int32, ByRef pDecodeTxPGN As API_Decode_Datatypes.sDecodeTxPGN) As Int32
    End Function

    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetRxPGNList", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetRxPGNList(ByVal Handle As Int32, ByRef pDecodeRxPGNList As API_Decode_Datatypes.sDecodeRxPGNList) As Int32
    End Function

    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetTxPGNList", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetTxPGNList(ByVal Handle As Int32, ByRef pDecodeTxPGNList As API_Decode_Datatypes.sDecodeTxPGNList) As Int32
    End Function

    ''' <summary>
    ''' Both PGN enable-list calls fill the same sDecodePGNEnableListStatus type, one from the
    ''' activate response and one from the parameters. A caller can therefore reuse one variable for
    ''' either.
    ''' </summary>
    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetActivatePGNEnableListResponse", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetActivatePGNEnableListResponse(ByVal Handle As Int32, ByRef pPGNListStatus As API_Decode_Datatypes.sDecodePGNEnableListStatus) As Int32
    End Function

    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetParamsPGNEnableLists", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetParamsPGNEnableLists(ByVal Handle As Int32, ByRef pPGNListStatus As API_Decode_Datatypes.sDecodePGNEnableListStatus) As Int32
    End Function

    ''' <summary>
    ''' The startup, system and debug profiler getters keep the same handle-plus-structure pattern,
    ''' each with its own structure type.
    ''' </summary>
    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetStartupStatus", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetStartupStatus(ByVal Handle As Int32, ByRef pStartupStatus As API_Decode_Datatypes.sDecodeStartupStatus) As Int32
    End Function

    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetSystemStatus", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetSystemStatus(ByVal Handle As Int32, ByRef pSystemStatus As API_Decode_Datatypes.sDecodeSystemStatus) As Int32
    End Function

    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsDecode_GetDbgTimeProfiler", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsDecode_GetDbgTimeProfiler(ByVal Handle As Int32, ByRef pTimeProfile As API_Decode_Datatypes.sDbgTimeProfiler) As Int32
    End Function

End Module
