Imports System.Reflection
Imports System.Windows.Forms
Imports IxneRen

''' <summary>
''' Shows the program's own default FrmMain, and reads the modal box that SubMsg opens.
''' </summary>
Module TestUi
    Function ShowForm() As FrmMain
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
End Module
