Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices

''' <summary>
''' Each function here takes the comms connection handle first and returns an Integer from the DLL.
''' The Get functions take no output argument, so their data cannot come back through the call; it
''' arrives as the separate response named in their comments. Declare without a character-set
''' keyword marshals strings as ANSI.
''' </summary>
Friend Module API_Command
    '---------------------------------------------------------------------------
    '
    ' COMMAND PROTOCOL APPLICATION PROGRAMMING INTERFACE (API)
    '
    ' For details of messaging and operation of these functions, refer to the relevant Actisense 
    ' document referred to as API_AI0011 for NDC-1 or NGX-1
    '
    '---------------------------------------------------------------------------
    '
    ' COMMAND STREAM SELECTION
    '
    ' Actisense network devices support several message protocols and each is selected by using the 
    ' ACommsCommand_SetStream function.
    '
    ' This applies only to network devices connected to a CPU using Actisense BSt-95 protocol. It is ignored 
    ' when the devices are connected to PC / Mac Software via USB when using Actisense protocols

    ' These enumerations provide each one of the different protocols support by network devices 
    ' and is selected or enabled when sending messages using this interface.
    Public Enum stream_t As Integer
        ''' <summary>
        ''' These numbers are passed as Integer straight to the DLL, so they must keep these exact
        ''' values.
        ''' </summary>
        COMMANDSTREAM_BST = 0
        COMMANDSTREAM_NMEA0183 = 1
        COMMANDSTREAM_NMEA2000 = 2
    End Enum

    '   Selects the messaging protocol used to send all commands
    Public Declare Function ACommsCommand_SetStream Lib "ActisenseComms.dll" (ByVal Handle As Integer, ByVal Stream As API_Command.stream_t) As Integer

    '-------------------------------------------------------------------------------------------------------
    ' Sets the 'N2K address' of all the devices connected to the controlling CPU device.  A maximum of 2 
    ' devices can be connected to an Actisense Network. The NDC-1 used N2K as the primary address and the 
    ' NGX-1 network uses N2K as the secondary address of an Actisense Network.
    '       Set the N2kAddress used when controlling the CPU.
    '       This command is used to set the 'primary BST address' to be used when communicating 
    '       with the CPU device.
    Public Declare Function ACommsCommand_SetN2KAddress Lib "ActisenseComms.dll" (ByVal Handle As Integer, ByVal N2KAddress As Byte) As Integer

    ' Standard command to reboot the controlling CPU during debugging etc
    Public Declare Function ACommsCommand_Reboot Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer

    '       Re-boot and restart the main (runtime) application (secondary or slave device only)
    Public Declare Function ACommsCommand_ReInitMainApp Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer

    ' Commit current device configuration to pseudo EEPROM,
    Public Declare Function ACommsCommand_CommitToEEPROM Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer

    ' Commit network 'script' to external Flash ROM devices (Where supported)
    ' There is only one device (NDC-1 or NGX-1)
    Public Declare Function ACommsCommand_CommitToFlash Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer

    '-------------------------------------------------------------------------------------------------------
    '
    ' Hardware and firmware information for the connected master device is obtained using this function.
    '       This command will produce an efbNetworkHardwareInfo packet as a response    
    Public Declare Function ACommsCommand_GetHardwareInfo Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer

    '-------------------------------------------------------------------------------------------------------
    '
    ' PORT SETTINGS COMMANDS
    '
    ' These commands are used to set or get the operational parameters for the CPU communication ports and
    ' the ports connected via serial links to the other nodes withing the Actisense Network.
    '
    '-------------------------------------------------------------------------------------------------------

    '   Returns the current BaudRate (as a NDC-1 format 'Baud code' for the serial data ports, fixed 
    '   at 38.4k bps for NGX-1) for each of the Actisense Network ports.
    '       This command will produce an efbEffectedParam_Codes as a response
    Public Declare Function ACommsCommand_GetPortBaudCodes Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer

    '   This command sets the Baud rate of all the ports of when using the previous 'NDC-1' protocol
    '   In setting the 'BaudCodes', values set are as follows
    '           0x01 = 4800 bps on NMEA0183 port
    '           0x02 = 9600 bps on NMEA0183 port
    '           0x04 = 19.2k bps on NMEA0183 port
    '           0x08 = 38.4k bps on NMEA0183 port
    '           0x0F = (All formats) 38.4k bps on the BST-95 port
    '
    '       This command only has effect on the NDC-1 network, it has no effect on 
    '           The NGX-1 networks which are fixed at 38.4k bps
    '   Returns an efbEffectedParam_Codes response
    Public Declare Function ACommsCommand_SetPortBaudCodes Lib "ActisenseComms.dll" (ByVal Handle As Integer, ByVal nBaudCodes As Integer, ByRef BaudCodes As Byte) As Integer

    '   Gets the 'P Codes' of all the ports
    '   Each of the 4 ports has the same 'P Codes' Values, however, all can be set individually for each 
    '   port in the network.
    '   In some cases, some P Codes may not be present, depending on the port type or not present 
    '   in the first place3
    Public Declare Function ACommsCommand_GetPortPCodes Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer

    '   Set the response 'P Codes' for ports listed in the most recent 'GetPortPcodes' command
    '   Response is an efbEffectedParam_Codes 
    Public Declare Function ACommsCommand_SetPortPCodes Lib "ActisenseComms.dll" (ByVal Handle As Integer, ByVal nPCodes As Integer, ByRef PCodes As Byte) As Integer

    '   Gets the port messages that are subject to 'de-duplication' over the entire Actisense Network.
    '   Response is an efbEffectedParam_Codes
    Public Declare Function ACommsCommand_GetPortDupDelete Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer

    ''' <summary>
    ''' Takes a count and the first byte of the codes by reference, the same shape as
    ''' SetPortBaudCodes and SetPortPCodes; keep nPortDupDelete equal to the number of codes the
    ''' caller supplies.
    ''' </summary>
    Public Declare Function ACommsCommand_SetPortDupDelete Lib "ActisenseComms.dll" (ByVal Handle As Integer, ByVal nPortDupDelete As Integer, ByRef PortDupDelete As Byte) As Integer

    '   Mandatory 'time to live' for a message subject to 'de-duplication'
    '   This value is one of the discrete values in Actisense Protocol, see Table 1.
    '       Resposnse is an efbEffectedParam_Codes
    Public Declare Function ACommsCommand_GetTotalTime Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer

    '   'Total Time' is supplied by the 'Master' device, which is the device which 'holds' the network or script
    '   see Table 1 of API_AI0011 for discrete values of 'Time 'Total Time' parameter.
    '   While a 'time value' may be entered, if the value is not identical to one of those listed in Table 1, 
    '   the 'Master' device will ignore the new value and keep the existing setting.

    '   For the protection of a given network, a valid 'Passkey' must also be supplied, values for this passkey
    '   Are the serial numbers of the units which hold the master network script.
    '   These can be obtained from the Hardware and systems info command 'ACommsCommand_GetHardwareInfo'
    '
    '       This command will only work on the NGX-1 network, it is ignored on the NDC-1 network and 
    '       it responds with an "error message".
    '   Respnse is an efbEffectedParam_Codes
    Public Declare Function ACommsCommand_SetTotalTime Lib "ActisenseComms.dll" (ByVal Handle As Integer, ByVal TotalTime As UInteger, ByVal Passkey As UInteger) As Integer

    '------------------------------------------------------------------------------------------------------------
    '
    ' GET NMEA2000 PRODUCT INFORMATION
    '
    ' The Actisense Network is able to supply product details of all the connected NMEA2000 devices.
    ' This is unlike the other commands, which are issued to the CPU device only.
    '
    '-------------------------------------------------------------------------------------------------------------

    '   Collects a specific product information data record for each of the NMEA2000 devices attached to the 
    '   Various ports of the Actisense Network.   The records will be transmitted to the host system in the 
    '   this function will transmit the "Hardware and firmware" information packet for "NMEA2000 devices on the 
    '   network."
    Public Declare Function ACommsCommand_GetProductInfoN2K Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer

    '------------------------------------------------------------------------------------------------------------
    ' NMEA2000 CAN BUS CONFIGURATION AND SPECIAL COMMANDS
    '------------------------------------------------------------------------------------------------------------

    Public Declare Function ACommsCommand_GetCanConfig Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer

    ''' <summary>
    ''' The three values go as 32-bit Integers with no range check in this module, so any limits are
    ''' applied by the device. GetCanConfig only requests the current values; it takes nothing to
    ''' fill.
    ''' </summary>
    Public Declare Function ACommsCommand_SetCanConfig Lib "ActisenseComms.dll" (ByVal Handle As Integer, ByVal Preferred As Integer, ByVal SystemInstance As Integer, ByVal DeviceInstance As Integer) As Integer
    '------------------------------------------------------------------------------------------------------------
    '
    ' NMEA2000 INSTANCE NUMBER CONFIGURATION FOR THE NMEA APPLICATION GUI (AIS, GPS, DATA LOGGER, DSC ETC)
    '
    '------------------------------------------------------------------------------------------------------------
    'This function stores a supplementary name into the N2K instance memory. This name
    ' can be viewed by the N2K PC/MAC software to help the user verify against a list of known NMEA200 
    ' devices.
    Public Declare Function ACommsCommand_SetCanInfoField1 Lib "ActisenseComms.dll" (ByVal Handle As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef InfoString As String) As Integer
    ''' <summary>
    ''' Same as SetCanInfoField1 for the second field. VBByRefStr passes InfoString as a writable
    ''' buffer, and any change the DLL makes is copied back into the caller's variable, so pass a
    ''' copy when the original text must be kept.
    ''' </summary>
    Public Declare Function ACommsCommand_SetCanInfoField2 Lib "ActisenseComms.dll" (ByVal Handle As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef InfoString As String) As Integer
    ''' <summary>
    ''' Third field, marshalled the same way as the first two.
    ''' </summary>
    Public Declare Function ACommsCommand_SetCanInfoField3 Lib "ActisenseComms.dll" (ByVal Handle As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef InfoString As String) As Integer

    ''' <summary>
    ''' Requests only: with just a handle argument, the field text cannot come back through these
    ''' calls, and the Integer returned is not the text.
    ''' </summary>
    Public Declare Function ACommsCommand_GetCanInfoField1 Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer
    Public Declare Function ACommsCommand_GetCanInfoField2 Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer
    Public Declare Function ACommsCommand_GetCanInfoField3 Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer

    '------------------------------------------------------------------------------------------------------------
    '
    ' NMEA2000 PGN CONFIGURATION COMMANDS
    '
    ' These 'PGN lists' are unique to NMEA2000 in an Actisense Network and configure which N2K 'PGNs' are made visible
    ' to the host system. This reduces bus traffic on the internal network and limits traffic on the Host <-> 
    ' CPU serial connection port.
    '
    ' These PGN lists are essential parts of of the 'NMEA2000 configuration' and allow the host system to learn 
    ' and [re]configure the PGNs listed  for a particular application.
    '
    ' In setting a PGN to be enabled or disabled, we need to specify the PGNs message priority. Please refer 
    ' to the applicable NMEA2000 handbook or standard for the correct priority for the relevant PGN.
    '
    '------------------------------------------------------------------------------------------------------------

    '   Sets properties pertaining to a PGN that determine if its received by the host system or not
    '   NDC-1 Inputs --- Enable/Disable "Specific PGN's" received on the N2K 'CAN', NMEA0183 and BST-95 ports.
    '   NGX-1 Replaces BST and NMEA083 devices by the CPU devices, 
    '   however the PGNs are transmitted out using two methods
    '   1a) The "general purpose" signals used to trigger a function within the gateway and its script
    '   1b) High level functions of the gateway script.
    Public Declare Function ACommsCommand_SetRxPGN Lib "ActisenseComms.dll" (ByVal Handle As Integer, ByVal PGN As UInteger, ByVal Enable As BEMProtocolEnums.PGNEnable_t) As Integer

    'Config Rx Only
    Public Declare Function ACommsCommand_SetRxPGNEx Lib "ActisenseComms.dll" (ByVal Handle As Integer, ByVal PGN As UInteger, ByVal Enable As BEMProtocolEnums.PGNEnable_t, ByVal Mask As BEMProtocolEnums.PGNMask_t) As Integer
    '   These functions allows you to see what PGNs in all of the NDC-1 inputs parameters including enabled, 
    '   disabled, 'PGN Mask Values' and other attributes
    '   Returns an efbEffectedParam_RxPGN packet
    Public Declare Function ACommsCommand_GetRxPGN Lib "ActisenseComms.dll" (ByVal Handle As Integer, ByVal PGN As UInteger) As Integer

    '   Enable or disable "SPECIFIC PGNs" on the N2K 'CAN' and transmit 'Data Port' or CPU and these can be
    '   Transmitted at 'specified rates' if required.  This function works the same way with the NGX-1 as with the NDC-1
    Public Declare Function ACommsCommand_SetTxPGN Lib "ActisenseComms.dll" (ByVal Handle As Integer, ByVal PGN As UInteger, ByVal Enable As BEMProtocolEnums.PGNEnable_t) As Integer

    'Config Tx only
    Public Declare Function ACommsCommand_SetTxPGNEx Lib "ActisenseComms.dll" (ByVal Handle As Integer, ByVal PGN As UInteger, ByVal Enable As BEMProtocolEnums.PGNEnable_t, ByVal Rate As UInteger, ByVal Timeout As UInteger) As Integer

    '   Returns an efbEffectedParam_PGN packet

    Public Declare Function ACommsCommand_GetTxPGN Lib "ActisenseComms.dll" (ByVal Handle As Integer, ByVal PGN As UInteger) As Integer

    '   These commands show ALL the configuration of ALL setpoints and is perhaps the most 
    '   Important command for the configuration and operation of the system
    Public Declare Function ACommsCommand_GetRxPGNList Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer

    ''' <summary>
    ''' Like GetRxPGNList, this takes only the handle, so the list cannot come back through this
    ''' call.
    ''' </summary>
    Public Declare Function ACommsCommand_GetTxPGNList Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer

    'Clear ALL PGN Enable List - Warning, stops ALL PGN enable List
    '           NDC-1 - Clear ALL Params
    Public Declare Function ACommsCommand_ClearPGNList Lib "ActisenseComms.dll" (ByVal Handle As Integer, ByVal ListID As BEMProtocolEnums.PGNEnableList_t) As Integer
    '           NGX-1 List 1 obselete

    'Clear Inputs:
    Public Declare Function ACommsCommand_ClearRxPGNList Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer

    'Clear Outputs
    Public Declare Function ACommsCommand_ClearTxPGNList Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer

    'Activate PGN Enable List
    '           NDC-1 command obselete
    '           NGX-1 command creates a */ACTIVE_*/* gw script containing high level filters and the triggers
    '                 Of "Signals to the GW Script".
    Public Declare Function ACommsCommand_ActivatePGNEnableLists Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer

    '---------------------------------------------------------------------------
    ' Select Default Rxtern PGN Enable List
    ' - Specify which of the power-up default lists is required at start up
    '---------------------------------------------------------------------------
    Public Declare Function ACommsCommand_SetDefaultPGNEnableList Lib "ActisenseComms.dll" (ByVal Handle As Integer, ListID As BEMProtocolEnums.PGNEnableList_t) As Integer

    '---------------------------------------------------------------------------
    ' Get PGN enable list setup parameters, for the specified list []
    '   NDC-1 command get the default NDC-1 PGN list paramaters
    '   NGX-1 read a list in the /script/ram filesystem and provides the entire contents
    '---------------------------------------------------------------------------
    Public Declare Function ACommsCommand_GetParamsPGNEnableLists Lib "ActisenseComms.dll" (ByVal Handle As Integer) As Integer

End Module
