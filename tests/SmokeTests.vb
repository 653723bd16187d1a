Public Class SmokeTests
    <Fact>
    Public Sub PrintPreviewOpens()
        Dim texts = Dialogs.Run(Sub()
                                    Dim p As New PrintPreview()
                                    Assert.NotNull(p.Icon)
                                    Dim m As New MSFlexGridOptions()
                                    MsgBox("hello")
                                End Sub)
        Assert.Equal("hello", texts(0))
        Assert.Equal(Application.StartupPath, "")
    End Sub
End Class
