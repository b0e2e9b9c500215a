''' <summary>
''' ResponseCode and ActionCode reuse numbers with different meanings. For example, 500 is
''' NumEngines in one and GetSetup in the other. A received value can only be read against the enum
''' for its direction.
''' </summary>
Public Module UDPcodes

    ''' <summary>
    ''' Values are grouped by hundreds, as the section comments show. The display unit values match
    ''' ActionCode one for one.
    ''' </summary>
    Public Enum ResponseCode
        Start_Compass_Cal = 1
        End_Compass_Cal = 2
        Start_Speed_Cal = 3
        End_Speedo_Cal = 4

        License_OK = 5
        License_No = 6

        WP_Saved = 7

        ''' <summary>
        ''' Missing-sensor codes sit above 1000, clear of the unit and setup bands.
        ''' </summary>
        No_GPS = 1001
        No_Compass = 1002
        No_BoatSpeed = 1003


        Canceled = 999

        '     DisplayUnits = 100s
        DepthUnitsM = 100       'OK
        DepthUnitsFt = 101      'OK

        SpeedUnitsMS = 200      'OK
        SpeedUnitsKnots = 201   'OK
        SpeedUnitsMPH = 203     'OK

        TempUnitsC = 301        'OK
        TempUnitsF = 302        'OK

        VolUnitsLiters = 400    'ok
        VolUnitsGallons = 401   'OK
        '     Install = 500s
        NumEngines = 500        'OK
        NumTanks = 600          'OK
        NumBatteries = 700      'OK
        Keeltype = 800          'OK
        '     Data = 2000s
        BoatName = 2000
        KeelDraftM = 2001
        SounderOffset = 2003
        DepthsFromWL = 2010
        DepthsFromKeel = 2011

        '    GPS Stats
        TripDist = 3000
        AVGspeed = 3001

    End Enum

    ''' <summary>
    ''' Every member has an explicit value, so the position of Set_WP after the speedo codes changes
    ''' nothing. Renumbering a member changes the value that other code compares against.
    ''' </summary>
    Public Enum ActionCode
        '    Compass
        Start_Compass_Cal = 1
        Cancel_Compass_Cal = 2
        '     Wind Sensor
        Wind_Cal = 4
        WindPlus1 = 5
        WindMinus1 = 6
        '    Speedo Cal
        Speedo_Cal_Low = 30
        Speedo_Cal_Mid = 31
        Speedo_Cal_Hi = 32
        '    WP 
        Set_WP = 15
        '    Licensing
        GetLicense = 16
        '     DisplayUnits = 100s
        DepthUnitsM = 100       'OK
        DepthUnitsFt = 101      'OK

        SpeedUnitsMS = 200      'OK
        SpeedUnitsKnots = 201   'OK
        SpeedUnitsMPH = 203     'OK

        TempUnitsC = 301        'OK
        TempUnitsF = 302        'OK

        VolUnitsLiters = 400    'ok
        VolUnitsGallons = 401   'OK
        'data_manager requests
        GetSetup = 500      'returns number of engines , tanks and batteries
    End Enum

    Public Structure Devi
        'compass deviation Table - not finished from compass but from GPS Heading.
        Dim GPSheading As Double
        Dim Compassheading As Double
    End Structure

End Module
