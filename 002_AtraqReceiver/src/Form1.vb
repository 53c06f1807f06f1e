' Runs a TCP relay on a Windows form with two listeners. The Atrag listener accepts one downstream
' connection at a time and tracks whether it is open. The Gprs listener accepts devices whose
' 28-character frames are checked, echoed back, listed in a grid and rewritten into an outgoing
' message. Each listener has its own background thread that loops on accept and read, and the
' threads hand results to the UI thread only through shared fields and flags that Timer1 polls.
' Timer1 forwards each checked event over the Atrag stream, and Timer2 later resends rows that
' could not be sent.
Imports System.Net
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Public Class Form1
    ''' <summary>
    ''' Both reader threads are built with the form but started only in Form1_Load, after their
    ''' listener starts; a listener that fails to start leaves its thread unstarted.
    ''' </summary>
    Dim TCPIP_CONN As New Threading.Thread(AddressOf TCPIP_START)
    Dim TCPIP_CONN1 As New Threading.Thread(AddressOf TCPIP_START1)

    Dim server As TcpListener = Nothing
    Dim server1 As TcpListener = Nothing
    Dim client As TcpClient
    Dim client1 As TcpClient
    ''' <summary>
    ''' Set by the Atrag reader thread and cleared by Timer1. AtragMESSAGE says what happened: it is
    ''' empty after a fresh connection or consumed data, and "AtragKesildi" after a disconnect.
    ''' </summary>
    Dim AtragMessageGeldi As Boolean = False
    ''' <summary>
    ''' Set by the Gprs reader only after a checked frame is stored in TCPIPMSG; Timer1 clears it
    ''' after listing, which releases the reader's wait loop.
    ''' </summary>
    Dim GprsMessageGeldi As Boolean = False
    Dim AtragPort As String = ""
    Dim GprsPort As String = ""
    Dim OwnIpNo As String = ""
    Dim TCPIPMSG As String = ""
    Dim ToplamGelen As Integer = 0
    Dim RemoteIP As String = ""
    Dim AtragMESSAGE As String = ""
    ''' <summary>
    ''' Stream of the current Atrag client, written from the UI thread by Timer1 and Timer2, so
    ''' outgoing messages go to whichever Atrag client connected last.
    ''' </summary>
    Dim stream As NetworkStream

    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If MessageBox.Show("PROGRAMDAN ÇIKMAK İSTEDİĞİNİZE EMİNMİSİNİZ ?", "SORU", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then

        Else
            e.Cancel = True
            Exit Sub
        End If

        Try
            ' Stopping a listener makes its pending AcceptTcpClient throw. Each side has its own
            ' Try, so a listener that never started (still Nothing) does not keep the other from
            ' being shut down.
            server.Stop()
            TCPIP_CONN.Abort()
        Catch ex As Exception

        End Try
        Try
            server1.Stop()
            TCPIP_CONN1.Abort()
        Catch ex As Exception

        End Try
        End
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        PrevInstance()
        ' Both listeners bind to the first address that the host name resolves to, not to every
        ' interface, so clients must connect to the address shown in TextBox3.
        Dim hostInfo As IPHostEntry = Dns.GetHostByName(Dns.GetHostName())

        Dim ipAddr As String = hostInfo.AddressList.GetValue(0).ToString

        TextBox3.Text = ipAddr

        TextBox2.Text = Dns.GetHostName


        ' On first run the file is created with default ports 1025 (Atrag) and 3333 (Gprs), one
        ' per line.
        If Not File.Exists(Application.StartupPath + "\ConnectInfo.txt") Then
            Dim f As String = Application.StartupPath + "\ConnectInfo.txt"
            Dim yaz As New StreamWriter(f)
            yaz.WriteLine("1025")
            yaz.WriteLine("3333")

            yaz.Close()
            TextBox14.Text = "1025"
            TextBox1.Text = "3333"
        Else
            Dim Veri = ""
            Dim sayac = 0
            Dim f As String = Application.StartupPath + "\ConnectInfo.txt"
            Dim fsObj As FileStream = New FileStream(f, FileMode.Open)
            Dim rdrStream As New StreamReader(fsObj)
            While rdrStream.Peek <> -1
                ' Each line gets a "*" prefix, so after Split spl(0) is empty and spl(1) and
                ' spl(2) hold the first two lines; a file with fewer than two lines makes the
                ' indexing throw.
                Veri = Veri & "*" & rdrStream.ReadLine
                sayac = sayac + 1
            End While
            rdrStream.Close()
            fsObj.Close()
            Dim spl() As String = Veri.Split("*")

            TextBox14.Text = spl(1)
            TextBox1.Text = spl(2)

        End If
        AtragPort = TextBox14.Text
        GprsPort = TextBox1.Text
        OwnIpNo = ipAddr


        Try
            Dim ip As IPAddress = IPAddress.Parse(OwnIpNo)
            ' The String port converts to a number implicitly; a bad port or a failed bind is
            ' swallowed by the Catch, which leaves that side with no reader thread.
            server = New TcpListener(ip, AtragPort)
            server.Start()
            TCPIP_CONN.Start()
        Catch ex As Exception

        End Try

        Try
            Dim ip As IPAddress = IPAddress.Parse(OwnIpNo)
            server1 = New TcpListener(ip, GprsPort)
            server1.Start()
            TCPIP_CONN1.Start()
            ' Only the Gprs side reports its listener as open here; the Atrag status box is
            ' coloured later by Timer1.
            TextBox5.BackColor = Color.DarkGreen
            TextBox5.Text = "Açık"
        Catch ex As Exception

        End Try

    End Sub
    Public Function PrevInstance() As Boolean

        ' GetProcessesByName includes this process, so a UBound above 0 means at least two
        ' processes share the name; the new copy hides, warns and ends.
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
            Me.Hide()
            MessageBox.Show("PROGRAMIN BİR KOPYASI ÇALIŞIYOR !", "HATA", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End
        Else

        End If

    End Function

    Private Sub TCPIP_START()

        While 1
            Try

                ' Clients are served one at a time, since the next accept happens only after the
                ' current client closes or fails. Raising the flag while AtragMESSAGE is empty
                ' tells Timer1 the link is open.
                client = server.AcceptTcpClient
                AtragMessageGeldi = True
                ' Bytes(1024) holds 1025 bytes in VB, and each read returns whatever chunk has
                ' arrived.
                Dim bytes(1024) As Byte
                Dim message As [String] = Nothing
                stream = client.GetStream()
                Dim i As Int32 = stream.Read(bytes, 0, bytes.Length)


                While (i <> 0)
                    message = System.Text.Encoding.ASCII.GetString(bytes, 0, i)
                    AtragMessageGeldi = True
                    ' Any nonempty chunk leaves the status unchanged in Timer1, which only clears
                    ' it.
                    AtragMESSAGE = message
                    i = stream.Read(bytes, 0, bytes.Length)

                End While
                ' A read of 0 means the peer closed. Both a clean close and an exception report
                ' "AtragKesildi", so Timer1 shows Kapalı.
                client.Close()
                AtragMessageGeldi = True
                AtragMESSAGE = "AtragKesildi"
            Catch ex As Exception
                AtragMessageGeldi = True
                AtragMESSAGE = "AtragKesildi"
            End Try

        End While

    End Sub
    Private Sub TCPIP_START1()
        While 1
            Try

                client1 = server1.AcceptTcpClient
                Dim bytes(1024) As Byte
                Dim message As [String] = Nothing
                Dim NStream As NetworkStream
                NStream = client1.GetStream()
                Dim EP As System.Net.IPEndPoint = client1.Client.RemoteEndPoint
                ' Overwritten on each connection and read by Timer1 for the grid's first column.
                RemoteIP = EP.Address.ToString


                Dim i As Int32 = NStream.Read(bytes, 0, bytes.Length)

                While (i <> 0)
                    ' TCPIPMSG holds one message at a time, so the next waits until Timer1 has listed
                    ' the last valid one.
                    While GprsMessageGeldi
                        Thread.Sleep(10)
                    End While
                    message = System.Text.Encoding.ASCII.GetString(bytes, 0, i)

                    ' "+++" chunks are skipped entirely.
                    If message <> "+++" Then
                        ' Only a read of exactly 28 chars is checked as a frame: chars 1-4 and
                        ' 21-28 carry the check value, and chars 5-20 carry the event.
                        If message.Length = 28 Then

                            Dim gidenbirinci1, gidenikinci1, gidenüçüncü1, gidendördüncü1 As Integer
                            Dim gidenbirincistr1, gidenikincistr1, sonuc1 As String
                            gidenbirinci1 = Asc(Mid(message, 1, 1))
                            gidenikinci1 = Asc(Mid(message, 2, 1))

                            gidenüçüncü1 = Asc(Mid(message, 3, 1))
                            gidendördüncü1 = Asc(Mid(message, 4, 1))
                            ' Each char is read as 48 plus a nibble, so '0' to '9' give 0-9 and
                            ' ':' through '?' give 10-15.
                            gidenbirinci1 = gidenbirinci1 - 48
                            gidenikinci1 = gidenikinci1 - 48

                            gidenüçüncü1 = gidenüçüncü1 - 48
                            gidendördüncü1 = gidendördüncü1 - 48

                            ' Chars 1-2 and chars 3-4 each form a byte from 0 to 255. Scaling by
                            ' 59 and 74 keeps the results at most 15045 and 18870, which fit in
                            ' four hex digits. Example: "1234" gives 18*59 = 1062 = "426" and
                            ' 52*74 = 3848 = "F08".
                            gidenbirinci1 = gidenbirinci1 * 16 + gidenikinci1

                            gidenüçüncü1 = gidenüçüncü1 * 16 + gidendördüncü1
                            gidenbirinci1 = gidenbirinci1 * 59
                            gidenüçüncü1 = gidenüçüncü1 * 74

                            gidenbirincistr1 = Hex(gidenbirinci1)
                            ' Left-padding to four hex digits makes sonuc1 eight chars; the
                            ' example becomes "04260F08".
                            If gidenbirincistr1.Length < 1 Then
                                gidenbirincistr1 = "0000"
                            ElseIf gidenbirincistr1.Length < 2 Then
                                gidenbirincistr1 = "000" + gidenbirincistr1
                            ElseIf gidenbirincistr1.Length < 3 Then
                                gidenbirincistr1 = "00" + gidenbirincistr1
                            ElseIf gidenbirincistr1.Length < 4 Then
                                gidenbirincistr1 = "0" + gidenbirincistr1

                            End If
                            gidenikincistr1 = Hex(gidenüçüncü1)
                            If gidenikincistr1.Length < 1 Then
                                gidenikincistr1 = "0000"
                            ElseIf gidenikincistr1.Length < 2 Then
                                gidenikincistr1 = "000" + gidenikincistr1
                            ElseIf gidenikincistr1.Length < 3 Then
                                gidenikincistr1 = "00" + gidenikincistr1
                            ElseIf gidenikincistr1.Length < 4 Then
                                gidenikincistr1 = "0" + gidenikincistr1

                            End If

                            sonuc1 = gidenbirincistr1 + gidenikincistr1
                            Dim gideniki1, gideniki2, gideniki3, gideniki4, gideniki5, gideniki6, gideniki7, gideniki8 As Integer
                            gideniki1 = Asc(Mid(message, 21, 1))
                            gideniki2 = Asc(Mid(message, 22, 1))
                            gideniki3 = Asc(Mid(message, 23, 1))
                            gideniki4 = Asc(Mid(message, 24, 1))
                            gideniki5 = Asc(Mid(message, 25, 1))
                            gideniki6 = Asc(Mid(message, 26, 1))
                            gideniki7 = Asc(Mid(message, 27, 1))
                            gideniki8 = Asc(Mid(message, 28, 1))
                            gideniki1 = gideniki1 - 48
                            gideniki2 = gideniki2 - 48
                            gideniki3 = gideniki3 - 48
                            gideniki4 = gideniki4 - 48
                            gideniki5 = gideniki5 - 48
                            gideniki6 = gideniki6 - 48
                            gideniki7 = gideniki7 - 48
                            gideniki8 = gideniki8 - 48

                            Dim iki As String


                            ' Each trailing char minus 48 becomes one hex digit, so the trailer
                            ' "04260?08" rebuilds "04260F08" and matches the example. A char past
                            ' '?' gives a value of 16 or more, whose Hex has two digits, so such a
                            ' trailer cannot match.
                            iki = Hex(gideniki1) + Hex(gideniki2) + Hex(gideniki3) + Hex(gideniki4) + Hex(gideniki5) + Hex(gideniki6) + Hex(gideniki7) + Hex(gideniki8)
                            If sonuc1 = iki Then

                                ' The reader thread and Timer1 share state only through these
                                ' fields, so the flag is set once TCPIPMSG holds the message.
                                ' The 16 chars at positions 5-20 are the event that gets listed
                                ' and forwarded.
                                TCPIPMSG = Mid(message, 5, 16)
                                GprsMessageGeldi = True
                                'DATA ERİŞELECEK
                                Dim msg As [Byte]() = System.Text.Encoding.ASCII.GetBytes(message)
                                NStream.Write(msg, 0, msg.Length)
                            End If

                        Else
                            ' Other lengths overwrite TCPIPMSG without raising the flag. The wait
                            ' loop above has already run, so such data is not listed by Timer1.
                            TCPIPMSG = message

                        End If
                    End If

                    i = NStream.Read(bytes, 0, bytes.Length)

                End While
                ' Any exception drops this client silently, and the loop goes back to accept.
                client1.Close()
            Catch ex As Exception

            End Try
        End While


    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click


        ' Nothing happens unless at least one port text differs from the value in use.
        If (TextBox14.Text <> AtragPort) Or (TextBox1.Text <> GprsPort) Then

            ' Only a minimum of four digits is checked; the KeyPress handlers already limit input
            ' to digits.
            If TextBox14.Text.Length < 4 Then
                MessageBox.Show("PORT NUMARALARI 4 HANE OLMALIDIR !", "HATA", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If TextBox1.Text.Length < 4 Then
                MessageBox.Show("PORT NUMARALARI 4 HANE OLMALIDIR !", "HATA", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            If MessageBox.Show("PORT DEĞİŞTİRİLECEK EMİNMİSİNİZ ?", "SORU", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then

            Else
                Exit Sub
            End If


            Try

                Dim f As String = Application.StartupPath + "\ConnectInfo.txt"
                Dim yaz As New StreamWriter(f)
                yaz.WriteLine(TextBox14.Text)
                yaz.WriteLine(TextBox1.Text)

                yaz.Close()
                ' The process ends after saving, so the new ports are used only on the next start,
                ' when Form1_Load reads the file again.
                MessageBox.Show("PORT AYARLARI DEĞİŞTİRİLDİ !" & vbNewLine & "PROGRAMI TEKRAR ÇALIŞTIRIN", "BİLGİ", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End
            Catch ex As Exception
                End
            End Try


        End If


    End Sub

    ''' <summary>
    ''' Runs on the UI thread, so it is the only place where the grid and the status box change in
    ''' response to reader data.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim SendMessage As String
        If AtragMessageGeldi = True Then
            AtragMessageGeldi = False

            ' The status follows the last event: "AtragKesildi" shows Kapalı, an empty message (a
            ' fresh connection) shows Açık, and data changes nothing.
            If AtragMESSAGE = "AtragKesildi" Then
                TextBox4.BackColor = Color.Maroon
                TextBox4.Text = "Kapalı"
            ElseIf AtragMESSAGE = "" Then
                TextBox4.BackColor = Color.DarkGreen
                TextBox4.Text = "Açık"
            Else

            End If
            AtragMESSAGE = ""
        End If

        If GprsMessageGeldi = True Then

            Dim VB As Byte()
            ToplamGelen = ToplamGelen + 1
            Label5.Text = "Toplam Gelen : " & ToplamGelen
            DataGridView1.Rows.Add()
            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(0).Value = RemoteIP
            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(1).Value = TCPIPMSG
            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(2).Value = Now.ToShortDateString & " " & Now.ToShortTimeString

            ' The outgoing text is "501100 18", then event chars 1-4, then a letter chosen by char
            ' 7 (1 gives E, 3 gives R, anything else P), then chars 8 onward; chars 5-6 are
            ' dropped. Example: "1234561890123456" becomes "501100 181234E890123456", 23 chars.
            SendMessage = "501100 18" & Mid(TCPIPMSG, 1, 4)
            If Mid(TCPIPMSG, 7, 1) = "1" Then
                SendMessage = SendMessage & "E" & Mid(TCPIPMSG, 8, TCPIPMSG.Length - 1)
            ElseIf Mid(TCPIPMSG, 7, 1) = "3" Then
                SendMessage = SendMessage & "R" & Mid(TCPIPMSG, 8, TCPIPMSG.Length - 1)
            Else
                SendMessage = SendMessage & "P" & Mid(TCPIPMSG, 8, TCPIPMSG.Length - 1)
            End If

            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells(3).Value = SendMessage

            Try

                ' Sends only while the Atrag status is Açık. Otherwise, or on a write error, the
                ' row turns pink so that Timer2 retries it.
                If TextBox4.BackColor = Color.DarkGreen Then
                    VB = System.Text.Encoding.ASCII.GetBytes(SendMessage)
                    ' The byte at index 22, which is the 23rd char and the last one in the example
                    ' above, is replaced with the value 20 before sending.
                    If VB.Length > 22 Then VB(22) = 32 - 12
                    stream.Write(VB, 0, VB.Length)
                    DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.LightGreen
                Else
                    DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.LightPink
                End If

            Catch ex As Exception
                DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).DefaultCellStyle.BackColor = Color.LightPink
            End Try
            ' Clearing the flag last means the Gprs reader can overwrite TCPIPMSG only after this
            ' tick has used it.
            GprsMessageGeldi = False
        End If

    End Sub

    Private Sub TextBox14_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox14.KeyPress
        ' Backspace passes, and any other non-digit key is swallowed, which keeps the port box
        ' numeric.
        If Asc(e.KeyChar) = Keys.Back Then Exit Sub
        Dim Metin As String = "0123456789"
        If Metin.IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        If Asc(e.KeyChar) = Keys.Back Then Exit Sub
        Dim Metin As String = "0123456789"
        If Metin.IndexOf(e.KeyChar) = -1 Then
            e.Handled = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Restores both port boxes and the ports in use from ConnectInfo.txt, using the same "*" split
    ''' as Form1_Load; any read error ends the program.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Dim Veri = ""
            Dim sayac = 0
            Dim f As String = Application.StartupPath + "\ConnectInfo.txt"
            Dim fsObj As FileStream = New FileStream(f, FileMode.Open)
            Dim rdrStream As New StreamReader(fsObj)
            While rdrStream.Peek <> -1
                Veri = Veri & "*" & rdrStream.ReadLine
                sayac = sayac + 1
            End While
            rdrStream.Close()
            fsObj.Close()
            Dim spl() As String = Veri.Split("*")
            TextBox14.Text = spl(1)
            TextBox1.Text = spl(2)
            AtragPort = TextBox14.Text
            GprsPort = TextBox1.Text
        Catch ex As Exception
            End
        End Try
    End Sub

    ''' <summary>
    ''' While Atrag is Açık, resends the stored column-3 text of each pink row with the same byte-22
    ''' change. Rows that fail again stay pink for the next tick.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick

        If TextBox4.BackColor = Color.DarkGreen Then

            For I As Integer = 0 To DataGridView1.Rows.Count - 1

                If DataGridView1.Rows(I).DefaultCellStyle.BackColor = Color.LightPink Then
                    Try
                        Dim VB As Byte() = System.Text.Encoding.ASCII.GetBytes(DataGridView1.Rows(I).Cells(3).Value)
                        If VB.Length > 22 Then VB(22) = 32 - 12
                        stream.Write(VB, 0, VB.Length)
                        DataGridView1.Rows(I).DefaultCellStyle.BackColor = Color.LightGreen
                    Catch ex As Exception

                    End Try
                End If
            Next
        End If

    End Sub
End Class
