Imports System.IO
Imports System.Math

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports Application = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>
''' Helpers around the active document's Editor: messages, status and progress, temporary
''' graphics, views, drawing names, help and a few prompts.
''' </summary>
Public Module SupExtEditor

    ''' <summary>The CAD product the add-in runs in.</summary>
    Public Enum ProductEnum
        AutoCAD = 0
        BricsCAD = 1
        IntelliCAD = 2
    End Enum

    ''' <summary>A label found in the drawing: its text, where it sits and (when known) its object.</summary>
    Public Class PntLabType
        Public PntLoc As Point3d
        Public LabStr As String
        Public LabOid As ObjectId
    End Class

    '   help file set by SetHelpFile and the topic of the running command
    Private HlpFil As String = ""
    Private CmdHlp As String = ""

    '   progress state (one meter at a time)
    Private PrgLab As String = ""
    Private PrgTot As Integer = 0
    Private PrgCnt As Integer = 0
    Private PrgPct As Integer = -1

    '   views pushed by the zoom helpers, for ZoomPrevious
    Private ReadOnly VueStk As New Stack(Of Double())

    '   transactions opened by TransPush and closed by TransPop
    Private ReadOnly TrnStk As New Stack(Of Transaction)

#Region "Active objects"

    ''' <summary>The active document's Editor.</summary>
    Public Function ActEdt() As Editor
        Dim ActDoc As Document = Application.DocumentManager.MdiActiveDocument
        If ActDoc Is Nothing Then Return Nothing
        Return ActDoc.Editor
    End Function

    ''' <summary>The active document.</summary>
    Public Function ActDoc() As Document
        Return Application.DocumentManager.MdiActiveDocument
    End Function

    ''' <summary>Model space of the active drawing, open for write in the top transaction.</summary>
    Public Function ActMod() As BlockTableRecord
        Return SupExtDatabase.ModelSpace(SupExtDatabase.ActDbs(), OpenMode.ForWrite)
    End Function

    ''' <summary>The transaction on top of the active database's stack.</summary>
    Public Function ActTrn() As Transaction
        Return SupExtDatabase.ActDbs().TransactionManager.TopTransaction
    End Function

    ''' <summary>The current space (model or paper) of the active drawing, open for write.</summary>
    Public Function ActSpc() As BlockTableRecord
        Dim ActDb As Database = SupExtDatabase.ActDbs()
        Return CType(ActDb.TransactionManager.TopTransaction.GetObject(ActDb.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
    End Function

    ''' <summary>Starts a transaction on the editor's database that TransPop ends (committed).</summary>
    Public Sub TransPush(ByVal Edt As Editor)
        TrnStk.Push(Edt.Document.Database.TransactionManager.StartTransaction())
    End Sub

    ''' <summary>Commits and ends the transaction started by the last TransPush.</summary>
    Public Sub TransPop(ByVal Edt As Editor)
        If TrnStk.Count = 0 Then Exit Sub
        Dim Trn As Transaction = TrnStk.Pop()
        Trn.Commit()
        Trn.Dispose()
    End Sub

#End Region

#Region "Messages, status and progress"

    ''' <summary>
    ''' Writes a message on a new line of the command line. A message of work in progress
    ''' (LinFed False, e.g. "Collecting Points ... ", later repeated with "Done.") also shows in the
    ''' status line until the next one.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub EchoString(ByVal Edt As Editor, ByVal MsgStr As String, Optional ByVal LinFed As Boolean = True)
        If Edt Is Nothing Then Exit Sub
        Edt.WriteMessage(vbLf & MsgStr)
        If Not LinFed Then SetStatus(Edt, MsgStr)
    End Sub

    ''' <summary>Shows a text in the status line (MODEMACRO); an empty text clears it.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub SetStatus(ByVal Edt As Editor, ByVal MsgStr As String)
        Try
            Application.SetSystemVariable("MODEMACRO", MsgStr)
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>Starts a progress count of MaxCnt steps shown as a percentage after the label.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ProgressInit(ByVal Edt As Editor, ByVal PrgStr As String, ByVal MaxCnt As Integer)
        PrgLab = PrgStr
        PrgTot = Max(MaxCnt, 1)
        PrgCnt = 0
        PrgPct = -1
        SetStatus(Edt, PrgLab & " 0%")
    End Sub

    ''' <summary>Advances the progress count by one step.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ProgressBump(ByVal Edt As Editor)
        PrgCnt += 1
        Dim NewPct As Integer = CInt(Min(100, Floor(PrgCnt * 100.0 / Max(PrgTot, 1))))
        If NewPct <> PrgPct Then
            PrgPct = NewPct
            SetStatus(Edt, PrgLab & " " & NewPct.ToString & "%")
        End If
    End Sub

    ''' <summary>Ends the progress count and clears the status line.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ProgressStop(ByVal Edt As Editor)
        PrgTot = 0 : PrgCnt = 0 : PrgPct = -1 : PrgLab = ""
        SetStatus(Edt, "")
    End Sub

    ''' <summary>Brings the command line back to a fresh prompt.</summary>
    Public Sub ShowPrompt(ByVal Edt As Editor)
        Edt.WriteMessage(vbLf)
        Edt.PostCommandPrompt()
    End Sub

    ''' <summary>Shows the text window with the command history.</summary>
    Public Sub ShowTextScreen(ByVal Edt As Editor)
        Application.DisplayTextScreen = True
    End Sub

#End Region

#Region "Help"

    ''' <summary>Names the help file (without extension) in the add-in's folder that ShowHelp opens.</summary>
    Public Sub SetHelpFile(ByVal Edt As Editor, ByVal HlpNam As String)
        Dim InsPth As String = Path.GetDirectoryName(GetType(SupExtEditor).Assembly.Location)
        HlpFil = Path.Combine(InsPth, HlpNam & ".chm")
    End Sub

    ''' <summary>Records the help topic of the running command; an empty topic clears it.</summary>
    Public Sub SetCommandHelp(ByVal Edt As Editor, ByVal HlpTop As String)
        CmdHlp = HlpTop
    End Sub

    ''' <summary>
    ''' Opens the help at the keyword (a leading "@" names a section, e.g. "@support"). Without
    ''' the help file the keyword is told on the command line.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ShowHelp(ByVal Edt As Editor, ByVal HlpKey As String)
        Dim UseKey As String = HlpKey.TrimStart("@"c)
        If HlpFil.Length > 0 AndAlso File.Exists(HlpFil) Then
            Try
                System.Windows.Forms.Help.ShowHelp(Nothing, HlpFil, System.Windows.Forms.HelpNavigator.KeywordIndex, UseKey)
                Exit Sub
            Catch ex As System.Exception
            End Try
        End If
        EchoString(Edt, "DS> Help [" & UseKey & "] not available (" & IIf(HlpFil.Length > 0, HlpFil, "no help file") & ")", True)
    End Sub

#End Region

#Region "Forms"

    ''' <summary>Hides a dialog so the drawing can be picked from.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub FormHide(ByVal Edt As Editor, ByVal UseFrm As System.Windows.Forms.Form, Optional ByVal DoEvt As Boolean = False)
        If UseFrm Is Nothing Then Exit Sub
        UseFrm.Hide()
        If DoEvt Then System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>Shows a dialog hidden by FormHide again and gives it the focus.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub FormShow(ByVal Edt As Editor, ByVal UseFrm As System.Windows.Forms.Form, Optional ByVal DoEvt As Boolean = False)
        If UseFrm Is Nothing Then Exit Sub
        ' A modal dialog that was hidden is still in its ShowDialog loop, so Visible brings it back.
        UseFrm.Visible = True
        UseFrm.Activate()
        If DoEvt Then System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>True when the host shows its dark colour theme (COLORTHEME 0).</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function DarkTheme(ByVal Edt As Editor) As Boolean
        Try
            Return CInt(Application.GetSystemVariable("COLORTHEME")) = 0
        Catch ex As System.Exception
            Return False
        End Try
    End Function

    ''' <summary>The screen rectangle of the host's main window (the working area without one).</summary>
    Public Function WindowsRect(ByVal Edt As Editor) As System.Drawing.Rectangle
        Dim MaiWin As IntPtr = Process.GetCurrentProcess().MainWindowHandle
        If MaiWin <> IntPtr.Zero Then
            Try
                Dim MaiCtl As System.Windows.Forms.Control = System.Windows.Forms.Control.FromHandle(MaiWin)
                If MaiCtl IsNot Nothing Then Return MaiCtl.Bounds
            Catch ex As System.Exception
            End Try
        End If
        Return System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
    End Function

    ''' <summary>The title of the host's main window.</summary>
    Public Function Caption(ByVal Edt As Editor) As String
        Return Process.GetCurrentProcess().MainWindowTitle
    End Function

#End Region

#Region "Product and version"

    ''' <summary>The product the add-in runs in, told by the host's process name.</summary>
    Public Function ProductType(ByVal Edt As Editor) As ProductEnum
        Dim PrcNam As String = Process.GetCurrentProcess().ProcessName.ToLower
        If PrcNam.Contains("bricscad") Then Return ProductEnum.BricsCAD
        If PrcNam.Contains("icad") Then Return ProductEnum.IntelliCAD
        Return ProductEnum.AutoCAD
    End Function

    ''' <summary>The product's name (PRODUCT), or the product type's name.</summary>
    Public Function ProductName(ByVal Edt As Editor) As String
        Try
            Dim PrdNam As String = CStr(Application.GetSystemVariable("PRODUCT"))
            If PrdNam IsNot Nothing AndAlso PrdNam.Length > 0 Then Return PrdNam
        Catch ex As System.Exception
        End Try
        Return ProductType(Edt).ToString
    End Function

    ''' <summary>The running product's registry root under the current user.</summary>
    Public Function ProductKeyFull(ByVal Edt As Editor) As String
        Return HostApplicationServices.Current.UserRegistryProductRootKey
    End Function

    ''' <summary>The host's release as a number, e.g. 24.1 for release 24.1.</summary>
    Public Function VersionNum(ByVal Edt As Editor) As Double
        Dim AppVer As Version = VersionTrue(Edt)
        Return AppVer.Major + AppVer.Minor / 10.0
    End Function

    ''' <summary>The host's version.</summary>
    Public Function VersionTrue(ByVal Edt As Editor) As Version
        Return Application.Version
    End Function

    ''' <summary>The release number written in a drawing file's header (e.g. 18.0 for AC1024).</summary>
    Public Function DwgVersInt(ByVal DwgFil As String) As Double
        Dim HdrStr As String = ""
        Using FilStm As New FileStream(DwgFil, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim HdrBuf(5) As Byte
            Dim RedCnt As Integer = FilStm.Read(HdrBuf, 0, 6)
            HdrStr = System.Text.Encoding.ASCII.GetString(HdrBuf, 0, RedCnt)
        End Using
        Select Case HdrStr
            Case "AC1009" : Return 12.0
            Case "AC1012" : Return 13.0
            Case "AC1014" : Return 14.0
            Case "AC1015" : Return 15.0
            Case "AC1018" : Return 16.0
            Case "AC1021" : Return 17.0
            Case "AC1024" : Return 18.0
            Case "AC1027" : Return 19.0
            Case "AC1032" : Return 22.0
            Case Else : Return 0.0
        End Select
    End Function

    ''' <summary>The drawing format for a release year ("2000" ... "2018"); others give the current one.</summary>
    Public Function DwgVersEnum(ByVal VerStr As String) As DwgVersion
        Select Case VerStr.Trim
            Case "2000" : Return DwgVersion.AC1015
            Case "2004" : Return DwgVersion.AC1800
            Case "2007" : Return DwgVersion.AC1021
            Case "2010" : Return DwgVersion.AC1024
            Case "2013" : Return DwgVersion.AC1027
            Case "2018" : Return DwgVersion.AC1032
            Case Else : Return DwgVersion.Current
        End Select
    End Function

#End Region

#Region "Drawing names and settings"

    ''' <summary>Full path of the editor's drawing.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function FullName(ByVal Edt As Editor) As String
        Return Edt.Document.Name
    End Function

    ''' <summary>Full path of the editor's drawing.</summary>
    Public Function DwgFull(ByVal Edt As Editor) As String
        Return Edt.Document.Name
    End Function

    ''' <summary>File name (with extension) of the editor's drawing.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function DwgName(ByVal Edt As Editor) As String
        Return Path.GetFileName(Edt.Document.Name)
    End Function

    ''' <summary>Folder of the editor's drawing with a trailing separator: callers join a file name straight onto it.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function DwgPath(ByVal Edt As Editor) As String
        Dim DwgFol As String = Path.GetDirectoryName(Edt.Document.Name)
        If String.IsNullOrEmpty(DwgFol) Then DwgFol = CStr(Application.GetSystemVariable("DWGPREFIX")).TrimEnd("\"c, "/"c)
        Return DwgFol & Path.DirectorySeparatorChar
    End Function

    ''' <summary>Folder of the editor's drawing with a trailing separator (DWGPREFIX).</summary>
    Public Function Prefix(ByVal Edt As Editor) As String
        Dim DwgFol As String = DwgPath(Edt)
        If DwgFol.Length > 0 AndAlso Not (DwgFol.EndsWith("\") OrElse DwgFol.EndsWith("/")) Then DwgFol &= Path.DirectorySeparatorChar
        Return DwgFol
    End Function

    ''' <summary>True when the drawing has been saved under a name (DWGTITLED).</summary>
    Public Function Titled(ByVal Edt As Editor) As Boolean
        Return CInt(Application.GetSystemVariable("DWGTITLED")) <> 0
    End Function

    ''' <summary>The drawing's insertion units (INSUNITS).</summary>
    Public Function InsUnits(ByVal Edt As Editor) As Integer
        Return CInt(Edt.Document.Database.Insunits)
    End Function

    ''' <summary>The drawing's default text height (TEXTSIZE).</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function TextSize(ByVal Edt As Editor) As Double
        Return Edt.Document.Database.Textsize
    End Function

    ''' <summary>The drawing's linear precision (LUPREC).</summary>
    Public Function Decimals(ByVal Edt As Editor) As Integer
        Return Edt.Document.Database.Luprec
    End Function

    ''' <summary>The pick box (PICKBOX pixels) in drawing units at the current zoom.</summary>
    Public Function PickSize(ByVal Edt As Editor) As Double
        Return CDbl(Application.GetSystemVariable("PICKBOX")) * PixelSize(Edt)
    End Function

    ''' <summary>The snap spacing (SNAPUNIT) as a point.</summary>
    Public Function GetSnapUnit(ByVal Edt As Editor) As Point3d
        Dim SnpVal As Object = Application.GetSystemVariable("SNAPUNIT")
        If TypeOf SnpVal Is Point2d Then
            Dim SnpPnt As Point2d = CType(SnpVal, Point2d)
            Return New Point3d(SnpPnt.X, SnpPnt.Y, 0)
        End If
        Return CType(SnpVal, Point3d)
    End Function

    ''' <summary>Sets the snap spacing (SNAPUNIT) from a point's X and Y.</summary>
    Public Sub SetSnapUnit(ByVal Edt As Editor, ByVal SnpPnt As Point3d)
        Application.SetSystemVariable("SNAPUNIT", New Point2d(SnpPnt.X, SnpPnt.Y))
    End Sub

    ''' <summary>The number of entities in model space.</summary>
    Public Function ModelCount(ByVal Edt As Editor) As Integer
        Dim EntCnt As Integer = 0
        Dim UseDbs As Database = Edt.Document.Database
        Using Trn As Transaction = UseDbs.TransactionManager.StartTransaction()
            Dim MdlSpc As BlockTableRecord = SupExtDatabase.ModelSpace(UseDbs, OpenMode.ForRead)
            For Each EntOid As ObjectId In MdlSpc
                EntCnt += 1
            Next
            Trn.Commit()
        End Using
        Return EntCnt
    End Function

    ''' <summary>True when model space holds a raster image.</summary>
    Public Function HasImages(ByVal Edt As Editor) As Boolean
        Dim UseDbs As Database = Edt.Document.Database
        Using Trn As Transaction = UseDbs.TransactionManager.StartTransaction()
            Dim MdlSpc As BlockTableRecord = SupExtDatabase.ModelSpace(UseDbs, OpenMode.ForRead)
            For Each EntOid As ObjectId In MdlSpc
                If EntOid.ObjectClass.DxfName = "IMAGE" Then Trn.Commit() : Return True
            Next
            Trn.Commit()
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Finds a drawing file: as given, then beside the current drawing, then in the folders of the
    ''' host's support path; DefFol is tried first when given. Returns "" when not found.
    ''' </summary>
    Public Function FindDrawing(ByVal Edt As Editor, ByVal DwgNam As String, ByVal DefFol As String) As String
        Dim FilNam As String = IIf(Path.HasExtension(DwgNam), DwgNam, DwgNam & ".dwg")
        If File.Exists(FilNam) Then Return Path.GetFullPath(FilNam)
        Dim FolLst As New List(Of String)
        If Not String.IsNullOrEmpty(DefFol) Then FolLst.Add(DefFol)
        FolLst.AddRange(SearchFolders(Edt))
        For Each FolNam As String In FolLst
            Dim TryNam As String = Path.Combine(FolNam, Path.GetFileName(FilNam))
            If File.Exists(TryNam) Then Return TryNam
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Finds a file beside the current drawing or in the support path folders; with SubFol True
    ''' the folders below the drawing's folder are searched too. Returns "" when not found.
    ''' </summary>
    Public Function FindInPath(ByVal Edt As Editor, ByVal FilNam As String, ByVal SubFol As Boolean) As String
        For Each FolNam As String In SearchFolders(Edt)
            Dim TryNam As String = Path.Combine(FolNam, FilNam)
            If File.Exists(TryNam) Then Return TryNam
        Next
        Dim DwgFol As String = DwgPath(Edt)
        If SubFol AndAlso DwgFol.Length > 0 AndAlso Directory.Exists(DwgFol) Then
            Try
                For Each FndNam As String In Directory.GetFiles(DwgFol, FilNam, SearchOption.AllDirectories)
                    Return FndNam
                Next
            Catch ex As System.Exception
            End Try
        End If
        Return ""
    End Function

    Private Function SearchFolders(ByVal Edt As Editor) As List(Of String)
        Dim FolLst As New List(Of String)
        Dim DwgFol As String = DwgPath(Edt)
        If DwgFol.Length > 0 Then FolLst.Add(DwgFol)
        Try
            For Each FolNam As String In CStr(Application.GetSystemVariable("ACADPREFIX")).Split(";"c)
                If FolNam.Trim.Length > 0 Then FolLst.Add(FolNam.Trim)
            Next
        Catch ex As System.Exception
        End Try
        Return FolLst
    End Function

    ''' <summary>A summary of a drawing file: name, size, dates and format.</summary>
    Public Function DwgInformation(ByVal DwgFil As String) As String
        Dim FilInf As New FileInfo(DwgFil)
        Dim RetStr As New System.Text.StringBuilder
        RetStr.AppendLine("Name: " & FilInf.Name)
        RetStr.AppendLine("Folder: " & FilInf.DirectoryName)
        RetStr.AppendLine("Size: " & FilInf.Length.ToString("#,##0") & " bytes")
        RetStr.AppendLine("Created: " & FilInf.CreationTime.ToString)
        RetStr.AppendLine("Modified: " & FilInf.LastWriteTime.ToString)
        RetStr.AppendLine("Release: " & DwgVersInt(DwgFil).ToString("0.0"))
        Return RetStr.ToString
    End Function

    ''' <summary>
    ''' The preview of a drawing file drawn into a square bitmap of ImgSiz pixels, or Nothing when
    ''' it cannot be read.
    ''' </summary>
    Public Function DwgBitmap(ByVal DwgFil As String, ByVal ImgSiz As Integer) As System.Drawing.Bitmap
        Try
            Using SrcDbs As New Database(False, True)
                SrcDbs.ReadDwgFile(DwgFil, FileShare.Read, True, "")
                Using Trn As Transaction = SrcDbs.TransactionManager.StartTransaction()
                    Dim MdlSpc As BlockTableRecord = SupExtDatabase.ModelSpace(SrcDbs, OpenMode.ForRead)
                    Dim BmpOut As System.Drawing.Bitmap = SupExtBlockRec.ImageCapture(MdlSpc, ImgSiz, ImgSiz, 1.0)
                    Trn.Commit()
                    Return BmpOut
                End Using
            End Using
        Catch ex As System.Exception
            Return Nothing
        End Try
    End Function

#End Region

#Region "Views"

    '   drawing units per screen pixel at the current zoom
    Private Function PixelSize(ByVal Edt As Editor) As Double
        Dim VueHgt As Double = CDbl(Application.GetSystemVariable("VIEWSIZE"))
        Dim ScrHgt As Double = 800
        Try
            Dim ScrSiz As Object = Application.GetSystemVariable("SCREENSIZE")
            If TypeOf ScrSiz Is Point2d Then ScrHgt = CType(ScrSiz, Point2d).Y
        Catch ex As System.Exception
        End Try
        If ScrHgt <= 0 Then ScrHgt = 800
        Return VueHgt / ScrHgt
    End Function

    ''' <summary>The drawing units a number of screen pixels spans at the current zoom.</summary>
    Public Function PixelUnits(ByVal PixCnt As Double) As Double
        Return PixCnt * PixelSize(ActEdt())
    End Function

    Private Sub PushView(ByVal Edt As Editor)
        Using CurVue As ViewTableRecord = Edt.GetCurrentView()
            VueStk.Push(New Double() {CurVue.CenterPoint.X, CurVue.CenterPoint.Y, CurVue.Width, CurVue.Height})
        End Using
    End Sub

    Private Sub SetView(ByVal Edt As Editor, ByVal CenX As Double, ByVal CenY As Double, ByVal VueWid As Double, ByVal VueHgt As Double)
        Using CurVue As ViewTableRecord = Edt.GetCurrentView()
            CurVue.CenterPoint = New Point2d(CenX, CenY)
            CurVue.Width = VueWid
            CurVue.Height = VueHgt
            Edt.SetCurrentView(CurVue)
        End Using
    End Sub

    ''' <summary>The current view's corners as extents.</summary>
    Public Function Extents(ByVal Edt As Editor) As Extents3d
        Using CurVue As ViewTableRecord = Edt.GetCurrentView()
            Dim CenPnt As Point2d = CurVue.CenterPoint
            Return New Extents3d(New Point3d(CenPnt.X - CurVue.Width / 2, CenPnt.Y - CurVue.Height / 2, 0),
                                 New Point3d(CenPnt.X + CurVue.Width / 2, CenPnt.Y + CurVue.Height / 2, 0))
        End Using
    End Function

    ''' <summary>The current view's corners as extents.</summary>
    Public Function CurrExtents(ByVal Edt As Editor) As Extents3d
        Return Extents(Edt)
    End Function

    ''' <summary>The current view's four corners, counterclockwise from the lower left.</summary>
    Public Function CurrWindow(ByVal Edt As Editor) As List(Of Point3d)
        Dim VueExt As Extents3d = Extents(Edt)
        Return New List(Of Point3d) From {VueExt.MinPoint, New Point3d(VueExt.MaxPoint.X, VueExt.MinPoint.Y, 0),
                                          VueExt.MaxPoint, New Point3d(VueExt.MinPoint.X, VueExt.MaxPoint.Y, 0)}
    End Function

    ''' <summary>The centre of the current view.</summary>
    Public Function Center(ByVal Edt As Editor) As Point3d
        Using CurVue As ViewTableRecord = Edt.GetCurrentView()
            Return New Point3d(CurVue.CenterPoint.X, CurVue.CenterPoint.Y, 0)
        End Using
    End Function

    ''' <summary>Zooms to the window between two corners, widened on each side by the margin factor.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ZoomWindow(ByVal Edt As Editor, ByVal MinPnt As Point3d, ByVal MaxPnt As Point3d, ByVal MarFac As Single)
        Dim VueWid As Double = Abs(MaxPnt.X - MinPnt.X)
        Dim VueHgt As Double = Abs(MaxPnt.Y - MinPnt.Y)
        If VueWid = 0 AndAlso VueHgt = 0 Then Exit Sub
        If VueWid = 0 Then VueWid = VueHgt
        If VueHgt = 0 Then VueHgt = VueWid
        PushView(Edt)
        SetView(Edt, (MinPnt.X + MaxPnt.X) / 2, (MinPnt.Y + MaxPnt.Y) / 2, VueWid * (1 + 2 * MarFac), VueHgt * (1 + 2 * MarFac))
    End Sub

    ''' <summary>Centres the view on a point; a height of 0 keeps the current height.</summary>
    Public Sub ZoomCenter(ByVal Edt As Editor, ByVal CenPnt As Point3d, ByVal VueHgt As Double)
        Using CurVue As ViewTableRecord = Edt.GetCurrentView()
            Dim UseHgt As Double = IIf(VueHgt > 0, VueHgt, CurVue.Height)
            Dim UseWid As Double = UseHgt * CurVue.Width / IIf(CurVue.Height > 0, CurVue.Height, 1)
            PushView(Edt)
            SetView(Edt, CenPnt.X, CenPnt.Y, UseWid, UseHgt)
        End Using
    End Sub

    ''' <summary>Zooms to the drawing's extents.</summary>
    Public Sub ZoomExtents(ByVal Edt As Editor)
        Dim UseDbs As Database = Edt.Document.Database
        UseDbs.UpdateExt(True)
        ZoomWindow(Edt, UseDbs.Extmin, UseDbs.Extmax, 0.0F)
    End Sub

    ''' <summary>Goes back to the view before the last zoom made here.</summary>
    Public Sub ZoomPrevious(ByVal Edt As Editor)
        If VueStk.Count = 0 Then Exit Sub
        Dim PrvVue() As Double = VueStk.Pop()
        SetView(Edt, PrvVue(0), PrvVue(1), PrvVue(2), PrvVue(3))
    End Sub

    ''' <summary>Regenerates (Regen > 0) or redraws the screen; the ids, when given, are redrawn only.</summary>
    Public Sub Redraw(ByVal Edt As Editor, ByVal ObjIds As IEnumerable(Of ObjectId), ByVal RegMod As Integer)
        If RegMod > 0 Then Edt.Regen()
        Edt.UpdateScreen()
    End Sub

    ''' <summary>Turns the frames of wipeouts on or off (WIPEOUTFRAME).</summary>
    Public Sub WipeoutFrames(ByVal Edt As Editor, ByVal ShoFrm As Boolean)
        Try
            Application.SetSystemVariable("WIPEOUTFRAME", IIf(ShoFrm, 1, 0))
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>Maps a point from the current paper space viewport to model space.</summary>
    Public Function TransPaperToModel(ByVal Edt As Editor, ByVal PapPnt As Point3d) As Point3d
        Dim UseDbs As Database = Edt.Document.Database
        If UseDbs.TileMode Then Return PapPnt
        Using Trn As Transaction = UseDbs.TransactionManager.StartTransaction()
            Dim VptObj As Viewport = TryCast(Trn.GetObject(Edt.CurrentViewportObjectId, OpenMode.ForRead), Viewport)
            Dim RetPnt As Point3d = PapPnt
            If VptObj IsNot Nothing AndAlso VptObj.Number > 1 Then
                Dim VueScl As Double = VptObj.ViewHeight / VptObj.Height
                Dim OfsVec As Vector3d = (PapPnt - VptObj.CenterPoint) * VueScl
                RetPnt = New Point3d(VptObj.ViewCenter.X, VptObj.ViewCenter.Y, 0) + OfsVec
            End If
            Trn.Commit()
            Return RetPnt
        End Using
    End Function

#End Region

#Region "Temporary graphics"

    ''' <summary>Clears the temporary graphics.</summary>
    Public Sub DrawClear(ByVal Edt As Editor)
        If Edt Is Nothing Then Exit Sub
        Edt.Regen()
    End Sub

    ''' <summary>Draws a temporary line in an ACI colour.</summary>
    Public Sub DrawLine(ByVal Edt As Editor, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal ColIdx As Integer)
        Edt.DrawVector(BegPnt, EndPnt, ColIdx, False)
    End Sub

    ''' <summary>Draws temporary lines through a list of points.</summary>
    Public Sub DrawLines(ByVal Edt As Editor, ByVal PntLst As IList(Of Point3d), ByVal ColIdx As Integer)
        For PntIdx As Integer = 1 To PntLst.Count - 1
            Edt.DrawVector(PntLst(PntIdx - 1), PntLst(PntIdx), ColIdx, False)
        Next
    End Sub

    ''' <summary>Draws a filled-looking dot of the given size in pixels (red).</summary>
    Public Sub DrawDot(ByVal Edt As Editor, ByVal CenPnt As Point3d, ByVal PixSiz As Integer)
        Dim HafSiz As Double = PixSiz * PixelSize(Edt) / 2
        ' Concentric squares give a solid mark at any zoom.
        For RngIdx As Integer = 1 To 4
            DrawSquareAt(Edt, CenPnt, HafSiz * RngIdx / 4, 1)
        Next
    End Sub

    ''' <summary>Draws a plus sign of the given size in pixels.</summary>
    Public Sub DrawPlus(ByVal Edt As Editor, ByVal CenPnt As Point3d, ByVal PixSiz As Integer)
        Dim HafSiz As Double = PixSiz * PixelSize(Edt) / 2
        Edt.DrawVector(New Point3d(CenPnt.X - HafSiz, CenPnt.Y, CenPnt.Z), New Point3d(CenPnt.X + HafSiz, CenPnt.Y, CenPnt.Z), 2, False)
        Edt.DrawVector(New Point3d(CenPnt.X, CenPnt.Y - HafSiz, CenPnt.Z), New Point3d(CenPnt.X, CenPnt.Y + HafSiz, CenPnt.Z), 2, False)
    End Sub

    ''' <summary>Draws a square of the given size in pixels.</summary>
    Public Sub DrawSquare(ByVal Edt As Editor, ByVal CenPnt As Point3d, ByVal PixSiz As Integer)
        DrawSquareAt(Edt, CenPnt, PixSiz * PixelSize(Edt) / 2, 3)
    End Sub

    Private Sub DrawSquareAt(ByVal Edt As Editor, ByVal CenPnt As Point3d, ByVal HafSiz As Double, ByVal ColIdx As Integer)
        Dim CorPts() As Point3d = {New Point3d(CenPnt.X - HafSiz, CenPnt.Y - HafSiz, CenPnt.Z),
                                   New Point3d(CenPnt.X + HafSiz, CenPnt.Y - HafSiz, CenPnt.Z),
                                   New Point3d(CenPnt.X + HafSiz, CenPnt.Y + HafSiz, CenPnt.Z),
                                   New Point3d(CenPnt.X - HafSiz, CenPnt.Y + HafSiz, CenPnt.Z)}
        For CorIdx As Integer = 0 To 3
            Edt.DrawVector(CorPts(CorIdx), CorPts((CorIdx + 1) Mod 4), ColIdx, False)
        Next
    End Sub

    ''' <summary>Draws a triangle pointing north, of the given size in pixels.</summary>
    Public Sub DrawTriangle(ByVal Edt As Editor, ByVal CenPnt As Point3d, ByVal PixSiz As Integer)
        Dim HafSiz As Double = PixSiz * PixelSize(Edt) / 2
        Dim CorPts() As Point3d = {SupExtMath.PntPolar(CenPnt, 0, HafSiz), SupExtMath.PntPolar(CenPnt, 120, HafSiz), SupExtMath.PntPolar(CenPnt, 240, HafSiz)}
        For CorIdx As Integer = 0 To 2
            Edt.DrawVector(CorPts(CorIdx), CorPts((CorIdx + 1) Mod 3), 4, False)
        Next
    End Sub

    ''' <summary>Draws an arrow from a point along an azimuth (degrees from north), size in pixels.</summary>
    Public Sub DrawArrow(ByVal Edt As Editor, ByVal BasPnt As Point3d, ByVal AziVal As Double, ByVal PixSiz As Integer)
        Dim ArrLen As Double = PixSiz * PixelSize(Edt)
        Dim TipPnt As Point3d = SupExtMath.PntPolar(BasPnt, AziVal, ArrLen)
        Edt.DrawVector(BasPnt, TipPnt, 1, False)
        Edt.DrawVector(TipPnt, SupExtMath.PntPolar(TipPnt, AziVal + 150, ArrLen / 3), 1, False)
        Edt.DrawVector(TipPnt, SupExtMath.PntPolar(TipPnt, AziVal - 150, ArrLen / 3), 1, False)
    End Sub

    ''' <summary>Draws a pointer (chevron) at a point facing an azimuth (degrees from north), size in pixels.</summary>
    Public Sub DrawPointer(ByVal Edt As Editor, ByVal TipPnt As Point3d, ByVal AziVal As Double, ByVal PixSiz As Integer)
        Dim PtrLen As Double = PixSiz * PixelSize(Edt)
        Edt.DrawVector(TipPnt, SupExtMath.PntPolar(TipPnt, AziVal + 160, PtrLen), 6, False)
        Edt.DrawVector(TipPnt, SupExtMath.PntPolar(TipPnt, AziVal - 160, PtrLen), 6, False)
    End Sub

    ''' <summary>
    ''' Draws the frame a text of the given height and rotation (degrees) would fill, from its
    ''' middle point, in an ACI colour.
    ''' </summary>
    Public Sub DrawText(ByVal Edt As Editor, ByVal MidPnt As Point3d, ByVal TxtStr As String, ByVal TxtHgt As Double, ByVal RotAng As Double, ByVal ColIdx As Integer)
        Dim HafWid As Double = Max(1, TxtStr.Length) * TxtHgt * 0.8 / 2
        Dim HafHgt As Double = TxtHgt / 2
        Dim RotMtx As Matrix3d = Matrix3d.Rotation(RotAng * PI / 180, Vector3d.ZAxis, MidPnt)
        Dim CorPts() As Point3d = {New Point3d(MidPnt.X - HafWid, MidPnt.Y - HafHgt, MidPnt.Z),
                                   New Point3d(MidPnt.X + HafWid, MidPnt.Y - HafHgt, MidPnt.Z),
                                   New Point3d(MidPnt.X + HafWid, MidPnt.Y + HafHgt, MidPnt.Z),
                                   New Point3d(MidPnt.X - HafWid, MidPnt.Y + HafHgt, MidPnt.Z)}
        For CorIdx As Integer = 0 To 3
            Edt.DrawVector(CorPts(CorIdx).TransformBy(RotMtx), CorPts((CorIdx + 1) Mod 4).TransformBy(RotMtx), ColIdx, False)
        Next
    End Sub

    ''' <summary>Draws a temporary vector on the active editor.</summary>
    Public Sub GrDraw(ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal ColIdx As Integer, ByVal HilLit As Boolean)
        ActEdt().DrawVector(BegPnt, EndPnt, ColIdx, HilLit)
    End Sub

    ''' <summary>Draws a marker (an X of 10 pixels) on the active editor.</summary>
    Public Sub GrMarker(ByVal CenPnt As Point3d, ByVal ColIdx As Integer)
        Dim Edt As Editor = ActEdt()
        Dim HafSiz As Double = 5 * PixelSize(Edt)
        Edt.DrawVector(New Point3d(CenPnt.X - HafSiz, CenPnt.Y - HafSiz, CenPnt.Z), New Point3d(CenPnt.X + HafSiz, CenPnt.Y + HafSiz, CenPnt.Z), ColIdx, False)
        Edt.DrawVector(New Point3d(CenPnt.X - HafSiz, CenPnt.Y + HafSiz, CenPnt.Z), New Point3d(CenPnt.X + HafSiz, CenPnt.Y - HafSiz, CenPnt.Z), ColIdx, False)
    End Sub

    ''' <summary>Draws an arrow of 20 pixels along an azimuth (degrees from north) on the active editor.</summary>
    Public Sub GrArrow(ByVal BasPnt As Point3d, ByVal AziVal As Double, ByVal ColIdx As Integer)
        Dim Edt As Editor = ActEdt()
        Dim ArrLen As Double = 20 * PixelSize(Edt)
        Dim TipPnt As Point3d = SupExtMath.PntPolar(BasPnt, AziVal, ArrLen)
        Edt.DrawVector(BasPnt, TipPnt, ColIdx, False)
        Edt.DrawVector(TipPnt, SupExtMath.PntPolar(TipPnt, AziVal + 150, ArrLen / 3), ColIdx, False)
        Edt.DrawVector(TipPnt, SupExtMath.PntPolar(TipPnt, AziVal - 150, ArrLen / 3), ColIdx, False)
    End Sub

#End Region

#Region "Commands and selection"

    ''' <summary>Sends a command string to the document's command line.</summary>
    Public Sub SendCommand(ByVal Edt As Editor, ByVal CmdStr As String, ByVal DocAct As Boolean, ByVal WrpUnd As Boolean, ByVal EchCmd As Boolean)
        Edt.Document.SendStringToExecute(CmdStr, DocAct, WrpUnd, EchCmd)
    End Sub

    ''' <summary>
    ''' Runs a command given as its tokens (command name, then its answers) at once, through the
    ''' host's Editor.Command; an entity id reaches its prompt as that entity. 5100 (RTNORM) once it
    ''' has run.
    ''' </summary>
    Public Function RunCommand(ByVal CmdArg As ResultBuffer) As Integer
        ActEdt().Command(CmdArg.AsArray.Select(Function(ArgVal) ArgVal.Value).ToArray())
        Return 5100
    End Function

    ''' <summary>Runs a command given as a string; 5100 (RTNORM) once handed to the command line.</summary>
    Public Function RunCommand(ByVal CmdStr As String) As Integer
        ActEdt().Document.SendStringToExecute(CmdStr & IIf(CmdStr.EndsWith(vbCr) OrElse CmdStr.EndsWith(" "), "", vbCr), True, False, False)
        Return 5100
    End Function

    ''' <summary>
    ''' Feeds a point to the running command as if typed. False when the point is not valid (e.g.
    ''' Nothing passed for it).
    ''' </summary>
    Public Function PumpPntString(ByVal Edt As Editor, ByVal PntVal As Point3d) As Boolean
        If Not SupExtPoint3d.IsValid(PntVal) Then Return False
        Try
            Edt.Document.SendStringToExecute(PntVal.X.ToString(Globalization.CultureInfo.InvariantCulture) & "," &
                                             PntVal.Y.ToString(Globalization.CultureInfo.InvariantCulture) & "," &
                                             PntVal.Z.ToString(Globalization.CultureInfo.InvariantCulture) & vbCr, True, False, False)
            Return True
        Catch ex As System.Exception
            Return False
        End Try
    End Function

    ''' <summary>Highlights the entities.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub Highlight(ByVal Edt As Editor, ByVal ObjIds As IEnumerable(Of ObjectId))
        Using Trn As Transaction = Edt.Document.Database.TransactionManager.StartTransaction()
            For Each ObjOid As ObjectId In ObjIds
                Dim EntObj As Entity = TryCast(Trn.GetObject(ObjOid, OpenMode.ForRead), Entity)
                If EntObj IsNot Nothing Then EntObj.Highlight()
            Next
            Trn.Commit()
        End Using
    End Sub

    ''' <summary>Makes the ids the pick-first selection.</summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub SetSelection(ByVal Edt As Editor, ByVal ObjIds As IEnumerable(Of ObjectId))
        Edt.SetImpliedSelection(ObjIds.ToArray)
    End Sub

    ''' <summary>
    ''' Lists the choices numbered from 1 and asks for one of the numbers; the result's Value is
    ''' the number picked.
    ''' </summary>
    Public Function ListSelect(ByVal Edt As Editor, ByVal ChoLst As IList(Of String), ByVal PmtStr As String) As PromptIntegerResult
        For ChoIdx As Integer = 0 To ChoLst.Count - 1
            Edt.WriteMessage(vbLf & (ChoIdx + 1).ToString & ". " & ChoLst(ChoIdx))
        Next
        Dim IntOpt As New PromptIntegerOptions(vbLf & PmtStr & " [1-" & ChoLst.Count.ToString & "]: ")
        IntOpt.AllowNone = False
        IntOpt.AllowZero = False
        IntOpt.AllowNegative = False
        IntOpt.LowerLimit = 1
        IntOpt.UpperLimit = Max(1, ChoLst.Count)
        Return Edt.GetInteger(IntOpt)
    End Function

    ''' <summary>Asks for a radius as a distance from a centre point.</summary>
    Public Function GetRadius(ByVal Edt As Editor, ByVal CenPnt As Point3d) As Double
        Dim DstOpt As New PromptDistanceOptions(vbLf & "DS> Radius: ")
        DstOpt.BasePoint = CenPnt
        DstOpt.UseBasePoint = True
        DstOpt.AllowNegative = False
        DstOpt.AllowZero = False
        Dim DstRes As PromptDoubleResult = Edt.GetDistance(DstOpt)
        If DstRes.Status = PromptStatus.OK Then Return DstRes.Value
        Return 0.0
    End Function

    ''' <summary>
    ''' Moves the selected entities by dragging: the user gives the second point from the base
    ''' point and the entities move by that displacement.
    ''' </summary>
    Public Sub DragMove(ByVal Edt As Editor, ByVal SelSet As SelectionSet, ByVal BasPnt As Point3d)
        Dim PntOpt As New PromptPointOptions(vbLf & "DS> Second Point: ")
        PntOpt.BasePoint = BasPnt
        PntOpt.UseBasePoint = True
        Dim PntRes As PromptPointResult = Edt.GetPoint(PntOpt)
        If PntRes.Status <> PromptStatus.OK Then Exit Sub
        Dim MovMtx As Matrix3d = Matrix3d.Displacement(PntRes.Value - BasPnt)
        Dim Trn As Transaction = Edt.Document.Database.TransactionManager.TopTransaction
        For Each EntOid As ObjectId In SelSet.GetObjectIds
            Dim EntObj As Entity = CType(Trn.GetObject(EntOid, OpenMode.ForWrite), Entity)
            EntObj.TransformBy(MovMtx)
        Next
    End Sub

    ''' <summary>
    ''' The crossings of the fence from BegPnt to EndPnt with the entities of the given DXF types,
    ''' each with the entity it lies on.
    ''' </summary>
    Public Function FencePoints(ByVal Edt As Editor, ByVal BegPnt As Point3d, ByVal EndPnt As Point3d, ByVal EntTyp As String) As Dictionary(Of Point3d, ObjectId)
        Dim RetDic As New Dictionary(Of Point3d, ObjectId)
        Dim FenPts As New Point3dCollection From {BegPnt, EndPnt}
        Dim FenFlt As New SelectionFilter(New TypedValue() {New TypedValue(0, EntTyp)})
        Dim FenRes As PromptSelectionResult = Edt.SelectFence(FenPts, FenFlt)
        If FenRes.Status <> PromptStatus.OK Then Return RetDic
        Using FenLin As New Line(BegPnt, EndPnt)
            Using Trn As Transaction = Edt.Document.Database.TransactionManager.StartTransaction()
                For Each EntOid As ObjectId In FenRes.Value.GetObjectIds
                    Dim EntObj As Entity = CType(Trn.GetObject(EntOid, OpenMode.ForRead), Entity)
                    Dim IntPts As New Point3dCollection
                    ' The crossing is found in plan; its Z comes from the crossed entity.
                    FenLin.IntersectWith(EntObj, Intersect.OnBothOperands, New Plane(Point3d.Origin, Vector3d.ZAxis), IntPts, IntPtr.Zero, IntPtr.Zero)
                    For Each IntPnt As Point3d In IntPts
                        Dim EntPnt As Point3d = IntPnt
                        If TypeOf EntObj Is Curve Then
                            Try
                                EntPnt = CType(EntObj, Curve).GetClosestPointTo(IntPnt, Vector3d.ZAxis, False)
                            Catch ex As System.Exception
                            End Try
                        End If
                        If Not RetDic.ContainsKey(EntPnt) Then RetDic.Add(EntPnt, EntOid)
                    Next
                Next
                Trn.Commit()
            End Using
        End Using
        Return RetDic
    End Function

    ''' <summary>
    ''' The object snap of the given mode ("_END", "_MID", "_CEN", "_NEA", "_NOD") on the curves
    ''' under a point; with InAper True only the aperture around the point is searched, otherwise
    ''' three apertures. Returns the origin when nothing snaps.
    ''' </summary>
    Public Function GetOsnap(ByVal Edt As Editor, ByVal PikPnt As Point3d, ByVal SnpMod As String, ByVal InAper As Boolean) As Point3d
        Dim SrcSiz As Double = PixelSize(Edt)
        Try
            SrcSiz *= CDbl(Application.GetSystemVariable("APERTURE"))
        Catch ex As System.Exception
            SrcSiz *= 10
        End Try
        If Not InAper Then SrcSiz *= 3
        Dim SelRes As PromptSelectionResult = Edt.SelectCrossingWindow(New Point3d(PikPnt.X - SrcSiz, PikPnt.Y - SrcSiz, PikPnt.Z),
                                                                        New Point3d(PikPnt.X + SrcSiz, PikPnt.Y + SrcSiz, PikPnt.Z))
        If SelRes.Status <> PromptStatus.OK Then Return New Point3d
        Dim UseMod As String = SnpMod.Trim.TrimStart("_"c).ToUpper
        Dim BstPnt As New Point3d
        Dim BstDst As Double = Double.MaxValue
        Using Trn As Transaction = Edt.Document.Database.TransactionManager.StartTransaction()
            For Each EntOid As ObjectId In SelRes.Value.GetObjectIds
                Dim EntObj As Entity = CType(Trn.GetObject(EntOid, OpenMode.ForRead), Entity)
                For Each SnpPnt As Point3d In SnapCandidates(EntObj, PikPnt, UseMod)
                    Dim SnpDst As Double = SupExtMath.Distance(PikPnt, SnpPnt)
                    If SnpDst < BstDst Then BstDst = SnpDst : BstPnt = SnpPnt
                Next
            Next
            Trn.Commit()
        End Using
        Return BstPnt
    End Function

    Private Function SnapCandidates(ByVal EntObj As Entity, ByVal PikPnt As Point3d, ByVal SnpMod As String) As List(Of Point3d)
        Dim RetLst As New List(Of Point3d)
        If TypeOf EntObj Is DBPoint Then
            If SnpMod.StartsWith("NOD") OrElse SnpMod.StartsWith("END") Then RetLst.Add(CType(EntObj, DBPoint).Position)
            Return RetLst
        End If
        Dim CrvObj As Curve = TryCast(EntObj, Curve)
        If CrvObj Is Nothing Then Return RetLst
        Select Case SnpMod.Substring(0, Math.Min(3, SnpMod.Length))
            Case "END"
                For Each CrvPnt As Point3d In SupExtCurve.Points(CrvObj)
                    RetLst.Add(CrvPnt)
                Next
            Case "MID"
                RetLst.AddRange(SupExtCurve.MidPoints(CrvObj))
            Case "CEN"
                If TypeOf CrvObj Is Arc Then RetLst.Add(CType(CrvObj, Arc).Center)
                If TypeOf CrvObj Is Circle Then RetLst.Add(CType(CrvObj, Circle).Center)
                If TypeOf CrvObj Is Polyline Then
                    Dim PlnObj As Polyline = CType(CrvObj, Polyline)
                    For SegIdx As Integer = 0 To PlnObj.NumberOfVertices - 1
                        If PlnObj.GetSegmentType(SegIdx) = SegmentType.Arc Then RetLst.Add(PlnObj.GetArcSegmentAt(SegIdx).Center)
                    Next
                End If
            Case "NEA"
                RetLst.Add(CrvObj.GetClosestPointTo(PikPnt, False))
            Case "NOD"
        End Select
        Return RetLst
    End Function

    ''' <summary>
    ''' Joins the curves to the entity; a curve joined leaves the drawing, as the JOIN command
    ''' leaves it. The result lists the indexes of the curves that could not be joined.
    ''' </summary>
    Public Function JoinEntities(ByVal PriEnt As Entity, ByVal AddEnt() As Entity) As IntegerCollection
        Dim RetCol As New IntegerCollection
        For EntIdx As Integer = 0 To AddEnt.Length - 1
            Try
                PriEnt.JoinEntity(AddEnt(EntIdx))
                If Not AddEnt(EntIdx).ObjectId.IsNull Then AddEnt(EntIdx).UpgradeOpen() : AddEnt(EntIdx).Erase()
            Catch ex As System.Exception
                RetCol.Add(EntIdx)
            End Try
        Next
        Return RetCol
    End Function

    ''' <summary>
    ''' The labels among the ids: texts and mtexts with their text and position, and blocks with
    ''' the values of their attributes joined by spaces.
    ''' </summary>
    Public Function VisibleLabels(ByVal ObjIds As IEnumerable(Of ObjectId)) As List(Of PntLabType)
        Dim RetLst As New List(Of PntLabType)
        Using Trn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
            For Each ObjOid As ObjectId In ObjIds
                Dim EntObj As Entity = TryCast(Trn.GetObject(ObjOid, OpenMode.ForRead), Entity)
                If EntObj Is Nothing OrElse Not EntObj.Visible Then Continue For
                Dim LabRec As New PntLabType With {.LabOid = ObjOid}
                If TypeOf EntObj Is DBText Then
                    LabRec.PntLoc = CType(EntObj, DBText).Position
                    LabRec.LabStr = CType(EntObj, DBText).TextString
                ElseIf TypeOf EntObj Is MText Then
                    LabRec.PntLoc = CType(EntObj, MText).Location
                    LabRec.LabStr = CType(EntObj, MText).Text
                ElseIf TypeOf EntObj Is BlockReference Then
                    LabRec.PntLoc = CType(EntObj, BlockReference).Position
                    LabRec.LabStr = String.Join(" ", SupExtBlockRef.GetAttributes(CType(EntObj, BlockReference)).Values.ToArray).Trim
                Else
                    Continue For
                End If
                RetLst.Add(LabRec)
            Next
            Trn.Commit()
        End Using
        Return RetLst
    End Function

#End Region

End Module
