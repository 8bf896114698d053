Option Explicit On
Imports System
Imports System.Drawing
Imports MSWinsockLib

''' <summary>
''' Modbus TCP master form. It alternately polls inputs and registers of unit 1, sends single writes
''' from the buttons, and shows replies and connection state.
''' </summary>
Public Class Form1


    Dim timer1_step As Integer = 0
    Dim rcvbuf() As Byte
    Dim sndbuf() As Byte
    Dim long_101 As Int32
    Dim word_103 As Int16
    Dim word_104 As Int16
    Dim float_105 As Single
    Dim long_107 As Int32

  
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Timer1 drives both polling and reconnecting, so a failed first Connect below is retried
        ' on the next tick.
        Timer1.Interval = 500
        Timer1.Enabled = True
        AxWinsock1.RemoteHost = My.Settings.RemoteHost
        ' 502 is the standard Modbus TCP port.
        AxWinsock1.RemotePort = 502
        AxWinsock1.Protocol = ProtocolConstants.sckTCPProtocol
        Timer2.Enabled = False
        TextBox2.Text = "Communication is not ready. PC is trying to connect to controller now ... "
        TextBox2.BackColor = Color.LightPink
        Try
            AxWinsock1.Connect()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Select Case AxWinsock1.CtlState
            Case StateConstants.sckClosed : TextBox1.Text = "Socket closed !"
            Case StateConstants.sckClosing : TextBox1.Text = "Socket closing ..."
            Case StateConstants.sckConnected : TextBox1.Text = "Wincon connected well"
            Case StateConstants.sckConnecting : TextBox1.Text = "Socket connecting ..."
            Case StateConstants.sckConnectionPending : TextBox1.Text = "Socket connection pending ..."
            Case StateConstants.sckError : TextBox1.Text = "Communication break or Socket error !"
            Case StateConstants.sckHostResolved : TextBox1.Text = "Socket host resolved !"
            Case StateConstants.sckListening : TextBox1.Text = "Socket listening ..."
            Case StateConstants.sckOpen : TextBox1.Text = "Socket open !"
            Case StateConstants.sckResolvingHost : TextBox1.Text = "Socket resolving Host ..."
        End Select

        If Not (AxWinsock1.CtlState = StateConstants.sckConnected) Then
            TextBox2.Text = "Communication is not ready. PC is trying to connect to controller now ... "
            TextBox2.BackColor = Color.LightPink
        End If
        ' Connect is only tried after Close, which returns the control to the closed state.
        ' sckConnecting is skipped so a pending attempt is not restarted on every 500 ms tick.
        If (AxWinsock1.CtlState <> StateConstants.sckConnected) And (AxWinsock1.CtlState <> StateConstants.sckConnecting) Then
            Try
                AxWinsock1.Close()
                AxWinsock1.Connect()

            Catch ex As Exception
            End Try
        End If

        If (timer1_step = 0) Then
            ' first step 
            ReDim sndbuf(11)
            ' DataArrival matches 0x0304 to recognise this reply, so changing the ID here means
            ' changing it there too.
            sndbuf(0) = &H3
            sndbuf(1) = &H4
            sndbuf(2) = &H0
            sndbuf(3) = &H0
            sndbuf(4) = &H0
            ' Length 6 counts the unit ID, function code, 2-byte start address and 2-byte
            ' quantity.
            sndbuf(5) = &H6
            sndbuf(6) = &H1
            ' Function 2 reads 8 discrete inputs from address 0, and all 8 bits come back in the
            ' single data byte at offset 9.
            sndbuf(7) = &H2
            sndbuf(8) = &H0
            sndbuf(9) = &H0
            sndbuf(10) = &H0
            sndbuf(11) = &H8
        ElseIf (timer1_step = 1) Then
            ReDim sndbuf(11)
            ' DataArrival matches 0x0506, so both places must change together.
            sndbuf(0) = &H5
            sndbuf(1) = &H6
            sndbuf(2) = &H0
            sndbuf(3) = &H0
            sndbuf(4) = &H0
            sndbuf(5) = &H6 '  length
            sndbuf(6) = &H1
            sndbuf(7) = &H4
            sndbuf(8) = &H0
            ' Reads 8 input registers (function 4) from address 0x64 = 100. DataArrival splits the
            ' 16 data bytes into long_101, word_103, word_104, float_105 and long_107.
            sndbuf(9) = &H64
            sndbuf(10) = &H0
            sndbuf(11) = &H8

        End If
        ' A poll goes out on every tick, connected or not. display 0 keeps send_socket from
        ' showing a message box twice a second while offline.
        send_socket(sndbuf, 0)
        ' The step alternates 0, 1, so each poll request goes out once per second.
        timer1_step = timer1_step + 1
        If (timer1_step = 2) Then
            timer1_step = 0
        End If

    End Sub

    ''' <summary>
    ''' Runs when Timer2 elapses after a send without DataArrival stopping it, and disables itself
    ''' so the message is shown once.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Timer2.Enabled = False
        TextBox2.Text = "Controller no response, Timeout !"
        TextBox2.BackColor = Color.LightPink
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ReDim sndbuf(11)
        sndbuf(0) = &H9 ' High byte of transaction ID : se to zero if you do not want it
        sndbuf(1) = &H9 ' low byte of transaction ID : set to zero if you do not want it
        sndbuf(2) = &H0 ' high of protocol ID , always = 0
        sndbuf(3) = &H0 ' Low of proticol ID, always = 0
        sndbuf(4) = &H0 ' high of length 
        sndbuf(5) = &H6 ' length = number of following bytes
        sndbuf(6) = &H1 ' unit identifier(slave address) ,value = &h1- &HFF. the value of &H1 - &HF7 supported Add device firstly in web server, otherwise would be return error 
        sndbuf(7) = &H5 ' function no
        sndbuf(8) = &H0 ' register H 
        sndbuf(9) = &H0 ' resister L
        ' Function 5 takes 0xFF00 as on and 0x0000 as off, so byte 10 is 0xFF and byte 11 stays 0.
        sndbuf(10) = &HFF ' value / byte count
        sndbuf(11) = &H0 ' value / data value_H
        send_socket(sndbuf, 1)
    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ReDim sndbuf(11)
        sndbuf(0) = &H9 ' High byte of transaction ID : se to zero if you do not want it
        sndbuf(1) = &H9 ' low byte of transaction ID : set to zero if you do not want it
        sndbuf(2) = &H0 ' high of protocol ID , always = 0
        sndbuf(3) = &H0 ' Low of proticol ID, always = 0
        sndbuf(4) = &H0 ' high of length 
        sndbuf(5) = &H6 ' length = number of following bytes
        sndbuf(6) = &H1 ' unit identifier(slave address) ,value = &h1- +HF7. the value of &H1 - &HF7 supported.
        sndbuf(7) = &H5 ' function no
        sndbuf(8) = &H0 ' register H 
        sndbuf(9) = &H0 ' resister L
        ' 0x0000 switches the same coil off.
        sndbuf(10) = &H0 ' value / byte count
        sndbuf(11) = &H0 ' value / data value_H
        send_socket(sndbuf, 1)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim byte_hi As Byte
        Dim byte_lo As Byte

        Dim word_val As Int16

        Try
            ' Convert.ToInt16 throws on non-numeric text or values outside -32768 to 32767, so bad
            ' input stops here.
            word_val = Convert.ToInt16(TextBox8.Text)
        Catch ex As Exception
            MessageBox.Show("word value should be in the range of -32768 to +32767")
            Return
        End Try
        If ((word_val > 32767) Or (word_val < -32768)) Then
            MessageBox.Show("word value should be in the range of -32768 to +32767")
            Return
        End If

        vMap.Int16_to_Mbus_two_Byte(word_val, byte_hi, byte_lo)

        ReDim sndbuf(11)
        sndbuf(0) = &H9 ' High byte of transaction ID : se to zero if you do not want it
        sndbuf(1) = &H9 ' low byte of transaction ID : set to zero if you do not want it
        sndbuf(2) = &H0 ' high of protocol ID , always = 0
        sndbuf(3) = &H0 ' Low of proticol ID, always = 0
        sndbuf(4) = &H0 ' high of length 
        sndbuf(5) = &H6 ' length = number of following bytes
        sndbuf(6) = &H1 ' unit identifier(slave address) ,value = &h1- +HF7. the value of &H1 - &HF7 supported.
        sndbuf(7) = &H6 ' function 6=write one word
        sndbuf(8) = &H0 ' register high byte 0=defult for external EA bit( 0 -416)
        ' Names count registers from 1, but Modbus addresses count from 0. So word103 lives at
        ' address 102 (0x66), and the poll at address 100 returns long_101 first.
        sndbuf(9) = &H66 ' register low byte 0x66=102
        sndbuf(10) = byte_hi ' value / byte count
        sndbuf(11) = byte_lo ' value / data value_H
        send_socket(sndbuf, 1)
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim byte_hi As Byte
        Dim byte_lo As Byte

        Dim word_val As Int16
        Try
            word_val = Convert.ToInt16(Me.TextBox9.Text)
        Catch ex As Exception
            MessageBox.Show("word value should be in the range of -32768 to +32767")
            Return
        End Try
        If ((word_val > 32767) Or (word_val < -32768)) Then
            MessageBox.Show("word value should be in the range of -32768 to +32767")
            Return
        End If

        vMap.Int16_to_Mbus_two_Byte(word_val, byte_hi, byte_lo)

        ReDim sndbuf(11)
        sndbuf(0) = &H9 ' High byte of transaction ID : se to zero if you do not want it
        sndbuf(1) = &H9 ' low byte of transaction ID : set to zero if you do not want it
        sndbuf(2) = &H0 ' high of protocol ID , always = 0
        sndbuf(3) = &H0 ' Low of proticol ID, always = 0
        sndbuf(4) = &H0 ' high of length 
        sndbuf(5) = &H6 ' length = number of following bytes
        sndbuf(6) = &H1 ' unit identifier(slave address) ,value = &h1- +HF7. the value of &H1 - &HF7 supported.
        sndbuf(7) = &H6 ' function 6=write one word
        sndbuf(8) = &H0 ' register high byte 0=defult for external EA bit( 0 -416)
        sndbuf(9) = &H67 ' register low byte 0x67=103
        sndbuf(10) = byte_hi ' value / byte count
        sndbuf(11) = byte_lo ' value / data value_H
        send_socket(sndbuf, 1)
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim byte_lo_hi As Byte
        Dim byte_hi_lo As Byte
        Dim byte_hi_hi As Byte
        Dim byte_lo_lo As Byte


        Dim single_val As Single

        Try
            ' Text that is not a number lands in the Catch and nothing is sent.
            single_val = Convert.ToSingle(Me.TextBox10.Text)
        Catch ex As Exception
            MessageBox.Show("value should be a single floating point value")

            Return
        End Try
        ' A False result from the conversion stops the send with "value error".
        If (Not (vMap.Single_to_Mbus_four_Byte(single_val, byte_lo_hi, byte_lo_lo, byte_hi_hi, byte_hi_lo))) Then
            MessageBox.Show("value error")
            Return
        End If


        ReDim sndbuf(16)
        sndbuf(0) = &H9 ' High byte of transaction ID : se to zero if you do not want it
        sndbuf(1) = &H9 ' low byte of transaction ID : set to zero if you do not want it
        sndbuf(2) = &H0 ' high of protocol ID , always = 0
        sndbuf(3) = &H0 ' Low of proticol ID, always = 0
        sndbuf(4) = &H0 ' high of length 
        ' 0x0B = 11 bytes follow: unit ID 1 + function 1 + address 2 + quantity 2 + byte count 1 +
        ' data 4. With the 6 header bytes that gives the 17-byte frame, indices 0 to 16.
        sndbuf(5) = &HB  ' length = number of following bytes
        sndbuf(6) = &H1 ' unit identifier(slave address) ,value = &h1- +HF7. the value of &H1 - &HF7 supported.
        sndbuf(7) = &H10 ' function 16=&H10  write multiple word
        sndbuf(8) = &H0 ' register high byte 0=defult for external EA bit( 0 -416)
        ' Addresses 104 and 105 hold float_105, which is named from 1 as elsewhere. The poll reads
        ' the same pair back at offsets 17 to 20.
        sndbuf(9) = &H68 ' register low byte &H68=104(word)
        sndbuf(10) = &H0 ' number of word high
        sndbuf(11) = &H2 ' number of word low
        sndbuf(12) = &H4 ' Mbus number of words in bytes , 1 word = 2byte = 16bit
        sndbuf(13) = byte_lo_hi
        sndbuf(14) = byte_lo_lo
        sndbuf(15) = byte_hi_hi
        sndbuf(16) = byte_hi_lo
        send_socket(sndbuf, 1)
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim byte_lo_hi As Byte
        Dim byte_hi_lo As Byte
        Dim byte_hi_hi As Byte
        Dim byte_lo_lo As Byte


        Dim long_val As Int32

        Try
            long_val = Convert.ToInt32(Me.TextBox12.Text)
        Catch ex As Exception
            MessageBox.Show("value should be a int32 value")

            Return
        End Try

        vMap.Int32_to_Mbus_four_Byte(long_val, byte_lo_hi, byte_lo_lo, byte_hi_hi, byte_hi_lo)


        ReDim sndbuf(16)
        sndbuf(0) = &H9 ' High byte of transaction ID : se to zero if you do not want it
        sndbuf(1) = &H9 ' low byte of transaction ID : set to zero if you do not want it
        sndbuf(2) = &H0 ' high of protocol ID , always = 0
        sndbuf(3) = &H0 ' Low of proticol ID, always = 0
        sndbuf(4) = &H0 ' high of length 
        sndbuf(5) = &HB  ' length = number of following bytes
        sndbuf(6) = &H1 ' unit identifier(slave address) ,value = &h1- +HF7. the value of &H1 - &HF7 supported.
        sndbuf(7) = &H10 ' function 16=&H10  write multiple word
        sndbuf(8) = &H0 ' register high byte 0=defult for external EA bit( 0 -416)
        ' Addresses 106 and 107 hold long_107, which is read back at offsets 21 to 24.
        sndbuf(9) = &H6A ' register low byte &H6A=106(word)
        sndbuf(10) = &H0 ' number of word high
        sndbuf(11) = &H2 ' number of word low
        sndbuf(12) = &H4 ' Mbus number of words in bytes , 1 word = 2byte = 16bit
        sndbuf(13) = byte_lo_hi
        sndbuf(14) = byte_lo_lo
        sndbuf(15) = byte_hi_hi
        sndbuf(16) = byte_hi_lo
        send_socket(sndbuf, 1)
    End Sub

    Private Sub AxWinsock1_DataArrival(ByVal sender As System.Object, ByVal e As AxMSWinsockLib.DMSWinsockControlEvents_DataArrivalEvent) Handles AxWinsock1.DataArrival
        Dim buf_len As Int32
        Dim boo_val(8) As Boolean

        Try
            AxWinsock1.GetData(rcvbuf)
        Catch ex As Exception
            Return
        End Try

        ' Any arrival cancels the reply timeout, whether or not the bytes match a known request.
        Timer2.Enabled = False
        buf_len = rcvbuf.Length
        TextBox2.Text = "Receive " & buf_len.ToString & " bytes"
        TextBox2.BackColor = Color.LightBlue
        ' Ten bytes is the shortest poll reply: the 7-byte header, the function code, the byte
        ' count and the first data byte at offset 9.
        If (buf_len >= 10) Then

            ' Replies are matched by the transaction ID in bytes 0-1 plus the function code:
            ' 0x0304 with function 2 is the input poll, 0x0506 with function 4 is the register
            ' poll. Write replies carry 0x0909, so they only update the status text.
            If ((rcvbuf(0) = &H3) And (rcvbuf(1) = &H4) And (rcvbuf(6) = &H1) And (rcvbuf(7) = &H2)) Then
                ' boo_val(n) drives Panel n+1: red when set, blue when clear.
                vMap.Byte_to_Mbus_eight_Boolean(rcvbuf(9), boo_val(0), boo_val(1), boo_val(2), boo_val(3), boo_val(4), boo_val(5), boo_val(6), boo_val(7))
                If (boo_val(0) = True) Then
                    Panel1.BackColor = Color.Red
                Else
                    Panel1.BackColor = Color.Blue
                End If

                If (boo_val(1) = True) Then
                    Panel2.BackColor = Color.Red
                Else
                    Panel2.BackColor = Color.Blue
                End If

                If (boo_val(2) = True) Then
                    Panel3.BackColor = Color.Red
                Else
                    Panel3.BackColor = Color.Blue
                End If

                If (boo_val(3) = True) Then
                    Panel4.BackColor = Color.Red
                Else
                    Panel4.BackColor = Color.Blue
                End If

                If (boo_val(4) = True) Then
                    Panel5.BackColor = Color.Red
                Else
                    Panel5.BackColor = Color.Blue
                End If

                If (boo_val(5) = True) Then
                    Panel6.BackColor = Color.Red
                Else
                    Panel6.BackColor = Color.Blue
                End If

                If (boo_val(6) = True) Then
                    Panel7.BackColor = Color.Red
                Else
                    Panel7.BackColor = Color.Blue
                End If

                If (boo_val(7) = True) Then
                    Panel8.BackColor = Color.Red
                Else
                    Panel8.BackColor = Color.Blue
                End If

            ElseIf ((rcvbuf(0) = &H5) And (rcvbuf(1) = &H6) And (rcvbuf(6) = &H1) And (rcvbuf(7) = &H4) And (buf_len >= 25)) Then
                ' read 8 words from address 100
                'offset 0: transaction ID High;  1: transaciton ID low  
                ' 2 protocol ID = 0: 3 protocol ID = 0; 4: len_hi;   5: len_lo;
                ' 6: unit id = 1;             7: function code = 4
                ' 8: byte count;  9 to 12: long 101;   13-14: word 103;  15-16: word 104, 17-20: float 105: 21-24: long 107
                ' The ElseIf demands 25 bytes (9 header bytes plus 8 registers × 2 = 16 data
                ' bytes) so that indices up to 24 exist.
                vMap.Mbus_four_Byte_to_Int32(rcvbuf(9), rcvbuf(10), rcvbuf(11), rcvbuf(12), long_101)
                TextBox7.Text = long_101.ToString
                vMap.Mbus_two_Byte_to_Int16(rcvbuf(13), rcvbuf(14), word_103)
                TextBox5.Text = word_103.ToString
                vMap.Mbus_two_Byte_to_Int16(rcvbuf(15), rcvbuf(16), word_104)
                TextBox6.Text = word_104.ToString
                If (vMap.Mbus_four_Byte_to_Single(rcvbuf(17), rcvbuf(18), rcvbuf(19), rcvbuf(20), float_105) = True) Then
                    TextBox11.Text = float_105.ToString
                Else
                    TextBox11.Text = "ErrValue !!!"
                End If
                vMap.Mbus_four_Byte_to_Int32(rcvbuf(21), rcvbuf(22), rcvbuf(23), rcvbuf(24), long_107)
                TextBox13.Text = long_107

            End If
        End If
    End Sub


    ''' <summary>
    ''' Sends only while connected, and after each attempt arms Timer2 as a 2000 ms reply timeout,
    ''' even if SendData threw. Returns False when not connected or when SendData throws. With
    ''' display = 1, a message box reports the offline case.
    ''' </summary>
    Private Function send_socket(ByVal buf() As Byte, ByVal display As Integer) As Boolean
        Dim bol_send_socket As Boolean

        bol_send_socket = True
        If (AxWinsock1.CtlState = StateConstants.sckConnected) Then
            Try
                AxWinsock1.SendData(buf)
            Catch ex As Exception
                bol_send_socket = False
            End Try

            Timer2.Interval = 2000
            Timer2.Enabled = True
        Else
            bol_send_socket = False
            If (display = 1) Then
                MessageBox.Show("Communication is not healthy, can not send data to Wincon !")
            End If
        End If
        Return bol_send_socket
    End Function
End Class
