''' <summary>
''' Holds the shared constants and module-level state for the device update tool: part names,
''' message numbers, protocol command codes, flash target and sector codes, wait and timeout values,
''' progress texts and channel-plan codes. InitDefine copies the product constants into the global
''' TargetInfo and must run before anything reads that structure. The other modules read these
''' values directly: modEthernet uses the TCP timeouts and the connect retry limit, modFile chooses
''' an embedded resource by the TYPE_ codes, and modProgressBar maps the STYLE_ codes to bar styles.
''' </summary>
Module modDefine
    '*******************************************************************************
    ' STR_TARGETは、起動ファイル(*.exe)に属性definitionをしてください。
    ' 起動ファイル
    '	1. エクスプローラーにて、起動ファイルを右クリック
    '	2. プロパティを選択
    '	3. 詳細を選択
    Public Const strTargetKind As String = "RX"             ' 機種
    ''' <summary>
    ''' Copied into TargetInfo.strTarget by InitDefine.
    ''' </summary>
    Public Const STR_TARGET As String = "ZALMENEX-R02D"          ' 対象製品名
    ''' <summary>
    ''' Copied into TargetInfo.strVersion by InitDefine.
    ''' </summary>
    Public Const STR_GUI_VERSION As String = "1.00"         ' VERSION

    ''' <summary>
    ''' A constant, separate from the writable PackageVersion field declared below.
    ''' </summary>
    Public Const STR_EMBEDDED_PACKAGE_VERSION As String = "1.07"

    '*******************************************************************************

    Public Const STR_DATE As String = "150702A"    ' 日付（yymmdd＋ｲﾆｼｬﾙ）
    ''' <summary>
    ''' InitDefine stores this as TargetInfo.strMainCpu, the FPGA name as strFpga and the remote CPU
    ''' name as strRmCpu.
    ''' </summary>
    Public Const STR_ZALMENEX_R01D_MAIN_CPU As String = "ZALMENEX-R02D_CPU"
    Public Const STR_FPGA As String = "ZALMENEX-R02D_FPGA"
    Public Const STR_ZALMENEX_R01D_RM_CPU As String = "ZALMENEX-R02D_RM"
    ''' <summary>
    ''' Common leading text of channel-plan names.
    ''' </summary>
    Public Const STR_CHANNEL_PLAN_HEAD As String = "Channel_Plan_"

    ''' <summary>
    ''' Copied into TargetInfo.intFileNum by InitDefine.
    ''' </summary>
    Public Const ZALMENEX_R01D_FILE_NUM As Integer = 4

    ''' <summary>
    ''' Filled by InitDefine, which does not set strBootVer or strAplVer, so those two stay Nothing
    ''' until other code writes them.
    ''' </summary>
    Public TargetInfo As T_TARGET_INFO
    ''' <summary>
    ''' Writable globals with no initializer, so they read as Nothing until assigned.
    ''' </summary>
    Public PackageVersion As String
    Public MainCpuVersion As String
    Public RemoteCpuVersion As String

    ''' <summary>
    ''' A value type, so assigning TargetInfo to another variable copies it, and later changes to
    ''' that copy do not reach the global.
    ''' </summary>
    Public Structure T_TARGET_INFO
        Public strTarget As String      ' 対象名
        Public strVersion As String    ' Version
        Public strMainCpu As String       ' MainCPU名
        Public strRmCpu As String       ' RemoteCPU名
        Public strFpga As String          ' FPGA名
        Public intFileNum As Integer    ' 起動ファイル数
        Public strBootVer As String       ' BOOTversion
        Public strAplVer As String        ' APPversion
    End Structure

    ''' <summary>
    ''' target情報の初期化
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitDefine()
        ' Sets six of the eight fields; the two version fields keep whatever they held before.
        TargetInfo.strTarget = STR_TARGET
        TargetInfo.strVersion = STR_GUI_VERSION
        TargetInfo.strMainCpu = STR_ZALMENEX_R01D_MAIN_CPU
        TargetInfo.strFpga = STR_FPGA
        TargetInfo.strRmCpu = STR_ZALMENEX_R01D_RM_CPU
        TargetInfo.intFileNum = ZALMENEX_R01D_FILE_NUM
    End Sub

    '=== 起動messageNo ===
    Public Const MSG_GUI_VERSION As Integer = 0
    ''' <summary>
    ''' Message numbers are sparse, and only the values declared here are defined.
    ''' </summary>
    Public Const MSG_COMPLETE As Integer = 1

    Public Const MSG_APL_VERSION As Integer = 5
    Public Const MSG_GUI_DETAIL_VERSION As Integer = 10
    ''' <summary>
    ''' Error message numbers start at 128, above every informational number defined here.
    ''' </summary>
    Public Const MSG_ERR_IPADDRESS As Integer = 128
    Public Const MSG_ERR_TARGET As Integer = 140
    Public Const MSG_ERR_UPDATE As Integer = 141
    Public Const MSG_ERR_BOOT As Integer = 142

    Public Const STR_UPDATER As String = "Updater"
    '----------------
    'APL閉域の情報
    '----------------
    Public Const APL_START_ADDRESS As Long = &HC080000

    'APL_START_ADDRESS~APL_ADDRESS_MASKの範囲内のみ有効
    Public Const APL_ADDRESS_MASK As Long = &HFFFC00
    '            |______________________________ APL_START_ADDRESS
    '               |__________________________ APL_ADDRESS_MASK
    '----------------
    '共通define
    '----------------
    Public Const PACKET_KIND As Byte = 1

    '------------------------------------------------------------------
    ' R01DGUI_R01D Wr機能
    '------------------------------------------------------------------
    Public Const PACKET_KIND_R01DGUI_R01D As Byte = 1

    Public Const PACKET_KIND_R01D_PRODUCTION As Byte = 3

    Public Const PACKET_CH As Byte = 0

    Public Const FORM_TYPE_MAIN As Integer = 0

    Public Const MAX_CONNECT_CNT As Integer = 5

