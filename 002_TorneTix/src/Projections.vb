Namespace Global.Projections

    ''' <summary>
    ''' Result of intersecting two lines given by two points each (SupExtMath.PntIntDirDir): the
    ''' crossing lies on both segments (IntTrue), only on their extensions (IntNone), the lines are
    ''' parallel (Parallel) or lie on one line (Collinear).
    ''' </summary>
    Public Enum IntCodes
        Parallel = 0
        IntTrue = 1
        Collinear = 2
        IntNone = 3
    End Enum

End Namespace
