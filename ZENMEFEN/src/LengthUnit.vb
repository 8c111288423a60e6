''' <summary>
''' Metric length units ordered from kilometre (0) down to nanometre (8).
''' </summary>
Public Enum LengthUnit
    Km
    hm
    dam
    m
    dm
    cm
    mm
    [μm]
    nm
End Enum
