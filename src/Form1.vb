' Polls WMI thermal-zone data on each timer tick, converts it to whole degrees Celsius and, only
' when the value changes, paints a thermometer shape and colors the labels by temperature band.
' OldCelsius links the tick to the redraw handler: the tick compares against it to skip
' repainting, and the handler zeroes it to force a draw. Load sizes and places the form before
' starting the timer. Mouse handlers drag the form, minimize it on double-click and close it
' through Label3.
Imports System.Management

Public Class Form1
    Public OldCelsius As UInt32 = 0

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        Dim scope As New ManagementScope("\\.\ROOT\cimv2")
        Dim query As New ObjectQuery("SELECT * FROM Win32_PerfFormattedData_Counters_ThermalZoneInformation")
        Dim searcher As New ManagementObjectSearcher(scope, query)
        Dim collection1 As ManagementObjectCollection = searcher.Get()
        Dim Celsius As UInt32
        ' When several thermal zones are returned, each overwrites Celsius, so the last zone's
        ' reading is the one shown.
        For Each managementObject As ManagementObject In collection1
            ' The reading is treated as Kelvin, and the Double result is rounded into the UInt32;
            ' for example, 340 gives 66.85, stored as 67.
            Celsius = Val(managementObject("Temperature")) - 273.15
            managementObject.Dispose()
        Next
        If Celsius <> OldCelsius Then
            OldCelsius = Celsius
            Dim BandBrush As Brush
            Dim BandColor As Color
            ' Below 60 is green, 60 to 69 is orange, and 70 or more is crimson, so 67 from the
            ' example above is drawn orange.
            Select Case Celsius
                Case < 60
                    BandBrush = Brushes.MediumSpringGreen
                    BandColor = Color.MediumSpringGreen
                Case < 70
                    BandBrush = Brushes.DarkOrange
                    BandColor = Color.DarkOrange
                Case Else
                    BandBrush = Brushes.Crimson
                    BandColor = Color.Crimson
            End Select
            Using gx As Graphics = CreateGraphics()
                gx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                gx.FillEllipse(BandBrush, 0, Me.Height - 50, Me.Width, 50)
                ' At the 70x100 size set in Load, the ellipse spans y 50 to 100 and the 30-pixel
                ' stem reaches y 55, overlapping the bulb so the two shapes join.
                gx.FillRectangle(BandBrush, 20, 0, Width - 40, (Me.Height - 50) + 5)
            End Using
            Label1.BackColor = BandColor
            Label2.BackColor = BandColor
            Label1.Text = Celsius.ToString + "°"
        End If
        searcher.Dispose()
        collection1.Dispose()

    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Width = 70
        Me.Height = 100
        Me.Location = New Point(System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - Me.Width, 0)
        Label1.Location = New Point((Me.Width - Label1.Width) / 2, Me.Height - 25 - Label1.Height / 2) 'Celsius
        Label2.Location = New Point((Me.Width - Label2.Width) / 2, 5) 'CPU
        Label3.Location = New Point(Me.Width - Label3.Width, 0) 'Close button
        Timer1.Start()

    End Sub

    Private P As Point 'form move
    Private Sub Control_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove, Label2.MouseMove, Label1.MouseMove

        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.Location += New Size(e.X - P.X, e.Y - P.Y)
            Me.Cursor = Cursors.SizeAll
        Else
            P = e.Location
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub Form1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles Me.MouseDoubleClick, Label1.MouseDoubleClick, Label2.MouseDoubleClick
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click
        Me.Close()
    End Sub

    Private Sub Form1_Redraw(sender As Object, e As EventArgs) Handles Me.SizeChanged, Me.Paint
        ' Zeroing OldCelsius makes this tick draw again, at the new size or over what the repaint
        ' erased, unless the reading is 0.
        OldCelsius = 0
        Timer1_Tick(sender, e)
    End Sub
End Class
