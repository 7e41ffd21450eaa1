''' <summary>
''' Shows a status message while a callback runs on a worker thread, then closes itself when the
''' callback returns.
''' </summary>
Public Class DialogDataLoading

    Delegate Function ActionCallBack(ByVal caller As DialogDataLoading, ByVal userData As Object) As Object
    Private mCb As ActionCallBack
    Private mUserData As Object
    Private mCallBackResult As Object


    Private Delegate Sub SetTextMessageDelegate(ByVal msg As String)
    ''' <summary>
    ''' The callback may call this from the worker thread; the text is set on the form's thread.
    ''' </summary>
    Public Sub SetTextMessage(ByVal msg As String)
        If Me.InvokeRequired Then
            Dim d As New SetTextMessageDelegate(AddressOf SetTextMessage)
            Me.Invoke(d, New Object() {msg})
            Exit Sub
        End If
        Me.Label1.Text = msg
    End Sub

    Private Delegate Sub TSCloseDelegate()
    Public Sub TSClose()
        If Me.InvokeRequired Then
            Me.Invoke(New TSCloseDelegate(AddressOf TSClose))
        Else
            Me.Close()
        End If

    End Sub

    Public Sub New(ByVal cb As ActionCallBack, ByVal userData As Object)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mCb = cb
        mUserData = userData

    End Sub

    Public ReadOnly Property CallBackResult() As Object
        Get
            Return mCallBackResult
        End Get
    End Property

    Private Class ThreadParms
        Public dlg As DialogDataLoading
        Public ud As Object
    End Class
    Private Sub DialogDataLoading_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Paints the message before the worker thread starts.
        Me.Refresh()
        Dim thread As New System.Threading.Thread(AddressOf WorkerThread)
        Dim tp As New ThreadParms
        tp.dlg = Me
        tp.ud = mUserData
        thread.Start(tp)
    End Sub

    Private Sub WorkerThread(ByVal tp As ThreadParms)
        ' The result is stored before TSClose, so CallBackResult is set once the dialog has
        ' closed. A callback that throws leaves its exception as the result.
        Try
            mCallBackResult = tp.dlg.mCb(tp.dlg, tp.ud)
        Catch ex As Exception
            mCallBackResult = ex
        Finally
            tp.dlg.TSClose()
        End Try
    End Sub

End Class
