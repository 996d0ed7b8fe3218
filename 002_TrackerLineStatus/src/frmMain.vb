' Shows a live status board of tracker lines, rebuilt about once a second from the first
' "Processor" file (after sorting) in each unit's Shared Files folder. frmMain_Load lays out the
' panels, fills the field picker from each unit's Fields.txt and starts tmrUpdate. Each
' tmrUpdate_Tick parses those files into tracker lines and job message lines, fills reusable
' element panels built by CreateElement, then calls RepositionTheElements to place them in
' columns. The parallel control arrays and intElementsUsed are shared by the update, layout,
' search, scroll and click handlers. Errors caught in the handlers are prepended to the shared
' strError, which tmrError_Tick shows, logs and clears.
Imports System.IO

Imports System.Windows.Forms
Imports System.Drawing

Public Class frmMain
    Private Const MODULENAME As String = "frmMain"
    Private bolReadDataFiles As Boolean = True
    ''' <summary>
    ''' Holds the processor file names for one update tick, and after the read loop each slot holds
    ''' that file's contents instead of its name.
    ''' </summary>
    Private strDataFiles() As String
    Private strJobToDisplay As String = ""
    ''' <summary>
    ''' Element width used in the normal view while maximized; the Left and Right arrow keys change
    ''' it in steps of 10.
    ''' </summary>
    Private intNormalWidth As Integer = 425
    ''' <summary>
    ''' Element width in the scoreboard view; the Left and Right arrow keys change it in steps of
    ''' 10, with no bound.
    ''' </summary>
    Private intScoreboardWidth As Integer = 425
    ''' <summary>
    ''' Element height in the scoreboard view, kept between 20 and 80 in steps of 10 by
    ''' frmMain_KeyDown, which also picks intScoreboardFontSize from it.
    ''' </summary>
    Private intScoreboardHeight As Integer = 80
    Private intScoreboardFontSize As Integer = 20
    ''' <summary>
    ''' Elements and the four label arrays below are parallel: index j in each belongs to the same
    ''' on-screen element. CreateElement is the only code that grows them, and it grows all five by
    ''' one at the same index.
    ''' </summary>
    Private Elements(-1) As Panel
    Private lblTrackerLine(-1) As Label
    Private lblField(-1) As Label
    Private lblJob(-1) As Label
    Private lblStatus(-1) As Label
    ' The number of elements the last update tick filled; the rest are hidden.
    Private intElementsUsed As Integer = 0

    ''' <summary>
    ''' Lays out the fixed panels relative to the client area, builds the cmbField list, then starts
    ''' the update cycle only if the three tracker lookups all succeed.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strResult As String = ""
        Dim strFieldArray() As String
        Dim strFields As String = ""
        Dim strLine As String = ""
        Dim strLines() As String = Nothing

        Try
            Me.Width = 460                  ' this width is approximately for a laptop
            Me.Height = 700

            Text &= " v" & Application.ProductVersion

            lblError.Dock = DockStyle.Fill
            lblError.BringToFront()
            lblError.Text = ""
            lblDateTime.Text = ""

            ' locate the company name
            With Me.pnlBearPawAndCompanyName
                ' The division yields a Double, which VB rounds when it is assigned to the Integer
                ' Left, so the panel is centred to the nearest pixel.
                .Left = (Me.ClientSize.Width - .Width) / 2
                .Top = Me.ClientSize.Height - .Height
            End With

            ' size the main view
            With Me.pnlView
                .BackColor = Color.Gainsboro
                .Top = Me.pnlProcessor.Bottom
                .Left = 10
                .Width = Me.ClientSize.Width - (.Left * 2)
                ' The view fills the space between the processor panel and the bottom name panel,
                ' leaving room for the horizontal scroll bar plus a 5 pixel gap.
                .Height = Me.pnlBearPawAndCompanyName.Top - Me.pnlProcessor.Bottom - Me.HScrollBar.Height - 5
            End With

            ' size the element details panel
            With Me.pnlElements
                .BackColor = Color.Transparent
                .Left = 0
                .Top = 0
                .Width = Me.pnlView.Width
                .Height = Me.pnlView.Height
            End With

            ' locate the horizontal scroll bar
            With Me.HScrollBar
                .Top = pnlView.Top + pnlView.Height
                .Left = pnlView.Left
                .Width = pnlView.Width
                .Minimum = 0
                ' Maximum stays 0 until RepositionTheElements sets it from the last visible
                ' column.
                .Maximum = 0
            End With

            ' size the job details panel
            With Me.pnlJobDetails
                .Width = 410
                .Height = 300
                .Left = (Me.Width - .Width) / 2
                .Top = (Me.Height - .Height) / 2
                .Visible = False
            End With

            ' size and locate the inner job detail panel
            With Me.pnlJobDetails2
                .Left = 5
                .Top = 5
                .Width = Me.pnlJobDetails.Width - 15
                .Height = Me.pnlJobDetails.Height - 15
                .Visible = True
            End With

            ' locate the vertical scroll bar
            With Me.VScrollBar
                .Left = Me.pnlJobDetails2.Width - .Width
                .Top = 0
                .Height = Me.pnlJobDetails2.Height
                ' One arrow click on the job details scroll bar moves the text by one line of its
                ' font.
                .SmallChange = Me.txtJobDetails.Font.Height
            End With

            ' locate the textbox for the data detail
            With Me.txtJobDetails
                .Left = 0
                .Top = 0
                .Width = Me.pnlJobDetails2.Width - Me.VScrollBar.Width
            End With

            With Me.btnView
                .Text = "Switch to scoreboard view"
                .Visible = False
            End With

            ' for debug purposes, show the form
            Me.Show()
            ' DoEvents lets the shown form paint before the slower directory scan and file reads
            ' below.
            Application.DoEvents()

            ' the search key box allows searching by text or by field
            ' the only field search options allowed are those defined in the Fields.txt file for the Tracker unit

            With Me.cmbField
                .Items.Add("")
                ' The directory names come back in strResult as one tab-separated string, and the
                ' loop below walks each of them.
                If GetDirectories("frmMain.frmMain_Load", strCurrentDirectory, strResult) = False Then
                    Throw New Exception("problem getting root directories")
                Else
                    If strResult <> "" Then
                        strLines = strResult.Split(Chr(9))
                        For Each strFile As String In strLines
                            If File.Exists(strCurrentDirectory & strFile & "\Fields.txt") Then
                                If ReadFile("frmMain.frmMain_Load", strCurrentDirectory & strFile & "\Fields.txt", strResult) Then
                                    ' Turning CRLF into tabs lets a single Split on Chr(9) break
                                    ' the file into lines.
                                    strResult = strResult.Replace(vbCrLf, Chr(9))
                                    strFieldArray = strResult.Split(Chr(9))
                                    For Each strLine In strFieldArray
                                        If strLine <> "" Then
                                            strLine = Trim(strLine)
                                            ' Once any field has been collected, from this file or
                                            ' an earlier one, the next section header line stops
                                            ' reading the current file.
                                            If strLine.StartsWith("[") And strFields <> "" Then Exit For
                                            If Not strLine.StartsWith("[") And Not strLine.Contains("=") Then
                                                If strLine.Contains("(") Then
                                                    ' A trailing parenthesised part is cut off. For
                                                    ' example, "Weight (kg)" has "(" at InStr position
                                                    ' 8, so Substring(0, 7) gives "Weight " with its
                                                    ' space kept.
                                                    strLine = strLine.Substring(0, InStr(strLine, "(") - 1)
                                                End If
                                                ' Every stored field name ends in a space, which is
                                                ' also how it is matched against job text in
                                                ' tmrUpdate_Tick.
                                                If Not strLine.EndsWith(" ") Then strLine &= " "

                                                ' strFields is a tab-terminated list of names
                                                ' already added, so a field named in several units'
                                                ' Fields.txt appears in the combo box only once.
                                                If Not strFields.Contains(strLine & Chr(9)) Then
                                                    strFields &= strLine & Chr(9)
                                                    .Items.Add(strLine)
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If
                .Left = Me.txtSearchKey.Left
            End With

            ' start the cycle of getting data
            If GetAllTrackerUnits("frmMain.frmMain_Load", strCurrentDirectory) Then
                If GetAllTrackerLines("frmMain.frmMain_Load", strCurrentDirectory, strAllUnits) Then
                    If GetAllTrackerCommonNames("frmMain.frmMain_Load", strCurrentDirectory, strAllUnits) Then
                        ' A 1 ms interval makes the first tick fire almost at once; tmrUpdate_Tick
                        ' sets it back to 1000 in its Finally block.
                        tmrUpdate.Interval = 1
                        tmrUpdate.Enabled = True
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are prepended, so the newest is shown first when tmrError_Tick displays them.
            strError = "frmMain.frmMain_Load: " & ex.Message & vbCrLf & strError
        End Try
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The in-use file that tmrInUse_Tick keeps creating is removed before the process ends.
        InUseFileDelete("frmMain.frmMain_FormClosing")
        Me.Dispose()
        Me.Close()
        End
    End Sub

    ''' <summary>
    ''' Polls strError every 100 ms while idle. Sharing-violation and access-denied messages are
    ''' dropped without being shown. Any other message is shown, written to the log and cleared.
    ''' </summary>
    Private Sub tmrError_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrError.Tick
        Try
            If strError.Contains("because it is being used by another process.") Then
                ' I may be providing too much information for my end users
                ' so if they attempt to read a file that is being used by another process then simply ignore this error
                strError = ""
            End If

            If strError.Contains("Access to the path") And strError.Contains(" is denied") Then
                strError = ""
            End If

            If strError <> "" Then
                ' display the error
                With Me.lblError
                    ' New text goes on top of what is already shown, with a timestamp. The total
                    ' is then cut to 2000 characters, so the oldest messages fall off the end.
                    .Text = Now & vbCrLf & strError & vbCrLf & .Text
                    If .Text.Length() > 2000 Then
                        .Text = .Text.Substring(0, 2000)
                    End If
                    .Visible = True
                End With

                ' Every shown error is also appended, with its time, to the log file in
                ' strCurrentDirectory.
                File.AppendAllText(strCurrentDirectory & "\LogFile- Line Status.txt", Now() & vbCrLf & strError & vbCrLf)

                ' clear the error message
                strError = ""

                ' ensure that the error stays on the screen for at least 5 seconds
                tmrError.Interval = 5000
            Else
                ' Runs on the first tick with no new error after one was shown, which is at least
                ' 5 seconds later.
                If lblError.Visible Then
                    ' An error text that contains "ABORT:" closes the application instead of
                    ' simply being hidden.
                    If lblError.Text.Contains("ABORT:") Then
                        ' this will shut down the application
                        InUseFileDelete("frmMain.tmrError_Tick")
                        Me.Dispose()
                        Me.Close()
                    End If

                    With lblError
                        .Text = ""
                        .Visible = False
                    End With

                    ' Back to fast polling so the next error shows almost at once.
                    tmrError.Interval = 100
                End If
            End If
        Catch ex As Exception
            strError = "frmMain.tmrError_Tick: " & ex.Message & vbCrLf & strError
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the whole board. It gathers one processor file per unit, splits each file into its
    ''' header lines and job messages, and fills one element per idle tracker line or per job
    ''' message.
    ''' </summary>
    Private Sub tmrUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrUpdate.Tick
        Dim intPosition As Integer
        Dim intNextLine As Integer
        Dim intIndex As Integer
        Dim strDirectory As String = ""
        Dim strAllDataFileContents As String = ""
        Dim strAllLinesAndNames As String = ""
        Dim strAllCommonNames As String = ""
        Dim strAllProcessorFiles As String = ""
        Dim strFileContents As String = ""
        Dim strLineArray() As String
        Dim strLine As String = ""
        Dim strJob As String = ""
        Dim strJobText As String = ""
        Dim strColor As String = ""
        Dim strField As String = ""
        Dim i As Integer = 0
        Dim strLineAndName As String = ""
        Dim strCommonName As String = ""
        Dim strMessages As String = ""

        Try
            ' The timer is stopped while the tick runs so that slow file reads cannot start
            ' overlapping ticks. The Finally block restarts it, even after the Exit Sub
            ' statements.
            tmrUpdate.Enabled = False

            If GetAllTrackerUnits("frmMain.tmrUpdate_Tick", strCurrentDirectory) Then
                ' strAllUnits is read as a tab-separated list of unit names; empty entries are
                ' skipped.
                Dim strUnitArray() As String = strAllUnits.Split(Chr(9))
                For Each strUnit As String In strUnitArray
                    If strUnit <> "" Then
                        strDirectory = strCurrentDirectory & strUnit & "\Shared Files\"
                        If (System.IO.Directory.Exists(strDirectory)) Then
                            ' The file search result replaces strDirectory, so from here on
                            ' strDirectory holds tab-separated file names rather than a folder
                            ' path.
                            If GetFilesWithSearch("frmMain.tmrUpdate_Tick", strDirectory, "Processor *", strDirectory) = False Then Exit Sub   ' not likely to happen
                            SortFiles("frmMain.tmrUpdate_Tick", strDirectory, True, strDirectory)
                            ' Only the first name of the sorted list is kept, so each unit
                            ' contributes at most one processor file.
                            strDirectory = strDirectory.Substring(0, InStr(strDirectory, Chr(9)))
                            strAllProcessorFiles &= strDirectory & Chr(9)
                        End If
                    End If
                Next
            End If

            ' Clearing the array first means no content from the previous tick is shown again when
            ' no processor files are found.
            ReDim strDataFiles(-1)
            If strAllProcessorFiles <> "" Then
                SortFiles("frmMain.tmrUpdate_Tick", strAllProcessorFiles, True, strAllProcessorFiles)
                strDataFiles = strAllProcessorFiles.Split(Chr(9))

                For intIndex = 0 To strDataFiles.Count - 1
                    If strDataFiles(intIndex) <> "" Then
                        strDirectory = strDataFiles(intIndex).Replace("Processor ", "")
                        ' The unit folder is recovered from the file name. For example, "Processor
                        ' A1 main.txt" becomes "A1 main.txt", and the text before the first space
                        ' gives "A1".
                        strDirectory = strDirectory.Substring(0, InStr(strDirectory, " ") - 1)
                        ' The same array slot is passed as the result argument, and the next loop
                        ' reads each slot as file contents. A failed read only beeps.
                        If ReadFile("frmMain.tmrUpdate_Tick", strCurrentDirectory & strDirectory & "\Shared Files\" & strDataFiles(intIndex), strDataFiles(intIndex)) = False Then Beep()
                    End If
                Next
            End If

            For intIndex = 0 To strDataFiles.Count - 1
                If strDataFiles(intIndex) <> "" Then
                    ' this should be a complete set of data from one processor
                    strFileContents = strDataFiles(intIndex)

                    ' first line
                    strLine = strFileContents.Substring(0, strFileContents.IndexOf(vbCrLf))
                    strFileContents = strFileContents.Substring(strLine.Length + 4, strFileContents.Length - strLine.Length - 4)
                    ' Each entry in the three accumulators starts with a tab, so a later lookup
                    ' can cut from a match up to the next tab.
                    strAllDataFileContents &= Chr(9) & strLine

                    ' second line
                    strLine = strFileContents.Substring(0, strFileContents.IndexOf(vbCrLf))
                    strFileContents = strFileContents.Substring(strLine.Length + 4, strFileContents.Length - strLine.Length - 4)
                    strAllLinesAndNames &= Chr(9) & strLine

                    ' third line
                    strLine = strFileContents.Substring(0, strFileContents.IndexOf(vbCrLf))
                    strFileContents = strFileContents.Substring(strLine.Length + 4, strFileContents.Length - strLine.Length - 4)
                    strAllCommonNames &= Chr(9) & strLine

                    ' the rest are the job items being processed
                    strLine = strFileContents.Substring(InStr(strFileContents, "*****" & vbCrLf), strFileContents.Length - InStr(strFileContents, "*****" & vbCrLf))
                    strLine = strLine.Replace("*****" & vbCrLf, "")
                    strMessages &= strLine
                End If
            Next

            strLineArray = strAllDataFileContents.Split(Chr(9))

            For Each strLine In strLineArray
                If strLine <> "" And strLine <> Chr(9) Then
                    strJobText = ""
                    strColor = ""
                    strField = ""
                    strCommonName = ""

                    ' Looks up the full line-and-name entry by its tracker line. For example, with
                    ' Chr(9) & "L7 Press" & Chr(9) & "L8 Oven" and strLine "L7", InStr returns 2
                    ' and the next tab is at 10, so Substring(1, 8) gives "L7 Press". With no
                    ' match, the bare line is used.
                    intIndex = InStr(strAllLinesAndNames, strLine)
                    If intIndex = 0 Then
                        strLineAndName = strLine
                    Else
                        strLineAndName = strAllLinesAndNames.Substring(intIndex - 1, InStr(intIndex, strAllLinesAndNames, Chr(9)) - intIndex)
                    End If

                    intIndex = InStr(strAllCommonNames, strLine)
                    If intIndex <> 0 Then
                        strFileContents = strAllCommonNames.Substring(intIndex - 1, InStr(intIndex, strAllCommonNames, Chr(9)) - intIndex)

                        ' After the tracker line and its space are removed, the first remaining
                        ' word is dropped as well. For example, "3 Big Press" has its first space
                        ' at position 2, which gives "Big Press", shown on a new line indented by
                        ' two spaces.
                        strFileContents = Trim(strFileContents.Replace(strLine & " ", ""))
                        strCommonName = vbLf & "  " & Trim(strFileContents.Substring(InStr(strFileContents, " "), strFileContents.Length - InStr(strFileContents, " ")))
                    End If

                    ' A tracker line that appears in no job message gets a single element with an
                    ' empty job label. Otherwise it gets one element for each message line that
                    ' contains it.
                    If Not strMessages.Contains(strLine) Then
                        ' update a message element on the screen
                        If i = Elements.Count Then CreateElement()

                        Me.lblTrackerLine(i).Text = strLineAndName & strCommonName
                        Me.lblJob(i).Text = ""
                        Me.lblField(i).Visible = False

                        If strLineAndName = strLine Then
                            Me.lblStatus(i).Text = strLine
                        Else
                            ' The status label shows the name part above the tracker line. For
                            ' example, "L7 Press" with line "L7" gives " Press", a line break,
                            ' then "L7".
                            Me.lblStatus(i).Text = strLineAndName.Replace(strLine, "") & vbCrLf & strLine
                        End If

                        ' The colours are reset because this element may have shown a coloured job
                        ' on the previous tick.
                        Me.lblJob(i).ForeColor = Color.Black
                        Me.lblJob(i).BackColor = Color.Gainsboro

                        i += 1
                    Else
                        ' update one or more job elements on the screen
                        intPosition = 1
                        Do While True
                            intPosition = InStr(intPosition, strMessages, strLine)
                            If intPosition = 0 Then Exit Do

                            ' From the match, the search goes back to the preceding carriage
                            ' return and forward to the next one, and the message line between
                            ' them becomes strJob.
                            intPosition = InStrRev(strMessages, vbCr, intPosition)

                            intNextLine = InStr(intPosition + 1, strMessages, vbCr)
                            strJob = strMessages.Substring(intPosition + 1, intNextLine - (intPosition + 1))

                            ' The job's display text runs up to and including its first tab. Each
                            ' backslash in it becomes a line break indented by two spaces.
                            strJobText = strJob.Substring(0, InStr(strJob, Chr(9)))
                            strJobText = strJobText.Replace("\", vbLf & "  ")

                            strColor = ""
                            intIndex = InStr(strJob, "COLOR_")
                            ' The colour token runs from "COLOR_" up to the next tab and is mapped
                            ' to label colours below.
                            If intIndex <> 0 Then strColor = strJob.Substring(intIndex - 1, InStr(intIndex, strJob, Chr(9)) - intIndex)

                            strField = ""
                            If cmbField.Text <> "" Then
                                If strJob.Contains(cmbField.Text) Then
                                    intIndex = InStr(strJob, cmbField.Text)
                                    intIndex = InStr(intIndex + 1, strJob, Chr(9))

                                    ' The selected field name, which ends in a space, is cut out
                                    ' with its value up to the next tab. For example, "Weight =
                                    ' 12" is shown, and a field with no value, "Weight = ", ends
                                    ' in "= " and is blanked.
                                    strFileContents = strJob.Substring(InStr(strJob, cmbField.Text) - 1, intIndex - InStr(strJob, cmbField.Text))
                                    strField = strFileContents.Replace(Chr(9), "")
                                    If strField.EndsWith("= ") Then strField = ""
                                End If
                            End If

                            ' Searching resumes after this message line, so a tracker line that
                            ' appears in several messages yields one element per message and no
                            ' line is matched twice.
                            intPosition = intNextLine
                            If i = Elements.Count Then CreateElement()

                            Me.lblTrackerLine(i).Text = strLineAndName & strCommonName
                            Me.lblJob(i).Text = strJobText
                            ' The Tag keeps the whole job record, but only when there is job text;
                            ' lblJob_Click and the details refresh below read it.
                            Me.lblJob(i).Tag = IIf(strJobText <> "", strJob, "")

                            Me.lblJob(i).ForeColor = Color.Black
                            Me.lblJob(i).BackColor = Color.Gainsboro

                            If strColor = "COLOR_RED" Then
                                Me.lblJob(i).ForeColor = Color.White
                                Me.lblJob(i).BackColor = Color.Red
                            ElseIf strColor = "COLOR_YELLOW" Then
                                Me.lblJob(i).ForeColor = Color.Black
                                Me.lblJob(i).BackColor = Color.Yellow
                            ElseIf strColor = "COLOR_CYAN" Then
                                Me.lblJob(i).ForeColor = Color.Black
                                Me.lblJob(i).BackColor = Color.Cyan
                            ElseIf strColor = "COLOR_VIOLET" Then
                                Me.lblJob(i).ForeColor = Color.Black
                                Me.lblJob(i).BackColor = Color.Violet
                            ElseIf strColor = "COLOR_BLUE" Then
                                Me.lblJob(i).ForeColor = Color.White
                                Me.lblJob(i).BackColor = Color.Blue
                            ElseIf strColor = "COLOR_ORANGE" Then
                                Me.lblJob(i).ForeColor = Color.Black
                                Me.lblJob(i).BackColor = Color.Orange
                            ElseIf strColor = "COLOR_TAN" Then
                                Me.lblJob(i).ForeColor = Color.Black
                                Me.lblJob(i).BackColor = Color.Tan
                            ElseIf strColor = "COLOR_WHITE" Then
                                Me.lblJob(i).ForeColor = Color.Black
                                Me.lblJob(i).BackColor = Color.White
                            ElseIf strColor = "COLOR_GREEN" Then
                                Me.lblJob(i).ForeColor = Color.White
                                Me.lblJob(i).BackColor = Color.Green
                            Else
                                Me.lblJob(i).ForeColor = Color.White
                                Me.lblJob(i).BackColor = Color.DarkGray
                            End If

                            Me.lblField(i).Text = strField
                            Me.lblField(i).Visible = (strField <> "")

                            If strLineAndName = strLine Then
                                Me.lblStatus(i).Text = strLine
                            Else
                                Me.lblStatus(i).Text = strLineAndName.Replace(strLine, "") & vbCrLf & strLine
                            End If

                            ' An open details panel that is showing this same job, matched on the
                            ' text lblJob_Click stored in txtJobDetails.Tag, is refreshed with the
                            ' new record and colours.
                            If pnlJobDetails.Visible And txtJobDetails.Tag = strJobText And strJobText <> "" Then
                                ' update the job details panel
                                With Me.txtJobDetails
                                    strFileContents = Me.lblJob(i).Tag.ToString.Replace("\", vbLf & "  ")
                                    .Text = strFileContents.Replace(Me.lblJob(i).Text, "")
                                    .Text = .Text.Replace(Chr(9), vbCrLf & "   ")
                                    .ForeColor = Me.lblJob(i).ForeColor
                                    .BackColor = Me.lblJob(i).BackColor
                                End With
                            End If

                            i = i + 1
                        Loop
                    End If
                End If
            Next

            ' hide any unneeded elements
            intElementsUsed = i
            ' Elements past the last one filled this tick stay in the arrays but are hidden until
            ' they are needed again.
            For j As Integer = i To Elements.Count - 1
                Elements(j).Visible = False
            Next

            ' RepositionTheElements lays out only the first intElementsUsed elements.
            RepositionTheElements()
            Exit Sub
        Catch ex As Exception
            strError = "frmMain.tmrUpdate_Tick: " & ex.Message & vbCrLf & strError
        Finally
            tmrUpdate.Interval = 1000
            tmrUpdate.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Grows all five parallel arrays by one slot at the same index and builds one element: a panel
    ''' holding the tracker line, field, job and status labels. The new panel is added to
    ''' pnlElements, and pnlElements is widened by 425 pixels for each element.
    ''' </summary>
    Private Sub CreateElement()
        Dim intElement As Integer

        Try
            intElement = Elements.Count()
            ReDim Preserve Elements(intElement)
            Elements(intElement) = New Panel
            With Elements(intElement)
                .BorderStyle = BorderStyle.Fixed3D
                .BackColor = Color.Gainsboro
                .Top = 0
                .Left = 0
                .Width = 425
                .Visible = True
            End With

            ' each element will contain these labels
            ReDim Preserve lblTrackerLine(intElement)
            lblTrackerLine(intElement) = New Label
            With lblTrackerLine(intElement)
                .BackColor = Color.Gainsboro
                .BorderStyle = BorderStyle.None
                .Font = New Font("microsoft sans serif", 10, FontStyle.Regular)
                .Left = 2
                .Top = 2
                .Height = 40
                .Width = Elements(intElement).Width - 8
                .Visible = True
            End With
            Elements(intElement).Controls.Add(lblTrackerLine(intElement))

            ReDim Preserve lblField(intElement)
            lblField(intElement) = New Label
            With lblField(intElement)
                .BackColor = Color.White
                .BorderStyle = BorderStyle.None
                .Font = New Font("microsoft sans serif", 10, FontStyle.Bold)
                .TextAlign = ContentAlignment.MiddleRight
                .Left = lblTrackerLine(intElement).Left
                ' The field label covers the lower half of the tracker line label. It stays hidden
                ' until a selected field has a value.
                .Height = lblTrackerLine(intElement).Height / 2
                .Width = lblTrackerLine(intElement).Width
                .Top = .Height
                ' The label name is the element index as text; lblJob_Click turns it back into an
                ' index.
                .Name = intElement.ToString
                .Visible = False
            End With
            Elements(intElement).Controls.Add(lblField(intElement))
            lblField(intElement).BringToFront()

            ReDim Preserve lblJob(intElement)
            lblJob(intElement) = New Label
            With lblJob(intElement)
                .ForeColor = Color.Black
                .BackColor = Color.DarkGray
                .BorderStyle = BorderStyle.Fixed3D
                .Font = New Font("microsoft sans serif", 10, FontStyle.Regular)
                .Left = lblTrackerLine(intElement).Left
                .Top = lblTrackerLine(intElement).Bottom
                .Height = lblTrackerLine(intElement).Height
                .Width = lblTrackerLine(intElement).Width
                .Visible = True
                .Name = intElement.ToString
            End With
            ' Every job label shares one click handler, which opens the details panel for that
            ' element.
            AddHandler lblJob(intElement).Click, AddressOf lblJob_Click
            Elements(intElement).Controls.Add(lblJob(intElement))

            ReDim Preserve lblStatus(intElement)
            lblStatus(intElement) = New Label
            With lblStatus(intElement)
                .ForeColor = Color.Black
                .BackColor = Color.DarkGray
                .BorderStyle = BorderStyle.Fixed3D
                .Font = New Font("microsoft sans serif", 10, FontStyle.Regular)
                .TextAlign = ContentAlignment.TopCenter
                ' The status label is as tall as the tracker and job labels together and stays
                ' hidden; it is shown only in the scoreboard layout.
                .Height = lblJob(intElement).Bottom
                .Width = lblTrackerLine(intElement).Width
                .Visible = False
                .Name = intElement.ToString
                .BringToFront()
            End With
            Elements(intElement).Controls.Add(lblStatus(intElement))

            Elements(intElement).Height = lblJob(intElement).Bottom
            Elements(intElement).Visible = True
            pnlElements.Controls.Add(Elements(intElement))
            pnlElements.Width = Elements.Count() * 425
        Catch ex As Exception
            strError = "frmMain.CreateElement: " & ex.Message & vbCrLf & strError
        End Try
    End Sub

    ''' <summary>
    ''' Opens the details panel for the clicked job. The job text is removed from the stored record,
    ''' and the remaining tab-separated fields are listed on separate indented lines in the job's
    ''' colours.
    ''' </summary>
    Friend Sub lblJob_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim intElementDisplayed As Integer
        Dim strResult As String = ""

        Try
            ' The label name has no space, so InStr returns 0 and the whole name is parsed. For
            ' example, Name "3" gives Substring(0, 1), which is "3", and so index 3.
            intElementDisplayed = CInt(sender.name.Substring(InStr(sender.name, " "), sender.name.Length - InStr(sender.name, " ")))

            If lblJob(intElementDisplayed).Text <> "" Then
                Me.txtJobDetails.Top = 0
                ' Storing the job text in the Tag lets tmrUpdate_Tick recognise and refresh this
                ' panel on later ticks.
                Me.txtJobDetails.Tag = lblJob(intElementDisplayed).Text
                strResult = lblJob(intElementDisplayed).Tag.ToString.Replace("\", vbLf & "  ")
                Me.txtJobDetails.Text = strResult.Replace(lblJob(intElementDisplayed).Text, "")
                Me.txtJobDetails.Text = Me.txtJobDetails.Text.Replace(Chr(9), vbCrLf & "   ")
                Me.txtJobDetails.ForeColor = lblJob(intElementDisplayed).ForeColor
                Me.txtJobDetails.BackColor = lblJob(intElementDisplayed).BackColor

                ' The text box height is the larger of the inner panel height and the text's
                ' character count, used as pixels. VScrollBar then scrolls over the extra height.
                Me.txtJobDetails.Height = IIf(Me.pnlJobDetails2.Height > Me.txtJobDetails.TextLength, Me.pnlJobDetails2.Height, Me.txtJobDetails.TextLength)

                With Me.VScrollBar
                    .Minimum = 0
                    .Maximum = Me.txtJobDetails.Height - Me.pnlJobDetails2.Height
                    .Value = 0
                End With
            End If

            ' A click on an element that has no job text hides the panel.
            Me.pnlJobDetails.Visible = (lblJob(intElementDisplayed).Text <> "")
        Catch ex As Exception
            strError = "frmMain.lblJob_Click: " & ex.Message & vbCrLf & strError
        End Try
    End Sub

    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The Static values keep the last normal window size across calls and restore it when the
        ' form is minimized.
        Static intMainViewWidth As Integer = Me.Width
        Static intMainViewHeight As Integer = Me.Height

        Try
            With Me.pnlBearPawAndCompanyName
                .Left = (Me.ClientSize.Width - .Width) / 2
                .Top = Me.ClientSize.Height - .Height
            End With

            ' size the error label to fill the main view
            With lblError
                .Top = 0
                .Left = 0
                ' The error label is sized to the whole form so that a shown error covers the
                ' board.
                .Width = Me.Width
                .Height = Me.Height
            End With

            ' make sure the pnlView reacts to changes in width and/or height
            With Me.pnlView
                .Width = Me.ClientSize.Width - (.Left * 2)
                .Height = Me.pnlBearPawAndCompanyName.Top - Me.pnlProcessor.Bottom - Me.HScrollBar.Height - 5
                Me.pnlElements.Height = .Height
            End With

            With Me.HScrollBar
                .Top = pnlView.Top + pnlView.Height
                .Width = pnlView.Width
            End With

            With Me.pnlJobDetails
                .Left = (Me.Width - .Width) / 2
                .Top = (Me.Height - .Height) / 2
            End With

            If Me.WindowState = FormWindowState.Normal Then
                intMainViewWidth = Me.Width
                intMainViewHeight = Me.Height
                Me.HScrollBar.Visible = True
                Me.lblSearchKey.Visible = True
                Me.txtSearchKey.Visible = True
                Me.cmbField.Visible = True
                Me.lblAutoScroll.Visible = True
                Me.cmbAutoScroll.Visible = True
                Me.btnView.Visible = False
            ElseIf Me.WindowState = FormWindowState.Maximized Then
                ' Maximizing resets the horizontal scroll to the first column and shows the view
                ' switch button.
                Me.pnlElements.Left = 0
                Me.HScrollBar.Value = 0
                Me.btnView.Visible = True

            ElseIf Me.WindowState = FormWindowState.Minimized Then
                ' While minimized, the stored normal size is applied so that restoring the form
                ' comes back at that size.
                Me.Width = intMainViewWidth
                Me.Height = intMainViewHeight
                Me.btnView.Visible = False
            End If

            Call RepositionTheElements()
        Catch ex As Exception
            strError = "frmMain.frmMain_Resize: " & ex.Message & vbCrLf & strError
        End Try
    End Sub

    ''' <summary>
    ''' Sets each used element's size and visibility for the current mode, then places the visible
    ''' ones top to bottom in columns, with 2 pixel gaps. Scoreboard mode applies only when the form
    ''' is maximized and the btnView caption contains "normal".
    ''' </summary>
    Private Sub RepositionTheElements()
        Dim bolFirstElement As Boolean = True
        Dim intLeft As Integer = 0
        Dim intTop As Integer = 0

        Try
            For j As Integer = 0 To intElementsUsed - 1
                With Elements(j)
                    If Me.WindowState = FormWindowState.Maximized Then
                        If Me.btnView.Text.Contains("normal") Then
                            Me.lblStatus(j).Font = New Font("microsoft sans serif", intScoreboardFontSize, FontStyle.Regular)

                            ' In the scoreboard view, the status label takes the job's colours and
                            ' covers the whole element.
                            Me.lblStatus(j).ForeColor = Me.lblJob(j).ForeColor
                            Me.lblStatus(j).BackColor = Me.lblJob(j).BackColor
                            Me.lblStatus(j).Visible = True
                            Me.lblStatus(j).BringToFront()
                            Me.lblStatus(j).Width = intScoreboardWidth
                            Me.lblStatus(j).Height = intScoreboardHeight

                            Elements(j).Width = intScoreboardWidth
                            Elements(j).Height = intScoreboardHeight
                            Elements(j).Visible = True

                        ElseIf Me.btnView.Text.Contains("scoreboard") Then
                            Me.lblStatus(j).Visible = False
                            Me.lblField(j).TextAlign = ContentAlignment.MiddleLeft
                            Elements(j).Width = intNormalWidth
                            Elements(j).Height = Me.lblJob(j).Bottom

                            ' SearchKeyCompare decides visibility in the list views, so hidden
                            ' elements take no place in the columns.
                            Elements(j).Visible = SearchKeyCompare("frmMain.RepositionTheElements", j)
                        End If
                    Else
                        Me.lblStatus(j).Visible = False
                        Me.lblField(j).TextAlign = ContentAlignment.MiddleRight
                        Elements(j).Width = Me.lblTrackerLine(j).Width
                        Elements(j).Height = Me.lblJob(j).Bottom

                        Elements(j).Visible = SearchKeyCompare("frmMain.RepositionTheElements", j)
                    End If

                    If Elements(j).Visible Then
                        If bolFirstElement = False Then
                            ' The element goes below the previous one if one more element would
                            ' still fit. For example, with a view height of 300 and elements 82
                            ' high, the tops are 0, 84 and 168. The fourth element gives 168 + 164
                            ' = 332, which is over 300, so it starts a new column at the top.
                            If (intTop + (Elements(j).Height) + (Elements(j).Height)) <= pnlView.Height Then
                                ' we can add this element to this column
                                intTop = intTop + Elements(j).Height + 2
                            Else
                                ' add this element to the next column
                                intLeft = intLeft + Elements(j).Width + 2
                                intTop = 0
                            End If
                        End If
                        bolFirstElement = False

                        Elements(j).Left = intLeft
                        Elements(j).Top = intTop
                    End If
                End With
            Next

            With Me.HScrollBar
                ' The scroll range comes from the highest-index visible element, whose Left marks
                ' the last column. For example, Left 854 with width 425 gives 854 / 429, which
                ' CInt rounds to 2 columns.
                For j As Integer = Elements.Count() - 1 To 1 Step -1
                    If Elements(j).Visible Then
                        .Maximum = CInt(Elements(j).Left / (Elements(j).Width + 4))
                        ' LargeChange is the number of whole columns that fit in the view, and it
                        ' is at least 1.
                        .LargeChange = pnlView.Width \ (Elements(j).Width + 4)
                        If .LargeChange = 0 Then
                            .LargeChange = 1
                        End If
                        Exit For
                    End If
                Next
            End With
        Catch ex As Exception
            strError = "frmMain.RepositionTheElements: " & ex.Message & vbCrLf & strError
        End Try
    End Sub

    Private Sub HScrollBar_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar.Scroll
        ' The scroll value counts columns, so the inner panel moves left by one element width plus
        ' the 2 pixel gap for each step.
        If Elements.Count > 0 Then pnlElements.Left = (0 - Me.HScrollBar.Value) * (Elements(0).Width + 2)
    End Sub

    ''' <summary>
    ''' The chosen text, such as "10 secs", sets the auto-scroll interval to 10 × 1000 ms; an empty
    ''' choice stops auto-scrolling. Either way the view goes back to the first column.
    ''' </summary>
    Private Sub cmbAutoScroll_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAutoScroll.SelectedValueChanged
        Try
            If cmbAutoScroll.Text = "" Then
                tmrAutoScroll.Enabled = False
            Else
                tmrAutoScroll.Enabled = False
                Dim strValue As String = Trim(cmbAutoScroll.Text.Replace(" secs", ""))
                tmrAutoScroll.Interval = CInt(strValue) * 1000
                tmrAutoScroll.Enabled = True
            End If

            Me.HScrollBar.Value = 0
            Me.pnlElements.Left = 0
        Catch ex As Exception
            strError = "frmMain.cmbAutoScroll_SelectedValueChanged: " & ex.Message & vbCrLf & strError
        End Try
    End Sub

    Private Sub tmrAutoScroll_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrAutoScroll.Tick
        Try
            With Me.HScrollBar
                ' Auto-scroll moves forward one page of columns and goes back to the first column
                ' once the next page would pass the last column.
                If .Value + .LargeChange > .Maximum Then
                    .Value = 0
                Else
                    .Value = .Value + .LargeChange
                End If
                ' One column is the element width plus the 2-pixel column gap, as in HScrollBar_Scroll.
                If Elements.Count > 0 Then Me.pnlElements.Left = (0 - Me.HScrollBar.Value) * (Elements(0).Width + 2)
            End With
        Catch ex As Exception
            strError = "frmMain.tmrAutoScroll_Tick: " & ex.Message & vbCrLf & strError
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether an element matches the search box. The upper-cased key is split at "=", so
    ''' "PRESS=RED" searches for "PRESS" and keeps "=RED" as a colour filter. An empty key matches
    ''' everything. Otherwise the key must appear in the first line of the tracker label or in the
    ''' job text. The colour filter must also match the job's back colour.
    ''' </summary>
    Private Function SearchKeyCompare(ByRef strCalledFrom As String, ByVal intElement As Integer) As Boolean
        Dim strKey As String = ""
        Dim strColor As String = ""

        Try
            strKey = Me.txtSearchKey.Text.ToUpper
            If strKey = Nothing Then strKey = ""

            strColor = ""
            If strKey.IndexOf("=") <> -1 Then
                strColor = strKey.Substring(strKey.IndexOf("="), strKey.Length - strKey.IndexOf("="))
                strKey = strKey.Substring(0, strKey.IndexOf("="))
            End If

            ' this section will have to be updated with any changes made to how field values are stored
            ' as of the time of this writing ...
            '   strKey will be one of the following:
            '     empty (indicating no request to search by anything
            '     containing a part of the tracker line, common name
            '     containing a part of a data field including the field name
            '     containing a color designation (used in conjuntion with the above)
            '     containing nothing but a color designation

            ' do we pass this because the strKey is blank or because the key is in the field text?
            SearchKeyCompare = (strKey = "" Or _
                                Split(lblTrackerLine(intElement).Text, vbLf)(0).ToUpper.Contains(strKey) Or _
                                lblJob(intElement).Text.ToUpper.Contains(strKey))

            If SearchKeyCompare And strColor <> "" Then
                SearchKeyCompare = ((strColor = "=GREY" And lblJob(intElement).BackColor = Color.DarkGray) Or _
                                    (strColor = "=RED" And lblJob(intElement).BackColor = Color.Red) Or _
                                    (strColor = "=YELLOW" And lblJob(intElement).BackColor = Color.Yellow) Or _
                                    (strColor = "=CYAN" And lblJob(intElement).BackColor = Color.Cyan) Or _
                                    (strColor = "=MAGENTA" And lblJob(intElement).BackColor = Color.Magenta) Or _
                                    (strColor = "=BLUE" And lblJob(intElement).BackColor = Color.Blue) Or _
                                    (strColor = "=GREEN" And lblJob(intElement).BackColor = Color.Green))
            End If
        Catch ex As Exception
            ' Any error makes the element fail the match, so it is hidden.
            strError = "frmMain.SearchKeyCompare called from " & strCalledFrom & ": " & vbCrLf & ex.Message & vbCrLf & strError
            SearchKeyCompare = False
        End Try
    End Function

    Private Sub tmrClock_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrClock.Tick
        Dim strDateTime As String = ""

        Try
            ' The date and time are shown on two lines by replacing the space between them with a
            ' line break.
            strDateTime = Format(Now, "yyyy/MM/dd HH:mm:ss")
            lblDateTime.Text = strDateTime.Replace(" ", vbCrLf)
        Catch ex As Exception
            strError = "frmMain.tmrClock_Tick: " & ex.Message & vbCrLf & strError
        End Try
    End Sub

    Private Sub tmrInUse_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrInUse.Tick
        ' The in-use file is created again on every tick; it is deleted on close and on an ABORT
        ' error.
        InUseFileCreate("frmMain.tmrInUse_Tick")
    End Sub

    Private Sub txtSearchKey_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSearchKey.KeyPress
        ' Enter is marked as handled so it is not processed as a character in the box.
        If e.KeyChar = Chr(13) Then
            e.Handled = True
        End If

        ' insurance
        pnlElements.Left = 0
        ' The search changes which elements are shown, so the view goes back to the first column.
        HScrollBar.Value = 0
    End Sub

    Private Sub VScrollBar_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar.Scroll
        ' The text box scrolls by moving it up inside the fixed inner panel, by the scroll bar
        ' value in pixels.
        Me.txtJobDetails.Top = 0 - VScrollBar.Value
    End Sub

    Private Sub txtJobDetails_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtJobDetails.Click
        Me.pnlJobDetails.Visible = False
    End Sub

    Private Sub frmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Arrow keys resize elements only while maximized; in the normal window the form ignores
        ' them.
        If Me.WindowState = FormWindowState.Maximized And _
                (e.KeyCode = Keys.Up Or _
                e.KeyCode = Keys.Down Or _
                e.KeyCode = Keys.Left Or _
                e.KeyCode = Keys.Right) Then
            If Me.btnView.Text.Contains("normal") Then
                ' scoreboard view
                ' up and down arrows will update intScoreboardHeight
                ' left and right arrows will update intScoreboardWidth
                If e.KeyCode = Keys.Up And intScoreboardHeight > 20 Then
                    intScoreboardHeight = intScoreboardHeight - 10
                End If
                If e.KeyCode = Keys.Down And intScoreboardHeight < 80 Then
                    intScoreboardHeight = intScoreboardHeight + 10
                End If
                If e.KeyCode = Keys.Left Then
                    intScoreboardWidth = intScoreboardWidth - 10
                End If
                If e.KeyCode = Keys.Right Then
                    intScoreboardWidth = intScoreboardWidth + 10
                End If
                ' Each scoreboard height maps to a fixed font size. Heights other than these
                ' tabled values keep the previous font size.
                Select Case intScoreboardHeight
                    Case 80
                        intScoreboardFontSize = 20
                    Case 70
                        intScoreboardFontSize = 18
                    Case 60
                        intScoreboardFontSize = 16
                    Case 50
                        intScoreboardFontSize = 12
                    Case 40
                        intScoreboardFontSize = 11
                    Case 30
                        intScoreboardFontSize = 13
                    Case 20
                        intScoreboardFontSize = 9
                End Select
            ElseIf Me.btnView.Text.Contains("scoreboard") Then
                ' normal view
                ' only the left and right arrows will update intNormalWidth
                If e.KeyCode = Keys.Left Then
                    intNormalWidth = intNormalWidth - 10
                End If
                If e.KeyCode = Keys.Right Then
                    intNormalWidth = intNormalWidth + 10
                End If
            End If

            RepositionTheElements()
            ' The key is marked as handled so it does not also move the focused control.
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Swaps "scoreboard" and "normal" in the caption, which is the mode flag that
    ''' RepositionTheElements and frmMain_KeyDown read. The scoreboard view hides the search and
    ''' auto-scroll controls and clears the auto-scroll choice.
    ''' </summary>
    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        If btnView.Text.Contains("scoreboard") Then
            btnView.Text = btnView.Text.Replace("scoreboard", "normal")
            lblSearchKey.Visible = False
            txtSearchKey.Visible = False
            cmbField.Visible = False
            lblAutoScroll.Visible = False
            cmbAutoScroll.Text = ""
            cmbAutoScroll.Visible = False
        Else
            btnView.Text = btnView.Text.Replace("normal", "scoreboard")
            HScrollBar.Visible = True
            lblSearchKey.Visible = True
            txtSearchKey.Visible = True
            cmbField.Visible = True
            lblAutoScroll.Visible = True
            cmbAutoScroll.Text = ""
            cmbAutoScroll.Visible = True
        End If

        RepositionTheElements()
    End Sub

End Class
