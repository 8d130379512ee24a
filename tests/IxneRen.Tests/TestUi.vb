Imports System.Reflection
Imports System.Windows.Forms
Imports DeviceStub
Imports IxneRen

''' <summary>
''' Shows the program's own default FrmMain, reads the modal box that SubMsg opens, and starts the
''' stand-in device.
''' </summary>
Module TestUi
    ''' <summary>
    ''' Disposes the default FrmMain that an earlier test left, then shows a new one.
    ''' </summary>
    Function ShowForm() As FrmMain
        IxneRen.My.MyProject.Forms.FrmMain = Nothing
        Dim frm As FrmMain = IxneRen.My.MyProject.Forms.FrmMain
        frm.Show()
        Return frm
    End Function

    ''' <summary>
    ''' Runs click, which opens a modal box; a timer started first reads the box's title and text,
    ''' returned as "title|text", and closes it.
    ''' </summary>
    Function ReadMsgBox(ByVal click As Action) As String
        Dim text As String = Nothing
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each box As Form In Application.OpenForms
                                       If TypeOf box Is FrmMain Then Continue For
                                       timer.Stop()
                                       text = box.Text & "|" & CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                                       box.Close()
                                       Exit For
                                   Next
                               End Sub
        timer.Start()
        click()
        Return text
    End Function

    ''' <summary>
    ''' Starts the stand-in device on 127.0.0.1:50001 and types its address into frm's IP box.
    ''' </summary>
    Function StartDevice(ByVal frm As FrmMain, Optional ByVal plan As Byte = CH_PLAN_CE33, Optional ByVal kind As String = "RX",
                         Optional ByVal boot As Boolean = False) As Device
        Dim device As New Device(plan, kind, boot)
        device.Start()
        frm.MaskedTxtIp.Text = "127.000.000.001"
        Return device
    End Function
End Module
