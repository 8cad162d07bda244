''' <summary>
''' A form that builds a time-stamped key string of the form
''' FA&lt;yy&gt;&lt;L1&gt;-UM&lt;MM&gt;&lt;L2&gt;-LD&lt;dd&gt;&lt;L3&gt;-LH&lt;hh&gt;&lt;L4&gt;-B&lt;mm&gt;&lt;ss&gt;
''' and saves the result into the LicenClient setting. Button1 works as a two-state button driven by
''' BotonPres: in the "Generar" state it calls CargarTime, which starts Timer1. Timer1 then ticks
''' six times, 500 ms apart. Each tick draws one letter from Letra into the next of L1 to L6 and
''' rewrites Label1 with the current key. After the sixth tick the button switches to "Guardar", and
''' the next click stores Label1.Text and closes the form.
''' </summary>
Public Class Form7
    ''' <summary>
    ''' Tick counter for the current run; CargarTime resets it to 0, and tick N fills letter LN, so
    ''' only values 1 to 6 pick letters.
    ''' </summary>
    Dim T As Integer
    ''' <summary>
    ''' L1 to L6 keep their letters between runs, so a second run shows the old letters in Label1
    ''' until each tick replaces them; before the first run they are Nothing and concatenate as
    ''' empty text.
    ''' </summary>
    Dim L1 As String
    Dim L2 As String
    Dim L3 As String
    Dim L4 As String
    Dim L5 As String
    Dim L6 As String

    ''' <summary>
    ''' Every opening starts in the "Generar" state with no check image, whatever state the form was
    ''' closed in.
    ''' </summary>
    Private Sub Form7_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        BotonPres = "Generar"
        Button1.Text = "     Generar"
        Button1.BackgroundImage = My.Resources.BtnLeft
        PictureBox2.Image = Nothing
    End Sub

    ''' <summary>
    ''' Clearing BotonPres on close means a later reopen relies on Form7_Load to set "Generar"
    ''' again.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        BotonPres = ""
        Me.Close()
    End Sub

    ''' <summary>
    ''' The clock is read again on every tick, so the digit parts of the key show the time of the
    ''' latest tick rather than the time the run started.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        T = T + 1
        Dim Fecha As Date
        Dim A As String
        Dim M As String
        Dim D As String
        Dim H As String
        Dim MI As String
        Dim SE As String
        Dim LIC As String

        Fecha = Now

        A = Format(Fecha, "yy")
        M = Format(Fecha, "MM")
        D = Format(Fecha, "dd")
        ' "hh" is the 12-hour clock, so 15:07 and 03:07 both give H = "03".
        H = Format(Fecha, "hh")
        MI = Format(Fecha, "mm")
        SE = Format(Fecha, "ss")

        ' The letters are drawn about half a second apart, and each depends on the hundredths
        ' digits of the clock at that moment.
        If T = 1 Then
            L1 = Letra()
        End If

        If T = 2 Then
            L2 = Letra()
        End If

        If T = 3 Then
            L3 = Letra()
        End If

        If T = 4 Then
            L4 = Letra()
        End If

        If T = 5 Then
            L5 = Letra()
        End If


        If T = 6 Then
            L6 = Letra()
        End If

        ' The key uses only the first four letters. For example, at 3:07:42 with L1 to L4 = "D",
        ' "K", "", "Z", the part after the date fields ends in "-LH03Z-B0742", and the slot for an
        ' empty letter adds nothing.
        LIC = "FA" + A + L1 + "-UM" + M + L2 + "-LD" + D + L3 + "-LH" + H + L4 + "-B" + MI + SE

        Label1.Text = LIC

        ' The sixth tick ends the run; until then BotonPres stays "Generar", so a click during a
        ' run calls CargarTime again and restarts the count at T = 0.
        If T = 6 Then
            Timer1.Stop()
            Button1.Text = "Guardar"
            BotonPres = "Guardar"
            Button1.BackgroundImage = My.Resources.BtnRigth
            PictureBox2.Image = My.Resources.Chek_sin_fondo
        End If
    End Sub

    ''' <summary>
    ''' Starts or restarts a six-tick generation run; each earlier letter stays in place until its
    ''' tick comes round again.
    ''' </summary>
    Public Sub CargarTime()
        T = 0
        ' The interval is in milliseconds, so six ticks take about three seconds. It is assigned
        ' after Start but before the first tick can fire, because both calls run on the UI thread.
        Dim speed = 500
        Timer1.Start()
        Timer1.Interval = speed
    End Sub

    ''' <summary>
    ''' BotonPres decides the action: "Generar" starts a run, and any other value, normally
    ''' "Guardar" after tick 6, saves and closes.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If BotonPres = "Generar" Then
            CargarTime()
        Else
            ' The saved text is whatever Label1 shows, which is the key built on the sixth tick.
            My.Settings.LicenClient = Label1.Text
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Maps the two-digit hundredths of a second from Format(Now, "ff") to a letter, running
    ''' through A to Z three times and then A to U. Value n gives letter number ((n - 1) Mod 26) +
    ''' 1: for example, 30 gives D and 78 gives Z.
    ''' </summary>
    Function Letra() As String
        Dim L As String = ""

        ' The string returned by Format is converted to a number for the comparison, so "05"
        ' equals 5. The value "00" matches no branch, so Letra then returns an empty string.
        If Format(Now, "ff") = 1 Then
            L = "A"
        End If

        If Format(Now, "ff") = 2 Then
            L = "B"
        End If

        If Format(Now, "ff") = 3 Then
            L = "C"
        End If

        If Format(Now, "ff") = 4 Then
            L = "D"
        End If

        If Format(Now, "ff") = 5 Then
            L = "E"
        End If

        If Format(Now, "ff") = 6 Then
            L = "F"
        End If

        If Format(Now, "ff") = 7 Then
            L = "G"
        End If

        If Format(Now, "ff") = 8 Then
            L = "H"
        End If

        If Format(Now, "ff") = 9 Then
            L = "I"
        End If

        If Format(Now, "ff") = 10 Then
            L = "J"
        End If

        If Format(Now, "ff") = 11 Then
            L = "K"
        End If

        If Format(Now, "ff") = 12 Then
            L = "L"
        End If

        If Format(Now, "ff") = 13 Then
            L = "M"
        End If

        If Format(Now, "ff") = 14 Then
            L = "N"
        End If

        If Format(Now, "ff") = 15 Then
            L = "O"
        End If

        If Format(Now, "ff") = 16 Then
            L = "P"
        End If

        If Format(Now, "ff") = 17 Then
            L = "Q"
        End If

        If Format(Now, "ff") = 18 Then
            L = "R"
        End If

        If Format(Now, "ff") = 19 Then
            L = "S"
        End If

        If Format(Now, "ff") = 20 Then
            L = "T"
        End If

        If Format(Now, "ff") = 21 Then
            L = "U"
        End If

        If Format(Now, "ff") = 22 Then
            L = "V"
        End If

        If Format(Now, "ff") = 23 Then
            L = "W"
        End If

        If Format(Now, "ff") = 24 Then
            L = "X"
        End If

        If Format(Now, "ff") = 25 Then
            L = "Y"
        End If

        If Format(Now, "ff") = 26 Then
            L = "Z"
        End If

        ' From 27 the letters wrap back to A, so 1, 27, 53 and 79 all give "A".
        If Format(Now, "ff") = 27 Then
            L = "A"
        End If

        If Format(Now, "ff") = 28 Then
            L = "B"
        End If

        If Format(Now, "ff") = 29 Then
            L = "C"
        End If

        If Format(Now, "ff") = 30 Then
            L = "D"
        End If

        If Format(Now, "ff") = 31 Then
            L = "E"
        End If

        If Format(Now, "ff") = 32 Then
            L = "F"
        End If

        If Format(Now, "ff") = 33 Then
            L = "G"
        End If

        If Format(Now, "ff") = 34 Then
            L = "H"
        End If

        If Format(Now, "ff") = 35 Then
            L = "I"
        End If

        If Format(Now, "ff") = 36 Then
            L = "J"
        End If

        If Format(Now, "ff") = 37 Then
            L = "K"
        End If

        If Format(Now, "ff") = 38 Then
            L = "L"
        End If

        If Format(Now, "ff") = 39 Then
            L = "M"
        End If

        If Format(Now, "ff") = 40 Then
            L = "N"
        End If

        If Format(Now, "ff") = 41 Then
            L = "O"
        End If

        If Format(Now, "ff") = 42 Then
            L = "P"
        End If

        If Format(Now, "ff") = 43 Then
            L = "Q"
        End If

        If Format(Now, "ff") = 44 Then
            L = "R"
        End If

        If Format(Now, "ff") = 45 Then
            L = "S"
        End If

        If Format(Now, "ff") = 46 Then
            L = "T"
        End If

        If Format(Now, "ff") = 47 Then
            L = "U"
        End If

        If Format(Now, "ff") = 48 Then
            L = "V"
        End If

        If Format(Now, "ff") = 49 Then
            L = "W"
        End If

        If Format(Now, "ff") = 50 Then
            L = "X"
        End If

        If Format(Now, "ff") = 51 Then
            L = "Y"
        End If

        If Format(Now, "ff") = 52 Then
            L = "Z"
        End If

        If Format(Now, "ff") = 53 Then
            L = "A"
        End If

        If Format(Now, "ff") = 54 Then
            L = "B"
        End If

        If Format(Now, "ff") = 55 Then
            L = "C"
        End If

        If Format(Now, "ff") = 56 Then
            L = "D"
        End If

        If Format(Now, "ff") = 57 Then
            L = "E"
        End If

        If Format(Now, "ff") = 58 Then
            L = "F"
        End If

        If Format(Now, "ff") = 59 Then
            L = "G"
        End If

        If Format(Now, "ff") = 60 Then
            L = "H"
        End If

        If Format(Now, "ff") = 61 Then
            L = "I"
        End If

        If Format(Now, "ff") = 62 Then
            L = "J"
        End If

        If Format(Now, "ff") = 63 Then
            L = "K"
        End If

        If Format(Now, "ff") = 64 Then
            L = "L"
        End If

        If Format(Now, "ff") = 65 Then
            L = "M"
        End If

        If Format(Now, "ff") = 66 Then
            L = "N"
        End If

        If Format(Now, "ff") = 67 Then
            L = "O"
        End If

        If Format(Now, "ff") = 68 Then
            L = "P"
        End If

        If Format(Now, "ff") = 69 Then
            L = "Q"
        End If

        If Format(Now, "ff") = 70 Then
            L = "R"
        End If

        If Format(Now, "ff") = 71 Then
            L = "S"
        End If

        If Format(Now, "ff") = 72 Then
            L = "T"
        End If

        If Format(Now, "ff") = 73 Then
            L = "U"
        End If

        If Format(Now, "ff") = 74 Then
            L = "V"
        End If

        If Format(Now, "ff") = 75 Then
            L = "W"
        End If

        If Format(Now, "ff") = 76 Then
            L = "X"
        End If

        If Format(Now, "ff") = 77 Then
            L = "Y"
        End If

        If Format(Now, "ff") = 78 Then
            L = "Z"
        End If

        ' The last full cycle starts here, and 79 to 99 cover A to U; V to Z can still come from
        ' 22 to 26, 48 to 52 or 74 to 78.
        If Format(Now, "ff") = 79 Then
            L = "A"
        End If

        If Format(Now, "ff") = 80 Then
            L = "B"
        End If

        If Format(Now, "ff") = 81 Then
            L = "C"
        End If

        If Format(Now, "ff") = 82 Then
            L = "D"
        End If

        If Format(Now, "ff") = 83 Then
            L = "E"
        End If

        If Format(Now, "ff") = 84 Then
            L = "F"
        End If

        If Format(Now, "ff") = 85 Then
            L = "G"
        End If

        If Format(Now, "ff") = 86 Then
            L = "H"
        End If

        If Format(Now, "ff") = 87 Then
            L = "I"
        End If

        If Format(Now, "ff") = 88 Then
            L = "J"
        End If

        If Format(Now, "ff") = 89 Then
            L = "K"
        End If

        If Format(Now, "ff") = 90 Then
            L = "L"
        End If

        If Format(Now, "ff") = 91 Then
            L = "M"
        End If

        If Format(Now, "ff") = 92 Then
            L = "N"
        End If

        If Format(Now, "ff") = 93 Then
            L = "O"
        End If

        If Format(Now, "ff") = 94 Then
            L = "P"
        End If

        If Format(Now, "ff") = 95 Then
            L = "Q"
        End If

        If Format(Now, "ff") = 96 Then
            L = "R"
        End If

        If Format(Now, "ff") = 97 Then
            L = "S"
        End If

        If Format(Now, "ff") = 98 Then
            L = "T"
        End If

        If Format(Now, "ff") = 99 Then
            L = "U"
        End If

        ' An empty string comes back only when no branch matched the hundredths value read for
        ' that comparison.
        Return L

    End Function
End Class
