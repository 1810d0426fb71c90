Imports System.Windows.Forms
Imports Nordatix.MiniFramework.Windows.ProgressBar

Public Class ProgressDialogTests

    ' Mono runs Load, which starts the worker, before the form knows its own thread: the work
    ' waits until the dialog is shown.
    Private ReadOnly shown As New Threading.ManualResetEvent(False)

    ''' <summary>
    ''' Shown sets the event that the worker waits on, for up to 10 seconds. xUnit makes a new class
    ''' instance for each test, so each test starts with the event unset.
    ''' </summary>
    Private Sub WhenShown(ByVal dialog As ProgressDialog)
        AddHandler dialog.Shown, Sub() shown.Set()
    End Sub

    <Fact>
    Public Sub RunsTheWorkAndReportsProgress()
        ' The variable is declared first so that the worker lambda can use the dialog it belongs
        ' to.
        Dim dialog As ProgressDialog = Nothing
        dialog = New ProgressDialog("work", ProgressBarStyle.Continuous, False,
                                    Function(params)
                                        shown.WaitOne(10000)
                                        dialog.RaiseUpdateProgress(40)
                                        ' params(0) is the 41 passed after the lambda, so Result
                                        ' is 42.
                                        Return CInt(params(0)) + 1
                                    End Function, 41)
        WhenShown(dialog)
        Using dialog
            Assert.Equal(DialogResult.OK, dialog.ShowDialog())
            Assert.Equal(42, dialog.Result)
            ' The progress bar keeps the 40 reported by the worker after the dialog closes.
            Assert.Equal(40, dialog.Controls.OfType(Of ProgressBar)().Single().Value)
            Assert.False(dialog.WasCancelled)
        End Using
    End Sub

    <Fact>
    Public Sub StopButtonCancelsTheWork()
        Dim dialog As ProgressDialog = Nothing
        Dim seenByWorker As Boolean = False
        dialog = New ProgressDialog("work", ProgressBarStyle.Marquee, True,
                                    Function(params)
                                        shown.WaitOne(10000)
                                        ' The click is marshalled to the UI thread with Invoke,
                                        ' because the worker runs on another thread.
                                        dialog.Invoke(New Action(Sub() dialog.Controls.OfType(Of Button)().Single().PerformClick()))
                                        Dim deadline As Date = Date.Now.AddSeconds(10)
                                        ' The loop spins until the worker sees WasCancelled, for
                                        ' at most 10 seconds, so seenByWorker tells whether the
                                        ' cancel reached the worker.
                                        While Not seenByWorker AndAlso Date.Now < deadline
                                            seenByWorker = dialog.WasCancelled
                                        End While
                                        Return Nothing
                                    End Function)
        WhenShown(dialog)
        Using dialog
            Assert.Equal(DialogResult.Cancel, dialog.ShowDialog())
            Assert.True(seenByWorker)
        End Using
    End Sub

End Class
