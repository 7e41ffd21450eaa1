Namespace Global.CLAppUpdate
    ''' <summary>
    ''' The update server's answer, read from the XML that XmlSerializer writes for this class.
    ''' </summary>
    Public Class update
        Public update_available As Boolean
        Public installer As String
        Public description As String
        Public update_version As String
    End Class

    ''' <summary>
    ''' Asks the update server in the background and raises UpdateCompleted once with the answer.
    ''' </summary>
    Public Class UpdateChecker
        ''' <summary>
        ''' gotError is True when the server could not be reached, its answer could not be read, or
        ''' the check was cancelled; otherwise updateObj holds the answer.
        ''' </summary>
        Public Class UpdateResult
            Public gotError As Boolean
            Public updateObj As update
        End Class

        Public Event UpdateCompleted(ByVal r As UpdateResult)

        Private mClient As System.Net.WebClient
        Private mDone As Integer = 0

        ''' <summary>
        ''' Starts the download of url and returns at once.
        ''' </summary>
        Public Sub StartCheckUpdate(ByVal url As String)
            mClient = New System.Net.WebClient
            AddHandler mClient.DownloadDataCompleted, AddressOf DownloadDataCompleted
            Try
                mClient.DownloadDataAsync(New Uri(url))
            Catch ex As Exception
                Complete(New UpdateResult With {.gotError = True})
            End Try
        End Sub

        ''' <summary>
        ''' Ends a running check at once: UpdateCompleted is raised here with gotError.
        ''' </summary>
        Public Sub CancelCheckUpdate()
            Complete(New UpdateResult With {.gotError = True})
            If mClient IsNot Nothing Then mClient.CancelAsync()
        End Sub

        Private Sub DownloadDataCompleted(ByVal sender As Object, ByVal e As System.Net.DownloadDataCompletedEventArgs)
            Dim r As New UpdateResult
            If e.Cancelled OrElse e.Error IsNot Nothing Then
                r.gotError = True
            Else
                Try
                    Dim xs As New System.Xml.Serialization.XmlSerializer(GetType(update))
                    Using ms As New System.IO.MemoryStream(e.Result)
                        r.updateObj = CType(xs.Deserialize(ms), update)
                    End Using
                Catch ex As InvalidOperationException
                    r.gotError = True
                End Try
            End If
            Complete(r)
        End Sub

        ''' <summary>
        ''' Raises UpdateCompleted for the first result only.
        ''' </summary>
        Private Sub Complete(ByVal r As UpdateResult)
            If System.Threading.Interlocked.Exchange(mDone, 1) = 0 Then
                RaiseEvent UpdateCompleted(r)
            End If
        End Sub
    End Class
End Namespace
