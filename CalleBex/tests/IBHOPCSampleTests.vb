Imports System.Threading
Imports System.Windows.Forms
Imports CalleBex
Imports OpcRcw.Da
Imports Xunit

' Each test drives the form as the program creates it; Start finds the server through CreateObject.
Public Class IBHOPCSampleTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test gets its own form and its own
    ''' server connection, and values written in one test do not carry over through the form.
    ''' </summary>
    Private ReadOnly form As New IBHOPCSample()
    ' Set when a box that a callback fills is changed off the form's own thread.
    Private offUiThread As Boolean

    ''' <summary>
    ''' Start runs before the handlers are attached, so only the box changes made during the test
    ''' itself are checked for the thread they happen on.
    ''' </summary>
    Public Sub New()
        form.Show()
        form.StartALVOVIKOpc.PerformClick()
        For Each box As TextBox In {form.TextBox_ReadVal, form.TextBox_WriteResult, form.TextBox_DataValue0}
            ' With OrElse the flag stays true once any change has come from another thread, even
            ' if later changes come from the form's thread.
            AddHandler box.TextChanged, Sub() offUiThread = offUiThread OrElse form.InvokeRequired
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Exit is enabled only while a connection is open, so a test that has already exited and
        ' not restarted skips the second Exit.
        If form.ExitALVOVIKOpc.Enabled Then form.ExitALVOVIKOpc.PerformClick()
        form.Dispose()
    End Sub

    ' Lets the callbacks, which come from another thread, arrive while the form's messages are handled.
    Private Shared Function WaitFor(done As Func(Of Boolean)) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(5)
        ' Application.DoEvents processes the posted BeginInvoke calls on this thread, which is the
        ' form's thread. Without it the callbacks would never reach the boxes while the test
        ' waits.
        While Not done() AndAlso DateTime.Now < until
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        ' The condition is checked once more after the loop, so a result that arrives at the
        ' deadline still counts as success.
        Return done()
    End Function

    ' The edit of the value empties Write Result, so the wait ends with this write's result.
    Private Sub Write(value As String)
        form.TextBox_WriteValue.Text = value
        form.WriteOpc.PerformClick()
        Assert.True(WaitFor(Function() form.TextBox_WriteResult.Text <> ""))
    End Sub

    <Fact>
    Public Sub StartMakesReadWriteExitAndActiveUsable()
        Assert.False(form.StartALVOVIKOpc.Enabled)
        Assert.True(form.ReadFromOpc.Enabled AndAlso form.WriteOpc.Enabled AndAlso form.ExitALVOVIKOpc.Enabled AndAlso form.CheckBox_Active.Enabled)
    End Sub

    <Fact>
    Public Sub ReadShowsTheWrittenValueWithQualityAndTimeStamp()
        Write("1234")
        form.ReadFromOpc.PerformClick()
        ' OnReadComplete sets the time stamp last, so once it is filled the value and quality
        ' boxes are already set.
        Assert.True(WaitFor(Function() form.TextBox_TimeStamp.Text <> ""))
        Assert.Equal("1234", form.TextBox_ReadVal.Text)
        Assert.Equal("GOOD", form.TextBox_ReadQuality.Text)
        ' The time stamp box shows UTC, so it is compared with UtcNow. The one-minute lower bound
        ' allows for the seconds the text format drops.
        Assert.InRange(DateTime.Parse(form.TextBox_TimeStamp.Text), DateTime.UtcNow.AddMinutes(-1), DateTime.UtcNow)
        Assert.False(offUiThread)
    End Sub

    <Fact>
    Public Sub WriteShowsTheServersTextUntilTheValueIsEdited()
        Write("4321")
        Assert.Equal("The operation succeeded.", form.TextBox_WriteResult.Text)
        Assert.False(offUiThread)
        form.TextBox_WriteValue.Text = "43210"
        ' TextChanged clears the result at once, without a server round trip.
        Assert.Equal("", form.TextBox_WriteResult.Text)
        Assert.True(form.WriteOpc.Enabled)
    End Sub

    <Fact>
    Public Sub WriteOfNoNumberShowsTheTextOfItsError()
        Write("abc")
        Assert.Equal("The value is no number of the item's type.", form.TextBox_WriteResult.Text)
    End Sub

    <Fact>
    Public Sub ActiveSendsBothWordsAndTheirChangesUntilUnchecked()
        Write("100")
        form.CheckBox_Active.Checked = True
        Assert.True(WaitFor(Function() form.TextBox_TimeStamp1.Text <> ""))
        Assert.Equal("100", form.TextBox_DataValue0.Text)
        Assert.Equal("0", form.TextBox_DataValue1.Text)
        Assert.Equal("GOOD", form.TextBox_DataQuality1.Text)
        Write("101")
        Assert.True(WaitFor(Function() form.TextBox_DataValue0.Text = "101"))
        Assert.False(offUiThread)
        form.CheckBox_Active.Checked = False
        ' Unchecking clears these boxes inside CheckedChanged, so no wait is needed.
        Assert.Equal("", form.TextBox_DataValue0.Text & form.TextBox_DataQuality1.Text & form.TextBox_TimeStamp1.Text)
        Write("102")
        ' This waits the full five seconds and passes only if no change arrives while the group is
        ' inactive.
        Assert.False(WaitFor(Function() form.TextBox_DataValue0.Text <> ""))
    End Sub

    <Fact>
    Public Sub ExitEmptiesTheBoxesAndStartWorksAgain()
        Write("7")
        form.ReadFromOpc.PerformClick()
        Assert.True(WaitFor(Function() form.TextBox_TimeStamp.Text <> ""))
        form.ExitALVOVIKOpc.PerformClick()
        Assert.Equal("", form.TextBox_ReadVal.Text & form.TextBox_ReadQuality.Text & form.TextBox_TimeStamp.Text & form.TextBox_WriteResult.Text)
        Assert.True(form.StartALVOVIKOpc.Enabled)
        Assert.False(form.ReadFromOpc.Enabled OrElse form.WriteOpc.Enabled OrElse form.ExitALVOVIKOpc.Enabled OrElse form.CheckBox_Active.Enabled)
        form.StartALVOVIKOpc.PerformClick()
        Assert.True(form.ExitALVOVIKOpc.Enabled)
        Assert.False(form.TextBox_WriteValue.ReadOnly)
    End Sub

    <Fact>
    Public Sub TimeStampTakesTheLowHalfAsUnsigned()
        Dim ft As New FILETIME With {.dwHighDateTime = 30000000, .dwLowDateTime = -1}
        ' The expected value is 30000000 × 4294967296 + 4294967295 = 128849023174967295 ticks.
        ' Read as signed, the low half would give 128849018879999999 instead.
        Assert.Equal(DateTime.FromFileTimeUtc(30000000L * &H100000000L + &HFFFFFFFFL), form.OPCTimeToDateTime(ft))
    End Sub
End Class
