''' <summary>
''' How the pipe network tools draw pipes and structures in 3d: as solids (UseSol) or as
''' entities given a thickness (UseThk).
''' </summary>
Public Enum Draw3dMode
    UseSol = 0
    UseThk = 1
End Enum
