Imports System.Threading
Imports System.ComponentModel
Imports System.IO
Imports System.Net

Public Class Form1

    Private Port As IXVALIN.ComPort = Nothing
    Private NumberOfMenus As Integer = 0
    Private NumberOfMemory As Integer = 0
    Private isRunning As Boolean = False
    Public AppVersion As String
    Private Delegate Sub ChangeEnabledDelegate(ByVal crtl As Object, ByVal v As Boolean)
    Private Delegate Sub ThreadDoneEventHandler()
    Private Event ThreadDone As ThreadDoneEventHandler
    Private SaveThread As Threading.Thread
    Private RestoreThread As Threading.Thread

    Private Sub ChangeEnableValue(ByVal _control As Object, ByVal v As Boolean)
        If _control IsNot Nothing AndAlso _control.InvokeRequired Then
            _control.Invoke(New ChangeEnabledDelegate(AddressOf ChangeEnableValue), New Object() {_control, v})
        Else
            If _control IsNot Nothing Then _control.enabled = v
        End If
    End Sub

    Private Sub Thread_Done() Handles Me.ThreadDone
        If isRunning = False Then
            ChangeEnableValue(Button1, True)
            ChangeEnableValue(Button2, True)
            ChangeEnableValue(Button3, True)
            ChangeEnableValue(Panel1, True)
            If GetSetting(Application.ProductName, "SerialPort", "Radio", "TS-480").Contains("TS") Then
                ChangeEnableValue(chkHandshake, True)
            Else
                ChangeEnableValue(chkHandshake, False)
            End If
        End If
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        isRunning = False
        Thread.Sleep(200)
        If Port IsNot Nothing Then
            If Port.IsOpen Then
                Port.Close()
            End If
        End If
        Port = Nothing
        If FindRadio.IsBusy Then FindRadio.CancelAsync()
        If AutoUpdateWorker.IsBusy Then AutoUpdateWorker.CancelAsync()
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        AppVersion = Application.ProductVersion.Substring(0, 5)
        Dim ports() As String = IXVALIN.ComPort.OrderedPortNames()
        If ports.Length <> 0 Then
            cmbPort.Items.AddRange(ports)
            cmbPort.SelectedItem = GetSetting(Application.ProductName, "SerialPort", "SerialPort", ports(0))
            cmbPortSpeed.SelectedItem = GetSetting(Application.ProductName, "SerialPort", "SerialPortSpeed", "9600")
        Else
            MsgBox("No Serial Ports detected on computer", MsgBoxStyle.Exclamation, Application.ProductName)
            cmbPort.SelectedIndex = -1
            cmbPortSpeed.SelectedIndex = -1
        End If
        cmbRadio.SelectedItem = GetSetting(Application.ProductName, "SerialPort", "Radio", "TS-480")
        chkHandshake.Checked = GetSetting(Application.ProductName, "SerialPort", "Handshake", False)
        AutoUpdateWorker.RunWorkerAsync()
    End Sub

    Private Sub cmbRadio_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbRadio.SelectedIndexChanged
        SaveSetting(Application.ProductName, "SerialPort", "Radio", cmbRadio.SelectedItem)
        If cmbRadio.SelectedItem.ToString.Contains("TS") Then
            chkHandshake.Enabled = True
        Else
            chkHandshake.Enabled = False
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If FindRadio.IsBusy Then
            FindRadio.CancelAsync()
            Thread.Sleep(100)
        End If
        If isRunning Then
            isRunning = False
            Thread.Sleep(100)
        End If
        Panel1.Enabled = True
        Button1.Enabled = True
        Button2.Enabled = True
        Button3.Enabled = True
        If cmbRadio.SelectedItem.ToString.Contains("TS") Then
            chkHandshake.Enabled = True
        Else
            chkHandshake.Enabled = False
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If FindRadio.IsBusy Then
            FindRadio.CancelAsync()
        End If
        If isRunning Then
            isRunning = False
            Thread.Sleep(100)
        End If
        Application.Exit()
    End Sub

    Private Function ConfirmRadio(ByVal Radio As String, ByVal _id As String) As Boolean
        Try
            If _id.Length > 2 Then
                _id = _id.Substring(2)
                Select Case Radio
                    Case "TS-480"
                        If _id = "020" Then
                            NumberOfMenus = 60
                            NumberOfMemory = 99
                            Return True
                        End If
                    Case "TS-570"
                        If _id = "017" Or _id = "018" Then
                            NumberOfMenus = 51
                            NumberOfMemory = 90
                            Return True
                        End If
                    Case "TS-870"
                        If _id = "015" Then
                            NumberOfMenus = 68
                            NumberOfMemory = 98
                            Return True
                        End If
                    Case "TS-590"
                        If _id = "021" Then
                            NumberOfMenus = 87
                            NumberOfMemory = 99
                            Return True
                        ElseIf _id = "023" Then
                            NumberOfMenus = 99
                            NumberOfMemory = 99
                            Return True
                        End If
                    Case "TS-2000"
                        If _id = "019" Then
                            NumberOfMenus = 62
                            NumberOfMemory = 299
                            Return True
                        End If
                    Case "FT-450"
                        If _id = "0241" Or _id = "0244" Then
                            NumberOfMemory = 99
                            NumberOfMenus = 118
                            Return True
                        End If
                    Case "FT-950"
                        If _id = "0310" Then
                            NumberOfMenus = 118
                            NumberOfMemory = 99
                            Return True
                        End If
                    Case "FT-991"
                        If _id = "0570" Then
                            NumberOfMenus = 151
                            NumberOfMemory = 99
                            Return True
                        ElseIf _id = "0670" Then
                            NumberOfMenus = 154
                            NumberOfMemory = 99
                            Return True
                        End If
                    Case "FT-1200"
                        If _id = "0582" Or _id = "0583" Then
                            NumberOfMemory = 117
                            NumberOfMenus = 196
                            Return True
                        End If
                    Case "FT-2000"
                        If _id = "0251" Or _id = "0252" Then
                            NumberOfMemory = 99
                            NumberOfMenus = 138
                            Return True
                        End If
                    Case "FT-3000"
                        If _id = "0460" Then
                            NumberOfMemory = 99
                            NumberOfMenus = 196
                            Return True
                        End If
                    Case "FT-5000"
                        If _id = "0362" Then
                            NumberOfMenus = 177
                            NumberOfMemory = 99
                            Return True
                        End If
                    Case "FT-9000"
                        If _id = "0102" Or _id = "0103" Or _id = "0105" Then
                            NumberOfMemory = 99
                            NumberOfMenus = 125
                            Return True
                        End If
                    Case Else
                        StatusLabel1.Text = Radio & " didn't identify corrrectly. Radio returned ID : " & _id
                        Return False
                End Select
            End If
        Catch
        End Try
        StatusLabel1.Text = Radio & " didn't identify corrrectly. Radio returned ID : " & _id
        Return False
    End Function

    Private Sub FindRadio_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles FindRadio.DoWork
        Dim i As Integer
        Dim x As Integer
        Dim ID As String
        Dim ports() As String
        Try
            ports = IXVALIN.ComPort.OrderedPortNames
            Port = New IXVALIN.ComPort
            Dim Radio As String = GetSetting(Application.ProductName, "SerialPort", "Radio", "TS-480")
            For i = 0 To ports.Length - 1
                If FindRadio.CancellationPending = True Then
                    Try
                        StatusLabel1.Text = "Canceled"
                    Catch ex As Exception
                    End Try
                    If Port IsNot Nothing Then
                        Port.Close()
                    End If
                    Exit Sub
                End If
                With Port
                    .PortName = ports(i)
                    .ReadTimeout = 1000
                    .WriteTimeout = 1000
                    .Parity = IO.Ports.Parity.None
                    .StopBits = IO.Ports.StopBits.One
                    If Radio.Contains("TS") Then
                        If CBool(GetSetting(Application.ProductName, "SerialPort", "Handshake", False)) = False Then
                            .Handshake = IO.Ports.Handshake.RequestToSend
                        Else
                            .Handshake = IO.Ports.Handshake.None
                        End If
                    Else
                        .Handshake = IO.Ports.Handshake.None
                        Port.RtsEnable = True
                    End If
                    .DiscardNull = False
                    Console.WriteLine("Handshaking = " & .Handshake.ToString)
                End With
                Try
                    If Port IsNot Nothing Then
                        If Not Port.IsOpen Then Port.Open()
                    End If
                Catch ex As Exception
                    StatusLabel1.Text = Port.PortName & " in use."
                    Thread.Sleep(100)
                    Continue For
                End Try
                For x = 0 To cmbPortSpeed.Items.Count - 1
                    If Radio.Contains("FT") Then
                        If Convert.ToInt32(cmbPortSpeed.Items(x).ToString) > 38400 Then Continue For
                    End If
                    If FindRadio.CancellationPending = True Then
                        Port.Close()
                        Try
                            StatusLabel1.Text = "Canceled"
                        Catch ex As Exception
                        End Try
                        Exit Sub
                    End If
                    StatusLabel1.Text = "Searching for " & Radio & " on " & Port.PortName & "  Baud Rate : " & cmbPortSpeed.Items(x).ToString
                    Port.BaudRate = Convert.ToInt32(cmbPortSpeed.Items(x).ToString)
                    Thread.Sleep(50)
                    Port.Send("AI0;AI0;")
                    Thread.Sleep(300)
                    Port.ReadAllBytes()
                    Port.DiscardOutBuffer()
                    Thread.Sleep(300)
                    ID = Port.SendAndReadTo("ID;", ";", 500)
                    If ID.Contains("ID") Then

                        If ConfirmRadio(Radio, ID.TrimEnd(";")) = True Then
                            StatusLabel1.Text = "Radio found on  " & Port.PortName & " at " & Port.BaudRate.ToString
                            SaveSetting(Application.ProductName, "SerialPort", "SerialPort", Port.PortName)
                            SaveSetting(Application.ProductName, "SerialPort", "SerialPortSpeed", Port.BaudRate)
                            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Beep)
                            If Port IsNot Nothing Then Port.Close()
                            Exit Sub
                        Else
                            NumberOfMenus = 0
                        End If
                    End If
                Next
                If Port IsNot Nothing Then
                    If Port.IsOpen Then
                        Port.Close()
                    End If
                End If
            Next
            StatusLabel1.Text = "Radio not found."
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
        Catch
        End Try
        If Port IsNot Nothing Then
            If Port.IsOpen Then
                Port.Close()
            End If
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Not FindRadio.IsBusy Then
            FindRadio.RunWorkerAsync()
            Panel1.Enabled = False
            Panel2.Enabled = False
            Button1.Enabled = False
            chkHandshake.Enabled = False
        End If
    End Sub

    Private Sub FindRadio_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles FindRadio.RunWorkerCompleted
        Try
            Panel1.Enabled = True
            Panel2.Enabled = True
            Button1.Enabled = True
            cmbPort.SelectedItem = GetSetting(Application.ProductName, "SerialPort", "SerialPort", Port.PortName)
            cmbPortSpeed.SelectedItem = GetSetting(Application.ProductName, "SerialPort", "SerialPortSpeed", Port.BaudRate)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SaveRadioThread()
        Port = New IXVALIN.ComPort
        Dim Radio As String = GetSetting(Application.ProductName, "SerialPort", "Radio", "TS-480")
        Dim ID As String
        Dim FILE_NAME As StreamWriter = Nothing
        Try
            With Port
                .PortName = GetSetting(Application.ProductName, "SerialPort", "SerialPort", "")
                .BaudRate = Convert.ToInt32(GetSetting(Application.ProductName, "SerialPort", "SerialPortSpeed", "4800"))
                .ReadTimeout = 1000
                .WriteTimeout = 1000
                .Parity = IO.Ports.Parity.None
                .StopBits = IO.Ports.StopBits.One
                .DiscardNull = False
                If Radio.Contains("TS") Then
                    If CBool(GetSetting(Application.ProductName, "SerialPort", "Handshake", False)) = False Then
                        .Handshake = IO.Ports.Handshake.RequestToSend
                    Else
                        .Handshake = IO.Ports.Handshake.None
                    End If
                Else
                    .Handshake = IO.Ports.Handshake.None
                    Port.RtsEnable = True
                End If
                Console.WriteLine("Handshaking = " & .Handshake.ToString)
            End With
            Try
                If Not Port.IsOpen Then
                    Port.Open()
                End If
            Catch ex As Exception
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
                StatusLabel1.Text = "Serial Port error : " & ex.Message
                isRunning = False
                RaiseEvent ThreadDone()
                Exit Sub
            End Try

            StatusLabel1.Text = "Attempting to communicate with radio."
            Port.Send(";")
            Thread.Sleep(100)
            Port.ReadAllBytes()
            StatusLabel1.Text = "Attempting to communicate with radio.."
            Port.Send("AI0;")
            Thread.Sleep(100)
            Port.ReadAllBytes()

            StatusLabel1.Text = "Attempting to communicate with radio..."
            Port.DiscardOutBuffer()
            ID = Port.SendAndReadTo("ID;", ";", 100)
            StatusLabel1.Text = "Attempting to communicate with radio...."
            If ID.Contains("ID") = False Then
                StatusLabel1.Text = "Radio didn't respond"
                If Port IsNot Nothing Then
                    If Port.IsOpen Then Port.Close()
                End If
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
                isRunning = False
                RaiseEvent ThreadDone()
                Exit Sub
            End If
            If ConfirmRadio(Radio, ID) = False Then
                If Port IsNot Nothing Then
                    If Port.IsOpen Then Port.Close()
                End If
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
                isRunning = False
                RaiseEvent ThreadDone()
                Exit Sub
            End If
            StatusLabel1.Text = "Radio connected."
            Dim SaveFile As New SaveFileDialog
            SaveFile.Filter = "txt files (*.txt)|*.txt"
            SaveFile.DefaultExt = "txt"
            SaveFile.OverwritePrompt = True
            SaveFile.FileName = Radio & " " & Now.ToString(New Globalization.CultureInfo("en-US")).Replace("/", ".").Replace(":", ".") & ".txt"
            SaveFile.Title = Application.ProductName
            SaveFile.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            If SaveFile.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                isRunning = False
                StatusLabel1.Text = "Canceled"
                Port.Close()
                RaiseEvent ThreadDone()
                Exit Sub
            End If
            'Begins the file save
            If File.Exists(SaveFile.FileName) Then
                File.Delete(SaveFile.FileName)
            End If
            FILE_NAME = New StreamWriter(SaveFile.FileName, False)
            FILE_NAME.WriteLine(";RenriRex Menu Saver")
            FILE_NAME.WriteLine(";Do not edit this file!")
            FILE_NAME.WriteLine(";Date : " & Now.ToLocalTime.ToString.Replace("/", "."))
            FILE_NAME.WriteLine(";Radio Type : " & Radio)
            Select Case True
                Case Radio.Contains("FT")
                    For i = 1 To NumberOfMenus
                        If isRunning = False Then Exit For
                        ID = Port.SendAndReadTo("EX" & i.ToString.PadLeft(3, "0") & ";", ";", 300, True)
                        FILE_NAME.WriteLine("Menu " & i.ToString.PadLeft(3, "0") & "," & ID)
                        StatusLabel1.Text = "Reading menu : " & i.ToString & "  Data : " & ID
                    Next
                    For i = 1 To NumberOfMemory
                        If isRunning = False Then Exit For
                        ID = Port.SendAndReadTo("MC" & i.ToString.PadLeft(3, "0") & ";", ";", 300, True)
                        If Not ID.Contains("?") Then
                            ID = Port.SendAndReadTo("MR" & i.ToString.PadLeft(3, "0") & ";", ";", 300, True)
                        End If
                        FILE_NAME.WriteLine("Memory " & i.ToString.PadLeft(3, "0") & "," & ID)
                        StatusLabel1.Text = "Reading Memory : " & i.ToString & "  Data : " & ID
                    Next
                Case Radio.Contains("TS")
                    Select Case True
                        Case Radio.Contains("480"), Radio.Contains("590")
                            Dim TEMP1 As String = Port.SendAndReadTo("MF;", ";")
                            Port.Send("MF0;")
                            Thread.Sleep(100)
                            For i = 0 To NumberOfMenus
                                If isRunning = False Then Exit For
                                ID = Port.SendAndReadTo("EX" & i.ToString.PadLeft(3, "0") & "0000;", ";", 300, True)
                                FILE_NAME.WriteLine("Menu A" & i.ToString.PadLeft(3, "0") & "," & ID)
                                StatusLabel1.Text = "Reading Menu A : " & i.ToString & "  Data : " & ID
                            Next
                            Port.Send("MF1;")
                            Thread.Sleep(100)
                            For i = 0 To NumberOfMenus
                                If isRunning = False Then Exit For
                                ID = Port.SendAndReadTo("EX" & i.ToString.PadLeft(3, "0") & "0000;", ";", 300, True)
                                FILE_NAME.WriteLine("Menu B" & i.ToString.PadLeft(3, "0") & "," & ID)
                                StatusLabel1.Text = "Reading Menu B : " & i.ToString & "  Data : " & ID
                            Next
                            Port.Send(TEMP1 & ";")
                            Thread.Sleep(100)
                            For i = 0 To NumberOfMemory
                                If isRunning = False Then Exit For
                                ID = Port.SendAndReadTo("MC0" & i.ToString.PadLeft(2, "0") & ";", ";", 300, True)
                                If Not ID.Contains("?") Then
                                    ID = Port.SendAndReadTo("MR00" & i.ToString.PadLeft(2, "0") & ";", ";", 300, True)
                                End If
                                FILE_NAME.WriteLine("Memory " & i.ToString.PadLeft(2, "0") & "," & ID)
                                StatusLabel1.Text = "Reading Memory : " & i.ToString & "  Data : " & ID
                            Next
                        Case Radio.Contains("570"), Radio.Contains("870")
                            For i = 0 To NumberOfMenus
                                If isRunning = False Then Exit For
                                ID = Port.SendAndReadTo("EX" & i.ToString.PadLeft(3, "0") & ";", ";", 300, True)
                                FILE_NAME.WriteLine("Menu " & i.ToString.PadLeft(3, "0") & "," & ID)
                                StatusLabel1.Text = "Reading Menu : " & i.ToString & "  Data : " & ID
                            Next
                            For i = 0 To NumberOfMemory
                                If isRunning = False Then Exit For
                                ID = Port.SendAndReadTo("MC " & i.ToString.PadLeft(2, "0") & ";", ";", 300, True)
                                If Not ID.Contains("?") Then
                                    ID = Port.SendAndReadTo("MR00" & i.ToString.PadLeft(2, "0") & ";", ";", 300, True)
                                End If
                                FILE_NAME.WriteLine("Memory  " & i.ToString.PadLeft(2, "0") & "," & ID)
                                StatusLabel1.Text = "Reading Memory : " & i.ToString & "  Data : " & ID
                            Next
                        Case Radio.Contains("2000")
                            Dim TEMP1 As String = Port.SendAndReadTo("MF;", ";")
                            Port.Send("MF0;")
                            For i = 0 To NumberOfMenus
                                If isRunning = False Then Exit For
                                Select Case i
                                    Case 6
                                        ReadKenwoodSub(i, 2, FILE_NAME, "A")
                                    Case 19
                                        ReadKenwoodSub(i, 2, FILE_NAME, "A")
                                    Case 28
                                        ReadKenwoodSub(i, 5, FILE_NAME, "A")
                                    Case 29
                                        ReadKenwoodSub(i, 2, FILE_NAME, "A")
                                    Case 45
                                        ReadKenwoodSub(i, 4, FILE_NAME, "A")
                                    Case 49
                                        ReadKenwoodSub(i, 2, FILE_NAME, "A")
                                    Case 50
                                        ReadKenwoodSub(i, 6, FILE_NAME, "A")
                                    Case 51
                                        ReadKenwoodSub(i, 5, FILE_NAME, "A")
                                    Case 61
                                        ReadKenwoodSub(i, 5, FILE_NAME, "A")
                                    Case 62
                                        ReadKenwoodSub(i, 5, FILE_NAME, "A")
                                    Case Else
                                        ID = Port.SendAndReadTo("EX" & i.ToString.PadLeft(3, "0") & "0000;", ";", 300, True)
                                        FILE_NAME.WriteLine("Menu A " & i.ToString.PadLeft(3, "0") & "," & ID)
                                        StatusLabel1.Text = "Reading Menu A :" & i.ToString & "  Data : " & ID
                                End Select
                            Next
                            Port.Send("MF1;")
                            For i = 0 To NumberOfMenus
                                If isRunning = False Then Exit For
                                Select Case i
                                    Case 6
                                        ReadKenwoodSub(i, 2, FILE_NAME, "B")
                                    Case 19
                                        ReadKenwoodSub(i, 2, FILE_NAME, "B")
                                    Case 28
                                        ReadKenwoodSub(i, 5, FILE_NAME, "B")
                                    Case 29
                                        ReadKenwoodSub(i, 2, FILE_NAME, "B")
                                    Case 45
                                        ReadKenwoodSub(i, 4, FILE_NAME, "B")
                                    Case 49
                                        ReadKenwoodSub(i, 2, FILE_NAME, "B")
                                    Case 50
                                        ReadKenwoodSub(i, 6, FILE_NAME, "B")
                                    Case 51
                                        ReadKenwoodSub(i, 5, FILE_NAME, "B")
                                    Case 61
                                        ReadKenwoodSub(i, 5, FILE_NAME, "B")
                                    Case 62
                                        ReadKenwoodSub(i, 5, FILE_NAME, "B")
                                    Case Else
                                        ID = Port.SendAndReadTo("EX" & i.ToString.PadLeft(3, "0") & "0000;", ";", 300, True)
                                        FILE_NAME.WriteLine("Menu B " & i.ToString.PadLeft(3, "0") & "," & ID)
                                        StatusLabel1.Text = "Reading Menu B :" & i.ToString & "  Data :" & ID
                                End Select
                            Next
                            Port.Send(TEMP1 & ";")
                            For i = 0 To NumberOfMemory
                                If isRunning = False Then Exit For
                                ID = Port.SendAndReadTo("MR" & i.ToString.PadLeft(4, "0") & ";", ";", 300, True)
                                FILE_NAME.WriteLine("Memory :" & i.ToString.PadLeft(4, "0") & "," & ID)
                                StatusLabel1.Text = "Reading Memory :" & i.ToString & "  Data : " & ID
                            Next
                    End Select
            End Select
            If isRunning = False Then
                StatusLabel1.Text = "Canceled"
            Else
                StatusLabel1.Text = "Done"
            End If
        Catch ex As Exception
            StatusLabel1.Text = "Exception : " & ex.Message
        End Try
        If FILE_NAME IsNot Nothing Then
            FILE_NAME.Close()
        End If
        If Port IsNot Nothing Then
            If Port.IsOpen Then
                Port.Close()
            End If
        End If
        isRunning = False
        RaiseEvent ThreadDone()
    End Sub

    Private Sub ReadKenwoodSub(ByVal i As Integer, ByVal _count As Integer, ByRef sw As StreamWriter, ByVal _menu As String)
        For x = 1 To _count
            Dim ID As String = Port.SendAndReadTo("EX" & i.ToString.PadLeft(3, "0") & "0" & x.ToString & "00;", ";", 300, True)
            sw.WriteLine("Menu " & _menu & " " & i.ToString.PadLeft(3, "0") & " Sub: " & x.ToString & "," & ID)
            StatusLabel1.Text = "Reading Menu " & _menu & " :" & i.ToString & " Sub Menu :" & x.ToString & "  Data : " & ID
        Next
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        SaveThread = New Thread(AddressOf SaveRadioThread)
        SaveThread.Name = "SAVETHREAD"
        SaveThread.Priority = ThreadPriority.Normal
        SaveThread.IsBackground = True
        SaveThread.SetApartmentState(ApartmentState.STA)
        isRunning = True
        Button1.Enabled = False
        Button2.Enabled = False
        Button3.Enabled = False
        Panel1.Enabled = False
        chkHandshake.Enabled = False
        SaveThread.Start()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        RestoreThread = New Thread(AddressOf RestoreRadioThread)
        RestoreThread.Priority = ThreadPriority.Normal
        RestoreThread.IsBackground = True
        RestoreThread.Name = "SAVETHREAD"
        RestoreThread.SetApartmentState(Threading.ApartmentState.STA)
        isRunning = True
        Button1.Enabled = False
        Button2.Enabled = False
        Button3.Enabled = False
        Panel1.Enabled = False
        chkHandshake.Enabled = False
        RestoreThread.Start()
    End Sub

    Private Sub cmbPort_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPort.SelectedIndexChanged
        SaveSetting(Application.ProductName, "SerialPort", "SerialPort", cmbPort.SelectedItem)
    End Sub

    Private Sub cmbPortSpeed_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPortSpeed.SelectedIndexChanged
        SaveSetting(Application.ProductName, "SerialPort", "SerialPortSpeed", cmbPortSpeed.SelectedItem)
    End Sub

    Private Sub RestoreRadioThread()
        Port = New IXVALIN.ComPort
        Dim Radio As String = GetSetting(Application.ProductName, "SerialPort", "Radio", "TS-480")
        Dim ID As String
        Dim FILE_NAME As StreamReader = Nothing
        Try
            With Port
                .PortName = GetSetting(Application.ProductName, "SerialPort", "SerialPort", "")
                .BaudRate = Convert.ToInt32(GetSetting(Application.ProductName, "SerialPort", "SerialPortSpeed", "4800"))
                .ReadTimeout = 1000
                .WriteTimeout = 1000
                .Parity = IO.Ports.Parity.None
                .StopBits = IO.Ports.StopBits.One
                If Radio.Contains("TS") Then
                    If CBool(GetSetting(Application.ProductName, "SerialPort", "Handshake", False)) = False Then
                        .Handshake = IO.Ports.Handshake.RequestToSend
                    Else
                        .Handshake = IO.Ports.Handshake.None
                    End If
                Else
                    .Handshake = IO.Ports.Handshake.None
                    Port.RtsEnable = True
                End If
                .DiscardNull = False
                Console.WriteLine("Handshaking = " & .Handshake.ToString)
            End With
            Try
                If Not Port.IsOpen Then Port.Open()
            Catch ex As Exception
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
                StatusLabel1.Text = "Serial Port error : " & ex.Message
                isRunning = False
                RaiseEvent ThreadDone()
                Exit Sub
            End Try
            StatusLabel1.Text = "Attempting to communicate with radio."
            Port.Send(";")
            Thread.Sleep(100)
            StatusLabel1.Text = "Attempting to communicate with radio.."
            Port.ReadAllBytes()
            Port.Send("AI0;")
            Thread.Sleep(100)
            StatusLabel1.Text = "Attempting to communicate with radio..."
            Port.ReadAllBytes()
            Port.DiscardOutBuffer()
            StatusLabel1.Text = "Attempting to communicate with radio...."
            ID = Port.SendAndReadTo("ID;", ";", 100)
            StatusLabel1.Text = "Attempting to communicate with radio....."
            If ID.Contains("ID") = False Then
                StatusLabel1.Text = "Radio didn't respond"
                If Port IsNot Nothing Then
                    If Port.IsOpen Then Port.Close()
                End If
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
                isRunning = False
                RaiseEvent ThreadDone()
                Exit Sub
            End If
            If ConfirmRadio(Radio, ID) = False Then
                If Port IsNot Nothing Then
                    If Port.IsOpen Then Port.Close()
                End If
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
                isRunning = False
                RaiseEvent ThreadDone()
                Exit Sub
            End If
            Dim LoadFile As New OpenFileDialog
            Dim line As String
            LoadFile.Filter = "Text files (*.txt)|*.txt"
            LoadFile.DefaultExt = "txt"
            LoadFile.CheckFileExists = True
            LoadFile.Title = Application.ProductName
            LoadFile.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            If LoadFile.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                StatusLabel1.Text = "Canceled"
                If Port IsNot Nothing Then
                    If Port.IsOpen Then Port.Close()
                End If
                isRunning = False
                RaiseEvent ThreadDone()
                Exit Sub
            End If
            FILE_NAME = New StreamReader(LoadFile.FileName)
            Dim Go As Boolean = False
            Do
                line = FILE_NAME.ReadLine
                If line.Contains("Radio") AndAlso line.Contains(Radio) Then Go = True
            Loop While line.StartsWith(";") Or line = "" And Not FILE_NAME.Peek = -1
            If Go = False Then
                My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
                StatusLabel1.Text = "File does not appear to be a valid file."
                If Port IsNot Nothing Then
                    If Port.IsOpen Then Port.Close()
                End If
                isRunning = False
                FILE_NAME.Close()
                RaiseEvent ThreadDone()
                Exit Sub
            End If
            Dim files() As String
            Dim TEMP1 As String
            Select Case True 'Determines radio class
                Case Radio.Contains("FT")
                    Do While line IsNot Nothing AndAlso isRunning = True
                        If line.Contains("Memory") Then Exit Do
                        files = line.Split(",")
                        Port.Send(files(1))
                        Thread.Sleep(100)
                        line = FILE_NAME.ReadLine
                        StatusLabel1.Text = "Writing : " & files(0) & " Data : " & files(1)

                    Loop
                    Do While line IsNot Nothing AndAlso isRunning = True
                        files = line.Split(",")
                        files(1) = files(1).Replace("MR", "MW")
                        If Not files(1).Contains("?") Then
                            Port.Send(files(1))
                            StatusLabel1.Text = "Writing : " & files(0) & " Data : " & files(1)
                        Else
                            StatusLabel1.Text = "Memory : " & files(0).Replace("Memory", "") & " Empty"
                        End If
                        Thread.Sleep(100)
                        line = FILE_NAME.ReadLine
                    Loop
                Case Radio.Contains("TS")
                    Select Case True 'Determines the sub radios in the class.
                        Case Radio.Contains("480"), Radio.Contains("590")
                            TEMP1 = Port.SendAndReadTo("MF;", ";")
                            Port.Send("MF0;")
                            Thread.Sleep(100)
                            Do While line IsNot Nothing AndAlso isRunning = True
                                If line.Contains("Menu A") = False Then Exit Do
                                files = line.Split(",")
                                Port.Send(files(1))
                                Thread.Sleep(100)
                                line = FILE_NAME.ReadLine
                                StatusLabel1.Text = "Writing Menu A : " & files(0) & " Data : " & files(1)
                            Loop
                            Port.Send("MF1;")
                            Thread.Sleep(100)
                            Do While line IsNot Nothing AndAlso isRunning = True
                                If line.Contains("Menu B") = False Then Exit Do
                                files = line.Split(",")
                                Port.Send(files(1))
                                Thread.Sleep(100)
                                line = FILE_NAME.ReadLine
                                StatusLabel1.Text = "Writing Menu B : " & files(0) & " Data : " & files(1)
                            Loop
                            Port.Send(TEMP1 & ";")
                            Thread.Sleep(100)
                            Do While line IsNot Nothing AndAlso isRunning = True
                                files = line.Split(",")
                                files(1) = files(1).Replace("MR", "MW")
                                If Not files(1).Contains("?") Then
                                    Port.Send(files(1))
                                    StatusLabel1.Text = "Writing : " & files(0) & " Data : " & files(1)
                                Else
                                    StatusLabel1.Text = "Memory : " & files(0).Replace("Memory", "") & " Empty"
                                End If
                                Thread.Sleep(100)
                                line = FILE_NAME.ReadLine
                            Loop
                        Case Radio.Contains("570"), Radio.Contains("870")
                            Do While line IsNot Nothing AndAlso isRunning = True
                                If line.Contains("Memory") Then Exit Do
                                files = line.Split(",")
                                Port.Send(files(1))
                                Thread.Sleep(100)
                                line = FILE_NAME.ReadLine
                                StatusLabel1.Text = "Writing Menu : " & files(0) & " Data : " & files(1)
                            Loop
                            Do While line IsNot Nothing AndAlso isRunning = True
                                files = line.Split(",")
                                files(1) = files(1).Replace("MR", "MW")
                                If Not files(1).Contains("?") Then
                                    Port.Send(files(1))
                                    StatusLabel1.Text = "Writing : " & files(0) & " Data : " & files(1)
                                Else
                                    StatusLabel1.Text = "Memory : " & files(0).Replace("Memory", "") & " Empty"
                                End If
                                Thread.Sleep(100)
                                line = FILE_NAME.ReadLine
                            Loop
                        Case Radio.Contains("2000")
                            Dim TEMP As String
                            TEMP = Port.SendAndReadTo("MF;", ";")
                            Port.Send("MF0;")
                            Thread.Sleep(100)
                            Do While line IsNot Nothing AndAlso isRunning = True
                                If line.Contains("Menu A") = False Then Exit Do
                                files = line.Split(",")
                                Port.Send(files(1))
                                Thread.Sleep(100)
                                line = FILE_NAME.ReadLine
                                StatusLabel1.Text = "Writing Menu : " & files(0) & " Data : " & files(1)
                            Loop
                            Port.Send("MF1;")
                            Thread.Sleep(100)
                            Do While line IsNot Nothing AndAlso isRunning = True
                                If line.Contains("Menu B") = False Then Exit Do
                                files = line.Split(",")
                                Port.Send(files(1))
                                Thread.Sleep(100)
                                line = FILE_NAME.ReadLine
                                StatusLabel1.Text = "Writing Menu : " & files(0) & " Data : " & files(1)
                            Loop
                            Port.Send(TEMP & ";")
                            Do While line IsNot Nothing AndAlso isRunning = True
                                files = line.Split(",")
                                files(1) = files(1).Replace("MR", "MW")
                                If Not files(1).Contains("?") Then
                                    Port.Send(files(1))
                                    StatusLabel1.Text = "Writing : " & files(0) & " Data : " & files(1)
                                Else
                                    StatusLabel1.Text = "Memory : " & files(0).Replace("Memory", "") & " Empty"
                                End If
                                Thread.Sleep(100)
                                line = FILE_NAME.ReadLine
                            Loop
                    End Select
            End Select
            If isRunning = False Then
                StatusLabel1.Text = "Canceled"
            Else
                StatusLabel1.Text = "Done"
            End If
        Catch ex As Exception
            StatusLabel1.Text = "Exception : " & ex.Message
        End Try
        If FILE_NAME IsNot Nothing Then
            FILE_NAME.Close()
            FILE_NAME = Nothing
        End If
        If Port IsNot Nothing Then
            If Port.IsOpen Then
                Port.Close()
            End If
        End If
        isRunning = False
        RaiseEvent ThreadDone()
    End Sub

    Private Sub Form1_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        StatusLabel1.Text = "Ready"
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        frmAbout.ShowDialog()
    End Sub

    Private Sub CheckForUpdatesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckForUpdatesToolStripMenuItem.Click
        Dim ResponseStream As IO.Stream
        Dim VersionFile As String
        Try
            Cursor.Current = Cursors.WaitCursor
            ResponseStream = WebRequest.Create("http://www.romacsoftware.example/menumanager/managerversion.txt").GetResponse.GetResponseStream 'Get ResponseStream object
            Dim s_r As New IO.StreamReader(ResponseStream) ' burn ResponseStream to StreamReader
            VersionFile = s_r.ReadToEnd 'Read to end
            s_r.Close() 'Close 
            ResponseStream.Close()
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MsgBox("Error Obtaining Version from Web", MsgBoxStyle.Information, Application.ProductName)
            Exit Sub
        End Try
        Dim lines() As String
        If VersionFile.Length > 0 And VersionFile.Contains(",") And Not VersionFile.StartsWith("<") AndAlso Split(VersionFile, ",")(1).Trim.StartsWith("http://www.romacsoftware.example/", StringComparison.OrdinalIgnoreCase) Then
            lines = Split(VersionFile, ",")
        Else
            MsgBox("Read invalid data from website.", MsgBoxStyle.Exclamation, Application.ProductName)
            Exit Sub
        End If
        Dim INETVersion As Integer = Convert.ToInt32(lines(0).Replace(".", ""))
        Dim CurrentVersion As Integer = Convert.ToInt32(Application.ProductVersion.Substring(0, 5).Replace(".", ""))
        If INETVersion > CurrentVersion Then 'there is a newer version.
            If MsgBox("Version '" & lines(0) & "' is available. Download ?", MsgBoxStyle.Information + MsgBoxStyle.YesNo, Application.ProductName) = MsgBoxResult.Yes Then
                Dim SavePath As String
                Try
                    If Not My.Computer.FileSystem.DirectoryExists(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Downloads") Then
                        My.Computer.FileSystem.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Downloads")
                    End If
                Catch ex As Exception
                    MsgBox("Error Finding/Creating Downloads Folder" & Chr(13) & Chr(13) & ex.Message & Chr(13) & Chr(13) & "Please visit the website to download the new version.", MsgBoxStyle.OkOnly, Application.ProductName)
                    Exit Sub
                End Try
                SavePath = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Downloads\" & "SetupRenriRexMenuManagerV" & lines(0).Trim & ".exe"
                Try
                    My.Computer.Network.DownloadFile(lines(1), SavePath, "", "", True, 10000, True)
                Catch ex As Exception
                    MsgBox("Network Error : " & ex.Message, MsgBoxStyle.Information, Application.ProductName)
                    Exit Sub
                End Try
                If My.Computer.FileSystem.FileExists(SavePath) Then
                    Try
                        Process.Start(SavePath)
                        Me.Button4.PerformClick()
                    Catch ex As Exception
                        End
                    End Try
                Else
                    MsgBox("Error downloading file.", MsgBoxStyle.Information, Application.ProductName)
                    Exit Sub
                End If
            End If
        Else
            MsgBox("Your software is up to date.", MsgBoxStyle.Information, Application.ProductName)
        End If

    End Sub

    Private Sub DonateToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DonateToolStripMenuItem.Click
        Try
            Process.Start("http://www.romacsoftware.example/MenuManager/FullMenuManager.aspx")
        Catch ex As Exception
            MsgBox("Unable to start default web browser." & vbCr & vbCr & _
                   "You may go to the website select Menu Manager" & vbCr & vbCr & "Error Message : " & ex.Message, MsgBoxStyle.Information, Application.ProductName)
        End Try
    End Sub

    Private Sub EmailRenriRexSoftwareToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EmailRenriRexSoftwareToolStripMenuItem.Click
        Try
            Process.Start("http://www.romacsoftware.example/sendemail/contactform.aspx")
        Catch ex As Exception
            MsgBox("Unable to start default web browser." & vbCr & vbCr & _
                   "There is an email link on the website." & vbCr & vbCr & "Error Message : " & ex.Message, MsgBoxStyle.Information, Application.ProductName)
        End Try
    End Sub

    Private Sub AutoUpdateWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles AutoUpdateWorker.DoWork
        Dim ResponseStream As IO.Stream
        Dim VersionFile As String
        Try
            ResponseStream = WebRequest.Create("http://www.romacsoftware.example/menumanager/managerversion.txt").GetResponse.GetResponseStream 'Get ResponseStream object
            Dim s_r As New IO.StreamReader(ResponseStream) ' burn ResponseStream to StreamReader
            VersionFile = s_r.ReadToEnd 'Read to end
            s_r.Close() 'Close 
            ResponseStream.Close()
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            Exit Sub
        End Try
        Dim lines() As String
        If VersionFile.Length > 0 And VersionFile.Contains(",") And Not VersionFile.StartsWith("<") AndAlso Split(VersionFile, ",")(1).Trim.StartsWith("http://www.romacsoftware.example/", StringComparison.OrdinalIgnoreCase) Then
            lines = Split(VersionFile, ",")
            Dim INETVersion As Integer = Convert.ToInt32(lines(0).Replace(".", ""))
            Dim CurrentVersion As Integer = Convert.ToInt32(Application.ProductVersion.Substring(0, 5).Replace(".", ""))
            If INETVersion > CurrentVersion Then 'there is a newer version.
                If MsgBox("Version '" & lines(0) & "' is available. Download ?", MsgBoxStyle.Information + MsgBoxStyle.YesNo, Application.ProductName) = MsgBoxResult.Yes Then
                    Dim SavePath As String
                    Try
                        If Not My.Computer.FileSystem.DirectoryExists(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Downloads") Then
                            My.Computer.FileSystem.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Downloads")
                        End If
                    Catch ex As Exception
                        MsgBox("Error Finding/Creating Downloads Folder" & Chr(13) & Chr(13) & ex.Message & Chr(13) & Chr(13) & "Please visit the website to download the new version.", MsgBoxStyle.OkOnly, Application.ProductName)
                        Exit Sub
                    End Try
                    SavePath = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Downloads\" & "SetupRenriRexMenuManagerV" & lines(0).Trim & ".exe"
                    Try
                        My.Computer.Network.DownloadFile(lines(1), SavePath, "", "", True, 10000, True)
                    Catch ex As Exception
                        MsgBox("Network Error : " & ex.Message, MsgBoxStyle.Information, Application.ProductName)
                        Exit Sub
                    End Try
                    If My.Computer.FileSystem.FileExists(SavePath) Then
                        Try
                            Process.Start(SavePath)
                            Me.Button4.PerformClick()
                        Catch ex As Exception
                            End
                        End Try
                    Else
                        MsgBox("Error downloading file.", MsgBoxStyle.Information, Application.ProductName)
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub chkHandshake_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHandshake.CheckedChanged
        SaveSetting(Application.ProductName, "SerialPort", "Handshake", chkHandshake.Checked)
    End Sub

End Class
