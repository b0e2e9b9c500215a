''' <summary>
''' Defines private integer codes for serial and CAN baud rates. Serial codes form one sequence from
''' 0 to 20: PC rates use 0–10 and microcontroller rates start at 13, with two undefined slots after
''' each group. CAN codes are numbered separately from 0.
''' </summary>
Module ARLBaudCodes

    ' --------------------
    ' Personal Computer Baudcode table
    ' --------------------
    Private Const PC_1200_BAUD As Integer = 0
    Private Const PC_2400_BAUD As Integer = 1
    Private Const PC_4800_BAUD As Integer = 2
    Private Const PC_9600_BAUD As Integer = 3
    Private Const PC_19200_BAUD As Integer = 4
    Private Const PC_38400_BAUD As Integer = 5
    Private Const PC_57600_BAUD As Integer = 6
    Private Const PC_115200_BAUD As Integer = 7
    Private Const PC_230400_BAUD As Integer = 8
    Private Const PC_460800_BAUD As Integer = 9
    Private Const PC_921600_BAUD As Integer = 10
    Private Const PC_UNDEFINED1 As Integer = 11
    Private Const PC_UNDEFINED2 As Integer = 12

    ' --------------------
    ' Microcontroller Baudcode table
    ' --------------------
    Private Const MC_31250_BAUD As Integer = 13
    Private Const MC_62500_BAUD As Integer = 14
    Private Const MC_125000_BAUD As Integer = 15
    Private Const MC_250000_BAUD As Integer = 16
    Private Const MC_500000_BAUD As Integer = 17
    Private Const MC_1000000_BAUD As Integer = 18
    Private Const MC_UNDEFINED1 As Integer = 19
    Private Const MC_UNDEFINED2 As Integer = 20
    ''' <summary>
    ''' This equals MC_UNDEFINED2, so valid serial codes run from 0 to 20 inclusive. That is 21
    ''' values, which matches ALL_SBAUDCODE_LEN.
    ''' </summary>
    Private Const MAX_SBAUD_CODE As Integer = 20  '! Maximum serial baudrate code that supports

    ''' <summary>
    ''' The lengths count only defined rates: codes 0–10 give 11 and codes 13–18 give 6. Adding the
    ''' four undefined slots gives 11+2+6+2=21.
    ''' </summary>
    Private Const PC_SBAUDCODE_LEN As Integer = 11  '! Buadrate table for PC (from 1200 bps to 921600 bps)
    Private Const MC_SBAUDCODE_LEN As Integer = 6          '! Baudrate table for Microcontroller (from 31250 bps to 1000000bps)
    Private Const ALL_SBAUDCODE_LEN As Integer = 21

    ''' <summary>
    ''' This numbering restarts at 0, so the same value means different rates in each table. For
    ''' example, 5 is 38400 in the serial table but 250000 here.
    ''' </summary>
    Private Const CAN_10000_BAUD As Integer = 0
    Private Const CAN_25000_BAUD As Integer = 1
    Private Const CAN_50000_BAUD As Integer = 2
    Private Const CAN_100000_BAUD As Integer = 3
    Private Const CAN_125000_BAUD As Integer = 4
    Private Const CAN_250000_BAUD As Integer = 5
    Private Const CAN_500000_BAUD As Integer = 6
    Private Const CAN_1000000_BAUD As Integer = 7
    Private Const MAX_CBAUD_CODE As Integer = 7

    ''' <summary>
    ''' This is MAX_CBAUD_CODE plus one, counting codes 0 to 7.
    ''' </summary>
    Private Const ALL_CBAUDCODE_LEN As Integer = 8                           ' /* Baudrate table for Canda Comm (from 10000 bps to 1000000 bps) */

End Module
