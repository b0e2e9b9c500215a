''' <summary>
''' Sentinels follow one pattern: DONOT_CHANGE is the largest value of each width and USE_DEFAULTS
''' is one below it. For example, U8 is &amp;HFF and &amp;HFE.
''' </summary>
Module BEMProtocolEnums


    Public Enum PGNEnable_t As Integer

        DISABLE_PGN = 0
        ENABLE_PGN = 1

    End Enum


    Public Enum PGNEnableList_t As Integer

        ENABLE_LIST_RX = 0
        ENABLE_LIST_TX = 1
        ENABLE_LIST_RXTX = 2

    End Enum
    Public Enum PGNMask_t As Integer

        ''' <summary>
        ''' Each narrower mask clears more low bits of this 26-bit mask. MATCH_PGN_MASK clears the
        ''' low 8 bits and MATCH_PDU_FORMAT_MASK clears the low 16.
        ''' </summary>
        MATCH_PGN_ADDRESS_MASK = &H3FFFFFF
        MATCH_PGN_MASK = &H3FFFF00
        MATCH_PDU_FORMAT_MASK = &H3FF0000 '! Mask the PF and PS for PDU2 PGNs
        ''' <summary>
        ''' As an Integer literal, &amp;HFFFFFFFE is -2.
        ''' </summary>
        USE_DEFAULT_PGN_MASK = &HFFFFFFFE '! Use default masks for PGN 

    End Enum
    Private Const DONOT_CHANGE_U8 As Integer = &HFF '<-- Dont change value
    Private Const DONOT_CHANGE_U16 As Integer = &HFFFF '<-- Dont change value
    ''' <summary>
    ''' &amp;HFFFFFFFF fits Integer only as -1, and the U32 default below is -2.
    ''' </summary>
    Private Const DONOT_CHANGE_U32 As Integer = &HFFFFFFFF '<-- Dont change value

    Private Const DONOT_CHANGE_S8 As Integer = &H7F '<-- Dont change value
    Private Const DONOT_CHANGE_S16 As Integer = &H7FFF '<-- Dont change value
    Private Const DONOT_CHANGE_S32 As Integer = &H7FFFFFFF '<-- Dont change value


    Private Const USE_DEFAULTS_U8 As Integer = &HFE '<-- Use defaults value
    Private Const USE_DEFAULTS_U16 As Integer = &HFFFE '<-- Use defaults value
    Private Const USE_DEFAULTS_U32 As Integer = &HFFFFFFFE '<-- Use defaults value

    Private Const USE_DEFAULTS_S8 As Integer = &H7E '<-- Use defaults value
    Private Const USE_DEFAULTS_S16 As Integer = &H7FFE '<-- Use defaults value
    Private Const USE_DEFAULTS_S32 As Integer = &H7FFFFFFE '<-- Use defaults value

End Module
