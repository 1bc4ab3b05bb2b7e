''' <summary>
''' The images and icons that the windows show come from the embedded resources.
''' </summary>
Public Class ResourcesTests

    <Fact>
    Public Sub ImagesAndIconsLoad()
        Assert.NotNull(My.Resources.Resources.AddScheduledTask)
        Assert.NotNull(My.Resources.Resources.Rule_Copy_Normal)
    End Sub

End Class
