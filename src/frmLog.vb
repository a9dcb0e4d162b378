''' <summary>
''' The debug log window: lists each line that Log.logMsgEvt brings, and shows the port in use and
''' the port list.
''' </summary>
Public Class frmLog

    ''' <summary>
    ''' Lines are listed while the window exists.
    ''' </summary>
    Private Sub frmLog_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleCreated
        AddHandler Log.logMsgEvt, AddressOf addLine
    End Sub

    Private Sub frmLog_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed
        RemoveHandler Log.logMsgEvt, AddressOf addLine
    End Sub

    ''' <summary>
    ''' logMsg is also called from timer threads, so the line is handed to this form's thread.
    ''' </summary>
    Private Sub addLine(ByVal msg As String, ByVal msgType As Integer)
        If InvokeRequired Then
            BeginInvoke(New Action(Of String, Integer)(AddressOf addLine), msg, msgType)
        Else
            lstLog.Items.Add(msg)
            lstLog.TopIndex = lstLog.Items.Count - 1
        End If
    End Sub

    Public WriteOnly Property portInUse() As String
        Set(ByVal value As String)
            lblPort.Text = "Port in use: " & value
        End Set
    End Property

    Public Sub updatePortList(ByVal ports As ArrayList)
        lblPortList.Text = "Ports: " & String.Join(", ", ports.ToArray())
    End Sub

End Class
