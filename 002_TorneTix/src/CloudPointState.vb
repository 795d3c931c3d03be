Partial Public Module CloudSupport

    ''' <summary>
    ''' State of a cloud point (CloudPoint.S): a new point is active (1); filters and edits set the
    ''' points they remove inactive (0), and Points returns the active ones by default.
    ''' </summary>
    Public Enum PointState As Byte
        Inactive = 0
        Active = 1
    End Enum

End Module
