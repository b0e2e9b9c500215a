Imports System.Runtime.InteropServices

Public Module NMEA2000_Datatypes
    Private Const cN2KMaxDataLen As Integer = 1786

    ''' <summary>
    ''' One NMEA 2000 message as the gateway DLL reads and writes it. Data marshals as a fixed
    ''' 1786-byte block, the buffer the PGN builders ReDim 0 To 1785; only Length bytes carry data.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure sN2KMsg
        Public Timestamp As Integer
        Public PGN As Integer
        Public Priority As Byte
        Public SrcAddr As Byte
        Public DestAddr As Byte
        Public Length As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cN2KMaxDataLen)> Public Data() As Byte
    End Structure

End Module
