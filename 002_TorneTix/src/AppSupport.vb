' Holds the add-in's shared names, settings and state, plus helpers for reading database files and
' picking items from a list. Module-level fields are set once when the module initializes, some
' from the registry, and other code then reads or changes them. The four database functions share
' one pattern: extract a helper executable from SupportExec.bin into the temp folder, run it with
' a command verb and quoted arguments, then collect its answer either from XML files it writes or
' from its standard output, and delete the executable. The two SelectItem overloads show a
' GenSelectCls dialog centred on the active editor window, themed by AppUseBlu, and return the
' chosen text.
Imports System.Windows.Forms
Imports System.Drawing
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DotNetSupp
Imports DotNetSupp.GenStrings
Imports System.IO
Imports System.Data
Imports System.Windows.Forms.Application

Module AppSupport

#Region "Variables"
#Region "Constants"
    Public Const AppKey As String = "MapWorks"                                  'Key Name for Layer, Block, File addition
    Public Const AppIni As String = "MW"                                        'Initial Name of Point, Alignment etc.
    Public Const AppPntSel As String = "INSERT"                                 'To docmentation
    Public Const AidFigOfs As String = "DSMW_FEALNKOFS"                         'Dictionary name for adding feature table plus field
    Public Const AidUpdSig As String = "DSMW_UPDATE"                            'Breakline SubD signature
    Public Const AidBrkTag As String = "DSMW_BREAKTAG"                          'Breakline TIN Hull tag
    Public Const AidBndTag As String = "DSMW_BOUNDTAG"                          'Boundary TIN Hull tag
    Public Const AidSecTag As String = "DSMW_SECSRC"                            'Section Source SubD signature
    Public Const AidSmpTag As String = "DSMW_SECSMP"                            'Section Sample SubD signature
    Public Const AppSurBlk As String = "MapWorks Surface Geometry Block"        'Surface Block Name
    Public Const AidLnkGeo As String = "DSCS_LNKGEOUPD"                         'Pipe network geometry update
    Public Const AppSet As String = "AppGenSet"                                 'INI Application Settings
    Public Const SitSep As String = ""                                          'Path separator value
