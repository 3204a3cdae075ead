' Reads weights from a serial scale and writes the first nonzero reading to an INI file, with a
' usage counter kept in a text file. Form1_Load decrements the counter, opens COM2 and starts
' Timer1. Timer1 reads one carriage-return-terminated line per tick and pushes the weight into
' ANSBox, whose change handler writes it once and then swaps Timer1 for Timer2. Timer2 closes the
' form after three ticks, and closing or losing focus closes the port.
Imports System.IO
Imports System.Text

Public Class Form1
    Public Delegate Sub StringSubPointer(Buffer As String)

    Private Declare Ansi Function WritePrivateProfileSection Lib "kernel32" Alias "WritePrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpString As String,
                                                        ByVal lpFileName As String) _
        As Long

    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String,
                                                        ByVal lpString As String, ByVal lpFileName As String) _
        As Long

    ''' <summary>
    ''' The value lands in c:\c2_wt.txt under [G] as "2=value". Any existing key 2 in that section
    ''' is replaced. When the file cannot be written, a message says so and Write is not shown.
    ''' </summary>
    Public Sub WriteIniData(Section As String, Key As String, Value As String)
        Dim sFile As String
        sFile = "c:\c2_wt.txt"
        ' WritePrivateProfileString returns zero on failure and creates the file and section when
        ' they do not exist.
        If WritePrivateProfileString(Section, Key, Value, sFile) = 0 Then
            MsgBox("Cannot write " & sFile)
            Write_Labe.Visible = False
        End If
    End Sub

    Public Enum MyColors
        Firebrick = &H2222B2
        MistyRose = &HE1E4FF
        SlateGray = &H908070
        DodgerBlue = &HFF901E
        DeepSkyBlue = &HFFBF00
        SpringGreen = &H7FFF00
        ForestGreen = &H228B22
        Goldenrod = &H20A5DA
    End Enum

    Dim usagecount As Integer
    ''' <summary>
    ''' Form1_Load reads this same file through its own literal, so both paths must change together.
    ''' </summary>
    Dim path As String = "C:\ProgramData\SoftTst.txt"

    Private scaleLine As String
    Private weightWithUnit As String
    Private compPro As Integer
    Private shutdown As Integer

    Private Sub Receiver(sender As Object, e As IO.Ports.SerialDataReceivedEventArgs) Handles COMPort.DataReceived


    End Sub

    Private Sub Display(Buffer As String)

    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim usfilename As String = "C:\ProgramData\SoftTst.txt"

        If File.Exists(usfilename) Then
            Dim rdtext As String


            rdtext = My.Computer.FileSystem.ReadAllText("C:\ProgramData\SoftTst.txt")
            ' Val reads leading digits. A file holding "5" gives 4 after the decrement, which is
            ' shown and written back. An unreadable file gives 0, which drops to -1 and triggers
            ' the message.
            usagecount = Val(rdtext)

            usagecount = usagecount - 1
            usageleft.Text = usagecount
            If usagecount <= 0 Then
                Beep()
                MsgBox("สิทธ์ ในการทดลองใช้ หมดแล้ว")
                Close()
            End If
            ' Create or overwrite the file.
            Dim fs As FileStream = File.Create(path)

            ' Add text to the file.
            Dim info As Byte() = New UTF8Encoding(True).GetBytes(CStr(usagecount))
            ' GetBytes emits no byte-order mark, so the file holds only the digits that Val parses
            ' on the next run.
            fs.Write(info, 0, info.Length)
            fs.Close()

        Else

            Dim fs As FileStream = File.Create(path)
            ' The first run starts the count at 500 without decrementing it.
            Dim info As Byte() = New UTF8Encoding(True).GetBytes("500")
            fs.Write(info, 0, info.Length)
            fs.Close()

        End If

        shutdown = 0
        COMPort.PortName = "COM2"
        COMPort.BaudRate = 2400
        COMPort.DataBits = 7
        COMPort.ReadBufferSize = 409600
        COMPort.ReadTimeout = 3000
        Try
            ' A failed open only shows the message. Timer1 still starts, and its IsOpen check
            ' skips every tick.
            COMPort.Open()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Timer1.Enabled = True
    End Sub

    Private Sub ANSBox_TextChanged(sender As Object, e As EventArgs) Handles ANSBox.TextChanged

        If ANSBox.Text = "" Then

            Exit Sub

        End If

        ' compPro becomes 99 after the first write, so later text changes, including edits by
        ' hand, write nothing more.
        If compPro = 99 Then

            Exit Sub


        End If

        ' A reading of "012.5" gives 12.5 and is written. A zero or non-numeric reading matches
        ' neither branch, so Timer1 keeps polling.
        If Val(ANSBox.Text) > 0 Then
            Write_Labe.Visible = True
            WriteIniData("G", "2", ANSBox.Text)
            Timer1.Enabled = False
            Timer2.Enabled = True
            compPro = 99
        End If
        If Val(ANSBox.Text) < 0 Then
            MinusLabe.Visible = True
            Write_Labe.Visible = True
            WriteIniData("G", "2", ANSBox.Text)
            Timer1.Enabled = False
            Timer2.Enabled = True
            compPro = 99
        End If
    End Sub

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        Beep()
        shutdown = shutdown + 1
        ' shutdown starts at 0 in Form1_Load, so the form closes on the third tick, after three
        ' beeps.
        If shutdown > 2 Then

            Close()

        End If
    End Sub

    Private Sub MyFormClosing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If COMPort.IsOpen Then
            COMPort.Close()
        End If
    End Sub

    Private Sub Form1_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        COMPort.Close()

    End Sub


    ''' <summary>
    ''' Nothing in this form reopens the port, so after a focus loss Timer1 stops reading for good.
    ''' </summary>
    Private Sub Form1_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        If COMPort.IsOpen Then
            COMPort.Close()
        End If
    End Sub

    Private Sub Weight_TextChanged(sender As Object, e As EventArgs) Handles Weight.TextChanged

    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' The port is closed when it could not be opened or the form has lost focus.
        If Not COMPort.IsOpen Then
            Exit Sub
        End If

        ' ReadTo blocks the UI thread until a carriage return arrives or ReadTimeout (3000 ms)
        ' runs out; a tick that times out reads nothing.
        Try
            scaleLine = COMPort.ReadTo(vbCr)
        Catch ex As TimeoutException
            Exit Sub
        End Try
        scaleLine = scaleLine.Trim()

        ' Only 17-character lines are used. The last 8 characters start at index 9, and their
        ' first 5 (indexes 9 to 13) are the weight. Lines of any other length are dropped.
        If scaleLine.Length = 17 Then
            weightWithUnit = scaleLine.Substring(scaleLine.Length - 8, 8)
            Weight.Text = weightWithUnit.Substring(0, 5)
            ANSBox.Text = Weight.Text
        End If

    End Sub
End Class
