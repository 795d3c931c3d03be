''' <summary>
''' Value type: assigning or passing a record copies it, so edits to a copy never reach the
''' original.
''' </summary>
Friend Structure NetStructure

    Dim StrOid As Autodesk.AutoCAD.DatabaseServices.ObjectId     'structure object id
    Dim StrNam As String               'structure name
    Dim StrDes As String               'structure description

    Dim StrAng As Double               'approach angle
    Dim StrDia As Double               'circular structure diameter
    Dim StrLen As Double               'structure length
    Dim StrWid As Double               'structure width

    Dim StrMat As String               'structure materil
    Dim StrThk As Double               'structure thickness

    Dim RimLoc As Autodesk.AutoCAD.Geometry.Point2d      'structure X & Y coordinate
    Dim RimElv As Double               'structure rim elevation
    Dim SmpElv As Double               'structure sump elevation
    Dim InvInn As Double               'inside inveert elevation
    Dim InvOut As Double               'outside invert elevation

    Dim TypNam As String               '2D/3D block name       

    Public Sub New( _
        ByVal NewNam As String)

        ' Only name and description are set here; material and block name stay Nothing, and the
        ' implicit New NetStructure() leaves the name Nothing too.
        StrNam = NewNam
        StrDes = ""

    End Sub

End Structure 'NetStructure
