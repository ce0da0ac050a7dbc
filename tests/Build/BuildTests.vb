Imports Xunit

Namespace Build
    Public Class AppFinalUtilsTests
        <Fact>
        Public Sub PointCloudFeatureIsOff()
            Assert.False(CubeOffice.AppFinalUtils.HasFeaturePointClous())
        End Sub
    End Class
End Namespace
