Namespace My.Resources
    ''' <summary>
    ''' The firmware images of Resource1.resx, one String property an entry, read by modFile.ReadResource.
    ''' </summary>
    Friend Class Resource1
        Friend Shared ReadOnly ResourceManager As New Global.System.Resources.ResourceManager("IxneRen.Resource1", GetType(Resource1).Assembly)

        Friend Shared ReadOnly Property Channel_Plan_CE33_38__V2_130321A As String = ResourceManager.GetString("Channel_Plan_CE33_38__V2_130321A")
        Friend Shared ReadOnly Property Channel_Plan_CE42_48__V2_130321A As String = ResourceManager.GetString("Channel_Plan_CE42_48__V2_130321A")
        Friend Shared ReadOnly Property Channel_Plan_CE51_57__V2_130321A As String = ResourceManager.GetString("Channel_Plan_CE51_57__V2_130321A")
        Friend Shared ReadOnly Property Channel_Plan_CE62_67__V2_130321A As String = ResourceManager.GetString("Channel_Plan_CE62_67__V2_130321A")
        Friend Shared ReadOnly Property Channel_Plan_CN29_35__V2_130321A As String = ResourceManager.GetString("Channel_Plan_CN29_35__V2_130321A")
        Friend Shared ReadOnly Property Channel_Plan_J_1234B__V2_130321A As String = ResourceManager.GetString("Channel_Plan_J_1234B__V2_130321A")
        Friend Shared ReadOnly Property Channel_Plan_U14_25__V2_130321A As String = ResourceManager.GetString("Channel_Plan_U14_25__V2_130321A")
        Friend Shared ReadOnly Property Channel_Plan_U30_41__V2_130321A As String = ResourceManager.GetString("Channel_Plan_U30_41__V2_130321A")
        Friend Shared ReadOnly Property Channel_Plan_U42_51__V2_130321A As String = ResourceManager.GetString("Channel_Plan_U42_51__V2_130321A")
        Friend Shared ReadOnly Property ZALMENEX_R01D_FPGA_141022A As String = ResourceManager.GetString("ZALMENEX_R01D_FPGA_141022A")
        Friend Shared ReadOnly Property ZALMENEX_R01D_RM_120709A As String = ResourceManager.GetString("ZALMENEX_R01D_RM_120709A")
        Friend Shared ReadOnly Property ZALMENEX_R02D_CPU_V1_07_150702A As String = ResourceManager.GetString("ZALMENEX_R02D_CPU_V1_07_150702A")
    End Class
End Namespace
