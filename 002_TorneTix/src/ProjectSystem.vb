Imports DotNetSupp
Imports Autodesk.AutoCAD.Geometry

Partial Public Module Project

  '************************************************************************************************
  ''' <summary>
  ''' The record of coordinate system SysNam from the system table; with no name, the drawing's
  ''' system (DwgCodeGet). ValRes is False when the name is not in the table; UniVal then holds the
  ''' drawing's own units, so callers asking for the project units still get them.
  ''' </summary>
  Public Function SystemDetails(Optional ByVal SysNam As String = "") As PrjDatRec

    Dim RetRec As New PrjDatRec
    If Not GenStrings.IsValid(SysNam) Then SysNam = DwgCodeGet()

    If GenStrings.IsValid(SysNam) Then
      Initialize()
      Dim SysRow As DataRow() = SysTbl.Select("AutCod = '" + SysNam.Replace("'", "''") + "'")
      If SysRow.Length > 0 Then
        Dim ChkRow As DataRow = SysRow(0)
        RetRec.AutCod = ColText(ChkRow, "AutCod")
        RetRec.PriGrp = ColText(ChkRow, "PriGrp")
        RetRec.SecGrp = ColText(ChkRow, "SecGrp")
        RetRec.DesStr = ColText(ChkRow, "DesStr")
        RetRec.SysRef = ColText(ChkRow, "SysRef")
        RetRec.SysAdj = ColText(ChkRow, "SysAdj")
        RetRec.SysTyp = ColText(ChkRow, "SysTyp")
        RetRec.EpsCod = CInt(ColValue(ChkRow, "EpsCod"))
        RetRec.UniVal = CInt(ColValue(ChkRow, "UniVal"))
        RetRec.CrdMin = New Point3d(ColValue(ChkRow, "EasMin"), ColValue(ChkRow, "NorMin"), 0.0)
        RetRec.CrdMax = New Point3d(ColValue(ChkRow, "EasMax"), ColValue(ChkRow, "NorMax"), 0.0)
        RetRec.GeoMin = New Point3d(ColValue(ChkRow, "LonMin"), ColValue(ChkRow, "LatMin"), 0.0)
        RetRec.GeoMax = New Point3d(ColValue(ChkRow, "LonMax"), ColValue(ChkRow, "LatMax"), 0.0)
        RetRec.ValRes = True
      End If
    End If

    If Not RetRec.ValRes Then RetRec.UniVal = CInt(ActDbs.Insunits)

    Return RetRec

  End Function

  ' Text of a column of the system table; "" when the column is missing or empty.
  Private Function ColText(ByVal ChkRow As DataRow, ByVal ColNam As String) As String
    If Not ChkRow.Table.Columns.Contains(ColNam) OrElse IsDBNull(ChkRow(ColNam)) Then Return ""
    Return CStr(ChkRow(ColNam))
  End Function

  ' Number in a column of the system table; 0 when the column is missing or empty.
  Private Function ColValue(ByVal ChkRow As DataRow, ByVal ColNam As String) As Double
    If Not ChkRow.Table.Columns.Contains(ColNam) OrElse IsDBNull(ChkRow(ColNam)) Then Return 0.0
    Return CDbl(ChkRow(ColNam))
  End Function

End Module
