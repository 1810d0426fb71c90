' Runs a caller-supplied function on a background thread while a modal window shows a progress
' bar, and closes the window once that function returns. Loading the form starts the worker
' thread. The worker reports progress through RaiseUpdateProgress and can poll WasCancelled, and
' its return value is kept for Result. Cross-thread reads and writes of the dialog result and bar
' value go through properties that marshal onto the UI thread with Invoke. Close requests carrying
' no result or a Cancel result are refused, the worker's OK result lets the window close, and
' ShowDialog then returns the OK or Cancel value recorded on the stop button's Tag.
#Region "Imports"

Imports System.ComponentModel
Imports System.Threading

#End Region

Namespace Nordatix.MiniFramework.Windows.ProgressBar
''' <summary>
''' A simple dialog that displays a progress bar. The dialog can be configured a few different ways,
''' depending on which constructor is used.
''' </summary>
Public NotInheritable Class ProgressDialog
    Inherits Form

#Region "Delegates"
    ''' <summary>
    ''' The delegate that is used to start the dialog.
    ''' </summary>
    Public Delegate Function ProgressDialogStart(ByVal Params As Object()) As Object

#End Region

#Region "Member Variables"

    ' The method that the dialog calls to start.
    Private PDStart As ProgressDialogStart
    ' The parameters that get passed to PDStart
    Private PDParams As Object()
    ' The return value from PDStart.
    Private retVal As Object

#End Region

#Region "Events"

    Private Event UpdateProgress As ProgressUpdateHandler

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Passes a Nothing icon, which makes the main constructor hide the title-bar icon.
    ''' </summary>
    Public Sub New(ByVal Text As String, ByVal Style As ProgressBarStyle, ByVal Cancelable As Boolean, ByVal StartMethod As ProgressDialogStart, ByVal ParamArray Params As Object())
        Me.New(Text, CType(Nothing, System.Drawing.Icon), Style, Cancelable, StartMethod, Params)
    End Sub

    Public Sub New(ByVal Text As String, ByVal Icon As System.Drawing.Icon, ByVal Style As ProgressBarStyle, ByVal Cancelable As Boolean, ByVal StartMethod As ProgressDialogStart, ByVal ParamArray Params As Object())
        InitializeComponent()
        Me.Text = Text
        If Icon Is Nothing Then
            Me.ShowIcon = False
        Else
            Me.Icon = Icon
        End If
        pbar.Style = Style
        ' FormClosing checks this visibility to choose between recording a cancel and showing a
        ' message box.
        btnStop.Visible = Cancelable
        PDStart = StartMethod
        PDParams = Params
        ' This is the only subscriber of UpdateProgress, so RaiseUpdateProgress always has a
        ' handler to invoke.
        AddHandler UpdateProgress, AddressOf ProgressDialog_UpdateProgress
    End Sub

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Shows the dialog
    ''' </summary>
    Public Shadows Function ShowDialog() As DialogResult

        MyBase.ShowDialog()
        ' Reads the Tag rather than the form's DialogResult, which is OK whenever the worker
        ' closes the window; a recorded cancel leaves Cancel here.
        Return DirectCast(btnStop.Tag, System.Windows.Forms.DialogResult)

    End Function

    ''' <summary>
    ''' Reports the progress of the operation.
    ''' </summary>
    Public Sub RaiseUpdateProgress(ByVal Percent As Integer)
        ' Usually called from the start method on the worker thread; the handler routes the value
        ' through ProgressValue, which marshals to the UI thread.
        UpdateProgressEvent.Invoke(Me, New ProgressUpdateEventArgs(Percent))
    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' Gets the result of the operation from PDStart
    ''' </summary>
    Public ReadOnly Property Result() As Object
        Get
            ' Assigned on the worker just before the result becomes OK, so it holds the start
            ' method's return value once ShowDialog has returned.
            Return retVal
        End Get
    End Property

    ''' <summary>
    ''' Gets a value indicating whether the operation was cancelled.
    ''' </summary>
    Public ReadOnly Property WasCancelled() As Boolean
        Get
            If Not Me.InvokeRequired Then
                Return (DirectCast(btnStop.Tag, System.Windows.Forms.DialogResult) = System.Windows.Forms.DialogResult.Cancel)
            Else
                ' Off the UI thread, this property is re-read on the UI thread through Invoke, so
                ' the start method can poll it from the worker.
                Return DirectCast(Me.Invoke(New CancelledGetter(Function() Me.WasCancelled)), Boolean)
            End If
        End Get
    End Property

    Private Property CurrentDialogResult() As System.Windows.Forms.DialogResult
        Get
            If Not Me.InvokeRequired Then
                Return Me.DialogResult
            Else
                Return DirectCast(Me.Invoke(New DialogResultGetter(Function() Me.CurrentDialogResult)), System.Windows.Forms.DialogResult)
            End If
        End Get
        Set(ByVal value As System.Windows.Forms.DialogResult)
            If Not Me.InvokeRequired Then
                Me.DialogResult = value
            Else
                ' The lambda ignores its argument and re-enters this setter on the UI thread;
                ' assigning a non-None DialogResult to a modal form starts its close, which
                ' FormClosing then screens.
                Me.Invoke(New DialogResultSetter(Sub(r As System.Windows.Forms.DialogResult) CurrentDialogResult = value), value)
            End If
        End Set
    End Property

    Private Property ProgressValue() As Integer
        Get
            If Not Me.InvokeRequired Then
                Return pbar.Value
            Else
                Return DirectCast(Me.Invoke(New ProgressValueGetter(Function() pbar.Value)), Integer)
            End If
        End Get
        Set(ByVal value As Integer)
            If Not Me.InvokeRequired Then
                ' Wraps the value into the bar's range: with Maximum 100, 150 becomes 150 Mod 101
                ' = 49 and -20 becomes 20.
                pbar.Value = Math.Abs(value) Mod (pbar.Maximum + 1)
            Else
                Me.Invoke(New ProgressValueSetter(Sub(v As Integer) pbar.Value = value), value)
            End If
        End Set
    End Property

