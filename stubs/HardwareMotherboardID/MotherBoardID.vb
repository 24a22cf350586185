' Replacement for the outside HardwareMotherboardID library, which can't be had here: only the
' call that Trial and register make. The board's serial comes from Linux's DMI data where it can
' be read, else from this machine's id.
Namespace nsMotherBoardID
    Public Class MotherBoardID
        Public Shared Function GetMotherBoardID() As String
            For Each source As String In {"/sys/class/dmi/id/board_serial", "/etc/machine-id"}
                Try
                    Dim id As String = IO.File.ReadAllText(source).Trim()
                    If id <> "" Then Return id
                Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
                End Try
            Next
            Return ""
        End Function
    End Class
End Namespace
