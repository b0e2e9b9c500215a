Option Explicit On
Option Strict On

Friend Module API_CommsLog

    ' ACommsLog_Enable( handle, filestem, enable ) 
    ' - handle   : Comms connection handle
    ' - filestem : Logfile name stem that will have date, time and suffix appended before it is created
    ' - enable   : Bit mask enabling logging of BST messaging
    Public Declare Function ACommsLog_Enable Lib "ActisenseComms.dll" (ByVal Handle As Integer, ByVal FileStem As String, ByVal EnableMask As UInteger) As Integer

    '-------------------------------------------------------------------------------
    ' Masks to be used when enabling logging
    '-------------------------------------------------------------------------------
    Public Enum APICOMMS_LOGMASKS As Integer
        ''' <summary>
        ''' Bit flags that combine with Or: COMMSLOG_EBL_RX Or COMMSLOG_EBL_TX gives &amp;H3,
        ''' logging both directions. Cast to UInteger for ACommsLog_Enable, since Option Strict
        ''' rejects the implicit conversion.
        ''' </summary>
        COMMSLOG_EBL_RX = &H1    'Log received BST-95 messages
        COMMSLOG_EBL_TX = &H2    'Log transmitted BST-95 messages
    End Enum


End Module