#End Region

#Region "Event Handlers"

    Private Sub ProgressDialog_Load(ByVal sender As Object, ByVal e As EventArgs)
        ' Tag starts as OK, so a run that is never cancelled reports OK from ShowDialog.
        btnStop.Tag = System.Windows.Forms.DialogResult.OK
        btnStop.Enabled = True
        btnStop.Text = ""
        pbar.Value = pbar.Minimum
        ' Starting from Load means the window handle already exists when the worker begins calling
        ' Invoke.
        Dim worker As New Thread(AddressOf RunStartMethod)
        worker.Start()
    End Sub

    Private Sub ProgressDialog_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        Select Case CurrentDialogResult
            ' The run is not finished yet, so the close is refused.
            Case System.Windows.Forms.DialogResult.None
                e.Cancel = True
            Case System.Windows.Forms.DialogResult.OK
            ' A cancelable dialog records the request in Tag, where WasCancelled and ShowDialog
            ' read it, and disables the button; otherwise a message box appears. Either way the
            ' close is refused, leaving the window open until the worker sets OK.
            Case System.Windows.Forms.DialogResult.Cancel
                If btnStop.Visible Then
                    btnStop.Enabled = False
                    btnStop.Text = ""
                    btnStop.Tag = CurrentDialogResult
                Else
                    MessageBox.Show("", "", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                End If
                e.Cancel = True
        End Select
    End Sub

    Private Sub ProgressDialog_UpdateProgress(ByVal sender As Object, ByVal e As ProgressUpdateEventArgs)
        ProgressValue = e.GetPercent()
    End Sub

#End Region

#Region "Private Methods"

    Private Sub RunStartMethod()
        ' The start method returns when it chooses, so ending early on cancel depends on it
        ' polling WasCancelled.
        retVal = PDStart.Invoke(PDParams)
        ' This OK result, marshalled through the property, closes the window and ends ShowDialog.
        CurrentDialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

#End Region

#Region "Member Delegates"

    ''' <summary>
    ''' These are typed delegates that the marshalling properties pass to Control.Invoke.
    ''' </summary>
    Private Delegate Function CancelledGetter() As Boolean
    Private Delegate Function DialogResultGetter() As System.Windows.Forms.DialogResult
    Private Delegate Sub DialogResultSetter(ByVal value As System.Windows.Forms.DialogResult)
    Private Delegate Function ProgressValueGetter() As Integer
    Private Delegate Sub ProgressValueSetter(ByVal value As Integer)
    Private Delegate Sub ProgressUpdateHandler(ByVal sender As Object, ByVal e As ProgressUpdateEventArgs)

#End Region

#Region "Nested Types"

    Private NotInheritable Class ProgressUpdateEventArgs
        Inherits EventArgs

        Private percentValue As Integer

        Public Sub New(ByVal Percent As Integer)
            percentValue = Percent
        End Sub

        Public Function GetPercent() As Integer
            Return percentValue
        End Function

        Public Overrides Function ToString() As String
            Return percentValue.ToString()
        End Function
    End Class

#End Region

End Class
End Namespace
