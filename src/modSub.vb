''' <summary>
''' Helper routines for the updater: they check and reformat IP address text, find the firmware
''' files in a package folder, compare byte buffers, wait on a timer counter, and query the
''' connected device for its model code and channel plan. IP text is always cut into three-character
''' fields, so callers must pass the zero-filled form that ZeroFillStrIp produces. CheckPackage
''' fills a structure the caller supplies, while chosen paths are kept in module state through
''' SetReadFilePath and GetReadFilePath. Most checks turn runtime errors into a False result through
''' On Error handlers.
''' </summary>
Module modSub
    ''' <summary>
    ''' Written only by SetReadFilePath and read only by GetReadFilePath.
    ''' </summary>
    Dim tReadFilePath As T_FILE_PATH
    Dim chPlanFilePath(0) As String

#Region "initial setting系Subルーチン"

    ''' <summary>
    ''' IPアドレスの妥当性check
    ''' </summary>
    ''' <param name="strIP">IP address</param>
    ''' <returns>True:正常 False:ｴﾗｰ</returns>
    ''' <remarks></remarks>
    Public Function CheckIPAddress(ByVal strIP As String) As Boolean
        Dim n1, n2, n3, n4 As Integer   '4つの数字すべて取り出す

        On Error GoTo IP_ERROR_CHK

        n1 = CInt(Mid(strIP, 1, 3))
        n2 = CInt(Mid(strIP, 5, 3))
        n3 = CInt(Mid(strIP, 9, 3))
        n4 = CInt(Mid(strIP, 13, 3))

        ' Only the upper bound is tested, and the characters at positions 4, 8 and 12 are never
        ' read, so separators are not validated.
        If n1 <= 255 AndAlso n2 <= 255 AndAlso n3 <= 255 AndAlso n4 <= 255 Then
            Return True
        Else
            GoTo IP_ERROR_CHK
        End If

        ''Error行き
IP_ERROR_CHK:
        Return False

    End Function

    ''' <summary>
    ''' filePathの妥当性check
    ''' </summary>
    ''' <param name="strFilePath">fileのpath</param>
    ''' <returns>True:正常 False:ｴﾗｰ</returns>
    ''' <remarks></remarks>
    Public Function CheckFilePath(ByVal strFilePath As String) As Boolean
        On Error GoTo NG_CHK_FILEPATH

        ' An empty path falls through into the handler label and returns False. Nothing compares
        ' equal to "" in VB, so it is rejected too.
        If strFilePath = "" Then

        Else
            Return True
        End If

NG_CHK_FILEPATH:
        Return False
    End Function


    ''' <summary>
    ''' target file名の妥当性check
    ''' </summary>
    ''' <param name="strFilePath">package dirのpath</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckPackage(ByVal strFilePath As String, ByRef ptFileName As T_FILE_PATH) As Boolean
        Dim fileName As String
        Dim intGetFile As Integer = 0

        On Error GoTo FILE_PATH_ERROR

        ' package dirにある拡張名が*.* fileをget
        fileName = Dir(strFilePath + "\*.*")

        ' target dirにlistする拡張子が*.* fileがなくなるまで、
        ' while文を実行する。
        Do While fileName <> ""
            ' 起動fileがpackage dirにあるか？
            If InStr(1, fileName, TargetInfo.strMainCpu, vbTextCompare) <> 0 Then

                ptFileName.mainCpu = strFilePath & "\" & fileName

                intGetFile = intGetFile + 1

            ElseIf InStr(1, fileName, TargetInfo.strRmCpu, vbTextCompare) <> 0 Then

                ptFileName.rmCpu = strFilePath & "\" & fileName

                intGetFile = intGetFile + 1

            End If

            fileName = Dir()
        Loop

        ' The count must equal the expected file number exactly, so a missing file, or a duplicate
        ' match such as two main CPU files, fails. Files matching neither marker are ignored.
        If intGetFile = TargetInfo.intFileNum Then

            Return True
        Else
            GoTo FILE_PATH_ERROR
        End If

        ''Error行き
