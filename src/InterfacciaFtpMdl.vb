''' <summary>
''' Both subs append the message, prefixed by Now2LogString(), to the same FrmUpLoad.TxtLogLocale
''' box and put the caret at its end, so local and remote entries share one log.
''' </summary>
Module InterfacciaFtpMdl

    Friend Sub FtpLogLocale(ByVal StLog As String)
        With FrmUpLoad.TxtLogLocale
            .AppendText(Now2LogString() & StLog & vbCrLf)
            .SelectionStart = .Text.Length
        End With
    End Sub

    Friend Sub FtpLogRemoto(ByVal StLog As String)
        With FrmUpLoad.TxtLogLocale
            .AppendText(Now2LogString() & StLog & vbCrLf)
            .SelectionStart = .Text.Length
        End With
    End Sub

End Module