#Region "Command"
    ''' <summary>
    ''' Stored as Short; the three results let a caller tell a refused command (NAK) apart from no
    ''' reply at all.
    ''' </summary>
    Public Enum E_CMD_RET As Short
        E_ACK = 0               ' 正常：ACK  
        E_NAK = 1               ' NAK     
        E_NG = 2                ' 無応答：ネットワーク不良時
    End Enum

    ''' <summary>
    ''' size is a separate field, so nothing in the structure ties it to the length of data.
    ''' </summary>
    Public Structure T_DATA
        Dim address As Long     ' instanceアドレス
        Dim size As Integer     ' データサイズ
        Dim data() As Byte      ' データ
    End Structure

    ''' <summary>
    ''' One file path for each CPU image.
    ''' </summary>
    Public Structure T_FILE_PATH
        Dim mainCpu As String
        Dim rmCpu As String
    End Structure
#End Region

#Region "CFG FLASH defines"

    ''' <summary>
    ''' Target selectors for flash operations; 4 is not defined here.
    ''' </summary>
    Public Const TARGET_FPGA_CFG As Byte = 1            ' FPGA configuration flash

    Public Const TARGET_RM_FLASH As Byte = 2            ' RM flash

    Public Const TARGET_TEST As Byte = 3

    Public Const TARGET_MAIN_CPU As Byte = 5
#End Region


#Region "CFG FLASH aboutものdefines"

    ''' <summary>
    ''' Each command group below restarts its numbering at 0, so the same number means different
    ''' operations in different groups and only has meaning together with its target.
    ''' </summary>
    Public Const CMD_CFG_FLASH_TYPE_READ As Byte = 0
    Public Const CMD_CFG_FLASH_SECTOR_ERASE As Byte = 1
    Public Const CMD_CFG_FLASH_BULK_ERASE As Byte = 2
    Public Const CMD_CFG_FLASH_PAGE_PROGRAM As Byte = 3
    Public Const CMD_CFG_FLASH_PAGE_READ As Byte = 4

#End Region


#Region "RM CPU aboutもののdefines"

    Public Const CMD_RM_CPU_TYPE_READ As Byte = 0
    Public Const CMD_RM_FLASH_BULK_ERASE As Byte = 1
    Public Const CMD_RM_FLASH_PAGE_PROGRAM As Byte = 2
    Public Const CMD_RM_FLASH_PAGE_READ As Byte = 3

#End Region


#Region "Test commandリストのdefines"

    ''' <summary>
    ''' Code 1 is not defined in this group.
    ''' </summary>
    Public Const CMD_TEST_READ_MAIN_CPU_VERSION As Byte = 0     ' Main CPU Flash　initialize
    Public Const CMD_TEST_READ_RM_CPU_VERSION As Byte = 2       ' RM cpuのversionread
    Public Const CMD_TEST_READ_CPU_EEPROM_PAGE As Byte = 3
    Public Const CMD_TEST_WRITE_CPU_EEPROM_PAGE As Byte = 4
    Public Const CMD_TEST_READ_RX_EEPROM_PAGE As Byte = 5
    Public Const CMD_TEST_WRITE_RX_EEPROM_PAGE As Byte = 6

#End Region


