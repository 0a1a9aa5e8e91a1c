''' <summary>
''' Five layout choices, implicitly numbered 0 through 4 in declaration order, so reordering members
''' changes their underlying values.
''' </summary>
Public Enum GaugeLayoutOption
    one
    two
    three
    twoXtwo
    threeXthree
End Enum
