' Base form that keeps its controls refreshed from the PLC while the PLC is running and the form
' is visible. On load it applies the language and subscribes to PLC.DoWork.TimeComplete, and it
' unsubscribes when the form closes. Each event is posted to the UI thread, where TimerTic adds
' PLC.Interval to a counter. Once the counter reaches 100, the form's controls are walked by
' PLC.IterateThroughControls while PLC.MainSl is held.
Imports K2_Vision_SystemDevice.PLC
Imports Kintai.Logging
Imports Microsoft.Extensions.Logging

Public Class PLCForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Created on first access and reused afterwards.
    ''' </summary>
    Protected ReadOnly Property Logger As Microsoft.Extensions.Logging.ILogger
        Get
            If _logger Is Nothing Then
                _logger = Kintai.Logging.LoggerFactory.Instance.CreateLogger(Of PLCForm)()
            End If
            Return _logger
        End Get
    End Property

    Public Shared CurrentScreen As Screen
    Dim _logger As Microsoft.Extensions.Logging.ILogger
    ''' <summary>
    ''' Starting at 100 means the first tick already meets the threshold, as long as PLC.Interval is
    ''' not negative.
    ''' </summary>
    Dim RuningNum As Integer = 100
    Dim ShowingError As Boolean = False

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        'この呼び出しは Windows フォーム デザイナで必要です。
        'InitializeComponent() の呼び出しの後で初期化を追加してください。

    End Sub

    Private Sub TimeComplete(RunTime As Integer, ByVal Realtime As Integer)
        ' BeginInvoke queues TimerTic on the form's thread and does not wait for it; RunTime and
        ' Realtime are not used.
        If Not Me Is Nothing Then BeginInvoke(Sub() TimerTic())
    End Sub
    Private Sub PLCForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not DesignMode Then
            Language.SetLanguage(Me)

            If Not CurrentScreen Is Nothing Then
                If Not CurrentScreen.Primary Then
                    If StartPosition = FormStartPosition.CenterParent Or StartPosition = FormStartPosition.CenterScreen Then
                        Select Case StartPosition
                            Case FormStartPosition.CenterScreen
                                ' Centres the form on a non-primary screen, for example X 1920,
                                ' width 1280 and form width 400 give Left = 1920 + 640 - 200 =
                                ' 2360.
                                Left = CurrentScreen.WorkingArea.X + CurrentScreen.WorkingArea.Width / 2 - Me.Width / 2
                                Top = CurrentScreen.WorkingArea.Y + CurrentScreen.WorkingArea.Height / 2 - Me.Height / 2
                            Case FormStartPosition.CenterParent
                                Left = Me.MdiParent.Left + Me.MdiParent.Width / 2 - Me.Width / 2
                                Top = Me.MdiParent.Top + Me.MdiParent.Height / 2 - Me.Height / 2
                        End Select
                    End If
                End If

            End If
            ' The handler is removed in FormClosed so that ticks stop reaching this form once it
            ' is closed.
            AddHandler PLC.DoWork.TimeComplete, AddressOf TimeComplete
        End If
    End Sub
    Private Sub PLCForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        RemoveHandler PLC.DoWork.TimeComplete, AddressOf TimeComplete
    End Sub


    Private Sub TimerTic()
        RuningNum += PLC.Interval
        ' With an Interval of 50, the controls are refreshed on every second tick.
        If RuningNum >= 100 Then
            If PLC.Runing Then
                If Visible = True Then
                    ' The counter is reset only when a refresh happens, so a stopped or hidden
                    ' form refreshes on the first tick after it becomes eligible.
                    RuningNum = 0
                    Dim iterError As Exception = Nothing
                    SyncLock PLC.MainSl
                        Try
                            PLC.IterateThroughControls(Me)
                        Catch ex As Exception
                            Debug.WriteLine(ex.ToString)
                            Logger.LogError(ex, "IterateThroughControls")
                            ' The error is kept so the dialog can be shown after the lock is
                            ' released.
                            iterError = ex
                        End Try
                    End SyncLock
                    ' Only System level users or above see the exception dialog, shown after the
                    ' lock is released and only one at a time.
                    If iterError IsNot Nothing AndAlso PLC.User >= UserMode.System AndAlso Not ShowingError Then
                        ' MsgBox pumps messages, so queued ticks can run while it is open; this
                        ' flag stops a second dialog from appearing.
                        ShowingError = True
                        Try
                            MsgBox(iterError.ToString)
                        Finally
                            ShowingError = False
                        End Try
                    End If
                End If
            End If
        End If
    End Sub
End Class
