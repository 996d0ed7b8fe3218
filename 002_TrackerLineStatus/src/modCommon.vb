Imports System.IO

''' <summary>
''' The root folder holds one sub-folder per Tracker unit; each unit's processor writes its
''' "Processor &lt;unit&gt; &lt;yyyy-MM-dd HH.mm&gt;.txt" files into the unit's "Shared Files" folder.
''' Lists of names are kept tab-delimited, each name followed by a tab.
''' </summary>
Module modCommon
    Private Const MODULENAME As String = "modCommon"
    Private Const IN_USE_FILE As String = "InUse- Line Status.txt"

    ' Errors collect here, newest first; "" when there is none. tmrError shows and logs them.
    Public strError As String = ""
    ' The root folder: the folder the program is started in.
    Public strCurrentDirectory As String = CurDir() & "\"
    Public strAllUnits As String = ""
    Public strAllTrackerLines As String = ""
    Public strAllTrackerCommonNames As String = ""

    ''' <summary>
    ''' Lists the names of the folder's immediate sub-folders, each followed by a tab, then sorts
    ''' them in place through SortFiles. An empty folder gives "". A missing or unreadable folder
    ''' throws, and the function returns False with the error recorded.
    ''' </summary>
    Public Function GetDirectories(ByVal strCalledFrom As String, ByVal strDirectory As String, ByRef strResult As String) As Boolean
        Try
            strResult = ""
            For Each Folder As DirectoryInfo In New DirectoryInfo(strDirectory).GetDirectories()
                strResult &= Folder.Name & Chr(9)
            Next
            ' Sorted by name, as Windows lists them.
            Return SortFiles(MODULENAME & ".GetDirectories called from " & strCalledFrom, strResult, False, strResult)
        Catch ex As Exception
            ' Each failure is put in front of what strError already holds, with the caller chain
            ' in front of the message, so the text reads newest first.
            strError = MODULENAME & ".GetDirectories called from " & strCalledFrom & ": " & ex.Message & vbCrLf & strError
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the whole file as one string. Any I/O error, such as a missing file or one that
    ''' another process holds, returns False instead of throwing.
    ''' </summary>
    Public Function ReadFile(ByVal strCalledFrom As String, ByVal strFileName As String, ByRef strResult As String) As Boolean
        Try
            strResult = File.ReadAllText(strFileName)
            Return True
        Catch ex As Exception
            strError = MODULENAME & ".ReadFile called from " & strCalledFrom & ": " & ex.Message & vbCrLf & strError
            Return False
        End Try
    End Function

    Public Function GetFilesWithSearch(ByVal strCalledFrom As String, ByVal strDirectory As String, ByVal strSearch As String, ByRef strResult As String) As Boolean
        Try
            strResult = ""
            ' GetFiles matches the wildcard against file names only, in no promised order. Callers
            ' that need an order pass the result to SortFiles.
            For Each FoundFile As FileInfo In New DirectoryInfo(strDirectory).GetFiles(strSearch)
                strResult &= FoundFile.Name & Chr(9)
            Next
            Return True
        Catch ex As Exception
            strError = MODULENAME & ".GetFilesWithSearch called from " & strCalledFrom & ": " & ex.Message & vbCrLf & strError
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Both the input and the output are tab-delimited, with a tab after each name. strFiles and
    ''' strResult may be the same variable, since the result is built only after the split.
    ''' </summary>
    Public Function SortFiles(ByVal strCalledFrom As String, ByVal strFiles As String, ByVal bolDescending As Boolean, ByRef strResult As String) As Boolean
        Try
            ' Dropping empty entries removes the piece after the trailing tab, so an input of ""
            ' gives an empty array and a result of "".
            Dim strNames() As String = strFiles.Split(New Char() {Chr(9)}, StringSplitOptions.RemoveEmptyEntries)
            ' Ordinal order compares character codes, so upper case sorts before lower case. With
            ' names of the form "Processor <unit> <yyyy-MM-dd HH.mm>", the shared prefix and
            ' fixed-width stamp make this order chronological.
            Array.Sort(strNames, StringComparer.Ordinal)
            If bolDescending Then Array.Reverse(strNames)

            strResult = ""
            For Each strName As String In strNames
                strResult &= strName & Chr(9)
            Next
            Return True
        Catch ex As Exception
            strError = MODULENAME & ".SortFiles called from " & strCalledFrom & ": " & ex.Message & vbCrLf & strError
            Return False
        End Try
    End Function

    Public Function GetAllTrackerUnits(ByVal strCalledFrom As String, ByVal strDirectory As String) As Boolean
        ' Fills the module-level strAllUnits list, which the two Get functions below take as their
        ' units.
        Return GetDirectories(MODULENAME & ".GetAllTrackerUnits called from " & strCalledFrom, strDirectory, strAllUnits)
    End Function

    ''' <summary>
    ''' The strAllUnits parameter hides the module field inside this function, so the list passed in
    ''' is the one read.
    ''' </summary>
    Public Function GetAllTrackerLines(ByVal strCalledFrom As String, ByVal strDirectory As String, ByVal strAllUnits As String) As Boolean
        ' The first line of a Processor file holds the unit's tracker lines.
        Return GetProcessorFileLine("GetAllTrackerLines", strCalledFrom, strDirectory, strAllUnits, 0, strAllTrackerLines)
    End Function

    Public Function GetAllTrackerCommonNames(ByVal strCalledFrom As String, ByVal strDirectory As String, ByVal strAllUnits As String) As Boolean
        ' The third line, after two blank ones, holds the common names.
        Return GetProcessorFileLine("GetAllTrackerCommonNames", strCalledFrom, strDirectory, strAllUnits, 4, strAllTrackerCommonNames)
    End Function

    ''' <summary>
    ''' intLine is a zero-based index into the file's CRLF-separated lines. For each unit, one line
    ''' is appended to strResult.
    ''' </summary>
    Private Function GetProcessorFileLine(ByVal strFunction As String, ByVal strCalledFrom As String, ByVal strDirectory As String, ByVal strUnits As String, ByVal intLine As Integer, ByRef strResult As String) As Boolean
        Dim strFiles As String = ""
        Dim strContents As String = ""
        Dim strLines() As String
        Dim strSharedFiles As String

        Try
            strResult = ""
            ' No empty entries are dropped here, so the piece after a trailing tab is an empty
            ' unit. The check below skips it.
            For Each strUnit As String In strUnits.Split(Chr(9))
                strSharedFiles = strDirectory & strUnit & "\Shared Files\"
                ' A unit without a "Shared Files" folder is skipped without an error, so a board
                ' whose units have no files ends up with an empty result.
                If strUnit <> "" AndAlso Directory.Exists(strSharedFiles) Then
                    ' The newest Processor file of the unit counts.
                    If Not GetFilesWithSearch(MODULENAME & "." & strFunction, strSharedFiles, "Processor *", strFiles) Then Return False
                    SortFiles(MODULENAME & "." & strFunction, strFiles, True, strFiles)
                    If strFiles <> "" Then
                        ' After the descending sort, the first entry is the newest Processor file.
                        If Not ReadFile(MODULENAME & "." & strFunction, strSharedFiles & strFiles.Split(Chr(9))(0), strContents) Then Return False
                        ' Blank lines keep their index because of StringSplitOptions.None. A file
                        ' with bare LF endings splits into a single line.
                        strLines = strContents.Split(New String() {vbCrLf}, StringSplitOptions.None)
                        ' Trailing tabs are trimmed and exactly one is added. A unit line
                        ' "L01<tab>L02<tab>L03" thus becomes "L01<tab>L02<tab>L03<tab>", and the
                        ' units' lists join into one tab-delimited list. A short file or a blank
                        ' target line adds nothing.
                        If strLines.Length > intLine AndAlso strLines(intLine) <> "" Then strResult &= strLines(intLine).TrimEnd(Chr(9)) & Chr(9)
                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            strError = MODULENAME & "." & strFunction & " called from " & strCalledFrom & ": " & ex.Message & vbCrLf & strError
            Return False
        End Try
    End Function

    Public Function InUseFileCreate(ByVal strCalledFrom As String) As Boolean
        ' The marker holds the time it was last written.
        Try
            ' CStr(Now) uses the current culture's date format, so a reader in the same culture
            ' can parse it back with IsDate.
            File.WriteAllText(strCurrentDirectory & IN_USE_FILE, CStr(Now))
            Return True
        Catch ex As Exception
            strError = MODULENAME & ".InUseFileCreate called from " & strCalledFrom & ": " & ex.Message & vbCrLf & strError
            Return False
        End Try
    End Function

    Public Function InUseFileDelete(ByVal strCalledFrom As String) As Boolean
        Try
            ' An absent marker counts as success, so deleting twice does no harm.
            If File.Exists(strCurrentDirectory & IN_USE_FILE) Then File.Delete(strCurrentDirectory & IN_USE_FILE)
            Return True
        Catch ex As Exception
            strError = MODULENAME & ".InUseFileDelete called from " & strCalledFrom & ": " & ex.Message & vbCrLf & strError
            Return False
        End Try
    End Function
End Module
