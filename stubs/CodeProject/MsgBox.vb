' Stand-in for the CodeProject.Dialog message box, outside code that can't be had here. It is
' compiled into the program and hands every call on to Windows Forms' MessageBox.
Namespace Global.CodeProject.Dialog
    Public Class MsgBox
        Public Shared Function Show(ByVal owner As IWin32Window, ByVal text As String, ByVal caption As String, _
                                    Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, _
                                    Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.None) As DialogResult
            Return MessageBox.Show(owner, text, caption, buttons, icon)
        End Function
    End Class
End Namespace
