' Stand-in for one member of the Visual Basic runtime: under Mono, Network.DownloadFile with showUI
' True throws NullReferenceException, as its progress dialog's controls are never created. This
' overload hands the download on to the runtime's own DownloadFile without that dialog.
Namespace My

    Partial Friend Class MyComputer

        Public Shadows ReadOnly Property Network As New MyNetwork

    End Class

    Friend Class MyNetwork
        Inherits Microsoft.VisualBasic.Devices.Network

        Public Overloads Sub DownloadFile(ByVal address As String, ByVal destinationFileName As String, ByVal userName As String, ByVal password As String, ByVal showUI As Boolean, ByVal connectionTimeout As Integer, ByVal overwrite As Boolean)
            MyBase.DownloadFile(address, destinationFileName, userName, password, False, connectionTimeout, overwrite)
        End Sub

    End Class

End Namespace
