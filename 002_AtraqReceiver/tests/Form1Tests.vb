Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms

' Form1 as the program makes and loads it, on a UI thread of its own, shared by the tests below. It
' is never closed: its Yes on closing ends the process, so those paths run in a child process.
Public Class ReceiverFixture
    Public Form As Form1

    Public Sub New()
        File.Delete(Path.Combine(Application.StartupPath, "ConnectInfo.txt"))
        Dim shown As New ManualResetEvent(False)
        Dim ui As New Thread(Sub()
                                 Form = New Form1()
                                 AddHandler Form.Shown, Sub() shown.Set()
                                 Application.Run(Form)
                             End Sub)
        ui.IsBackground = True
        ui.Start()
        shown.WaitOne(30000)
    End Sub
End Class

' Panels and the A-Traq central are played by TcpClients on 127.0.0.1, the user by xdotool.
Public Class Form1Tests
    Implements IClassFixture(Of ReceiverFixture)

    Const Valid As String = "1234" & "1234181130010150" & "04260?08"
    Const Frame As String = "501100 181234E13001015" & ChrW(20)
    ReadOnly Form As Form1
    ReadOnly Info As String = Path.Combine(Application.StartupPath, "ConnectInfo.txt")

    Public Sub New(ByVal fixture As ReceiverFixture)
        Form = fixture.Form
    End Sub

    <Fact>
    Public Sub StartWritesPortsShowsHostAndListens()
        Assert.Equal({"1025", "3333"}, File.ReadAllLines(Info))
        Assert.Equal(Dns.GetHostName(), Ui(Function() Form.TextBox2.Text))
        Assert.Equal("127.0.0.1", Ui(Function() Form.TextBox3.Text))
        Assert.Equal("1025", Ui(Function() Form.TextBox14.Text))
        Assert.Equal("3333", Ui(Function() Form.TextBox1.Text))
        Assert.Equal("Açık", Ui(Function() Form.TextBox5.Text))
        Using New TcpClient("127.0.0.1", 3333)
        End Using
    End Sub

    <Fact>
    Public Sub ValidPanelMessagesAreEchoedAndListed()
        Dim rows As Integer = RowCount()
        Assert.Equal(Valid, Panel(Valid))
        ' A second message before Timer1's next tick, with a letter where the qualifier digit goes.
        Dim lettered As String = "1234" & "123418A130010150" & "04260?08"
        Assert.Equal(lettered, Panel(lettered))
        WaitFor(Function() Form.DataGridView1.Rows.Count > rows + 1 AndAlso Form.DataGridView1.Rows(rows + 1).Cells(3).Value IsNot Nothing)
        Assert.Equal("127.0.0.1", Cell(rows, 0))
        Assert.Equal("1234181130010150", Cell(rows, 1))
        Assert.StartsWith(Now.ToShortDateString(), Cell(rows, 2))
        Assert.Equal("123418A130010150", Cell(rows + 1, 1))
        Assert.Equal("501100 181234P130010150", Cell(rows + 1, 3))
        Assert.Equal("Toplam Gelen : " & (rows + 2), Ui(Function() Form.Label5.Text))
        ' A central takes the pending rows, so the later tests read only Frame.
        Using New TcpClient("127.0.0.1", 1025)
            WaitFor(Function() Form.DataGridView1.Rows(rows + 1).DefaultCellStyle.BackColor = Color.LightGreen)
        End Using
        WaitFor(Function() Form.TextBox4.Text = "Kapalı")
    End Sub

    <Fact>
    Public Sub PanelMessagesFailingTheRulesGetNoReplyAndAreNotListed()
        Dim rows As Integer = RowCount()
        Assert.Equal("", Panel("1234" & "1234181130010150" & "04260?09"))
        Assert.Equal("", Panel(Valid.Substring(0, 27)))
        Assert.Equal("", Panel("+++"))
        Thread.Sleep(300)
        Assert.Equal(rows, RowCount())
    End Sub

    <Fact>
    Public Sub ListedEventIsForwardedToConnectedCentral()
        Using central As New TcpClient("127.0.0.1", 1025)
            WaitFor(Function() Form.TextBox4.BackColor = Color.DarkGreen)
            Dim rows As Integer = RowCount()
            Panel(Valid)
            Assert.Equal(Frame, ReadFrame(central))
            WaitFor(Function() Form.DataGridView1.Rows.Count > rows AndAlso Form.DataGridView1.Rows(rows).DefaultCellStyle.BackColor = Color.LightGreen)
        End Using
        WaitFor(Function() Form.TextBox4.Text = "Kapalı")
    End Sub

    <Fact>
    Public Sub EventListedWithoutCentralReachesCentralThatConnectsLater()
        WaitFor(Function() Form.TextBox4.Text = "Kapalı")
        Dim rows As Integer = RowCount()
        Panel(Valid)
        WaitFor(Function() Form.DataGridView1.Rows.Count > rows AndAlso Form.DataGridView1.Rows(rows).DefaultCellStyle.BackColor = Color.LightPink)
        ' The link has dropped but the status is still green, as before a tick shows it: the write
        ' fails, and the row stays pending through Timer2's next resend.
        Form.Invoke(New Action(Sub() Form.TextBox4.BackColor = Color.DarkGreen))
        Panel(Valid)
        WaitFor(Function() Form.DataGridView1.Rows.Count > rows + 1 AndAlso Form.DataGridView1.Rows(rows + 1).DefaultCellStyle.BackColor = Color.LightPink)
        Thread.Sleep(5500)
        Assert.Equal(Color.LightPink, Ui(Function() Form.DataGridView1.Rows(rows + 1).DefaultCellStyle.BackColor))
        Using central As New TcpClient("127.0.0.1", 1025)
            Assert.Equal(Frame, ReadFrame(central))
            WaitFor(Function() Form.DataGridView1.Rows(rows + 1).DefaultCellStyle.BackColor = Color.LightGreen)
        End Using
        WaitFor(Function() Form.TextBox4.Text = "Kapalı")
    End Sub

    <Fact>
    Public Sub LinkStatusFollowsCentralConnection()
        Using New TcpClient("127.0.0.1", 1025)
            WaitFor(Function() Form.TextBox4.Text = "Açık" AndAlso Form.TextBox4.BackColor = Color.DarkGreen)
        End Using
        WaitFor(Function() Form.TextBox4.Text = "Kapalı" AndAlso Form.TextBox4.BackColor = Color.Maroon)
    End Sub

    <Fact>
    Public Sub YenileReadsPortsFromFileAgain()
        Try
            File.WriteAllLines(Info, {"2025", "4333"})
            Form.Invoke(New Action(Sub() Form.Button1.PerformClick()))
            Assert.Equal("2025", Ui(Function() Form.TextBox14.Text))
            Assert.Equal("4333", Ui(Function() Form.TextBox1.Text))
        Finally
            File.WriteAllLines(Info, {"1025", "3333"})
            Form.Invoke(New Action(Sub() Form.Button1.PerformClick()))
        End Try
    End Sub

    <Fact>
    Public Sub PortBoxTakesDigitsAndBackspaceOnly()
        Try
            Form.Invoke(New Action(Sub()
                                       Form.TextBox14.Focus()
                                       Form.TextBox14.Clear()
                                   End Sub))
            Xdotool(Search & " windowactivate --sync type 4a-5")
            Xdotool("key BackSpace")
            Xdotool("type 67")
            WaitFor(Function() Form.TextBox14.Text = "467")
        Finally
            Form.Invoke(New Action(Sub() Form.TextBox14.Text = "1025"))
        End Try
    End Sub

    <Fact>
    Public Sub PortKaydetSavesFourDigitPortsAndEnds()
        Dim folder As String = Nothing
        Dim program As Process = StartProgram(folder)
        Try
            Xdotool("type 12")
            Xdotool("key Tab Tab Tab Tab space")
            Answer("^HATA$", "Return")
            Assert.False(program.WaitForExit(1000))
            Assert.Equal({"4025", "4333"}, File.ReadAllLines(Path.Combine(folder, "ConnectInfo.txt")))
            Xdotool("key shift+Tab shift+Tab shift+Tab shift+Tab ctrl+a")
            Xdotool("type 5025")
            Xdotool("key Tab Tab Tab Tab space")
            Answer("^SORU$", "Return")
            Answer("^OK$", "Return")
            Assert.True(program.WaitForExit(15000))
            Assert.Equal({"5025", "4333"}, File.ReadAllLines(Path.Combine(folder, "ConnectInfo.txt")))
        Finally
            If Not program.HasExited Then program.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub ClosingAsksAndEndsOnlyOnYes()
        Dim program As Process = StartProgram(Nothing)
        Try
            Xdotool("key alt+F4")
            Answer("^SORU$", "Tab space")
            Assert.False(program.WaitForExit(2000))
            Xdotool("key alt+F4")
            Answer("^SORU$", "Return")
            Assert.True(program.WaitForExit(15000))
        Finally
            If Not program.HasExited Then program.Kill()
        End Try
    End Sub

    Function Ui(Of T)(ByVal read As Func(Of T)) As T
        Dim asked As IAsyncResult = Form.BeginInvoke(read)
        Assert.True(asked.AsyncWaitHandle.WaitOne(15000), "the form does not answer")
        Return CType(Form.EndInvoke(asked), T)
    End Function

    Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim deadline As Date = Now.AddSeconds(15)
        While Not Ui(condition)
            Assert.True(Now < deadline, "timed out")
            Thread.Sleep(100)
        End While
    End Sub

    Function RowCount() As Integer
        Return Ui(Function() Form.DataGridView1.Rows.Count)
    End Function

    Function Cell(ByVal row As Integer, ByVal column As Integer) As String
        Return Ui(Function() CStr(Form.DataGridView1.Rows(row).Cells(column).Value))
    End Function

    ' A panel: sends one message and returns what comes back within a second.
    Function Panel(ByVal message As String) As String
        Using client As New TcpClient("127.0.0.1", 3333)
            client.GetStream().Write(Encoding.ASCII.GetBytes(message), 0, message.Length)
            client.ReceiveTimeout = 1000
            Dim buffer(1023) As Byte
            Try
                Return Encoding.ASCII.GetString(buffer, 0, client.GetStream().Read(buffer, 0, buffer.Length))
            Catch ex As IOException
                Return ""
            End Try
        End Using
    End Function

    ' The central: reads one 23-byte frame, waiting through one 5 s resend at most.
    Function ReadFrame(ByVal central As TcpClient) As String
        central.ReceiveTimeout = 12000
        Dim frame(22) As Byte
        Dim count As Integer = 0
        Dim read As Integer = -1
        While count < 23 And read <> 0
            read = central.GetStream().Read(frame, count, 23 - count)
            count += read
        End While
        Return Encoding.ASCII.GetString(frame)
    End Function

    Const Search As String = "search --name ^A-Traq.Tcpip.Receiver$"

    ' Waits for a window, a message box or its button, then presses keys in the active box.
    Sub Answer(ByVal window As String, ByVal keys As String)
        Xdotool("search --sync --onlyvisible --name " & window)
        Thread.Sleep(500)
        Xdotool("key " & keys)
    End Sub

    Function Xdotool(ByVal arguments As String) As String
        Using tool As Process = Process.Start(New ProcessStartInfo("timeout", "15 xdotool " & arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim output As String = tool.StandardOutput.ReadToEnd()
            tool.WaitForExit()
            Assert.Equal(0, tool.ExitCode)
            Return output.Trim()
        End Using
    End Function

    ' Starts the built program in a folder of its own, on ports that the shared form doesn't use,
    ' and waits for its window to be active.
    Function StartProgram(ByRef folder As String) As Process
        folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Dim built As String = AppDomain.CurrentDomain.BaseDirectory
        For Each file As String In Directory.GetFiles(built, "AtraqReceiver.exe*").Concat(Directory.GetFiles(built, "System.*.dll"))
            IO.File.Copy(file, Path.Combine(folder, Path.GetFileName(file)))
        Next
        IO.File.WriteAllLines(Path.Combine(folder, "ConnectInfo.txt"), {"4025", "4333"})
        Dim known As String() = Xdotool(Search).Split(ControlChars.Lf)
        Dim program As Process = Process.Start(New ProcessStartInfo("mono", "AtraqReceiver.exe") With {.WorkingDirectory = folder, .UseShellExecute = False})
        Dim deadline As Date = Now.AddSeconds(30)
        Dim opened As String() = known
        While opened.Length = known.Length
            Assert.True(Now < deadline, "the program's window did not open")
            Thread.Sleep(200)
            opened = Xdotool(Search).Split(ControlChars.Lf)
        End While
        Xdotool("windowactivate --sync " & opened.Except(known).First())
        Return program
    End Function
End Class
