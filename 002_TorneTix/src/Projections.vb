Namespace Global.Projections

    ''' <summary>
    ''' Result of intersecting two lines given by two points each (SupExtMath.PntIntDirDir): the
    ''' crossing lies inside both segments (IntTrue), on both but at an end of the first (IntEndOne)
    ''' or of the second (IntEndTwo), only on their extensions (IntNone), the lines are parallel
    ''' (Parallel) or lie on one line (Collinear); these two give no crossing point.
    ''' </summary>
    Public Enum IntCodes
        Parallel = 0
        IntTrue = 1
        Collinear = 2
        IntEndOne = 3
        IntEndTwo = 4
        IntNone = 5
    End Enum

End Namespace
