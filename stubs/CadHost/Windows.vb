' Host stand-in: Autodesk.AutoCAD.Windows - palette sets shown as real windows holding the plug-in's
' user controls, and the status bar's tray items with their notification bubbles.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Autodesk.AutoCAD.Windows

    <Flags()> Public Enum PaletteSetStyles
        NameEditable = 1
        ShowPropertiesMenu = 2
        ShowAutoHideButton = 4
        ShowCloseButton = 8
        Snappable = 32
        ShowTabForSingle = 64
        UsePaletteNameAsTitleForSingle = 128
        SingleRowDock = 512
        NotifyOnCommand = 1024
        SingleColDock = 4096
        PauseAutoRollupForChildModalDialog = 65536
    End Enum

    ''' <summary>One page of a palette set: a user control under a name.</summary>
    Public Class Palette
        Friend Sub New(name As String, control As Control)
            Me.Name = name
            Me.Control = control
        End Sub
        Public ReadOnly Property Name As String
        Friend ReadOnly Property Control As Control
    End Class

    ''' <summary>
    ''' A tool window that holds user controls: a real window beside the command line. A single
    ''' palette fills it; several are shown as tabs. Closing it hides it, as the host does.
    ''' </summary>
    Public Class PaletteSet
        Implements IDisposable

        Private ReadOnly Window As Form
        Private ReadOnly Palettes As New List(Of Palette)
        Private Tabs As TabControl

        Public Sub New(name As String, toolId As Guid)
            Me.New(name, "", toolId)
        End Sub

        ''' <summary>
        ''' The cmd and toolId arguments are ignored in this stub, while AutoCAD uses the Guid to
        ''' save and restore the palette set's size and docking between sessions.
        ''' </summary>
        Public Sub New(name As String, cmd As String, toolId As Guid)
            Me.Name = name
            Window = New Form With {.Text = name, .FormBorderStyle = FormBorderStyle.SizableToolWindow,
                                    .ShowInTaskbar = False, .StartPosition = FormStartPosition.WindowsDefaultLocation,
                                    .ClientSize = New Size(300, 400)}
            AddHandler Window.FormClosing, Sub(sender As Object, e As FormClosingEventArgs)
                                               If e.CloseReason = CloseReason.UserClosing Then
                                                   e.Cancel = True
                                                   Window.Hide()
                                               End If
                                           End Sub
        End Sub

        Public Property Name As String
        ''' <summary>
        ''' Style and KeepFocus are only stored and change nothing in this stub's window, unlike
        ''' AutoCAD, where Style picks the buttons and behaviour of the palette set.
        ''' </summary>
        Public Property Style As PaletteSetStyles
        Public Property KeepFocus As Boolean

        Public Function Add(name As String, control As Control) As Palette
            Dim Added As New Palette(name, control)
            Palettes.Add(Added)
            If Palettes.Count = 1 Then
                control.Dock = DockStyle.Fill
                Window.Controls.Add(control)
                If control.Width > 0 AndAlso control.Height > 0 Then Window.ClientSize = control.Size
            Else
                If Tabs Is Nothing Then
                    ' A second palette: move the first onto a tab.
                    Tabs = New TabControl With {.Dock = DockStyle.Fill}
                    Dim First As Palette = Palettes(0)
                    Window.Controls.Remove(First.Control)
                    Dim FirstPage As New TabPage(First.Name)
                    FirstPage.Controls.Add(First.Control)
                    Tabs.TabPages.Add(FirstPage)
                    Window.Controls.Add(Tabs)
                End If
                Dim Page As New TabPage(name)
                control.Dock = DockStyle.Fill
                Page.Controls.Add(control)
                Tabs.TabPages.Add(Page)
            End If
            Return Added
        End Function

        Public Property MinimumSize As Size
            Get
                Return Window.MinimumSize
            End Get
            Set(value As Size)
                Window.MinimumSize = value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return Window.Visible
            End Get
            Set(value As Boolean)
                If value Then
                    Window.Show()
                    System.Windows.Forms.Application.DoEvents()
                Else
                    Window.Hide()
                End If
            End Set
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            Window.Dispose()
        End Sub
    End Class

    Public Enum IconType
        None = 0
        Information = 1
        Warning = 2
        [Error] = 3
        Critical = 4
    End Enum

    ''' <summary>A notification bubble over a tray item.</summary>
    Public Class TrayItemBubbleWindow
        Implements IDisposable
        Public Property Title As String
        Public Property Text As String
        Public Property Text2 As String
        Public Property HyperText As String
        Public Property HyperLink As String
        Public Property IconType As IconType
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>An icon in the status bar's tray.</summary>
    Public Class TrayItem
        ''' <summary>
        ''' Icon, ToolTipText and Visible are only stored here; no icon is drawn in any tray, unlike
        ''' AutoCAD, which shows the item on its status bar.
        ''' </summary>
        Public Property Icon As Icon
        Public Property ToolTipText As String
        Public Property Visible As Boolean = True

        ''' <summary>Shows the bubble: the stand-in prints it on the command line.</summary>
        Public Sub ShowBubbleWindow(bubble As TrayItemBubbleWindow)
            Dim Shown As String = "[" & bubble.IconType.ToString() & "] " & bubble.Title & vbLf
            If Not String.IsNullOrEmpty(bubble.Text) Then Shown &= "  " & bubble.Text & vbLf
            If Not String.IsNullOrEmpty(bubble.Text2) Then Shown &= "  " & bubble.Text2 & vbLf
            If Not String.IsNullOrEmpty(bubble.HyperText) Then Shown &= "  " & bubble.HyperText & " <" & bubble.HyperLink & ">" & vbLf
            Global.CadHost.Runner.Write(Shown)
        End Sub
    End Class

    Public Class TrayItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of TrayItem)
    End Class

    ''' <summary>The application's status bar: its tray items.</summary>
    Public Class StatusBar
        Public ReadOnly Property TrayItems As New TrayItemCollection()
        ''' <summary>
        ''' Update does nothing in this stub, while AutoCAD redraws the status bar so that added or
        ''' changed tray items appear.
        ''' </summary>
        Public Sub Update()
        End Sub
    End Class

End Namespace
