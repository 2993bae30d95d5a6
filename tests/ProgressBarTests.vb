''' <summary>
''' The delayed progress window, slot 1, as Extract uses it.
''' </summary>
Public Class ProgressBarTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        ProgressBar.CloseProgressBars()
    End Sub

    ' Runs the message loop for a while, so that the delay timer can tick
    Private Shared Sub Pump(ByVal nMs As Integer)
        Dim sw As Stopwatch = Stopwatch.StartNew()
        While sw.ElapsedMilliseconds < nMs
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    Private Shared Function Shown() As ProgressBar
        Return Application.OpenForms.OfType(Of ProgressBar).FirstOrDefault()
    End Function

    <Fact>
    Public Sub OpensAfterItsDelayWithTheValuesPassedBefore()
        ProgressBar.NewProgressBar_1(10, "Loading", "Test", ProgressBarStyle.Continuous, True)
        ProgressBar.UpdateProgressBar_1(20, 5, "Comparing")
        Pump(200)
        Assert.Null(Shown())
        Pump(600)
        Assert.Equal({"Comparing", "20", "5"}, {Shown().lblInform.Text, Shown().pbPB.Maximum.ToString(), Shown().pbPB.Value.ToString()})
        ProgressBar.CloseProgressBar_1()
        Assert.Null(Shown())
        Assert.False(bAbort)
    End Sub

    <Fact>
    Public Sub ACloseBeforeTheDelayOpensNothing()
        ProgressBar.NewProgressBar_1(10, "Loading", "Test")
        ProgressBar.CloseProgressBar_1()
        Pump(800)
        Assert.Null(Shown())
    End Sub

    <Fact>
    Public Sub AbortOrTheCloseButtonClosesSlot1AndSetsTheFlag()
        ProgressBar.NewProgressBar_1(10, "Loading", "Test")
        Pump(800)
        Shown().btnAbort.PerformClick()
        Assert.Null(Shown())
        Assert.False(ProgressBar.IsProgressBarOpen_1())
        Assert.True(bAbort)

        ' The title-bar close button frees the slot too, so the next call opens a window again
        ProgressBar.NewProgressBar_1(10, "Loading", "Test")
        Pump(800)
        Shown().Close()
        Assert.False(ProgressBar.IsProgressBarOpen_1())
        Assert.True(bAbort)
        ProgressBar.NewProgressBar_1(10, "Again", "Test")
        Pump(800)
        Assert.Equal("Again", Shown().lblInform.Text)
    End Sub

End Class
