Option Strict Off
Option Explicit On

Module modCommon
    Private Const MODULENAME As String = "modCommon"

    ' Errors collect here, newest first; "" when there is none.
    Public strError As String = ""

    Public Function ConvertDateToSeconds(ByVal strCalledFrom As String, ByVal dteDate As Date, ByRef dblSeconds As Double) As Boolean
        ' The seconds, with their fraction, from 1 January 1970 to dteDate.
        Try
            dblSeconds = (dteDate - New Date(1970, 1, 1)).TotalSeconds
            Return True
        Catch ex As Exception
            strError = MODULENAME & ".ConvertDateToSeconds called from " & strCalledFrom & ": " & ex.Message & vbCrLf & strError
            Return False
        End Try
    End Function
End Module
