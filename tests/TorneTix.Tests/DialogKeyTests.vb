Imports System.Windows.Forms
Imports TorneTix
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>Dialogs known by their command's name: their help topic and their settings' key.</summary>
Public Class DialogKeyTests

    ''' <summary>
    ''' Opens four dialogs or palettes, presses each one's help control and collects the text. Each
    ''' must name its help topic by its command key, and ImgTmsTil must also save its field under
    ''' that key.
    ''' </summary>
    <Fact>
    Public Sub ImgTmsTilSurLidEdtParShpWrtAndSurWebElvUseTheirCommandNames()
        PrjKit.Drawing("UTM84-15N")
        Dim Out As String = ""
        ' KeepSettings is given the section, the value names and their values; the body runs
        ' inside it.
        PrjKit.KeepSettings("ImgTmsTil", {"SrvCod"}, {"EWI"},
            Sub()
                Out &= CivDialogs(Sub() Application.ShowModalDialog(New ImgTmsTiles),
                                  Sub(f)
                                      Find(Of TextBox)(f, "SrvCod").Text = "KEY"
                                      PrjKit.ClickTool(f, "ShoHlp")
                                  End Sub)
                ' The typed service code is already stored under MapWorks, ImgTmsTil, SrvCod once
                ' the dialog returns.
                Assert.Equal("KEY", DotNetSupp.GenRegistry.RegGetValue("MapWorks", "ImgTmsTil", "SrvCod", ""))
            End Sub)
        Out &= Behind(Sub()
                          ' The palette is disposed by Using after its toolbar help button is
                          ' clicked.
                          Using Pal As New SurLidarEdit
                              Tool(Pal, "TbrHlp").PerformClick()
                          End Using
                      End Sub)
        ' A lot made a parcel as ParCnvObj makes one: with none the dialog would stop at a message box.
        Behind(Sub() CivJob("ParCmdUtils", "Convert"), CivPline(True, 0, 0, 100, 0, 100, 60, 0, 60) & " " &
               CivAdd(New Autodesk.AutoCAD.DatabaseServices.MText() With {.Location = New Autodesk.AutoCAD.Geometry.Point3d(50, 30, 0), .Contents = "LOT1", .TextHeight = 2}))
        ' ParShapeWrite works on the parcel converted just before.
        Out &= CivDialogs(Sub() Application.ShowModalDialog(New ParShapeWrite), Sub(f) Find(Of Button)(f, "ShoHlp").PerformClick())
        Out &= CivDialogs(Sub() Application.ShowModalDialog(New SurWebElev), Sub(f) Find(Of Button)(f, "ShoHlp").PerformClick())
        ' Out gathers the text of all four help clicks, so each key is checked in the combined
        ' string.
        For Each Key As String In {"ImgTmsTil", "SurLidEdt", "ParShpWrt", "SurWebElv"}
            Assert.Contains("Help [" & Key & "]", Out)
        Next
    End Sub

End Class
