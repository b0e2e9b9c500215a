' Declares the message type codes and the sequentially laid-out structures used to marshal decoded
' device responses between managed code and unmanaged memory. Each response structure opens with
' an sDecodeTag whose DataType field holds a DecodeData_t code, so the leading bytes of any of
' them can be read as a tag before the full layout is chosen. Fixed-length arrays are embedded
' inline through ByValArray attributes sized from the private constants. This makes every
' structure's byte size constant whatever its count fields say. sDecodeIndiPercent,
' sDecodeUniPercent and sTimeProfile carry no tag and appear here as array elements inside other
' structures.
Imports System.Runtime.InteropServices

Module API_Decode_Datatypes
    ''' <summary>
    ''' Private, so these channel numbers are visible only inside this module and are not part of
    ''' any marshaled layout.
    ''' </summary>
    Private Const NG_CHAN_CAN As Integer = 0
    Private Const NG_CHAN_SERIAL As Integer = 1

    ''' <summary>
    ''' Base sizes for the inline arrays; each SizeConst below is derived from one of these, e.g.
    ''' 223 - 1 = 222 bytes in sDecodeArray_u8, 64 - 1 = 63 words in sDecodeArray_u32 and 70 + 1 =
    ''' 71 bytes in sDecodeCanInfoField.
    ''' </summary>
    Private Const ddMAXDATAu8_n As Integer = 223
    Private Const ddMAXDATAu32_n As Integer = 64
    Private Const ddMaxManStr_n As Integer = 33
    Private Const cCANNameLen As Integer = 8
    Private Const cCANInfoFieldMaxLen As Integer = 70
    Private Const cCANInfo1FieldMaxLen As Integer = 70
    Private Const cCANInfo2FieldMaxLen As Integer = 70
    Private Const cCANInfo3FieldMaxLen As Integer = 38
    ''' <summary>
    ''' ddMaxPGNListSize - 1 gives 54 slots for every PGN list array, and the three APIDECODE limits
    ''' likewise give 15 Indi, 7 Uni and 7 profile slots.
    ''' </summary>
    Private Const ddMaxPGNListSize As Integer = 55
    Private Const APIDECODE_maxnIndi As Integer = 16
    Private Const APIDECODE_maxnUni As Integer = 8
    Private Const APIDECODE_maxnTProfile As Integer = 8

    ''' <summary>
    ''' Codes carried in sDecodeTag.DataType, with Integer as the underlying type. A member without
    ''' an explicit value is one more than the member before it, so ddParamsPGNEnableLists is
    ''' &amp;HA04D, ddConfirmSoftwareReset is &amp;HA0F3 and ddLastEnum is &amp;HA221; inserting a
    ''' member inside a run shifts every later value in that run.
    ''' </summary>
    Public Enum DecodeData_t
        ''' <summary>
        ''' ddReBoot is the only code here that lies outside the &amp;HA000 to &amp;HAFFF range.
        ''' </summary>
        ddReBoot = &H11FF
        ddReInitMainApp = &HA000

        ddCommitToEEPROM                ' = &HA001,
        ddCommitToFlash                 ' = &HA002,
        ddHardwareInfo = &HA010         ' = &HA010,
        ddPortBaudCfg = &HA012          ' = &HA012,
        ddPortPCodeCfg                  ' = &HA013,
        ddPortDupDelete                 ' = &HA014,
        ddTotalTime                     ' = &HA015,

        ddProductInfoN2K = &HA041

        ddCANConfig = &HA042            '        Message 0xA042X

        ddCANInfoField1
        ddCANInfoField2
        ddCANInfoField3

        ''' <summary>
        ''' Continues the run from ddCANConfig: the three info fields take &amp;HA043 to &amp;HA045,
        ''' so this is &amp;HA046 and ddEnableTxPGN is &amp;HA047.
        ''' </summary>
        ddEnableRxPGN

        ddEnableTxPGN
        ddRxPGNEnableList

        ddTxPGNEnableList
        ddDeletePGNEnableList
        ddActivatePGNEnableLists
        ddDefaultPGNEnableList
        ddParamsPGNEnableLists

        ddStartupStatus = &HA0F0
        ddErrorReport                   ' = &HA0F1,
        ddSystemStatus                  ' = &HA0F2,
        ddConfirmSoftwareReset

        ddDebugText = &HA200
        ''' <summary>
        ''' &amp;HA201 and &amp;HA202, counting on from ddDebugText.
        ''' </summary>
        ddDebugValueU32
        ddDebugValueS32

        ddDebugTimeProfiler = &HA220
        ''' <summary>
        ''' Evaluates to &amp;HA221, one above ddDebugTimeProfiler.
        ''' </summary>
        ddLastEnum
    End Enum

    ''' <summary>
    ''' Values 0 to 3 by implicit increment, so ddNameMax equals the count of the three levels
    ''' before it.
    ''' </summary>
    Public Enum DecodeDetail_t
        ddNameBrief = 0                 ' = &H0,
        ddNameFull                      ' = &H1,
        ddNameDetailed                  ' = &H2,
        ddNameMax                       ' = &H3
    End Enum

    ''' <summary>
    ''' drDecodeTimeout is 1 and drDecodeDataInvalid is 2, counting on from the explicit zero.
    ''' </summary>
    Public Enum DecodeReason_t
        drDecodeDataArrived = &H0
        drDecodeTimeout
        drDecodeDataInvalid
    End Enum

    '   Note: NUM_CHAN= 1 since bootcan2 use default can msg filtering for all can channels.
    '  Note: this is significantly less than the actual maximum number of ports supported by
    ' the hardware (16 ports for ALIT testbench, 8 ports for Inline modules).
    ' This saves memory and decode errors when testing other modules (ref. P0500 requirements).
    ' NOTE: Must match NUM_PORTS in BOOT_CAN2.H
    Public Enum NumPorts_t
        ''' <summary>
        ''' ddNGWNUMPORTS and ddNGTNUMPORTS share the value 2, so converting 2 back to a name cannot
        ''' tell them apart and a comparison against either matches both; ddMAXNUMPORTS is 16.
        ''' </summary>
        ddNGWNUMPORTS = &H2
        ddNGTNUMPORTS = &H2
        ddMAXNUMPORTS = &H10
    End Enum

    ''' <summary>
    ''' Sequential layout keeps fields in declaration order; Profile is inlined as 7 sTimeProfile
    ''' records of 24 bytes each, giving 168 bytes after the 24-byte tag and the 4-byte nProfile.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure sDbgTimeProfiler
        Public Tag As sDecodeTag
        Public nProfile As UInteger
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=APIDECODE_maxnTProfile - 1)>
        Public Profile() As sTimeProfile
    End Structure

    ''' <summary>
    ''' Data always marshals 63 UInteger slots regardless of nData, and reading the structure from
    ''' unmanaged memory fills the array with exactly that many elements.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure sDecodeArray_u32
        Public Tag As sDecodeTag
        Public nData As UInteger
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=ddMAXDATAu32_n - 1)>
        Public Data() As UInteger
    End Structure

    ''' <summary>
    ''' Data is a fixed 222-byte block after the tag and nData, so the fields take 24 + 4 + 222 =
    ''' 250 bytes, padded to 252 for 4-byte alignment.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure sDecodeArray_u8
        Public Tag As sDecodeTag
        Public nData As UInteger
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=ddMAXDATAu8_n - 1)>
        Public Data() As Byte
    End Structure

    ''' <summary>
    ''' No padding is needed: the byte fields and the 8-byte CANName fill offsets 24 to 35 after the
    ''' tag, for 36 bytes in total.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure sDecodeCanConfig
        Public Tag As sDecodeTag
        Public PreferredAddress As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cCANNameLen)>
        Public CANName() As Byte
        Public PreviousSrcAddress As Byte
        Public CurrentSrcAddress As Byte
        Public AddressClaimStatus As Byte
    End Structure

    ''' <summary>
    ''' The text buffer is always 71 bytes (70 + 1); Size is a separate byte field and does not
    ''' change the buffer length.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure sDecodeCanInfoField
        Public Tag As sDecodeTag
        Public Type As Byte
        Public Size As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cCANInfoFieldMaxLen + 1)>
        Public [String]() As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure sDecodeHardwareInfo
        Public Tag As sDecodeTag
        Public BootloaderSoftwareVersion As UInteger
        Public BootloaderDate As sExcelDate
        Public BootloaderTime As sExcelTime

        Public FirmwareSoftwareVersion As UInteger
        Public FirmwareDate As sExcelDate
        Public FirmwareTime As sExcelTime

        Public HardwareVersion As UInteger
        Public TotalOperatingTime As UInteger       ' @@
        Public TotalOperatingTimeX As sExcelTime

        Public ModelSubID As UInteger
        Public ModeID As UInteger                  ' @@ dual port with or without Nmea0183 and NMEA2000
    End Structure

   
    ''' <summary>
    ''' Six single-byte fields with byte alignment, so each element occupies 6 bytes inside
    ''' sDecodeSystemStatus.Indi.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure sDecodeIndiPercent
        Public RxBandwidth As Byte
        Public RxLoad As Byte
        Public RxFiltered As Byte
        Public RxDropped As Byte
        Public TxBandwidth As Byte
        Public TxLoad As Byte
    End Structure

    ''' <summary>
    ''' The six UShort fields sit at offsets 24 to 35 and the status byte at 36, and three trailing
    ''' padding bytes round the structure to 40.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure sDecodePGNEnableListStatus
        Public Tag As sDecodeTag
        Public RealRxPGNListSize As UShort
        Public RealRxPGNListCapacity As UShort
        Public VirtualRxPGNListSize As UShort
        Public VirtualRxPGNListCapacity As UShort
        Public TxPGNListSize As UShort
        Public TxPGNListCapacity As UShort
        Public ListHardwareSyncStatus As Byte
    End Structure

    ''' <summary>
    ''' Byte arrays need no alignment, so the four 32-byte text buffers (33 - 1) start at offset 30
    ''' straight after LEN; LEN is a separate field and does not resize them.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure sDecodeProductInfoN2K
        Public Tag As sDecodeTag
        Public Version As UShort
        Public ProductCode As UShort
        Public CertLevel As Byte
        Public LEN As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=ddMaxManStr_n - 1)>
        Public ManModelIDStr() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=ddMaxManStr_n - 1)>
        Public ManSoftwareVersionStr() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=ddMaxManStr_n - 1)>
        Public ManHardwareVersionStr() As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=ddMaxManStr_n - 1)>
        Public ManSerialCodeStr() As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure sDecodeRxPGN
        Public Tag As sDecodeTag
        Public PGN As UInteger
        Public Enable As PGNEnable_t
        Public Mask As UInteger
    End Structure

    ''' <summary>
    ''' PGN and Mask each hold 54 UInteger slots placed back to back, so Mask begins 216 bytes after
    ''' PGN.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure sDecodeRxPGNList
        Public Tag As sDecodeTag
        Public Size As UInteger
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=ddMaxPGNListSize - 1)>
        Public PGN() As UInteger
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=ddMaxPGNListSize - 1)>
        Public Mask() As UInteger
    End Structure

    ''' <summary>
    ''' With default packing two padding bytes follow FirmwareVersion at offset 24, so ResetStatus
    ''' lands at offset 28 and the structure is 32 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure sDecodeStartupStatus
        Public Tag As sDecodeTag
        Public FirmwareVersion As UShort
        Public ResetStatus As UInteger
    End Structure

    ''' <summary>
    ''' Indi takes 15 x 6 = 90 bytes from offset 28 to 118, two padding bytes then align nUni to
    ''' 120, and Uni's 7 x 4 = 28 bytes run from 124, for 152 bytes in all; nIndi and nUni do not
    ''' change these slot counts.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure sDecodeSystemStatus
        Public Tag As sDecodeTag
        Public nIndi As UInteger
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=APIDECODE_maxnIndi - 1)>
        Public Indi() As sDecodeIndiPercent
        Public nUni As UInteger
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=APIDECODE_maxnUni - 1)>
        Public Uni() As sDecodeUniPercent
    End Structure

    ''' <summary>
    ''' Six 4-byte fields make 24 bytes, with DataType marshaled as the Integer underlying
    ''' DecodeData_t; every tagged structure in this module places it at offset 0.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure sDecodeTag
        Public ResponseTime As UInteger
        Public PCTickCount As UInteger
        Public [Error] As Integer
        Public Serial As UInteger
        Public ModelID As UInteger              '   @@
        Public DataType As DecodeData_t
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure sDecodeTotalTime
        Public Tag As sDecodeTag
        Public Valid As UInteger
        Public Time As UInteger
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure sDecodeTxPGN
        Public Tag As sDecodeTag
        Public PGN As UInteger
        Public Enable As PGNEnable_t
        Public Rate As UInteger
        Public Timeout As UInteger
        Public Priority As UInteger
    End Structure

    ''' <summary>
    ''' Four arrays of 54 UInteger slots, 216 bytes apiece, follow Size consecutively, so index i
    ''' sits at the same relative position in each.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure sDecodeTxPGNList
        Public Tag As sDecodeTag
        Public Size As UInteger
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=ddMaxPGNListSize - 1)>
        Public PGN() As UInteger
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=ddMaxPGNListSize - 1)>
        Public Rate() As UInteger
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=ddMaxPGNListSize - 1)>
        Public Timeout() As UInteger
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=ddMaxPGNListSize - 1)>
        Public Priority() As UInteger
    End Structure

    ''' <summary>
    ''' Four bytes with byte alignment, so each Uni element in sDecodeSystemStatus takes 4 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure sDecodeUniPercent
        Public Bandwidth As Byte
        Public Deleted As Byte
        Public BufferLoading As Byte
        Public PointerLoading As Byte
    End Structure

    ''' <summary>
    ''' Three UInteger counters then three Single values, 24 bytes with no padding.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure sTimeProfile
        Public MaxDuration As UInteger
        Public AccumDuration As UInteger
        Public InstanceCount As UInteger
        Public Period As Single             ' @@
        Public PercentDuration As Single    ' @@
        Public AverageDuration As Single    ' @@
    End Structure

End Module
