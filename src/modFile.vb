''' <summary>
''' Loads update data as arrays of text lines, either from a file on disk or from text embedded in
''' the program's resources. ReadResource picks the embedded text by the TYPE_ codes, converts line
''' breaks to LF, splits the text into lines and drops the last element; ReadFile returns a file's
''' lines unchanged. Both report failure as False instead of throwing.
''' </summary>
Module modFile

    ''' <summary>
    ''' fileの読込み
    ''' </summary>
    ''' <param name="type"></param>
    ''' <param name="strFilePath"></param>
    ''' <param name="pStrFile"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadFile(ByVal type As Integer, ByVal strFilePath As String, ByRef pStrFile As String()) As Boolean
        ' Any error, such as a missing or unreadable file, returns False and leaves pStrFile as it
        ' was.
        On Error GoTo ERR_READ_FILE

        pStrFile = System.IO.File.ReadAllLines(strFilePath)

        Return True

        ' error handling
ERR_READ_FILE:
        Return False
    End Function

    ''' <summary>
    ''' ResourceからFILEの読込み
    ''' </summary>
    ''' <param name="type"></param>
    ''' <param name="pStrResource"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadResource(ByVal type As Integer, ByRef pStrResource As String()) As Object
        Dim fileCnt As Long
        Dim strFile As String = ""
        Dim rtn As Boolean = False

        ' error handling
        On Error GoTo ERR_READ_RESOURCE

        ' Any other type value leaves rtn False and pStrResource untouched.
        Select Case type
            Case TYPE_MAIN_CPU
                strFile = My.Resources.Resource1.ZALMENEX_R02D_CPU_V1_07_150702A
                rtn = True
            Case TYPE_FPGA
                strFile = My.Resources.Resource1.ZALMENEX_R01D_FPGA_141022A
                rtn = True
            Case TYPE_RM_CPU
                strFile = My.Resources.Resource1.ZALMENEX_R01D_RM_120709A
                rtn = True
            Case TYPE_CH_PLAN_CE3338
                strFile = My.Resources.Resource1.Channel_Plan_CE33_38__V2_130321A
                rtn = True
            Case TYPE_CH_PLAN_CE4248
                strFile = My.Resources.Resource1.Channel_Plan_CE42_48__V2_130321A
                rtn = True
            Case TYPE_CH_PLAN_CE5157
                strFile = My.Resources.Resource1.Channel_Plan_CE51_57__V2_130321A
                rtn = True
            Case TYPE_CH_PLAN_CE6267
                strFile = My.Resources.Resource1.Channel_Plan_CE62_67__V2_130321A
                rtn = True
            Case TYPE_CH_PLAN_U1424
                strFile = My.Resources.Resource1.Channel_Plan_U14_25__V2_130321A
                rtn = True
            Case TYPE_CH_PLAN_U3040
                strFile = My.Resources.Resource1.Channel_Plan_U30_41__V2_130321A
                rtn = True
            Case TYPE_CH_PLAN_U4250
                strFile = My.Resources.Resource1.Channel_Plan_U42_51__V2_130321A
                rtn = True
            Case TYPE_CH_PLAN_J1234B
                strFile = My.Resources.Resource1.Channel_Plan_J_1234B__V2_130321A
                rtn = True
            Case TYPE_CH_PLAN_CN2935
                strFile = My.Resources.Resource1.Channel_Plan_CN29_35__V2_130321A
                rtn = True
            Case Else
                rtn = False
        End Select

        If rtn = True Then
            My.Application.DoEvents()

            ' Converting CRLF to LF first lets a single split on LF handle both line-ending styles
            ' without leaving stray CR characters.
            strFile = strFile.Replace(vbCrLf, vbLf)
            pStrResource = Split(strFile, vbLf)

            My.Application.DoEvents()

            fileCnt = UBound(pStrResource)

            My.Application.DoEvents()

            ' Drops the last element: text "a" LF "b" LF splits into {a, b, ""}, UBound is 2, and
            ' the array is cut to {a, b}.
            ReDim Preserve pStrResource(fileCnt - 1)

            My.Application.DoEvents()
        End If

        ' Returned as an Object holding a Boolean.
        Return rtn

        ' error handling
ERR_READ_RESOURCE:
        Return False
    End Function
End Module
