Namespace Global.Projections

    ''' <summary>
    ''' Result of intersecting two lines given by two points each (SupExtMath.PntIntDirDir): the
    ''' crossing lies on both segments (IntTrue), only on their extensions (IntNone), the lines are
    ''' parallel (Parallel) or lie on one line (Collinear). A positive value is a crossing.
    ''' </summary>
    Public Enum IntCodes
        IntNone = -1
        Parallel = 0
        IntTrue = 1
        Collinear = 2
    End Enum

End Namespace
