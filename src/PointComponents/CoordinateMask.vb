' Two enumerations of axis selections: CoordinateMask numbers each axis ordering sequentially,
' while CoordinateMaskLegacy combines X, Y and Z bit flags.
Namespace PointComponents
  Public Enum CoordinateMask
    Unset = 0
    X = 1
    XY = 2
    XZ = 3
    XYZ = 4
    XZY = 5
    Y = 6
    YX = 7
    YZ = 8
    YXZ = 9
    YZX = 10
    Z = 11
    ZX = 12
    ZY = 13
    ZXY = 14
    ZYX = 15
  End Enum

  <Flags>
  Public Enum CoordinateMaskLegacy
    None = 0
    X = 1
    Y = 2
    Z = 4
    XY = 3
    XZ = 5
    YZ = 6
    XYZ = 7
  End Enum
End Namespace
