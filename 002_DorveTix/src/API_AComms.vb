' Declares entry points into a native communications DLL and the structure used to receive
' serial-port enumeration results. ACommsCreate returns a new handle through its ByRef argument.
' Open, Close and Destroy then take that handle by value, so a handle must be created before any
' of them is called.
Imports System.Runtime.InteropServices
Module API_AComms

    Private Const ACOMMS_INVALID_HANDLE As Integer = &H0
    Private Const MAXPORTS As Integer = 256

    Enum PortEnumStatus_t
        ACPES_Available
        ACPES_Unavailable
        ACPES_Open
    End Enum

    ''' <summary>
    ''' Ports and PortStatus are marshalled inline as fixed blocks of MAXPORTS elements. Both arrays
    ''' should therefore be allocated with exactly MAXPORTS entries before the structure is passed
    ''' ByRef.
    ''' </summary>
    Structure sPortEnum
        Dim Size As UInt32
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=MAXPORTS)> _
        Dim Ports As UInt32()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=MAXPORTS)> _
        Dim PortStatus As PortEnumStatus_t()
    End Structure


    Public Declare Function ACommsCreate Lib "ActisenseComms.dll" Alias "ACommsCreate" (ByRef pHandle As Integer) As Integer


    Public Declare Function ACommsDestroy Lib "ActisenseComms.dll" Alias "ACommsDestroy" (ByVal Handle As Integer) As Integer

    Public Declare Function ACommsDestroyAll Lib "ActisenseComms.dll" Alias "ACommsDestroyAll" () As Integer


    Public Declare Function ACommsOpen Lib "ActisenseComms.dll" Alias "ACommsOpen" (ByVal Handle As Integer, ByVal PortNumber As Integer, ByVal Baudrate As Integer) As Integer

    Public Declare Function ACommsClose Lib "ActisenseComms.dll" Alias "ACommsClose" (ByVal Handle As Integer) As Integer


    Public Declare Function ACommsEnumerateSerialPorts Lib "ActisenseComms.dll" Alias "ACommsEnumerateSerialPorts" (ByRef PortEnum As sPortEnum) As Integer

    ''' <summary>
    ''' Because the return type is String, the marshaller turns the native return value into a
    ''' managed string for the given port number.
    ''' </summary>
    Public Declare Function ACommsEnumerateSerialPortsGetName Lib "ActisenseComms.dll" Alias "ACommsEnumerateSerialPortsGetName" (ByVal PortNum As UInteger) As String

End Module
