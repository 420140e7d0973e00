' Feeds the distribution viewer on frmMain from a layer tree, visiting each layer before its
' children and adding one entry per particle layer.
Imports VSDSupport

Module DistributionViewerHelper
    Public Function scanLayerForDistributionData(ByVal l As Layer)
        ' A fresh DistributionData is made on every call, so each added entry is a separate
        ' object.
        Dim d As New DistributionViewer.DistributionData
        Dim s As New StarLayer
        Dim i As Integer
        Select Case l.type
            Case VSDSupport.TPELayers.PARTICLE
                s = l
                d.alpha = s.distribution.alpha
                d.beta = s.distribution.beta
                d.width = s.distribution.width
                d.height = s.distribution.height
                d.surfaceType = s.distribution.surfaceType
                d.creationType = s.distribution.creationType
                d.layerStep = s.layerStep
                d.layerColor = s.layerColor
                frmMain.DistributionViewerControl1.AddDistribution(d)
        End Select

        For i = 0 To l.childrenList.Count - 1
            scanLayerForDistributionData(l.childrenList(i))
        Next
    End Function
End Module