FILE_PATH_ERROR:

        Return False
    End Function


    ''' <summary>
    ''' Get file path
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetReadFilePath() As T_FILE_PATH
        Return tReadFilePath
    End Function

    ''' <summary>
    ''' Set file path
    ''' </summary>
    ''' <param name="tFilePath"></param>
    ''' <remarks></remarks>
    Public Sub SetReadFilePath(ByVal tFilePath As T_FILE_PATH)
        tReadFilePath = tFilePath
    End Sub


    ''' <summary>
    ''' IPアドレスの数字部前詰め gomi除去関数
    ''' </summary>
    ''' <param name="strIP"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TrimStrIp(ByVal strIP As String) As String
        Dim n1, n2, n3, n4 As String

        n1 = Mid(strIP, 1, 3)
        n2 = Mid(strIP, 5, 3)
        n3 = Mid(strIP, 9, 3)
        n4 = Mid(strIP, 13, 3)

        n1 = CInt(n1)
        n2 = CInt(n2)
        n3 = CInt(n3)
        n4 = CInt(n4)

        Return n1 & "." & n2 & "." & n3 & "." & n4
    End Function

    ''' <summary>
    ''' IPアドレス数字部０埋め関数
    ''' </summary>
    ''' <param name="strIP"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ZeroFillStrIp(ByVal strIP As String) As String
        Dim n1, n2, n3, n4 As String
        Dim cnv1, cnv2, cnv3, cnv4 As Integer

        n1 = Mid(strIP, 1, 3)
        n2 = Mid(strIP, 5, 3)
        n3 = Mid(strIP, 9, 3)
        n4 = Mid(strIP, 13, 3)

        cnv1 = CInt(n1)
        cnv2 = CInt(n2)
        cnv3 = CInt(n3)
        cnv4 = CInt(n4)

        ' D3 pads each value to three digits, so 1 becomes "001". The result has the fixed-width
        ' layout the other IP routines expect.
        Return cnv1.ToString("D3") & "." & cnv2.ToString("D3") & "." & cnv3.ToString("D3") & "." & cnv4.ToString("D3")
    End Function


#End Region

#Region "Initialize"

    ''' <summary>
    ''' form initialize
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitForm()
        ' update titleをset
        FrmMain.Text = TargetInfo.strTarget & " " & STR_UPDATER
    End Sub
#End Region

#Region "check 関係"
    ''' <summary>
    ''' VB6のMemCmp代わり関数
    ''' </summary>
    ''' <param name="data1">target data</param>
    ''' <param name="data2">target data</param>
    ''' <param name="len">checkする長さ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function VbMemCmp(ByVal data1() As Byte, ByVal data2() As Byte, ByVal len As Integer) As Boolean
        Dim i As Integer
        Dim rtn As Boolean = False

        On Error GoTo ERR_MEM_CMP
        ' With len 0 or less the loop never runs and the result is True. An index past either
        ' array raises and returns False.
        For i = 0 To len - 1
            If data1(i) <> data2(i) Then GoTo ERR_MEM_CMP
        Next
        rtn = True

ERR_MEM_CMP:
        Return rtn
    End Function

    ''' <summary>
    ''' timerで引数の秒数分待つ関数
    ''' </summary>
    ''' <param name="waitSec">waitする秒数</param>
    ''' <remarks></remarks>
    Public Sub SoftWait(ByVal waitSec As Integer)
        'waitするhou数設定
        Call ClrTimWait()
        Do
            My.Application.DoEvents()
        Loop While waitSec > GetTimWait()
    End Sub

#End Region

#Region "proc 関係"


    ''' <summary>
    ''' target check関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckTarget() As Boolean
        Dim bootVersionInfo(&H10) As Byte
        Dim i As Integer
        Dim strBootVersionInfo As String = ""

        ' cmd実行
        If Not CmdMainCpuBootVersionInfo(bootVersionInfo) Then GoTo ERR_CHANGE_TARGET_TYPE

        ' 12byte目から2byte機種checkなので、get
        For i = 0 To &HF
            strBootVersionInfo = strBootVersionInfo & Chr(bootVersionInfo(i))
        Next

        ' Mid is 1-based, so start &HC takes the characters built from bytes 11 and 12 of the
        ' reply. Only the first 16 bytes were converted.
        Return Mid(strBootVersionInfo, &HC, &H2) = strTargetKind

        'Error
