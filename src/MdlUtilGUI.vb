''' <summary>
''' AppDoEvents lets the message loop run at most once every 300 ms, measured with Timer in
''' milliseconds since midnight. AppVersion formats the assembly version as "Major.Minor (Build)".
''' </summary>
Module MdlUtilGUI

    Private Now As Long
    Private Last As Long

    Friend Function AppDoEvents() As Boolean
        Now = CLng(Microsoft.VisualBasic.DateAndTime.Timer * 1000)
        ' The Now < Last test catches midnight, when Timer restarts from zero. Inside this module,
        ' the field Now hides Date.Now.
        If Now - Last > 300 Or Now < Last Then
            Last = Now
            Application.DoEvents()
            Return True
        End If
        Return False
    End Function

    Friend Function AppVersion() As String

        Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & " (" & My.Application.Info.Version.Build & ")"

    End Function

End Module
