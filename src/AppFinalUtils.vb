' Reports, through a shared function, a constant point-cloud feature flag that is False in both
' debug and release builds.
Imports AppShared
Imports CubeDoc
Imports CubeOfficeAppCore


Public Class AppFinalUtils
#If DEBUG Then
    Const featPointClouds As Boolean = False
#Else
    Const featPointClouds As Boolean = False
#End If

    Public Shared Function HasFeaturePointClouds() As Boolean
        Return featPointClouds
    End Function



End Class
