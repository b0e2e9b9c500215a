Option Explicit On
Option Strict On

''' <summary>
''' A delegate given to ACommsBST_SetRxCallback must stay referenced from managed code for as long
''' as the DLL may call it, because the marshaller does not keep it alive. ActisenseComms.dll is
''' loaded on the first call, so a missing DLL fails there, not at startup.
''' </summary>
Friend Module API_BST

    ' CallBack function prototype
    Public Delegate Function ACommsBST_CallbackFunction(ByVal p As Int64()) As Int64

    ' The following API functions provide the core communications with an Actisense Network and BST-95 compatible 
    ' devices. 

    ' Writes the contents of the BST message array to the designated communications port.
    Public Declare Function ACommsBST_Write Lib "ActisenseComms.dll" (ByVal Handle As Integer, ByRef msg As BSTDatatypes.sBSTMsg) As Integer

    ' Reads the first message waiting in the BST reception circular buffer.
    Public Declare Function ACommsBST_Read Lib "ActisenseComms.dll" (ByVal Handle As Integer, ByRef msg As BSTDatatypes.sBSTMsg) As Integer

    ' Returns the approximate number of BST messages available in the BST reception circular buffer.
    Public Declare Function ACommsBST_GetRxQSize Lib "ActisenseComms.dll" (ByVal Handle As Integer, ByRef BufferSize As UInteger) As Integer

    ' Flushes (empties) the BST message reception circular buffer 
    Public Declare Function ACommsBST_FlushRx Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer

    ' Flushes (empties) the BST message transmit circular buffer 
    Public Declare Function ACommsBST_FlushTx Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer

    ' Sets a callback function for a specific BST message event.
    Public Declare Function ACommsBST_SetRxCallback Lib "ActisenseComms.dll" (ByVal Handle As Integer, ByVal pFunc As ACommsBST_CallbackFunction, ByVal p As IntPtr) As Integer


End Module
