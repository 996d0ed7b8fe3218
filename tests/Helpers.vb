Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Reaches the forms' private handlers and fields, as the program's own events do.
Friend Module Helpers
    Private Const ANY_MEMBER As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance

    Friend Function Invoke(ByVal Target As Object, ByVal strName As String, ByVal ParamArray Args() As Object) As Object
        Return Target.GetType().GetMethod(strName, ANY_MEMBER).Invoke(Target, Args)
    End Function

    Friend Function Field(ByVal Target As Object, ByVal strName As String) As Object
        Return Target.GetType().GetField(strName, ANY_MEMBER).GetValue(Target)
    End Function

    ' Mono under Xvfb has no window manager to maximize a form; once the form has been shown,
    ' WindowState then reads back what was set only while Mono counts the form as not yet shown.
    Friend Sub Maximize(ByVal Board As Form)
        GetType(Form).GetField("shown_raised", ANY_MEMBER).SetValue(Board, False)
        Board.WindowState = FormWindowState.Maximized
        Invoke(Board, "frmMain_Resize", Board, EventArgs.Empty)
    End Sub

    ' Waits for the serial port's reader thread, 5 seconds at most.
    Friend Sub WaitFor(ByVal Condition As Func(Of Boolean))
        Dim Deadline As Date = Now.AddSeconds(5)
        While Not Condition() AndAlso Now < Deadline
            Thread.Sleep(20)
        End While
        Thread.Sleep(100)
    End Sub
End Module
