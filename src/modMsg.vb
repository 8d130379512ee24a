''' <summary>
''' Shows one of several fixed texts in a message box, picked by the message code passed in, with
''' the main form's caption as the box title. Each Case builds the text and picks the icon or button
''' style. The package, main CPU and remote CPU version values feed the version box. GetDestination
''' supplies the destination name for the detailed version box. Any runtime error jumps to the
''' handler and the function returns False; otherwise it returns True once the box is closed.
''' </summary>
Module modMsg

    ''' <summary>
    ''' system起動時のmsg表示
    ''' </summary>
    ''' <param name="intMsg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SubMsg(ByVal intMsg As Integer) As Boolean
        Dim msgPrm As MsgBoxStyle
        Dim startMsg As String = ""
        Dim usingDestination As String = ""
        Dim frmTitle As String

        On Error GoTo NG_SUB_MSG

        ' The caption that InitForm builds from the target name and STR_UPDATER becomes every
        ' box's title, so InitForm should run before any message is shown.
        frmTitle = FrmMain.Text

        Select Case intMsg
            Case MSG_GUI_VERSION
                startMsg = "ZALMENEX-R02D_Version 1.07 Updater"
                msgPrm = vbOKOnly
            Case MSG_APL_VERSION
                ' Starts with a line break, so this box opens with an empty line before the
                ' package version.
                startMsg = startMsg & vbCrLf
                startMsg = startMsg & "Package Version:  " & PackageVersion
                startMsg = startMsg & vbCrLf & vbCrLf
                startMsg = startMsg & "MainCpu:  " & MainCpuVersion
                startMsg = startMsg & vbCrLf & vbCrLf
                startMsg = startMsg & "RemoteCpu:  " & RemoteCpuVersion
                msgPrm = vbOKOnly
            Case MSG_COMPLETE
                startMsg = "Firmware of ZALMENEX-R02D was updated in 1.07. "
                startMsg = startMsg & vbCrLf & "Please confirm a version of ZALMENEX-R02D from VERSION of the UTILITY menu."
                msgPrm = vbInformation
            Case MSG_ERR_IPADDRESS
                startMsg = "Please confirm ZALMENEX-R02D which you input."
                msgPrm = vbCritical
            Case MSG_ERR_TARGET
                startMsg = "Please identify connection between ZALMENEX-R02D and PC."
                startMsg = startMsg & vbCrLf & "Or please confirm whether IP address of ZALMENEX-R02D accords with IP address which you input."
                startMsg = startMsg & vbCrLf & "Or after rebooting ZALMENEX-R02D, please update it again."
                msgPrm = vbCritical
            Case MSG_ERR_UPDATE
                startMsg = "An error occurred during update. After rebooting ZALMENEX-R02D, please update it again."
                msgPrm = vbCritical
            Case MSG_ERR_BOOT
                startMsg = "ZALMENEX-R02D may work in Boot Mode. "
                startMsg = startMsg & vbCrLf & "Please try it again after update was completed."
                msgPrm = vbCritical
            Case MSG_GUI_DETAIL_VERSION
                startMsg = "ZALMENEX-R02D Version 1.07 Updater" & vbCrLf & vbCrLf
                startMsg = startMsg & "GUI Version: 1.00" & vbCrLf & vbCrLf
                startMsg = startMsg & "Date: 150702A" & vbCrLf & vbCrLf
                startMsg = startMsg & "Destination: "
                ' Reflects WriteDestinationType, so it reads "Nothing" until a channel plan has
                ' been detected.
                usingDestination = GetDestination()
                startMsg = startMsg & usingDestination
                msgPrm = vbOKOnly
        End Select

        ' MsgBox blocks until the user closes the box, and the button pressed is not used.
        MsgBox(startMsg, msgPrm, frmTitle)

        Return True

        ' error handling
NG_SUB_MSG:
        ' Reached only when a statement above raises, since the normal path returns True first.
        Return False
    End Function
End Module
