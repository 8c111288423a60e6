' Enumerates coordinate notations (DMS, DM, DD), the two axes, and hemisphere representation
' styles.
Namespace Geo

Public Enum CoordinateNotationEnum
    DMS
    DM
    DD
End Enum
Public Enum CoordinateEnum
    Latitude
    Longitude
End Enum
Public Enum HemisphereRepresentationEnum
    Hemisphere
    [Decimal]
End Enum

End Namespace
