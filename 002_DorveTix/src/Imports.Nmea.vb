' Binds the NMEA 2000 message calls of ActisenseComms.dll. It writes and reads single sN2KMsg
' structures by reference through a connection handle. It also reports the receive queue size
' through a ByRef UInt32, flushes either queue, and registers a receive callback. A caller can
' poll with ACommsN2K_GetRxQSize and ACommsN2K_Read, or be called back instead.
Imports System.Runtime.InteropServices

Module API_NMEA2000

    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsN2K_Write", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsN2K_Write(ByVal Handle As Int32, ByRef msg As NMEA2000_Datatypes.sN2KMsg) As Int32
    End Function

    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsN2K_Read", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsN2K_Read(ByVal Handle As Int32, ByRef msg As NMEA2000_Datatypes.sN2KMsg) As Int32
    End Function

    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsN2K_GetRxQSize", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsN2K_GetRxQSize(ByVal Handle As Int32, ByRef BufferSize As UInt32) As Int32
    End Function

    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsN2K_FlushRx", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsN2K_FlushRx(ByVal Handle As Int32) As Int32
    End Function

    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsN2K_FlushTx", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsN2K_FlushTx(ByVal Handle As Int32) As Int32
    End Function

    ''' <summary>
    ''' The delegate passed as pFunc has to stay referenced from managed code for as long as the
    ''' library may invoke it. p is a pointer-sized value handed to the library.
    ''' </summary>
    <DllImport("ActisenseComms.dll", CharSet:=CharSet.Ansi, EntryPoint:="ACommsN2K_SetRxCallback", ExactSpelling:=True, SetLastError:=True)> _
    Public Function ACommsN2K_SetRxCallback(ByVal Handle As Int32, ByVal pFunc As ACommsN2K_CallbackFunction, ByVal p As IntPtr) As Int32
    End Function

    Public Delegate Function ACommsN2K_CallbackFunction(ByVal p() As Long) As Long

End Module
