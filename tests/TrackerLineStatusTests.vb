Imports Tracker_Line_Status

Public Class TrackerLineStatusTests
    Implements IDisposable

    ''' <summary>
    ''' Job records are tab-separated fields after "JOB &lt;n&gt;\&lt;name&gt;": the line, an
    ''' optional COLOR_ entry and named values.
    ''' </summary>
    Private Const WIDGET As String = "JOB 1001\WIDGET" & vbTab & "Line = L01" & vbTab & "COLOR_RED" & vbTab & "Qty = 5" & vbTab & "Operator = Ann" & vbTab
    Private Const GADGET As String = "JOB 1002\GADGET" & vbTab & "Line = L01" & vbTab & "COLOR_YELLOW" & vbTab & "Qty = 2" & vbTab & "Operator = Bob" & vbTab
    Private Const BRACKET As String = "JOB 1003\BRACKET" & vbTab & "Line = L02" & vbTab & "COLOR_GREEN" & vbTab & "Qty = 7" & vbTab & "Operator = Cy" & vbTab
    ''' <summary>
    ''' SPROCKET has no COLOR_ entry and no Qty, to test the fallbacks.
    ''' </summary>
    Private Const SPROCKET As String = "JOB 1004\SPROCKET" & vbTab & "Line = L01" & vbTab & "Operator = Eve" & vbTab

    ' A root folder with two units: UNIT1 has fields and Processor files, UNIT2 fields only.
    Private ReadOnly strRoot As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString()) & "/"
    Private Board As frmMain
    ' The lines, names and common names that WriteProcessorFile puts above the jobs.
    Private ReadOnly strHeader() As String = {"L01" & vbTab & "L02" & vbTab & "L03", "",
                                             "L01 Saw" & vbTab & "L02 Mixer" & vbTab & "L03 Press" & vbTab, "",
                                             "L01 = Saw Station" & vbTab & "L02 = Big Mixer" & vbTab & "L03 = Press Line" & vbTab, "", "*****"}

    Public Sub New()
        Directory.CreateDirectory(strRoot & "UNIT1/Shared Files")
        Directory.CreateDirectory(strRoot & "UNIT2")
        ' The test below expects this UNIT1 list and the UNIT2 list to load as "", "Qty ",
        ' "Operator " and "Station ". Operator appears only once, and neither "max=5" nor "Shift"
        ' under [Other] is listed.
        File.WriteAllText(strRoot & "UNIT1/Fields.txt", Join({"[Fields]", "Qty (pcs)", "Operator", "max=5", "[Other]", "Shift"}, vbCrLf))
        File.WriteAllText(strRoot & "UNIT2/Fields.txt", Join({"Operator", "Station"}, vbCrLf))
        ' An older file whose only job is on L03. Only the newest file counts, so L03 shows as
        ' idle.
        WriteProcessorFile("2026-12-14 16.30", "JOB 0999\SPACER" & vbTab & "Line = L03" & vbTab & "COLOR_BLUE" & vbTab)
        ' The tests below rewrite this same stamp, which overwrites this newest file.
        WriteProcessorFile("2026-12-15 08.00", WIDGET, GADGET, BRACKET)
        ' The module reads its units from strCurrentDirectory, so it is pointed at the temporary
        ' root.
        modCommon.strCurrentDirectory = strRoot
        modCommon.strError = ""
        OpenBoard()
    End Sub

    ' Load may already run the first update when a millisecond passes; the timers stop after it.
    Private Sub OpenBoard()
        Board = New frmMain()
        Board.Show()
        StopTimers()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StopTimers()
        ' Recursive delete removes the units and the in-use and log files the board wrote.
        Directory.Delete(strRoot, True)
    End Sub

    Private Sub StopTimers()
        ' All five timers stop, so only the handlers that a test invokes ever run.
        For Each Timer As Timer In {Board.tmrUpdate, Board.tmrError, Board.tmrClock, Board.tmrInUse, Board.tmrAutoScroll}
            Timer.Enabled = False
        Next
    End Sub

    Private Sub WriteProcessorFile(ByVal strStamp As String, ByVal ParamArray strJobs() As String)
        ' Header lines come first, then one job per line, with CRLF endings as
        ' GetProcessorFileLine splits them.
        File.WriteAllText(strRoot & "UNIT1/Shared Files/Processor UNIT1 " & strStamp & ".txt", Join(strHeader.Concat(strJobs).ToArray(), vbCrLf) & vbCrLf)
    End Sub

    Private Sub UpdateTick()
        Invoke(Board, "tmrUpdate_Tick", Board, EventArgs.Empty)
        ' The tick handler may enable its timer again, so the timer is stopped after each call.
        Board.tmrUpdate.Enabled = False
    End Sub

    Private Function Labels(ByVal strName As String) As Label()
        Return CType(Field(Board, strName), Label())
    End Function

    Private Function Elements() As Panel()
        Return CType(Field(Board, "Elements"), Panel())
    End Function

    ' The job text of each element on the board, in order; "" for a line without jobs.
    Private Function JobsShown() As String()
        ' Only visible elements count. Ones left over from an earlier, longer update are hidden,
        ' not removed.
        Return Enumerable.Range(0, Elements().Length).Where(Function(j) Elements()(j).Visible).Select(Function(j) Labels("lblJob")(j).Text.Trim()).ToArray()
    End Function

    <Fact>
    Public Sub LoadListsEachFieldOnceUpToTheNextSection()
        Assert.Equal({"", "Qty ", "Operator ", "Station "}, Board.cmbField.Items.Cast(Of String)().ToArray())
    End Sub

    <Fact>
    Public Sub AnUpdateShowsEachJobAndEachIdleLineOfTheNewestFile()
        UpdateTick()
        ' L01 has two jobs and L02 has one. L03 appears as an idle element because its only job is
        ' in the older file.
        Assert.Equal({"JOB 1001" & vbLf & "  WIDGET", "JOB 1002" & vbLf & "  GADGET", "JOB 1003" & vbLf & "  BRACKET", ""}, JobsShown())
        ' An idle line's element is Gainsboro.
        Assert.Equal({Color.Red, Color.Yellow, Color.Green, Color.Gainsboro}, Labels("lblJob").Take(4).Select(Function(Job) Job.BackColor).ToArray())
        ' The line's label joins its name with the text after "=" in its common name.
        Assert.Equal("L03 Press" & vbLf & "  Press Line", Labels("lblTrackerLine")(3).Text)
        Assert.Equal("", modCommon.strError)
    End Sub

    <Fact>
    Public Sub ALineWithoutACommonNameAndAJobWithoutAColourTakeNoneFromTheOneBefore()
        ' L02 loses its common name.
        strHeader(4) = "L01 = Saw Station" & vbTab & "L03 = Press Line" & vbTab
        WriteProcessorFile("2026-12-15 08.00", WIDGET, SPROCKET, BRACKET)
        UpdateTick()
        ' SPROCKET is DarkGray, not the Red of WIDGET listed before it.
        Assert.Equal(Color.DarkGray, Labels("lblJob")(1).BackColor)
        ' BRACKET sits on L02, which now shows its name alone instead of L01's common name.
        Assert.Equal("L02 Mixer", Labels("lblTrackerLine")(2).Text)
    End Sub

    <Fact>
    Public Sub TheBoardEmptiesWhenNoProcessorFileIsLeft()
        UpdateTick()
        ' A unit without Shared Files is skipped without an error, so the next update finds no
        ' lines at all.
        Directory.Delete(strRoot & "UNIT1/Shared Files", True)
        UpdateTick()
        Assert.Empty(JobsShown())
        Assert.Equal("", modCommon.strError)
    End Sub

    <Fact>
    Public Sub AChosenFieldShowsItsValue()
        ' The item keeps the trailing space that Load gives it.
        Board.cmbField.SelectedItem = "Qty "
        UpdateTick()
        ' Element 2 has a Qty and shows it. Element 3 is the idle L03 line, so its field is
        ' hidden.
        Assert.Equal("Qty = 5", Labels("lblField")(0).Text)
        Assert.True(Labels("lblField")(2).Visible)
        Assert.False(Labels("lblField")(3).Visible)

        WriteProcessorFile("2026-12-15 08.00", WIDGET, SPROCKET)
        UpdateTick()
        ' SPROCKET has no Qty, so its field label is hidden.
        Assert.False(Labels("lblField")(1).Visible)
    End Sub

    <Fact>
    Public Sub TheSearchKeyFiltersByTextByLineAndByColour()
        ' The lower-case key still finds GADGET.
        Board.txtSearchKey.Text = "gadget"
        UpdateTick()
        Assert.Equal({"JOB 1002" & vbLf & "  GADGET"}, JobsShown())

        ' "l03" matches only the idle line, whose job text is "".
        Board.txtSearchKey.Text = "l03"
        UpdateTick()
        Assert.Equal({""}, JobsShown())

        Board.txtSearchKey.Text = "=RED"
        UpdateTick()
        Assert.Equal({"JOB 1001" & vbLf & "  WIDGET"}, JobsShown())
    End Sub

    <Fact>
    Public Sub AClickOnAJobOpensItsDetailsAndAClickOnThemClosesThem()
        UpdateTick()
        ' lblJob_Click is public, so it is called without reflection.
        Board.lblJob_Click(Labels("lblJob")(1), EventArgs.Empty)
        Assert.True(Board.pnlJobDetails.Visible)
        Assert.Contains("Qty = 2", Board.txtJobDetails.Text)
        Assert.Contains("Operator = Bob", Board.txtJobDetails.Text)
        ' The details take the job's colour.
        Assert.Equal(Color.Yellow, Board.txtJobDetails.BackColor)

        Invoke(Board, "txtJobDetails_Click", Board.txtJobDetails, EventArgs.Empty)
        Assert.False(Board.pnlJobDetails.Visible)

        ' An idle line has no job, so its click opens nothing.
        Board.lblJob_Click(Labels("lblJob")(3), EventArgs.Empty)
        Assert.False(Board.pnlJobDetails.Visible)
    End Sub

    <Fact>
    Public Sub AutoScrollMovesAPageEachTickAndWrapsToTheFirstColumn()
        UpdateTick()
        ' Choice 2 sets a 10 000 ms interval and starts the timer.
        Board.cmbAutoScroll.SelectedIndex = 2
        Assert.Equal(10000, Board.tmrAutoScroll.Interval)
        Assert.True(Board.tmrAutoScroll.Enabled)

        ' With a maximum of 2 and a page of 1, each tick moves one column, so two ticks reach the
        ' end.
        Board.HScrollBar.Maximum = 2
        Board.HScrollBar.LargeChange = 1
        Invoke(Board, "tmrAutoScroll_Tick", Board, EventArgs.Empty)
        Invoke(Board, "tmrAutoScroll_Tick", Board, EventArgs.Empty)
        Assert.Equal(2, Board.HScrollBar.Value)
        ' Columns are the element width plus a 2-pixel gap apart, and the panel moves left by that
        ' much for each column.
        Assert.Equal(-2 * (Elements()(0).Width + 2), Board.pnlElements.Left)

        ' A tick at the maximum wraps back to column 0.
        Invoke(Board, "tmrAutoScroll_Tick", Board, EventArgs.Empty)
        Assert.Equal(0, Board.HScrollBar.Value)
        Assert.Equal(0, Board.pnlElements.Left)
    End Sub

    <Fact>
    Public Sub AScrollWithOneElementOrNoneKeepsTheBoardInPlace()
        ' A board opened with no Processor file has no element, whether or not Load ran the update.
        Board.Dispose()
        ' With no Processor file, the board opens with no elements, and the scroll below must not
        ' throw.
        Directory.Delete(strRoot & "UNIT1/Shared Files", True)
        OpenBoard()
        Assert.Empty(Elements())
        Dim Scroll As New ScrollEventArgs(ScrollEventType.SmallIncrement, 0)
        Invoke(Board, "HScrollBar_Scroll", Board.HScrollBar, Scroll)

        Directory.CreateDirectory(strRoot & "UNIT1/Shared Files")
        ' A single tracker line gives a single element, which scrolling must not move.
        strHeader(0) = "L03"
        WriteProcessorFile("2026-12-15 08.00", WIDGET)
        UpdateTick()
        Assert.Single(Elements())
        Invoke(Board, "HScrollBar_Scroll", Board.HScrollBar, Scroll)
        Assert.Equal(0, Board.pnlElements.Left)
    End Sub

    <Fact>
    Public Sub MaximizedTheViewButtonSwitchesToTheScoreboardAndTheArrowsSizeIt()
        UpdateTick()
        ' The view button is shown only when the form is maximized.
        Maximize(Board)
        Assert.True(Board.btnView.Visible)

        Board.btnView.PerformClick()
        Assert.Equal("Switch to normal view", Board.btnView.Text)
        Assert.False(Board.txtSearchKey.Visible)
        Assert.True(Labels("lblStatus")(0).Visible)
        Assert.Equal(80, Elements()(0).Height)

        ' One Up and one Right resize the element to the size expected below.
        Invoke(Board, "frmMain_KeyDown", Board, New KeyEventArgs(Keys.Up))
        Invoke(Board, "frmMain_KeyDown", Board, New KeyEventArgs(Keys.Right))
        Assert.Equal(New Size(435, 70), Elements()(0).Size)
        Assert.Equal(18, Labels("lblStatus")(0).Font.Size)

        WriteProcessorFile("2026-12-15 08.00", WIDGET, BRACKET)
        UpdateTick()
        ' This update yields three elements, so the fourth from the earlier update is hidden.
        Assert.False(Elements()(3).Visible)

        Board.btnView.PerformClick()
        Assert.Equal("Switch to scoreboard view", Board.btnView.Text)
        Assert.False(Labels("lblStatus")(0).Visible)
        Assert.Equal(425, Elements()(0).Width)
    End Sub

    <Fact>
    Public Sub AnErrorIsShownAndLoggedButASharingErrorIsNot()
        ' The error ends with CRLF, as modCommon writes it.
        modCommon.strError = "frmMain.Test: boom" & vbCrLf
        Invoke(Board, "tmrError_Tick", Board, EventArgs.Empty)
        Assert.True(Board.lblError.Visible)
        Assert.Contains("boom", Board.lblError.Text)
        Dim strLog As String = File.ReadAllText(strRoot & "LogFile- Line Status.txt")
        Assert.Contains("boom", strLog)

        ' A file-sharing error is neither logged nor shown.
        modCommon.strError = "frmMain.Test: The process cannot access the file because it is being used by another process." & vbCrLf
        Invoke(Board, "tmrError_Tick", Board, EventArgs.Empty)
        Assert.Equal(strLog, File.ReadAllText(strRoot & "LogFile- Line Status.txt"))
        Assert.False(Board.lblError.Visible)
    End Sub

    <Fact>
    Public Sub TheInUseTimerWritesTheInUseFile()
        Invoke(Board, "tmrInUse_Tick", Board, EventArgs.Empty)
        ' The marker holds a parseable time.
        Assert.True(IsDate(File.ReadAllText(strRoot & "InUse- Line Status.txt")))
    End Sub

    <Fact>
    Public Sub AJobThatLeavesTheFileLeavesTheBoard()
        UpdateTick()
        WriteProcessorFile("2026-12-15 08.00", WIDGET, BRACKET)
        UpdateTick()
        ' JOB 1002 is gone from the file, so its element goes too.
        Assert.Equal({"JOB 1001" & vbLf & "  WIDGET", "JOB 1003" & vbLf & "  BRACKET", ""}, JobsShown())
    End Sub

    <Fact>
    Public Sub AFailedReadIsReportedWithItsCaller()
        Dim strResult As String = ""
        Assert.False(modCommon.ReadFile("Test", strRoot & "missing.txt", strResult))
        Assert.StartsWith("modCommon.ReadFile called from Test: ", modCommon.strError)
        ' A missing folder makes GetDirectories throw, so the wrapper returns False.
        Assert.False(modCommon.GetAllTrackerUnits("Test", strRoot & "missing\"))
    End Sub
End Class
