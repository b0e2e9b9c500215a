' Holds one BST message as a timestamp, ID, length and a fixed 234-byte payload that marshals
' inline.
Imports System.Runtime.InteropServices

Module BSTDatatypes
    Private Const cBSTType1MaxLen As Integer = 234

    Public Structure sBSTMsg
        Public Timestamp As UInteger
        Public ID As UInteger
        Public Length As UInteger
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=cBSTType1MaxLen)> Public Data() As Byte
    End Structure


  
End Module
