Imports System.Reflection

''' <summary>
''' Drives frmNSP as a user would: shows it, clicks its menu items, and answers the message box
''' that a click opens.
''' </summary>
Friend Module FormDriver
    Friend Function ShowForm() As DeviceApplication1.frmNSP
        Dim form As New DeviceApplication1.frmNSP
        form.Show()
        Return form
    End Function

    ''' <summary>
    ''' What the registered program does on its own start before any panel is chosen: the menu
    ''' is enabled. The test then picks a panel from the menu.
    ''' </summary>
    Friend Sub ActAsRegistered(ByVal form As DeviceApplication1.frmNSP)
        GetType(DeviceApplication1.frmNSP).GetMethod("mnuVisOn", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form, Nothing)
    End Sub

    ''' <summary>
    ''' Clicks the item and returns the caption and text of the message box it opened, which is
    ''' then closed; "" when none opened.
    ''' </summary>
    Friend Function Click(ByVal item As MenuItem) As String
        Dim said As String = ""
        Dim closer As New Timer With {.Interval = 50}
        AddHandler closer.Tick,
            Sub()
                For Each box As Form In Application.OpenForms
                    If Not TypeOf box Is DeviceApplication1.frmNSP Then
                        said = box.Text
                        For Each field As FieldInfo In box.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
                            If field.FieldType Is GetType(String) Then said &= " " & CStr(field.GetValue(box))
                        Next
                        box.DialogResult = DialogResult.OK
                        Exit For
                    End If
                Next
            End Sub
        closer.Start()
        item.PerformClick()
        closer.Stop()
        Return said
    End Function
End Module
