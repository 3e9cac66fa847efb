''' <summary>
''' Keeps one module-wide queue of error messages and one of warning messages, both held as plain
''' strings. The Append methods add each new message in front of the older ones, so the newest reads
''' first. Get returns the text and leaves it in place, while GetAndReset and the Show functions
''' clear it after reading, so a message reaches only one dialog. The socket helpers append to the
''' error queue when a send or receive fails.
''' </summary>
Module MdlErrore
    Private StErrore As String = ""
    Private StWarning As String = ""
    Friend Sub AppendErrore(ByVal CurrStErrore As String)
        ' Each message gets Chr(149) and a space in front and CR LF after it.
        StErrore = Chr(149) & " " & CurrStErrore & vbCrLf & StErrore
    End Sub

    'Verifica se ci sono stati errori
    Friend Function HasErrors() As Boolean
        Return StErrore <> ""
    End Function

    Friend Function GetErrore() As String
        Return StErrore

    End Function

    Friend Function GetAndResetErrore() As String
        GetAndResetErrore = StErrore

        StErrore = ""
    End Function

    Friend Sub AppendWarning(ByVal CurrStWarning As String)
        StWarning = Chr(149) & " " & CurrStWarning & vbCrLf & StWarning
    End Sub

    'Verifica se ci sono stati messaggi nella coda
    Friend Function HasWarning() As Boolean
        Return StWarning <> ""
    End Function

    Friend Function GetWarning() As String
        Return StWarning

    End Function

    Friend Function GetAndResetWarning() As String
        GetAndResetWarning = StWarning
        StWarning = ""
    End Function

    Friend Sub ClearAllError()
        StErrore = ""
        StWarning = ""

    End Sub

    Friend Function ShowErrors(ByVal Descrizione As String) As Boolean

        If HasErrors() Then
            ' GetAndResetErrore runs while the arguments are built, so the queue is already empty
            ' when the box appears. The True result lets callers stop what they were doing.
            MessageBox.Show(Descrizione & vbCrLf & GetAndResetErrore(), "Errore", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return True
        End If
        Return False
    End Function

    Friend Function ShowWarnings(ByVal Descrizione As String) As Boolean
        If HasWarning() Then
            MessageBox.Show(Descrizione & vbCrLf & GetAndResetWarning(), "Informazioni", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return True
        End If
        Return False
    End Function

End Module