#End Region

    Public AppLstOid As ObjectId
    Public AppOvrObj As RegenOverrule

    Public AppCmdEch As Boolean = True                                          'Command script commmand echo
    Public AppUseBlu As Boolean = False                                         'Use dark theme
    Public AppHovPnt As Boolean = False                                         'Hover for Point indicator active
    Public AppHovTri As Boolean = False                                         'Hover for triangle active
    ''' <summary>
    ''' Assigning Nothing to a Point3d structure gives its default value, so these points start at
    ''' the origin rather than being empty.
    ''' </summary>
    Public AppHovCen As Point3d = Nothing                                       'Hover center point reference
    Public AppHovSur As String = ""                                             'Hover surface name
    Public AppLstGps As Point3d = Nothing                                       'Last global point value
    Public AppMidOrd As Double = GenMidOrd                                      'Is extended Map Ordinate
    Public AppPntDec As Integer = PntDecTol                                     'Point location text value
    Public AppDynUpd As Boolean = GenDynUpd                                     'Reactors on close of editors
    Public AppUdpCls As String = "Unclassified"
    Public AppDelLst As New List(Of String)                                     'Dynamic block deletetion and editor open check
    Public AppUpdAct As Boolean = False                                         'Update active check
    Public AppUpdLst As New List(Of ObjectId)                                   'Update pipe list
    ''' <summary>
    ''' Both folders are computed once when the module initializes; AppDatFol is simply the running
    ''' assembly's folder plus "\Data".
    ''' </summary>
    Public AppTopFol As String = My.Application.Info.DirectoryPath              'Folder holding assembly that is running
    Public AppDatFol As String = My.Application.Info.DirectoryPath & "\Data"    'Folder holding data files that will be copied
    ''' <summary>
    ''' Each alert setting is read from the registry once, when the module first loads, with the
    ''' shown default used when the value is absent, so later registry changes are not picked up
    ''' while the module stays loaded.
    ''' </summary>
    Public AppAltDec As Integer = CInt(GenRegistry.RegGetValue("MapWorks", "PrjAltCrd", "AltDec", 2))                   'Decimal placing for high precision alert values
    Public AppAltSys As String = CStr(GenRegistry.RegGetValue("MapWorks", "PrjAltCrd", "AltSys", "LL84"))               'First coordinate system alert, Spherical/Projected
    Public AppAltSph As String = CStr(GenRegistry.RegGetValue("MapWorks", "PrjAltCrd", "SphTpl", "<Y>\P<X>"))           'Spherical value alert text
    Public AppAltPln As String = CStr(GenRegistry.RegGetValue("MapWorks", "PrjAltCrd", "PlnTpl", "N:<Y>\PE:<X>"))       'Projected value alert text

#End Region

#Region "Database"
    ''' <summary>
    ''' Returns every table the helper exports from FilNam as a DataSet built from an XSD schema
    ''' file and an XML data file written to the temp folder.
    ''' </summary>
    Public Function DbGetDataSet(FilNam As String) As DataSet
        Dim ExeNam As String, DatSet As New DataSet
        ExeNam = Path.GetTempPath & "DsDbsJet.exe"
        GenCompression.DecompressFile(My.Application.Info.DirectoryPath & "\SupportExec.bin", "DsDbsJet.exe", Path.GetTempPath)
        Dim XmlSch As String = Path.GetTempPath & "tempfile.xsd"
        Dim XmlAsm As String = Path.GetTempPath & "tempfile.xml"
        ' Old output files are removed first so the File.Exists test below reflects only this run
        ' of the helper.
        File.Delete(XmlSch)
        File.Delete(XmlAsm)
        Using DsJExe As New Diagnostics.Process
            With DsJExe
                .StartInfo.UseShellExecute = False
                .StartInfo.RedirectStandardOutput = True
                .StartInfo.CreateNoWindow = True
                ' Each path is wrapped in double quotes so paths containing spaces reach the
                ' helper as single arguments.
                .StartInfo.Arguments = "/GetDataSet " & InQuotes(FilNam, """") & " " & InQuotes(XmlSch, """") & " " & InQuotes(XmlAsm, """")
                .StartInfo.FileName = ExeNam
                .Start()
                ' The caller blocks here until the helper has finished writing its files.
                .WaitForExit()
            End With
        End Using
        ' When the helper writes no schema file, the DataSet is returned empty instead of raising
        ' an error; only the schema file's presence is checked before the data file is read.
        If File.Exists(XmlSch) = True Then
            ' The schema is loaded before the data so columns get the types it declares rather
            ' than types inferred from the XML.
            DatSet.ReadXmlSchema(XmlSch)
            DatSet.ReadXml(XmlAsm)
            File.Delete(XmlSch)
            File.Delete(XmlAsm)
        End If
        ' The executable is extracted again on every call and removed each time, so
        ' SupportExec.bin must be present beside the assembly for every call.
        File.Delete(ExeNam)
        Return DatSet
    End Function

    ''' <summary>
    ''' Same flow as DbGetDataSet but asks the helper for the single table TblNam, so the result is
    ''' a DataTable; an empty table comes back when no schema file appears.
    ''' </summary>
    Public Function DbGetDataTable(FilNam As String, TblNam As String) As DataTable
        Dim ExeNam As String, DatTbl As New DataTable
        ExeNam = Path.GetTempPath & "DsDbsJet.exe"
        GenCompression.DecompressFile(My.Application.Info.DirectoryPath & "\SupportExec.bin", "DsDbsJet.exe", Path.GetTempPath)
        Dim XmlSch As String = Path.GetTempPath & "tempfile.xsd"
        Dim XmlAsm As String = Path.GetTempPath & "tempfile.xml"
        File.Delete(XmlSch)
        File.Delete(XmlAsm)
        Using DsJExe As New Diagnostics.Process
            With DsJExe
                .StartInfo.UseShellExecute = False
                .StartInfo.RedirectStandardOutput = True
                .StartInfo.CreateNoWindow = True
                .StartInfo.Arguments = "/GetDataTable " & InQuotes(FilNam, """") & " " & InQuotes(TblNam, """") & " " & InQuotes(XmlSch, """") & " " & InQuotes(XmlAsm, """")
                .StartInfo.FileName = ExeNam
                .Start()
                .WaitForExit()
            End With
        End Using
        If File.Exists(XmlSch) = True Then
            DatTbl.ReadXmlSchema(XmlSch)
            DatTbl.ReadXml(XmlAsm)
            File.Delete(XmlSch)
            File.Delete(XmlAsm)
        End If
        File.Delete(ExeNam)
        Return DatTbl
    End Function

    ''' <summary>
    ''' Returns the field names of table TblNam as the helper prints them on standard output, one
    ''' per line; no temp XML files are involved.
    ''' </summary>
    Public Function DbGetFieldList(FilNam As String, TblNam As String) As List(Of String)
        Dim StrVal As String, ResLst As New List(Of String)
        Dim ExeNam As String = Path.GetTempPath & "DsDbsJet.exe"
        GenCompression.DecompressFile(My.Application.Info.DirectoryPath & "\SupportExec.bin", "DsDbsJet.exe", Path.GetTempPath)
        Using DsJExe As New Diagnostics.Process
            With DsJExe
                .StartInfo.UseShellExecute = False
                .StartInfo.RedirectStandardOutput = True
                .StartInfo.CreateNoWindow = True
                .StartInfo.Arguments = "/GetFields " & InQuotes(FilNam, """") & " " & InQuotes(TblNam, """")
                .StartInfo.FileName = ExeNam
                .Start()
                ' Output is read to the end before WaitForExit so the helper cannot stall on a
                ' full output pipe while this call waits for it to exit.
                StrVal = .StandardOutput.ReadToEnd
                .WaitForExit()
            End With
        End Using
        If IsValid(StrVal) = True Then
            ' Drops the last two characters, the final line break, then splits on CR and strips
            ' the LF left at each start; e.g. "A" CR LF "B" CR LF becomes "A" CR LF "B", then "A"
            ' and LF "B", then "A" and "B".
            StrVal = StrVal.Substring(0, StrVal.Length - 2)
            Dim TypArr As String() = StrVal.Split(vbCr)
            For Each TypStr As String In TypArr
                ResLst.Add(TypStr.Replace(vbLf, ""))
            Next
        End If
        File.Delete(ExeNam)
        Return ResLst
    End Function

    ''' <summary>
    ''' Lists the table names in FilNam using the same output parsing as DbGetFieldList.
    ''' </summary>
    Public Function DbGetTableList(FilNam As String) As List(Of String)
        Dim StrVal As String, ResLst As New List(Of String)
        Dim ExeNam As String = Path.GetTempPath & "DsDbsJet.exe"
        GenCompression.DecompressFile(My.Application.Info.DirectoryPath & "\SupportExec.bin", "DsDbsJet.exe", Path.GetTempPath)
        Using DsJExe As New Diagnostics.Process
            With DsJExe
                .StartInfo.UseShellExecute = False
                .StartInfo.RedirectStandardOutput = True
                .StartInfo.CreateNoWindow = True
                .StartInfo.Arguments = "/GetTables " & InQuotes(FilNam, """")
                .StartInfo.FileName = ExeNam
                .Start()
                StrVal = .StandardOutput.ReadToEnd
                .WaitForExit()
            End With
        End Using
        If IsValid(StrVal) = True Then
            StrVal = StrVal.Substring(0, StrVal.Length - 2)
            Dim TypArr As String() = StrVal.Split(vbCr)
            For Each TypStr As String In TypArr
                ResLst.Add(TypStr.Replace(vbLf, ""))
            Next
        End If
        File.Delete(ExeNam)
        Return ResLst
    End Function
#End Region

#Region "Select Class"
    ''' <summary>
    ''' Shows StrLst in a list dialog and returns the chosen item; with RetMul the selections are
    ''' joined into one string with "¦", and a cancelled dialog returns "".
    ''' </summary>
    Public Function SelectItem(Title As String, StrLst As List(Of String), RetMul As Boolean) As String
        Dim ResStr As String = "", SelRec As Rectangle = WindowsRect(ActEdt)
        Using SelFrm As New GenSelectCls
        With SelFrm
            GenForms.SetDark(.Self, AppUseBlu)
            .DesLbl.Visible = False
            .DesTxt.Visible = False
            ' Centres the dialog on the editor window; e.g. an editor at Top 100 with Height 800
            ' and a 400-high form gives Top 100 + (800 - 400) / 2 = 300.
            .Top = SelRec.Top + (SelRec.Height - .Height) / 2
            .Left = SelRec.Left + (SelRec.Width - .Width) / 2
            .Text = Title
            For Each ItmStr As String In StrLst
                .LstBox.Items.Add(ItmStr)
                ' The description box is hidden in this overload, so clearing it on each item has
                ' no visible effect.
                .DesTxt.Text = ""
            Next
            If RetMul = True Then
                .LstBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
            Else
                .LstBox.SelectionMode = System.Windows.Forms.SelectionMode.One
            End If
            ' ShowModalDialog blocks until the user closes the form, after which DialogResult says
            ' whether OK was pressed.
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(.Self)
            If .DialogResult = System.Windows.Forms.DialogResult.OK Then
                If RetMul = False Then
                    ' In single mode the list's Text gives the selected item's text.
                    ResStr = .LstBox.Text
                Else
                    For Each ItmStr As String In .LstBox.SelectedItems
                        ' A separator is placed only once ResStr already holds text, so choosing
                        ' "A" and "C" yields "A¦C" with no leading "¦".
                        ResStr &= IIf(IsValid(ResStr) = True, "¦", "") : ResStr &= ItmStr
                    Next
                End If
            End If
        End With
        End Using
        Return ResStr
    End Function

    ''' <summary>
    ''' Lists the dictionary keys and returns keys only, with the same single, multiple and cancel
    ''' handling as the list overload; the description controls stay visible here.
    ''' </summary>
    Public Function SelectItem(Title As String, StrDic As Dictionary(Of String, String), RetMul As Boolean) As String
        Dim ResStr As String = "", SelRec As Rectangle = WindowsRect(ActEdt)
        Using SelFrm As New GenSelectCls
        With SelFrm
            GenForms.SetDark(.Self, AppUseBlu)
            .Top = SelRec.Top + (SelRec.Height - .Height) / 2
            .Left = SelRec.Left + (SelRec.Width - .Width) / 2
            .Text = Title
            For Each ItmStr As KeyValuePair(Of String, String) In StrDic
                .LstBox.Items.Add(ItmStr.Key)
                ' DesTxt is overwritten on every pass, so it ends up showing the value of the last
                ' dictionary entry.
                .DesTxt.Text = ItmStr.Value
            Next
            If RetMul = True Then
                .LstBox.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
            Else
                .LstBox.SelectionMode = System.Windows.Forms.SelectionMode.One
            End If
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(.Self)
            If .DialogResult = System.Windows.Forms.DialogResult.OK Then
                If RetMul = False Then
                    ResStr = .LstBox.Text
                Else
                    For Each SelStr As String In .LstBox.SelectedItems
                        ResStr &= IIf(IsValid(ResStr) = True, "¦", "") : ResStr &= SelStr
                    Next
                End If
            End If
        End With
        End Using
        Return ResStr
    End Function
#End Region

#Region "Custom Version"
    ''' <summary>
    ''' Always returns the fixed value 24.3; the CurEdt argument is not read.
    ''' </summary>
    Public Function VersionMax(CurEdt As Editor) As Single
        Dim VerMax As Single = 0
        VerMax = 24.3
        Return VerMax
    End Function
#End Region


End Module
