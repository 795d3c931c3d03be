' Stand-in for the COM server Excel.Application: sheets of cells in memory, each written as a CSV file (OfficeApps\Excel under the temp folder, a sub-folder for each added workbook) when it changes.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms

Namespace Excel

  ''' <summary>
  ''' The running Excel. Every instance shows the same sheets, as attaching to a running Excel
  ''' does; a new one holds Sheet1, active, with A1 selected.
  ''' </summary>
  <ComVisible(True), ProgId("Excel.Application")>
  Public Class Application

    Private Shared ReadOnly _Sheets As New Sheets(OutputFolder)
    Private Shared _Active As Worksheet
    Private Shared _Books As Integer = 1

    ''' <summary>The folder the sheets are written to, one CSV file a sheet.</summary>
    Public Shared ReadOnly Property OutputFolder As String
      Get
        Return Path.Combine(Path.GetTempPath(), "OfficeApps", "Excel")
      End Get
    End Property

    Public Sub New()
      SyncLock _Sheets
        If _Sheets.Count = 0 Then _Active = _Sheets.Add()
      End SyncLock
    End Sub

    ''' <summary>The active workbook's sheets; with an index (name or 1-based number), that sheet.</summary>
    Public ReadOnly Property Worksheets(Optional ByVal Index As Object = Nothing) As Object
      Get
        If Index Is Nothing Then Return _Active.Owner
        Return _Active.Owner(Index)
      End Get
    End Property

    Public ReadOnly Property Workbooks As Workbooks
      Get
        Return New Workbooks
      End Get
    End Property

    ''' <summary>There is no window to show: the sheets are seen in their files.</summary>
    Public Property Visible As Boolean

    Public ReadOnly Property ActiveSheet As Worksheet
      Get
        Return _Active
      End Get
    End Property

    Public ReadOnly Property Selection As Range
      Get
        Return _Active.Selected
      End Get
    End Property

    ''' <summary>The cells of the active sheet; with a row and column (1-based), that cell.</summary>
    Public ReadOnly Property Cells(Optional ByVal Row As Object = Nothing, Optional ByVal Column As Object = Nothing) As Range
      Get
        Return _Active.Cells(Row, Column)
      End Get
    End Property

    Friend Shared ReadOnly Property CurrentSheet As Worksheet
      Get
        Return _Active
      End Get
    End Property

    Friend Shared Sub Activate(ByVal Sheet As Worksheet)
      _Active = Sheet
    End Sub

    Friend Shared Function NextBook() As String
      SyncLock _Sheets
        _Books += 1
        Return "Book" & _Books
      End SyncLock
    End Function

  End Class

  Public Class Workbooks

    ''' <summary>A new workbook (BookN, its sheets written to the sub-folder of that name) holding Sheet1, active.</summary>
    Public Function Add() As Workbook
      Return New Workbook(New Sheets(Path.Combine(Application.OutputFolder, Application.NextBook())))
    End Function

  End Class

  Public Class Workbook

    Private ReadOnly _Sheets As Sheets

    Friend Sub New(ByVal Sheets As Sheets)
      _Sheets = Sheets
      _Sheets.Add()
    End Sub

    ''' <summary>The application's active sheet when it is one of this workbook's, else the first.</summary>
    Public ReadOnly Property ActiveSheet As Worksheet
      Get
        If Application.CurrentSheet.Owner Is _Sheets Then Return Application.CurrentSheet
        Return _Sheets(1)
      End Get
    End Property

  End Class

  Public Class Sheets

    Private ReadOnly _List As New List(Of Worksheet)
    Friend ReadOnly Folder As String

    Friend Sub New(ByVal Folder As String)
      Me.Folder = Folder
    End Sub

    Friend ReadOnly Property Count As Integer
      Get
        Return _List.Count
      End Get
    End Property

    ''' <summary>A sheet by name (case ignored) or 1-based number.</summary>
    Default Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
      Get
        If TypeOf Index Is String Then
          Dim Sht As Worksheet = _List.Find(Function(S) String.Equals(S.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
          If Sht Is Nothing Then Throw New COMException("Subscript out of range", &H8002000B)
          Return Sht
        End If
        Dim Idx As Integer = CInt(Index)
        If Idx < 1 OrElse Idx > _List.Count Then Throw New COMException("Subscript out of range", &H8002000B)
        Return _List(Idx - 1)
      End Get
    End Property

    ''' <summary>Adds a sheet before the active one and makes it active.</summary>
    Public Function Add() As Worksheet
      Dim Num As Integer = 1
      Do While _List.Exists(Function(S) String.Equals(S.Name, "Sheet" & Num, StringComparison.OrdinalIgnoreCase))
        Num += 1
      Loop
      Dim Sht As New Worksheet(Me, "Sheet" & Num)
      Dim Pos As Integer = If(_List.Count = 0, 0, Math.Max(0, _List.IndexOf(Application.CurrentSheet)))
      _List.Insert(Pos, Sht)
      Application.Activate(Sht)
      Sht.Save()
      Return Sht
    End Function

    Friend Function NameTaken(ByVal Name As String, ByVal Self As Worksheet) As Boolean
      Return _List.Exists(Function(S) S IsNot Self AndAlso String.Equals(S.Name, Name, StringComparison.OrdinalIgnoreCase))
    End Function

  End Class

  Public Class Worksheet

    Friend ReadOnly Owner As Sheets
    Private _Name As String
    Friend ReadOnly Values As New Dictionary(Of Long, Object)   ' key: row * 65536 + column
    Friend Selected As Range

    Friend Sub New(ByVal Owner As Sheets, ByVal Name As String)
      Me.Owner = Owner
      _Name = Name
      Selected = New Range(Me, 1, 1, 1, 1)
    End Sub

    ''' <summary>Renaming to a name another sheet holds fails, as in Excel.</summary>
    Public Property Name As String
      Get
        Return _Name
      End Get
      Set(ByVal value As String)
        If String.IsNullOrEmpty(value) OrElse value.Length > 31 OrElse value.IndexOfAny("\/?*[]:".ToCharArray) >= 0 OrElse Owner.NameTaken(value, Me) Then
          Throw New COMException("That name is already taken or not valid for a sheet", &H800A03EC)
        End If
        Dim Old As String = FileName()
        _Name = value
        If File.Exists(Old) Then File.Delete(Old)
        Save()
      End Set
    End Property

    Public Sub Activate()
      Application.Activate(Me)
    End Sub

    Public ReadOnly Property Cells(Optional ByVal Row As Object = Nothing, Optional ByVal Column As Object = Nothing) As Range
      Get
        If Row Is Nothing Then Return New Range(Me, 1, 1, 1048576, 16384)
        Return New Range(Me, CInt(Row), CInt(Column), 1, 1)
      End Get
    End Property

    ''' <summary>
    ''' Puts the clipboard's text (tab between cells, a line a row) from the selection's first
    ''' cell on, and selects what was pasted.
    ''' </summary>
    Public Sub Paste()
      Dim Txt As String = Clipboard.GetText()
      If String.IsNullOrEmpty(Txt) Then Throw New COMException("Paste method of Worksheet class failed", &H800A03EC)
      Dim Lines As String() = Txt.Replace(vbCrLf, vbLf).TrimEnd(ControlChars.Lf).Split(ControlChars.Lf)
      Dim Top As Integer = Selected.Row, Lft As Integer = Selected.Column, Wid As Integer = 1
      For R As Integer = 0 To Lines.Length - 1
        Dim Parts As String() = Lines(R).Split(ControlChars.Tab)
        Wid = Math.Max(Wid, Parts.Length)
        For C As Integer = 0 To Parts.Length - 1
          SetValue(Top + R, Lft + C, If(Parts(C).Length = 0, Nothing, Parts(C)), False)
        Next
      Next
      Selected = New Range(Me, Top, Lft, Lines.Length, Wid)
      Save()
    End Sub

    Friend Function GetValue(ByVal Row As Integer, ByVal Column As Integer) As Object
      Dim Val As Object = Nothing
      Values.TryGetValue(Row * 65536L + Column, Val)
      Return Val
    End Function

    Friend Sub SetValue(ByVal Row As Integer, ByVal Column As Integer, ByVal Value As Object, ByVal Write As Boolean)
      If Value Is Nothing Then
        Values.Remove(Row * 65536L + Column)
      Else
        Values(Row * 65536L + Column) = Value
      End If
      If Write Then Save()
    End Sub

    Private Function FileName() As String
      Return Path.Combine(Owner.Folder, _Name & ".csv")
    End Function

    ''' <summary>Writes the sheet from A1 to its last used cell as CSV.</summary>
    Friend Sub Save()
      Dim MaxRow As Integer = 0, MaxCol As Integer = 0
      For Each Key As Long In Values.Keys
        MaxRow = Math.Max(MaxRow, CInt(Key \ 65536)) : MaxCol = Math.Max(MaxCol, CInt(Key Mod 65536))
      Next
      Dim Out As New StringBuilder
      For R As Integer = 1 To MaxRow
        Dim Cel As New List(Of String)
        For C As Integer = 1 To MaxCol
          Dim Val As Object = GetValue(R, C)
          Dim Txt As String = If(Val Is Nothing, "", Convert.ToString(Val, Globalization.CultureInfo.InvariantCulture))
          If Txt.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then Txt = """" & Txt.Replace("""", """""") & """"
          Cel.Add(Txt)
        Next
        Out.Append(String.Join(",", Cel)).Append(vbCrLf)
      Next
      Directory.CreateDirectory(Owner.Folder)
      File.WriteAllText(FileName(), Out.ToString)
    End Sub

  End Class

  ''' <summary>A block of cells: Row and Column are its first cell (1-based).</summary>
  Public Class Range

    Private ReadOnly _Sheet As Worksheet
    Private ReadOnly _Rows As Integer, _Cols As Integer
    Public ReadOnly Property Row As Integer
    Public ReadOnly Property Column As Integer

    Friend Sub New(ByVal Sheet As Worksheet, ByVal Row As Integer, ByVal Column As Integer, ByVal Rows As Integer, ByVal Cols As Integer)
      If Row < 1 OrElse Column < 1 Then Throw New COMException("Application-defined or object-defined error", &H800A03EC)
      _Sheet = Sheet : Me.Row = Row : Me.Column = Column : _Rows = Rows : _Cols = Cols
    End Sub

    ''' <summary>The first cell's value; setting it writes the sheet.</summary>
    Public Property Value As Object
      Get
        Return _Sheet.GetValue(Row, Column)
      End Get
      Set(ByVal value As Object)
        _Sheet.SetValue(Row, Column, value, True)
      End Set
    End Property

    Public ReadOnly Property Columns As Range
      Get
        Return Me
      End Get
    End Property

    ''' <summary>A CSV file keeps no formats, so the font set is not kept.</summary>
    Public ReadOnly Property Font As New Font

    ''' <summary>Column widths are not kept, so there is nothing to fit.</summary>
    Public Function AutoFit() As Object
      Return True
    End Function

  End Class

  Public Class Font
    Public Property Bold As Boolean
  End Class

End Namespace
