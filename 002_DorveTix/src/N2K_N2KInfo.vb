Option Explicit On
Option Strict On

''' <summary>
''' Module members are Shared. The table is built once, before the module is first used, and is then
''' shared by every caller.
''' </summary>
Module N2K_N2KInfo
    ''' <summary>
    ''' Fields declared with Dim in a Structure are public. A default-constructed value has PGN 0,
    ''' all timings 0 and PGNName Nothing.
    ''' </summary>
    Public Structure sN2KInfo
        ''' <summary>
        ''' The key for a row. In _N2KInfo each PGN appears once and the rows run in ascending PGN
        ''' order, from 59392 to 130816, so a lookup by PGN finds at most one row. A new row placed
        ''' by its number keeps that order.
        ''' </summary>
        Dim PGN As UInteger
        ''' <summary>
        ''' The display name is not unique, because 130310 and 130311 both carry "Environmental
        ''' Parameters", so it cannot serve as a key in place of the PGN. Spacing inside a name,
        ''' such as the double space in "Salinity Station  Data", is part of the stored text and
        ''' affects exact string comparisons.
        ''' </summary>
        Dim PGNName As String
        ''' <summary>
        ''' A value of 0 means the table gives no default rate for this PGN. Min, max and timeout
        ''' are then 0 as well.
        ''' </summary>
        Dim DefaultTxRate As UInteger
        ''' <summary>
        ''' The lower bound for the rate. For every row with a nonzero rate, it equals the rate
        ''' divided by 10 but is never below 50. For example, rate 1000 gives 100, rate 1500 gives
        ''' 150, and rate 250 gives 50 rather than 25.
        ''' </summary>
        Dim DefaultTxRateMin As UInteger
        ''' <summary>
        ''' The upper bound for the rate. In the table it is ten times the rate, capped at 60000.
        ''' For example, rate 1500 gives 15000 and rate 100 gives 1000, while rate 10000 (row
        ''' 129044) gives 60000 instead of 100000.
        ''' </summary>
        Dim DefaultTxRateMax As UInteger
        ''' <summary>
        ''' This uses the same units as the rate. Each row with a nonzero rate sets it to twice the
        ''' rate minus 5, so rate 100 gives 195, rate 1000 gives 1995 and rate 2500 gives 4995. Rows
        ''' without a default rate keep 0.
        ''' </summary>
        Dim DefaultTxTimeout As UInteger
        ''' <summary>
        ''' Unlike the four timing fields, this is set on every row, including rows whose rate is 0.
        ''' Values in the table range from 2 to 7, so the default-constructed 0 appears in no row
        ''' and can tell an unfilled value apart from a table entry.
        ''' </summary>
        Dim DefaultTxPriority As UInteger

        ''' <summary>
        ''' The six numeric parameters are all UInteger and follow the field order. Swapping two of
        ''' them, such as the minimum and maximum, still compiles, so check the order when adding a
        ''' row.
        ''' </summary>
        Public Sub New(ByVal P As UInteger, ByVal PName As String, ByVal DTR As UInteger, ByVal DTRN As UInteger, ByVal DTRX As UInteger, ByVal DTTO As UInteger, ByVal DTP As UInteger)
            ' Each assignment takes the parameter at the same position, so a table row reads left
            ' to right as PGN, name, rate, minimum, maximum, timeout and priority. The parameter
            ' names differ from the field names, so Me. only makes the target explicit here.
            Me.PGN = P
            ' The string reference is stored as passed, so a Nothing name would be kept as
            ' Nothing. Every row in the table supplies text.
            Me.PGNName = PName
            ' A 0 here marks a row with no default rate, and every such table row also passes 0
            ' for the next three arguments. For example, "ISO Request" is built as (59904, name,
            ' 0, 0, 0, 0, 6).
            Me.DefaultTxRate = DTR
            Me.DefaultTxRateMin = DTRN
            Me.DefaultTxRateMax = DTRX
            ' For the "Heading/Track Control" row, DTR is 250 and DTTO is 495, which is 2 × 250 −
            ' 5. This matches the rule the other timed rows follow.
            Me.DefaultTxTimeout = DTTO
            ' A structure is a value type, so the value built here is stored in the array element
            ' itself. Reading an element into a local variable gives a copy, and changing that
            ' copy leaves the table row as it was; only writes through _N2KInfo(i) alter it.
            Me.DefaultTxPriority = DTP
        End Sub
    End Structure

    ''' <summary>
    ''' ReadOnly fixes only the array reference. Callers can still overwrite an element, or a field
    ''' of one, because the structure's fields are public.
    ''' </summary>
    Public ReadOnly _N2KInfo() As sN2KInfo = {
        New sN2KInfo(59392, "ISO Acknowledgment", 0, 0, 0, 0, 6), _
        New sN2KInfo(59904, "ISO Request", 0, 0, 0, 0, 6), _
        New sN2KInfo(60928, "ISO Address Claim", 0, 0, 0, 0, 6), _
        New sN2KInfo(61184, "Manu. Proprietary single-frame addressed", 0, 0, 0, 0, 7), _
        New sN2KInfo(65280, "Manu. Proprietary single-frame non-addressed", 0, 0, 0, 0, 7), _
        New sN2KInfo(126208, "NMEA -  Request group function", 0, 0, 0, 0, 3), _
        New sN2KInfo(126464, "PGN List - Transmit PGN's group function", 0, 0, 0, 0, 6), _
        New sN2KInfo(126720, "Manu. Proprietary fast-packet addressed", 0, 0, 0, 0, 7), _
        New sN2KInfo(126992, "System Time", 1000, 100, 10000, 1995, 3), _
        New sN2KInfo(126996, "Product Information", 0, 0, 0, 0, 6), _
        New sN2KInfo(126998, "Configuration Information", 0, 0, 0, 0, 6), _
        New sN2KInfo(127237, "Heading/Track Control", 250, 50, 2500, 495, 2), _
        New sN2KInfo(127245, "Rudder", 100, 50, 1000, 195, 2), _
        New sN2KInfo(127250, "Vessel Heading", 100, 50, 1000, 195, 2), _
        New sN2KInfo(127251, "Rate of Turn", 100, 50, 1000, 195, 2), _
        New sN2KInfo(127257, "Attitude", 1000, 100, 10000, 1995, 3), _
        New sN2KInfo(127258, "Magnetic Variation", 1000, 100, 10000, 1995, 7), _
        New sN2KInfo(127488, "Engine Parameters, Rapid Update", 100, 50, 1000, 195, 2), _
        New sN2KInfo(127489, "Engine Parameters, Dynamic", 500, 50, 5000, 995, 2), _
        New sN2KInfo(127493, "Transmission Parameters, Dynamic", 100, 50, 1000, 195, 2), _
        New sN2KInfo(127496, "Trip Parameters, Vessel", 1000, 100, 10000, 1995, 5), _
        New sN2KInfo(127497, "Trip Parameters, Engine", 1000, 100, 10000, 1995, 5), _
        New sN2KInfo(127498, "Engine Parameters, Static", 0, 0, 0, 0, 5), _
        New sN2KInfo(127501, "Binary Switch Bank Status", 0, 0, 0, 0, 3), _
        New sN2KInfo(127502, "Switch Bank Control", 0, 0, 0, 0, 3), _
        New sN2KInfo(127503, "AC Input Status", 1500, 150, 15000, 2995, 6), _
        New sN2KInfo(127504, "AC Output Status", 1500, 150, 15000, 2995, 6), _
        New sN2KInfo(127505, "Fluid Level", 2500, 250, 25000, 4995, 6), _
        New sN2KInfo(127506, "DC Detailed Status", 1500, 150, 15000, 2995, 6), _
        New sN2KInfo(127507, "Charger Status", 1500, 150, 15000, 2995, 6), _
        New sN2KInfo(127508, "Battery Status", 1500, 150, 15000, 2995, 6), _
        New sN2KInfo(127509, "Inverter Status", 1500, 150, 15000, 2995, 6), _
        New sN2KInfo(127510, "Charger Configuration Status", 0, 0, 0, 0, 6), _
        New sN2KInfo(127511, "Inverter Configuration Status", 0, 0, 0, 0, 6), _
        New sN2KInfo(127512, "AGS Configuration Status", 0, 0, 0, 0, 6), _
        New sN2KInfo(127513, "Battery Configuration Status", 0, 0, 0, 0, 6), _
        New sN2KInfo(127514, "AGS Status", 1500, 150, 15000, 2995, 6), _
        New sN2KInfo(128259, "Speed, Water referenced", 1000, 100, 10000, 1995, 2), _
        New sN2KInfo(128267, "Water Depth", 1000, 100, 10000, 1995, 3), _
        New sN2KInfo(128275, "Distance Log", 1000, 100, 10000, 1995, 6), _
        New sN2KInfo(128520, "Tracked Target Data", 1000, 100, 10000, 1995, 2), _
        New sN2KInfo(129025, "Position, Rapid Update", 100, 50, 1000, 195, 2), _
        New sN2KInfo(129026, "COG & SOG, Rapid Update", 250, 50, 2500, 495, 2), _
        New sN2KInfo(129027, "Position Delta, High Precision Rapid Update", 100, 50, 1000, 195, 2), _
        New sN2KInfo(129028, "Altitude Delta, High Precision Rapid Update", 100, 50, 1000, 195, 2), _
        New sN2KInfo(129029, "GNSS Position Data", 1000, 100, 10000, 1995, 3), _
        New sN2KInfo(129033, "Time & Date", 1000, 100, 10000, 1995, 3), _
        New sN2KInfo(129038, "AIS Structure A Position Report", 0, 0, 0, 0, 4), _
        New sN2KInfo(129039, "AIS Structure B Position Report", 0, 0, 0, 0, 4), _
        New sN2KInfo(129040, "AIS Structure B Extended Position Report", 0, 0, 0, 0, 4), _
        New sN2KInfo(129044, "Datum", 10000, 1000, 60000, 19995, 6), _
        New sN2KInfo(129045, "User Datum Settings", 0, 0, 0, 0, 6), _
        New sN2KInfo(129283, "Cross Track Error", 1000, 100, 10000, 1995, 3), _
        New sN2KInfo(129284, "Navigation Data", 1000, 100, 10000, 1995, 3), _
        New sN2KInfo(129285, "Navigation - Route/WP information", 0, 0, 0, 0, 6), _
        New sN2KInfo(129291, "Set & Drift, Rapid Update", 1000, 100, 10000, 1995, 3), _
        New sN2KInfo(129301, "Time to/from Mark", 1000, 100, 10000, 1995, 3), _
        New sN2KInfo(129302, "Bearing and Distance between two Marks", 0, 0, 0, 0, 6), _
        New sN2KInfo(129538, "GNSS Control Status", 0, 0, 0, 0, 6), _
        New sN2KInfo(129539, "GNSS DOPs", 1000, 100, 10000, 1995, 6), _
        New sN2KInfo(129540, "GNSS Sats in View", 1000, 100, 10000, 1995, 6), _
        New sN2KInfo(129541, "GPS Almanac Data", 0, 0, 0, 0, 6), _
        New sN2KInfo(129542, "GNSS Pseudorange Noise Statistics", 1000, 100, 10000, 1995, 6), _
        New sN2KInfo(129545, "GNSS RAIM Output", 0, 0, 0, 0, 6), _
        New sN2KInfo(129546, "GNSS RAIM Settings", 0, 0, 0, 0, 6), _
        New sN2KInfo(129547, "GNSS Pseudorange Error Statistics", 0, 0, 0, 0, 6), _
        New sN2KInfo(129549, "DGNSS Corrections", 0, 0, 0, 0, 6), _
        New sN2KInfo(129550, "GNSS Differential Correction Receiver Interface", 0, 0, 0, 0, 6), _
        New sN2KInfo(129551, "GNSS Differential Correction Receiver Signal", 0, 0, 0, 0, 6), _
        New sN2KInfo(129556, "GLONASS Almanac Data", 0, 0, 0, 0, 6), _
        New sN2KInfo(129792, "AIS DGNSS Broadcast Binary Message", 0, 0, 0, 0, 6), _
        New sN2KInfo(129793, "AIS UTC and Date Report", 0, 0, 0, 0, 7), _
        New sN2KInfo(129794, "AIS Structure A Static and Voyage Related Data", 0, 0, 0, 0, 7), _
        New sN2KInfo(129795, "AIS Addressed Binary Message", 0, 0, 0, 0, 7), _
        New sN2KInfo(129796, "AIS Acknowledge", 0, 0, 0, 0, 7), _
        New sN2KInfo(129797, "AIS Binary Broadcast Message", 0, 0, 0, 0, 7), _
        New sN2KInfo(129798, "AIS SAR Aircraft Position Report", 0, 0, 0, 0, 7), _
        New sN2KInfo(129799, "Radio Frequency/Mode/Power", 0, 0, 0, 0, 3), _
        New sN2KInfo(129800, "AIS UTC/Date Inquiry", 0, 0, 0, 0, 7), _
        New sN2KInfo(129801, "AIS Addressed Safety Related Message", 0, 0, 0, 0, 7), _
        New sN2KInfo(129802, "AIS Safety Related Broadcast Message", 0, 0, 0, 0, 7), _
        New sN2KInfo(129803, "AIS Interrogation", 0, 0, 0, 0, 7), _
        New sN2KInfo(129804, "AIS Assignment Mode Command", 0, 0, 0, 0, 7), _
        New sN2KInfo(129805, "AIS Data Link Management Message", 0, 0, 0, 0, 7), _
        New sN2KInfo(129808, "DSC Call Information", 0, 0, 0, 0, 4), _
        New sN2KInfo(130052, "Loran-C TD Data", 1000, 100, 10000, 1995, 3), _
        New sN2KInfo(130053, "Loran-C Range Data", 1000, 100, 10000, 1995, 3), _
        New sN2KInfo(130054, "Loran-C Signal Data", 1000, 100, 10000, 1995, 3), _
        New sN2KInfo(130064, "Route and WP Service - Database List", 0, 0, 0, 0, 7), _
        New sN2KInfo(130065, "Route and WP Service - Route List", 0, 0, 0, 0, 7), _
        New sN2KInfo(130066, "Route and WP Service - Route/WP-List Attributes", 0, 0, 0, 0, 7), _
        New sN2KInfo(130067, "Route and WP Service - Route - WP Name & Position", 0, 0, 0, 0, 7), _
        New sN2KInfo(130068, "Route and WP Service - Route - WP Name", 0, 0, 0, 0, 7), _
        New sN2KInfo(130069, "Route and WP Service - XTE Limit & Navigation Method", 0, 0, 0, 0, 7), _
        New sN2KInfo(130070, "Route and WP Service - WP Comment", 0, 0, 0, 0, 7), _
        New sN2KInfo(130071, "Route and WP Service - Route Comment", 0, 0, 0, 0, 7), _
        New sN2KInfo(130072, "Route and WP Service - Database Comment", 0, 0, 0, 0, 7), _
        New sN2KInfo(130073, "Route and WP Service - Radius of Turn", 0, 0, 0, 0, 7), _
        New sN2KInfo(130074, "Route and WP Service - WP List - WP Name & Position", 0, 0, 0, 0, 7), _
        New sN2KInfo(130306, "Wind Data", 100, 50, 1000, 195, 2), _
        New sN2KInfo(130310, "Environmental Parameters", 500, 50, 5000, 995, 5), _
        New sN2KInfo(130311, "Environmental Parameters", 500, 50, 5000, 995, 5), _
        New sN2KInfo(130312, "Temperature", 2000, 200, 20000, 3995, 5), _
        New sN2KInfo(130313, "Humidity", 0, 0, 0, 0, 5), _
        New sN2KInfo(130314, "Actual Pressure", 2000, 200, 20000, 3995, 5), _
        New sN2KInfo(130315, "Set Pressure", 0, 0, 0, 0, 5), _
        New sN2KInfo(130320, "Tide Station Data", 1000, 100, 10000, 1995, 6), _
        New sN2KInfo(130321, "Salinity Station  Data", 1000, 100, 10000, 1995, 6), _
        New sN2KInfo(130322, "Current Station Data", 1000, 100, 10000, 1995, 6), _
        New sN2KInfo(130323, "Meteorological Station Data", 1000, 100, 10000, 1995, 6), _
        New sN2KInfo(130324, "Moored Buoy Station Data", 1000, 100, 10000, 1995, 6), _
        New sN2KInfo(130576, "Small Craft Status", 200, 50, 2000, 395, 2), _
        New sN2KInfo(130577, "Direction Data", 1000, 100, 10000, 1995, 3), _
        New sN2KInfo(130578, "Vessel Speed Components", 250, 50, 2500, 495, 2), _
        New sN2KInfo(130816, "Manu. Proprietary fast-packet non-addressed", 0, 0, 0, 0, 7)
    }
End Module