#Region "Main CPU Flash command defines"

    ''' <summary>
    ''' Main CPU commands run contiguously from 0 to 7.
    ''' </summary>
    Public Const CMD_MAIN_CPU_FLASH_SECTOR_ERASE As Byte = 0       ' Main CPU Flash Sector Erase
    Public Const CMD_MAIN_CPU_FLASH_PAGE_WRITE As Byte = 1         ' Main CPU Flash Page Write
    Public Const CMD_MAIN_CPU_FLASH_PAGE_READ As Byte = 2          ' Main CPU Flash Page Read
    Public Const CMD_MAIN_CPU_FLASH_WORD_WRITE As Byte = 3         ' Main CPU Flash Word Write
    Public Const CMD_MAIN_CPU_FLASH_WORD_READ As Byte = 4          ' Main CPU Flash Word Read
    Public Const CMD_MAIN_CPU_REBOOT_REQUEST As Byte = 5
    Public Const CMD_MAIN_CPU_ENTER_SELF_PROGRAM As Byte = 6
    Public Const CMD_MAIN_CPU_BOOT_VERSION_INFO As Byte = 7
#End Region


#Region "define of erase セクター区分"
    ''' <summary>
    ''' Erase bounds are given as separate area and sector-number bytes, each with a start and an
    ''' end value.
    ''' </summary>
    Public Const START_SECTOR_AREA As Byte = &H8     ' start sector division defines
    Public Const END_SECTOR_AREA As Byte = &H20      ' end sector division defines
    Public Const START_SECTOR_NUMBER As Byte = &H0   ' start sector number defines
    Public Const END_SECTOR_NUMBER As Byte = &HF     ' end sector number defines
#End Region


    ''' <summary>
    ''' The value is a count passed to the wait routine, not a number of seconds; the trailing
    ''' comments give the duration each one stands for.
    ''' </summary>
    Public Const WAIT_2SEC As Integer = 1            ' 2sec分のtimer待ち
    Public Const WAIT_3SEC As Integer = 2            ' 3sec分のtimer待ち
    Public Const WAIT_5SEC As Integer = 4            ' 5sec分のtimer待ち

    ''' <summary>
    ''' Milliseconds; SendEthernetPacket applies both to the TcpClient, and a read that passes the
    ''' receive timeout throws, which makes it return False.
    ''' </summary>
    Public Const TCP_SEND_TIMEOUT As Integer = 10000 ' timeout[msec]
    Public Const TCP_RCV_TIMEOUT As Integer = 10000

    ''' <summary>
    ''' ControlBarStyleProgressBar recognises only these three values.
    ''' </summary>
    Public Const STYLE_BLOCKS As Integer = 1         ' progress barをblocks stylewith
    Public Const STYLE_CONTINUOUTS As Integer = 2    ' progress barをcontinuous stylewith
    Public Const STYLE_MARQUEE As Integer = 3        ' progress barをmarquee stylewith

    ''' <summary>
    ''' Verification selectors run 0 to 3 with no gaps, unlike the TYPE_ codes below.
    ''' </summary>
    Public Const VERIFY_MAIN_CPU As Short = 0
    Public Const VERIFY_FPGA As Short = 1
    Public Const VERIFY_RM_CPU As Short = 2
    Public Const VERIFY_CH_PLAN As Short = 3

    ''' <summary>
    ''' Headings for each kind of update; the UPDATE_MSG_ step strings that follow describe the
    ''' stage in progress.
    ''' </summary>
    Public Const UPDATE_MSG_TYPE_MAIN_CPU As String = "MAIN CPU Update :"
    Public Const UPDATE_MSG_TYPE_FPGA As String = "FPGA Update :"
    Public Const UPDATE_MSG_TYPE_RM_CPU As String = "Remote CPU Update :"
    Public Const UPDATE_MSG_TYPE_CH_PLAN As String = "Channel plan Update :"


    Public Const UPDATE_MSG_ERASE As String = "Erasing old data ..."
    Public Const UPDATE_MSG_WRITE As String = "Writing update data ..."
    Public Const UPDATE_MSG_READ As String = "Reading update data ..."
    Public Const UPDATE_MSG_VERIFY As String = "Verifying update data ..."
    Public Const UPDATE_MSG_ENTER_BOOT As String = "Entring to boot loader mode ..."
    Public Const UPDATE_MSG_RESET As String = "Now reseting  ..."
    Public Const UPDATE_MSG_TCP_CONECT As String = "Now TCP connecting ..."
    Public Const UPDATE_MSG_PREPARE_FPGA As String = "Now preparing for FPGA Update ..."

    ''' <summary>
    ''' The RX EEPROM page is smaller than the configuration flash and RM CPU pages.
    ''' </summary>
    Public Const CFG_PAGE_SIZE As Integer = 256       ' Cfg Flash page size
    Public Const RM_CPU_PAGE_SIZE As Integer = 256    ' RM CPU page size
    Public Const RX_EEPROM_PAGE_SIZE As Integer = 32  ' RxModule page size
    ''' <summary>
    ''' A writable field, unlike its neighbours, starting at &amp;HFF.
    ''' </summary>
    Public WriteDestinationType As Integer = &HFF

    ''' <summary>
    ''' Selectors for ReadResource; a value not listed in its Select makes it return False.
    ''' </summary>
    Public Const TYPE_MAIN_CPU As Short = 0
    Public Const TYPE_FPGA As Short = 2
    Public Const TYPE_RM_CPU As Short = 3

    ''' <summary>
    ''' The channel-plan types skip 18.
    ''' </summary>
    Public Const TYPE_CH_PLAN_CE3338 As Short = 10
    Public Const TYPE_CH_PLAN_CE4248 As Short = 11
    Public Const TYPE_CH_PLAN_CE5157 As Short = 12
    Public Const TYPE_CH_PLAN_CE6267 As Short = 13
    Public Const TYPE_CH_PLAN_U1424 As Short = 14
    Public Const TYPE_CH_PLAN_U3040 As Short = 15
    Public Const TYPE_CH_PLAN_U4250 As Short = 16
    Public Const TYPE_CH_PLAN_J1234B As Short = 17
    Public Const TYPE_CH_PLAN_CN2935 As Short = 19

    ''' <summary>
    ''' Channel-plan codes are grouped by region prefix, and their values are not sequential, so
    ''' compare against the named constants rather than numeric ranges.
    ''' </summary>
    Public Const CH_PLAN_CE33 As Short = &H29
    Public Const CH_PLAN_CE36 As Short = &H2A
    Public Const CH_PLAN_CE38 As Short = &H2B

    Public Const CH_PLAN_CE42 As Short = &H25
    Public Const CH_PLAN_CE45 As Short = &H26
    Public Const CH_PLAN_CE48 As Short = &H27
    Public Const CH_PLAN_CE51 As Short = &H2D
    Public Const CH_PLAN_CE54 As Short = &H2E
    Public Const CH_PLAN_CE57 As Short = &H2F
    Public Const CH_PLAN_CE62 As Short = &H21
    Public Const CH_PLAN_CE67 As Short = &H23

    Public Const CH_PLAN_U1416 As Short = &H19
    Public Const CH_PLAN_U1820 As Short = &H1A
    Public Const CH_PLAN_U2224 As Short = &H1B
    Public Const CH_PLAN_U3032 As Short = &H11
    Public Const CH_PLAN_U3436 As Short = &H12
    Public Const CH_PLAN_U3840 As Short = &H13
    Public Const CH_PLAN_U4244 As Short = &H14
    Public Const CH_PLAN_U4648 As Short = &H15
    Public Const CH_PLAN_U5052 As Short = &H16

    Public Const CH_PLAN_J1 As Short = &H41
    Public Const CH_PLAN_J2 As Short = &H42
    Public Const CH_PLAN_J3 As Short = &H44
    Public Const CH_PLAN_J4 As Short = &H48

    Public Const CH_PLAN_JB As Short = &H3

    Public Const CH_PLAN_CN29 As Short = &H81
    Public Const CH_PLAN_CN32 As Short = &H82
    Public Const CH_PLAN_CN35 As Short = &H83

#Region "Summary of command defines"
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '+  共通define
    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '   ｺﾏﾝﾄﾞread/write
    Public Const PACKET_READ As Byte = 0
    ''' <summary>
    ''' Read/write flag of a packet.
    ''' </summary>
    Public Const PACKET_WRITE As Byte = 1

    '	ZALMENEX-R02D command
    Public Const CMD_DETECT_DEVICE As Byte = &HA                ' PC request device detect. 
    ''' <summary>
    ''' Top-level commands sent from the PC to the device.
    ''' </summary>
    Public Const CMD_CONNECTION_REQUEST As Byte = &HB           ' PC request connection(機種確認).
    Public Const CMD_MAIN_CPU_VERSION As Byte = &H73            ' main cpu version  request 
    Public Const CMD_REMOTE_CPU_VERSION As Byte = &H75          ' remote cpu version request 

    '   定数
    Public Const DATA_DUMMY As Byte = &HFF                      ' ダミーデータ
    ''' <summary>
    ''' Filler values: DATA_DUMMY for unused data bytes and CHECK_SUM_DUMMY for the checksum area,
    ''' which is CHECK_SUM_SIZE bytes long.
    ''' </summary>
    Public Const CHECK_SUM_DUMMY As Byte = &HAA                 ' CHECK SUM領域ダミーデータ
    Public Const CHECK_SUM_SIZE As Byte = &H2                   ' CHECK SUM size
#End Region


End Module
