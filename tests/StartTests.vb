Imports PRO4View

Public Class StartTests

    'The start builds the main window from its designer and resources, with its video graphs.
    <Fact>
    Public Sub MainWindowIsBuiltWithItsResourcesAndGraphs()
        Using f As New Frm_Main()
            Dim imgs As ImageList = Helpers.Field(f, "ImgList_View")
            Assert.Equal(29, imgs.Images.Count)
            Assert.NotNull(f.Icon)
            Dim g As DirectShowUtility.FilterGraphManager = Helpers.Field(f, "mGrp")
            Assert.Equal(DirectShowUtility.FilterGraphManager.GraphState.Stop, g.State)
        End Using
    End Sub

End Class
