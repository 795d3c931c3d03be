Imports System.Windows.Forms
Imports TorneTix
Imports Application = Autodesk.AutoCAD.ApplicationServices.Application

''' <summary>Dialogs known by their command's name: their help topic and their settings' key.</summary>
Public Class DialogKeyTests

    <Fact>
    Public Sub ImgTmsTilSurLidEdtParShpWrtAndSurWebElvUseTheirCommandNames()
        PrjKit.Drawing("UTM84-15N")
        Dim Out As String = ""
        PrjKit.KeepSettings("ImgTmsTil", {"SrvCod"}, {"EWI"},
            Sub()
                Out &= CivDialogs(Sub() Application.ShowModalDialog(New ImgTmsTiles),
                                  Sub(f)
                                      Find(Of TextBox)(f, "SrvCod").Text = "KEY"
                                      PrjKit.ClickTool(f, "ShoHlp")
                                  End Sub)
                Assert.Equal("KEY", DotNetSupp.GenRegistry.RegGetValue("MapWorks", "ImgTmsTil", "SrvCod", ""))
            End Sub)
        Out &= Behind(Sub()
                          Using Pal As New SurLidarEdit
                              Tool(Pal, "TbrHlp").PerformClick()
                          End Using
                      End Sub)
        ' With no parcel in the drawing its dialog would stop at a message box: its Help is asked unshown.
        Out &= Behind(Sub()
                          Using Frm As New ParShapeWrite
                              Frm.GetType().GetMethod("ShoHlp_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Frm, {Frm, EventArgs.Empty})
                          End Using
                      End Sub)
        Out &= CivDialogs(Sub() Application.ShowModalDialog(New SurWebElev), Sub(f) Find(Of Button)(f, "ShoHlp").PerformClick())
        For Each Key As String In {"ImgTmsTil", "SurLidEdt", "ParShpWrt", "SurWebElv"}
            Assert.Contains("Help [" & Key & "]", Out)
        Next
    End Sub

End Class
