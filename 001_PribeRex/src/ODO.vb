''' <summary>
''' Plain value type grouping six public numeric trip statistics fields.
''' </summary>
Public Structure ODO
    Public MaxSpeedHit As Single
    Public MovingSecs As Double
    Public AVGstart As Double
    Public AVGstartDist As Double
    Public AVGspeed As Single
    Public TripDist As Double
End Structure
