''' <summary>
''' Defines the numeric error codes as sixteen enums, ES0 through ES15, each holding its own band of
''' negative values so that zero stays free for success. Each band starts at ES_UNSPECIFIED minus an
''' offset, giving -99, -199 and so on down to -1599. Later members count upward by one unless an
''' explicit value restarts the count. Each band ends with a ..._LAST member one above its final
''' code, and every band stays inside its own hundred, so a single integer identifies both the group
''' and the error.
''' </summary>
Module ARLErrorCodes
    ''' <summary>
    ''' Both success constants are 0 and private; no enum below contains 0, so a zero result never
    ''' matches a named member.
    ''' </summary>
    Private Const ES_NO_ERROR As Integer = 0
    Private Const ES_SUCCESS As Integer = 0
    ''' <summary>
    ''' Every band start is computed from this -1, e.g. ES_UNSPECIFIED - 98 = -99 and ES_UNSPECIFIED
    ''' - 1598 = -1599.
    ''' </summary>
    Private Const ES_UNSPECIFIED As Integer = -1

    ''' <summary>
    ''' Runs from -99 up to ES0_LAST at -82; each following member is one higher than the last, so
    ''' inserting or reordering a member renumbers every code after it.
    ''' </summary>
    Public Enum ES0
        ES0_UNSPECIFIED_COMMS = ES_UNSPECIFIED - 98 '  -99

        ES0_PORT_IN_USE                 '         -98
        ES0_PORT_CLOSED                ' -97
        ES0_PORT_NUMBER_OUT_OF_RANGE   ' -96
        ES0_PORT_NUMBER_DOES_NOT_EXIST ' -95
        ES0_PORT_NUMBER_CANNOT_OPEN    ' -94
        ES0_PORT_NO_UNDIFINED          ' -93
        ES0_COMMS_QUEUE_EMPTY           ' -92
        ES0_INVALID_CHECKSUM           ' -91
        ES0_INVALID_CRC                ' -90
        ES0_INVALID_RESPONSE           ' -89
        ES0_TX_FAIL                    ' -88
        ES0_TIMED_OUT                   ' -87
        ES0_INVALID_BAUDRATE           ' -86
        ES0_INVALID_CHANNEL             ' -85
        ES0_CVI_ERROR                   ' -84
        ES0_COMMS_ACCESS_METHOD        ' -83
        ''' <summary>
        ''' ES0_LAST is -82, one above ES0_COMMS_ACCESS_METHOD.
        ''' </summary>
        ES0_LAST                    '-82

    End Enum

    ''' <summary>
    ''' Sixteen codes from -199 to -184, with ES1_LAST at -183.
    ''' </summary>
    Public Enum ES1

        ES1_FILE_NOT_SELECTED = ES_UNSPECIFIED - 198      '  -199
        ES1_FILE_NOT_FOUND                  '         -198
        ES1_FILE_LINE_OVER_LENGTH           '         -197
        ES1_FILE_INVALID_BOOTLOADER         '         -196
        ES1_FILE_INVALID_OVERLAY            '         -195
        ES1_FILE_INVALID_MAIN_APP           '         -194
        ES1_FILE_INVALID_FORMAT             '         -193
        ES1_FILE_INVALID_ADDRESS            '         -192
        ES1_FILE_UNEXPECTED_EOF             '         -191
        ES1_ARRAY_TO_FILE_FAIL              '         -190
        ES1_FILE_TO_ARRAY_FAIL              '         -189
        ES1_ADDRESS_MISMATCH                '         -188
        ES1_ADDRESS_OVERLAP                 '         -187
        ES1_READFILE_ERROR                  '         -186
        ES1_WRITEFILE_ERROR                 '         -185
        ES1_LOCKFILE_SET                    '         -184
        ES1_LAST                    '-183
    End Enum

    ''' <summary>
    ''' Unannotated members still count on by one, so the USB and command-line codes fill -299
    ''' through -265 without gaps and ES2_LAST is -264.
    ''' </summary>
    Public Enum ES2

        ES2_EXTERNAL_EXE_FAIL = ES_UNSPECIFIED - 298      '  -299
        ES2_EXTERNAL_MODULE_FAIL               '         -298
        ES2_CVIFUNCTION_ERROR                  '         -297
        ES2_USBD2XX_INVALID_HANDLE             '         -296   USB I/O function codes
        ES2_USBD2XX_DEVICE_NOT_FOUND           '         -295
        ES2_USBD2XX_DEVICE_NOT_OPENED          '         -294
        ES2_USBD2XX_IO_ERROR                   '         -293
        ES2_USBD2XX_INSUFFICIENT_RESOURCES     '         -292
        ES2_USBD2XX_INVALID_PARAMETER          '         -291
        ES2_USBD2XX_INVALID_BAUD_RATE          '         -290
        ES2_USBD2XX_NOT_OPENED_FOR_ERASE       '         -289
        ES2_USBD2XX_NOT_OPENED_FOR_WRITE       '         -288
        ES2_USBD2XX_FAILED_TO_WRITE_DEVICE     '         -287
        ES2_USBD2XX_EEPROM_READ_FAILED         '         -286
        ES2_USBD2XX_EEPROM_WRITE_FAILED        '         -285
        ES2_USBD2XX_EEPROM_ERASE_FAILED        '         -284
        ES2_USBD2XX_EEPROM_NOT_PRESENT         '         -283
        ES2_USBD2XX_EEPROM_NOT_PROGRAMMED      '         -282
        ES2_USBD2XX_INVALID_ARGS               '         -281
        ES2_USBD2XX_NOT_SUPPORTED              '         -280
        ES2_USBD2XX_OTHER_ERROR                '         -279
        ES2_USBD2XX_PORT_ALREADY_CLOSED        '         -278
        ES2_USBD2XX_PORT_ALREADY_OPEN          '         -277
        ES2_USBD2XX_MODULEID_SETTING_FAILED    '         -276
        ES2_USBD2XX_INCOMPATABLE_DRIVER_VERSION '        -275
        ''' <summary>
        ''' -274; the three members after it are -273, -272 and -271.
        ''' </summary>
        ES2_USBD2XX_WONT_OPEN
        ES2_USBD2XX_WONT_CLOSE
        ES2_USBD2XX_DRIVERS_NOT_LOADED
        ES2_USBVCP_PORT_WONT_CLOSE
        ES2_NO_SECTORS_SELECTED                    ' -270
        ES2_CMDLINE_UNVERIFIED                     ' -269
        ES2_CMDLINE_BUFFER_OVERRUN                 ' -268
        ES2_CMDLINE_EMPTY                          ' -267
        ES2_CMDLINE_INVALID                        ' -266
        ''' <summary>
        ''' -265, between ES2_CMDLINE_INVALID at -266 and ES2_LAST at -264.
        ''' </summary>
        ES2_RLINK_TIMEOUT
        ES2_LAST                                   ' -264

    End Enum

    ''' <summary>
    ''' Three codes, -399 to -397, with ES3_LAST at -396.
    ''' </summary>
    Public Enum ES3

        ES3_OUT_OF_LIMITS = ES_UNSPECIFIED - 398      ' -399
        ES3_OVER_THRESHOLD                      '         -398
        ES3_UNDER_THRESHOLD                     '         -397  
        ES3_LAST                                '-396

    End Enum

    ''' <summary>
    ''' Nineteen codes from -499 to -481, with ES4_LAST at -480.
    ''' </summary>
    Public Enum ES4
        ES4_INVALID_STATE = ES_UNSPECIFIED - 498     '  -499
        ES4_INVALID_FLAG                   '         -498
        ES4_INVALID_COMMAND                '         -497
        ES4_INVALID_DATA                   '         -496
        ES4_INVALID_DEVICE                 '         -495
        ES4_INVALID_CHANNEL                '         -494
        ES4_VALUE_OUT_OF_RANGE             '         -493
        ES4_UNKNOWN_HARDWARE               '         -492
        ES4_NO_DEVICE_PRESENT              '         -491
        ES4_DEVICE_IN_RESET                '         -490
        ES4_ERASE_FAIL                     '         -489
        ES4_PROGRAM_FAIL                   '         -488
        ES4_DATA_VERIFY_FAIL               '         -487
        ES4_ACCESS_DENIED                  '         -486
        ES4_USER_ABORT                     '         -485
        ES4_UNDEFINED_CODEC                '         -484
        ES4_CAN_CONFIG_MISMATCH            '         -483
        ''' <summary>
        ''' -482, one above ES4_CAN_CONFIG_MISMATCH.
        ''' </summary>
        ES4_INVALID_SERIAL_NO 
        ES4_VALUES_PRESET                           ' -481
        ES4_LAST                                    ' -480

    End Enum

    ''' <summary>
    ''' Four codes, -599 to -596, with ES5_LAST at -595.
    ''' </summary>
    Public Enum ES5

        ES5_INVALID_METATAG_FLAG = ES_UNSPECIFIED - 598       ' -599
        ES5_START_TAG_ALREADY_FOUND             '         -598
        ES5_NO_END_TAG_FOUND                    '         -597
        ES5_END_OF_LINE_FOUND                   '         -596
        ES5_LAST                                '-595

    End Enum

    ''' <summary>
    ''' Three codes, -699 to -697, with ES6_LAST at -696.
    ''' </summary>
    Public Enum ES6
        ES6_LIBRARY_CRC_INVALID = ES_UNSPECIFIED - 698   ' -699
        ES6_LIBRARY_FORMAT_INVALID                      ' -698
        ES6_LIBRARY_MATCH_SEARCH_FAILED          '- 697
        ES6_LAST                                 '-696

    End Enum

    ''' <summary>
    ''' Eight codes from -799 to -792, with ES7_LAST at -791.
    ''' </summary>
    Public Enum ES7

        ES7_EEPROM_SECTOR_ERROR = ES_UNSPECIFIED - 798    ' -799
        ES7_EEPROM_INVALID_SIZE                          ' -798
        ES7_EEPROM_INVALID_SECTOR_NUMBER                 ' -797
        ES7_EEPROM_INVALID_SECTOR_SIZE                   ' -796
        ES7_EEPROM_INVALID_LOAD_ADDRESS                  ' -795
        ES7_EEPROM_READ_BAD                              ' -794
        ES7_EEPROM_WRITE_BAD                             ' -793
        ES7_EEPROM_INVALID_SECTOR_ADDRESS                ' -792
        ES7_LAST                                         ' -791

    End Enum

    ''' <summary>
    ''' Eight codes from -899 to -892, with ES8_LAST at -891.
    ''' </summary>
    Public Enum ES8

        ES8_N0183_INVALID_FORMAT = ES_UNSPECIFIED - 898 '  -899
        ES8_N0183_SENTENCE_FORMATTER_NOT_FOUND      '         -898
        ES8_N0183_SENTENCE_TALKER_ID_NOT_FOUND      '         -897
        ES8_N0183_SENTENCE_FIELD_NOT_FOUND          '         -896
        ES8_N0183_SENTENCE_MATCH_FAILED             '         -895
        ES8_N0183_SENTENCE_OVERFLOW                 '         -894
        ES8_N0183_EMPTY_FIELD                       '         -893
        ES8_N0183_BAD_FIELD                         '         -892
        ES8_LAST                                    '-891
    End Enum

    ''' <summary>
    ''' Explicit values restart the count mid-enum: after ES9_N2000_PGN_TXRATE_FIXED_TO_ZERO at -988
    ''' the values jump to -980, so -987 to -981 hold no member here, and they jump again to -960.
    ''' </summary>
    Public Enum ES9

        ES9_N2000_INVALID_FORMAT = ES_UNSPECIFIED - 998         '  -999
        ES9_N2000_PGN_RES_BIT_SET                   '         -998
        ES9_N2000_PGN_NOT_IN_LIBRARY                ' =-997,
        ES9_N2000_PGN_ALREADY_ENABLED               ' =-996,
        ES9_N2000_PGN_NOT_ON_LIST                   ' =-995,
        ES9_N2000_PGN_TXRATE_BELOW_MIN              ' =-994,
        ES9_N2000_PGN_TXRATE_ABOVE_MAX              ' =-993,
        ES9_N2000_PGN_TIMEOUT_BELOW_MIN             ' =-992,
        ES9_N2000_PGN_TIMEOUT_ABOVE_MAX             ' =-991,
        ES9_N2000_PGN_ENABLE_LIST_FULL              ' =-990,
        ES9_N2000_PGN_ENABLE_LIST_EMPTY             ' =-989,
        ES9_N2000_PGN_TXRATE_FIXED_TO_ZERO          ' =-988,
        ES9_N2000_INVALID_PGN_ENABLE_LIST = -980    ' =-980,
        ''' <summary>
        ''' -979, one above the explicit -980.
        ''' </summary>
        ES9_N2000_INVALID_PGN_MASK 
        ES9_N2000_ADDRESS_CLAIM_BUSY                ' =-978,
        ''' <summary>
        ''' The explicit -960 leaves -977 to -961 without members, and ES9_LAST follows at -959.
        ''' </summary>
        ES9_N2000_FIELD_NOT_DECODED = -960          ' =-960,
        ES9_LAST                                    ' =-959

    End Enum

    ''' <summary>
    ''' Nine codes from -1099 to -1091, with ES10_LAST at -1090; the text after each value is
    ''' comment only and does not affect the numbers.
    ''' </summary>
    Public Enum ES10

        ES10_BST_UNKNOWN_COMMAND_ID = ES_UNSPECIFIED - 1098  '     -1099   //BST_ES_PARAM1_UNKNOWN_COMMAND_ID
        ES10_BST_UNKNOWN_BEMP_ID                    ' -1098   //BST_ES_PARAM1_UNKNOWN_BEMP_ID              99 = GetHardwareSyncStatus command ID
        ES10_BST_WRONG_LENGTH                       ' -1097   //WRONG_LENGTH                               99=pcode, 99=rev#
        ES10_BST_INVALID_PARAMETER_LEN              ' -1096   //BST_ES_PARAM1_INVALID_PARAMETER_LEN       0 = Rx PGN List
        ES10_BST_INVALID_STRING_LEN                 ' -1095   //BST_ES_PARAM1_INVALID_STRING_LEN          0 = No Variant modID strings
        ES10_BST_INVALID_PARAMETER_VAL              ' -1094   //BST_ES_PARAM1_INVALID_PARAMETER_VAL        5 = CAN BPS
        ES10_BST_NOT_SUPPORTED                      ' -1093   //NOT ALIT_BAMP_NOT_SUPPORTED               99 = GetHardwareSyncStatus command ID
        ES10_BST_CHANGE_NOT_SUPPORTED               ' -1092   //BST_ES_PARAM1_CHANGE_NOT_SUPPORTED  99= change variant etc
        ES10_BST_PASSKEY_INVALID                    ' -1091   //BST_ES_PROGRAMMING_REFUSED
        ES10_LAST                                   ' -1090

    End Enum

    ''' <summary>
    ''' Explicit values open sub-ranges at -1180, -1170, -1160, -1150 and -1140, each restarting the
    ''' count. A member added at the end of a sub-range must not reach the next explicit value,
    ''' since the language lets two names share a code without complaint.
    ''' </summary>
    Public Enum ES11

        ES11_UNSPECIFIED_COMMS_LIB = ES_UNSPECIFIED - 1198       '             -1199
        ES11_COMMS_UNINITIALISED                    '            -1198
        ES11_INVALID_HANDLE                         '            -1197
        ES11_TOO_MANY_HANDLES                       '            -1196
        ES11_COMMS_THREAD_START_FAIL                '            -1195
        ES11_READFILE_ERROR                         '            -1194
        ES11_WRITEFILE_ERROR                        '            -1193
        ES11_TX_ERROR                               '            -1192
        ES11_COMMS_CANNOT_CLOSE                     '            -1191
        ''' <summary>
        ''' -1190, a different value from ES0_PORT_IN_USE at -98, so the two same-named conditions
        ''' stay distinguishable by code.
        ''' </summary>
        ES11_PORT_IN_USE                            '            -1190
        ES11_PORT_CLOSED                            '            -1189
        ''' <summary>
        ''' -1180 opens a sub-range that runs by ones to ES11_PORT_BAUDRATE_INVALID at -1173,
        ''' leaving -1188 to -1181 without members.
        ''' </summary>
        ES11_COMMS_CANNOT_GET_DCB = -1180           '            -1180
        ES11_COMMS_CANNOT_SET_DCB                   '            -1179
        ES11_COMMS_CANNOT_SET_TIMEOUTS              '            -1178
        ES11_PORT_NUMBER_OUT_OF_RANGE               '        -1177
        ES11_PORT_NUMBER_DOES_NOT_EXIST             '        -1176
        ES11_PORT_NUMBER_CANNOT_OPEN                '        -1175
        ES11_PORT_ENUMERATOR_ERROR                  '        -1174
        ES11_PORT_BAUDRATE_INVALID                  '        -1173
        ''' <summary>
        ''' -1170 to -1168, leaving -1172 and -1171 without members.
        ''' </summary>
        ES11_BUFFER_OVERFLOW = -1170                '        -1170
        ES11_BUFFER_UNDERFLOW                       '         -1169
        ES11_INVALID_CHECKSUM                       '        -1168
        ''' <summary>
        ''' -1160 to -1153, ending just above the explicit -1150.
        ''' </summary>
        ES11_COMMAND_BUFFER_OVERRUN = -1160         '           -1160
        ES11_COMMAND_DATA_OUT_OF_RANGE              '         -1159
        ES11_COMMAND_TIMEOUT                        '         -1158
        ES11_COMMAND_TRACKER                        '         -1157
        ES11_COMMAND_UNEXPECTED_DATATYPE            '         -1156
        ES11_COMMAND_MESSAGE_UNINITIALISED          '         -1155
        ES11_COMMAND_INVALID_ADDRESS                '         -1154
        ES11_COMMAND_INVALID_STREAM                 '          -1153
        ES11_COMMS_LOG_FILE_ERROR = -1150           '           -1150
        ''' <summary>
        ''' The decode codes restart at -1140, so ES11_DECODE_NO_DEFINITION is -1139 and ES11_LAST
        ''' is -1138.
        ''' </summary>
        ES11_COMMS_DECODE_BAD_DATA = -1140          '           -1140
        ES11_DECODE_NO_DEFINITION                   '           -1139
        ES11_LAST                                   '           -1138
    End Enum

    ''' <summary>
    ''' -1299 to -1297, with ES12_LAST at -1296.
    ''' </summary>
    Public Enum ES12

        ES12_UNSPECIFIED_UNIBUFFER = ES_UNSPECIFIED - 1298 '   -1299
        ES12_UNIBUFFER_FULL                      '         -1298
        ES12_UNIBUFFER_OVERRUN                   '         -1297
        ES12_LAST                                '         -1296

    End Enum

    ''' <summary>
    ''' -1399 to -1396, with ES13_LAST at -1395.
    ''' </summary>
    Public Enum ES13

        ES13_UNSPECIFIED_BUFFER = ES_UNSPECIFIED - 1398   '  -1399
        ES13_BUFFER_FULL                        '         -1398
        ES13_BUFFER_OVERRUN                     '         -1397
        ES13_BUFFER_ADDRESS_RANGE               '         -1396
        ES13_LAST                               '         -1395

    End Enum

    ''' <summary>
    ''' -1499 to -1497, with ES14_LAST at -1496.
    ''' </summary>
    Public Enum ES14

        ES14_UNSPECIFIED_BITEERROR = ES_UNSPECIFIED - 1498   ' -1499
        ES14_EEPROM_SECTOR_ERROR                   '         -1498
        ES14_EEPROM_SECTOR_WARNING                 '         -1497
        ES14_LAST                                  '         -1496

    End Enum

    ''' <summary>
    ''' The lowest band: -1599 and -1598, with ES15_LAST at -1597.
    ''' </summary>
    Public Enum ES15

        ES15_UNSPECIFIED = ES_UNSPECIFIED - 1598   ' -1599
        ES15_OVERFLOW                   '         -1598
        ES15_LAST                       '         -1597

    End Enum
End Module
