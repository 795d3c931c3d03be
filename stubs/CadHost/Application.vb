' Host stand-in: Autodesk.AutoCAD.ApplicationServices - the application with its system variables and
' dialogs, the open drawings (documents) with their editor and database, and their events.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports CadHost

Namespace Autodesk.AutoCAD.ApplicationServices

    Public Delegate Sub CommandEventHandler(sender As Object, e As CommandEventArgs)
    Public Delegate Sub DocumentCollectionEventHandler(sender As Object, e As DocumentCollectionEventArgs)
    Public Delegate Sub SystemVariableChangedEventHandler(sender As Object, e As SystemVariableChangedEventArgs)

    Public Class CommandEventArgs
        Inherits EventArgs
        Public Sub New(globalCommandName As String)
            Me.GlobalCommandName = globalCommandName
        End Sub
        Public ReadOnly Property GlobalCommandName As String
    End Class

    Public Class DocumentCollectionEventArgs
        Inherits EventArgs
        Public Sub New(document As Document)
            Me.Document = document
        End Sub
        Public ReadOnly Property Document As Document
    End Class

    Public Class SystemVariableChangedEventArgs
        Inherits EventArgs
        Public Sub New(name As String, changed As Boolean)
            Me.Name = name
            Me.Changed = changed
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property Changed As Boolean
    End Class

    ''' <summary>The host application: its drawings, system variables, dialogs and status bar.</summary>
    Public NotInheritable Class Application

        Private Sub New()
        End Sub

        Private Shared ReadOnly Documents As New DocumentCollection()

        ''' <summary>The open drawings; a new drawing is open from the start.</summary>
        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return Documents
            End Get
        End Property

        ''' <summary>The release the stand-in answers as (R24.1).</summary>
        Public Shared ReadOnly Property Version As Version = New Version(24, 1)

        ''' <summary>The late-bound (COM style) application object: menu groups and the like.</summary>
        Public Shared ReadOnly Property AcadApplication As Object = New Interop.AcadApplication()

        ''' <summary>The loaded menu groups (the same ones AcadApplication.MenuGroups holds).</summary>
        Public Shared ReadOnly Property MenuGroups As Interop.AcadMenuGroups
            Get
                Return CType(AcadApplication, Interop.AcadApplication).MenuGroups
            End Get
        End Property

        Public Shared ReadOnly Property StatusBar As Windows.StatusBar = New Windows.StatusBar()

        Public Shared Event SystemVariableChanged As SystemVariableChangedEventHandler

#Region "System variables"

        ' Session variables and their start values; drawing variables are read from the active Database.
        Private Shared ReadOnly SysVars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
            {"ACADVER", "24.1s (LMS Tech)"}, {"AUTOSNAP", CShort(63)}, {"CMDECHO", CShort(1)}, {"CMDNAMES", ""},
            {"CVPORT", CShort(2)}, {"DELOBJ", CShort(3)}, {"FILEDIA", CShort(1)}, {"FILLETRAD", 0.0},
            {"GEOMARKERVISIBILITY", CShort(1)}, {"LASTPOINT", New Point3d(0, 0, 0)}, {"MODEMACRO", ""},
            {"NOMUTT", CShort(0)}, {"OSMODE", CShort(4133)}, {"OSNAPZ", CShort(0)}, {"PICKSTYLE", CShort(1)}, {"PICKBOX", CShort(3)},
            {"SNAPANG", 0.0}, {"SNAPMODE", CShort(0)}, {"SNAPUNIT", New Point2d(10, 10)}, {"SORTENTS", CShort(127)},
            {"USERS1", ""}, {"USERS2", ""}, {"USERS3", ""}, {"USERS4", ""}, {"USERS5", ""},
            {"VIEWCTR", New Point3d(0, 0, 0)}, {"VIEWSIZE", 100.0}, {"VIEWTWIST", 0.0}, {"TILEMODE", CShort(1)},
            {"CGEOCS", ""}, {"FIELDDISPLAY", CShort(1)}, {"MSLTSCALE", CShort(1)}, {"CMLSCALE", 1.0},
            {"LOGINNAME", Environment.UserName}, {"PRODUCT", "AutoCAD"}, {"PROGRAM", "acad"},
            {"ROAMABLEROOTPREFIX", Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "CadHost") & Path.DirectorySeparatorChar},
            {"LOCALROOTPREFIX", Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "CadHost") & Path.DirectorySeparatorChar},
            {"TEMPPREFIX", Path.GetTempPath()},
            {"TEXTSIZE", 0.2}, {"INSBASE", New Point3d(0, 0, 0)}, {"LTSCALE", 1.0}, {"DIMSCALE", 1.0},
            {"LUPREC", CShort(4)}, {"LUNITS", CShort(2)}, {"AUPREC", CShort(0)}, {"AUNITS", CShort(0)},
            {"ANGBASE", 0.0}, {"ANGDIR", CShort(0)}, {"INSUNITS", CShort(1)}, {"ELEVATION", 0.0}, {"CLAYER", "0"}}

        ' Drawing variables whose Database property has another name.
        Private Shared ReadOnly DbNames As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"TEXTSIZE", "Textsize"}, {"INSBASE", "Insbase"}, {"LTSCALE", "Ltscale"}, {"DIMSCALE", "Dimscale"},
            {"LUPREC", "Luprec"}, {"LUNITS", "Lunits"}, {"AUPREC", "Auprec"}, {"AUNITS", "Aunits"},
            {"ANGBASE", "Angbase"}, {"ANGDIR", "Angdir"}, {"INSUNITS", "Insunits"}, {"ELEVATION", "Elevation"},
            {"PDMODE", "Pdmode"}, {"PDSIZE", "Pdsize"}, {"CELTSCALE", "Celtscale"}, {"TEXTSTYLE", "Textstyle"},
            {"CLAYER", "Clayer"}, {"TILEMODE", "TileMode"}, {"EXTMIN", "Extmin"}, {"EXTMAX", "Extmax"}, {"LIMMIN", "Limmin"}, {"LIMMAX", "Limmax"}}

        ''' <summary>Reads a system variable; an unknown name throws eInvalidInput as the host does.</summary>
        Public Shared Function GetSystemVariable(name As String) As Object
            Dim Key As String = name.ToUpperInvariant()
            Dim Doc As Document = Documents.MdiActiveDocument
            Select Case Key
                Case "DWGNAME"
                    Return Path.GetFileName(Doc.Name)
                Case "DWGPREFIX"
                    Dim Dir As String = Path.GetDirectoryName(Path.GetFullPath(Doc.Name))
                    Return Dir & Path.DirectorySeparatorChar
                Case "DWGTITLED"
                    ' 1 once the drawing has a file (opened or saved), 0 for a new one.
                    Return CShort(If(String.IsNullOrEmpty(Doc.Database.Filename), 0, 1))
                Case "CMDNAMES"
                    Return Runner.CurrentCommand.ToUpperInvariant()
            End Select
            Dim Prop As PropertyInfo = DatabaseProperty(Key)
            If Prop IsNot Nothing AndAlso Doc.Database IsNot Nothing Then
                Dim Value As Object = Prop.GetValue(Doc.Database, Nothing)
                ' CLAYER and TEXTSTYLE are held as ids: the variable is the record's name.
                If TypeOf Value Is ObjectId Then
                    Dim Id As ObjectId = CType(Value, ObjectId)
                    If Id.IsNull Then Return ""
                    Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
                        Dim Rec As Object = Tr.GetObject(Id, OpenMode.ForRead)
                        Return CStr(Rec.Name)
                    End Using
                End If
                ' Flags, enumerations and whole numbers are read as the host's short integers.
                If TypeOf Value Is Boolean Then Return CShort(If(CBool(Value), 1, 0))
                If Value IsNot Nothing AndAlso (Value.GetType().IsEnum OrElse TypeOf Value Is Integer) Then Return Convert.ToInt16(Value)
                Return Value
            End If
            Dim Found As Object = Nothing
            If SysVars.TryGetValue(Key, Found) Then Return Found
            Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "eInvalidInput: " & name)
        End Function

        ''' <summary>Sets a system variable and raises SystemVariableChanged.</summary>
        Public Shared Sub SetSystemVariable(name As String, value As Object)
            Dim Key As String = name.ToUpperInvariant()
            Dim Doc As Document = Documents.MdiActiveDocument
            Dim Prop As PropertyInfo = DatabaseProperty(Key)
            If Prop IsNot Nothing AndAlso Doc.Database IsNot Nothing Then
                If Prop.PropertyType Is GetType(ObjectId) Then
                    ' A name: find the record of that name in the layer or text style table.
                    Using Tr As Transaction = Doc.Database.TransactionManager.StartTransaction()
                        Dim TableId As ObjectId = If(Key = "CLAYER", Doc.Database.LayerTableId, Doc.Database.TextStyleTableId)
                        Dim Table As Object = Tr.GetObject(TableId, OpenMode.ForRead)
                        If Not CBool(Table.Has(CStr(value))) Then Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "eInvalidInput: " & name)
                        Prop.SetValue(Doc.Database, CType(Table.Item(CStr(value)), ObjectId), Nothing)
                        Tr.Commit()
                    End Using
                ElseIf Prop.CanWrite AndAlso Prop.PropertyType.IsEnum Then
                    Prop.SetValue(Doc.Database, [Enum].ToObject(Prop.PropertyType, Convert.ToInt32(value)), Nothing)
                ElseIf Prop.CanWrite Then
                    Prop.SetValue(Doc.Database, Convert.ChangeType(value, Prop.PropertyType), Nothing)
                End If
            ElseIf SysVars.ContainsKey(Key) Then
                Dim Old As Object = SysVars(Key)
                If Old IsNot Nothing AndAlso value IsNot Nothing AndAlso Old.GetType() IsNot value.GetType() AndAlso TypeOf value Is IConvertible AndAlso TypeOf Old Is IConvertible Then
                    value = Convert.ChangeType(value, Old.GetType())
                End If
                SysVars(Key) = value
            Else
                Throw New Runtime.Exception(Runtime.ErrorStatus.InvalidInput, "eInvalidInput: " & name)
            End If
            RaiseEvent SystemVariableChanged(Nothing, New SystemVariableChangedEventArgs(Key, True))
        End Sub

        Private Shared Function DatabaseProperty(key As String) As PropertyInfo
            Dim PropName As String = Nothing
            If Not DbNames.TryGetValue(key, PropName) Then Return Nothing
            Return GetType(Database).GetProperty(PropName, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        End Function

#End Region

#Region "Dialogs and screen"

        ''' <summary>Shows the form as a real modal window.</summary>
        Public Shared Function ShowModalDialog(formToShow As Form) As DialogResult
            Return formToShow.ShowDialog()
        End Function

        ''' <summary>Shows the form as a real window that stays open beside the command line.</summary>
        Public Shared Sub ShowModelessDialog(formToShow As Form)
            formToShow.Show()
        End Sub

        ''' <summary>Whether the text window is shown: the stand-in's command line always is.</summary>
        Public Shared Property DisplayTextScreen As Boolean = True

        ''' <summary>Lets the windows that are open repaint.</summary>
        Public Shared Sub UpdateScreen()
            System.Windows.Forms.Application.DoEvents()
        End Sub

#End Region

    End Class

    ''' <summary>The open drawings.</summary>
    Public NotInheritable Class DocumentCollection
        Implements IEnumerable

        Private ReadOnly Docs As New List(Of Document)
        Private Active As Document

        Friend Sub New()
            Active = New Document(New Database(True, False), "Drawing1.dwg")
            Docs.Add(Active)
        End Sub

        Public Event DocumentCreated As DocumentCollectionEventHandler
        Public Event DocumentBecameCurrent As DocumentCollectionEventHandler
        Public Event DocumentToBeDestroyed As DocumentCollectionEventHandler

        Public Property MdiActiveDocument As Document
            Get
                Return Active
            End Get
            Set(value As Document)
                If value Is Active Then Return
                Active = value
                HostApplicationServices.WorkingDatabase = value.Database
                RaiseEvent DocumentBecameCurrent(Me, New DocumentCollectionEventArgs(value))
            End Set
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Docs.Count
            End Get
        End Property

        ''' <summary>Opens a new, empty drawing and makes it current (the host's NEW); it is current when DocumentCreated comes.</summary>
        Friend Function AddNew() As Document
            Dim Doc As New Document(New Database(True, False), "Drawing" & (Docs.Count + 1).ToString() & ".dwg")
            Docs.Add(Doc)
            MdiActiveDocument = Doc
            RaiseEvent DocumentCreated(Me, New DocumentCollectionEventArgs(Doc))
            Return Doc
        End Function

        ''' <summary>
        ''' Closes the current drawing, its changes dropped (the host's CLOSE): DocumentToBeDestroyed
        ''' comes while it is still open, then the drawing opened last becomes current; with none left
        ''' there is no current drawing until the next NEW.
        ''' </summary>
        Friend Sub CloseActive()
            Dim Doc As Document = Active
            If Doc Is Nothing Then Return
            RaiseEvent DocumentToBeDestroyed(Me, New DocumentCollectionEventArgs(Doc))
            Docs.Remove(Doc)
            Doc.Database.Dispose()
            If Docs.Count > 0 Then
                MdiActiveDocument = Docs(Docs.Count - 1)
            Else
                Active = Nothing
            End If
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Docs.GetEnumerator()
        End Function
    End Class

    Public Enum DocumentLockMode
        NotLocked = 0
        AutoWrite = 1
        NotLockedCommandWrite = 2
        ProtectedAutoWrite = 4
        Read = 8
        Write = 16
        ExclusiveWrite = 32
    End Enum

    ''' <summary>A lock on a drawing, held while code outside a command changes it.</summary>
    Public NotInheritable Class DocumentLock
        Implements IDisposable
        Friend Sub New(doc As Document)
            Document = doc
        End Sub
        Friend ReadOnly Property Document As Document
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>An open drawing: its database, its editor (the command line) and command events.</summary>
    Public NotInheritable Class Document

        Friend Sub New(db As Database, name As String)
            Database = db
            Me.Name = name
            Editor = New Editor(Me)
        End Sub

        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As Editor
        Public ReadOnly Property Name As String

        Public ReadOnly Property TransactionManager As DatabaseServices.TransactionManager
            Get
                Return Database.TransactionManager
            End Get
        End Property

        Public Event CommandWillStart As CommandEventHandler
        Public Event CommandEnded As CommandEventHandler
        Public Event ImpliedSelectionChanged As EventHandler

        Public Function LockDocument() As DocumentLock
            Return New DocumentLock(Me)
        End Function

        Public Function LockDocument(lockMode As DocumentLockMode, globalCommandName As String, localCommandName As String, promptIfFails As Boolean) As DocumentLock
            Return New DocumentLock(Me)
        End Function

        ''' <summary>Queues text as if typed at the command line; it runs once the current command ends.</summary>
        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            Runner.Queue(command)
        End Sub

        Friend Sub OnCommandWillStart(name As String)
            RaiseEvent CommandWillStart(Me, New CommandEventArgs(name))
        End Sub

        Friend Sub OnCommandEnded(name As String)
            RaiseEvent CommandEnded(Me, New CommandEventArgs(name))
        End Sub

        Friend Sub OnImpliedSelectionChanged()
            RaiseEvent ImpliedSelectionChanged(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace
