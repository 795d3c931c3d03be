''' <summary>
''' Value type: a record taken from a list or array is a copy, so field edits are lost unless
''' written back.
''' </summary>
Friend Structure NetPipe

    Dim PipOid As Autodesk.AutoCAD.DatabaseServices.ObjectId     'pipe object id
    Dim PipNam As String               'pipe name        
    Dim PipDes As String               'pipe description

    Dim BegStr As String               'begin structure name
    Dim BegOid As Autodesk.AutoCAD.DatabaseServices.ObjectId     'begin structure object id
    Dim EndStr As String               'ending structure name
    Dim EndOid As Autodesk.AutoCAD.DatabaseServices.ObjectId     'ending structure object id

    Dim PipSiz As Double               'pipe size
    Dim PipMat As String               'pipe material
    Dim PipThk As Double               'pipe thickness

    Dim BegPnt As Autodesk.AutoCAD.Geometry.Point2d      'first pipe point
    Dim BegElv As Double               'first point elevation
    Dim EndPnt As Autodesk.AutoCAD.Geometry.Point2d      'last pipe point
    Dim EndElv As Double               'last point elevation

    Dim TypNam As String               '2D/3D block name 

    Public Sub New( _
            ByVal NewNam As String)

        PipNam = NewNam
        ' End structure names start empty rather than Nothing, so string members can be called on
        ' them before a pipe is linked; material and block name stay Nothing.
        BegStr = ""
        EndStr = ""

    End Sub

End Structure 'NetPipe