ERR_CHANGE_TARGET_TYPE:
        Return False
    End Function

    ''' <summary>
    ''' 書込先のPCBのEEPROMから、書込先channelをget
    ''' </summary>
    ''' <param name="pIntType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckDestination(ByRef pIntType As Integer) As Boolean
        Dim rtn As Boolean = False
        Dim rcvTmpData As T_DATA()
        Dim chInfoAddress As Long
        Dim rcvData As Byte

        ReDim rcvTmpData(&H0)
        ReDim rcvTmpData(0).data(RX_EEPROM_PAGE_SIZE - 1)
        '   machine informationのchannel情報address１をset
        rcvTmpData(0).address = &H200

        ' cmd実行
        If Not CmdTestReadRxEepromPage(rcvTmpData(0)) Then GoTo NG_ROUTINE

        ' chank先のaddressをget
        chInfoAddress = rcvTmpData(0).data(1) + rcvTmpData(0).data(2) * 256

        ' The pointer is read little-endian from bytes 1 and 2 of the page at &H200. For example,
        ' bytes &H40 and &H03 give &H40 + &H03 * 256 = &H340. The same buffer is reused, so the
        ' second read replaces the first page's data.
        rcvTmpData(0).address = chInfoAddress

        ' cmd実行
        If Not CmdTestReadRxEepromPage(rcvTmpData(0)) Then GoTo NG_ROUTINE

        rcvData = rcvTmpData(0).data(1)

        ' An unknown code, like a failed read, returns False and leaves pIntType as the caller
        ' passed it.
        Select Case rcvData
            Case CH_PLAN_CE33
                pIntType = TYPE_CH_PLAN_CE3338
                rtn = True
            Case CH_PLAN_CE42
                pIntType = TYPE_CH_PLAN_CE4248
                rtn = True
            Case CH_PLAN_CE51
                pIntType = TYPE_CH_PLAN_CE5157
                rtn = True
            Case CH_PLAN_CE62
                pIntType = TYPE_CH_PLAN_CE6267
                rtn = True
            Case CH_PLAN_U1416
                pIntType = TYPE_CH_PLAN_U1424
                rtn = True
            Case CH_PLAN_U3032
                pIntType = TYPE_CH_PLAN_U3040
                rtn = True
            Case CH_PLAN_U4244
                pIntType = TYPE_CH_PLAN_U4250
                rtn = True
            Case CH_PLAN_J1
                pIntType = TYPE_CH_PLAN_J1234B
                rtn = True
            Case CH_PLAN_CN29
                pIntType = TYPE_CH_PLAN_CN2935
                rtn = True
            Case Else
                rtn = False
                GoTo NG_ROUTINE
        End Select

        Return rtn

        'Error
NG_ROUTINE:
        Return False
    End Function

    ''' <summary>
    ''' 書込先channel名get関数
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDestination() As String
        Dim strDestination As String = ""

        ' Falls back to the literal text "Nothing" for any value not mapped here, including a
        ' WriteDestinationType that was never set.
        Select Case WriteDestinationType
            Case TYPE_CH_PLAN_CE3338
                strDestination = "CE3338"
            Case TYPE_CH_PLAN_CE4248
                strDestination = "CE4248"
            Case TYPE_CH_PLAN_CE5157
                strDestination = "CE5157"
            Case TYPE_CH_PLAN_CE6267
                strDestination = "CE6267"
            Case TYPE_CH_PLAN_U1424
                strDestination = "U1424"
            Case TYPE_CH_PLAN_U3040
                strDestination = "U3040"
            Case TYPE_CH_PLAN_U4250
                strDestination = "U4250"
            Case TYPE_CH_PLAN_J1234B
                strDestination = "J1234B"
            Case TYPE_CH_PLAN_CN2935
                strDestination = "CN2935"
            Case Else
                strDestination = "Nothing"
        End Select

        Return strDestination
    End Function
#End Region


    ''' <summary>
    ''' 2重起動check
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PrevInstance() As Boolean
        Dim exename As String
        Dim rtn As Boolean = False
        exename = Process.GetCurrentProcess.ProcessName
        ' The current process is included in the list, so more than one match means another
        ' process is running. Any process with the same name counts, whichever file it runs from.
        If Process.GetProcessesByName(exename).Length > 1 Then
            rtn = True
        End If

        Return rtn
    End Function
End Module
