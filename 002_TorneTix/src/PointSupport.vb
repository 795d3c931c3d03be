' Maps point-file format descriptions to whether each can be read, written, or both, and turns
' that map into import and export filter lists. Reading and writing both go through a PointFile. A
' read imports the named file and keeps its points only if the import left the PointFile valid. A
' write hands the caller's list to a PointFile and returns what its export reports.
Imports System.IO
Imports DotNetSupp.GenBoolean

Public Module PointSupport

    ''' <summary>
    ''' The dictionary is rebuilt on every call, so callers share no state. Keys are filter
    ''' descriptions and must be unique, because Add throws on a repeated key; the two *.crd entries
    ''' differ in wording, so both are kept. Item1 marks a format as importable and Item2 as
    ''' exportable.
    ''' </summary>
    Private Function PntFiltDict() As Dictionary(Of String, BooleanPair)
        Dim mDict As New Dictionary(Of String, BooleanPair)
        mDict.Add("AASHTO SDMS Calculated File (*.cal)", New BooleanPair(True, True))
        mDict.Add("ASCII Data File (*.dat)", New BooleanPair(True, True))
        mDict.Add("ASCII Text File (*.asc)", New BooleanPair(True, True))
        mDict.Add("ASCII Text File (*.txt)", New BooleanPair(True, True))
        ' A False second value keeps this format off the export list while leaving it on the
        ' import list.
        mDict.Add("AGT ProCogo File (*.cgo)", New BooleanPair(True, False))
        mDict.Add("AGT ProCogo Database (*.cgx)", New BooleanPair(True, False))
        mDict.Add("Autodesk Land Desktop Database (*.mdb)", New BooleanPair(True, False))
        mDict.Add("Autodesk Uploadable File (*.auf)", New BooleanPair(True, True))
        mDict.Add("Carlson Civil/Survey File (*.crdb)", New BooleanPair(True, True))
        mDict.Add("Carlson Survey/SurvCADD File (*.crd)", New BooleanPair(True, True))
        mDict.Add("C&G Survey Coordinates (*.crd)", New BooleanPair(True, False))
        mDict.Add("Comma Separated Values (*.csv)", New BooleanPair(True, False))
        mDict.Add("CivilSoft Coordinates (*.pro)", New BooleanPair(True, True))
        ' These entries are export-only, because a False first value keeps them out of
        ' PntImportFilters.
        mDict.Add("dBase Database File (*.dbf)", New BooleanPair(False, True))
        mDict.Add("Drawing Exchange File (*.dxf)", New BooleanPair(False, True))
        mDict.Add("Drawing Script File (*.scr)", New BooleanPair(False, True))
        mDict.Add("ESRI Shape File (*.shp)", New BooleanPair(False, True))
        mDict.Add("Extensible Markup Language (*.xml)", New BooleanPair(False, True))
        mDict.Add("Leica GSI Coordinates (*.gsi)", New BooleanPair(True, False))
        mDict.Add("Microsoft Excel OpenXML Spreadsheet (*.xlsx)", New BooleanPair(True, True))
        mDict.Add("MinePro Loop Coordinates (*.lup)", New BooleanPair(True, False))
        mDict.Add("Simplicity Point File (*.zak)", New BooleanPair(True, False))
        mDict.Add("Trimble JOB XML Export (*.jxl)", New BooleanPair(True, False))
        mDict.Add("Tripod Data Systems CR5 File (*.cr5)", New BooleanPair(True, True))
        mDict.Add("Tripod Data Systems TDS File (*.tds)", New BooleanPair(True, False))
        Return mDict
    End Function

    Public Function PntImportFilters() As List(Of String)
        Dim mLst As New List(Of String)
        For Each mKvp As KeyValuePair(Of String, BooleanPair) In PntFiltDict()
            If mKvp.Value.Item1 = True Then
                mLst.Add(mKvp.Key)
            End If
        Next
        ' The import list is sorted alphabetically, so the AASHTO entry comes first; the export
        ' list is left unsorted and follows the dictionary's enumeration order.
        mLst.Sort()
        Return mLst
    End Function

    Public Function PntExportFilters() As List(Of String)
        Dim mLst As New List(Of String)
        For Each mKvp As KeyValuePair(Of String, BooleanPair) In PntFiltDict()
            If mKvp.Value.Item2 = True Then
                mLst.Add(mKvp.Key)
            End If
        Next
        Return mLst
    End Function

    ''' <summary>
    ''' A failed or invalid import yields an empty list rather than partial data; a valid one
    ''' returns the PointFile's own SurveyPoints list.
    ''' </summary>
    Public Function PntFileRead(ByVal FilNam As String) As List(Of SurveyPoint)
        Dim mLst As New List(Of SurveyPoint)
        Dim mPntFil As New PointFile
        mPntFil.Import(FilNam)
        If mPntFil.IsValid = True Then
            mLst = mPntFil.SurveyPoints
        End If
        mPntFil = Nothing
        Return mLst
    End Function

    ''' <summary>
    ''' PntLst is passed ByRef but is never reassigned here; that same list instance becomes the
    ''' PointFile's points before Export runs, and Export's result is returned unchanged.
    ''' </summary>
    Public Function PntFileWrite(ByVal FilNam As String, ByRef PntLst As List(Of SurveyPoint)) As Boolean
        Dim Retval As Boolean = False
        Dim mSrvPntFil As New PointFile
        mSrvPntFil.SurveyPoints = PntLst
        Retval = mSrvPntFil.Export(FilNam)
        mSrvPntFil = Nothing
        Return Retval
    End Function

End Module
