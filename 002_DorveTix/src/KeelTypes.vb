''' <summary>
''' Keel shapes in the order the depth gauges number their keel images (0 full keel, 1 fin keel).
''' </summary>
Public Enum KeelTypes
    FullKeel
    FinKeel
    TrawlerKeel
    PlaningInb
    PlaningOutb
    BulbKeel
    Zdrive
End Enum
