''' <summary>
''' Groups one public field for each kind of PGNcommon record, plus fixed-size arrays for equipment
''' that can appear more than once. Visual Basic array bounds are upper indices, so engines,
''' inverters and generators each get four slots (0 to 3), and tanks, batteries and battery details
''' get sixteen (0 to 15).
''' </summary>
Public Class AllData
    Public MyAttitude As PGNcommon.BoatAttitude
    Public MyHeading As PGNcommon.HeadingData
    Public MyNavData As PGNcommon.NavData
    Public MyBoatSpeed As PGNcommon.BoatSpeed
    Public MyDepth As PGNcommon.DepthData
    Public MyGPSLL As PGNcommon.GPSLL
    Public MyGPSCourse As PGNcommon.GPSCourse
    Public MyXTE As PGNcommon.XTEdata
    Public MyWind As PGNcommon.WindData
    Public MyEnviron As PGNcommon.Environ
    Public MyMagVar As PGNcommon.MagVar
    Public MyDate As PGNcommon.Date_Time
    Public MyEngines(3) As PGNcommon.EngData
    Public MyTanks(15) As PGNcommon.FluidData
    Public MyInverters(3) As PGNcommon.InvertStatus
    Public MyBatteries(15) As PGNcommon.BatStatus
    Public MyBatDetail(15) As PGNcommon.BatDetail
    Public MyGenerators(3) As PGNcommon.GenStatus
End Class
